/*
 * Polls the GSM export folder and handles one XML job per call. CheckforXMLFile takes the first
 * file in the comparer's order. If its name carries the phone type, the file is parsed and then
 * archived; otherwise it is moved to the error folder. XMLReadFile walks the job with an
 * XmlReader, fills the public strings (sender, PIN, send command, a numbered cfg list, memory
 * numbers), then raises GetSMS so a subscriber can read them off this object. The folder paths are
 * the static fields set by RegistryFunc.regOptions, so that must run before the first poll.
 */
using System;
using System.Diagnostics;
using System.Threading;
using System.IO;

namespace ReadXMLFILE
{
    class ReadXML
    {
        
        /// <summary>
        /// Raised once per parsed job, after every string is set; subscribers read the results from
        /// this object's fields, since the event arguments carry no job data.
        /// </summary>
        public event EventHandler GetSMS;
        public string strPhoneNum;
        public string strPinCode;
        public string strCFG_Parm;
        public string strPnum;
        public string strLTIME;
        public string strSTIME;
        public string strRCODE;
        public string strRLYDUR;
        public int intlength;
        public string strPTType;
        public string strSendCommand;
        /// <summary>
        /// Cleared when the export folder is empty or a 99 job is consumed; while it is true, a 99
        /// job is deleted without ending the process.
        /// </summary>
        public bool isFirstMainFormload;

        public class MyEventArgs : EventArgs
        {
            public string m_id;
        }

        /// <summary>
        /// The same argument object goes with every GetSMS raise, and its m_id is never assigned in
        /// this class.
        /// </summary>
        MyEventArgs e1 = new MyEventArgs();
        private Parser.Parse ParseError = new Parser.Parse();

        public void CheckforXMLFile()
        {
            DirectoryInfo dirInfo;
            FileInfo[] FileInfos;
            string[] FileNames;
            int intFileLength;
            dirInfo = new DirectoryInfo(GSM_GPI.RegistryFunc.GSMXMLOUTPath);

            // Get a file list. The GetFiles method accepts 
            // wildcards.
            FileInfos = dirInfo.GetFiles("*.xml");

            // Sort the files.
            System.Array.Sort(FileInfos, new CompareFile.clsCompareFileInfo().Compare);

            // Dynamically create an array to hold the file names.
            FileNames = new string[FileInfos.GetLength(0)];
            // The array is sized for every file found, but only its first slot is filled, so each
            // call handles at most one job.
            intFileLength = FileNames.GetLength(0);

            // Copy the first file name into the array.
            if (intFileLength != 0)
            {
                FileNames[0] = FileInfos[0].Name;

                string strfileName;

                try
                {
                    strfileName = FileNames[0];
                    // Only names whose characters 4 to 6 read "011" are processed; any other file,
                    // a name shorter than seven characters too, goes to the error folder so that it
                    // does not hold up the jobs after it.
                    if ((strfileName != ".") & (strfileName != "..") && strfileName.Length >= 7 && (strfileName.Substring(4,3) == Parser.Parse.PHONETYPE))
                    {
                        // Parsing and the GetSMS raise both finish before the file is moved out of
                        // the export folder.
                        XMLReadFile(strfileName);
                        System.Threading.Thread.Sleep(250);

                        // If the archive already holds a file of that name, the job is only
                        // deleted, because File.Copy without overwrite would throw against the
                        // existing copy.
                        if (System.IO.File.Exists(GSM_GPI.RegistryFunc.sXMLPath + GSM_GPI.RegistryFunc.sXMLArchive + "\\" + strfileName))
                        {
                            System.IO.File.Delete(GSM_GPI.RegistryFunc.GSMXMLOUTPath + "\\" + strfileName);
                        }
                        else
                        {
                            MovePhoneDoc(GSM_GPI.RegistryFunc.GSMXMLOUTPath + "\\" + strfileName, GSM_GPI.RegistryFunc.sXMLPath + GSM_GPI.RegistryFunc.sXMLArchive + "\\" + strfileName);
                        }



                    }
                    else
                    {
                        // Rejected files are moved rather than deleted, so they can still be
                        // inspected in the error folder.
                        MovePhoneDoc(GSM_GPI.RegistryFunc.GSMXMLOUTPath + "\\" + strfileName, GSM_GPI.RegistryFunc.sXMLPath + GSM_GPI.RegistryFunc.sXMLError + "\\" + strfileName);
                    }
                }
                catch (Exception ex)
                {
                    // On an exception here the file may remain in the export folder and is picked
                    // again on the next call.
                    ParseError.CreateError(ex.ToString(), "Check for XML");
                }

            }
            else
            {
                isFirstMainFormload = false;
            }
        }

        /// <summary>
        /// Moves by copy then delete, never overwriting the destination. Any failure is swallowed:
        /// a failed copy leaves the source in place, and a failed delete leaves the file in both
        /// folders. On the machine named in the check nothing is moved at all.
        /// </summary>
        public void MovePhoneDoc(string Source, string Dest)
        {

            try
            {
                if (System.Environment.MachineName != "DEVBOX-PC")
                {
                    System.IO.File.Copy(Source, Dest);
                    System.IO.File.Delete(Source);
                }
            }
            catch (Exception)
            {
            }
        }

        private void GETXMLinfo(System.Object sender, System.EventArgs e)
        {

        }

        /// <summary>
        /// Each name's index is the number written into strCFG_Parm, so reordering this list
        /// changes the output; DialDelay, at index 1, is written as "1=value".
        /// </summary>
        private string[] CFG = new string[] {"MyNumberSending","DialDelay",
"RingCadence","ToneRegion","TapiVoiceCompat","CallRestrications",
"CallTimeRestrications","AutoDial","CallProgressMode",
"AutomaticSendingSMsStat","SMSEnable","KeyboardType","MaxDialledNumberLen",
"typeOfRelay","RemoteActivationRelay","ActivateRelayRingIndication",
"PowerSupplyType","AutomaticSendCalllogThreshold","AutoTimedSendCallLog",
"EarpieceLevel","MicGain","VoicePromptLevel","ErrorConditions","CallLogEnable",
"TonesLevel"};

        public void XMLReadFile(string strFileName)
        {

            strCFG_Parm = "";
            strPnum = "";
            // Nothing of an earlier file is sent again with this one.
            strPhoneNum = strPinCode = strSendCommand = strLTIME = strSTIME = strRCODE = strRLYDUR = "";
            // Marks whether a cfg value has been written yet; only the first one carries the "cfg"
            // prefix.
            bool strCFGfirstpass = false;
            string sLastCharatCFG = "";
            try
            {
                using (System.Xml.XmlReader reader = System.Xml.XmlReader.Create(GSM_GPI.RegistryFunc.GSMXMLOUTPath + "\\" + strFileName))
                {
                    while (reader.Read())
                    {
                        // Only detect start elements.
                        if (reader.IsStartElement())
                        {
                            //first Process Type is 99
                            //we must shutdown this program without 
                            // processing anything else
                            if (reader.Name == "ProcessType" && reader.GetAttribute("PTType") == "99")
                            {
                                // The reader is closed first so the file is no longer open when it
                                // is deleted.
                                reader.Close();
                                System.IO.File.Delete(GSM_GPI.RegistryFunc.GSMXMLOUTPath + "\\" + strFileName);
                                if (isFirstMainFormload == false)
                                {
                                    System.Environment.Exit(0);
                                    System.Windows.Forms.Application.Exit();
                                }
                                else
                                {
                                    isFirstMainFormload = false;
                                }
                                // The file is already gone at this point, so the caller's later
                                // move fails and the failure is swallowed inside MovePhoneDoc.
                                return;
                            }


                            if (reader.Name == "ProcessType")
                            {
                                strPTType = reader.GetAttribute("PTType");
                            }

                            if (reader.Name == "Sender")
                            {
                                // Read moves onto the element's text node, whose Value is the
                                // element text.
                                if (reader.Read())
                                    strPhoneNum = reader.Value.Trim();
                            }
                            if (reader.Name == "PinCode")
                            {
                                if (reader.Read())
                                    strPinCode = reader.Value.Trim();

                            }

                            if (reader.Name == "SendCommand")
                            {
                                if (reader.Read())
                                    strSendCommand = reader.Value.Trim();
                            }

                            // Traced: DialDelay=5 then ToneRegion=2 give "cfg1=5,3=2,". Empty
                            // elements are skipped, and their index does not appear in the list.
                            for (int intCnt = 0; intCnt < (CFG.Length); intCnt++)
                            {
                                if (reader.Name == CFG[intCnt])
                                {
                                    if (reader.Read())
                                    {
                                        string strCFGValue = reader.Value;
                                        if (strCFGValue != "")
                                        {
                                            if ((strCFGfirstpass == false))
                                            {
                                                strCFG_Parm = strCFG_Parm + "cfg" + intCnt + "=" + reader.Value.Trim() + ",";
                                                strCFGfirstpass = true;
                                            }
                                            else
                                            {
                                                strCFG_Parm = strCFG_Parm + intCnt + "=" + reader.Value.Trim() + ",";
                                            }
                                        }

                                    }
                                }
                            }

                            if (reader.Name == "LTime")
                            {
                               
                                    if (reader.Read())
                                        strLTIME = "LTIME=" + reader.Value.Trim();                                
                            }

                            if (reader.Name == "STime")
                            {


                                if (reader.Read())
                                    strSTIME = "STIME=" + reader.Value.Trim();
                            }

                            if (reader.Name == "RCODE")
                            {

                                if (reader.Read())
                                    strRCODE = "RCODE=" + reader.Value.Trim();
                            }

                            if (reader.Name == "RLYDUR")
                            {

                                if (reader.Read())
                                    strRLYDUR = "RLYDUR=" + reader.Value.Trim();
                            }

                            // Each Memory element needs attributes. Its MemoryID attribute is
                            // read, then the reader descends to MemoryNumber for the number.
                            // Traced: ID 0 with 555 then ID 1 with 777 give "PNUM0=555,1=777". An
                            // entry whose ID is not 0 always starts with a comma.
                            if (reader.Name == "Memory")
                            {
                                if (reader.HasAttributes)
                                {
                                    string MemoryID;
                                    string MemoryNumber;
                                    MemoryID = reader.GetAttribute("MemoryID");
                                    reader.MoveToContent();
                                    reader.ReadToDescendant("MemoryNumber");
                                    MemoryNumber = reader.ReadString();


                                    if (MemoryID == "0")
                                    {
                                        strPnum = strPnum + "PNUM" + MemoryID + "=" + MemoryNumber;
                                    }
                                    else
                                    {
                                        strPnum = strPnum + "," + MemoryID + "=" + MemoryNumber;
                                    }
                                }
                            }
                        }
                    }
                    // The trailing comma is trimmed, and the four time and relay strings are
                    // appended only when at least one cfg value was written. Traced: "cfg1=5,3=2,"
                    // becomes "cfg1=5,3=2;LTIME=x;;;" when only LTime is present. With no cfg
                    // values, strCFG_Parm stays empty.
                    intlength = strCFG_Parm.Length;
                    if (intlength > 0)
                    {
                        sLastCharatCFG = strCFG_Parm.Substring(intlength - 1, 1);
                    }


                    if (sLastCharatCFG == ",")
                    {

                        strCFG_Parm = strCFG_Parm.Substring(0, intlength - 1);
                        // The LTIME, STIME, RCODE and RLYDUR strings are empty when the file lacks
                        // those elements.
                        strCFG_Parm = strCFG_Parm + ";" + strLTIME + ";" + strSTIME + ";" + strRCODE + ";" + strRLYDUR;
                    }

                    // Subscribers read strCFG_Parm, strPnum and the other fields from this
                    // instance during this call.
                    GetSMS(this, e1);   //call my method in the main form
                }//using
            }
            catch (Exception ex)
            {
                // Any failure while parsing, including in the GetSMS handler, is logged here. The
                // caller still goes on to archive the file.
                ParseError.CreateError(ex.ToString(), "1056");
            }//try


        }//XMLReadFile
    }//class
}//namespace
