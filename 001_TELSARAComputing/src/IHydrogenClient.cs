namespace TELSARA.Computing
{
    /// <summary>
    /// Sends one request and returns its typed result.
    /// </summary>
    public interface IHydrogenClient
    {
        /// <summary>
        /// Executes the provided Hydrogen request.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="request">The request.</param>
        /// <returns></returns>
        ///
        /// <exception cref="TELSARA.Computing.HydrogenApiException"></exception>
        T Execute<T>(IHydrogenRequest<T> request) where T : HydrogenResponse;
    }
}
