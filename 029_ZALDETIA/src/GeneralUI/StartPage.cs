/*
 * Hosts a WebBrowser that shows a start page and offers refresh, print preview, print and save-as
 * commands through the browser's context menu. Initialize stores the application object, builds
 * the address and starts navigation. The browser events then drive the wait cursor and the
 * progress bar while the page loads.
 */
using ZALDETIA.ApplicationObject;
using System;
using System.Windows.Forms;

namespace ZALDETIA.GeneralUI
{
    public partial class StartPage : UserControl
    {
        private clsApplicationObject m_oAppObject;
        private string m_sWebAddress = string.Empty;

        public StartPage()
        {
            InitializeComponent();
        }

        [STAThread]
        private static void Main(string[] args)
        {
        }

        public void Initialize(clsApplicationObject AppObject, string LocalFilePath)
        {
            m_oAppObject = AppObject;

            m_sWebAddress = string.Empty;
            // The check is case-sensitive. A path ending in ".mht", such as "Home.mht", becomes
            // StartupPath + "\Images\Home.mht". Any other value, a URL for example, is navigated
            // to exactly as passed.
            if (LocalFilePath.EndsWith(".mht"))
            {
                m_sWebAddress = System.Windows.Forms.Application.StartupPath + "\\Images\\";
            }

            m_sWebAddress += LocalFilePath;
            // Script errors raised by the page are not shown as dialogs.
            webBrowserStartPage.ScriptErrorsSuppressed = true;
            webBrowserStartPage.Navigate(m_sWebAddress);
        }

        private void tsmiRefresh_Click(object sender, EventArgs e)
        {
            webBrowserStartPage.Refresh();
        }

        private void printPreviewToolStripMenuItem_Click(object sender, EventArgs e)
        {
            webBrowserStartPage.ShowPrintPreviewDialog();
        }

        private void printToolStripMenuItem_Click(object sender, EventArgs e)
        {
            webBrowserStartPage.ShowPrintDialog();
        }

        private void saveAsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            webBrowserStartPage.ShowSaveAsDialog();
        }

        private void webBrowserStartPage_Navigating(object sender, WebBrowserNavigatingEventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            try
            {
                System.Windows.Forms.Application.DoEvents();
            }
            catch { }
        }

        private void webBrowserStartPage_Navigated(object sender, WebBrowserNavigatedEventArgs e)
        {
            this.Cursor = Cursors.Default;
        }

        private void webBrowserStartPage_ProgressChanged(object sender, WebBrowserProgressChangedEventArgs e)
        {
            // The bar shows only in the middle of a load. Current 40 of maximum 100 shows it,
            // while current equal to maximum, or -1 (which marks the end of the load), hides it.
            bool bShowProgressBar = (e.MaximumProgress != e.CurrentProgress) && (e.CurrentProgress != -1);
            pbMain.Visible = bShowProgressBar;
            if (bShowProgressBar)
            {
                this.Cursor = Cursors.WaitCursor;
            }

            pbMain.Maximum = Convert.ToInt32(e.MaximumProgress);
            if (e.CurrentProgress != -1)
            {
                // Value is clamped to Maximum because a ProgressBar throws when Value exceeds it.
                // When current is -1 the previous value is kept.
                pbMain.Value = Math.Min(Convert.ToInt32(e.CurrentProgress), pbMain.Maximum);
            }
        }

        private void webBrowserStartPage_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            this.Cursor = Cursors.Default;
        }
    }
}
