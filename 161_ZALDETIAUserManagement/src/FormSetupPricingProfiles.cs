/*
 * Lists the signed-in user's pricing profiles and lets them add, copy, edit or delete them. The
 * constructor loads the shared data (user, configuration, allowed brands) and fills the list box
 * from the data access layer. Add and Copy check the configured profile limit, then open
 * FormAddEditPricingProfile with the shared m_lPricingProfiles list and a null, fresh or cloned
 * profile. Afterwards the list box is rebuilt, either by re-sorting that in-memory list or by
 * reloading from storage. Delete removes the profile remotely first, then locally and from both
 * in-memory copies.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.User;
using UserManagementResources;

namespace ZALDETIA.UserManagement
{
    /// <summary>
    /// This dialog allows the user to view all pricing profile information for a specific user. They can delete any existing profile 
    /// or create a new one.
    /// When the Add or Edit buttons are clicked, the 'FormAddEditPricingProfile' dialog is displayed so that the user can add 
    /// new profile information or edit existing information. 
    /// </summary>
    public class FormSetupPricingProfiles : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button btnCopyPricingProfile;
        private System.Windows.Forms.Button btnEditPricingProfile;
        private System.Windows.Forms.Button btnDeletePricingProfile;
        private System.Windows.Forms.Button btnAddPricingProfile;
        private System.Windows.Forms.ListBox lstPricingProfile;
        private System.Windows.Forms.Button btnClose;

        // ---------------------------------------------- Variables --------------------------------------------------
        private clsApplicationConfiguration m_oConfigObject;
        private clsApplicationObject m_oAppObject;
        private clsUser m_oUser;
        private List<Int32> m_lBrandsAllowed;
        /// <summary>
        /// Kept in step with the list box items: both are rebuilt from it, and Delete removes the
        /// same object from both.
        /// </summary>
        private PricingProfiles m_lPricingProfiles;

        /// <summary>
        /// Created once in the constructor and used for loading; delete, edit and copy create their
        /// own data access object per call.
        /// </summary>
        private IUserManagementDataAccess m_oDataAccess;
        private System.ComponentModel.IContainer components;

        // ---------------------------------------------- Methods ----------------------------------------------------
        public FormSetupPricingProfiles(clsApplicationObject AppObject, System.Drawing.Icon icon)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            this.Icon = icon;
            m_oAppObject = AppObject;
            m_oConfigObject = AppObject.AppConfig;
            m_oUser = AppObject.User;
            m_oDataAccess = ClassLibrary.CreateDataAccess(AppObject.AppConfig, AppObject.User);
            // Fetched once here and handed unchanged to every add, edit and copy dialog.
            m_lBrandsAllowed = m_oAppObject.DataAccess.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter, m_oAppObject.User.UserID, null, true);
            // Must run after InitializeComponent, because it fills lstPricingProfile and toggles
            // the buttons created there.
            LoadPricingProfiles();
        }

        /// <summary>
        /// Load the pricing profile information into the list box.
        /// </summary>
        private void LoadPricingProfiles()
        {
            // Cleared first so that calling this after an edit replaces the items rather than
            // appending to them.
            lstPricingProfile.Items.Clear();

            // Replaces m_lPricingProfiles with a fresh read, so any change a dialog made only in
            // memory is discarded here.
            m_lPricingProfiles = m_oDataAccess.GetUserPricingProfiles(m_oAppObject.User.UserID, false);

            // A null result is treated like an empty list: no items are added and the buttons
            // below are disabled.
            if (m_lPricingProfiles != null)
            {
                foreach (PricingProfile pf in m_lPricingProfiles)
                    lstPricingProfile.Items.Add(pf);

                // The items are PricingProfile objects, so DisplayMember decides which of their
                // properties is shown; ReBindPricingProfilesData relies on this setting and does
                // not set it again.
                lstPricingProfile.DisplayMember = "Name";
                lstPricingProfile.ValueMember = "ProfileID";
            }

            // This only disables the buttons; ReBindPricingProfilesData is what turns them back on
            // once profiles exist.
            if (lstPricingProfile.Items.Count == 0)
            {
                btnDeletePricingProfile.Enabled = false;
                btnCopyPricingProfile.Enabled = false;
                btnEditPricingProfile.Enabled = false;
            }
        }


        /// <summary>
        /// Just sorting the pricing profile by its name.
        /// </summary>
        private void ReBindPricingProfilesData()
        {
            if (m_lPricingProfiles != null)
            {
                // Sorts the shared list in place, so the order also changes for anyone else
                // holding m_lPricingProfiles, including the next dialog opened.
                m_lPricingProfiles.Sort(delegate (PricingProfile x, PricingProfile y)
                {
                    // string.Compare is culture-sensitive, and a null Name sorts before any
                    // non-null one.
                    return string.Compare(x.Name, y.Name);
                });

                // BeginUpdate and EndUpdate wrap the clear and refill so the list box repaints
                // once instead of once per item.
                lstPricingProfile.BeginUpdate();
                lstPricingProfile.Items.Clear();
                lstPricingProfile.Items.AddRange(m_lPricingProfiles.ToArray());
                lstPricingProfile.EndUpdate();
            }

            // Unlike LoadPricingProfiles, this sets the buttons both ways, so they are re-enabled
            // after the first profile is added.
            if (lstPricingProfile.Items.Count == 0)
            {
                btnDeletePricingProfile.Enabled = false;
                btnCopyPricingProfile.Enabled = false;
                btnEditPricingProfile.Enabled = false;
            }
            else
            {
                btnDeletePricingProfile.Enabled = true;
                btnCopyPricingProfile.Enabled = true;
                btnEditPricingProfile.Enabled = true;
            }
        }

        /// <summary>
        /// 'FormAddEditPricingProfile' is the dialog that allows the user to add a pricing profile.
        /// </summary>
        private void btnAddPricingProfile_Click(object sender, EventArgs e)
        {
            // With a limit of 5, four items give 5, which is not over, so the add proceeds; five
            // items give 6 and are refused.
            if (((lstPricingProfile.Items.Count + 1) > m_oConfigObject.LimitNumberPricingProfiles))
            {
                System.Windows.Forms.MessageBox.Show(this, Strings.TheMaximumNumberOfPricingProfileHasBeenReached, this.Text);
                return;
            }

            using (FormAddEditPricingProfile formAddEditPricingProfile = new FormAddEditPricingProfile())
            {
                // A null profile puts the dialog in add mode. The shared list goes with it, so any
                // profile the dialog adds to that list appears after the rebind without a database
                // read.
                formAddEditPricingProfile.Initialize(m_oAppObject, m_oConfigObject, m_oUser, m_lBrandsAllowed,
                                                     null, m_lPricingProfiles, this.Icon);
                formAddEditPricingProfile.ShowDialog();
            }

            // Runs whatever the dialog result, so the list is re-sorted even when the dialog was
            // cancelled.
            ReBindPricingProfilesData();
        }

        private void btnDeletePricingProfile_Click(object sender, EventArgs e)
        {
            if (lstPricingProfile.SelectedItems.Count == 1)
            {
                PricingProfile pp = lstPricingProfile.SelectedItem as PricingProfile;
                string message = string.Format(Strings.YourAreAboutToDeletePricingProfile, pp.Name);
                if
                    (MessageBox.Show(this, message, this.Text, MessageBoxButtons.YesNo) ==
                     DialogResult.Yes)
                {
                    // The server delete is done first. The local store and in-memory lists are
                    // only touched when it reports success.
                    bool deletePricingProfile = ClassLibrary.CreateDataAccess(m_oConfigObject,
                                                                              m_oUser).DeletePricingProfile(
                                                                                  pp.ProfileID);

                    if (deletePricingProfile == true)
                    {
                        // Only non-manufacturer users also have the profile removed from the local
                        // data store.
                        if (m_oUser.Manufacturer == false)
                        {
                            m_oAppObject.LocalDataAccess.DeletePricingProfile(pp.ProfileID);
                        }
                        m_lPricingProfiles.Remove(pp);
                        // The same object is removed from both the list and the list box, keeping
                        // them aligned; button states are not recalculated here.
                        lstPricingProfile.Items.Remove(pp);
                    }
                    else
                    {
                        ZALDETIABox.Show(Strings.FailedProfileDeletion, Strings.Error,
                                    MessageBoxButtons.OK, SystemIcons.Error, false, this);
                    }
                }
            }
            else
            {
                ZALDETIABox.Show(Strings.PleaseSelectAPricingProfile, this.Text, MessageBoxButtons.OK);
            }
        }

        private void btnEditPricingProfile_Click(object sender, EventArgs e)
        {
            if (lstPricingProfile.SelectedItems.Count == 1)
            {
                PricingProfile pp = lstPricingProfile.SelectedItem as PricingProfile;
                // The selected list entry is used only for its ID; the profile handed to the
                // dialog is a fresh read from the data access layer.
                pp = ClassLibrary.CreateDataAccess(m_oConfigObject, m_oUser).GetPricingProfile(pp.ProfileID);
                using (
                    FormAddEditPricingProfile formAddEditPricingProfile = new FormAddEditPricingProfile())
                {
                    formAddEditPricingProfile.Initialize(m_oAppObject, m_oConfigObject, m_oUser, m_lBrandsAllowed,
                                                         pp, m_lPricingProfiles, this.Icon);
                    formAddEditPricingProfile.ShowDialog();
                }
                // Reloads from storage instead of rebinding, so the edited values come from what
                // was saved rather than from memory.
                LoadPricingProfiles();
            }
            else
            {
                ZALDETIABox.Show(Strings.PleaseSelectAPricingProfile, this.Text, MessageBoxButtons.OK);
            }
        }

        private void btnCopyPricingProfile_Click(object sender, EventArgs e)
        {
            // Same limit check as Add, because a copy also creates a new profile.
            if (((lstPricingProfile.Items.Count + 1) > m_oConfigObject.LimitNumberPricingProfiles))
            {
                System.Windows.Forms.MessageBox.Show(this, Strings.TheMaximumNumberOfPricingProfileHasBeenReached, this.Text);
                return;
            }
            if (lstPricingProfile.SelectedItems.Count == 1)
            {
                PricingProfile pp = lstPricingProfile.SelectedItem as PricingProfile;
                pp = ClassLibrary.CreateDataAccess(m_oConfigObject, m_oUser).GetPricingProfile(pp.ProfileID);

                // The copy starts from the freshly read profile. Setting ProfileID to 0 makes the
                // dialog treat it as a new profile rather than an update of the original.
                PricingProfile clone = pp.Clone();
                clone.ProfileID = 0;
                clone.Name = pp.Name + Strings.CopiedPricingProfileName;
                // Names are capped at 50 characters. The overflow is cut from the end of the
                // original name, so the copy suffix stays intact.
                if (clone.Name.Length > 50)
                {
                    int length = clone.Name.Length - 50;
                    // With a 48-character name and a 7-character suffix, the total is 55 and
                    // length is 5. The 5 characters just before the suffix are removed, giving 43
                    // + 7 = 50.
                    clone.Name = clone.Name.Remove(clone.Name.LastIndexOf(Strings.CopiedPricingProfileName) - length,
                                                   length);
                }

                using (
                    FormAddEditPricingProfile formAddEditPricingProfile = new FormAddEditPricingProfile())
                {
                    formAddEditPricingProfile.Initialize(m_oAppObject, m_oConfigObject, m_oUser, m_lBrandsAllowed,
                                                         clone, m_lPricingProfiles, this.Icon);
                    formAddEditPricingProfile.ShowDialog();
                }
                // Rebinds from memory as after Add, so a saved copy appears only if the dialog
                // added it to the shared list.
                ReBindPricingProfilesData();
            }
            else
            {
                ZALDETIABox.Show(Strings.PleaseSelectAPricingProfile, this.Text, MessageBoxButtons.OK);
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only managed components are released when called from Dispose(); a finalizer call
            // (disposing false) skips straight to the base class.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.UserManagement.FormSetupPricingProfiles));
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnCopyPricingProfile = new System.Windows.Forms.Button();
            this.btnEditPricingProfile = new System.Windows.Forms.Button();
            this.btnDeletePricingProfile = new System.Windows.Forms.Button();
            this.btnAddPricingProfile = new System.Windows.Forms.Button();
            this.lstPricingProfile = new System.Windows.Forms.ListBox();
            this.pnlBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.btnClose);
            this.pnlBottom.Controls.Add(this.btnCopyPricingProfile);
            this.pnlBottom.Controls.Add(this.btnEditPricingProfile);
            this.pnlBottom.Controls.Add(this.btnDeletePricingProfile);
            this.pnlBottom.Controls.Add(this.btnAddPricingProfile);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnCopyPricingProfile
            // 
            resources.ApplyResources(this.btnCopyPricingProfile, "btnCopyPricingProfile");
            this.btnCopyPricingProfile.Name = "btnCopyPricingProfile";
            this.btnCopyPricingProfile.UseVisualStyleBackColor = true;
            this.btnCopyPricingProfile.Click += new System.EventHandler(this.btnCopyPricingProfile_Click);
            // 
            // btnEditPricingProfile
            // 
            resources.ApplyResources(this.btnEditPricingProfile, "btnEditPricingProfile");
            this.btnEditPricingProfile.Name = "btnEditPricingProfile";
            this.btnEditPricingProfile.UseVisualStyleBackColor = true;
            this.btnEditPricingProfile.Click += new System.EventHandler(this.btnEditPricingProfile_Click);
            // 
            // btnDeletePricingProfile
            // 
            resources.ApplyResources(this.btnDeletePricingProfile, "btnDeletePricingProfile");
            this.btnDeletePricingProfile.Name = "btnDeletePricingProfile";
            this.btnDeletePricingProfile.UseVisualStyleBackColor = true;
            this.btnDeletePricingProfile.Click += new System.EventHandler(this.btnDeletePricingProfile_Click);
            // 
            // btnAddPricingProfile
            // 
            resources.ApplyResources(this.btnAddPricingProfile, "btnAddPricingProfile");
            this.btnAddPricingProfile.Name = "btnAddPricingProfile";
            this.btnAddPricingProfile.UseVisualStyleBackColor = true;
            this.btnAddPricingProfile.Click += new System.EventHandler(this.btnAddPricingProfile_Click);
            // 
            // lstPricingProfile
            // 
            resources.ApplyResources(this.lstPricingProfile, "lstPricingProfile");
            this.lstPricingProfile.FormattingEnabled = true;
            this.lstPricingProfile.Name = "lstPricingProfile";
            this.lstPricingProfile.DoubleClick += new System.EventHandler(this.btnEditPricingProfile_Click);
            // 
            // FormSetupPricingProfiles
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lstPricingProfile);
            this.Controls.Add(this.pnlBottom);
            this.MinimizeBox = false;
            this.Name = "FormSetupPricingProfiles";
            this.ShowInTaskbar = false;
            this.pnlBottom.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
