using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;
using PrefsGlobalChangesResources;

namespace ZALDETIA.QuotePreferences
{
    /// <summary>
    /// Dialog for editing one discount or markup percentage; the caller reads the result from
    /// Precentage after OK.
    /// </summary>
    public class FormEditDiscount : Form
    {
        HelpProvider hpHelpProvider;

        const string HELP_FILE_NAME = "CenterPoint.chm";

        //Set HELP_FILE_TOPIC to the name of the topic  file in theh CLL documentation help file
        const string HELP_FILE_TOPIC = "CenterPoint/Preferences/Discount_Codes_Tab.htm";
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TextBox textName;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Button butOK;
        private System.ComponentModel.Container components = null;
        
        public FormEditDiscount(Icon icon, string sPercentage, MarkupTypes MarkupType)
        {
            InitializeComponent();

            //new code added for implementing help support
            //Set the properties so that help can be called and work properly for this form
            hpHelpProvider = new HelpProvider();
            //Set the HelpButton to true otherwise the system will not show the help
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            //end of new code added for implementing help support
           
            this.Icon = icon;
            try
            {
                // Only text that parses as a float replaces the text loaded from resources;
                // anything else leaves that text in place.
                float.Parse(sPercentage);
                this.textName.Text = sPercentage;
            }
            catch
            {
                //Ignore this. TextBox will hold the textName.Text value
            }

            // Edit the title.
            string title;
            // Any type other than Markup gets the discount title.
            if (MarkupType == MarkupTypes.Markup)
                title = Strings.EditMarkupPercentage;
            else
                title = Strings.EditDiscountPercentage;
            this.Text = title;
            
        }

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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditDiscount));
            this.panel2 = new System.Windows.Forms.Panel();
            this.textName = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.butCancel = new System.Windows.Forms.Button();
            this.butOK = new System.Windows.Forms.Button();
            this.panel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.textName);
            this.panel2.Controls.Add(this.label1);
            this.panel2.Name = "panel2";
            // 
            // textName
            // 
            resources.ApplyResources(this.textName, "textName");
            this.textName.Name = "textName";
            this.textName.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedFloat);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.butCancel);
            this.panel1.Controls.Add(this.butOK);
            this.panel1.Name = "panel1";
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // FormEditDiscount
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.MaximizeBox = false;
            this.Name = "FormEditDiscount";
            this.ShowIcon = false;
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        public double Precentage
        {
            get
            {
                // An empty box gives 0 instead of a parse error.
                if (this.textName.Text.Length > 0)
                    return double.Parse(this.textName.Text);
                return 0;
            }
        }

        private void KeyPressedFloat(object sender, KeyPressEventArgs e) 
        {
            TextBox textbox = (TextBox) sender;
            // Backspace is always let through, so deleting never gets blocked.
            if(e.KeyChar != (char) (int) Keys.Back)
            {
                // Tests the text as it would read with the key typed over the selection at the caret.
                string stringTest = textbox.Text.Remove(textbox.SelectionStart, textbox.SelectionLength).Insert(textbox.SelectionStart, Convert.ToString(e.KeyChar));
                try
                {
                    Single.Parse(stringTest);
                }
                catch
                {
                    // Dropping the key keeps the box parseable; a lone "-" fails, so a minus sign
                    // cannot be typed first.
                    e.Handled = true;
                }
            }
        }

        private void butOK_Click(object sender, System.EventArgs e)
        {
            // Closes the modal dialog with OK; Cancel closes through its own DialogResult.
            // Text that is not a number keeps the dialog open for editing.
            double value;
            if (this.textName.Text.Length > 0 && !double.TryParse(this.textName.Text, out value))
            {
                this.textName.Focus();
                return;
            }
            this.DialogResult = DialogResult.OK;
        }
	}
}
