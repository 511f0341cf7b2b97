/*
 * Converts DateTime properties to and from integer millisecond counts in JSON by scaling
 * milliseconds to ticks and shifting by a fixed tick offset.
 */
using System;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace TELSARA.Computing.Json
{
    /// <summary>
    /// Newtonsoft.Json implements an ISO date converter, this JsonConverter will convert dates to/from Unix epoch milliseconds.
    /// </summary>
    public class UnixDateTimeConverter : DateTimeConverterBase
    {
        /// <summary>
        /// Added when reading and subtracted when writing; using the same constant both ways keeps
        /// a round trip stable to the millisecond.
        /// </summary>
        static readonly Int64 _initialJavaScriptDateTicks = 621355968000000000;        

        public override Object ReadJson(JsonReader reader, Type objectType, Object existingValue, JsonSerializer serializer)
        {
            if (reader.TokenType != JsonToken.Integer)
            {
                throw new Exception(String.Format("Unexpected token parsing date. Expected Integer, got {0}.", reader.TokenType));
            }

            var milliseconds = (Int64)reader.Value;

            // Example: 1500 ms gives 1500 × 10,000 = 15,000,000 ticks past the offset, returned as
            // a UTC DateTime.
            return new DateTime(milliseconds * TimeSpan.TicksPerMillisecond + _initialJavaScriptDateTicks, DateTimeKind.Utc);
        }

        public override void WriteJson(JsonWriter writer, Object value, JsonSerializer serializer)
        {
            if (!(value is DateTime))
            {
                throw new Exception("Expected date object value.");
            }

            var dateTime = (DateTime)value;
            // Local and unspecified kinds are converted to UTC first, so an Unspecified value is
            // treated as local time.
            dateTime = dateTime.ToUniversalTime();

            // Integer division drops sub-millisecond ticks: 15,009,999 ticks past the offset are
            // written as 1500.
            var milliseconds = (dateTime.Ticks - _initialJavaScriptDateTicks) / TimeSpan.TicksPerMillisecond;
                        
            writer.WriteValue(milliseconds);
        }
    }
}
