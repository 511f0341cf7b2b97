/*
 * Declares two exception types that share HydrogenApiException as base; each constructor passes
 * its arguments on unchanged, so the Message or InnerException given here is what a handler reads
 * back.
 */
using System;

namespace TELSARA.Computing.Exceptions
{
    public class DuplicateWorkerException : HydrogenApiException
    {
        public DuplicateWorkerException() { }
        public DuplicateWorkerException(String msg) : base(msg) { }
        public DuplicateWorkerException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class ProvisionerDoesNotExistException : HydrogenApiException
    {
        public ProvisionerDoesNotExistException() { }
        public ProvisionerDoesNotExistException(String msg) : base(msg) { }
        public ProvisionerDoesNotExistException(String msg, Exception inner) : base(msg, inner) { }
    }
}
