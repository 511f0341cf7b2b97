/*
 * JSON model that pairs a version string with a nested ChannelParameters object stored under the
 * parameters key.
 */
using Newtonsoft.Json;
using System;

namespace TELSARA.Computing.Models
{
    public class ChannelMetaData
    {
        #region Properties

        [JsonProperty("version")]
        public string Version
        {
            get;
            set;
        }

        [JsonProperty("parameters")]
        public ChannelParameters Parameters
        {
            get;
            set;
        }

        #endregion
    }
}
