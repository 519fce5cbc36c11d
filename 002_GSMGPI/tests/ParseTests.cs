/*
 * Checks the XML that Parse writes for sample SMS replies. Each test gets a fresh folder under the
 * temp path, set as Parse.XMLInFolder and deleted with its files afterwards. Reply feeds a stamp
 * and sender through SSMCTimeStamp, then the text through TXTStringSplit, and loads every file the
 * folder then holds. Parallel runs are turned off for the whole assembly because XMLInFolder and
 * the RegistryFunc settings are static and shared by all tests.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Parser;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GSMGPI.Tests
{
    public class ParseTests : IDisposable
    {
        /// <summary>
        /// A GUID in the name keeps each test's folder apart from other tests and from earlier
        /// runs.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "gsmtest" + Guid.NewGuid().ToString("N"));

        public ParseTests()
        {
            Directory.CreateDirectory(dir);
            Parse.XMLInFolder = dir;
        }

        public void Dispose()
        {
            Directory.Delete(dir, true);
        }

        /// <summary>
        /// Files are ordered by name so the result does not depend on the order the file system
        /// lists them; the default stamp uses the parser's M/d/yyyy h:mm:ss tt form.
        /// </summary>
        XElement[] Reply(string text, string stamp = "12/31/2009 3:30:00 PM")
        {
            Parse parse = new Parse();
            parse.SSMCTimeStamp(stamp, "+447700900123");
            parse.TXTStringSplit(text);
            return Directory.GetFiles(dir).OrderBy(f => f).Select(f => XDocument.Load(f).Root).ToArray();
        }

        static string PTType(XElement x)
        {
            return (string)x.Element("ProcessType").Attribute("PTType");
        }

        [Fact]
        public void StatusReplyWritesStatusRows()
        {
            XElement x = Reply("STAT0,Signal:20,No fault,Now:25").Single();
            Assert.Equal("71", PTType(x));
            // The sender goes in with a leading + and the file holds it without one.
            Assert.Equal("447700900123", (string)x.Element("Sender"));
            Assert.Equal("12/31/2009", (string)x.Element("EventDate"));
            Assert.Equal("3:30:00 PM", (string)x.Element("EventTime"));
            // A second Reply in the same folder returns both files, and Last takes the one sorted
            // last by name; the 24-hour stamp shows the time is passed on as given.
            Assert.Equal("15:30:00", (string)Reply("OK", "12/31/2009 15:30:00").Last().Element("EventTime"));
            XElement status = x.Element("Status0");
            Assert.Equal("20", (string)status.Element("Signal"));
            // The item "No fault" becomes a Fault element with the value No, and "Now:25" becomes
            // TemperatureNow.
            Assert.Equal("No", (string)status.Element("Fault"));
            Assert.Equal("25", (string)status.Element("TemperatureNow"));
        }

        [Fact]
        public void CallLogWritesEachCall()
        {
            // The leading 2 is the call count. The first entry gives date 12/31/09, time 15:30,
            // Terminated, Answered, the number, duration 123 and time to outcome 05. The second,
            // U=T15, gives Unanswered with duration 0 and 15.
            XElement x = Reply("2,0912311530A07700900123T12305,U=T15,").Single();
            Assert.Equal("70", PTType(x));
            XElement[] calls = x.Elements("CallLog").ToArray();
            Assert.Equal(2, calls.Length);
            // Comparing values in order relies on CreateXML writing the seven call fields in a
            // fixed order, with none of them empty.
            Assert.Equal(new[] { "12/31/09", "15:30", "Terminated", "Answered", "07700900123", "123", "05" },
                calls[0].Elements().Select(e => e.Value));
            Assert.Equal(new[] { "12/31/09", "15:30", "Terminated", "Unanswered", "07700900123", "0", "15" },
                calls[1].Elements().Select(e => e.Value));
        }

        [Fact]
        public void SettingsReplyWritesConfigMemoryTimesAndVersion()
        {
            XElement x = Reply("CFG1:5,10:1,PNUM0:0123456789,LTIME:0912311530,STIME:0912311531,VER:2.1").Single();
            Assert.Equal("3", PTType(x));
            // Configuration values sit directly under the root, not inside a group.
            Assert.Equal("5", (string)x.Element("DialDelay"));
            Assert.Equal("1", (string)x.Element("SMSEnable"));
            XElement memory = x.Element("Memory");
            Assert.Equal("0", (string)memory.Attribute("MemoryID"));
            Assert.Equal("0123456789", (string)memory.Element("MemoryNumber"));
            Assert.Equal("0912311530", (string)x.Element("LTime"));
            Assert.Equal("0912311531", (string)x.Element("STime"));
            Assert.Equal("2.1", (string)x.Element("Version"));
            Assert.Null(x.Element("ProcessResult"));
        }

        [Fact]
        public void BareOkIsAConfigResponse()
        {
            XElement x = Reply("OK").Single();
            Assert.Equal("3", PTType(x));
            Assert.Equal("OK", (string)x.Element("ConfigResponse"));
        }

        [Fact]
        public void UnreadableTokenWritesError1010()
        {
            // First is used because the assertions concern only the file that sorts first by name.
            XElement x = Reply("XYZ").First();
            Assert.Equal("70", PTType(x));
            Assert.Equal("1010", (string)x.Element("ProcessResult").Attribute("PRResult"));
            Assert.Equal("XYZ", (string)x.Element("ProcessResult").Attribute("PRDescription"));
        }
    }
}
