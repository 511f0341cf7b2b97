using System;
using TELSARA.Computing;

namespace TELSARA.Common.Exceptions
{
    /// <summary>
    /// The storage service does not hold the file or folder asked for.
    /// </summary>
    public class NotFoundException : HydrogenApiException
    {
        public NotFoundException() { }
        public NotFoundException(String msg) : base(msg) { }
        public NotFoundException(String msg, Exception inner) : base(msg, inner) { }
    }
}
