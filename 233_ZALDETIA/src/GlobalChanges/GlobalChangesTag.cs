// GlobalChangesTag, used by GlobalChangeStatusWPF, GlobalChangeStatusForLine and GlobalChangesSeriesStatus: the tag of
// a status row, the messages a global change left on that row's line.
using System;

namespace ZALDETIA.GlobalChanges
{
    public class GlobalChangesTag
    {
        public GlobalChangesTag(string limitationsXML, string pkUpdateMessages, string errorMessage, Guid lineItemMasterID)
        {
            LimitationsXML = limitationsXML;
            PKUpdateMessages = pkUpdateMessages;
            ErrorMessage = errorMessage;
            LineItemMasterID = lineItemMasterID;
        }

        public string LimitationsXML { get; set; }
        public string PKUpdateMessages { get; set; }
        public string ErrorMessage { get; set; }
        public Guid LineItemMasterID { get; set; }

        /// <summary>True when the row has any message to show (limitations, PK update messages or an error).</summary>
        public bool HasMessageInfo()
        {
            return !string.IsNullOrEmpty(LimitationsXML) || !string.IsNullOrEmpty(PKUpdateMessages) || !string.IsNullOrEmpty(ErrorMessage);
        }
    }
}
