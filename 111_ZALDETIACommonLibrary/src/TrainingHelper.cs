/*
 * Static holder for one training window and its data. Initialize stores the TrainingData and sets
 * IsInitialized. DisplayTrainingModule then either creates the TrainingModule window or restores
 * and activates the open one, optionally selecting a tab by code. Closing the window unhooks it
 * and clears the reference, so the next display call builds a fresh form. The email and help
 * launchers read the stored data, so Initialize must run first. Two ListView helpers move the
 * selected item and restyle an item by status.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.Drawing;
    using System.IO;
    using System.Windows.Forms;

    public class TrainingHelper
    {
        #region Member Variables

        /// <summary>
        /// Shared by every caller in the process and replaced only by Initialize.
        /// </summary>
        private static TrainingData m_oTrainingData;
        /// <summary>
        /// The one open training window, or null when none is open.
        /// </summary>
        private static TrainingModule m_frmTraining;
        #endregion

        #region Private Methods

        /// <summary>
        /// Runs when the window closes, so the reference is dropped and the next display call
        /// creates a new form.
        /// </summary>
        private static void m_frmTraining_FormClosed(object sender, FormClosedEventArgs e)
        {
            CloseTrainingModule();
        }
        #endregion

        #region Public Methods

        public static void Initialize(TrainingData TrainingData)
        {
            m_oTrainingData = TrainingData;
            // IsInitialized is true only when data is present and has something to display. Null
            // data leaves it false.
            IsInitialized = m_oTrainingData != null && m_oTrainingData.HasDataForDisplay();
        }

        public static bool IsInitialized
        {
            get;
            private set;
        }

        public static void DisplayTrainingModule()
        {
            DisplayTrainingModule(null);
        }

        /// <summary>
        /// Without displayable data, shows a warning titled with the data's title when it has one,
        /// or the default title otherwise, and returns. If the window is already open and
        /// minimized, it is restored to maximized or normal according to WasMaximized. A null or
        /// unmatched DefaultCode keeps the current tab.
        /// </summary>
        public static void DisplayTrainingModule(string DefaultCode)
        {
            if (!IsInitialized)
            {
                string sTitle = CommonLibraryResources.Strings.ApplicationTraining;
                if (m_oTrainingData != null && !string.IsNullOrEmpty(m_oTrainingData.TrainingTitle))
                {
                    sTitle = m_oTrainingData.TrainingTitle;
                }
                ZALDETIABox.Show(CommonLibraryResources.Strings.NoTrainingData, sTitle, MessageBoxButtons.OK, SystemIcons.Warning);
                return;
            }
            if (m_frmTraining == null)
            {
                m_frmTraining = new TrainingModule();
                m_frmTraining.Initialize(m_oTrainingData);
                m_frmTraining.Focus();
                m_frmTraining.FormClosed += new FormClosedEventHandler(m_frmTraining_FormClosed);
                // Only want this popup form active. We don't want to make the main form inactive, leaving 2 active forms on the screen. Going from 1 to 2 to 1 was calcing position when main form was inactive, which led to the popup opening behind the main form.
                m_frmTraining.Show();
            }
            else
            {
                if (m_frmTraining.WindowState == FormWindowState.Minimized)
                {
                    if (m_frmTraining.WasMaximized)
                    {
                        m_frmTraining.WindowState = FormWindowState.Maximized;
                    }
                    else
                    {
                        m_frmTraining.WindowState = FormWindowState.Normal;
                    }
                }
                if (m_frmTraining.Focused == false)
                {
                    m_frmTraining.Focus();
                }
            }

            m_frmTraining.DefaultTabPage(DefaultCode);
            m_frmTraining.Activate();

            // The training form may be disabled if the user opens training from that form and then the main form,
            //      then switch back to the training form.
            if (UIHelper.IsWindowEnabled(m_frmTraining.Handle) == false)
            {
                UIHelper.EnableWindow(m_frmTraining.Handle, true);
            }
        }

        /// <summary>
        /// Acts only on the first selected item, removing it and reinserting it one place up or
        /// down, then reselecting it. It does nothing with no selection, or when the item is
        /// already first (moving up) or last (moving down). For example, index 2 moved up is
        /// reinserted at 1.
        /// </summary>
        public static void MoveListViewItem(ListView ListView, bool MoveUp)
        {
            if (ListView.SelectedItems.Count == 0)
            {
                return;
            }
            int iIndex = ListView.SelectedItems[0].Index;
            ListViewItem item = ListView.SelectedItems[0];

            if (MoveUp)
            {
                if (iIndex == 0)
                {
                    return;
                }
                ListView.Items.RemoveAt(iIndex);
                ListView.Items.Insert(iIndex - 1, item);
                ListView.Items[iIndex - 1].Selected = true;
            }
            else
            {
                if (iIndex == ListView.Items.Count - 1)
                {
                    return;
                }
                ListView.Items.RemoveAt(iIndex);
                ListView.Items.Insert(iIndex + 1, item);
                ListView.Items[iIndex + 1].Selected = true;
            }
            ListView.Refresh();
            ListView.Focus();
        }

        /// <summary>
        /// Inactive items get gray italic text in the list's font family and size, and any other
        /// status restores the list's fore color and a regular font. Each call creates a new Font
        /// for the item.
        /// </summary>
        public static void UpdateListViewItemStatus(ListView ListView, ListViewItem Item, TrainingStatus NewStatus)
        {
            if (NewStatus == TrainingStatus.Inactive)
            {
                Item.ForeColor = System.Drawing.SystemColors.GrayText;
                Item.Font = new System.Drawing.Font(ListView.Font.FontFamily, ListView.Font.Size, FontStyle.Italic);
            }
            else
            {
                Item.ForeColor = ListView.ForeColor;
                Item.Font = new System.Drawing.Font(ListView.Font.FontFamily, ListView.Font.Size, FontStyle.Regular);
            }
            ListView.Refresh();
            ListView.Focus();
        }

        /// <summary>
        /// Removes the close handler, disposes the window and clears the reference. It does nothing
        /// when no window is open.
        /// </summary>
        public static void CloseTrainingModule()
        {
            if (m_frmTraining != null)
            {
                m_frmTraining.FormClosed -= new FormClosedEventHandler(m_frmTraining_FormClosed);
                m_frmTraining.Dispose();
                m_frmTraining = null;
            }
        }

        /// <summary>
        /// Opens a mailto URI addressed to the data's default email, with the training title (or
        /// the default title) URI-escaped as the subject. It throws if Initialize has not stored
        /// data.
        /// </summary>
        internal static void LaunchEmail()
        {
            string sTitle = CommonLibraryResources.Strings.ApplicationTraining;
            if (!string.IsNullOrEmpty(m_oTrainingData.TrainingTitle))
            {
                sTitle = m_oTrainingData.TrainingTitle;
            }
            System.Diagnostics.Process.Start("mailto:" + m_oTrainingData.DefaultEmail + "?subject=" + Uri.EscapeDataString(sTitle ?? string.Empty));
        }

        internal static void ShowHelp(Control parent, string HelpFile, string Topic)
        {
            // The help file is looked up under the stored application path.
            Help.ShowHelp(parent, Path.Combine(m_oTrainingData.ApplicationPath, HelpFile), Topic);
        }

        #endregion
    }
}
