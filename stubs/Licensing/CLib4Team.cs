// Stand-in for the licensing wrapper JaldaRel.Licensing.Wrapper.CLib4Team, which is not available
// here. It writes the program's error log for real; there is no report server, no help pages and no
// licence server, so it sends nothing, only names the help topic, and always refuses a licence.
using System;
using System.IO;
using System.Windows.Forms;

namespace JaldaRel.Licensing.Wrapper
{
    public enum ELogType { ltFiles = 1 }

    public enum eLogLevel { DEBUG = 0, ERROR = 1, Critical = 2 }

    public class CLib4Team
    {
        // The state in which the trial has ended: the licence server stand-in never activates.
        private const int TrialEndState = 2;

        private readonly string productName;

        public CLib4Team(string productName)
        {
            this.productName = productName;
            LogFile = Path.Combine(Path.Combine(Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "braveBex"), productName), productName + ".log");
        }

        /// <summary>The program's log file (ltFiles).</summary>
        public string LogFile { get; private set; }

        public int ActivationState
        {
            get { return TrialEndState; }
        }

        public int LogMsg(string description, int line, string procedure, ELogType type, eLogLevel level)
        {
            try
            {
                Directory.CreateDirectory(Path.GetDirectoryName(LogFile));
                File.AppendAllText(LogFile, string.Format("{0:yyyy-MM-dd HH:mm:ss}\t{1}\t{2}\tline {3}\t{4}{5}",
                    DateTime.Now, level, procedure, line, description, Environment.NewLine));
                return 0;
            }
            catch (Exception)
            {
                return -1;
            }
        }

        public int ReportProblem()
        {
            MessageBox.Show("There is no problem report server here: the report was not sent.", productName);
            return -1;
        }

        public void ShowContextHelp(string topic)
        {
            MessageBox.Show("There are no help pages here. Help topic asked for: " + topic, productName);
        }

        /// <summary>Asks the licence server to activate; the stand-in always refuses.</summary>
        public bool Activate()
        {
            MessageBox.Show("The licence server refused the activation.", productName);
            return false;
        }
    }
}
