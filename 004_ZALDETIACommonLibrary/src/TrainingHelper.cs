/*
 * Static helper that owns the single training window and the shared training data. Initialize
 * stores the data and sets IsInitialized only when it has something to show. DisplayTrainingModule
 * then either warns, creates and shows the window, or restores and reactivates the existing one.
 * Closing the window disposes it and clears the reference, so the next call builds a new one. The
 * helper also carries list-view helpers for reordering items and styling them by TrainingStatus,
 * plus email and help launchers that read the stored data.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Drawing;
using ZALDETIA.CommonLibrary.UI;

namespace ZALDETIA.CommonLibrary
{
    public class TrainingHelper
    {
        static TrainingData m_oTrainingData;

        public static void Initialize(TrainingData TrainingData)
        {
            m_oTrainingData = TrainingData;
            // A null argument leaves IsInitialized false, so DisplayTrainingModule shows the
            // no-data warning.
            IsInitialized = m_oTrainingData == null ? false : m_oTrainingData.HasDataForDisplay();
        }

        public static bool IsInitialized { get; private set; }

        public static void DisplayTrainingModule()
        {
            DisplayTrainingModule(null);
        }
        public static void DisplayTrainingModule(string DefaultCode)
        {
            // The warning uses the training title when data exists but has nothing to display, and
            // the generic application training caption otherwise.
            if (!IsInitialized)
            {
                string appTraining = Strings.ApplicationTraining;
                if (m_oTrainingData != null && !String.IsNullOrEmpty(m_oTrainingData.TrainingTitle))
                    appTraining = m_oTrainingData.TrainingTitle;
                ZALDETIABox.Show(Strings.NoTrainingData, appTraining,
                            MessageBoxButtons.OK, SystemIcons.Warning);
                return;
            }

            // Only one window exists at a time; later calls reuse it.
            if (m_frmTraining == null)
            {
                m_frmTraining = new TrainingModule();
                m_frmTraining.Initialize(m_oTrainingData);
                m_frmTraining.Focus();

                // Handle the FormClosed event so we can dispose of the form ourselves.
                m_frmTraining.FormClosed += new FormClosedEventHandler(m_frmTraining_FormClosed);

                m_frmTraining.Show();
            }
            else
            {
                // A minimized window is restored to its previous state, maximized or normal,
                // according to WasMaximized.
                if (m_frmTraining.WindowState == FormWindowState.Minimized)
                {
                    if (m_frmTraining.WasMaximized)
                        m_frmTraining.WindowState = FormWindowState.Maximized;
                    else
                        m_frmTraining.WindowState = FormWindowState.Normal;
                }
                if (!m_frmTraining.Focused)
                    m_frmTraining.Focus();
            }

            // Runs on both paths, so DefaultCode, possibly null, picks the tab on every call.
            m_frmTraining.DefaultTabPage(DefaultCode);
            m_frmTraining.Activate();

            // Re-enables the window handle if it is currently disabled, so the activated window
            // accepts input.
            if (!UIHelper.IsWindowEnabled(m_frmTraining.Handle))
                UIHelper.EnableWindow(m_frmTraining.Handle, true);
        }

        /// <summary>
        /// Moves only the first selected item by one place. Example: with items A, B, C, B selected
        /// and MoveUp true, B is removed from index 1 and inserted at 0, giving B, A, C, and it is
        /// reselected at index 0. Nothing changes at either end or when nothing is selected.
        /// </summary>
        public static void MoveListViewItem(ListView ListView, bool MoveUp)
        {
            if (ListView.SelectedItems.Count == 0)
                return;

            int selectedIndex = ListView.SelectedItems[0].Index;
            ListViewItem selectedItem = ListView.SelectedItems[0];
            if (MoveUp)
            {
                if (selectedIndex == 0)
                    return;

                ListView.Items.RemoveAt(selectedIndex);
                ListView.Items.Insert(selectedIndex - 1, selectedItem);
                ListView.Items[selectedIndex - 1].Selected = true;
            }
            else
            {
                if (selectedIndex == ListView.Items.Count - 1)
                    return;

                ListView.Items.RemoveAt(selectedIndex);
                ListView.Items.Insert(selectedIndex + 1, selectedItem);
                ListView.Items[selectedIndex + 1].Selected = true;
            }

            ListView.Refresh();
            ListView.Focus(); //BUG 26489  
        }
        /// <summary>
        /// Inactive items become gray italic; any other status restores the list's colour and
        /// regular style. A new Font is built on each call from the list's family and size.
        /// </summary>
        public static void UpdateListViewItemStatus(ListView ListView, ListViewItem Item, TrainingStatus NewStatus)
        {
            //Update the styles for the selected item
            if (NewStatus == TrainingStatus.Inactive)
            {
                Item.ForeColor = SystemColors.GrayText;
                Item.Font = new Font(ListView.Font.FontFamily, ListView.Font.Size, FontStyle.Italic);
            }
            else
            {
                Item.ForeColor = ListView.ForeColor;
                Item.Font = new Font(ListView.Font.FontFamily, ListView.Font.Size, FontStyle.Regular);
            }

            ListView.Refresh();
            ListView.Focus(); //BUG 26489  
        }

        /// <summary>
        /// Both launchers dereference the stored data, so Initialize must have been given non-null
        /// data first.
        /// </summary>
        internal static void LaunchEmail()
        {
            string appTraining = Strings.ApplicationTraining;
            if (!String.IsNullOrEmpty(m_oTrainingData.TrainingTitle))
                appTraining = m_oTrainingData.TrainingTitle;
            // Opens the default mail handler with the configured address, using the training title
            // as the subject.
            System.Diagnostics.Process.Start("mailto:" + m_oTrainingData.DefaultEmail + "?subject=" + appTraining);
        }

        internal static void ShowHelp(Control parent, string HelpFile, string Topic)
        {
            Help.ShowHelp(parent, Path.Combine(m_oTrainingData.ApplicationPath, HelpFile), Topic);
        }

        static void m_frmTraining_FormClosed(object sender, FormClosedEventArgs e)
        {
            CloseTrainingModule();
        }

        /// <summary>
        /// Nulling the field lets the next DisplayTrainingModule create a fresh window; the method
        /// does nothing when no window exists.
        /// </summary>
        public static void CloseTrainingModule()
        {
            // Dispose of the form ourselves. We must remove the event handler or
            // Dispose will not happen.
            if (m_frmTraining != null)
            {
                m_frmTraining.FormClosed -= new FormClosedEventHandler(m_frmTraining_FormClosed);
                m_frmTraining.Dispose();
                m_frmTraining = null;
            }
        }

        /// <summary>
        /// The one training window, or null when none is open.
        /// </summary>
        static TrainingModule m_frmTraining;
    }
}
