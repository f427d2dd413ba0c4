// QuoteDownload and FormQuoteShellDownload, used by Form1.FolderUpdatesAndCredits (the quote shell download). One quote
// shell that is newer on the server, and the dialog that lets the user pick which to download.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace WeltaRia.ClientApplication
{
    /// <summary>
    /// Holds what the dialog shows for one shell, joined as "number - project - name", and the ID
    /// it hands back when that shell is checked.
    /// </summary>
    public class QuoteDownload
    {
        public Guid QuoteID { get; private set; }
        public string QuoteNumber { get; private set; }
        public string ProjectName { get; private set; }
        public string QuoteName { get; private set; }

        public QuoteDownload(Guid quoteID, string quoteNumber, string projectName, string quoteName)
        {
            QuoteID = quoteID;
            QuoteNumber = quoteNumber;
            ProjectName = projectName;
            QuoteName = quoteName;
        }
    }

    /// <summary>
    /// Lists the shells, all checked. Yes gives the checked ones in DownloadQuotes; when the countdown (seconds, 0 = none)
    /// runs out the dialog answers Yes by itself.
    /// </summary>
    public class FormQuoteShellDownload : Form
    {
        /// <summary>
        /// Never null, because the constructor turns a null shell list into an empty one, so Answer
        /// can walk it without a check.
        /// </summary>
        private readonly List<QuoteDownload> m_oShells;
        private readonly CheckedListBox m_lstShells = new CheckedListBox();
        /// <summary>
        /// This is a WinForms timer, so Tick runs on the UI thread and may set DialogResult
        /// directly. It is not in Controls, which is why Dispose below frees it itself.
        /// </summary>
        private readonly Timer m_oTimer = new Timer();
        private readonly Label m_lblCountdown = new Label();
        private int m_iSecondsLeft;

        /// <summary>
        /// Stays empty until Answer runs. The No button closes the dialog through its own
        /// DialogResult without calling Answer, so after No this list is still empty.
        /// </summary>
        public List<Guid> DownloadQuotes { get; private set; } = new List<Guid>();

        public FormQuoteShellDownload(List<QuoteDownload> shells, int countdown)
        {
            m_oShells = shells ?? new List<QuoteDownload>();
            m_iSecondsLeft = countdown;
            Text = WeltaRia.CenterpointResources.Strings.Download;
            StartPosition = FormStartPosition.CenterParent;
            Size = new System.Drawing.Size(480, 360);

            m_lstShells.Dock = DockStyle.Fill;
            m_lstShells.CheckOnClick = true;
            // Items are added in the order of m_oShells, so item i of the list is shell i. Answer
            // relies on that to map each checked item back to its quote ID.
            foreach (QuoteDownload shell in m_oShells)
                m_lstShells.Items.Add(shell.QuoteNumber + " - " + shell.ProjectName + " - " + shell.QuoteName, true);

            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36 };
            Button btnNo = new Button { Text = "No", DialogResult = DialogResult.No };
            Button btnYes = new Button { Text = "Yes" };
            btnYes.Click += (s, e) => Answer(DialogResult.Yes);
            buttons.Controls.Add(btnNo);
            buttons.Controls.Add(btnYes);
            buttons.Controls.Add(m_lblCountdown);
            Controls.Add(m_lstShells);
            Controls.Add(buttons);
            AcceptButton = btnYes;
            CancelButton = btnNo;

            // Only a positive countdown starts the timer. With 0 or a negative value the label
            // stays empty and the dialog waits for a button.
            if (m_iSecondsLeft > 0)
            {
                m_lblCountdown.AutoSize = true;
                m_lblCountdown.Text = m_iSecondsLeft.ToString();
                m_oTimer.Interval = 1000;
                m_oTimer.Tick += (s, e) =>
                {
                    // Example: a countdown of 3 shows 3, then 2, 1 and 0 on the first three ticks.
                    // At 0 the dialog answers Yes with whatever is checked at that moment.
                    m_iSecondsLeft--;
                    m_lblCountdown.Text = m_iSecondsLeft.ToString();
                    if (m_iSecondsLeft <= 0)
                        Answer(DialogResult.Yes);
                };
                m_oTimer.Start();
            }
        }

        private void Answer(DialogResult result)
        {
            // The timer is stopped first so that a later tick cannot call Answer again while the
            // dialog closes.
            m_oTimer.Stop();
            DownloadQuotes = new List<Guid>();
            for (int i = 0; i < m_oShells.Count; i++)
                if (m_lstShells.GetItemChecked(i))
                    DownloadQuotes.Add(m_oShells[i].QuoteID);
            // Setting DialogResult on a dialog shown modally closes it.
            DialogResult = result;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                m_oTimer.Dispose();
            base.Dispose(disposing);
        }
    }
}
