/*
 * Hosts a web view in its own window that follows the page title, opens links to chosen file types
 * in further windows of the same kind, and ties a help topic to F1 and the caption Help button.
 * Only the constructor that takes a start address wires the title, new-window, close and dispose
 * handlers, so a window built with the parameterless constructor does none of these. On close the
 * view is drained and disposed, and COM is asked to unload libraries no longer in use.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Drawing;

namespace ZALDETIA.CommonLibrary
{
    public class FormFENMEROWebBrowser : Form
    {
        #region Members
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private System.ComponentModel.IContainer components;
        private ZALDETIA.CommonLibrary.ctlParadigmWebView webView;

        #endregion

        #region Constructors

        public FormFENMEROWebBrowser()
        {
            InitializeComponent();
            // Points F1 and the caption Help button at one topic inside the compiled help file
            // named by the constants.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

        }

        //constructor takes a starting URI to naviage to, designed to be used when calling the parameterless constructor will spawn the FormFENMEROWebBrowser to open
        //additional documents.
        public FormFENMEROWebBrowser(System.Drawing.Icon icon, System.Uri url, List<string> extensionsToOpenSeperately,bool usingToDisplayFileOnly)
        {
            if (icon != null)
                this.Icon = icon;

            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Handlers are attached only after InitializeComponent, because webView is created
            // inside that call.
            this.FormClosed += new FormClosedEventHandler(FormFENMEROWebBrowser_FormClosed);
            this.Disposed += new EventHandler(FormFENMEROWebBrowser_Disposed);
            this.webView.DocumentTitleChanged += new ctlParadigmWebView.DocumentTitleChangedDelegate(webView_DocumentTitleChanged);
            this.webView.SpawnNewBrowser += new ctlParadigmWebView.SpawnNewBrowserDelegate(webView_SpawnNewBrowser);
            // The same list object is passed to every window spawned from this one, so the whole
            // chain opens the same extensions separately.
            webView.FileExtensionsThatSpawnNewBrowser = extensionsToOpenSeperately;

            webView.Navigate(url.ToString());
        }

        private void FormFENMEROWebBrowser_Disposed(object sender, EventArgs e)
        {
            // Asks COM again to unload unused libraries once the form itself is disposed.
            CoFreeUnusedLibraries();
        }

        private bool webView_SpawnNewBrowser(string uri)
        {
            // new Uri throws UriFormatException for a string that is not a valid absolute address;
            // the new window takes this window's icon and extension list, is shown modeless, and
            // true goes back to the view for every request.
            FormFENMEROWebBrowser fWebBrowser = new FormFENMEROWebBrowser(this.Icon, new Uri(uri), this.webView.FileExtensionsThatSpawnNewBrowser, false);
            fWebBrowser.Show();
            return true;
        }

        private void FormFENMEROWebBrowser_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The view is hidden, then messages are pumped until it is no longer busy, so it is
            // not disposed in the middle of a load; CoFreeUnusedLibraries then lets COM unload
            // DLLs nobody still uses.
            this.webView.Visible = false;
            while (this.webView.IsBusy)
            {
                System.Windows.Forms.Application.DoEvents();
            }
            this.webView.Dispose();
            CoFreeUnusedLibraries();
        }

        [System.Runtime.InteropServices.DllImport("ole32.dll")]
        static extern void CoFreeUnusedLibraries();

        #endregion

        #region Event Handlers

        private void webView_DocumentTitleChanged()
        {
            // Keeps the window caption equal to the current page title.
            this.Text = this.webView.DocumentTitle;
        }

        #endregion

        #region Windows Form Designer generated code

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormFENMEROWebBrowser));
            this.webView = new ZALDETIA.CommonLibrary.ctlParadigmWebView();
            this.SuspendLayout();
            // 
            // webView
            // 
            resources.ApplyResources(this.webView, "webView");
            this.webView.FileExtensionsThatSpawnNewBrowser = null;
            this.webView.Name = "webView";
            this.webView.OpenNewBrowserWindowForAllNavigation = false;
            this.webView.ScriptErrorsSuppressed = false;
            // 
            // FormFENMEROWebBrowser
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.webView);
            this.Name = "FormFENMEROWebBrowser";
            this.ResumeLayout(false);
        }

        #endregion
    }
}
