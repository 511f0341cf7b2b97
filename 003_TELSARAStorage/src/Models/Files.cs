/*
 * Holds the value of the JSON "File" key as an untyped object in FileDom.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace TELSARA.Storage.Models
{
    public class Files
    {
        private List<FileItem> _fileItems;

        [JsonProperty("File")]
        public object FileDom { get; set; }
    }
}
