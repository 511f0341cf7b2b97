/*
 * Builds an OAuth 1.0 Authorization header. It gathers the protocol parameters, merges them with
 * every query parameter of the URI and any form parameters, and sorts the encoded pairs into a
 * signature base string. It signs that string with HMAC-SHA1, keyed by the two secrets, and adds
 * the signature to the header parameters. UrlEncode is the one percent-encoding used for the
 * pairs, the base string, the key and the header values.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Web;

namespace TELSARA.Common.Utils
{
    /// <summary>
    /// Signs a request with OAuth 1.0 HMAC-SHA1 (RFC 5849) and builds its Authorization header.
    /// </summary>
    public static class OAuthUtil
    {
        /// <summary>
        /// Only these characters pass through UrlEncode unchanged; every other byte becomes %XX.
        /// </summary>
        private const string UnreservedChars = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789-._~";

        /// <summary>
        /// Returns the whole Authorization header value. The token is sent only when an access
        /// token is given (two-legged otherwise); formParameters may be null.
        /// </summary>
        public static string GetOAuthHeader(Uri uri, string consumerKey, string consumerSecret, string accessToken,
                                            string tokenSecret, string httpMethod, IDictionary<string, string> formParameters)
        {
            // Ordinal sorting fixes the order of the header parameters. The nonce (32 hex digits)
            // and the timestamp (whole Unix seconds) differ from call to call.
            var oauthParameters = new SortedDictionary<string, string>(StringComparer.Ordinal)
            {
                { "oauth_consumer_key", consumerKey },
                { "oauth_nonce", Guid.NewGuid().ToString("N") },
                { "oauth_signature_method", "HMAC-SHA1" },
                { "oauth_timestamp", ((long)(DateTime.UtcNow - new DateTime(1970, 1, 1)).TotalSeconds).ToString(CultureInfo.InvariantCulture) },
                { "oauth_version", "1.0" },
            };
            // With no access token, oauth_token is left out of both the base string and the
            // header.
            if (!string.IsNullOrEmpty(accessToken))
            {
                oauthParameters.Add("oauth_token", accessToken);
            }

            // The signature is computed over a copy, and oauth_signature is added to the
            // dictionary only afterwards, so it is never part of its own input.
            var parameters = new List<KeyValuePair<string, string>>(oauthParameters);
            var query = HttpUtility.ParseQueryString(uri.Query);
            // A query item with no name comes back under a null key and is skipped. A repeated
            // name gives one pair per value, so a=1&a=2 gives two pairs.
            foreach (string name in query.AllKeys.Where(k => k != null))
            {
                parameters.AddRange(query.GetValues(name).Select(v => new KeyValuePair<string, string>(name, v)));
            }
            if (formParameters != null)
            {
                parameters.AddRange(formParameters);
            }

            // Pairs are encoded first and then sorted as whole "key=value" strings. Equal names
            // therefore order by their encoded value.
            string normalized = string.Join("&", parameters
                .Select(p => UrlEncode(p.Key) + "=" + UrlEncode(p.Value))
                .OrderBy(p => p, StringComparer.Ordinal));
            // Query and fragment are dropped; the scheme, host, any non-default port and the path
            // remain.
            string baseUrl = uri.GetComponents(UriComponents.SchemeAndServer | UriComponents.Path, UriFormat.UriEscaped);
            string signatureBase = httpMethod.ToUpperInvariant() + "&" + UrlEncode(baseUrl) + "&" + UrlEncode(normalized);
            // A null token secret encodes as empty, so in two-legged calls the key ends in "&".
            string key = UrlEncode(consumerSecret) + "&" + UrlEncode(tokenSecret);

            using (var hmac = new HMACSHA1(Encoding.ASCII.GetBytes(key)))
            {
                oauthParameters.Add("oauth_signature", Convert.ToBase64String(hmac.ComputeHash(Encoding.ASCII.GetBytes(signatureBase))));
            }

            // Each parameter, the signature included, is encoded and quoted, and the parameters
            // are joined by commas with no spaces.
            return "OAuth " + string.Join(",", oauthParameters.Select(p => p.Key + "=\"" + UrlEncode(p.Value) + "\""));
        }

        /// <summary>
        /// Percent-encodes every byte of the UTF-8 text except the unreserved characters of RFC 3986.
        /// </summary>
        private static string UrlEncode(string value)
        {
            var result = new StringBuilder();
            // A null value encodes as empty. Each byte of a multi-byte character is escaped on its
            // own, so "é" gives "%C3%A9".
            foreach (byte b in Encoding.UTF8.GetBytes(value ?? string.Empty))
            {
                if (UnreservedChars.IndexOf((char)b) >= 0)
                {
                    result.Append((char)b);
                }
                else
                {
                    result.Append('%').Append(b.ToString("X2"));
                }
            }
            return result.ToString();
        }
    }
}
