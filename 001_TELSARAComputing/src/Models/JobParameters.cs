/*
 * JSON model for a job's input, file name and a two-legged flag.
 */
using Newtonsoft.Json;
using System.ComponentModel;

namespace TELSARA.Computing.Models
{
    public class JobParameters
    {
        #region Properties

        [JsonProperty("input")]
        public string Input
        {
            get;
            set;
        }

        [JsonProperty("filename")]
        public string FileName
        {
            get;
            set;
        }

        /// <summary>
        /// Populate together with DefaultValue(true) means a payload without two-legged gives
        /// TwoLegged true, not the bool default false.
        /// </summary>
        [JsonProperty("two-legged", DefaultValueHandling = DefaultValueHandling.Populate)]
        [DefaultValue(true)]
        public bool TwoLegged
        {
            get;
            set;
        }

        #endregion
    }
}
