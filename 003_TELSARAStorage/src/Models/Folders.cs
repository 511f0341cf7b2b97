/*
 * Wraps the JSON "Folder" array as a list of FolderItem entries.
 */
using System.Collections.Generic;
using Newtonsoft.Json;

namespace TELSARA.Storage.Models
{
    public class Folders
    {
        [JsonProperty("Folder")]
        public List<FolderItem>FolderItems { get; set; }
    }
}
