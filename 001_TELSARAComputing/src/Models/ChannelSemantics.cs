/*
 * JSON model holding two string lists, products and keywords; either one is null when its key is
 * missing.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace TELSARA.Computing.Models
{
    public class ChannelSemantics
    {
        #region Properties

        [JsonProperty("products")]
        public List<string> Products
        {
            get;
            set;
        }

        [JsonProperty("keywords")]
        public List<string> Keywords
        {
            get;
            set;
        }

        #endregion
    }
}
