/*
 * Defines four channel and URL related exception types, each a direct subclass of
 * HydrogenApiException with no state of its own, so one catch of the base type handles them all
 * while callers can still catch a single case.
 */
using System;

namespace TELSARA.Computing.Exceptions
{
    public class DuplicateChannelException : HydrogenApiException
    {
        /// <summary>
        /// Leaves Message to the default text that Exception supplies when none is given.
        /// </summary>
        public DuplicateChannelException() { }
        public DuplicateChannelException(String msg) : base(msg) { }
        public DuplicateChannelException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class ChannelFullException : HydrogenApiException
    {
        public ChannelFullException() { }
        public ChannelFullException(String msg) : base(msg) { }
        public ChannelFullException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class ChannelDoesNotExistException : HydrogenApiException
    {
        public ChannelDoesNotExistException() { }
        public ChannelDoesNotExistException(String msg) : base(msg) { }
        public ChannelDoesNotExistException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class InvalidUrlException : HydrogenApiException
    {
        public InvalidUrlException() { }
        public InvalidUrlException(String msg) : base(msg) { }
        public InvalidUrlException(String msg, Exception inner) : base(msg, inner) { }
    }
}
