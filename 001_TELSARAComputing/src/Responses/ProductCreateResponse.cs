#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    /// <summary>
    /// Result of creating a product: the outcome and the product as stored.
    /// </summary>
    public class ProductCreateResponse : HydrogenResponse
    {
        /// <summary>
        ///     Operation outcome (REQUIRED).
        /// </summary>
        [JsonProperty("outcome")]
        public string Outcome { get; set; }

        /// <summary>
        ///     Information about the created product (Required).
        /// </summary>
        [JsonProperty("product")]
        public Product Product { get; set; }
    }
}
