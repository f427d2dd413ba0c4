namespace ZALDETIA.GeneralUI
{
    partial class StartPage
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.WebBrowser webBrowserStartPage;
        private System.Windows.Forms.ContextMenuStrip contextMenuStartPage;
        private System.Windows.Forms.ToolStripMenuItem tsmiRefresh;
        private System.Windows.Forms.ToolStripMenuItem printToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem printPreviewToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem saveAsToolStripMenuItem;
        private System.Windows.Forms.ProgressBar pbMain;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StartPage));
            this.webBrowserStartPage = new System.Windows.Forms.WebBrowser();
            this.contextMenuStartPage = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.printPreviewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.printToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.saveAsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pbMain = new System.Windows.Forms.ProgressBar();
            this.contextMenuStartPage.SuspendLayout();
            this.SuspendLayout();
            // 
            // webBrowserStartPage
            // 
            resources.ApplyResources(this.webBrowserStartPage, "webBrowserStartPage");
            this.webBrowserStartPage.ContextMenuStrip = this.contextMenuStartPage;
            this.webBrowserStartPage.MinimumSize = new System.Drawing.Size(20, 20);
            this.webBrowserStartPage.Name = "webBrowserStartPage";
            this.webBrowserStartPage.ProgressChanged += new System.Windows.Forms.WebBrowserProgressChangedEventHandler(this.webBrowserStartPage_ProgressChanged);
            this.webBrowserStartPage.Navigating += new System.Windows.Forms.WebBrowserNavigatingEventHandler(this.webBrowserStartPage_Navigating);
            this.webBrowserStartPage.DocumentCompleted += new System.Windows.Forms.WebBrowserDocumentCompletedEventHandler(this.webBrowserStartPage_DocumentCompleted);
            this.webBrowserStartPage.Navigated += new System.Windows.Forms.WebBrowserNavigatedEventHandler(this.webBrowserStartPage_Navigated);
            // 
            // contextMenuStartPage
            // 
            this.contextMenuStartPage.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiRefresh,
            this.printPreviewToolStripMenuItem,
            this.printToolStripMenuItem,
            this.saveAsToolStripMenuItem});
            this.contextMenuStartPage.Name = "contextmenuWebbrowser";
            resources.ApplyResources(this.contextMenuStartPage, "contextMenuStartPage");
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
            // pbMain
            // 
            resources.ApplyResources(this.pbMain, "pbMain");
            this.pbMain.Name = "pbMain";
            // 
            // StartPage
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pbMain);
            this.Controls.Add(this.webBrowserStartPage);
            this.Name = "StartPage";
            this.contextMenuStartPage.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
