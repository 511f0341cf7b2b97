/*
 * JSON body of a folder listing, holding the page size plus the Files and Folders keys and exposed
 * through IFolderContent.
 */
using TELSARA.Computing;
using TELSARA.Storage.Models;
using Newtonsoft.Json;

namespace TELSARA.Storage.Responses
{
    public class ListContentResponse : HydrogenResponse, IFolderContent
    {
        [JsonProperty("itemsPerPage")]
        public int ItemsPerPage { get; set; }

        [JsonProperty("Files")]
        public Files Files { get; set; }

        [JsonProperty("Folders")]
        public Folders Folders { get; set; }
    }
}
