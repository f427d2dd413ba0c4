/*
 * Shows a rule view inside a WinForms window by putting a UCPPRuleView into an ElementHost that
 * fills the client area. The constructor stores the view type and connection string, builds the
 * view from them, sets the view's Tag to this form so the view holds a reference to its host, and
 * makes the view the host's only child. SetPricebook passes the ID on to the hosted view, and
 * DisplayError shows a message box and can close the form.
 */
using System.Windows.Forms;
using System.Windows.Forms.Integration;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public class FormRuleViewHost : System.Windows.Forms.Form
    {
        /// <summary>
        /// Read only by the constructor, so setting this or ConnectionString later does not rebuild
        /// the hosted view.
        /// </summary>
        public ZALDETIARuleViewTypes RuleViewType { get; set; }
        public string ConnectionString { get; set; }


        public FormRuleViewHost(ZALDETIARuleViewTypes RVType, string ConnString)
        {
            InitializeComponent();

            this.RuleViewType = RVType;
            this.ConnectionString = ConnString;

            UCPPRuleView oRuleView = new UCPPRuleView(this.RuleViewType, this.ConnectionString);
            oRuleView.Tag = this;
            this.elementHost1.Child = oRuleView;
        }

        public void SetPricebook(int PricebookID)
        {
            // The "as" cast gives null if the host holds no UCPPRuleView, and then the pricebook
            // ID is quietly dropped.
            UCPPRuleView oView = this.elementHost1.Child as UCPPRuleView;
            if (oView != null)
            {
                oView.SetPricebook(PricebookID);
            }
        }

        public void DisplayError(string ErrorMessage, bool CloseForm)
        {
            System.Windows.Forms.MessageBox.Show(ErrorMessage, "Rule Builder", MessageBoxButtons.OK);
            if (CloseForm)
            {
                this.Close();
            }
        }

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Integration.ElementHost elementHost1;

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
            this.elementHost1 = new System.Windows.Forms.Integration.ElementHost();
            this.SuspendLayout();
            // 
            // elementHost1
            // 
            this.elementHost1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.elementHost1.Location = new System.Drawing.Point(0, 0);
            this.elementHost1.Name = "elementHost1";
            this.elementHost1.Size = new System.Drawing.Size(1008, 732);
            this.elementHost1.TabIndex = 0;
            this.elementHost1.Text = "elementHost1";
            this.elementHost1.Child = null;
            // 
            // FormRuleViewHost
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1008, 732);
            this.Controls.Add(this.elementHost1);
            this.MinimumSize = new System.Drawing.Size(640, 480);
            this.Name = "FormRuleViewHost";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Rule Viewer";
            this.ResumeLayout(false);
        }
    }
}
