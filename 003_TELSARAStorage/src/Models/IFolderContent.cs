namespace TELSARA.Storage.Models
{
    /// <summary>
    /// The files and sub-folders of one folder.
    /// </summary>
    public interface IFolderContent
    {
        int ItemsPerPage { get; set; }
        Files Files { get; set; }
        Folders Folders { get; set; }
    }
}
