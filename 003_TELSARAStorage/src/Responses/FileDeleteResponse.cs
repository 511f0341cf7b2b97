/*
 * JSON body of a file delete reply; its Files key maps onto Files.
 */
using Newtonsoft.Json;
using TELSARA.Computing;
using TELSARA.Storage.Models;

namespace TELSARA.Storage.Responses
{
    public class FileDeleteResponse : HydrogenResponse
    {
        [JsonProperty("Files")]
        public Files Files { get; set; }
    }
}
