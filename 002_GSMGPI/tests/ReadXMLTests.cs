/*
 * Checks how ReadXML.CheckforXMLFile takes job files from the jobs folder, raises GetSMS with the
 * fields it read, and moves each file to the archive or error folder. The constructor builds the
 * folders in a fresh temp directory and points the static RegistryFunc and Parse settings at them.
 * The GetSMS handler only records that the event fired.
 */
using System;
using System.IO;
using System.Linq;
using GSM_GPI;
using ReadXMLFILE;
using Xunit;

namespace GSMGPI.Tests
{
    public class ReadXMLTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "gsmjobs" + Guid.NewGuid().ToString("N"));
        readonly ReadXML readXML = new ReadXML();
        bool bolSMSRaised;

        public ReadXMLTests()
        {
            Directory.CreateDirectory(Path.Combine(dir, "jobs"));
            Directory.CreateDirectory(Path.Combine(dir, "TMA", "Archive"));
            Directory.CreateDirectory(Path.Combine(dir, "TMA", "Error"));
            RegistryFunc.GSMXMLOUTPath = Path.Combine(dir, "jobs");
            // The base folder is given with a trailing separator, and the archive and error
            // folders are named relative to it.
            RegistryFunc.sXMLPath = Path.Combine(dir, "TMA") + "/";
            RegistryFunc.sXMLArchive = "Archive";
            RegistryFunc.sXMLError = "Error";
            Parser.Parse.XMLInFolder = dir;
            readXML.GetSMS += (sender, e) => bolSMSRaised = true;
        }

        public void Dispose()
        {
            Directory.Delete(dir, true);
        }

        string Job(string strName)
        {
            string strPath = Path.Combine(dir, "jobs", strName);
            // A type 3 job with a sender, a pin, two settings, a time and two memory entries with
            // ids 0 and 3.
            File.WriteAllText(strPath, "<GSMJob><ProcessType PTType=\"3\" /><Sender>+447700900999</Sender>"
                + "<PinCode>1234</PinCode><DialDelay>5</DialDelay><SMSEnable>1</SMSEnable><LTime>0912311530</LTime>"
                + "<Memory MemoryID=\"0\"><MemoryNumber>0123</MemoryNumber></Memory>"
                + "<Memory MemoryID=\"3\"><MemoryNumber>0456</MemoryNumber></Memory></GSMJob>");
            return strPath;
        }

        [Fact]
        public void JobFileIsReadSentAndArchived()
        {
            string strPath = Job("JOBS011a.xml");
            readXML.CheckforXMLFile();
            Assert.True(bolSMSRaised);
            Assert.Equal("+447700900999", readXML.strPhoneNum);
            Assert.Equal("1234", readXML.strPinCode);
            // The expected encoding puts the first setting as cfg1=5 and the next as 10=1, joined
            // by a comma, then LTIME=value, with empty sections kept as bare separators; memories
            // follow as PNUM0=0123,3=0456.
            Assert.Equal("cfg1=5,10=1;LTIME=0912311530;;;", readXML.strCFG_Parm);
            Assert.Equal("PNUM0=0123,3=0456", readXML.strPnum);
            // After a successful read the job leaves the jobs folder and sits in Archive under the
            // same name.
            Assert.False(File.Exists(strPath));
            Assert.True(File.Exists(Path.Combine(dir, "TMA", "Archive", "JOBS011a.xml")));

            // A second job with only DialDelay shows that fields from the previous job are not
            // carried over: the phone number is empty and the settings string holds only cfg1=6.
            File.WriteAllText(Path.Combine(dir, "jobs", "JOBS011b.xml"), "<GSMJob><ProcessType PTType=\"3\" /><DialDelay>6</DialDelay></GSMJob>");
            readXML.CheckforXMLFile();
            Assert.Equal("", readXML.strPhoneNum);
            Assert.Equal("cfg1=6;;;;", readXML.strCFG_Parm);
        }

        [Fact]
        public void FilesWithout011MoveToErrorFolderAheadOfTheNextJob()
        {
            // Last write times make the two bad files the oldest. The test expects each call to
            // handle one file, oldest first, so two calls move them to Error without raising
            // GetSMS, and only the third sends the job.
            File.SetLastWriteTime(Job("JOBS008a.xml"), DateTime.Now.AddMinutes(-2));
            File.SetLastWriteTime(Job("a.xml"), DateTime.Now.AddMinutes(-1));
            Job("JOBS011a.xml");
            readXML.CheckforXMLFile();
            readXML.CheckforXMLFile();
            Assert.False(bolSMSRaised);
            // Ordinal ordering makes the expected order fixed, since an uppercase J sorts before a
            // lowercase a.
            Assert.Equal(new[] { "JOBS008a.xml", "a.xml" }, Directory.GetFiles(Path.Combine(dir, "TMA", "Error")).Select(Path.GetFileName).OrderBy(s => s, StringComparer.Ordinal));
            readXML.CheckforXMLFile();
            Assert.True(bolSMSRaised);
        }
    }
}
