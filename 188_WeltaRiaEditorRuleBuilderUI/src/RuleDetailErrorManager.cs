/*
 * Collects error messages for a rule's details, putting MessagePrefix in front of each message as
 * it is added, so changing the prefix later leaves earlier messages as they were. ErrorMessages
 * returns a new array on each read. The validation and load subclasses add nothing; they only tell
 * the two kinds apart in method signatures.
 */
using System.Collections.Generic;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public class RuleDetailErrorManager
    {
        private List<string> oErrorMessages = new List<string>();
        public string[] ErrorMessages
        {
            get { return oErrorMessages.ToArray(); }
        }

        private string sMessagePrefix = string.Empty;
        public string MessagePrefix
        {
            get { return sMessagePrefix; }
            set
            {
                if (sMessagePrefix != value)
                {
                    sMessagePrefix = value;
                }
            }
        }

        public void AddMessage(string NewMessage)
        {
            oErrorMessages.Add(this.sMessagePrefix + NewMessage);
        }

        public RuleDetailErrorManager() { }
    }

    public class RuleDetailValidationErrorManager : RuleDetailErrorManager
    {
        public RuleDetailValidationErrorManager() { }
    }

    public class RuleDetailLoadErrorManager : RuleDetailErrorManager
    {
        public RuleDetailLoadErrorManager() { }
    }
}
