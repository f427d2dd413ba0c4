/*
 * Shows a server-hosted dashboard page in an embedded browser and reloads it on a timer.
 * Initialize builds the page address and first loads a local placeholder page; the first finished
 * document then turns the timer on and requests the real page with a Basic Authorization header
 * taken from the current user. Each later tick requests the page again, and every finished load of
 * that exact address restarts the interval. A context menu offers refresh, print, print preview
 * and save, while a progress bar and wait cursor follow loading.
 */
using System;
using System.IO;
using System.Text;
using System.Drawing;
using System.Windows.Forms;

using Errhandler = ZALDETIA.Errorhandler;

namespace ZALDETIA.GeneralUI
{
    public class Dashboard : UserControl
    {
        #region Variables
        /// <summary>
        /// Set only by Initialize, which must run before any navigation, since NavigateToDashboard
        /// reads the user's name and password from it.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private string m_sUrl = "";
        /// <summary>
        /// False until the placeholder page finishes loading; it flips once and is never reset.
        /// </summary>
        private Boolean m_StartupPageLoaded;
        #endregion

        #region Controls
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.WebBrowser webrowser;
        private System.Windows.Forms.ContextMenuStrip contextmenuWebbrowser;
        private System.Windows.Forms.ToolStripMenuItem tsmiRefresh;
        private System.Windows.Forms.ToolStripMenuItem printToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem printPreviewToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem saveAsToolStripMenuItem;
        private System.Windows.Forms.Timer timerRefresh;
        private System.Windows.Forms.ProgressBar pbMain;
        #endregion

        [STAThread]
        static void Main(string[] args)
        {
        }

        #region Public Methods

        public Dashboard()
        {
            InitializeComponent();
        }

        public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject appobj, String VirtualPath)
        {
            Initialize(appobj,VirtualPath, "Default");
        }

        public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject appobj, String VirtualPath, String AspxPage)
        {
            Initialize(appobj, VirtualPath, AspxPage, "");
        }

        /// <summary>
        /// With VirtualPath "app", AspxPage "Default" and an empty QueryString the address becomes
        /// S/app/Default.aspx?fromapp=1&amp;ReturnUrl=Default.aspx?fromapp=1, where S is
        /// RemoteServer1; a non-empty QueryString is inserted after fromapp=1 with its own
        /// ampersand.
        /// </summary>
        public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject appobj, String VirtualPath, String AspxPage,string QueryString)
        {
            m_oAppObject = appobj;
            string sURI = m_oAppObject.AppConfig.RemoteServer1 + "/" + VirtualPath + "/" + AspxPage + ".aspx";
            m_sUrl = sURI + "?fromapp=1";
            if (QueryString != null && QueryString.Length > 0)
            {
                m_sUrl = m_sUrl + "&" + QueryString;
            }
            m_sUrl = m_sUrl + "&ReturnUrl=" + AspxPage + ".aspx?fromapp=1";
            // 300000 ms gives five minutes between reloads.
            timerRefresh.Interval = 300000;
            string loading = GetLoadingFile();
            // The placeholder is loaded first so that its completion, handled in
            // webrowser_DocumentCompleted, starts the real request.
            webrowser.Navigate(loading);
        }

        private string GetLoadingFile()
        {
            string htmFile = Application.StartupPath + @"\InventoryDashboard.htm";
            // A minimal loading page is written under the application's startup folder only when
            // none exists, so later runs reuse the same file.
            if (!File.Exists(htmFile))
            {
                string html = @"<html><title>Dashboard Startup</title><body><p>loading...</p></body></html>";

                StreamWriter sw = new StreamWriter(new FileStream(htmFile,FileMode.Create));
                sw.WriteLine(html);
                sw.Flush();
                sw.Close();
            }
            return htmFile;
        }

        #endregion

        #region Event Handlers

        private void tsmiRefresh_Click(object sender, EventArgs e)
        {
            webrowser.Refresh();
        }

        private void printPreviewToolStripMenuItem_Click(object sender, EventArgs e)
        {
            webrowser.ShowPrintPreviewDialog();
        }

        private void printToolStripMenuItem_Click(object sender, EventArgs e)
        {
            webrowser.ShowPrintDialog();
        }

        private void saveAsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            webrowser.ShowSaveAsDialog();
        }

        private void webrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            this.pbMain.Visible = false;
            this.Cursor = Cursors.Default;

            //this is the first doc completion after loading app
            if (m_StartupPageLoaded == false)
            {
                timerRefresh.Enabled = true;
                m_StartupPageLoaded = true;
                NavigateToDashboard();
            }

            // Exact string match against the built address; a load ending on any other address,
            // such as after a redirect, leaves the timer on its current schedule.
            if (webrowser.Document.Url.ToString() == m_sUrl)
            {
                // Stop then Start restarts the five-minute count from this load.
                timerRefresh.Stop();
                timerRefresh.Start();
            }
            
        }

        private void NavigateToDashboard()
        {
            try
            {
                // The header carries the Base64 of the ASCII bytes of name:password and ends with
                // CR LF, and it goes with the empty frame name and zero-length post data.
                string headerInfo = m_oAppObject.User.UserName + ":" + m_oAppObject.User.Password;

                headerInfo = Convert.ToBase64String(new ASCIIEncoding().GetBytes(headerInfo));
                byte[] arrByteData = new byte[0];
                webrowser.Navigate(m_sUrl, "", arrByteData, "Authorization: Basic " + headerInfo + Convert.ToChar(13) + Convert.ToChar(10));
            }
            catch(Exception oErr)
            {
                // Any failure is shown in the error dialog rather than passed up, so a failed
                // reload from a timer tick also raises a dialog.
                Errhandler.ErrorHandler f = new Errhandler.ErrorHandler(oErr);
                f.ShowDialog();
                f.Dispose();
            }
        }

        private void webrowser_Navigating(object sender, WebBrowserNavigatingEventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            // DoEvents lets the wait cursor appear before the load continues.
            Application.DoEvents();
        }

        private void webrowser_Navigated(object sender, WebBrowserNavigatedEventArgs e)
        {
            this.Cursor = Cursors.Default;

        }

        private void timerRefresh_Tick(object sender, EventArgs e)
        {
            NavigateToDashboard();
        }

        private void webrowser_ProgressChanged(object sender, WebBrowserProgressChangedEventArgs e)
        {
            // CurrentProgress is -1 once a download has finished, so the bar shows only mid-load;
            // 40 of 100 shows it, while 100 of 100 or -1 hides it.
            bool showProgressBar = (e.MaximumProgress != e.CurrentProgress) && (e.CurrentProgress != -1);
            this.pbMain.Visible = showProgressBar;

            if (showProgressBar)
            {
                this.Cursor = Cursors.WaitCursor;;
            }

            // Maximum is set before Value, and Value is capped at Maximum, so the value stays
            // within the bar's range.
            this.pbMain.Maximum = Convert.ToInt32(e.MaximumProgress);
            if (e.CurrentProgress != -1)
                this.pbMain.Value = Convert.ToInt32(Math.Min(e.CurrentProgress, e.MaximumProgress)); 
        }
        #endregion

        #region Component Designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Dashboard));
            this.webrowser = new System.Windows.Forms.WebBrowser();
            this.contextmenuWebbrowser = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.printPreviewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.printToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.saveAsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.timerRefresh = new System.Windows.Forms.Timer(this.components);
            this.pbMain = new System.Windows.Forms.ProgressBar();
            this.contextmenuWebbrowser.SuspendLayout();
            this.SuspendLayout();
            // 
            // webrowser
            // 
            this.webrowser.ContextMenuStrip = this.contextmenuWebbrowser;
            resources.ApplyResources(this.webrowser, "webrowser");
            this.webrowser.Name = "webrowser";
            this.webrowser.ScriptErrorsSuppressed = true;
            this.webrowser.DocumentCompleted += new System.Windows.Forms.WebBrowserDocumentCompletedEventHandler(this.webrowser_DocumentCompleted);
            this.webrowser.Navigated += new System.Windows.Forms.WebBrowserNavigatedEventHandler(this.webrowser_Navigated);
            this.webrowser.Navigating += new System.Windows.Forms.WebBrowserNavigatingEventHandler(this.webrowser_Navigating);
            this.webrowser.ProgressChanged += new System.Windows.Forms.WebBrowserProgressChangedEventHandler(this.webrowser_ProgressChanged);
            // 
            // contextmenuWebbrowser
            // 
            this.contextmenuWebbrowser.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiRefresh,
            this.printPreviewToolStripMenuItem,
            this.printToolStripMenuItem,
            this.saveAsToolStripMenuItem});
            this.contextmenuWebbrowser.Name = "contextmenuWebbrowser";
            resources.ApplyResources(this.contextmenuWebbrowser, "contextmenuWebbrowser");
            // 
            // tsmiRefresh
            // 
            this.tsmiRefresh.Name = "tsmiRefresh";
            resources.ApplyResources(this.tsmiRefresh, "tsmiRefresh");
            this.tsmiRefresh.Click += new System.EventHandler(this.tsmiRefresh_Click);
            // 
            // printPreviewToolStripMenuItem
            // 
            this.printPreviewToolStripMenuItem.Name = "printPreviewToolStripMenuItem";
            resources.ApplyResources(this.printPreviewToolStripMenuItem, "printPreviewToolStripMenuItem");
            this.printPreviewToolStripMenuItem.Click += new System.EventHandler(this.printPreviewToolStripMenuItem_Click);
            // 
            // printToolStripMenuItem
            // 
            this.printToolStripMenuItem.Name = "printToolStripMenuItem";
            resources.ApplyResources(this.printToolStripMenuItem, "printToolStripMenuItem");
            this.printToolStripMenuItem.Click += new System.EventHandler(this.printToolStripMenuItem_Click);
            // 
            // saveAsToolStripMenuItem
            // 
            this.saveAsToolStripMenuItem.Name = "saveAsToolStripMenuItem";
            resources.ApplyResources(this.saveAsToolStripMenuItem, "saveAsToolStripMenuItem");
            this.saveAsToolStripMenuItem.Click += new System.EventHandler(this.saveAsToolStripMenuItem_Click);
            // 
            // timerRefresh
            // 
            this.timerRefresh.Interval = 300000;
            this.timerRefresh.Tick += new System.EventHandler(this.timerRefresh_Tick);
            // 
            // pbMain
            // 
            resources.ApplyResources(this.pbMain, "pbMain");
            this.pbMain.Name = "pbMain";
            // 
            // Dashboard
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pbMain);
            this.Controls.Add(this.webrowser);
            this.Name = "Dashboard";
            this.contextmenuWebbrowser.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
