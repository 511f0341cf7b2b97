/*
 * One file entry read from JSON, mapping the name, id and fileSize keys onto Name, Id and Size.
 */
using Newtonsoft.Json;

namespace TELSARA.Storage.Models
{
    public class FileItem
    {
        [JsonProperty("name")]
        public string Name { get; set; }

        [JsonProperty("id")]
        public string Id { get; set; }

        [JsonProperty("fileSize")]
        public long Size { get; set; }
    }
}
