/*
 * Serializable base class that response types derive from, holding the response headers as string
 * pairs.
 */
using System;
using System.Collections.Generic;

namespace TELSARA.Computing
{
    [Serializable]
    public abstract class HydrogenResponse
    {
        #region Properties
        public IDictionary<string, string> Headers { get; set; }
        #endregion
    }
}
