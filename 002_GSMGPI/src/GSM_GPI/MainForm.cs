using System;
using System.Globalization;
using System.IO;
using System.IO.Ports;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace GSM_GPI
{
    /// <summary>
    /// The start window: polls the job folder, sends each job's SMS through the GSM modem and hands
    /// each SMS the modem receives to the parser. It shows what is sent and what comes in.
    /// </summary>
    public class MainForm : Form
    {
        // AT commands in text mode. NeedsData: the command takes an argument. NeedsPattern: the modem
        // answers with the "> " prompt instead of OK. NeedsError: an ERROR reply fails the command.
        static readonly ProtocolCommand cmdTextMode = new ProtocolCommand("AT+CMGF=1", false, false, true);
        static readonly ProtocolCommand cmdSendSMS = new ProtocolCommand("AT+CMGS=", true, true, true);
        static readonly ProtocolCommand cmdSMSText = new ProtocolCommand("", true, false, true);
        static readonly ProtocolCommand cmdReadUnread = new ProtocolCommand("AT+CMGL=\"REC UNREAD\"", false, false, true);
        static readonly ProtocolCommand cmdDeleteRead = new ProtocolCommand("AT+CMGD=1,1");

        ReadXMLFILE.ReadXML readXML;
        Parser.Parse parse = new Parser.Parse();
        SerialPort modem;
        System.Windows.Forms.Timer tmrPoll = new System.Windows.Forms.Timer();
        TextBox txtLog = new TextBox();

        public MainForm()
        {
            Text = "GSM GPI";
            Width = 640;
            Height = 420;
            txtLog.Multiline = true;
            txtLog.ReadOnly = true;
            txtLog.ScrollBars = ScrollBars.Vertical;
            txtLog.Dock = DockStyle.Fill;
            Controls.Add(txtLog);
            Load += MainForm_Load;
        }

        void MainForm_Load(object sender, EventArgs e)
        {
            RegistryFunc.regOptions();
            readXML = new ReadXMLFILE.ReadXML();
            readXML.isFirstMainFormload = true;
            readXML.GetSMS += ReadXML_GetSMS;
            try
            {
                modem = new SerialPort(RegistryFunc.sComPort);
                modem.Open();
                Execute(cmdTextMode, "", "\r");
                Log("Modem open on " + RegistryFunc.sComPort);
            }
            catch (Exception ex)
            {
                Log("Modem " + RegistryFunc.sComPort + ": " + ex.Message);
            }
            readXML.CheckforXMLFile();
            tmrPoll.Interval = 1000;
            tmrPoll.Tick += tmrPoll_Tick;
            tmrPoll.Start();
        }

        void tmrPoll_Tick(object sender, EventArgs e)
        {
            readXML.CheckforXMLFile();
            if (modem != null && modem.IsOpen)
            {
                try
                {
                    ReceiveSMS();
                }
                catch (Exception ex)
                {
                    Log("Receive: " + ex.Message);
                }
            }
        }

        /// <summary>
        /// Sends the job that ReadXML has just read: the pin code, then each part the job filled,
        /// separated by ";".
        /// </summary>
        void ReadXML_GetSMS(object sender, EventArgs e)
        {
            StringBuilder sbText = new StringBuilder(readXML.strPinCode);
            foreach (string strPart in new string[] { readXML.strSendCommand, readXML.strCFG_Parm, readXML.strPnum })
            {
                if (!string.IsNullOrEmpty(strPart))
                {
                    sbText.Append(";").Append(strPart);
                }
            }
            Execute(cmdSendSMS, "\"" + readXML.strPhoneNum + "\"", "\r");
            Execute(cmdSMSText, sbText.ToString(), "\x1A");
            Log("Sent to " + readXML.strPhoneNum + ": " + sbText);
        }

        /// <summary>
        /// Lists the unread SMS, hands each to the parser and deletes the read ones. A listed SMS is
        /// a "+CMGL: index,status,sender,,timestamp" line followed by its text lines.
        /// </summary>
        void ReceiveSMS()
        {
            string strReply = Execute(cmdReadUnread, "", "\r");
            // The final OK ends the list; an SMS text of "OK" stands before it.
            strReply = strReply.Substring(0, strReply.LastIndexOf("OK\r\n"));
            string strSender = null;
            string strTimeStamp = null;
            StringBuilder sbText = new StringBuilder();
            foreach (string strLine in (strReply + "\n+CMGL:").Split('\n'))
            {
                string strTrimmed = strLine.TrimEnd('\r');
                if (strTrimmed.StartsWith("+CMGL:"))
                {
                    if (strSender != null)
                    {
                        HandleSMS(strTimeStamp, strSender, sbText.ToString().Trim());
                    }
                    string[] strFields = strTrimmed.Split('"');
                    if (strFields.Length > 5)
                    {
                        strSender = strFields[3];
                        strTimeStamp = strFields[strFields.Length - 2];
                    }
                    sbText.Length = 0;
                }
                else if (strSender != null)
                {
                    sbText.Append(strTrimmed).Append('\n');
                }
            }
            if (strSender != null)
            {
                Execute(cmdDeleteRead, "", "\r");
            }
        }

        void HandleSMS(string strTimeStamp, string strSender, string strText)
        {
            Log("Received from " + strSender + " at " + strTimeStamp + ": " + strText);
            try
            {
                // The modem's "yy/MM/dd,HH:mm:ss+zz" becomes the parser's "M/d/yyyy h:mm:ss tt".
                DateTime dtStamp = DateTime.ParseExact(strTimeStamp.Substring(0, 17), "yy/MM/dd,HH:mm:ss", CultureInfo.InvariantCulture);
                parse.SSMCTimeStamp(dtStamp.ToString("M/d/yyyy h:mm:ss tt", CultureInfo.InvariantCulture), strSender);
                parse.TXTStringSplit(strText);
            }
            catch (Exception ex)
            {
                Log("Parse: " + ex.Message);
            }
        }

        /// <summary>
        /// Writes the command with its data and end character and reads the modem's answer until OK,
        /// ERROR or, where the command needs it, the "> " prompt.
        /// </summary>
        string Execute(ProtocolCommand command, string strData, string strEnd)
        {
            modem.Write(command.Name + (command.NeedsData ? strData : "") + strEnd);
            string strReply = "";
            DateTime dtEnd = DateTime.Now.AddSeconds(10);
            while (DateTime.Now < dtEnd && !strReply.Contains("OK\r\n") && !strReply.Contains("ERROR")
                && !(command.NeedsPattern && strReply.Contains("> ")))
            {
                Thread.Sleep(50);
                strReply += modem.ReadExisting();
            }
            if (command.NeedsError && !strReply.Contains(command.NeedsPattern ? "> " : "OK\r\n"))
            {
                throw new IOException(command.Name + " failed: " + strReply.Trim());
            }
            return strReply;
        }

        void Log(string strText)
        {
            txtLog.AppendText(DateTime.Now.ToString("HH:mm:ss ") + strText + Environment.NewLine);
        }
    }
}
