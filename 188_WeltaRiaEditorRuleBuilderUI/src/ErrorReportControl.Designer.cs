namespace WeltaRiaEditor.RuleBuilder.UI
{
    partial class ErrorReportControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.ctlWebBrowser = new System.Windows.Forms.WebBrowser();
            this.SuspendLayout();
            // 
            // ctlWebBrowser
            // 
            this.ctlWebBrowser.AllowWebBrowserDrop = false;
            this.ctlWebBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlWebBrowser.Location = new System.Drawing.Point(0, 0);
            this.ctlWebBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.ctlWebBrowser.Name = "ctlWebBrowser";
            this.ctlWebBrowser.Size = new System.Drawing.Size(590, 527);
            this.ctlWebBrowser.TabIndex = 2;
            this.ctlWebBrowser.WebBrowserShortcutsEnabled = false;
            // 
            // ErrorReportControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ctlWebBrowser);
            this.Name = "ErrorReportControl";
            this.Size = new System.Drawing.Size(590, 527);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.WebBrowser ctlWebBrowser;

        private HTMLErrorReportOptions oReportOptions = new HTMLErrorReportOptions();

        private System.Collections.Generic.IEnumerable<PKScriptGenerator.SimpleRule> oSourceRules = null;
    }
}
