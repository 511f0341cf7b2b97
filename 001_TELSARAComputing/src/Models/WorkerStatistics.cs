/*
 * JSON model with two integers, load and capacity, each 0 when its key is missing.
 */
using Newtonsoft.Json;

namespace TELSARA.Computing.Models
{
    public class WorkerStatistics
    {
        #region Properties

        [JsonProperty("load")]
        public int Load
        {
            get;
            set;
        }
        
        [JsonProperty("capacity")]
        public int Capacity
        {
            get;
            set;
        }

        #endregion
    }
}
