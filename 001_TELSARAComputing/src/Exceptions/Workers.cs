/*
 * Declares four exception types about provisioners and workers, each a thin HydrogenApiException
 * subclass whose three constructors mirror those of the base and add no data.
 */
using System;

namespace TELSARA.Computing.Exceptions
{
    public class ProvisionerDoesNotBelongToUserException : HydrogenApiException
    {
        public ProvisionerDoesNotBelongToUserException() { }
        public ProvisionerDoesNotBelongToUserException(String msg) : base(msg) { }
        public ProvisionerDoesNotBelongToUserException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class ProvisionerOrActionDoesNotExistException : HydrogenApiException
    {
        public ProvisionerOrActionDoesNotExistException() { }
        public ProvisionerOrActionDoesNotExistException(String msg) : base(msg) { }
        /// <summary>
        /// Given new ProvisionerOrActionDoesNotExistException("msg", cause), Message reads "msg"
        /// and InnerException is cause, so the first failure stays reachable from the one thrown.
        /// </summary>
        public ProvisionerOrActionDoesNotExistException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class WorkerDoesNotExistException : HydrogenApiException 
    {
        /// <summary>
        /// The parameterless form gets the default message that Exception supplies.
        /// </summary>
        public WorkerDoesNotExistException() { }
        public WorkerDoesNotExistException(String msg) : base(msg) { }
        public WorkerDoesNotExistException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class WorkerStateConflictException : HydrogenApiException
    {
        public WorkerStateConflictException() { }
        public WorkerStateConflictException(String msg) : base(msg) { }
        public WorkerStateConflictException(String msg, Exception inner) : base(msg, inner) { }
    }
}
