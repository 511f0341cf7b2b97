/*
 * Checks OAuthUtil.GetOAuthHeader by rebuilding the HMAC-SHA1 signature from the oauth parameters
 * the header itself reports, plus the query and form values, and comparing the result with the
 * header's oauth_signature.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using TELSARA.Common.Utils;
using Xunit;

namespace TELSARA.Tests
{
    public class OAuthUtilTests
    {
        private static Dictionary<string, string> ParseHeader(string header)
        {
            Assert.StartsWith("OAuth ", header);
            // Takes every key="value" pair after the "OAuth " prefix and percent-decodes each
            // value.
            return Regex.Matches(header, "(\\w+)=\"([^\"]*)\"").Cast<Match>()
                .ToDictionary(m => m.Groups[1].Value, m => Uri.UnescapeDataString(m.Groups[2].Value));
        }

        private static string Signature(string baseString, string key)
        {
            using (var hmac = new HMACSHA1(Encoding.ASCII.GetBytes(key)))
            {
                return Convert.ToBase64String(hmac.ComputeHash(Encoding.ASCII.GetBytes(baseString)));
            }
        }

        [Theory]
        [InlineData(null, null)]
        [InlineData("token-1", "token secret")]
        public void SignatureCoversMethodUrlQueryFormAndOAuthParameters(string token, string tokenSecret)
        {
            var uri = new Uri("http://127.0.0.1:8080/worker/v2/w1?format=json&name=a+b&z=%C3%A9");
            var form = new Dictionary<string, string> { { "family", "calc/1" } };

            var oauth = ParseHeader(OAuthUtil.GetOAuthHeader(uri, "consumer", "consumer secret", token, tokenSecret, "PUT", form));

            // oauth_token appears only when a token is passed.
            Assert.Equal(token != null, oauth.ContainsKey("oauth_token"));
            Assert.Equal("HMAC-SHA1", oauth["oauth_signature_method"]);
            // These are the expected normalized pairs: "+" in the query becomes %20, "/" in the
            // form value becomes %2F, and the UTF-8 escape %C3%A9 stays as it is.
            var parameters = new List<string> { "format=json", "name=a%20b", "z=%C3%A9", "family=calc%2F1" };
            parameters.AddRange(oauth.Where(p => p.Key != "oauth_signature")
                .Select(p => p.Key + "=" + Uri.EscapeDataString(p.Value)));
            // The whole key=value strings are sorted ordinally; the base string is then the
            // method, the escaped URL without its query, and the escaped joined pairs.
            parameters.Sort(StringComparer.Ordinal);
            string baseString = "PUT&" + Uri.EscapeDataString("http://127.0.0.1:8080/worker/v2/w1") + "&"
                                + Uri.EscapeDataString(string.Join("&", parameters));
            // The signing key is the escaped consumer secret, then "&", then the escaped token
            // secret, with nothing after "&" when there is no token.
            string key = "consumer%20secret&" + (tokenSecret == null ? "" : "token%20secret");
            Assert.Equal(Signature(baseString, key), oauth["oauth_signature"]);
        }
    }
}
