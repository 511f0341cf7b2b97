using System.Collections.Generic;
using Newtonsoft.Json;

namespace RenbeTo
{
    /// <summary>
    /// What the client's file holds: the station range of each of its alignments.
    /// </summary>
    public class ClientFileInfo
    {
        private List<Info> alignments;

        [JsonProperty("alignments")]
        public List<Info> Alignments
        {
            get { return alignments; }
            set { alignments = value; }
        }
    }
}
