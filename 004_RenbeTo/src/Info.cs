/*
 * Maps three strings to and from JSON under the keys name, startstation and endstation; each
 * property passes its value straight through to its backing field, with no checks or conversion.
 */
using Newtonsoft.Json;

namespace RenbeTo
{
    public class Info
    {
        private string name;
        private string startStation;
        private string endStation;

        [JsonProperty("name")]
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        [JsonProperty("startstation")]
        public string StartStation
        {
            get { return startStation; }
            set { startStation = value; }
        }
        [JsonProperty("endstation")]
        public string EndStation
        {
            get { return endStation; }
            set { endStation = value; }
        }
    }
}
