/*
 * Shows a modal dialog that lists limitations through a LimitationContainer. For users with
 * suitable security rights, it also offers a checkbox that marks the unit as a special order. The
 * caller builds the form with the limitation list, the window group, the user and the order
 * status, shows it, and afterwards reads SpecialOrderSelected.
 */
using System;
using System.Collections;

using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRia;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using DorroTo.LimitationControl;
using ParadigmPlus = WeltaRia;
using User = ZALDETIA.User;
using CommonLibrary = ZALDETIA.CommonLibrary;

namespace WeltaRia.DEC
{
    public class LimitationsForm : System.Windows.Forms.Form
    {
        #region Control Declarations
        private HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/Limitations_bottom.htm";
        private System.Windows.Forms.Button btnOK;
        private LimitationContainer limitationContainer;
        private System.Windows.Forms.CheckBox checkSpecial;
        private ParadigmPlus.AWindowGroup oWG;
        private User.clsUser oUser;
        private System.Windows.Forms.Button buttonCancel;
        private System.ComponentModel.Container components;
        #endregion 
		
        #region Constructors
        public LimitationsForm(ArrayList oAL, ref AWindowGroup WG, bool ShowSpecialOrderUnit 
                              , User.clsUser User, CommonLibrary.Quotation.SpecialOrderStatus status
                              ,bool SpecialOrderChecked
                              ,bool usingUxConfigurator)
        {
            //
            // Required for Designer support
            InitializeComponent();

            #region Help provider
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this,
                System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            #endregion
            this.oWG = WG;
            this.oUser = User;

            // The checkbox appears only when all three hold: the caller asks for it, a user is
            // given, and that user's security XML grants EngineerQuote or
            // CanCreateSpecialOrderUnits. In every other case it is hidden.
            if (ShowSpecialOrderUnit && oUser != null)
            {
                if (ZALDETIA.User.UserSecurityParser.ValidateSecurity(oUser.SecurityXML, "EngineerQuote")
                    || ZALDETIA.User.UserSecurityParser.ValidateSecurity(oUser.SecurityXML, "CanCreateSpecialOrderUnits"))
                {
                    this.checkSpecial.Visible = true;
                    // Reads the first entry of mullWindowGroups, so the group must hold at least
                    // one. Once that entry has been approved as a special order, the box can no
                    // longer be changed.
                    this.checkSpecial.Enabled = !(this.oWG.mullWindowGroups[0].OnceSpecialOrderApproved);
                    this.checkSpecial.Checked = SpecialOrderChecked;

                    // A denied status locks the box whatever the approval flag says, and its
                    // checked state stays as passed in.
                    if (status == CommonLibrary.Quotation.SpecialOrderStatus.Denied)
                    {
                        this.checkSpecial.Enabled = false;
                    }
                }
                else
                {
                    this.checkSpecial.Visible = false;
                }
            }
            else
            {
                this.checkSpecial.Visible = false;
            }

            //Initialize the limitation container
            this.limitationContainer.Initialize(oAL, usingUxConfigurator);

        }
        #endregion 

        #region Properties
        /// <summary>
        /// Returns the box's state even when it is hidden; the constructor sets Checked only in the
        /// branch that shows it.
        /// </summary>
        public bool SpecialOrderSelected
        {
            get
            {
                return checkSpecial.Checked;
            }
        }
        #endregion 

        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // When called from Dispose, releases the component container, then lets the base form
            // release its controls.
            if (disposing)
            {
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LimitationsForm));
            this.btnOK = new System.Windows.Forms.Button();
            this.limitationContainer = new DorroTo.LimitationControl.LimitationContainer();
            this.checkSpecial = new System.Windows.Forms.CheckBox();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // limitationContainer
            // 
            resources.ApplyResources(this.limitationContainer, "limitationContainer");
            this.limitationContainer.Name = "limitationContainer";
            // 
            // checkSpecial
            // 
            resources.ApplyResources(this.checkSpecial, "checkSpecial");
            this.checkSpecial.Name = "checkSpecial";
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            // 
            // LimitationsForm
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.checkSpecial);
            this.Controls.Add(this.limitationContainer);
            this.Controls.Add(this.btnOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LimitationsForm";
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);

        }
        #endregion

        #region Events
        /// <summary>
        /// Setting DialogResult on a modal form closes it and makes ShowDialog return OK. Cancel
        /// works the same way through buttonCancel's DialogResult property, so it needs no handler.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
        }
        #endregion

    }
}
