/*
 * Modal dialog that edits one bill of materials row as a name and a numeric value. Callers prefill
 * BOMName and BOMValue, call ShowDialog, and read both properties back only when it returns OK.
 * The OK button closes the dialog only after ValidData accepts the input, while Cancel closes it
 * through the DialogResult set in InitializeComponent. F1 and the caption help button open a topic
 * in the help file.
 */
namespace ZALDETIA.LineItemConfigurator.UI
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using ZALDETIA.LineItemConfigurator.UI.resources;
    using ZALDETIA.CommonLibrary;

    // used by FlatBomControl.cs
    /// <summary>
    /// Dialog used to enter the name and value of a bill of materials part.
    /// </summary>
    public class BOMPart
        : Form
    {
        # region [ Fields ]

        /// <summary>
        /// This object will handle all of this form's help processing
        /// needs.
        /// </summary>
        private HelpProvider hpHelpProvider;

        /// <summary>
        /// Constant to hold the name of the help file that this form is
        /// associated with.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";

        /// <summary>
        /// Constant to hold the path, from the beginning of the help file
        /// source, to this form's associated help topic page.
        /// </summary>
        private const String HELP_FILE_TOPIC = "CenterPoint/Custom_Line_Item_Configurator/Custom_Line_Item_Configurator.htm";

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox textName;
        private System.Windows.Forms.TextBox textValue;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Button butOK;
        private System.ComponentModel.Container components = null;

        #endregion [ Fields ]

        public BOMPart()
        {
            this.InitializeComponent();

            // The provider is created after InitializeComponent, so it is wired to the finished
            // form. Topic navigation opens the page named by HELP_FILE_TOPIC inside
            // HELP_FILE_NAME.
            this.hpHelpProvider = new HelpProvider();

            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        # region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BOMPart));
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.textName = new System.Windows.Forms.TextBox();
            this.textValue = new System.Windows.Forms.TextBox();
            this.butCancel = new System.Windows.Forms.Button();
            this.butOK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // textName
            // 
            resources.ApplyResources(this.textName, "textName");
            this.textName.Name = "textName";
            // 
            // textValue
            // 
            resources.ApplyResources(this.textValue, "textValue");
            this.textValue.Name = "textValue";
            // 
            // butCancel
            // 
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // BOMPart
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.butCancel);
            this.Controls.Add(this.butOK);
            this.Controls.Add(this.textValue);
            this.Controls.Add(this.textName);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "BOMPart";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        /// <summary>
        /// The OK button has no DialogResult of its own, so the dialog stays open on invalid input
        /// and closes only when DialogResult is set here.
        /// </summary>
        private void butOK_Click(object sender, EventArgs e)
        {
            if (this.ValidData())
            {
                this.DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Shows one error box and returns false when the name is blank or only whitespace, or when
        /// the value does not parse as a float under the current culture. When both checks fail,
        /// the value message is the one shown because it is assigned last. The parsed number is
        /// discarded, so BOMValue still returns the raw text.
        /// </summary>
        private bool ValidData()
        {
            bool bRetVal = true;
            string sMessage = "";

            if (this.textName.Text == null || this.textName.Text.Trim().Length == 0)
            {
                sMessage = Strings.ANameIsRequired;
            }

            try
            {
                float.Parse(this.textValue.Text);
            }
            catch
            {
                sMessage = Strings.InvalidValue;
            }

            if (sMessage.Length > 0)
            {
                bRetVal = false;
                ZALDETIABox.Show(sMessage, Strings.Error);
            }

            return bRetVal;
        }

        public string BOMName
        {
            get { return this.textName.Text; }
            set { this.textName.Text = value; }
        }

        public string BOMValue
        {
            get { return this.textValue.Text; }
            set { this.textValue.Text = value; }
        }
    }
}
