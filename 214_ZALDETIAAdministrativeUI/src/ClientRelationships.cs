/*
 * Lets the user pick a parent client and mark a client as two-step, and reports parent changes
 * made by the user through ParentRelationshipChanged. Initialize must run before the ParentID
 * setter has any effect, because the combo box has no items until then. ValidateData requires that
 * a two-step client has a real parent chosen.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using WeltaRia.WebCommon;
using ZALDETIA.User;

namespace ZALDETIA.AdministrativeUI
{
    public partial class ClientRelationships : UserControl
    {
        #region events

        /// <summary>
        /// used to alert the hosting form that a new parent has been selected
        /// </summary>
        /// <param name="ParentID"></param>
        public delegate void ParentRelationshipChangedHandler(Guid ParentID);
        /// <summary>
        /// Raised only from cboParents_SelectionChangeCommitted, with the newly chosen parent's ID.
        /// </summary>
        [Category("Action"), Description("Fires when the selected parent is changed.")]
        public event ParentRelationshipChangedHandler ParentRelationshipChanged;

        #endregion 

        #region ctor
        public ClientRelationships()
        {
            InitializeComponent();
        }
        #endregion

        #region init
        /// <summary>
        /// sets up the combobox on the form using the supplied client list
        /// </summary>
        /// <param name="clientList"></param>
        public void Initialize(UserClientDataList clientList, clsUser user)
        {
            //PAR456 - Add a blank one on top
            UserClientData blank = new UserClientData();
            blank.clientName = string.Empty;
            blank.ClientID = Guid.Empty;
            // Inserts into the caller's list, so each call with the same list adds another blank
            // entry; the blank at index 0 stands for no parent.
            clientList.Insert(0, blank);

            cboParents.DataSource = clientList;
            cboParents.DisplayMember = "ClientName";
            cboParents.ValueMember="ClientID";

            // Only a manufacturer user who also passes the "CanAddTwoStepClients" check can tick
            // the box; when disabled, the box keeps any value set through TwoStep.
            chkTwoStep.Enabled = (user.Manufacturer && user.ValidateSecurity("CanAddTwoStepClients") );
        }
        #endregion

        #region validation

        public bool ValidateData(out string sErrorMessage)
        {
            // Index 0 is the blank entry and -1 means nothing is selected; both count as a missing
            // parent.
            if (chkTwoStep.Checked && cboParents.SelectedIndex <= 0)
            {
                sErrorMessage = "Two step clients must have a parent specified";
                return false;
            }
            sErrorMessage = string.Empty;
            return true;
        }
        #endregion

        #region framework properties

        /// <summary>
        /// Hidden from the designer and not serialized, because the value lives in the checkbox.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool TwoStep
        {
            get { return chkTwoStep.Checked; }
            set { chkTwoStep.Checked = value; }
        }



        [Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden)]
        public Guid ParentID
        {
            get 
            {
                // SelectedValue is null when nothing is selected or no data is bound; this is
                // reported as Guid.Empty.
                if (cboParents.SelectedValue == null)
                    return Guid.Empty;
                else
                    return (Guid)cboParents.SelectedValue;
            }
            set 
            {
                // Before Initialize binds data, the value is ignored.
                if (cboParents.Items.Count > 0)
                    cboParents.SelectedValue = value;
            }
        }

        #endregion

	    #region ui events
        /// <summary>
        /// signals to the hosting control that the user changed the selected parent
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cboParents_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // SelectionChangeCommitted fires for user choices but not when ParentID is set in
            // code, so only user changes are reported; choosing the blank entry reports
            // Guid.Empty.
            if (this.ParentRelationshipChanged != null)
            {
                this.ParentRelationshipChanged((Guid)this.cboParents.SelectedValue);
            }
        }
        #endregion
	}
}
