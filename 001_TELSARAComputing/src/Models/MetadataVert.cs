/*
 * Holds two file ids, read from JSON keys spelled with a capital I: imx_file_Id and json_file_Id.
 */
using System;
using Newtonsoft.Json;

namespace TELSARA.Computing.Models
{
    public class MetadataVert
    {
        [JsonProperty("imx_file_Id")]
        public String ImxFileId { get; set; }

        [JsonProperty("json_file_Id")]
        public String JsonFileId { get; set; }
    }
}
