using Microsoft.Win32;
using System.Windows.Forms;

namespace GSM_GPI
{
    public class RegistryFunc
    {
        // Create RegestryKey(s)

        public static RegistryKey regCompany;
        public static RegistryKey regProduct;
        public static RegistryKey regSoftware;
        public static RegistryKey regVersion;
        public static RegistryKey regXMLError;
        public static string sTMAParent = "";
        public static string sXMLArchive = "";
        public static string sXMLDrive = "";
        public static string sXMLError = "";
        public static string sXMLPath = "";
        public static string GSMXMLOUTPath = "";
        public static string sComPort = "";

        // Get XMLOUT Path
        public static void regOptions()
        {
            // Created with the export path default when the key is missing.
            regVersion = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\\SydaVex\\SELVENEX", true);
            if (regVersion == null)
            {
                regVersion = Registry.CurrentUser.CreateSubKey(@"SOFTWARE\\SydaVex\\SELVENEX");
                regVersion.SetValue("GSMXMLOUTPath", @"C:\Tmaxml\XMLOUT\GSM");
            }
            regVersion.Close();
            // This opens a subkey named after the value; if it is absent the product key itself is
            // used, and gets the export path default only where it has none.
            regVersion = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\\SydaVex\\SELVENEX\\GSMXMLOUTPath", true);
            if (regVersion == null)
            {
                regVersion = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\\SydaVex\\SELVENEX", true);
                if (regVersion.GetValue("GSMXMLOUTPath") == null)
                    regVersion.SetValue("GSMXMLOUTPath", @"C:\Tmaxml\XMLOUT\GSM");
            }
            // XMLArchive, XMLError, XMLDrive and TMAparent are empty when unset.
            GSMXMLOUTPath = regVersion.GetValue("GSMXMLOUTPath").ToString();
            sXMLArchive = regVersion.GetValue("XMLArchive", "").ToString();
            sXMLError = regVersion.GetValue("XMLError", "").ToString();
            sXMLDrive = regVersion.GetValue("XMLDrive", "").ToString();
            sTMAParent = regVersion.GetValue("TMAparent", "").ToString();
            // Example: drive "D:" and parent "TMA" give "D:\TMA\", to which the archive folder
            // name is appended.
            sXMLPath = sXMLDrive + @"\" + sTMAParent + @"\";
            // The GSM modem's serial port, COM1 when unset.
            sComPort = regVersion.GetValue("ComPort", "COM1").ToString();
            // The replies' XML folder keeps the parser's default when XMLIn is unset.
            if (regVersion.GetValue("XMLIn") != null)
            {
                Parser.Parse.XMLInFolder = regVersion.GetValue("XMLIn").ToString();
            }
        }
    }
}
