namespace RenbeTo
{
    /// <summary>
    /// Units of the client's drawing.
    /// </summary>
    public enum UnitType
    {
        Metric,
        Imperial
    }
}
