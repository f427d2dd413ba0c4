/*
 * Shows the client grouping change log as a details list that is fetched in pages from the remote
 * data access layer. The constructor loads the first rows, and the Next button appends further
 * pages until the list holds TotalNumberOfRecords entries. Selecting a row puts that change's
 * details text into the read-only box below the list. Clicking a column header installs a sorting
 * comparer for that column, built with the column's type from a per-column table. On closing, if
 * the user had unseen changes, the latest change number is stored as viewed for the current user.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.AdministrativeUI
{
    public partial class FormClientGroupingHistory : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        //Sets the number of records to fetch at once - this value re-usued multiple times
        //in both the constructor and update functions
        public const Int32 NumberOfRecordsPerFetch = 19;

        public Int32 TotalNumberOfRecords 
        { get; set; }
        
        public int LatestChange { get; set; }

        public int LastRecordViewedByCurrentUser { get; set; }

        /// <summary>
        /// This is the gap between the newest change number and the last one the user viewed. For
        /// example, LatestChange 57 and LastRecordViewedByCurrentUser 52 give 5. Form_Closing also
        /// uses this value to decide whether to record the view.
        /// </summary>
        public int NumberOfNewRecordsForCurrentUser {
            get { return LatestChange - LastRecordViewedByCurrentUser; }
        }

        /// <summary>
        /// This is the view index of the row whose details are shown. It starts at -1 so that the
        /// first selection always loads details.
        /// </summary>
        private int m_iSelectedIndex = -1;

        /// <summary>
        /// This holds every fetched log in fetch order. Its Count sets the start row for the next
        /// page.
        /// </summary>
        private List<ClientGroupingChangeLog> lCustomLogs = new List<ClientGroupingChangeLog>();

        public FormClientGroupingHistory(Icon icon, ApplicationObject.clsApplicationObject AppObject, 
                                         int LastChngRecordViewed, int TotalNumberOfChanges, int LatestChange)
        {
            InitializeComponent();

            // HelpProvider
            hpHelpProvider = new HelpProvider();

            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Without an application object nothing is loaded and m_oAppObject and m_oTypes stay
            // null, which the Next and column-click handlers check. LatestChange and
            // LastRecordViewedByCurrentUser also stay 0, so Form_Closing makes no remote call.
            if (AppObject == null)
            {
                return;
            }
            Icon = icon;
            m_oAppObject = AppObject;

            m_eSortOrder = SortOrder.Ascending;
            // There is one entry per list column, in column order: number, date, group name, user,
            // action and summary. The sort comparer is handed the data type of the clicked column.
            m_oTypes = new Type[6];
            m_oTypes[0] = typeof(int);
            m_oTypes[1] = typeof(DateTime);
            m_oTypes[2] = typeof(string);
            m_oTypes[3] = typeof(string);
            m_oTypes[4] = typeof(string);
            m_oTypes[5] = typeof(string);

            LastRecordViewedByCurrentUser = LastChngRecordViewed;
            TotalNumberOfRecords = TotalNumberOfChanges;
            this.LatestChange = LatestChange;

            //Set starting count and number of rows to fetch
            lCustomLogs = m_oAppObject.RemoteDataAccessSQL.GetClientGroupingHistoryData(1, 20);
            
            this.Text = string.Format(AdministrativeUIresources.Strings.ClientGroupingChangeFormTitle,
                                      m_oAppObject.AppConfig.SystemNameClientSingular);
            // Exactly one new record uses a singular resource string with no count. Every other
            // value, including 0 or a negative gap, is formatted into the plural text.
            if (NumberOfNewRecordsForCurrentUser == 1)
                lblNewRecCount.Text = AdministrativeUIresources.Strings.NumberOfNewRecordsSingular;
            else
                lblNewRecCount.Text = string.Format(AdministrativeUIresources.Strings.NumberOfNewRecords,
                                                    NumberOfNewRecordsForCurrentUser);
            lvChangeLog.BeginUpdate();
            lvChangeLog.Items.Clear();
            ListViewItem item;

            foreach (ClientGroupingChangeLog log in lCustomLogs)
            {
                item = new ListViewItem();
                item.Text = log.ID.ToString();
                item.SubItems.Add(log.ChangeDateTime.ToString());
                item.SubItems.Add(log.GroupName);
                item.SubItems.Add(log.User == null ? string.Empty : log.User.UserName);
                item.SubItems.Add(EnumUIStaticLibrary.GetLocalizedName(log.ChangedAction, CommonLibraryResources.Strings.ResourceManager));
                item.SubItems.Add(log.Summary);
                item.Tag = log;
                lvChangeLog.Items.Add(item);
            }

            // The first row is selected only when the fetch returned rows, so an empty log leaves
            // nothing selected.
            if (lvChangeLog.Items.Count > 0)
                lvChangeLog.Items[0].Selected = true; //Always Select the first Row
            lvChangeLog.EndUpdate();

            lblDisplayStatus.Text = string.Format(AdministrativeUIresources.Strings.DisplayStatus,
                                        lvChangeLog.Items.Count, TotalNumberOfRecords);

            // Next stays enabled while the list holds fewer rows than the total reported by the
            // caller.
            if (lvChangeLog.Items.Count < TotalNumberOfRecords)
                butNext.Enabled = true;
            else butNext.Enabled = false;

            this.Refresh();
        }

        private void lvChangeLog_SelectedIndexChanged(object sender, EventArgs e)
        {
            ListView lv = (ListView)sender;
            if (lv.SelectedItems.Count == 1)
            {
                // When the selection moves to a new row, the ListView first reports a deselection
                // with no selected items and then the new selection. This check resets the details
                // text only when the selected row actually changes.
                if (m_iSelectedIndex != lv.SelectedIndices[0])
                {
                    m_iSelectedIndex = lv.SelectedIndices[0];
                    ClientGroupingChangeLog log = lv.SelectedItems[0].Tag as ClientGroupingChangeLog;
                    // The log stored in the row's Tag is used first. The fallback reads
                    // lCustomLogs at the same view index.
                    textData.Text = log != null ? log.Details : lCustomLogs[m_iSelectedIndex].Details;
                }
            }

        }
        private void butOK_Click(object sender, EventArgs e)
        {
            Close();
        }
        /// <summary>
        /// LatestChange is stored as the user's last viewed change only when there were unseen
        /// changes, so closing with nothing new makes no remote call.
        /// </summary>
        private void Form_Closing(object sender, FormClosingEventArgs e)
        {               
            // cache the last record viewd by this user       
            if (NumberOfNewRecordsForCurrentUser > 0)
                m_oAppObject.RemoteDataAccessSQL.UpdateGroupChangedLogViewed(LatestChange,
                                                                             m_oAppObject.User.UserID);
        }

        private void butNext_Click(object sender, EventArgs e)
        {
            if (m_oAppObject == null)
                return;
            // Rows are numbered from 1. With 20 logs loaded, this asks for (21, 20 + 19 + 1 = 40),
            // the same shape as the first fetch's (1, 20).
            int iStart = lCustomLogs.Count() + 1;

            foreach (ClientGroupingChangeLog cgl in m_oAppObject.RemoteDataAccessSQL.GetClientGroupingHistoryData(iStart, lCustomLogs.Count() + NumberOfRecordsPerFetch + 1))
            {
                lCustomLogs.Add(cgl);
            }

            lvChangeLog.BeginUpdate();
            // The list is rebuilt from all of lCustomLogs, not only the new page, so the rows
            // always match the cached list.
            lvChangeLog.Items.Clear();
            ListViewItem item;

            foreach (ClientGroupingChangeLog log in lCustomLogs)
            {
                item = new ListViewItem();
                item.Text = log.ID.ToString();
                item.SubItems.Add(log.ChangeDateTime.ToString());
                item.SubItems.Add(log.GroupName);
                item.SubItems.Add(log.User == null ? string.Empty : log.User.UserName);
                item.SubItems.Add(EnumUIStaticLibrary.GetLocalizedName(log.ChangedAction, CommonLibraryResources.Strings.ResourceManager));
                item.SubItems.Add(log.Summary);
                item.Tag = log;
                lvChangeLog.Items.Add(item);
            }
            
            lvChangeLog.EndUpdate();

            // Ensure the first record of the new lot is visible
            if (lvChangeLog.Items.Count > iStart - 1)
            {
                lvChangeLog.Items[iStart - 1].Selected = true;
                lvChangeLog.EnsureVisible(iStart - 1);
            }

            if (lvChangeLog.Items.Count < TotalNumberOfRecords)  
                butNext.Enabled = true;
            else butNext.Enabled = false;

            lblDisplayStatus.Text = string.Format(AdministrativeUIresources.Strings.DisplayStatus,
                                                  lvChangeLog.Items.Count, TotalNumberOfRecords);
        }

        ///<summary>Handles the ColumnClick event of the branch ListView Class use to sort the data by column in the view.</summary>
        ///<param name="sender">The object where the event happened.</param>
        ///<param name="e"><see cref="ColumnClickEventArgs"/> Provids data about the event.</param>
        private void lvChangeLog_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // m_oTypes is null only when the constructor returned early without an application
            // object.
            if (m_oTypes == null)
                return;
            Type Type = m_oTypes[e.Column];

            // A newly clicked column starts ascending, and clicking the same column again flips
            // the direction. m_iColumn starts at 0 and the order starts Ascending, so the first
            // click on the number column sorts descending.
            if (e.Column != m_iColumn)
            {
                m_iColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }
            else
            {
                if (m_eSortOrder == SortOrder.Ascending)
                    m_eSortOrder = SortOrder.Descending;
                else
                    m_eSortOrder = SortOrder.Ascending;
            }
            // Assigning a new comparer makes the ListView sort its items right away.
            lvChangeLog.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, Type);
        }

        /// <summary>
        /// This is the column last used for sorting, read by the next header click to decide
        /// whether to toggle the direction.
        /// </summary>
        private int m_iColumn;
        private SortOrder m_eSortOrder;
        private Type[] m_oTypes;     
        private ApplicationObject.clsApplicationObject m_oAppObject;
    }
}
