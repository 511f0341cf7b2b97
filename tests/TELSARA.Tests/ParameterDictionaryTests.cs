/*
 * Covers how ParameterDictionary turns request values into strings, and how a request's Validate
 * guards Execute.
 */
using System;
using System.Globalization;
using System.Threading;
using TELSARA.Computing;
using TELSARA.Computing.Models;
using TELSARA.Computing.Requests;
using Xunit;

namespace TELSARA.Tests
{
    public class ParameterDictionaryTests
    {
        [Fact]
        public void ValuesBecomeInvariantStringsAndEmptyOnesAreLeftOut()
        {
            var culture = Thread.CurrentThread.CurrentCulture;
            // German culture writes 1.5 as "1,5", so the expected "1.5" proves invariant
            // formatting; the old culture is restored in finally.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                var parameters = new ParameterDictionary
                {
                    { "none", (object)null },
                    { "empty", "" },
                    { "flag", (bool?)true },
                    { "when", (DateTime?)new DateTime(2024, 3, 5, 14, 7, 9) },
                    { "ratio", (double?)1.5 },
                    { "count", (long?)1234567 },
                    { "state", WorkerState.Running },
                    { "plain", DayOfWeek.Monday },
                };

                // Null and empty values are dropped rather than stored as empty strings.
                Assert.False(parameters.ContainsKey("none"));
                Assert.False(parameters.ContainsKey("empty"));
                Assert.Equal("true", parameters["flag"]);
                // Dates use the pattern yyyy-MM-dd HH:mm:ss, and booleans are written in lower
                // case.
                Assert.Equal("2024-03-05 14:07:09", parameters["when"]);
                Assert.Equal("1.5", parameters["ratio"]);
                Assert.Equal("1234567", parameters["count"]);
                // WorkerState is written in lower case, while another enum keeps its member name
                // as declared.
                Assert.Equal("running", parameters["state"]);
                Assert.Equal("Monday", parameters["plain"]);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        [Fact]
        public void ValidateRejectsNullAndEmptyBeforeAnythingIsSent()
        {
            // Nothing listens on port 1: a request that got past validation would fail with a web error.
            var client = new HydrogenClient("http://127.0.0.1:1", "key", "secret");

            var missing = Assert.Throws<HydrogenApiException>(() => client.Execute(new WorkerGetByIdRequest(null)));
            // The message names the missing property, which shows the failure came from validation
            // and no request was attempted.
            Assert.Equal("Missing required arguments: WorkerId.", missing.Message);
            Assert.Throws<HydrogenApiException>(() => new WorkerGetByIdRequest("").Validate());
            // A single space passes: only null and empty are rejected.
            new WorkerGetByIdRequest(" ").Validate();
        }
    }
}
