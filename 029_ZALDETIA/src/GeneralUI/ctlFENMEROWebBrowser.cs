/*
 * Wraps the WinForms web browser so that, once a first page has loaded, a navigation whose URL
 * ends in one of FileExtensionsThatSpawnNewBrowser is cancelled and its address handed to the
 * SpawnNewBrowser delegate. New-window requests are forwarded to the handler stored in NewWindow3.
 * The root subclass has handlers that show each such address in a new FormFENMEROWebBrowser
 * carrying IconForNewBrowsers and the same extension list.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using SHDocVw;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.GeneralUI
{
    [Obsolete("This control will always use IE, which is no longer supported by Microsoft. Use CommonUI.ctlParadigmWebView instead.")]
    public partial class ctlFENMEROWebBrowser : System.Windows.Forms.WebBrowser
    {
        private SHDocVw.WebBrowser m_activeXBrowser;
        /// <summary>
        /// Set by NavigateComplete2 and not cleared here, so the initial navigation is not diverted
        /// by BeforeNavigate2.
        /// </summary>
        private bool m_bFirstPageLoaded;
        private IContainer components;

        public ctlFENMEROWebBrowser()
        {
            SpawnNewBrowser = null;
        }

        private void m_activeXBrowser_NavigateComplete2(object pDisp, ref object URL)
        {
            m_bFirstPageLoaded = true;
        }

        public delegate void SpawnNewBrowserDelegate(Uri destination);
        public SpawnNewBrowserDelegate SpawnNewBrowser;

        public List<string> FileExtensionsThatSpawnNewBrowser { get; set; }

        /// <summary>
        /// Runs only after the first page, and only when both a delegate and an extension list are
        /// set; it compares the URL's end case-insensitively with each extension, e.g. ".pdf"
        /// matches a URL ending ".PDF", and the first match cancels the navigation and passes the
        /// URL on.
        /// </summary>
        private void m_activeXBrowser_BeforeNavigate2(object pDisp, ref object URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers, ref bool Cancel)
        {
            if (SpawnNewBrowser != null && this.m_bFirstPageLoaded && this.FileExtensionsThatSpawnNewBrowser != null)
            {
                foreach (string sExtension in this.FileExtensionsThatSpawnNewBrowser)
                {
                    if (URL.ToString().EndsWith(sExtension, StringComparison.InvariantCultureIgnoreCase))
                    {
                        Cancel = true;
                        SpawnNewBrowser.Invoke(new Uri(URL.ToString()));
                        return;
                    }
                }
            }
        }

        public SHDocVw.DWebBrowserEvents2_NewWindow3EventHandler NewWindow3;

        /// <summary>
        /// The ref arguments pass straight through, so a cancel set by the outside handler reaches
        /// the browser.
        /// </summary>
        private void m_activeXBrowser_NewWindow3(ref object ppDisp, ref bool cancel, uint dwFlags, string urlContext, string url)
        {
            if (this.NewWindow3 != null)
            {
                this.NewWindow3(ref ppDisp, ref cancel, dwFlags, urlContext, url);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.ResumeLayout(false);
        }

    }

    [Obsolete("This control will always use IE, which is no longer supported by Microsoft. Use CommonUI.ctlParadigmWebView instead.")]
    public partial class ctlFENMEROWebBrowserRoot : ctlFENMEROWebBrowser
    {
        public Icon IconForNewBrowsers { get; set; }

        /// <summary>
        /// Cancels the browser's own popup and shows the address in a new form instead; its
        /// signature matches the base's NewWindow3 delegate.
        /// </summary>
        private void NewWindowOpened(ref object ppDisp, ref bool cancel, uint dwFlags, string urlContext, string url)
        {
            cancel = true;
            Form oForm;
            oForm = new FormFENMEROWebBrowser(IconForNewBrowsers, new Uri(url), base.FileExtensionsThatSpawnNewBrowser, false);
            oForm.Show();
        }

        /// <summary>
        /// Matches SpawnNewBrowserDelegate; differs from NewWindowOpened only in the last
        /// constructor argument.
        /// </summary>
        private void OpenNewWindow(Uri url)
        {
            Form oForm;
            oForm = new FormFENMEROWebBrowser(IconForNewBrowsers, url, base.FileExtensionsThatSpawnNewBrowser, true);
            oForm.Show();
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.ResumeLayout(false);
        }
    }
}
