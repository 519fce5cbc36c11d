/*
 * Turns the values Parse filled into one indented XML file per reply, with a GSMPhone root,
 * written to Parse.XMLInFolder. The caller sets the public fields, gives the sender through
 * SetSender, then calls ProcessXML once. Each file name adds the time to the millisecond and a
 * counter that all instances share. WriteValue drops null or empty values, so an unset field
 * leaves no element. WriteList turns two-column name/value tables into one element per filled row.
 */
using System;
using System.IO;
using System.Xml;

namespace CreateXMLFile
{
    /// <summary>
    /// Holds what Parse read from one SMS reply and writes it as one XML file in Parse.XMLInFolder.
    /// </summary>
    public class CreateXML
    {
        /// <summary>
        /// Header values, each written by WriteValue as an element of the same name and left out
        /// when null or empty; ProcessType instead goes into the PTType attribute of a ProcessType
        /// element that is always written.
        /// </summary>
        public string ApplicationID;
        public string ApplicationVersion;
        public string EventDate;
        public string EventTime;
        public string ProcessType;

        /// <summary>
        /// Single values of a reply; strPrResult also decides whether a ProcessResult element
        /// appears, and strPrDescription is written only together with it.
        /// </summary>
        public string strLTime;
        public string strSTime;
        public string strRcode;
        public string strConfigResponse;
        public string strVersion;
        public string strRLYDur;
        public string strPrResult;
        public string strPrDescription;
        /// <summary>
        /// Number of call log entries to write; the loop also stops at the length of CallTime, so a
        /// count above it writes only as many as CallTime holds, and zero writes none.
        /// </summary>
        public int strCallLogNum;

        /// <summary>
        /// When set, must hold at least three entries: index 0 and 1 become FREQ1 and FREQ2, and
        /// index 2 becomes Modulation.
        /// </summary>
        public string[] RFreq;
        /// <summary>
        /// Tables with the element name in column 0 and its value in column 1, where rows with an
        /// empty name are skipped. Status tables go inside a StatusN group, CFGList rows go
        /// straight under the root, and MemoryList rows become Memory elements with column 0 as
        /// MemoryID.
        /// </summary>
        public string[,] Status0List;
        public string[,] Status1List;
        public string[,] Status2List;
        public string[,] Status3List;
        public string[,] Status4List;
        public string[,] Status5List;
        public string[,] CFGList;
        public string[,] MemoryList;

        /// <summary>
        /// Parallel arrays with one entry per call, read at the same index; each must be at least
        /// as long as the number of calls written, which strCallLogNum and CallTime's length bound.
        /// </summary>
        public string[] CallDate;
        public string[] CallTime;
        public string[] CallType;
        public string[] OutCome;
        public string[] CallPhoneNumber;
        public string[] Duration;
        public string[] TimeToOutCome;

        string strSender;
        /// <summary>
        /// Static, so the counter keeps rising across every instance for the life of the process;
        /// Interlocked gives each increment a distinct value even from several threads, and D6 pads
        /// it, for example 1 becomes 000001.
        /// </summary>
        static int intFileCount;

        public void SetSender(string sender)
        {
            strSender = sender;
        }

        public void ProcessXML()
        {
            // The type code stands at characters 5 to 7 of the name, as in the job files; the time
            // and a counter keep every name apart.
            string strFileName = "GSMR" + Parser.Parse.PHONETYPE + DateTime.Now.ToString("yyyyMMddHHmmssfff")
                + "_" + System.Threading.Interlocked.Increment(ref intFileCount).ToString("D6") + ".xml";
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;

            // The using block disposes the writer, which flushes and closes the file after the
            // root element ends.
            using (XmlWriter writer = XmlWriter.Create(Path.Combine(Parser.Parse.XMLInFolder, strFileName), settings))
            {
                writer.WriteStartElement("GSMPhone");
                WriteValue(writer, "ApplicationID", ApplicationID);
                WriteValue(writer, "ApplicationVersion", ApplicationVersion);
                WriteValue(writer, "EventDate", EventDate);
                WriteValue(writer, "EventTime", EventTime);
                WriteValue(writer, "Sender", strSender);

                writer.WriteStartElement("ProcessType");
                writer.WriteAttributeString("PTType", ProcessType);
                writer.WriteEndElement();
                // ProcessResult is written only when a result code is set; the settings test
                // checks that it is absent for a normal reply.
                if (!string.IsNullOrEmpty(strPrResult))
                {
                    writer.WriteStartElement("ProcessResult");
                    writer.WriteAttributeString("PRResult", strPrResult);
                    writer.WriteAttributeString("PRDescription", strPrDescription);
                    writer.WriteEndElement();
                }

                WriteValue(writer, "LTime", strLTime);
                WriteValue(writer, "STime", strSTime);
                WriteValue(writer, "RCODE", strRcode);
                WriteValue(writer, "ConfigResponse", strConfigResponse);
                WriteValue(writer, "Version", strVersion);
                WriteValue(writer, "RLYDUR", strRLYDur);
                if (RFreq != null)
                {
                    WriteValue(writer, "FREQ1", RFreq[0]);
                    WriteValue(writer, "FREQ2", RFreq[1]);
                    WriteValue(writer, "Modulation", RFreq[2]);
                }

                WriteList(writer, "Status0", Status0List);
                WriteList(writer, "Status1", Status1List);
                WriteList(writer, "Status2", Status2List);
                WriteList(writer, "Status3", Status3List);
                WriteList(writer, "Status4", Status4List);
                WriteList(writer, "Status5", Status5List);
                // A null group writes the configuration rows directly under GSMPhone, so a row
                // (DialDelay, 5) becomes <DialDelay>5</DialDelay>.
                WriteList(writer, null, CFGList);

                // The null check sits in the loop condition, so a missing table writes nothing.
                for (int i = 0; MemoryList != null && i < MemoryList.GetLength(0); i++)
                {
                    if (!string.IsNullOrEmpty(MemoryList[i, 0]))
                    {
                        writer.WriteStartElement("Memory");
                        writer.WriteAttributeString("MemoryID", MemoryList[i, 0]);
                        writer.WriteElementString("MemoryNumber", MemoryList[i, 1]);
                        writer.WriteEndElement();
                    }
                }

                // Call entries come last. Within each CallLog the seven values keep this fixed
                // order, which the call log test compares against, and an empty value drops its
                // element.
                for (int i = 0; i < strCallLogNum && CallTime != null && i < CallTime.Length; i++)
                {
                    writer.WriteStartElement("CallLog");
                    WriteValue(writer, "CallDate", CallDate[i]);
                    WriteValue(writer, "CallTime", CallTime[i]);
                    WriteValue(writer, "CallType", CallType[i]);
                    WriteValue(writer, "OutCome", OutCome[i]);
                    WriteValue(writer, "CallPhoneNumber", CallPhoneNumber[i]);
                    WriteValue(writer, "Duration", Duration[i]);
                    WriteValue(writer, "TimeToOutCome", TimeToOutCome[i]);
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
        }

        static void WriteValue(XmlWriter writer, string strName, string strValue)
        {
            // Skipping empty values keeps optional fields out of the file rather than writing
            // empty elements.
            if (!string.IsNullOrEmpty(strValue))
            {
                writer.WriteElementString(strName, strValue);
            }
        }

        /// <summary>
        /// Writes each filled row as an element named by column 0 holding column 1, inside a
        /// group element when one is named and a row is filled.
        /// </summary>
        static void WriteList(XmlWriter writer, string strGroup, string[,] list)
        {
            // The group element opens at the first filled row, so a table with no filled rows
            // writes no empty group.
            bool bolGroupOpen = false;
            for (int i = 0; list != null && i < list.GetLength(0); i++)
            {
                if (!string.IsNullOrEmpty(list[i, 0]))
                {
                    if (strGroup != null && !bolGroupOpen)
                    {
                        writer.WriteStartElement(strGroup);
                        bolGroupOpen = true;
                    }
                    // EncodeLocalName escapes characters not allowed in an XML name as _xHHHH_, so
                    // a name such as one starting with a digit still gives a well-formed element.
                    writer.WriteElementString(XmlConvert.EncodeLocalName(list[i, 0]), list[i, 1]);
                }
            }
            // Closes the group only if it was opened, keeping start and end elements paired.
            if (bolGroupOpen)
            {
                writer.WriteEndElement();
            }
        }
    }
}
