/*
 * Edits the name and type of one WorkflowStatus in a dialog. The constructor fills the type
 * drop-down with one entry per WorkflowStatusType value, then shows the status's current name and
 * type. On OK, ValidSettings runs its checks, and only if they pass does SaveSettings write the
 * trimmed name and parsed type back into the status passed in, after which the dialog returns OK.
 * Cancel writes nothing. The three flags tell the dialog whether some status already holds the
 * Default, Final or Remove type, so a second status is refused that type.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CenterpointUI
{
    public partial class FormEditWorkflowStatus : Form
    {
        /// <summary>
        /// Opens the given topic of the CenterPoint help file when the user asks for help on this
        /// form.
        /// </summary>
        HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private WorkflowStatus m_oWorkflowStatus;
        /// <summary>
        /// Set by the caller when a status of type Default already exists; ValidSettings reads it,
        /// and bHasFinal and bHasRemove do the same for Final and Remove.
        /// </summary>
        private bool bHasDefault;
        private bool bHasFinal;
        private bool bHasRemove;

        public FormEditWorkflowStatus(WorkflowStatus ws, bool hasDefault, bool hasFinal, bool hasRemove, Icon appIcon)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oWorkflowStatus = ws;
            bHasDefault = hasDefault;
            bHasFinal = hasFinal;
            bHasRemove = hasRemove;

            this.Icon = appIcon;

            comboBoxStatusType.DisplayMember = "Name";
            comboBoxStatusType.ValueMember = "ID";
            // The data source must be set before LoadWorkflowStatusInfo runs, because that method
            // selects an item by matching the combo text against these entries.
            comboBoxStatusType.DataSource = ObtainWorkflowStatuses();

            LoadWorkflowStatusInfo();
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            // The && short-circuits, so nothing is written unless every check passes; setting
            // DialogResult then closes the modal dialog.
            if (ValidSettings() && SaveSettings())
                this.DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Each check starts by testing bReturn, so checking stops at the first failure, which
        /// shows a message and focuses the control to correct.
        /// </summary>
        private bool ValidSettings()
        {
            bool bReturn = true;

            if (bReturn && textBoxStatusName.Text.Trim().Length == 0)
            {
                bReturn = false;
                ZALDETIABox.Show(CenterpointUIResources.Strings.AStatusNameIsRequired, CenterpointUIResources.Strings.WorkflowQueue);
                textBoxStatusName.Focus();
            }

            if (bReturn && comboBoxStatusType.Text.Trim().Length == 0)
            {
                bReturn = false;
                ZALDETIABox.Show(CenterpointUIResources.Strings.AStatusTypeIsRequired, CenterpointUIResources.Strings.WorkflowQueue);
                comboBoxStatusType.Focus();
            }

            // Types are compared by name, so these strings must match the WorkflowStatusType
            // names. Example: with hasDefault true, editing a None status and choosing Default is
            // rejected, while re-saving a status that is already Default passes because it is the
            // one holding that type.
            if (bReturn && comboBoxStatusType.Text.Trim() == "Default" && bHasDefault)
            {
                if (((WorkflowStatusType)m_oWorkflowStatus.StatusType).ToString() != "Default")
                {
                    bReturn = false;
                    ZALDETIABox.Show(CenterpointUIResources.Strings.YouMayOnlyHaveOneStatusSetToAStatusTypeOfDefault, CenterpointUIResources.Strings.WorkflowQueue);
                    comboBoxStatusType.Focus();
                }
            }

            if (bReturn && comboBoxStatusType.Text.Trim() == "Final" && bHasFinal)
            {
                if (((WorkflowStatusType)m_oWorkflowStatus.StatusType).ToString() != "Final")
                {
                    bReturn = false;
                    ZALDETIABox.Show(CenterpointUIResources.Strings.YouMayOnlyHaveOneStatusSetToAStatusTypeOfFinal, CenterpointUIResources.Strings.WorkflowQueue);
                    comboBoxStatusType.Focus();
                }
            }

            if (bReturn && comboBoxStatusType.Text.Trim() == "Remove" && bHasRemove)
            {
                if (((WorkflowStatusType)m_oWorkflowStatus.StatusType).ToString() != "Remove")
                {
                    bReturn = false;
                    ZALDETIABox.Show(CenterpointUIResources.Strings.YouMayOnlyHaveOneStatusSetToAStatusTypeOfRemove, CenterpointUIResources.Strings.WorkflowQueue);
                    comboBoxStatusType.Focus();
                }
            }

            return bReturn;
        }

        private bool SaveSettings()
        {
            m_oWorkflowStatus.StatusName = textBoxStatusName.Text.Trim();
            // Enum.Parse succeeds because the combo items are WorkflowStatusType names; the type
            // is stored as its int value.
            m_oWorkflowStatus.StatusType = (int)(WorkflowStatusType)Enum.Parse(typeof(WorkflowStatusType), comboBoxStatusType.Text.Trim());
            return true;
        }

        private void LoadWorkflowStatusInfo()
        {
            textBoxStatusName.Text = m_oWorkflowStatus.StatusName;
            // In a DropDownList combo, setting Text selects the item whose display name equals
            // this enum name.
            comboBoxStatusType.Text = ((WorkflowStatusType)m_oWorkflowStatus.StatusType).ToString();
        }

        #region Helper Functions

        /// <summary>
        /// Creates one entry per WorkflowStatusType value, in the order Enum.GetValues returns them
        /// (by underlying value), pairing each name with its integer.
        /// </summary>
        private BindingList<WorkflowStatuses> ObtainWorkflowStatuses()
        {
            BindingList<WorkflowStatuses> WSL = new BindingList<WorkflowStatuses>();
            foreach (WorkflowStatusType status in Enum.GetValues(typeof(WorkflowStatusType)))
            {
                WSL.Add(new WorkflowStatuses(status.ToString(), Convert.ToInt32(status), status));
            }
            return WSL;
        }

        private class WorkflowStatuses
        {
            private string m_sName;
            private WorkflowStatusType m_eStatus;
            private int m_iID;
            public WorkflowStatuses(string name, int ID, WorkflowStatusType status)
            {
                m_sName = name;
                m_eStatus = status;
                m_iID = ID;
            }

            public string Name 
            {
                get { return m_sName; }
                set { m_sName = value; }
            }

            public WorkflowStatusType WorkflowStatus
            {
                get { return m_eStatus; }
                set { m_eStatus = value; }
            }

            public int StatusID
            {
                get { return m_iID; }
                set { m_iID = value; }
            }
        }

        #endregion
    }
}
