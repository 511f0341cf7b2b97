using TELSARA.Computing;

namespace TELSARA.Provider.Computing
{
    /// <summary>
    /// Base of the providers: sends their requests through the Hydrogen client it is given.
    /// </summary>
    public abstract class ProviderBase
    {
        private readonly HydrogenClient _client;

        protected ProviderBase(HydrogenClient client)
        {
            _client = client;
        }

        /// <summary>
        /// Hands the request on to the client; the typed exceptions of the request's handler pass
        /// through to the caller.
        /// </summary>
        protected T Execute<T>(IHydrogenRequest<T> request) where T : HydrogenResponse
        {
            return _client.Execute(request);
        }
    }
}
