/*
 * Groups the settings object nested under the settings key: job and unit type, a description, two
 * nested objects for client file info and surface importer settings, and a stage1jobid string.
 * Json.NET fills each property from its lowercase key, and all of them are plain field accessors.
 */
using Newtonsoft.Json;

namespace RenbeTo
{
    public class JobSettings
    {
        private JobType jobType;
        private UnitType unitType;
        private string description;
        private ClientFileInfo clientFileInfo;
        private SurfaceImporterSettings surfaceImporterSettings;
        private string stage1jobId;

        /// <summary>
        /// Unlike TwoLegged, no DefaultValue is given here or on unittype, so a missing key leaves
        /// the field at its type's default.
        /// </summary>
        [JsonProperty("jobtype")]
        public JobType JobType
        {
            get { return jobType; }
            set { jobType = value; }
        }
        [JsonProperty("unittype")]
        public UnitType UnitType
        {
            get { return unitType; }
            set { unitType = value; }
        }
        [JsonProperty("description")]
        public string Description
        {
            get { return description; }
            set { description = value; }
        }
        /// <summary>
        /// These nested objects stay null when their keys are absent, so code reading them must
        /// check for null first.
        /// </summary>
        [JsonProperty("clientfileinfo")]
        public ClientFileInfo ClientFileInfo
        {
            get { return clientFileInfo; }
            set { clientFileInfo = value; }
        }
        [JsonProperty("surfaceimportersettings")]
        public SurfaceImporterSettings SurfaceImporterSettings
        {
            get { return surfaceImporterSettings; }
            set { surfaceImporterSettings = value; }
        }
        [JsonProperty("stage1jobid")]
        public string Stage1JobId
        {
            get { return stage1jobId; }
            set { stage1jobId = value; }
        }
    }
}
