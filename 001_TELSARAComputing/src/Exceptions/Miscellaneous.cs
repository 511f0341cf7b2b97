/*
 * Holds two exception types, for missing permission and rejected OAuth credentials, that carry
 * nothing beyond the message and inner exception passed through to HydrogenApiException.
 */
using System;

namespace TELSARA.Computing.Exceptions
{
    public class NoPermissionException : HydrogenApiException
    {
        public NoPermissionException() { }
        public NoPermissionException(String msg) : base(msg) { }
        public NoPermissionException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class InvalidOAuthCredentialsException : HydrogenApiException
    {
        public InvalidOAuthCredentialsException() { }
        public InvalidOAuthCredentialsException(String msg) : base(msg) { }
        public InvalidOAuthCredentialsException(String msg, Exception inner) : base(msg, inner) { }
    }
}
