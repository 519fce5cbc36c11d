/*
 * Starts the Windows Forms application with MainForm as its main window, and defines
 * ProtocolCommand, which holds a command name and three flags saying whether the command needs
 * data, a pattern or an error value.
 */
using System;
using System.Windows.Forms;

namespace GSM_GPI
{
    internal static class Program
    {
        /// <summary>
        /// Main entry point for application
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            // This must run before the first window is created, because Windows Forms throws
            // InvalidOperationException if it is called later.
            Application.SetCompatibleTextRenderingDefault(false);
            Application.DoEvents();
            Application.Run(new MainForm());
        }        
    }

    class ProtocolCommand
    {
        string name;
        bool needsData;
        bool needsPattern;
        bool needsError;

        /// <summary>
        /// A command built from its name alone needs none of data, pattern or error.
        /// </summary>
        public ProtocolCommand(string name)
        {
            this.name = name;
            this.needsData = false;
            this.needsPattern = false;
            this.needsError = false;
        }

        public ProtocolCommand(string name, bool needsData, bool needsPattern, bool needsError)
        {
            this.name = name;
            this.needsData = needsData;
            this.needsPattern = needsPattern;
            this.needsError = needsError;
        }

        public string Name
        {
            set { name = value; }
            get { return name; }
        }

        public bool NeedsData
        {
            set { needsData = value; }
            get { return needsData; }
        }

        public bool NeedsPattern
        {
            set { needsPattern = value; }
            get { return needsPattern; }
        }

        public bool NeedsError
        {
            set { needsError = value; }
            get { return needsError; }
        }               
    }
}
