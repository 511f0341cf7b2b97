namespace RenbeTo
{
    /// <summary>
    /// Settings of the surface importer. No caller reads or writes a member yet, so it holds none.
    /// </summary>
    public class SurfaceImporterSettings
    {
    }
}
