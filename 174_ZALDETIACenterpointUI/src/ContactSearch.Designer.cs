namespace ZALDETIA.CenterpointUI
{
    partial class ContactSearch
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox groupBoxPhoneNumber;
        private System.Windows.Forms.Panel panelBottom;
        private System.Windows.Forms.Panel panelPhoneNumberMain;
        private System.Windows.Forms.Button butSearch;
        private DorroTo.PropControl.PropControl propControlSearch;
        private System.Windows.Forms.Button buttonClear;
        private System.Windows.Forms.Panel panelPhoneNumber;
        private System.Windows.Forms.Panel panelPhoneNumberMinor;
        private System.Windows.Forms.TextBox textBoxPhoneNumber;
        private System.Windows.Forms.TextBox textBoxAreaCode;
        private System.Windows.Forms.Label lblPhoneNumber;
        private System.Windows.Forms.Label lblAreaCode;
        private System.Windows.Forms.Panel panelCountryCode;
        private System.Windows.Forms.TextBox textBoxCountryCode;
        private System.Windows.Forms.Label labelCountryCode;
        private System.Windows.Forms.Panel panelSearchMessage;
        private System.Windows.Forms.Label lblSearchMessage;
        private System.Windows.Forms.GroupBox gbxContactName;
        private System.Windows.Forms.Panel pnlContactName;
        private System.Windows.Forms.TextBox txtFirstName;
        private System.Windows.Forms.TextBox txtLastName;
        private System.Windows.Forms.Label lblFirstName;
        private System.Windows.Forms.Label lblLastName;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if( disposing && ( components != null ) )
            {
                propControlSearch.PropertyChanged -= new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(OnPropChangedMe);
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ContactSearch));
            this.groupBoxPhoneNumber = new System.Windows.Forms.GroupBox();
            this.panelPhoneNumber = new System.Windows.Forms.Panel();
            this.panelPhoneNumberMinor = new System.Windows.Forms.Panel();
            this.textBoxPhoneNumber = new System.Windows.Forms.TextBox();
            this.textBoxAreaCode = new System.Windows.Forms.TextBox();
            this.lblPhoneNumber = new System.Windows.Forms.Label();
            this.lblAreaCode = new System.Windows.Forms.Label();
            this.panelCountryCode = new System.Windows.Forms.Panel();
            this.textBoxCountryCode = new System.Windows.Forms.TextBox();
            this.labelCountryCode = new System.Windows.Forms.Label();
            this.panelBottom = new System.Windows.Forms.Panel();
            this.buttonClear = new System.Windows.Forms.Button();
            this.butSearch = new System.Windows.Forms.Button();
            this.panelPhoneNumberMain = new System.Windows.Forms.Panel();
            this.propControlSearch = new DorroTo.PropControl.PropControl();
            this.panelSearchMessage = new System.Windows.Forms.Panel();
            this.lblSearchMessage = new System.Windows.Forms.Label();
            this.gbxContactName = new System.Windows.Forms.GroupBox();
            this.pnlContactName = new System.Windows.Forms.Panel();
            this.txtFirstName = new System.Windows.Forms.TextBox();
            this.txtLastName = new System.Windows.Forms.TextBox();
            this.lblFirstName = new System.Windows.Forms.Label();
            this.lblLastName = new System.Windows.Forms.Label();
            this.groupBoxPhoneNumber.SuspendLayout();
            this.panelPhoneNumber.SuspendLayout();
            this.panelPhoneNumberMinor.SuspendLayout();
            this.panelCountryCode.SuspendLayout();
            this.panelBottom.SuspendLayout();
            this.panelPhoneNumberMain.SuspendLayout();
            this.panelSearchMessage.SuspendLayout();
            this.gbxContactName.SuspendLayout();
            this.pnlContactName.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxPhoneNumber
            // 
            this.groupBoxPhoneNumber.Controls.Add(this.panelPhoneNumber);
            resources.ApplyResources(this.groupBoxPhoneNumber, "groupBoxPhoneNumber");
            this.groupBoxPhoneNumber.Name = "groupBoxPhoneNumber";
            this.groupBoxPhoneNumber.TabStop = false;
            // 
            // panelPhoneNumber
            // 
            this.panelPhoneNumber.Controls.Add(this.panelPhoneNumberMinor);
            this.panelPhoneNumber.Controls.Add(this.panelCountryCode);
            resources.ApplyResources(this.panelPhoneNumber, "panelPhoneNumber");
            this.panelPhoneNumber.Name = "panelPhoneNumber";
            // 
            // panelPhoneNumberMinor
            // 
            this.panelPhoneNumberMinor.Controls.Add(this.textBoxPhoneNumber);
            this.panelPhoneNumberMinor.Controls.Add(this.textBoxAreaCode);
            this.panelPhoneNumberMinor.Controls.Add(this.lblPhoneNumber);
            this.panelPhoneNumberMinor.Controls.Add(this.lblAreaCode);
            resources.ApplyResources(this.panelPhoneNumberMinor, "panelPhoneNumberMinor");
            this.panelPhoneNumberMinor.Name = "panelPhoneNumberMinor";
            // 
            // textBoxPhoneNumber
            // 
            resources.ApplyResources(this.textBoxPhoneNumber, "textBoxPhoneNumber");
            this.textBoxPhoneNumber.Name = "textBoxPhoneNumber";
            this.textBoxPhoneNumber.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedInt);
            // 
            // textBoxAreaCode
            // 
            resources.ApplyResources(this.textBoxAreaCode, "textBoxAreaCode");
            this.textBoxAreaCode.Name = "textBoxAreaCode";
            this.textBoxAreaCode.TextChanged += new System.EventHandler(this.textBoxAreaCode_TextChanged);
            this.textBoxAreaCode.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedInt);
            // 
            // lblPhoneNumber
            // 
            resources.ApplyResources(this.lblPhoneNumber, "lblPhoneNumber");
            this.lblPhoneNumber.Name = "lblPhoneNumber";
            // 
            // lblAreaCode
            // 
            resources.ApplyResources(this.lblAreaCode, "lblAreaCode");
            this.lblAreaCode.Name = "lblAreaCode";
            // 
            // panelCountryCode
            // 
            this.panelCountryCode.Controls.Add(this.textBoxCountryCode);
            this.panelCountryCode.Controls.Add(this.labelCountryCode);
            resources.ApplyResources(this.panelCountryCode, "panelCountryCode");
            this.panelCountryCode.Name = "panelCountryCode";
            // 
            // textBoxCountryCode
            // 
            resources.ApplyResources(this.textBoxCountryCode, "textBoxCountryCode");
            this.textBoxCountryCode.Name = "textBoxCountryCode";
            this.textBoxCountryCode.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedInt);
            // 
            // labelCountryCode
            // 
            resources.ApplyResources(this.labelCountryCode, "labelCountryCode");
            this.labelCountryCode.Name = "labelCountryCode";
            // 
            // panelBottom
            // 
            this.panelBottom.Controls.Add(this.buttonClear);
            this.panelBottom.Controls.Add(this.butSearch);
            resources.ApplyResources(this.panelBottom, "panelBottom");
            this.panelBottom.Name = "panelBottom";
            // 
            // buttonClear
            // 
            resources.ApplyResources(this.buttonClear, "buttonClear");
            this.buttonClear.Name = "buttonClear";
            this.buttonClear.Click += new System.EventHandler(this.buttonClear_Click);
            // 
            // butSearch
            // 
            resources.ApplyResources(this.butSearch, "butSearch");
            this.butSearch.Name = "butSearch";
            this.butSearch.Click += new System.EventHandler(this.butSearch_Click);
            // 
            // panelPhoneNumberMain
            // 
            this.panelPhoneNumberMain.Controls.Add(this.propControlSearch);
            resources.ApplyResources(this.panelPhoneNumberMain, "panelPhoneNumberMain");
            this.panelPhoneNumberMain.Name = "panelPhoneNumberMain";
            // 
            // propControlSearch
            // 
            this.propControlSearch.AutoAdvanceToAnyProperty = false;
            this.propControlSearch.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propControlSearch, "propControlSearch");
            this.propControlSearch.EnableAutoAdvance = false;
            this.propControlSearch.GoToNextControlOnEnter = false;
            this.propControlSearch.HelpDisabled = false;
            this.propControlSearch.HideSelection = true;
            this.propControlSearch.Name = "propControlSearch";
            this.propControlSearch.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            // 
            // panelSearchMessage
            // 
            resources.ApplyResources(this.panelSearchMessage, "panelSearchMessage");
            this.panelSearchMessage.Controls.Add(this.lblSearchMessage);
            this.panelSearchMessage.Name = "panelSearchMessage";
            // 
            // lblSearchMessage
            // 
            resources.ApplyResources(this.lblSearchMessage, "lblSearchMessage");
            this.lblSearchMessage.Name = "lblSearchMessage";
            // 
            // gbxContactName
            // 
            this.gbxContactName.Controls.Add(this.pnlContactName);
            resources.ApplyResources(this.gbxContactName, "gbxContactName");
            this.gbxContactName.Name = "gbxContactName";
            this.gbxContactName.TabStop = false;
            // 
            // pnlContactName
            // 
            this.pnlContactName.Controls.Add(this.txtFirstName);
            this.pnlContactName.Controls.Add(this.txtLastName);
            this.pnlContactName.Controls.Add(this.lblFirstName);
            this.pnlContactName.Controls.Add(this.lblLastName);
            resources.ApplyResources(this.pnlContactName, "pnlContactName");
            this.pnlContactName.Name = "pnlContactName";
            // 
            // txtFirstName
            // 
            resources.ApplyResources(this.txtFirstName, "txtFirstName");
            this.txtFirstName.Name = "txtFirstName";
            this.txtFirstName.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressed);
            // 
            // txtLastName
            // 
            resources.ApplyResources(this.txtLastName, "txtLastName");
            this.txtLastName.Name = "txtLastName";
            this.txtLastName.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressed);
            // 
            // lblFirstName
            // 
            resources.ApplyResources(this.lblFirstName, "lblFirstName");
            this.lblFirstName.Name = "lblFirstName";
            // 
            // lblLastName
            // 
            resources.ApplyResources(this.lblLastName, "lblLastName");
            this.lblLastName.Name = "lblLastName";
            // 
            // ContactSearch
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelPhoneNumberMain);
            this.Controls.Add(this.panelBottom);
            this.Controls.Add(this.gbxContactName);
            this.Controls.Add(this.groupBoxPhoneNumber);
            this.Controls.Add(this.panelSearchMessage);
            this.Name = "ContactSearch";
            this.groupBoxPhoneNumber.ResumeLayout(false);
            this.panelPhoneNumber.ResumeLayout(false);
            this.panelPhoneNumberMinor.ResumeLayout(false);
            this.panelPhoneNumberMinor.PerformLayout();
            this.panelCountryCode.ResumeLayout(false);
            this.panelCountryCode.PerformLayout();
            this.panelBottom.ResumeLayout(false);
            this.panelPhoneNumberMain.ResumeLayout(false);
            this.panelSearchMessage.ResumeLayout(false);
            this.panelSearchMessage.PerformLayout();
            this.gbxContactName.ResumeLayout(false);
            this.pnlContactName.ResumeLayout(false);
            this.pnlContactName.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
