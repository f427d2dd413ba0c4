using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    partial class ctlParadigmWebView 
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.webBrowser = new System.Windows.Forms.WebBrowser();
            this.webView = new Microsoft.Web.WebView2.WinForms.WebView2();
            this.pnlInstallWebViewRuntime = new System.Windows.Forms.Panel();
            this.lnkInstallWebViewRuntime = new System.Windows.Forms.LinkLabel();
            ((System.ComponentModel.ISupportInitialize)(this.webView)).BeginInit();
            this.pnlInstallWebViewRuntime.SuspendLayout();
            this.SuspendLayout();
            // 
            // webBrowser
            // 
            this.webBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.webBrowser.Location = new System.Drawing.Point(0, 0);
            this.webBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.webBrowser.Name = "webBrowser";
            this.webBrowser.Size = new System.Drawing.Size(564, 398);
            this.webBrowser.TabIndex = 0;
            this.webBrowser.Visible = false;
            // 
            // webView
            // 
            this.webView.AllowExternalDrop = true;
            this.webView.CreationProperties = null;
            this.webView.DefaultBackgroundColor = System.Drawing.Color.White;
            this.webView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.webView.Location = new System.Drawing.Point(0, 0);
            this.webView.Name = "webView";
            this.webView.Size = new System.Drawing.Size(564, 398);
            this.webView.TabIndex = 2;
            this.webView.ZoomFactor = 1D;
            this.webView.CoreWebView2InitializationCompleted += this.webView_CoreWebView2InitializationCompleted;
            // 
            // pnlInstallWebViewRuntime
            // 
            this.pnlInstallWebViewRuntime.Controls.Add(this.lnkInstallWebViewRuntime);
            this.pnlInstallWebViewRuntime.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlInstallWebViewRuntime.Location = new System.Drawing.Point(0, 0);
            this.pnlInstallWebViewRuntime.Name = "pnlInstallWebViewRuntime";
            this.pnlInstallWebViewRuntime.Size = new System.Drawing.Size(564, 21);
            this.pnlInstallWebViewRuntime.TabIndex = 3;
            // 
            // lnkInstallWebViewRuntime
            // 
            this.lnkInstallWebViewRuntime.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lnkInstallWebViewRuntime.Location = new System.Drawing.Point(0, 0);
            this.lnkInstallWebViewRuntime.Name = "lnkInstallWebViewRuntime";
            this.lnkInstallWebViewRuntime.Size = new System.Drawing.Size(564, 21);
            this.lnkInstallWebViewRuntime.TabIndex = 0;
            this.lnkInstallWebViewRuntime.TabStop = true;
            this.lnkInstallWebViewRuntime.Text = "For a more stable experience, install the new Microsoft Edge runtime.";
            this.lnkInstallWebViewRuntime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lnkInstallWebViewRuntime.LinkClicked += this.lnkInstallWebViewRuntime_LinkClicked;
            // 
            // ctlParadigmWebView
            // 
            this.Controls.Add(this.pnlInstallWebViewRuntime);
            this.Controls.Add(this.webView);
            this.Controls.Add(this.webBrowser);
            this.Name = "ctlParadigmWebView";
            this.Size = new System.Drawing.Size(564, 398);
            ((System.ComponentModel.ISupportInitialize)(this.webView)).EndInit();
            this.pnlInstallWebViewRuntime.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.WebBrowser webBrowser;
        private Microsoft.Web.WebView2.WinForms.WebView2 webView;
        private System.Windows.Forms.Panel pnlInstallWebViewRuntime;
        private System.Windows.Forms.LinkLabel lnkInstallWebViewRuntime;
    }
}
