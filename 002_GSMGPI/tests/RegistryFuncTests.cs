using GSM_GPI;
using Microsoft.Win32;
using Xunit;

namespace GSMGPI.Tests
{
    /// <summary>
    /// Uses the current user's registry key SOFTWARE\SydaVex\SELVENEX and deletes it; test.sh runs the
    /// tests with a HOME of their own, so Mono's registry there starts empty.
    /// </summary>
    public class RegistryFuncTests
    {
        const string strKey = @"SOFTWARE\SydaVex\SELVENEX";

        [Fact]
        public void FirstRunCreatesTheKeyAndLaterRunsKeepTheJobFolder()
        {
            Registry.CurrentUser.DeleteSubKeyTree(strKey, false);
            try
            {
                RegistryFunc.regOptions();
                Assert.Equal(@"C:\Tmaxml\XMLOUT\GSM", RegistryFunc.GSMXMLOUTPath);
                Assert.Equal("", RegistryFunc.sXMLArchive);
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(strKey, true))
                {
                    key.SetValue("GSMXMLOUTPath", "/srv/gsm/jobs");
                }
                RegistryFunc.regOptions();
                Assert.Equal("/srv/gsm/jobs", RegistryFunc.GSMXMLOUTPath);
            }
            finally
            {
                RegistryFunc.regVersion.Close();
                Registry.CurrentUser.DeleteSubKeyTree(strKey, false);
            }
        }
    }
}
