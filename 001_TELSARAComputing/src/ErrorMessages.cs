namespace TELSARA.Computing
{
    /// <summary>
    /// Shared texts for the exceptions the handlers raise.
    /// </summary>
    public static class ErrorMessages
    {
        /// <summary>
        /// The Hydrogen API return an unknow web exception
        /// </summary>
        public const string UnknowWebException = "Hydrogen REST API return an unknow web exception.";

        /// <summary>
        /// The Hydrogen API internal failure while processing the request
        /// </summary>
        public const string InternalServerError = "Hydrogen REST API internal failure while processing the request.";

        /// <summary>
        /// Invalid OAUTH credentials
        /// </summary>
        public const string InvalidOAuthCredentials = "Unable or failed to validate the provided OAUTH credentials.";

        /// <summary>
        /// No permission
        /// </summary>
        public const string NoPermission = "The credentials check failed or the access was denied.";

        /// <summary>
        /// Invalid url parameter
        /// </summary>
        public const string InvalidUrl = "Missing or invalid URL parameter(s)";

        /// <summary>
        /// Duplicate channel
        /// </summary>
        public const string DuplicateChannel = "The channel is already indexed.";

        /// <summary>
        /// Duplicate product
        /// </summary>
        public const string DuplicateProduct = "The product is already indexed.";

        /// <summary>
        /// The channel does not exit
        /// </summary>
        public const string ChannelDoesNotExist = "The channel could not be found or is being deleted.";

        /// <summary>
        /// Job does not exist or already closed
        /// </summary>
        public const string JobDoesNotExistOrAlreadyClosed = "The job is not indexed or is closed.";

        /// <summary>
        /// Hydrogen REST API was not able to accept the subscriptor due to excessive load
        /// </summary>
        public const string ExcessiveLoad = "Hydrogen REST API was not able to accept the subscriptor due to excessive load.";

        /// <summary>
        /// The job dispatched to the worker is already terminated
        /// </summary>
        public const string JobAlreadyClosedOrTerminated = "The job dispatched to the worker has either been closed or is already terminated.";

        /// <summary>
        /// The channel watermark has been reached
        /// </summary>
        public const string ChannelWatermarkReached = "The channel watermark has been reached.";

        /// <summary>
        /// The job is already active and indexed
        /// </summary>
        public const string DuplicateJob = "The job is already active and indexed.";

        /// <summary>
        /// Updating a job already terminated
        /// </summary>
        public const string UpdatingJobAlreadyTerminated = "The job has already been terminated.";

        /// <summary>
        /// The job state change is invalid
        /// </summary>
        public const string InvalidStateChange = "The state change is invalid.";

        /// <summary>
        /// The job action already exists
        /// </summary>
        public const string DuplicateAction = "The action already exists with this identifier.";

        /// <summary>
        /// The job action does not exist
        /// </summary>
        public const string ActionDoesNotExist = "The action could not be found or is being deleted.";

        /// <summary>
        /// Duplicate provisioner
        /// </summary>
        public const string DuplicateProvisioner = "The provisioner already exists with this identifier.";

        /// <summary>
        /// The provisioner does not exist
        /// </summary>
        public const string ProvisionerDoesNotExist = "The provisioner could not be found or is being deleted.";

        /// <summary>
        /// Duplicate worker
        /// </summary>
        public const string DuplicateWorker = "The worker is already indexed.";

        /// <summary>
        /// The worker does not exit
        /// </summary>
        public const string WorkerDoesNotExist = "The worker could not be found or is being deleted.";

        /// <summary>
        /// Stopping a worker already stopped
        /// </summary>
        public const string WorkerAlreadyStopped = "The worker dispatched to the worker has either been stopped.";

        /// <summary>
        /// The provisioner or the action does not exist
        /// </summary>
        public const string ProvisionerOrActionDoesNotExist = "The provisioner or action could not be found or is being deleted.";

        /// <summary>
        /// The provisioner does not belong to the authenticated user.
        /// </summary>
        public const string ProvisionerDoesNotBelongToUser = "The provisioner does not belong to the authenticated user.";
    }
}
