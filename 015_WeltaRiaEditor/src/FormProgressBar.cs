/*
 * Shows a caption and a progress bar while a long task runs, driven by repeated UpdateProgressBar
 * calls. A call with Completed 0 resets the bar to the range 0..Total, later calls move the bar,
 * and the call where Completed equals Total sets DialogResult to OK.
 */
using System;
using System.Windows.Forms;

namespace WeltaRiaEditor
{
    public class FormProgressBar : System.Windows.Forms.Form
    {
        public FormProgressBar()
            : this(String.Empty)
        {
        }

        public FormProgressBar(string Action)
        {
            InitializeComponent();

            this.Action = Action;
        }

        public string Action
        {
            get { return this.lblAction.Text; }
            set { this.lblAction.Text = value; }
        }

        /// <summary>
        /// After the reset, Completed must stay within 0..Total, because ProgressBar.Value throws
        /// outside Minimum..Maximum. For example, Total 4 takes calls 0, 1, 2, 3 and 4, and the
        /// last one also sets OK. With Total 0 the single call 0 both resets and finishes. A first
        /// call with a nonzero Completed uses whatever Maximum was set before.
        /// </summary>
        public void UpdateProgressBar(int Completed, int Total)
        {
            if (Completed == 0)
            {
                this.pBar.Minimum = 0;
                this.pBar.Value = 0;
                this.pBar.Step = 1;
                this.pBar.Maximum = Total;
                // Refresh repaints the label at once, so the caption shows even while the work
                // keeps the UI thread busy.
                this.lblAction.Refresh();
            }
            else
            {
                this.pBar.Value = Completed;
            }

            if (Completed == Total)
            {
                this.DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Works like the two-argument overload, but the reset call also replaces the caption.
        /// Later calls ignore Action.
        /// </summary>
        public void UpdateProgressBar(int Completed, int Total, string Action)
        {
            if (Completed == 0)
            {
                this.pBar.Minimum = 0;
                this.pBar.Value = 0;
                this.pBar.Maximum = Total;
                this.pBar.Step = 1;
                this.lblAction.Text = Action;
                this.lblAction.Refresh();
            }
            else
            {
                this.pBar.Value = Completed;
            }

            if (Completed == Total)
            {
                this.DialogResult = DialogResult.OK;
            }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormProgressBar));
            this.pBar = new System.Windows.Forms.ProgressBar();
            this.lblAction = new System.Windows.Forms.Label();
            this.SuspendLayout();
            //
            // pBar
            //
            resources.ApplyResources(this.pBar, "pBar");
            this.pBar.Name = "pBar";
            //
            // lblAction
            //
            resources.ApplyResources(this.lblAction, "lblAction");
            this.lblAction.Name = "lblAction";
            //
            // FormProgressBar
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblAction);
            this.Controls.Add(this.pBar);
            this.Name = "FormProgressBar";
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.ProgressBar pBar;
        private System.Windows.Forms.Label lblAction;
        #endregion
    }
}
