/*
 * Runs the dialog that creates or edits one pricing profile: its name, optional start and end
 * dates, markup or discount type, one client, and the preference groups held by the embedded
 * groups control. After construction, Initialize must be called. It stores the context, fills the
 * client list, filters the brands and loads an existing profile's values before handing the groups
 * to the groups control. Both Accept and Save run SaveData, which checks the input, writes it into
 * the shared profile object and then updates or adds it through a data-access object. Closing by
 * any other route asks about unsaved changes through IsDataDirty.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using ZALDETIA.User;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;


using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Brands;

namespace ZALDETIA.UserManagement
{
    public partial class FormAddEditPricingProfile : Form
    {
        clsApplicationObject m_oAppObj;
        clsApplicationConfiguration m_oConfigObject;
        clsUser m_oUser;
        NameGUIDList m_lClients;
        /// <summary>
        /// A null list means every brand is allowed; see the filtering in Initialize.
        /// </summary>
        List<int> m_lBrandsAllowed;
        CPBrandList m_lsAllowedBrands;
        /// <summary>
        /// The profile being edited. SaveData writes into this same object, so a profile passed in
        /// by the caller is changed in place.
        /// </summary>
        PricingProfile m_oPricingProfile;
        /// <summary>
        /// Set only by LoadData. It is null for a new profile, and also when the passed profile's
        /// ID is 0.
        /// </summary>
        int? m_iProfileID;
        /// <summary>
        /// Held by reference from the caller. SaveData appends newly added profiles to it, so later
        /// name checks and the caller both see them.
        /// </summary>
        private List<PricingProfile> m_lExistingPricingProfiles;

        public FormAddEditPricingProfile()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Initialize the Form.
        /// </summary>
        public void Initialize(clsApplicationObject AppObject, clsApplicationConfiguration ConfigObject,
            clsUser User, List<int> BrandsAllowed, PricingProfile PricingProfile, List<PricingProfile> ExistingPricingProfiles, Icon icon)
        {
            m_oAppObj = AppObject;
            m_oConfigObject = ConfigObject;
            m_oUser = User;
            m_lBrandsAllowed = BrandsAllowed;
            m_lExistingPricingProfiles = ExistingPricingProfiles;
            // A null profile means add mode. A blank profile is created, but LoadData is skipped
            // because the check below tests the parameter, not this field.
            m_oPricingProfile = PricingProfile != null ? PricingProfile : new PricingProfile();
            if (icon != null)
            {
                Icon = icon;
            }

            lblClient.Text = m_oAppObj.AppConfig.SystemNameClientSingular + ":";

            // This must run before LoadData, because LoadData selects the saved client by
            // searching m_lClients.
            LoadUserClients();

            // The title starts as "create". LoadData changes it to "edit" when the profile has a
            // nonzero ID.
            Text = UserManagementResources.Strings.CreatePricingProfile;

            // Allow saved beginning and end dates to be outside the calendar's range to prevent exceptions.
            dtpEndDate.MinDate = m_oPricingProfile.EndDate.MinValueForSmallDateTime();
            dtpEndDate.MaxDate = m_oPricingProfile.EndDate.MaxValueForSmallDateTime();
            dtpStartDate.MinDate = m_oPricingProfile.StartDate.MinValueForSmallDateTime();
            dtpStartDate.MaxDate = m_oPricingProfile.StartDate.MaxValueForSmallDateTime();

            // Brands
            if (BrandsAllowed == null)
            {
                // With no restriction list, every brand returned by GetAllBrands is offered.
                m_lsAllowedBrands = m_oAppObj.DataAccess.GetAllBrands(true);
            }
            else
            {
                m_lsAllowedBrands = new CPBrandList();

                // Keeps only brands whose BrandID is in the list, so an empty list leaves no
                // brands at all.
                foreach (CPBrand item in m_oAppObj.DataAccess.GetAllBrands(true))
                {
                    if (BrandsAllowed.Contains(item.BrandID))
                    {
                        m_lsAllowedBrands.Add(item);
                    }
                }
            }

            if (PricingProfile != null)
            {
                LoadData();
            }

            // This runs after LoadData, so the groups control receives the loaded profile's
            // groups.
            this.pricingProfileGroupsControl.Initialize(m_oAppObj, m_oUser, this.m_lsAllowedBrands, m_oPricingProfile.ProfilePreferenceGroups, false);

            // The radio handlers fire only on a change, so the starting type is pushed to the
            // control explicitly here.
            pricingProfileGroupsControl.SetMarkupType(this.radioMarkup.Checked ? MarkupTypes.Markup : MarkupTypes.Discount);
        }

        private void LoadData()
        {
            // A ProfileID of 0 is treated as not yet saved.
            m_iProfileID = m_oPricingProfile.ProfileID != 0 ? m_oPricingProfile.ProfileID : (int?)null;
            if (m_iProfileID != null)
            {
                this.Text = UserManagementResources.Strings.EditPricingProfile;
            }

            txtProfileName.Text = m_oPricingProfile.Name;

            // DateTime.MinValue stands for "no start date" and is shown as an unchecked picker.
            // SaveData maps an unchecked picker back to the same value.
            if (m_oPricingProfile.StartDate == DateTime.MinValue)
            {
                dtpStartDate.Checked = false;
            }
            else
            {
                dtpStartDate.Value = m_oPricingProfile.StartDate;
                dtpStartDate.Checked = true;
            }

            // DateTime.MaxValue likewise stands for "no end date".
            if (m_oPricingProfile.EndDate == DateTime.MaxValue)
            {
                dtpEndDate.Checked = false;
            }
            else
            {
                dtpEndDate.Checked = true;
                dtpEndDate.Value = m_oPricingProfile.EndDate;
            }

            if (m_oPricingProfile.MarkupType == MarkupTypes.Markup)
            {
                radioMarkup.Checked = true;
            }
            else
            {
                radioDiscount.Checked = true;
            }

            // Only the first client-type association is used. If its ID is not among the user's
            // clients, the combo stays unselected and SaveData will later demand a client.
            if (m_oPricingProfile.ProfileAssociations != null)
            {
                foreach (PricingProfileAssociation association in m_oPricingProfile.ProfileAssociations)
                {
                    if (association.AssociationType == PricingProfile.AssociationTypes.Client)
                    {
                        foreach (NameGUID item in m_lClients)
                        {
                            if (item.ID == association.AssociationID)
                            {
                                cmbClients.SelectedItem = item;
                                return; // Exit now.
                            }
                        }
                        return; // Exit now.
                    }
                }
            }
        }

        private void LoadUserClients()
        {
            cmbClients.Items.Clear();

            // The last argument is true when either configuration option asks for client IDs in
            // client names.
            m_lClients = m_oAppObj.DataAccess.GetClientsForUser(m_oUser.UserID, m_oUser.Manufacturer, (m_oAppObj.AppConfig.AddClientIDToClientNameInSearch || m_oAppObj.AppConfig.PrependClientIDToClientNameInSearch));
            cmbClients.Items.AddRange(m_lClients.ToArray());
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void FormAddEditPricingProfile_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Accept sets DialogResult to OK only after a successful save, so that path closes
            // without a prompt. Cancel and the window's close box go through the unsaved-changes
            // check, and a false result keeps the form open.
            if (this.DialogResult != System.Windows.Forms.DialogResult.OK)
            {
                if (!CloseFormValidation())
                {
                    e.Cancel = true;
                }
            }
        }

        private void radioMarkup_CheckedChanged(object sender, EventArgs e)
        {
            // CheckedChanged fires on both the radio being checked and the one being unchecked.
            // The guard ensures only the newly checked button sends its type.
            if (radioMarkup.Checked)
            {
                pricingProfileGroupsControl.SetMarkupType(MarkupTypes.Markup);
            }
        }

        private void radioDiscount_CheckedChanged(object sender, EventArgs e)
        {
            if (radioDiscount.Checked)
            {
                pricingProfileGroupsControl.SetMarkupType(MarkupTypes.Discount);
            }
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            try
            {
                Cursor.Current = Cursors.WaitCursor;
                // DialogResult is set only on success, so a failed check or save leaves the dialog
                // open for correction.
                if (SaveData())
                {
                    DialogResult = DialogResult.OK;
                }
            }
            finally
            {
                // The cursor is restored in finally even if SaveData throws.
                Cursor.Current = Cursors.Default;
            }
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            try
            {
                Cursor.Current = Cursors.WaitCursor;
                // Save keeps the dialog open. A later close still runs the dirty check, now
                // against the just-saved values.
                SaveData();
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// The checks run in order: name, client, uniqueness for that client, dates, then groups.
        /// Each failure returns false before the profile is modified. All but the groups check also
        /// show a message.
        /// </summary>
        private bool SaveData()
        {
            if (m_iProfileID != null)
            {
                m_oPricingProfile.ProfileID = (int)m_iProfileID;
            }

            string profileName = txtProfileName.Text.Trim();
            // The name is trimmed first. For example, "  Gold " becomes "Gold", length 4, which is
            // accepted, while a blank name or one over 50 characters is rejected.
            if (profileName.Length > 50 || profileName.Length == 0)
            {
                ZALDETIABox.Show(UserManagementResources.Strings.InvalidProfileNameLength, this.Text, MessageBoxButtons.OK, null, false, this);
                return false;
            }

            NameGUID client = cmbClients.SelectedItem as NameGUID;
            if (client == null)
            {
                ZALDETIABox.Show(String.Format(UserManagementResources.Strings.PleaseSelectAClient, m_oAppObj.AppConfig.SystemNameClientSingular.ToLower()), this.Text, MessageBoxButtons.OK, null, false, this);
                return false;
            }

            // Names only need to be unique per client, so the same name under a different client
            // passes.
            if (ProfileNameExistsForClient(profileName, client.ID))
            {
                ZALDETIABox.Show(UserManagementResources.Strings.TheProfileNameIsAlreadyInUse, this.Text, MessageBoxButtons.OK, null, false, this);
                return false;
            }

            // Checked before the profile is changed. Unchecked dates count as MinValue and
            // MaxValue, so only two checked dates can fail this. For example, a 10 March start
            // with a 9 March end is rejected, and the same day for both is accepted.
            DateTime startDate = dtpStartDate.Checked ? dtpStartDate.Value.Date : DateTime.MinValue;
            DateTime endDate = dtpEndDate.Checked ? dtpEndDate.Value.Date : DateTime.MaxValue;
            if (endDate < startDate)
            {
                ZALDETIABox.Show(UserManagementResources.Strings.InvalidEndDate, this.Text, MessageBoxButtons.OK, null, false, this);
                return false;
            }

            PricingProfilePreferenceGroups groups = pricingProfileGroupsControl.GetProfilePreferenceGroups();
            // A null result means the groups control rejected its own contents. No message is
            // shown here.
            if (groups == null)
            {
                return false;
            }
            // From this point the profile object is modified even if the database call below
            // fails.
            m_oPricingProfile.ProfilePreferenceGroups = groups;

            m_oPricingProfile.Name = profileName;
            m_oPricingProfile.StartDate = startDate;
            m_oPricingProfile.EndDate = endDate;
            m_oPricingProfile.MarkupType = radioMarkup.Checked ? MarkupTypes.Markup : MarkupTypes.Discount;

            // Any existing associations are dropped and replaced by the single selected client.
            m_oPricingProfile.ProfileAssociations.Clear();
            PricingProfileAssociation clientAssociation = new PricingProfileAssociation();
            clientAssociation.AssociationID = client.ID;
            clientAssociation.AssociationType = PricingProfile.AssociationTypes.Client;
            m_oPricingProfile.ProfileAssociations.Add(clientAssociation);

            var dataAccess = ClassLibrary.CreateDataAccess(m_oConfigObject, m_oUser);

            // A positive ID means the profile already exists and is updated; otherwise it is
            // added.
            if (m_oPricingProfile.ProfileID > 0) // EDIT MODE
            {                

                if (dataAccess.UpdatePricingProfile(m_oPricingProfile))
                {
                    if (!m_oUser.Manufacturer) // Keep the client copy in sync if working remotely.
                    {
                        m_oAppObj.LocalDataAccess.UpdatePricingProfile(m_oPricingProfile);
                    }
                    return true;
                }
                else
                {
                    ZALDETIABox.Show(UserManagementResources.Strings.FailedProfileUpdate, UserManagementResources.Strings.Error, MessageBoxButtons.OK, SystemIcons.Error, false, this);
                    return false;
                }

            }
            else // ADD MODE
            {
                // The add call returns the new ID. A value of 0 or below is treated as failure,
                // and that value is left in ProfileID.
                m_oPricingProfile.ProfileID = dataAccess.AddPricingProfile(m_oPricingProfile);
                if (m_oPricingProfile.ProfileID > 0)
                {
                    if (!m_oUser.Manufacturer) // Keep the client copy in sync if working remotely.
                    {
                        m_oAppObj.LocalDataAccess.AddPricingProfile(m_oPricingProfile);
                    }

                    // Adding the profile to the shared list lets a second save from the same
                    // dialog see this name as taken by another profile only if its ID differs.
                    m_lExistingPricingProfiles.Add(m_oPricingProfile);
                    return true;
                }
                else
                {
                    ZALDETIABox.Show(UserManagementResources.Strings.FailedProfileCreation, UserManagementResources.Strings.Error, MessageBoxButtons.OK, SystemIcons.Error, false, this);
                    return false;
                }
            }
        }

        private bool ProfileNameExistsForClient(string newName, Guid clientID)
        {
            // Matches names case-insensitively under the current culture and excludes the profile
            // being edited by its ID. The cached entries are only used to find candidates.
            var existingProfiles = m_lExistingPricingProfiles.Where(x => string.Equals(x.Name, newName, StringComparison.CurrentCultureIgnoreCase) && x.ProfileID != this.m_oPricingProfile.ProfileID);

            if (existingProfiles.Count() > 0)
            {
                IUserManagementDataAccess dataAccess = ClassLibrary.CreateDataAccess(m_oConfigObject, m_oUser);                

                foreach (var profile in existingProfiles)
                {
                    // Each candidate is reloaded through data access to read its associations.
                    // This makes one call per same-named profile.
                    var items = dataAccess.GetPricingProfile(profile.ProfileID);

                    // Any association whose ID equals the client counts, whatever its association
                    // type.
                    if (items.ProfileAssociations.Exists(a => a.AssociationID == clientID))
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        private bool CloseFormValidation()
        {
            bool allClear = true;

            if (IsDataDirty())
            {
                // Yes allows closing only if the save succeeds, No closes and discards the edits,
                // and Cancel keeps the form open.
                DialogResult result = ZALDETIABox.Show(UserManagementResources.Strings.ThereAreUnsavedChangesOnThisFormWouldYouLikeToSaveYourChanges, this.Text, MessageBoxButtons.YesNoCancel);
                if (result == DialogResult.Yes)
                {
                    allClear = SaveData();
                }
                else if (result == DialogResult.Cancel)
                {
                    allClear = false;
                }
            }

            return allClear;
        }

        private bool IsDataDirty()
        {
            // A change inside the groups control counts as unsaved, whatever the other fields
            // hold.
            if (pricingProfileGroupsControl.IsDirty)
            {
                return true;
            }

            MarkupTypes markup = radioMarkup.Checked ? MarkupTypes.Markup : MarkupTypes.Discount;
            // Unchecked pickers use the same MinValue and MaxValue conversion as SaveData, so
            // untouched date fields compare equal to the stored values.
            DateTime startDate = dtpStartDate.Checked ? dtpStartDate.Value.Date : DateTime.MinValue;
            DateTime endDate = dtpEndDate.Checked ? dtpEndDate.Value.Date : DateTime.MaxValue;
            NameGUID selectedClient = cmbClients.SelectedItem as NameGUID;
            PricingProfileAssociation savedClient = m_oPricingProfile.ProfileAssociations == null ? null :
                m_oPricingProfile.ProfileAssociations.FirstOrDefault(a => a.AssociationType == PricingProfile.AssociationTypes.Client);

            // Only a selected client that differs from the saved one counts. Having no selection
            // is never reported as a change.
            if (selectedClient != null && (savedClient == null || savedClient.AssociationID != selectedClient.ID))
            {
                return true;
            }

            // The name is compared after trimming, so added surrounding spaces alone do not count
            // as a change.
            if (m_oPricingProfile.Name != txtProfileName.Text.Trim() ||
                m_oPricingProfile.StartDate != startDate ||
                m_oPricingProfile.EndDate != endDate ||
                m_oPricingProfile.MarkupType != markup)
            {
                return true;
            }
            return false;
        }      
    }
}
