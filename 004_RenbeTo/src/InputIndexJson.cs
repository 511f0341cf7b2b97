/*
 * Describes a JSON record in which three identifier strings (signed for, job id, submitted by) sit
 * beside the same input, filename, two-legged and settings keys that JobParameters uses. Settings
 * is nested as a JobSettings object. Every property is a plain get/set over its field, so Json.NET
 * does all the mapping through the attributes.
 */
using Newtonsoft.Json;
using System.ComponentModel;

namespace RenbeTo
{
    public class InputIndexJson
    {
        private string signedFor;
        private string jobId;
        private string submittedBy;
        private string input;
        private string filename;
        private bool twoLegged;
        private JobSettings settings;

        /// <summary>
        /// This key contains a space, so in JSON it can only appear as the quoted name "signed
        /// for"; the same holds for "job id" and "submitted by".
        /// </summary>
        [JsonProperty("signed for")]
        public string SignedFor
        {
            get { return signedFor; }
            set { signedFor = value; }
        }
        [JsonProperty("job id")]
        public string JobId
        {
            get { return jobId; }
            set { jobId = value; }
        }
        [JsonProperty("submitted by")]
        public string SubmittedBy
        {
            get { return submittedBy; }
            set { submittedBy = value; }
        }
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
        /// With Populate, Json.NET sets this to true when the two-legged key is missing on
        /// deserialization; without it the bool would stay false.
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
    }
}
