/*
 * Modal dialog for defining one custom quote header field as an element name paired with an XPath
 * expression. The caller passes the current name and XPath, which are placed in the two text
 * boxes. OK closes the dialog only when ValidData passes, and the caller then reads XMLName and
 * XPath. Validation requires a non-empty name that is a legal XML element name and a non-empty
 * XPath. The XPath text itself is never parsed or evaluated here.
 */
using System;
using System.Xml;
using System.Windows.Forms;
using System.Drawing;

namespace WeltaRia
{
    /// <summary>
    /// This form alows the defintion for custom quote header fields for the Dealer Export XML
    /// </summary>
    public class FormQuoteHeaderField : System.Windows.Forms.Form
    {
        #region WINDOWS FORM DESIGNER PROPERTIES
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_File_Menu/Edit_Field.htm";
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button butOK;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.TextBox textName;
        private System.Windows.Forms.TextBox textXPath;
        private System.ComponentModel.Container components;
        #endregion

        #region WINDOWS FORM INITIALIZATION
        /// <summary>
        /// Default Constructor
        /// </summary>
        /// <param name="icon">Icon Used</param>
        /// <param name="Name">Name to Display</param>
        /// <param name="XPath">Xpath to Display</param>
        public FormQuoteHeaderField(Icon icon, string Name, string XPath)
        {
            InitializeComponent();

            // The designer code does not create this provider, so it is built here before the help
            // settings below use it.
            hpHelpProvider = new HelpProvider();

            // Add a help provider
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;
            // Both boxes are prefilled from the caller, so an unchanged OK returns the original
            // pair.
            this.textName.Text = Name;
            this.textXPath.Text = XPath;
        }
        #endregion

        #region WINDOWS FORM DESIGNER GENERATED CODE
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if(disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region PROPERTIES
        /// <summary>
        /// The Name - When this form is closed with the OK button
        /// this is the new name
        /// </summary>
        public string XMLName
        {
            // Returns the live text box content; it is only checked for validity once the dialog
            // has closed with OK.
            get { return this.textName.Text; }
        }

        /// <summary>
        /// The XPath - When this form is closed with the OK button
        /// this is the new XPath
        /// </summary>
        public string XPath
        {
           // Any non-empty text is accepted here, so a malformed expression is still returned to
           // the caller.
           get { return this.textXPath.Text; }
        }
        #endregion

		#region WINDOWS FORM DESIGNER GENERATED CODE
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeltaRia.FormQuoteHeaderField));
			this.panel1 = new System.Windows.Forms.Panel();
			this.butCancel = new System.Windows.Forms.Button();
			this.butOK = new System.Windows.Forms.Button();
			this.panel2 = new System.Windows.Forms.Panel();
			this.textXPath = new System.Windows.Forms.TextBox();
			this.textName = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.butCancel);
			this.panel1.Controls.Add(this.butOK);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// butCancel
			// 
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.Name = "butCancel";
			this.butCancel.Click += new System.EventHandler(this.butCancel_Click);
			// 
			// butOK
			// 
			resources.ApplyResources(this.butOK, "butOK");
			this.butOK.Name = "butOK";
			this.butOK.Click += new System.EventHandler(this.butOK_Click);
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.textXPath);
			this.panel2.Controls.Add(this.textName);
			this.panel2.Controls.Add(this.label2);
			this.panel2.Controls.Add(this.label1);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// textXPath
			// 
			resources.ApplyResources(this.textXPath, "textXPath");
			this.textXPath.Name = "textXPath";
			// 
			// textName
			// 
			resources.ApplyResources(this.textName, "textName");
			this.textName.Name = "textName";
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// FormQuoteHeaderField
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.Name = "FormQuoteHeaderField";
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.panel2.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		#region FORM CLOSING
		private void butCancel_Click(object sender, System.EventArgs e)
        {
            // Closes the dialog without validating, and the caller should ignore both properties.
            this.DialogResult = DialogResult.Cancel;
        }

        private void butOK_Click(object sender, System.EventArgs e)
        {
            // If validation fails, DialogResult is not set, so the dialog stays open for
            // correction.
            if (ValidData())
                this.DialogResult = DialogResult.OK;
        }
        #endregion

        #region VALIDATE DATA
        /// <summary>
        /// Makes sure the Name and XPath are not empty
        /// Makes sure (since we use it as a node name) the Name has no spaces and 
        /// that its a valid node name
        /// </summary>
        /// <returns></returns>
        private bool ValidData()
        {
            // Each check runs only when all earlier ones passed, so one click shows at most one
            // message, with name errors reported before XPath errors.
            bool Valid = true;

            // Name doesnt exist
            if (this.textName.Text.Length == 0)
            {
                Valid = false;

                MessageBox.Show(this, QuoteExportResources.Strings.ANameIsRequired);
            }

            // Valid Node Name
            if (Valid)
            {
                // CreateElement throws for illegal names such as ones with spaces or a leading
                // digit; that exception marks the name as invalid.
                try
                {
                    XmlDocument doc = new XmlDocument();
                    doc.AppendChild(doc.CreateElement(this.textName.Text));
                    // Serializing the element tests the name once more; the string itself is not
                    // used.
                    string Test = doc.DocumentElement.OuterXml;
                }
                catch
                {
                    // Any exception from the test is treated as an invalid name.
                    Valid = false;

                    MessageBox.Show(this, QuoteExportResources.Strings.TheNameMustBeAValidXMLNodeName);
                }
            }

            // XPath Exists
            if (Valid && this.textXPath.Text.Length == 0)
            {
                // Reached only when the name is valid and the XPath box is empty; whitespace-only
                // text counts as present.
                Valid = false;

                MessageBox.Show(this, QuoteExportResources.Strings.AnXPathExpressionIsRequired);
            }

            return Valid;
        }
        #endregion
    }
}
