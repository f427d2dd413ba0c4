/*
 * Modal dialog for changing the XML element name of one exported field. The caller passes the
 * current name, which is placed in the text box. OK only closes the dialog once ValidData accepts
 * the text, and the caller then reads the new name from XMLName. Cancel closes it with
 * DialogResult.Cancel, and the caller should ignore XMLName in that case.
 */
using System;
using System.Xml;
using System.Windows.Forms;
using System.Drawing;

namespace WeltaRia
{
    /// <summary>
    /// This form allows the adjustment of the name that is used in the Dealer Export XML
    /// </summary>
    public class FormExportName : System.Windows.Forms.Form
    {
        #region WINDOWS FORM DESIGNER PROPERTIES
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_File_Menu/Edit_Name.htm";
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TextBox textName;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Button butOK;
        private System.ComponentModel.Container components;
        #endregion

        #region WINDOWS FORM INITIALIZATION
        /// <summary>
        /// Default Contructor
        /// </summary>
        /// <param name="icon">Icon used</param>
        /// <param name="Name">The Name to Display</param>
        public FormExportName(Icon icon, string Name)
        {
            InitializeComponent();

            // The designer code does not create this provider, so it must exist before the help
            // settings below are applied.
            hpHelpProvider = new HelpProvider();

            // Add a help provider
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;
            // Prefills the box with the name the caller passed, so an unchanged OK returns the
            // same name.
            this.textName.Text = Name;
        }
        #endregion

        #region PROPERTIES
        /// <summary>
        /// The Name - When this form is closed with the OK button
        /// this is the new name
        /// </summary>
        public string XMLName
        {
            // Reads the text box live rather than a stored copy, so it only holds a validated name
            // after the dialog has closed with OK.
            get { return this.textName.Text; }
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

		#region WINDOWS FORM DESIGNER GENERATED CODE
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeltaRia.FormExportName));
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
			this.panel2.Controls.Add(this.textName);
			this.panel2.Controls.Add(this.label1);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// textName
			// 
			resources.ApplyResources(this.textName, "textName");
			this.textName.Name = "textName";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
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
			// FormExportName
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.Name = "FormExportName";
			this.panel2.ResumeLayout(false);
			this.panel2.PerformLayout();
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region FORM CLOSING
		private void butCancel_Click(object sender, System.EventArgs e)
        {
            // Setting DialogResult closes the modal dialog without running validation.
            this.DialogResult = DialogResult.Cancel;
        }

        private void butOK_Click(object sender, System.EventArgs e)
        {
            // On invalid input DialogResult is left unset, so the dialog stays open after the
            // message box and the user can correct the name.
            if (ValidData())
                this.DialogResult = DialogResult.OK;
        }
        #endregion

        #region VALIDATE DATA
        /// <summary>
        /// Makes sure the Name Exist 
        /// Makes sure (since we use it as a node name) its a valid node name
        /// </summary>
        /// <returns></returns>
        private bool ValidData()
        {
            // The checks run in order, and each one runs only if the earlier ones passed, so at
            // most one message is shown per click.
            bool Valid = true;

            // Name Exists
            if (this.textName.Text.Length == 0)
            {
                Valid = false;

                MessageBox.Show(this, QuoteExportResources.Strings.ANameIsRequired);
            }

            // Valid Node Name
            if (Valid)
            {
                // XmlDocument.CreateElement throws for a string that is not a legal XML name; for
                // example "Unit Price" (a space) or "1stItem" (a leading digit) is rejected.
                try
                {
                    XmlDocument doc = new XmlDocument();
                    doc.AppendChild(doc.CreateElement(this.textName.Text));
                    // Serializing the element exercises the name once more; the resulting string
                    // itself is thrown away.
                    string Test = doc.DocumentElement.OuterXml;
                }
                catch
                {
                    // Any exception from the test counts as an invalid name, not only
                    // XmlException.
                    Valid = false;

                    MessageBox.Show(this, QuoteExportResources.Strings.TheNameMustBeAValidXMLNodeName);
                }
            }

            return Valid;
        }
        #endregion
    }
}
