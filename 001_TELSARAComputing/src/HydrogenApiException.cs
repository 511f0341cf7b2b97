/*
 * Roots the TELSARA.Computing exception hierarchy; every exception type in the Exceptions
 * namespace derives from this class.
 */
using System;

namespace TELSARA.Computing
{
    #region Base API Exceptions

    [Serializable]
    public class HydrogenApiException : Exception
    {
        public HydrogenApiException() { }
        public HydrogenApiException(String msg) : base(msg) { }
        public HydrogenApiException(String msg, Exception inner) : base(msg, inner) { }
    }

    #endregion
}
