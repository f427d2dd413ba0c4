// FormMessageOfTheDay, used by FormMsgOfTheDayEditor's Preview button. Initialize gathers the messages of the day an
// application shows: those linked to that application (by name, as ApplicationTypes names it) or to none, less the ones
// whose IDs the caller passes as already acknowledged; it says whether there is one to show. The window shows them one
// under another, newest first, each in the message control (DorroTo.MessageOfTheDayControl.Message). A preview reads
// them from the server (as the editor does), else from the local database.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.MessageOfTheDay;

namespace WeltaRia
{
    public class FormMessageOfTheDay : Form
    {
        private readonly Panel pnlMessages;
        private readonly List<clsMessageOfTheDay> m_lMessages = new List<clsMessageOfTheDay>();

        public FormMessageOfTheDay()
        {
            Text = "Message of the Day";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(520, 420);
            pnlMessages = new Panel { Dock = DockStyle.Fill, AutoScroll = true };
            Button btnClose = new Button { Text = "Close", Dock = DockStyle.Bottom, Height = 28, DialogResult = DialogResult.OK };
            Controls.Add(pnlMessages);
            Controls.Add(btnClose);
            AcceptButton = btnClose;
            CancelButton = btnClose;
        }

        /// <summary>The messages the window shows, newest first.</summary>
        public IList<clsMessageOfTheDay> Messages { get { return m_lMessages.AsReadOnly(); } }

        public void Initialize(clsApplicationObject appObject, Icon icon, List<Guid> acknowledgedMessageIDs, string applicationName, bool preview, out bool hasMessage)
        {
            if (icon != null)
                Icon = icon;

            clsMessageOfTheDayList messages;
            if (preview)
            {
                messages = appObject.RemoteDataAccessSQL.GetAllMessageOfTheDay();
                if (messages != null)
                    appObject.RemoteDataAccessSQL.GetMessageOfTheDayToApplications(messages);
            }
            else
            {
                messages = appObject.LocalDataAccess.GetAllMessageOfTheDay();
                if (messages != null)
                    appObject.LocalDataAccess.GetMessageOfTheDayToApplications(messages);
            }

            m_lMessages.Clear();
            if (messages != null)
            {
                foreach (clsMessageOfTheDay message in messages)
                {
                    if (acknowledgedMessageIDs != null && acknowledgedMessageIDs.Contains(message.ID))
                        continue;
                    if (ShownIn(message, applicationName))
                        m_lMessages.Add(message);
                }
            }
            m_lMessages.Sort(delegate (clsMessageOfTheDay a, clsMessageOfTheDay b) { return b.LastUpdated.CompareTo(a.LastUpdated); });

            pnlMessages.Controls.Clear();
            // Docked to the top in reverse, so the first (newest) ends up at the top.
            for (int i = m_lMessages.Count - 1; i >= 0; i--)
            {
                DorroTo.MessageOfTheDayControl.Message control = new DorroTo.MessageOfTheDayControl.Message();
                control.Initialize(m_lMessages[i]);
                control.Dock = DockStyle.Top;
                control.Height = 160;
                pnlMessages.Controls.Add(control);
            }
            hasMessage = m_lMessages.Count > 0;
        }

        // A message linked to no application shows everywhere.
        private static bool ShownIn(clsMessageOfTheDay message, string applicationName)
        {
            Dictionary<Guid, string> applications;
            if (!message.MessagesToApplications.TryGetValue(message.ID, out applications) || applications == null || applications.Count == 0)
                return true;
            foreach (string name in applications.Values)
            {
                if (string.Equals(name, applicationName, StringComparison.OrdinalIgnoreCase))
                    return true;
            }
            return false;
        }
    }
}
