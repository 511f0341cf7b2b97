/*
 * Checks the Newtonsoft.Json mapping of the RenbeTo job types: which JSON keys they write, that a
 * write-then-read round trip keeps every value, and what TwoLegged defaults to.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using RenbeTo;
using Xunit;

namespace TELSARA.Tests
{
    public class RenbeToTests
    {
        [Fact]
        public void JobParametersRoundTripThroughTheWireKeys()
        {
            var job = new JobParameters
            {
                Input = "in.dwg",
                FileName = "road.imx",
                TwoLegged = false,
                Settings = new JobSettings
                {
                    JobType = JobType.Stage2,
                    UnitType = UnitType.Imperial,
                    Description = "second pass",
                    Stage1JobId = "job-1",
                    ClientFileInfo = new ClientFileInfo
                    {
                        Alignments = new System.Collections.Generic.List<Info> { new Info { Name = "A1", StartStation = "0+00", EndStation = "12+50" } }
                    },
                },
            };

            var wire = JObject.Parse(JsonConvert.SerializeObject(job));
            // Property names map to lower-case wire keys, with "two-legged" hyphenated, and nested
            // objects such as settings and clientfileinfo follow the same rule.
            Assert.False((bool)wire["two-legged"]);
            Assert.Equal("job-1", (string)wire["settings"]["stage1jobid"]);
            Assert.Equal("12+50", (string)wire["settings"]["clientfileinfo"]["alignments"][0]["endstation"]);

            // Reading the wire text back must restore the enums and the nested alignment list.
            var back = JsonConvert.DeserializeObject<JobParameters>(wire.ToString());
            Assert.Equal("road.imx", back.FileName);
            Assert.False(back.TwoLegged);
            Assert.Equal(JobType.Stage2, back.Settings.JobType);
            Assert.Equal(UnitType.Imperial, back.Settings.UnitType);
            Assert.Equal("A1", back.Settings.ClientFileInfo.Alignments[0].Name);
        }

        [Fact]
        public void InputIndexJsonReadsItsKeysAndDefaultsToTwoLegged()
        {
            // InputIndexJson uses keys that contain spaces, and this JSON has no two-legged key at
            // all.
            var index = JsonConvert.DeserializeObject<InputIndexJson>(
                "{\"signed for\":\"bob\",\"job id\":\"j-9\",\"submitted by\":\"ann\",\"settings\":{\"description\":\"d\"}}");

            Assert.Equal("bob", index.SignedFor);
            Assert.Equal("j-9", index.JobId);
            Assert.Equal("ann", index.SubmittedBy);
            Assert.Equal("d", index.Settings.Description);
            // With the key absent, TwoLegged is true both on InputIndexJson and on an empty
            // JobParameters.
            Assert.True(index.TwoLegged);
            Assert.True(JsonConvert.DeserializeObject<JobParameters>("{}").TwoLegged);

            // Writing the object again emits the spaced key and the defaulted two-legged flag.
            var wire = JObject.Parse(JsonConvert.SerializeObject(index));
            Assert.Equal("j-9", (string)wire["job id"]);
            Assert.True((bool)wire["two-legged"]);
        }
    }
}
