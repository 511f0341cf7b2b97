/*
 * Holds the input, filename, two-legged flag, nested JobSettings and version string of a job as
 * JSON, mapped by Json.NET through the attributes; each property only reads or writes its backing
 * field.
 */
using Newtonsoft.Json;
using System.ComponentModel;

namespace RenbeTo
{
    public class JobParameters
    {
        private string input;
        private string filename;
        private bool twoLegged;
        private JobSettings settings;
        private string version;

        [JsonProperty("input")]
        public string Input
        {
            get { return input; }
            set { input = value; }
        }
        [JsonProperty("filename")]
        public string FileName
        {
            get { return filename; }
            set { filename = value; }
        }
        /// <summary>
        /// If the JSON has no two-legged key, deserialization yields true instead of false; when
        /// serializing, the value is still written.
        /// </summary>
        [DefaultValue(true), JsonProperty("two-legged", DefaultValueHandling = DefaultValueHandling.Populate)]
        public bool TwoLegged
        {
            get { return twoLegged; }
            set { twoLegged = value; }
        }
        [JsonProperty("settings")]
        public JobSettings Settings
        {
            get { return settings; }
            set { settings = value; }
        }
        [JsonProperty("version")]
        public string Version
        {
            get { return version; }
            set { version = value; }
        }
    }
}
