/*
 * JSON model for a common context. It groups nested AWS credentials and spin-up config with flags,
 * a family list, a tag and several numeric thresholds. All members are Newtonsoft-bound properties
 * with no logic, so their meaning comes from whatever reads them.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;

namespace TELSARA.Computing.Models
{
    public class ContextCommon
    {
        #region Properties

        /// <summary>
        /// Nested object; it stays null when aws-credentials is missing.
        /// </summary>
        [JsonProperty("aws-credentials")]
        public AwsCredentials AwsCredentials
        {
            get;
            set;
        }

        [JsonProperty("aws-spinup-config")]
        public AwsSpinupConfig AwsSpinupConfig
        {
            get;
            set;
        }

        /// <summary>
        /// This bool and the int and double properties below fall back to false or 0 when their
        /// keys are missing, so a missing key cannot be told apart from an explicit zero.
        /// </summary>
        [JsonProperty("enabled")]
        public bool Enabled
        {
            get;
            set;
        }

        [JsonProperty("budget")]
        public int Budget
        {
            get;
            set;
        }

        [JsonProperty("environment")]
        public string Environment
        {
            get;
            set;
        }

        [JsonProperty("instance-name")]
        public string InstanceName
        {
            get;
            set;
        }

        /// <summary>
        /// Null, not empty, when the families key is missing.
        /// </summary>
        [JsonProperty("families")]
        public List<string> Families
        {
            get;
            set;
        }

        [JsonProperty("tag")]
        public string Tag
        {
            get;
            set;
        }

        [JsonProperty("low")]
        public double Low
        {
            get;
            set;
        }

        [JsonProperty("high")]
        public double High
        {
            get;
            set;
        }

        [JsonProperty("feedback")]
        public int Feedback
        {
            get;
            set;
        }

        [JsonProperty("stale-after")]
        public int StaleAfter
        {
            get;
            set;
        }

        [JsonProperty("max-lifetime")]
        public int MaxLifetime
        {
            get;
            set;
        }

        [JsonProperty("pressure")]
        public int Pressure
        {
            get;
            set;
        }

        #endregion
    }
}
