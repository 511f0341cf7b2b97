/*
 * Gets file ids out of dynamic metadata by turning it into text with ToString and deserializing
 * that text as MetadataVert. Each helper returns one id, or an empty string when deserialization
 * gives null.
 */
using TELSARA.Computing.Models;
using Newtonsoft.Json;

namespace TELSARA.Provider
{
    public static class Utils
    {
        
        public static string GetJsonFileName(dynamic metadata)
        {
            MetadataVert deserializedItem = JsonConvert.DeserializeObject<MetadataVert>(metadata.ToString());
            if (deserializedItem != null)
            {
                return deserializedItem.JsonFileId;
            }
            // Reached when the metadata text is the JSON literal null.
            return string.Empty;
        }
        public static string GetImxFileName(dynamic metadata)
        {
            MetadataVert deserializedItem = JsonConvert.DeserializeObject<MetadataVert>(metadata.ToString());
            if (deserializedItem != null)
            {
                return deserializedItem.ImxFileId;
            }
            return string.Empty;
        }
    }
}
