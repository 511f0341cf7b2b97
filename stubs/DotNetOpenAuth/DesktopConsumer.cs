// Stand-in for the DotNetOpenAuth package, which is not served here: the OAuth desktop consumer
// that TELSARA.Storage holds, with what the storage client reads from it (its token manager's
// consumer key and secret and the secret of an access token). Signing itself is TELSARA's own
// OAuthUtil; the sign-in dance that obtains tokens is not rebuilt.
using System;
using System.Collections.Generic;
using DotNetOpenAuth.OAuth.ChannelElements;

namespace DotNetOpenAuth.OAuth.ChannelElements
{
    /// <summary>Keeps the consumer's key and secret and the secrets of the tokens it was given.</summary>
    public interface IConsumerTokenManager
    {
        string ConsumerKey { get; }

        string ConsumerSecret { get; }

        /// <summary>The secret of a token, or null when the token is not known.</summary>
        string GetTokenSecret(string token);
    }

    /// <summary>A token manager held in memory.</summary>
    public class InMemoryTokenManager : IConsumerTokenManager
    {
        private readonly Dictionary<string, string> _tokenSecrets = new Dictionary<string, string>();

        public InMemoryTokenManager(string consumerKey, string consumerSecret)
        {
            ConsumerKey = consumerKey;
            ConsumerSecret = consumerSecret;
        }

        public string ConsumerKey { get; private set; }

        public string ConsumerSecret { get; private set; }

        public void StoreAccessToken(string token, string tokenSecret)
        {
            _tokenSecrets[token] = tokenSecret;
        }

        public string GetTokenSecret(string token)
        {
            string secret;
            return _tokenSecrets.TryGetValue(token, out secret) ? secret : null;
        }
    }
}

namespace DotNetOpenAuth.OAuth
{
    /// <summary>An OAuth consumer of a desktop application, over its token manager.</summary>
    public class DesktopConsumer
    {
        public DesktopConsumer(IConsumerTokenManager tokenManager)
        {
            if (tokenManager == null)
            {
                throw new ArgumentNullException("tokenManager");
            }
            TokenManager = tokenManager;
        }

        public IConsumerTokenManager TokenManager { get; private set; }
    }
}

namespace DotNetOpenAuth.Messaging
{
    /// <summary>A message could not be built or read.</summary>
    [Serializable]
    public class ProtocolException : Exception
    {
        public ProtocolException(string message, Exception inner) : base(message, inner) { }
    }
}
