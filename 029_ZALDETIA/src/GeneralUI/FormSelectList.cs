/*
 * Implements a modal picker dialog that shows a ClientTaxCodeList in a list box and reports the
 * user's choice through DialogResult and SelectedObject. The constructors attach context help and
 * then bind a list through the Data setter, which makes it the list box's DataSource. The accept
 * button, Enter, or a double-click (unless disabled) closes the dialog with OK, and the cancel
 * button or Escape closes it with Cancel. Turning on multi-selection also disables double-click
 * acceptance, and SelectedObject then returns the selected items collection instead of one Data
 * element.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.GeneralUI
{
    public partial class FormSelectList : Form
    {
        #region Private Member Variables

        /// <summary>
        /// The list bound to lbxData. In single-select mode SelectedObject indexes it with
        /// lbxData.SelectedIndex, so it has to be the same list, in the same order, that the list
        /// box shows.
        /// </summary>
        private ClientTaxCodeList m_alData = null;

        /// <summary>
        /// When true, lbxData_DoubleClick ignores the double-click and the dialog stays open.
        /// </summary>
        private bool m_bDisableDoubleClick = false;

        #endregion Private Member Variables

        #region Private Constants

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Tax_Code_Form.htm";

        #endregion Private Constants

        #region Private Attributes

        private HelpProvider hpHelpProvider;

        #endregion Private Attributes

        #region Contructors

        public FormSelectList()
        {
            InitializeComponent();

            // F1 or the title-bar help button opens the help file at HELP_FILE_TOPIC, because the
            // navigator is set to Topic.
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = FormSelectList.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword((Control)this, FormSelectList.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator((Control)this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp((Control)this, true);

            // Defaults: an empty list, so Data is not null after this constructor, and single
            // selection with double-click accepting.
            Data = new ClientTaxCodeList();
            DisableDoubleClick = false;
            AllowMultiSelection = false;
        }

        /// <summary>
        /// The parameterless constructor runs first, so alData replaces the empty list. If alData
        /// is null, m_alData becomes null but the list box stays bound to that empty list.
        /// </summary>
        public FormSelectList(ClientTaxCodeList alData)
            : this()
        {
            Data = alData;
        }

        #endregion Public Constructors

        #region Public Properties

        public ClientTaxCodeList Data
        {
            get { return m_alData; }
            // A null value is stored but not pushed to the list box, so the previous DataSource
            // stays on screen.
            set
            {
                m_alData = value;
                if (m_alData != null)
                {
                    lbxData.DataSource = m_alData;
                }
            }
        }

        public bool Sorted
        {
            get
            {
                return lbxData.Sorted;
            }
            set
            {
                lbxData.Sorted = value;
            }
        }

        public bool AllowMultiSelection
        {
            get
            {
                // Only MultiExtended counts as multi-selection; One, MultiSimple and None all
                // report false.
                if (lbxData.SelectionMode == SelectionMode.MultiExtended)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            set
            {
                // Turning multi-selection on also sets DisableDoubleClick. Turning it off again
                // does not clear that flag, so callers must reset it themselves.
                if (value)
                {
                    lbxData.SelectionMode = SelectionMode.MultiExtended;
                    DisableDoubleClick = true;
                }
                else
                {
                    lbxData.SelectionMode = SelectionMode.One;
                }
            }
        }

        /// <summary>
        /// Returns the SelectedItems collection in multi-select mode. Otherwise it returns the Data
        /// element at SelectedIndex, or null when nothing is selected.
        /// </summary>
        public object SelectedObject
        {
            get
            {
                if (lbxData.SelectionMode == SelectionMode.MultiExtended)
                {
                   return lbxData.SelectedItems;
                }
                else
                {
                    // SelectedIndex is -1 when no row is selected.
                    if (lbxData.SelectedIndex < 0)
                    {
                        return null;
                    }
                    return m_alData[lbxData.SelectedIndex];
                }
            }
        }

        public Icon FormIcon
        {
            get
            {
                return Icon;
            }
            set
            {
                // A null icon only hides the icon. The previous Icon value stays, so the getter
                // still returns it.
                if (value == null)
                {
                    ShowIcon = false;
                    return;
                }

                Icon = value;
                ShowIcon = true;
            }
        }

        #region DisableDoubleClick

        /// <summary>
        /// This Property will cause the accept button not to get invoked when an item in the list box is double clicked.
        /// </summary>
        public bool DisableDoubleClick
        {
            get { return m_bDisableDoubleClick; }
            set { m_bDisableDoubleClick = value; }
        }

        #endregion // DisableDoubleClick

        #endregion // Public Properties

        #region EventHandlers

        #region Event Name: btnAccept_Click
        /// <summary>
        /// Sets Dialog Result to Ok so the Data can be retrieved
        /// </summary>
        private void btnAccept_Click(object sender, System.EventArgs e)
        {
                // Assigning DialogResult closes a modal form. btnAccept has no DialogResult of its
                // own in the designer, so this handler is what closes the dialog with OK. Enter
                // reaches it through AcceptButton.
                DialogResult = DialogResult.OK;
                return;
        }
        #endregion //btnAccept_Click

        #region Event Name: btnCancel_Click
        /// <summary>
        /// Sets Dialog Result to Cancel.
        /// Currently the only purpose of this button is to close the form.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
                // The designer already gives btnCancel DialogResult.Cancel, and Escape reaches it
                // through CancelButton.
                DialogResult = DialogResult.Cancel;
                return;
        }
        #endregion //btnCancel_Click

        #region Event Name: lbxData_DoubleClick
        private void lbxData_DoubleClick(object sender, EventArgs e)
        {
            // A double-click goes through the same path as pressing the accept button.
            if (!DisableDoubleClick)
            {
                btnAccept_Click(sender, e);
            }
        }
        #endregion
        #endregion EventHandlers

    }
}
