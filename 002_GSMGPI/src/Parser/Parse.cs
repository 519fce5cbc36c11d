/*
 * Turns one text message from a phone into fields of a single CreateXML builder and has the
 * builder write it out. TXTStringSplit is the entry point: it splits the text on commas,
 * semicolons and newlines, resets the builder, and passes each non-empty token with its 1-based
 * position to the status parsers (text starting with STAT), the call-log parser (first token a
 * positive number) or the generic name:value parser; at the end it sets the process type and calls
 * ProcessXML. SSMCTimeStamp fills sender, event date and time on the same builder, and ClearVar
 * leaves those untouched, so they reach the XML that TXTStringSplit writes.
 */
using System;
using System.Reflection;
using System.Globalization;
using CreateXMLFile;

namespace Parser
{
    public class Parse
    {
        /// <summary>
        /// These are public, static and writable, so a change applies to every Parse instance;
        /// TXTStringSplit copies APPLICATIONID into each message and uses ProcessTypePTType as the
        /// process type of configuration replies.
        /// </summary>
        public static string APPLICATIONID = "106";
        public static string PHONETYPE = "011";
        public static string ProcessTypePTType = "3";
        public static string XMLInFolder = "c:\\\\tmaxml\\\\XMLIn\\\\";

        public string AppVersion;

        /// <summary>
        /// Static, so these three are shared by all Parse instances and carry over between calls;
        /// each parser method overwrites strValue and strElementName before reading them.
        /// </summary>
        static string strValue;
        static string sender;
        static string strElementName;
        /// <summary>
        /// TXTStringSplit does not reset this, so a message whose tokens set no process type sends
        /// the value left by the previous call on this instance, or null on the first call.
        /// </summary>
        string strProcessType;

        /// <summary>
        /// Holds call-log phone numbers by token position; ClearVar replaces it with 30 empty slots
        /// on each TXTStringSplit call.
        /// </summary>
        public string[] PhoneNumber;
        /// <summary>
        /// Date parts of each call-log entry, indexed by token position so that a later entry can
        /// copy the parts of the entry before it; positions 0 to 29 fit.
        /// </summary>
        string[] YY = new string[30];
        string[] MM = new string[30];
        string[] DD = new string[30];
        string[] HH = new string[30];
        string[] mm = new string[30];
        /// <summary>
        /// The three-letter prefix that selects how the generic parser stores a token; it keeps its
        /// value across tokens and across calls on the same instance.
        /// </summary>
        string WordName = "";

        /// <summary>
        /// Every parser writes into this one builder, which TXTStringSplit and CreateError hand to
        /// ProcessXML.
        /// </summary>
        CreateXML BuildXML = new CreateXML();

        /// <summary>
        /// Accepts exactly ten digits in the form yyMMddHHmm that make a real calendar date, for
        /// example 0912311530; 0913311530 fails on month 13, and any parse exception yields false.
        /// </summary>
        public bool ValidateDate(string stringDateValue)
        {
            try
            {
                DateTime.ParseExact(stringDateValue, "yyMMddHHmm", CultureInfo.InvariantCulture);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Resets builder fields that an earlier message may have filled, so a message that lacks a
        /// field does not send the old value.
        /// </summary>
        public void ClearVar()
        {
            BuildXML.ProcessType = "";

            BuildXML.strLTime = "";                // Local Time
            BuildXML.strSTime = "";                // System Time

            BuildXML.strRcode = "";                // Radio Code
            BuildXML.strConfigResponse = "";        // Generic Configuration Response
            BuildXML.strVersion = "";              // Version

            BuildXML.strRLYDur = "";               // Duration

            PhoneNumber = new string[30];           // PhoneNumber

            // Call Log
            BuildXML.strCallLogNum = 0;             // No of Calls

            // Process Response
            BuildXML.strPrDescription = "";        // Error 
            BuildXML.strPrResult = "";             // Error Code
            // Relies on TXTStringSplit having just allocated RFreq with three slots.
            BuildXML.RFreq[0] = "";                // Radio Frequency
        }

        /// <summary>
        /// Positions count empty tokens too, so in "A,,B" token B is number 3, and every row index
        /// derived from intI follows that numbering.
        /// </summary>
        public void TXTStringSplit( String text)
        {
            Char[] delimiterChars = { ',',  ';', '\n' };

            // These lists are reallocated on every call, so no list keeps rows from an earlier
            // message; a token whose position maps past these rows throws
            // IndexOutOfRangeException, which the parsers catch and report through CreateError.
            BuildXML.Status0List = new string[11, 2];
            BuildXML.Status1List = new string[6, 2];
            BuildXML.Status2List = new string[15, 2];
            BuildXML.Status3List = new string[3, 2];
            BuildXML.Status4List = new string[1, 2];
            BuildXML.Status5List = new string[1, 2];
            BuildXML.CFGList = new string[26, 2];
            BuildXML.MemoryList = new string[12, 2];
            BuildXML.CallDate = new string[10];
            BuildXML.RFreq = new string[3];
          
            ClearVar();

            // Variables
            int intI = 0;
            int intCallLogCount = 0;
            BuildXML.ApplicationID = APPLICATIONID;
            // The version comes from the assembly that contains this class, so every message
            // reports the parser build that produced it.
            BuildXML.ApplicationVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();        

            int IndexL;
            string[] words = text.Split(delimiterChars);
            // TryParse leaves 0 when the first token is not a whole number, for example "CFG1:5",
            // and that keeps such messages out of the call-log branch.
            Int32.TryParse(words[0], out intCallLogCount);

            foreach (var s in words)
            {
                intI = intI + 1;
                // This tests the whole text, not the token, so every token of a STAT message,
                // empty ones included, goes to Status.
                if (text.StartsWith("STAT"))                                    
                {
                    Status(s, intI, text);
                }
                else if (intCallLogCount > 0 && s.Length > 0)
                {
                    CallLog(s, intI, text);
                }
                else if (s.Length > 0)
                {
                    try
                    {
                        // analyse first 3 chars of the data
                        // Tokens of one or two characters do not change WordName, except an exact
                        // "OK". A shorter token therefore keeps the three-letter prefix of an
                        // earlier token.
                        switch (s.Length)
                        {
                            case 0:  // OK response
                                break;
                            case 1: // OK response
                                break;
                            case 2:  // OK response
                                {
                                    // words[intI - 1] is the current token s, since intI is its
                                    // 1-based position.
                                    if (words[intI - 1] == "OK")
                                    {
                                        WordName = words[intI - 1];
                                    }
                                    break;
                                }                            
                            default:
                                WordName = words[intI - 1].Substring(0, 3);
                                break;
                        }

                        // Add extra points for Radio Frequency Search
                        switch (WordName)
                        {
                            case "PNU":
                                {
                                    break;
                                }
                            // An RFR message carries three bare values; labelling the second and
                            // third gives them a colon, so they are parsed as name:value. The
                            // foreach walks the array by index, so the loop later sees the
                            // labelled strings. A message with fewer than three tokens throws here
                            // and is reported as error 1000.
                            case "RFR":
                                {
                                    words[1] = "FREQ2:" + words[1];
                                    words[2] = "MODUL:" + words[2];
                                    break;
                                }
                            default:
                                {
                                    break;
                                }
                        }

                        // added in 2009/09/21  for more control of inputs
                        if (s.Length > 2 && words[0] != "" && ((WordName != "LTI") && (WordName != "STI") && (WordName != "VER") && (WordName != "RCO") && (WordName != "RLY")))
                        {
                            WordName = words[0].Substring(0, 3);
                        }                      

                        // With no colon, IndexL is -1, so strValue becomes the whole token.
                        IndexL = s.IndexOf(":");
                        strValue = s.Substring(IndexL + 1, s.Length - IndexL - 1);

                        if (IndexL == -1)
                        {
                            // A bare OK or 0 is a configuration acknowledgement; any other bare
                            // token is reported as error 1010 carrying the token text, which
                            // CreateError writes out at once before the loop continues.
                            if (strValue == "OK" || strValue == "0")
                            {
                                BuildXML.strConfigResponse = strValue;

                                strProcessType = ProcessTypePTType;
                                
                            }
                            else
                            {
                                strProcessType = "70";
                                CreateError(strValue, "1010");
                            }
                        }
                        else
                        {
                            // Generates 1st part name
                            strElementName = s.Substring(0, IndexL);

                            // Build XML Attribute Name
                            // Added in 2009/09/21
                            if ((words[0] != "") && (WordName != "LTI") && (words[intI - 1].Length > 2))
                            {
                                switch (words[intI - 1].Substring(0, 3))
                                {
                                    case "CFG":
                                        WordName = words[intI - 1].Substring(0, 3);
                                        break;
                                    case "PNU":
                                        WordName = words[intI - 1].Substring(0, 3);
                                        break;
                                }
                            }

                            // Build the XML Attributes with Values
                            switch (WordName)
                            {
                                case "PNU":
                                    // For example, "PNUM 3:0123" is stored as name "3" and value
                                    // "0123" in row intI - 1; positions past the 12 rows throw and
                                    // are reported as error 1000.
                                    strElementName = strElementName.Replace(" ", "");
                                    strElementName = strElementName.Replace("PNUM", "");
                                    BuildXML.MemoryList[intI - 1, 0] = strElementName;
                                    BuildXML.MemoryList[intI - 1, 1] = strValue;
                                    break;
                                case "CFG":
                                    // The CFG prefix lets PhoneConfig accept both labelled tokens
                                    // ("CFG1:5" becomes CFGCFG1) and bare numbered tokens inside a
                                    // CFG message ("1:5" becomes CFG1).
                                    strElementName = "CFG" + strElementName;
                                    PhoneConfig(strElementName, strValue, intI);
                                    break;
                                case "LTI":
                                    BuildXML.strLTime = strValue;
                                    break;
                                case "STI":
                                    BuildXML.strSTime = strValue;
                                    break;
                                case "RFR":
                                    // RFR values are placed by position, so the message lists the
                                    // first frequency, the second frequency and the modulation in
                                    // that order; positions above 3 are not stored.
                                    switch (intI)
                                    {
                                        case 1:
                                            strElementName = "FREQ1";
                                            BuildXML.RFreq[0] = strValue;
                                            break;
                                        case 2:
                                            strElementName = "FREQ2";
                                            BuildXML.RFreq[1] = strValue;
                                            break;
                                        case 3:
                                            strElementName = "Modulation";
                                            BuildXML.RFreq[2] = strValue;
                                            break;
                                    }
                                    break;
                                case "VER":
                                    BuildXML.strVersion = strValue;
                                    break;
                                case "RCO":
                                    BuildXML.strRcode = strValue;
                                    break;
                                case "RLY":
                                    BuildXML.strRLYDur = strValue;
                                    break;
                                default:
                                    break;
                            }

                            // Re-Define ProcessType as Config
                            strProcessType = ProcessTypePTType;

                        }
                    }
                    catch (Exception x)
                    {
                        CreateError("Error  TXTStringSplit " + x.Message, "1000");
                    }
                }
            }

            // Build XML Header
            try
            {
                // This runs once after all tokens, so the message carries the last process type
                // any token set; an exception here is written out as error 1001.
                CreateProcessType(strProcessType);
                // Write out the XML message
                BuildXML.ProcessXML();
            }
            catch (Exception y)
            {
                CreateError("Error  XMLWriter " + y.Message, "1001");
            }
        }

        /// <summary>
        /// Maps a configuration key to a readable element name and stores it with its value in row
        /// intI - 1 of the 26-row CFGList; an unknown key such as CFG99 is stored unchanged.
        /// </summary>
        void PhoneConfig(string strElement, string strValue, int intI)
        {
            switch (strElement)
            {
                case "CFGCFG0":
                    strElement = "MyNumberSending";
                    break;
                case "CFGCFG1":
                case "CFG1":
                    strElement = "DialDelay";
                    break;
                case "CFGCFG2":
                case "CFG2":
                    strElement = "RingCadence";
                    break;
                case "CFGCFG3":
                case "CFG3":
                    strElement = "ToneRegion";
                    break;
                case "CFGCFG4":
                case "CFG4":
                    strElement = "TapiVoiceCompat";
                    break;
                case "CFGCFG5":
                case "CFG5":
                    strElement = "CallRestrications";
                    break;
                case "CFGCFG6":
                case "CFG6":
                    strElement = "CallTimeRestrications";
                    break;
                case "CFGCFG7":
                case "CFG7":
                    strElement = "AutoDial";
                    break;
                case "CFGCFG8":
                case "CFG8":
                    strElement = "CallProgressMode";
                    break;
                case "CFGCFG9":
                case "CFG9":
                    strElement = "AutomaticSendingSMsStat";
                    break;
                case "CFGCFG10":
                case "CFG10":
                    strElement = "SMSEnable";
                    break;
                case "CFGCFG11":
                case "CFG11":
                    strElement = "KeyboardType";
                    break;
                case "CFGCFG12":
                case "CFG12":
                    strElement = "MaxDialledNumberLen";
                    break;
                case "CFGCFG13":
                case "CFG13":
                    strElement = "TypeOfRelay";
                    break;
                case "CFGCFG14":
                case "CFG14":
                    strElement = "RemoteActivationRelay";
                    break;
                case "CFGCFG15":
                case "CFG15":
                    strElement = "ActivateRelayRingIndication";
                    break;
                case "CFGCFG16":
                case "CFG16":
                    strElement = "PowerSupplyType";
                    break;
                case "CFGCFG17":
                case "CFG17":
                    strElement = "AutomaticSendCalllogThreshold";
                    break;
                case "CFGCFG18":
                case "CFG18":
                    strElement = "AutoTimedSendCallLog";
                    break;
                case "CFGCFG19":
                case "CFG19":
                    strElement = "EarpieceLevel";
                    break;
                case "CFGCFG20":
                case "CFG20":
                    strElement = "MicGain";
                    break;
                case "CFGCFG21":
                case "CFG21":
                    strElement = "VoicePromptLevel";
                    break;
                case "CFGCFG22":
                case "CFG22":
                    strElement = "ErrorConditions";
                    break;
                case "CFGCFG23":
                case "CFG23":
                    strElement = "CallLogEnable";
                    break;
                case "CFGCFG24":
                case "CFG24":
                    strElement = "TonesLevel";
                    break;
                case "CFGCFG25":
                case "CFG25":
                    strElement = "WirelessMode";
                    break;      
                default:
                    break;
            }

            BuildXML.CFGList[intI - 1, 0] = strElement;
            BuildXML.CFGList[intI - 1, 1] = strValue;
        }

        /// <summary>
        /// The timestamp holds the date and the time, separated by spaces. For example,
        /// "12/31/2009 3:30:00 PM" gives the date "12/31/2009" and the time "3:30:00 PM", and
        /// "12/31/2009 15:30:00" the time "15:30:00".
        /// </summary>
        public void SSMCTimeStamp(string TimeStamp, string OriginatingNumber)
        {
            // The sender is stored without its plus sign, so "+123" becomes "123".
            sender = OriginatingNumber;
            sender = sender.Replace("+", "");
            BuildXML.SetSender(sender);

            // Writes the date from mobile phone into the XML
            string[] words;
            //  Split the datestring on spaces.
            char[] charSeparators = new char[] { ' ' };
            // The stamp needs at least one space; without one, words[1] does not exist and
            // IndexOutOfRangeException reaches the caller.
            words = TimeStamp.Split(charSeparators);
            BuildXML.EventDate = words[0];
            // The length check comes first, so a two-part stamp never reads words[2].
            if ((words.Length > 2) && ((words[2] == "AM") || (words[2] == "PM")))
            {
                BuildXML.EventTime = words[1] + " " + words[2];
            }
            else
            {
                BuildXML.EventTime = words[1];
            }
        }

        /// <summary>
        /// Picks the status parser from the first five characters of the whole text, so the text
        /// must be at least five characters long; an unknown STAT number stores nothing but still
        /// sets process type 71 after each token.
        /// </summary>
        void Status(string s, int intI, string text)
        {
            string stemp = text.Substring(0, 5);
            switch (stemp)
            {
                case "STAT0":
                    Status0(s, intI, text);
                    break;
                case "STAT1":
                    Status1(s, intI, text);
                    break;
                case "STAT2":
                    Status2(s, intI, text);
                    break;
                case "STAT3":
                    Status3(s, intI, text);
                    break;
                case "STAT4":
                    Status4(s, intI, text);
                    break;
                case "STAT5":
                    Status5(s, intI, text);
                    break;              
                default:
                    break;
            }

            strProcessType = "71";
        }

        /// <summary>
        /// Token 1 is the STAT0 header and is skipped, so token n fills row n - 2 of the 11-row
        /// Status0List.
        /// </summary>
        void Status0(string s, int intI, string text)
        {
            if (intI == 1)
            {
                return;
            }

            // With no colon, IndexL is -1 and strValue is the whole token, which the bare-word
            // branch below relies on.
            Int32 IndexL = s.IndexOf(":");
            strValue = s.Substring(IndexL + 1, s.Length - IndexL - 1);
            try
            {
                // Without a name before a colon, the token is a bare word: known words become a
                // Fault or Temperature pair, and any other word is stored with itself as both name
                // and value.
                if (IndexL >= 1)
                {
                    strElementName = s.Substring(0, IndexL);
                }
                else
                {
                    strElementName = strValue;
                    switch (strElementName)
                    {
                        case "No fault":
                            strElementName = "Fault";
                            strValue = "No";
                            break;
                        case "Fault":
                            strElementName = "Fault";
                            strValue = "Yes";
                            break;
                        case "Temperature":
                            strElementName = "Temperature";
                            strValue = "Celsius";
                            break;
                        default:
                            break;
                    }
                }

                // A reading such as "Now:23" becomes TemperatureNow with value 23.
                if ((strElementName == "Now") || (strElementName == "Min") || (strElementName == "Max"))
                {
                    strElementName = "Temperature" + strElementName;
                }

                // An empty token gives an empty name and is skipped, which keeps blank positions
                // out of the list.
                if (strElementName != "")
                {
                    BuildXML.Status0List[intI - 2, 0] = strElementName;
                    BuildXML.Status0List[intI - 2, 1] = strValue;
                }
            }
            catch (Exception x)
            {
                CreateError("Error Status 0 " + x.Message, "1002");
            }
        }

        /// <summary>
        /// Same scheme as Status0 without the word mapping: tokens without a name before a colon
        /// are ignored, and spaces are removed from the name, so "A B:5" is stored as AB. Rows run
        /// to 6.
        /// </summary>
        void Status1(string s, int intI, string text)
        {
            if (intI == 1)
            {
                return;
            }

            Int32 IndexL = s.IndexOf(":");
            strValue = s.Substring(IndexL + 1, s.Length - IndexL - 1);
            if (IndexL >= 1)
            {
                try
                {
                    strElementName = s.Substring(0, IndexL);
                    strElementName = strElementName.Replace(" ", "");
                    BuildXML.Status1List[intI - 2, 0] = strElementName;
                    BuildXML.Status1List[intI - 2, 1] = strValue;
                }
                catch (Exception x)
                {
                    CreateError("Error Status 1 " + x.Message, "1025");
                }
            }
        }

        /// <summary>
        /// Unlike the other status parsers, token 1 here is data: everything up to its first colon
        /// is cut off, so a first token of the form header:code:value leaves code:value. Rows are
        /// therefore intI - 1, and the 15 rows match the numeric codes 0 to 14.
        /// </summary>
        void Status2(string s, int intI, string text)
        {
            if (intI == 1)
            {
                Int32 IndexL = s.IndexOf(":");
                s = s.Substring(IndexL + 1, s.Length - IndexL - 1);
            }

            // After the header is cut, token 1 is parsed like any other token; a first token
            // without a colon is left whole.
            Int32 IndexColon = s.IndexOf(":");
            strValue = s.Substring(IndexColon + 1, s.Length - IndexColon - 1);
            if (IndexColon >= 1)
            {
                try
                {
                    strElementName = s.Substring(0, IndexColon);
                    strValue = strValue.Replace("/", "_");
                }
                catch (Exception x)
                {
                    CreateError("Error Status 2 " + x.Message, "1003");
                }
                // Numeric codes become element names. For codes 7, 8, 9, 12 and 13, the value 0
                // selects the first word and any other value the second. Code 10 maps 0, 1 and 2
                // and leaves other values as they are, and code 11 reports the stuck button
                // number.
                switch (strElementName)
                {
                    case "0":
                        strElementName = "Signal";
                        break;
                    case "1":
                        strElementName = "SupplyVolts";
                        break;
                    case "2":
                        strElementName = "BatteryVolts";
                        break;
                    case "3":
                        strElementName = "NowTemperature";
                        break;
                    case "4":
                        strElementName = "MinTemperature";
                        break;
                    case "5":
                        strElementName = "MaxTemperature";
                        break;
                    case "6":
                        strElementName = "Model_HW_FirmwareVer";
                        break;
                    case "7":
                        strElementName = "HookSwitch";
                        if (strValue == "0")
                            strValue = "On_Hook";
                        else
                            strValue = "Off_Hook";
                        break;
                    case "8":
                        strElementName = "PowerBreak";
                        if (strValue == "0")
                            strValue = "None";
                        else
                            strValue = "Fault";
                        break;
                    case "9":
                        strElementName = "HandsetLoop";
                        if (strValue == "0")
                            strValue = "Pass";
                        else
                            strValue = "Fault";
                        break;
                    case "10":
                        strElementName = "AcousticLoop";
                        if (strValue == "0")
                            strValue = "Pass";
                        else if (strValue == "1")
                            strValue = "Fault";
                        else if (strValue == "2")
                            strValue = "N/A";
                        break;
                    case "11":
                        strElementName = "KeyBoard";
                        if (strValue == "0")
                            strValue = "Pass";
                        else
                            strValue = "Button Stuck " + strValue;
                        break;
                    case "12":
                        strElementName = "CallState";
                        if (strValue == "0")
                            strValue = "Idle";
                        else
                            strValue = "In_Call";
                        break;
                    case "13":
                        strElementName = "BatteryState";
                        if (strValue == "0")
                            strValue = "Pass";
                        else
                            strValue = "Fault";
                        break;
                    case "14":
                        strElementName = "IEMEI";
                        break;
                    default:
                        break;
                }

                try
                {
                    BuildXML.Status2List[intI - 1, 0] = strElementName;
                    BuildXML.Status2List[intI - 1, 1] = strValue;
                }
                catch (Exception x)
                {
                    CreateError("Error Status 2 " + x.Message, "1004");
                }
            }
        }

        /// <summary>
        /// Like Status1 but with 3 rows; errors share code 1025 with Status1, Status4 and Status5.
        /// </summary>
        void Status3(string s, int intI, string text)
        {
            if (intI == 1)
            {
                return;
            }

            Int32 IndexL = s.IndexOf(":");
            strValue = s.Substring(IndexL + 1, s.Length - IndexL - 1);
            if (IndexL >= 1)
            {
                try
                {
                    strElementName = s.Substring(0, IndexL);
                    strElementName = strElementName.Replace(" ", "");
                    BuildXML.Status3List[intI -2, 0] = strElementName;
                    BuildXML.Status3List[intI -2, 1] = strValue;
                }
                catch (Exception x)
                {
                    CreateError("Error Status 3 " + x.Message, "1025");
                }
            }
        }

        /// <summary>
        /// Like Status1 with a single row, and the name gets a Mode prefix, so "X:1" is stored as
        /// ModeX.
        /// </summary>
        void Status4(string s, int intI, string text)
        {
            if (intI == 1)
            {
                return;
            }

            Int32 IndexL = s.IndexOf(":");
            strValue = s.Substring(IndexL + 1, s.Length - IndexL - 1);
            if (IndexL >= 1)
            {
                try
                {
                    strElementName = s.Substring(0, IndexL);
                    strElementName = strElementName.Replace(" ", "");
                    strElementName = "Mode" + strElementName;
                    BuildXML.Status4List[intI - 2, 0] = strElementName;
                    BuildXML.Status4List[intI - 2, 1] = strValue;
                }
                catch (Exception x)
                {
                    CreateError("Error Status 4 " + x.Message, "1025");
                }
            }
        }

        /// <summary>
        /// Like Status1 with a single row, so only token 2 fits; later tokens throw and are
        /// reported as error 1025.
        /// </summary>
        void Status5(string s, int intI, string text)
        {
            if (intI == 1)
            {
                return;
            }

            Int32 IndexL = s.IndexOf(":");
            strValue = s.Substring(IndexL + 1, s.Length - IndexL - 1);
            if (IndexL >= 1)
            {
                try
                {
                    strElementName = s.Substring(0, IndexL);
                    strElementName = strElementName.Replace(" ", "");
                    BuildXML.Status5List[intI - 2, 0] = strElementName;
                    BuildXML.Status5List[intI - 2, 1] = strValue;
                }
                catch (Exception x)
                {
                    CreateError("Error Status 5 " + x.Message, "1025");
                }
            }
        }

        // Create ProcessType
        void CreateProcessType(string strResult)
        {
            BuildXML.ProcessType = strResult;
        }

        /// <summary>
        /// Handles one call-log token: token 1 is the entry count, token 2 the first entry with a
        /// full date, and later tokens are entries that may give only the date parts that changed.
        /// The entry at token n goes to index n - 2 of the builder's call arrays.
        /// </summary>
        void CallLog(string s, int intI, string text)
        {
            // TXTStringSplit only calls this method after the first token has parsed as a positive
            // number, so this conversion succeeds.
            if (intI == 1)
            {
                // Initial values CallLogs: Creates global variables and assigns 
                BuildXML.strCallLogNum = Convert.ToInt32(s);

                // Clear variables
                ClearCallLog();
            }

            // Extract Call Date, Time and Phone Number
            if ((intI == 2) && (s.Length > 6))
            {
                // Call #1
                string IDate = s.Substring(0, 10); //Removes any letter at the end
                // An invalid date drops the entry entirely, leaving its slots in the freshly sized
                // call arrays null.
                if (ValidateDate(IDate))
                {
                    YY[intI] = IDate.Substring(0, 2);
                    MM[intI] = IDate.Substring(2, 2);
                    DD[intI] = IDate.Substring(4, 2);
                    HH[intI] = IDate.Substring(6, 2);
                    mm[intI] = IDate.Substring(8, 2);

                    // "A" Answered or "U" Unanswered or "E" Error or "B" Busy 
                    int CallStatPos = s.IndexOfAny(new char[] { 'A', 'B', 'E', 'U' });
                    string sCallStat = s.Substring(CallStatPos, 1);

                    // "O" Originate or "T" Terminate
                    int CallStatOri = s.IndexOfAny(new char[] { 'O', 'T' });
                    string sCallStatOri = s.Substring(CallStatOri, 1);

                    string Duration = "0";
                    string TimeToOutCome = "0";
                    switch (sCallStat)
                    {
                        case "U":
                            sCallStat = "Unanswered";
                            break;
                        case "A":
                            sCallStat = "Answered";
                            break;
                        case "E":
                            sCallStat = "Error";
                            break;
                        case "B":
                            sCallStat = "Busy";
                            break;
                    }

                    // Any W in the entry marks the number as withheld, replacing the digits.
                    if (s.IndexOf("W") != -1)
                    {
                        PhoneNumber[intI] = "Withheld";
                    }
                    else
                    {
                        PhoneNumber[intI] = s.Substring(CallStatPos + 1, CallStatOri - CallStatPos - 1);
                    }

                    if (sCallStatOri == "O")
                    {
                        sCallStatOri = "Originated";
                    }
                    else
                    {
                        sCallStatOri = "Terminated";
                    }
                    // Only answered calls carry a duration: for them, the last two characters are
                    // the time to outcome and everything between the direction letter and those
                    // two is the duration; otherwise all text after the direction letter is the
                    // time to outcome.
                    if (sCallStat != "Answered")
                    {
                        TimeToOutCome = s.Substring(CallStatOri + 1, s.Length - (CallStatOri + 1));
                    }
                    else
                    {
                        TimeToOutCome = s.Substring(s.Length - 2);
                        Duration = s.Substring(CallStatOri + 1, s.Length - 2 - (CallStatOri + 1));
                    }
                    try
                    {
                        // Dates are written month/day/year from the two-digit parts; an index past
                        // the count given in token 1 throws here and is reported as error 1045.
                        BuildXML.CallDate[intI - 2] = MM[intI] + "/" + DD[intI] + "/" + YY[intI];
                        BuildXML.CallTime[intI - 2] = HH[intI] + ":" + mm[intI];
                        BuildXML.CallType[intI - 2] = sCallStatOri;
                        BuildXML.OutCome[intI - 2] = sCallStat;
                        BuildXML.CallPhoneNumber[intI - 2] = PhoneNumber[intI];
                        BuildXML.Duration[intI - 2] = Duration;
                        BuildXML.TimeToOutCome[intI - 2] = TimeToOutCome;
                    }
                    catch (Exception x)
                    {
                        CreateError("Call log " + x.Message, "1045");
                    }
                }
            }
            else if (intI > 2)
            {
                // More then 2 calls in the logs.  
                // Comma = no change, Semi-colon = minute change, Double semi-colon = hour change, 
                // Triple semi-colon = day change + hour + minute, Quarter semi-colon = month change, day, hour, minutes,
                // Number 1 = Year change, Month, Day, Hour and Minutes.

                // "A" Answered or "U" Unanswered or "E" Error or "B" Busy 
                int CallStatPos = s.IndexOfAny(new char[] { 'A', 'B', 'E', 'U' });
                string sCallStat = s.Substring(CallStatPos, 1);

                // "O" Originate or "T" Terminate
                int CallStatOri = s.IndexOfAny(new char[] { 'O', 'T' });
                string sCallStatOri = s.Substring(CallStatOri, 1);

                string Duration = "0";
                switch (sCallStat)
                {
                    case "U":
                        sCallStat = "Unanswered";
                        break;
                    case "A":
                        sCallStat = "Answered";
                        break;
                    case "E":
                        sCallStat = "Error";
                        break;
                    case "B":
                        sCallStat = "Busy";
                        break;
                }
                if (sCallStatOri == "O")
                {
                    sCallStatOri = "Originated";
                }
                else
                {
                    sCallStatOri = "Terminated";
                }

                string TimeToOutCome = s.Substring(CallStatOri + 1, s.Length - (CallStatOri + 1));

                // Test for change
                switch (CallStatPos)
                {
                    case 0:
                        YY[intI] = YY[intI - 1];
                        MM[intI] = MM[intI - 1];
                        DD[intI] = DD[intI - 1];
                        HH[intI] = HH[intI - 1];
                        mm[intI] = mm[intI - 1];
                        break;
                    case 2:
                        YY[intI] = YY[intI - 1];
                        MM[intI] = MM[intI - 1];
                        DD[intI] = DD[intI - 1];
                        HH[intI] = HH[intI - 1];
                        mm[intI] = s.Substring(0, 2);
                        break;
                    case 4:
                        YY[intI] = YY[intI - 1];
                        MM[intI] = MM[intI - 1];
                        DD[intI] = DD[intI - 1];
                        HH[intI] = s.Substring(0, 2);
                        mm[intI] = s.Substring(2, 2);
                        break;
                    case 6:
                        YY[intI] = YY[intI - 1];
                        MM[intI] = MM[intI - 1];
                        DD[intI] = s.Substring(0, 2);
                        HH[intI] = s.Substring(2, 2);
                        mm[intI] = s.Substring(4, 2);
                        break;
                    case 8:
                        YY[intI] = YY[intI - 1];
                        MM[intI] = s.Substring(0, 2);
                        DD[intI] = s.Substring(2, 2);
                        HH[intI] = s.Substring(4, 2);
                        mm[intI] = s.Substring(6, 2);
                        break;
                    case 10:
                        YY[intI] = s.Substring(0, 2);
                        MM[intI] = s.Substring(2, 2);
                        DD[intI] = s.Substring(4, 2);
                        HH[intI] = s.Substring(6, 2);
                        mm[intI] = s.Substring(8, 2);
                        break;
                }

                // An equals sign repeats the previous entry's number; a W anywhere still overrides
                // it with Withheld.
                if (s.IndexOf("=") != -1)
                {
                    PhoneNumber[intI] = PhoneNumber[intI - 1];
                }
                else
                {
                    PhoneNumber[intI] = s.Substring(CallStatPos + 1, CallStatOri - CallStatPos - 1);
                }
                if (s.IndexOf("W") != -1)
                {
                    PhoneNumber[intI] = "Withheld";
                }

                if (sCallStat != "Answered")
                {
                    TimeToOutCome = s.Substring(CallStatOri + 1, s.Length - (CallStatOri + 1));
                    Duration = "0";
                }
                else
                {
                    TimeToOutCome = s.Substring(s.Length - 2);
                    Duration = s.Substring(CallStatOri + 1, s.Length - 2 - (CallStatOri + 1));
                }

                try
                {
                    BuildXML.CallDate[intI - 2] = MM[intI] + "/" + DD[intI] + "/" + YY[intI];
                    BuildXML.CallTime[intI - 2] = HH[intI] + ":" + mm[intI];
                    BuildXML.CallType[intI - 2] = sCallStatOri;
                    BuildXML.OutCome[intI - 2] = sCallStat;
                    BuildXML.CallPhoneNumber[intI - 2] = PhoneNumber[intI];
                    BuildXML.Duration[intI - 2] = Duration;
                    BuildXML.TimeToOutCome[intI - 2] = TimeToOutCome;
                }
                catch (Exception x)
                {
                    CreateError("Call log " + x.Message, "1005");
                }
            }

            // ProcessType XML
            strProcessType = "70";
        }

        /// <summary>
        /// Sizes every call array to the count from token 1, replacing the ten-slot CallDate set by
        /// TXTStringSplit; entries are then written at their token position minus 2.
        /// </summary>
        void ClearCallLog()
        {
            var intCalls = BuildXML.strCallLogNum;
            BuildXML.CallTime = new string[intCalls];
            BuildXML.CallDate = new string[intCalls];
            BuildXML.OutCome = new string[intCalls];
            BuildXML.CallType = new string[intCalls];
            BuildXML.CallPhoneNumber = new string[intCalls];
            BuildXML.Duration = new string[intCalls];
            BuildXML.TimeToOutCome = new string[intCalls];
        }

        /// <summary>
        /// Sets the error fields and calls ProcessXML at once, so each error yields its own output;
        /// parsing then continues, and the final ProcessXML of the same TXTStringSplit call still
        /// carries these fields until ClearVar runs on the next message.
        /// </summary>
        public void CreateError(string ErrMessage, string ErrNum)
        {
            BuildXML.ProcessType = "70";
            BuildXML.strPrResult = ErrNum;
            BuildXML.strPrDescription = ErrMessage;
            BuildXML.ProcessXML();
        }
    }
}
