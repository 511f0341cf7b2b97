/*
 * Response to a product lookup, binding the JSON "product" object to a Product model.
 */
#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    public class ProductGetResponse : HydrogenResponse
    {
        /// <summary>
        ///     Information about the product.
        /// </summary>
        [JsonProperty("product")]
        public Product Product { get; set; }
    }
}
