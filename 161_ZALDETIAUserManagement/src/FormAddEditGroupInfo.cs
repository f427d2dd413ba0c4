/*
 * A modal dialog that collects a group's name, description, security level, sort order and
 * integration ID, checks them, and writes the group and then its application links through the
 * remote data access object taken from the application object. The constructor's bCanUpdate flag
 * sets the mode: true edits a group whose GroupID and security XML the caller supplies through
 * properties, false creates a group under a new Guid. Clicking Save runs Validation and then
 * SaveInput, and the form stays open whenever a check fails. Text changes set a dirty flag that
 * Cancel reads to decide whether to ask before closing.
 */
#region

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;

#endregion

namespace ZALDETIA.UserManagement
{
    public class FormAddEditGroupInfo : Form
    {
        /// <summary>
        /// Stays Guid.Empty until the caller sets it for an edit or SaveInput assigns a new Guid on
        /// create. Validation sends it to the duplicate integration ID check when editing.
        /// </summary>
        private Guid m_GroupID = Guid.Empty;
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Group_Security/Add_Edit_Group_Information.htm";

        #region Constructor

        /// <summary>
        /// m_RDA and AppObj are assigned before Initialize runs, because Initialize reads
        /// AppObj.AppConfig. In this class bCanUpdate means edit mode, not only permission.
        /// </summary>
        public FormAddEditGroupInfo(clsApplicationObject oAppObj, Icon oIcon, bool bCanUpdate)
        {
            m_bCanUpdate = bCanUpdate;
            AppObj = oAppObj;
            m_RDA = AppObj.RemoteDataAccessSQL;
            InitializeComponent();

            // Wires F1 and the caption help button to one topic inside the compiled help file.
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormAddEditGroupInfo.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            // Must follow InitializeComponent, since the text boxes exist only after it.
            Initialize();
            Icon = oIcon;
        }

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

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddEditGroupInfo));
            cmdCancel = new System.Windows.Forms.Button();
            cmdSave = new System.Windows.Forms.Button();
            txtOrderBy = new System.Windows.Forms.TextBox();
            txtGroupSecurityLevel = new System.Windows.Forms.TextBox();
            lblOrderBy = new System.Windows.Forms.Label();
            txtGroupDescription = new System.Windows.Forms.RichTextBox();
            txtGroupName = new System.Windows.Forms.TextBox();
            lblGroupSecurityLevel = new System.Windows.Forms.Label();
            lblGroupDescription = new System.Windows.Forms.Label();
            lblGroupName = new System.Windows.Forms.Label();
            txtIntegrationID = new System.Windows.Forms.TextBox();
            lblIntegrationID = new System.Windows.Forms.Label();
            this.SuspendLayout();
            //
            // cmdCancel
            //
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.cmdCancel, "cmdCancel");
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            //
            // cmdSave
            //
            this.cmdSave.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.cmdSave, "cmdSave");
            this.cmdSave.Name = "cmdSave";
            this.cmdSave.Click += new System.EventHandler(this.cmdSave_Click);
            //
            // txtOrderBy
            //
            resources.ApplyResources(this.txtOrderBy, "txtOrderBy");
            this.txtOrderBy.Name = "txtOrderBy";
            this.txtOrderBy.TextChanged += new System.EventHandler(this.txtOrderBy_TextChanged);
            this.txtOrderBy.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtOrderBy_KeyPress);
            //
            // txtGroupSecurityLevel
            //
            resources.ApplyResources(this.txtGroupSecurityLevel, "txtGroupSecurityLevel");
            this.txtGroupSecurityLevel.Name = "txtGroupSecurityLevel";
            this.txtGroupSecurityLevel.TextChanged += new System.EventHandler(this.txtGroupSecurityLevel_TextChanged);
            this.txtGroupSecurityLevel.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtGroupSecurityLevel_KeyPress);
            //
            // lblOrderBy
            //
            resources.ApplyResources(this.lblOrderBy, "lblOrderBy");
            this.lblOrderBy.Name = "lblOrderBy";
            //
            // txtGroupDescription
            //
            resources.ApplyResources(this.txtGroupDescription, "txtGroupDescription");
            this.txtGroupDescription.Name = "txtGroupDescription";
            this.txtGroupDescription.TextChanged += new System.EventHandler(this.txtGroupDescription_TextChanged);
            //
            // txtGroupName
            //
            resources.ApplyResources(this.txtGroupName, "txtGroupName");
            this.txtGroupName.Name = "txtGroupName";
            this.txtGroupName.TextChanged += new System.EventHandler(this.txtGroupName_TextChanged);
            //
            // lblGroupSecurityLevel
            //
            resources.ApplyResources(this.lblGroupSecurityLevel, "lblGroupSecurityLevel");
            this.lblGroupSecurityLevel.Name = "lblGroupSecurityLevel";
            //
            // lblGroupDescription
            //
            resources.ApplyResources(this.lblGroupDescription, "lblGroupDescription");
            this.lblGroupDescription.Name = "lblGroupDescription";
            //
            // lblGroupName
            //
            resources.ApplyResources(this.lblGroupName, "lblGroupName");
            this.lblGroupName.Name = "lblGroupName";
            //
            // txtIntegrationID
            //
            resources.ApplyResources(this.txtIntegrationID, "txtIntegrationID");
            this.txtIntegrationID.Name = "txtIntegrationID";
            this.txtIntegrationID.TextChanged += new System.EventHandler(this.txtIntegrationID_TextChanged);
            //
            // lblIntegrationID
            //
            resources.ApplyResources(this.lblIntegrationID, "lblIntegrationID");
            this.lblIntegrationID.Name = "lblIntegrationID";
            //
            // FormAddEditGroupInfo
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.txtIntegrationID);
            this.Controls.Add(this.lblIntegrationID);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdSave);
            this.Controls.Add(this.txtOrderBy);
            this.Controls.Add(this.txtGroupSecurityLevel);
            this.Controls.Add(this.lblOrderBy);
            this.Controls.Add(this.txtGroupDescription);
            this.Controls.Add(this.txtGroupName);
            this.Controls.Add(this.lblGroupSecurityLevel);
            this.Controls.Add(this.lblGroupDescription);
            this.Controls.Add(this.lblGroupName);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAddEditGroupInfo";
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region Methods

        /// <summary>
        /// Clears every field, then makes the integration ID box read-only when the configuration
        /// asks for it. Validation reads the same setting to skip the duplicate ID check on a
        /// read-only box.
        /// </summary>
        private void Initialize()
        {
            txtGroupName.Text = String.Empty;
            txtGroupDescription.Text = String.Empty;
            txtGroupSecurityLevel.Text = String.Empty;
            txtOrderBy.Text = String.Empty;
            txtIntegrationID.Text = String.Empty;
            txtGroupName.Focus();
            txtIntegrationID.ReadOnly = AppObj.AppConfig.GroupIntegrationIDReadOnly;
        }

        private void cmdCancel_Click(object sender, EventArgs e)
        {
            // The Cancel button's DialogResult closes the form after this handler. Setting None
            // when the user answers No keeps the dialog open. A form with no text changes closes
            // without asking.
            if (m_bIsDirty)
            {
                if (ZALDETIABox.Show(UserManagementResources.Strings.AreYouSureYouWantToCancelAnyChangesWillNotBeSaved,
                        UserManagementResources.Strings.SaveGroupInformation, MessageBoxButtons.YesNo) == DialogResult.No)
                {
                    DialogResult = DialogResult.None;
                }
            }
        }

        /// <summary>
        /// cmdSave carries DialogResult.OK, so the form closes with OK after SaveInput unless a
        /// failed check resets it to None here.
        /// </summary>
        private void cmdSave_Click(object sender, EventArgs e)
        {
            if (Validation())
            {
                SaveInput();
            }
            else
            {
                DialogResult = DialogResult.None;
            }
        }

        /// <summary>
        /// Only the first failing rule is reported. The name and description checks compare with
        /// String.Empty, so a value of only spaces passes there. Security level and order must
        /// parse as Int16.
        /// </summary>
        private bool Validation()
        {
            if (txtGroupName.Text == String.Empty)
            {
                ZALDETIABox.Show(UserManagementResources.Strings.GroupNameIsARequiredField,
                    UserManagementResources.Strings.Warning, MessageBoxButtons.OK);
                return false;
            }

            // The duplicate name check runs only when creating (m_bCanUpdate false). Editing skips
            // it, so an existing group can keep its own name.
            if (m_RDA.ValidateGroups(txtGroupName.Text) && (!m_bCanUpdate))
            {
                ZALDETIABox.Show(UserManagementResources.Strings.DuplicateEntryForThisGroupName,
                    UserManagementResources.Strings.Warning, MessageBoxButtons.OK);
                return false;
            }

            if (txtGroupDescription.Text == String.Empty)
            {
                ZALDETIABox.Show(UserManagementResources.Strings.GroupDescriptionIsARequiredField,
                    UserManagementResources.Strings.Warning, MessageBoxButtons.OK);
                return false;
            }

            // TryParse rejects empty text and anything outside -32768..32767. For example, "40000"
            // fails here even though the key filter lets every digit through.
            if (!short.TryParse(txtGroupSecurityLevel.Text, out short _))
            {
                ZALDETIABox.Show(UserManagementResources.Strings.GroupSecurityLevelIsARequiredField,
                    UserManagementResources.Strings.Warning, MessageBoxButtons.OK);
                return false;
            }

            if (!short.TryParse(txtOrderBy.Text, out short _))
            {
                ZALDETIABox.Show(UserManagementResources.Strings.OrderByIsARequiredField,
                    UserManagementResources.Strings.Warning, MessageBoxButtons.OK);
                return false;
            }

            //Check to see if we need to validate Integration ID's for duplicates
            if (AppObj.AppConfig.ValidateGroupIntegrationIDForDuplicates &&
                !AppObj.AppConfig.GroupIntegrationIDReadOnly && !string.IsNullOrEmpty(txtIntegrationID.Text))
            {
                //Need to see if current Guid is empty (new Group) or the Group ID (Group Update)
                Guid GroupIDToCheck = Guid.Empty;
                if (m_bCanUpdate)
                {
                    //Editing an already existing Group
                    GroupIDToCheck = m_GroupID;
                }

                //Check the Integration ID
                if (m_RDA.DuplicateGroupIntegrationID(GroupIDToCheck, txtIntegrationID.Text.Trim(), out List<string> duplicateIntegrationIDGroupName))
                {
                    // Each conflicting group name goes on its own line under the message, and the
                    // form caption is used as the box title.
                    MessageBox.Show(this, UserManagementResources.Strings.DuplicateIntegrationIDEntryForThisGroupName +
                                          Environment.NewLine + Environment.NewLine + ConvertToList(duplicateIntegrationIDGroupName), Text);
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Writes the group, then its application links. Call only after Validation, which
        /// makes sure the security level and order parse as Int16 for Convert.ToInt16 below.
        /// </summary>
        private void SaveInput()
        {
            GroupSecuritys oGroupSecurity = new GroupSecuritys();
            // In edit mode the caller's GroupID and security XML are written back as they are.
            if (m_bCanUpdate)
            {
                oGroupSecurity.GroupID = m_GroupID;
                oGroupSecurity.GroupSecurityXML = m_sGroupSecurityXML;
            }
            else
            {
                oGroupSecurity.GroupID = Guid.NewGuid();
                // Copies the new ID into GroupID so the caller can read it after the dialog closes
                // with OK.
                this.GroupID = oGroupSecurity.GroupID;
                // XML supplied by the caller is kept. Otherwise the group starts with an empty
                // ZALDETIASecurity root element.
                if (m_sGroupSecurityXML != String.Empty)
                {
                    oGroupSecurity.GroupSecurityXML = m_sGroupSecurityXML;
                }
                else
                {
                    //When creating a new security group
                    //We need to include the ZALDETIASecurity xml element in the xml.

                    oGroupSecurity.GroupSecurityXML = CreateSecurityXML();
                    // Kept so the GroupSecurityXML property returns the XML that was actually
                    // saved.
                    m_sGroupSecurityXML = oGroupSecurity.GroupSecurityXML;
                }
            }

            //Integration ID
            oGroupSecurity.IntegrationID = txtIntegrationID.Text.Trim();

            oGroupSecurity.GroupName = txtGroupName.Text;
            oGroupSecurity.GroupDescription = txtGroupDescription.Text;
            // Convert.ToInt16 would throw on bad text. Validation has already confirmed that both
            // fields parse, so it is safe here.
            oGroupSecurity.GroupSecurityLevel = Convert.ToInt16(txtGroupSecurityLevel.Text);
            oGroupSecurity.OrderBy = Convert.ToInt16(txtOrderBy.Text.ToString());
            // The group row is written before its application links, which reuse
            // oGroupSecurity.GroupID.
            m_RDA.UpdateGroupSecuritys(oGroupSecurity, m_bCanUpdate);

            // Each flag starts false, and any flag the list does not set is saved as false.
            bool hasCP = false;
            bool hasMP_SCH = false;
            bool hasPK = false;
            bool hasCpk = false;
            bool hasEMU = false;
            bool hasCM = false;

            var groups2Apps = new List<string>();

            // When SourceGroupId is set, the new links start as a copy of that group's application
            // list. Otherwise they start empty.
            if (SourceGroupId != null)
            {
                groups2Apps = m_RDA.GetGroupsToApps((Guid) SourceGroupId);
            }

            foreach (Applications app in (ArrayList) m_RDA.GetApplications())
            {
                // Only applications open to all users adjust the list: centerpoint is added if
                // missing, and any other such application is taken out. The name test lowercases,
                // but Contains and Remove compare the exact stored name.
                if (app.AllUsers == 1)
                {
                    if (app.ApplicationName.ToLower() == "centerpoint" &&
                        !groups2Apps.Contains(app.ApplicationName))
                    {
                        groups2Apps.Add("centerpoint");
                    }
                    else if (app.ApplicationName.ToLower() != "centerpoint" &&
                             groups2Apps.Contains(app.ApplicationName))
                    {
                        groups2Apps.Remove(app.ApplicationName);
                    }
                }
            }

            // calnovio and scheduler share one flag, and names outside these cases set nothing.
            // A duplicate entry is harmless because each case only sets a flag.
            foreach (var app2group in groups2Apps)
            {
                switch (app2group.ToLower())
                {
                    case "centerpoint":
                        hasCP = true;
                        break;
                    case "calnovio":
                    case "scheduler":
                        hasMP_SCH = true;
                        break;

                    case "pktools":
                        hasPK = true;
                        break;

                    case "createnewpk":
                        hasCpk = true;
                        break;

                    case "emu":
                        hasEMU = true;
                        break;

                    case "cachemanager":
                        hasCM = true;
                        break;
                }
            }

            // Sends all six flags in one call, keyed by the same GroupID just written.
            m_RDA.SaveGroupsToApps(oGroupSecurity.GroupID, hasCP, hasMP_SCH, hasPK, hasCpk, hasEMU,
                hasCM);
        }

        /// <summary>
        /// Ends every name with a newline. An empty list gives an empty string.
        /// </summary>
        private string ConvertToList(List<string> data)
        {
            var sb = new StringBuilder();
            foreach (var s in data)
            {
                sb.AppendLine(s);
            }

            return sb.ToString();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Must be set before ShowDialog in edit mode. After a successful create, it holds the
        /// newly generated ID.
        /// </summary>
        public Guid GroupID
        {
            get { return m_GroupID; }
            set { m_GroupID = value; }
        }

        public string GroupName
        {
            get { return txtGroupName.Text; }
            set { txtGroupName.Text = value; }
        }

        /// <summary>
        /// Write-only. The setters below change text and so fire TextChanged, which marks the form
        /// dirty. The caller can clear the flag after filling the fields so that Cancel does not
        /// prompt.
        /// </summary>
        public bool IsDirty
        {
            set { m_bIsDirty = value; }
        }

        public string IntegrationID
        {
            get { return txtIntegrationID.Text.Trim(); }
            set { txtIntegrationID.Text = value; }
        }

        public string GroupSecurityXML
        {
            get { return m_sGroupSecurityXML; }
            set { m_sGroupSecurityXML = value; }
        }

        public string GroupDescription
        {
            get { return txtGroupDescription.Text; }
            set { txtGroupDescription.Text = value; }
        }

        public int GroupSecurityLevel
        {
            // Converts with Convert.ToInt16, so reading while the box is empty, non-numeric or out
            // of Int16 range throws.
            get { return Convert.ToInt16(txtGroupSecurityLevel.Text); }
            set { txtGroupSecurityLevel.Text = value.ToString(); }
        }

        public int OrderBy
        {
            get { return Convert.ToInt16(txtOrderBy.Text); }
            set { txtOrderBy.Text = value.ToString(); }
        }

        /// <summary>
        /// When set, SaveInput starts the new group's application links from this group's links.
        /// </summary>
        public Guid? SourceGroupId { get; set; }

        #endregion

        #region local variables

        private clsApplicationObject AppObj;
        private ARemoteDataAccessSQL m_RDA;
        /// <summary>
        /// String.Empty means the caller supplied no XML. On create, SaveInput then builds an empty
        /// ZALDETIASecurity element.
        /// </summary>
        private string m_sGroupSecurityXML = String.Empty;
        /// <summary>
        /// True for edit mode. It selects ID reuse in SaveInput, the duplicate name skip, and which
        /// group ID the integration ID check sends.
        /// </summary>
        private bool m_bCanUpdate;
        /// <summary>
        /// Set by every TextChanged handler and by IsDirty. Only cmdCancel_Click reads it.
        /// </summary>
        private bool m_bIsDirty;
        private System.Windows.Forms.Label lblOrderBy;
        private System.Windows.Forms.Label lblGroupSecurityLevel;
        private System.Windows.Forms.Label lblGroupDescription;
        private System.Windows.Forms.Label lblGroupName;
        private System.Windows.Forms.Button cmdCancel;
        private System.Windows.Forms.Button cmdSave;
        private System.Windows.Forms.TextBox txtOrderBy;
        private System.Windows.Forms.TextBox txtGroupSecurityLevel;
        private System.Windows.Forms.RichTextBox txtGroupDescription;
        private System.Windows.Forms.TextBox txtGroupName;
        private System.Windows.Forms.TextBox txtIntegrationID;
        private System.Windows.Forms.Label lblIntegrationID;
        private System.ComponentModel.Container components;

        #endregion

        #region Validate
        /// <summary>
        /// Returns true to reject the key, because callers assign the result to e.Handled.
        /// Backspace and digits return false, so they pass. With IgnoreFormat true, '.' is
        /// rejected. With it false, '.' passes only while pTxt has no '.' yet. Any other key, '-'
        /// included, is rejected. For example, 'a' returns true and is dropped.
        /// </summary>
        public static Boolean IsNumber(Char pChr, String pTxt, Boolean IgnoreFormat)
        {
            if (pChr == (char) Keys.Back)
                return false;

            if (pChr < '0' || pChr > '9')
            {
                if (IgnoreFormat)
                {
                    if (pChr == '.')
                        return true;
                }
                if ((pChr == '.') && ((pTxt.IndexOf(".", 0) == -1)))
                    return false;
                return true;
            }
            return false;
        }

        private void txtGroupSecurityLevel_KeyPress(object sender,
                                                    KeyPressEventArgs e)
        {
            // IgnoreFormat true allows only digits and backspace, so a negative or decimal value
            // cannot be typed.
            e.Handled = IsNumber(e.KeyChar, txtGroupSecurityLevel.Text, true);
        }
        #endregion

        private void txtOrderBy_KeyPress(object sender,
                                         KeyPressEventArgs e)
        {
            e.Handled = IsNumber(e.KeyChar, txtOrderBy.Text, true);
        }


        /// <summary>
        /// Used only on create when the caller supplied no security XML.
        /// </summary>
        private string CreateSecurityXML()
        {
            //Create the XML string where we will append the ZALDETIASecurity node
            StringBuilder oAppendXML = new StringBuilder();

            //Create a writer with no default values
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            // The builder holds the text only after the writer flushes, so it is read after Close.
            // The result is one empty ZALDETIASecurity element, plus any declaration the shared
            // settings produce.
            XmlWriter oWriter = XmlWriter.Create(oAppendXML, settings);

            oWriter.WriteStartElement("ZALDETIASecurity");
            oWriter.WriteEndElement();

            oWriter.Flush();
            oWriter.Close();

            return oAppendXML.ToString();
        }

        private void txtGroupName_TextChanged(object sender, EventArgs e)
        {
            // All five TextChanged handlers only mark the form dirty for the Cancel prompt.
            m_bIsDirty = true;
        }

        private void txtIntegrationID_TextChanged(object sender, EventArgs e)
        {
            m_bIsDirty = true;
        }

        private void txtGroupSecurityLevel_TextChanged(object sender, EventArgs e)
        {
            m_bIsDirty = true;
        }

        private void txtOrderBy_TextChanged(object sender, EventArgs e)
        {
            m_bIsDirty = true;
        }

        private void txtGroupDescription_TextChanged(object sender, EventArgs e)
        {
            m_bIsDirty = true;
        }
    }
}
