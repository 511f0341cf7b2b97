/*
 * One folder entry read from JSON; its Size is also filled from the fileSize key.
 */
using Newtonsoft.Json;

namespace TELSARA.Storage.Models
{
    public class FolderItem
    {
        [JsonProperty("name")]
        public string Name { get; set; }

        [JsonProperty("id")]
        public string Id { get; set; }
        [JsonProperty("fileSize")]
        public long Size { get; set; }
    }
}
