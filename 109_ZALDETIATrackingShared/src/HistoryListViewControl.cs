/*
 * Shows History entries in a four-column details list and raises HistoryDoubleClick with the entry
 * behind the first selected row. Each History is stored in its row's Tag, and the double-click
 * handler casts it back from there. Initialize sets the colour for every second row. Rows are
 * coloured as PopulateListView adds them, so the colour must be set before populating.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.TrackingShared
{
    /// <summary>
    /// Lists history entries (date, title, message, user) with alternating row colours; a double click
    /// hands the entry on through HistoryDoubleClick.
    /// </summary>
    public class HistoryListViewControl : UserControl
    {
        private readonly ListView lvHistory = new ListView();
        private Color m_cAlternateRowColor = Color.Empty;

        public event HistoryDoubleClickEvent HistoryDoubleClick;

        public HistoryListViewControl()
        {
            lvHistory.Dock = DockStyle.Fill;
            lvHistory.View = View.Details;
            lvHistory.FullRowSelect = true;
            lvHistory.Columns.Add("Date", 120);
            lvHistory.Columns.Add("Title", 150);
            lvHistory.Columns.Add("Message", 250);
            lvHistory.Columns.Add("User", 100);
            lvHistory.DoubleClick += (s, e) =>
            {
                // Nothing is raised when no row is selected or no handler is attached. With
                // FullRowSelect on, a double click anywhere on a row counts.
                if (lvHistory.SelectedItems.Count > 0 && HistoryDoubleClick != null)
                    HistoryDoubleClick((History)lvHistory.SelectedItems[0].Tag);
            };
            Controls.Add(lvHistory);
        }

        public void Initialize(Color AlternateRowColor)
        {
            m_cAlternateRowColor = AlternateRowColor;
        }

        public void PopulateListView(List<History> history)
        {
            lvHistory.BeginUpdate();
            lvHistory.Items.Clear();
            if (history != null)
            {
                foreach (History h in history)
                {
                    ListViewItem item = new ListViewItem(new[] { h.DateEntered.ToString(), h.Title, h.Message, h.UserName });
                    item.Tag = h;
                    // Count is read before the add, so rows 0, 2 and 4 keep the default colour and
                    // rows 1, 3 and 5 get the alternate one.
                    if (lvHistory.Items.Count % 2 == 1)
                        item.BackColor = m_cAlternateRowColor;
                    lvHistory.Items.Add(item);
                }
            }
            lvHistory.EndUpdate();
        }
    }
}
