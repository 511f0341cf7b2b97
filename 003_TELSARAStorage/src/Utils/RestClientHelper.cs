using System.Globalization;

namespace TELSARA.Storage.Utils
{
    public enum StoredItemType
    {
        FILE,
        FOLDER
    }

    /// <summary>
    /// The reply format asked of the service (its "format" URL parameter).
    /// </summary>
    public enum ResponseFormat
    {
        XML,
        JSON
    }

    public static class RestClientHelper
    {
        internal const string RootFolderId = "@root";

        /// <summary>
        /// Path of a folder, of the files of a folder (FILE without a file id) or of one file, in
        /// the form the JSON requests use; a null or empty folder is the root.
        /// </summary>
        public static string GetStoredItemUrl(StoredItemType type, string userId, string serviceId, string folderId, string fileId = null)
        {
            string folderPath = string.Format(CultureInfo.InvariantCulture, "/user/{0}/service/{1}/folder/{2}",
                userId, serviceId, string.IsNullOrEmpty(folderId) ? RootFolderId : folderId);
            if (type == StoredItemType.FOLDER)
            {
                return "/folders/v1" + folderPath;
            }
            return "/files/v1" + folderPath + (string.IsNullOrEmpty(fileId) ? "" : "/file/" + fileId);
        }
    }
}
