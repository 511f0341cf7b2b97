/*
 * Holds one zip file id, read from the JSON key zip_file_id.
 */
using System;
using Newtonsoft.Json;

namespace TELSARA.Computing.Models
{
    public class MetadataHori
    {
        [JsonProperty("zip_file_id")]
        public String ZipFileId { get; set; }
    }
}
