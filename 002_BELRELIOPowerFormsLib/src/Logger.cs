/*
 * Gathers log messages in one shared static buffer while LibrarySettings.LogMode is on, and raises
 * LogAdded for each one; all reads, writes and clears lock that buffer.
 */
using System.Text;

namespace BELRELIO.PowerForms.Lib
{
    public class Logger
    {
        public delegate void LogAddedEventHandler(string message);
        public static event LogAddedEventHandler LogAdded;

        private static StringBuilder _SB;
        private static StringBuilder SB
        {
            get
            {
                if (_SB == null)
                {
                    _SB = new StringBuilder();
                }
                return _SB;
            }
        }
        public static void Log(string text)
        {
            if (LibrarySettings.LogMode)
            {
                lock (SB)
                {
                    // Stored as "# text\n", so GetLog yields one prefixed line per logged message.
                    SB.Append("# " + text + "\n");
                    if (LogAdded != null)
                    {
                        // Handlers get the unprefixed text and run inside the lock.
                        LogAdded(text);
                    }
                }
            }
        }


        public static void ClearLog()
        {
            lock (SB) SB.Clear();
        }

        public static string GetLog()
        {
            lock (SB) return SB.ToString();
        }
    }
}
