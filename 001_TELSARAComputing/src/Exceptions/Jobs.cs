/*
 * Declares four job exception types that add no fields or behaviour; each only forwards its
 * message and inner exception to HydrogenApiException, so the type itself tells which job error
 * occurred.
 */
using System;

namespace TELSARA.Computing.Exceptions
{
    public class DuplicateJobException : HydrogenApiException
    {
        public DuplicateJobException() { }
        /// <summary>
        /// A catch for one of these types must come before any catch for HydrogenApiException,
        /// since the compiler rejects a clause an earlier base catch makes unreachable.
        /// </summary>
        public DuplicateJobException(String msg) : base(msg) { }
        public DuplicateJobException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class JobDoesNotExistException : HydrogenApiException 
    {
        public JobDoesNotExistException() { }
        public JobDoesNotExistException(String msg) : base(msg) { }
        public JobDoesNotExistException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class JobAlreadyClosedOrTerminatedException : HydrogenApiException 
    {
        public JobAlreadyClosedOrTerminatedException() { }
        public JobAlreadyClosedOrTerminatedException(String msg) : base(msg) { }
        public JobAlreadyClosedOrTerminatedException(String msg, Exception inner) : base(msg, inner) { }
    }

    public class JobStateConflictException : HydrogenApiException
    {
        public JobStateConflictException() { }
        public JobStateConflictException(String msg) : base(msg) { }
        public JobStateConflictException(String msg, Exception inner) : base(msg, inner) { }
    }
}
