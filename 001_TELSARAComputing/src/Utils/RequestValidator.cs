/*
 * Guards required request fields by throwing HydrogenApiException with "Missing required
 * arguments: <name>." when a value is null or an empty string.
 */
#region

using TELSARA.Computing.Models;

#endregion

namespace TELSARA.Computing.Utils
{
    public static class RequestValidator
    {
        private const string MissingRequiredArgumentMessageFormat = "Missing required arguments: {0}.";

        public static void ValidateRequired(string name, object value)
        {
            if (value == null)
            {
                throw new HydrogenApiException(string.Format(MissingRequiredArgumentMessageFormat, name));
            }

            // Only values whose exact type is string get the empty check, so "" fails while " "
            // and any other non-null object pass.
            if (value.GetType() == typeof (string))
            {
                var stringValue = value as string;
                if (string.IsNullOrEmpty(stringValue))
                {
                    throw new HydrogenApiException(string.Format(MissingRequiredArgumentMessageFormat, name));
                }
            }
        }
    }
}
