/*
 * Collects log lines in memory only when created enabled; when disabled no buffer exists,
 * AddMessage never invokes its formatting callback, and GetAllMessages returns an empty string.
 */
using System;
using System.Text;

namespace WeltaRia
{
    public class FENMEROUnitImportLog
    {
        private StringBuilder _log;

        public FENMEROUnitImportLog(bool enabled)
        {
            if (enabled)
            {
                _log = new StringBuilder();
            }
        }

        public bool Enabled => _log != null;

        public void AddMessage(Func<string> formattingCallback)
        {
            if (_log != null)
            {
                _log.AppendLine(formattingCallback());
            }
        }

        public string GetAllMessages()
        {
            if (_log != null)
            {
                return _log.ToString();
            }
            return string.Empty;
        }
    }
}
