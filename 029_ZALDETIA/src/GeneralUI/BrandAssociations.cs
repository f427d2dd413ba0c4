/*
 * Shows a checklist of brands to associate and reports the chosen brand IDs back to the caller.
 * The caller constructs the control and then calls Initialize with the current associations and
 * the brands to offer. Initialize trims the offered brands to those the user may see, when the
 * filter setting requires it, and fills the checklist. Current associations that end up hidden are
 * kept in a retained list, and AssociatedBrands merges that list with the checked items so a save
 * does not drop them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.ApplicationObject;


namespace ZALDETIA.GeneralUI
{
    public class BrandAssociations : UserControl
    {
        #region "Class Variables"

        /// <summary>
        /// Set by Initialize and read only by FilterAvailableBrands, so it must be non-null
        /// whenever brands are available.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Initialize may replace this with null, which GetAllBrandsCount handles.
        /// </summary>
        private CPBrandList m_lAvailableBrands;
        /// <summary>
        /// Decides each item's initial check state and which hidden brands are retained.
        /// </summary>
        private List<int> m_lCurrentBrands;
        /// <summary>
        /// Rebuilt on every read of AssociatedBrands, which returns this same list instance each
        /// time.
        /// </summary>
        private List<int> m_lAssociatedBrands;
        private List<int> m_lRetainedBrands;
        #endregion	

        #region "Windows Form Designer generated code"
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox gbxBrands;
        private System.Windows.Forms.CheckedListBox chklstBrands;
        private System.Windows.Forms.Button btnSelectAll;
        private System.Windows.Forms.Button btnDeselectAll;
        private System.Windows.Forms.CheckBox chkAutoAddNewBrands;
        private System.Windows.Forms.Panel pnlAutoAddNewBrands;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.ToolTip ttAutoAddNewBrands;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BrandAssociations));
            this.gbxBrands = new System.Windows.Forms.GroupBox();
            this.btnDeselectAll = new System.Windows.Forms.Button();
            this.btnSelectAll = new System.Windows.Forms.Button();
            this.chklstBrands = new System.Windows.Forms.CheckedListBox();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlAutoAddNewBrands = new System.Windows.Forms.Panel();
            this.chkAutoAddNewBrands = new System.Windows.Forms.CheckBox();
            this.ttAutoAddNewBrands = new System.Windows.Forms.ToolTip(this.components);
            this.gbxBrands.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlAutoAddNewBrands.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbxBrands
            // 
            this.gbxBrands.Controls.Add(this.chklstBrands);
            this.gbxBrands.Controls.Add(this.pnlButtons);
            this.gbxBrands.Controls.Add(this.pnlAutoAddNewBrands);
            resources.ApplyResources(this.gbxBrands, "gbxBrands");
            this.gbxBrands.Name = "gbxBrands";
            this.gbxBrands.TabStop = false;
            // 
            // chklstBrands
            // 
            resources.ApplyResources(this.chklstBrands, "chklstBrands");
            this.chklstBrands.CheckOnClick = true;
            this.chklstBrands.FormattingEnabled = true;
            this.chklstBrands.Name = "chklstBrands";
            this.chklstBrands.Sorted = true;
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnSelectAll);
            this.pnlButtons.Controls.Add(this.btnDeselectAll);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnSelectAll
            // 
            resources.ApplyResources(this.btnSelectAll, "btnSelectAll");
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.UseVisualStyleBackColor = true;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // btnDeselectAll
            // 
            resources.ApplyResources(this.btnDeselectAll, "btnDeselectAll");
            this.btnDeselectAll.Name = "btnDeselectAll";
            this.btnDeselectAll.UseVisualStyleBackColor = true;
            this.btnDeselectAll.Click += new System.EventHandler(this.btnDeselectAll_Click);
            // 
            // pnlAutoAddNewBrands
            // 
            this.pnlAutoAddNewBrands.Controls.Add(this.chkAutoAddNewBrands);
            resources.ApplyResources(this.pnlAutoAddNewBrands, "pnlAutoAddNewBrands");
            this.pnlAutoAddNewBrands.Name = "pnlAutoAddNewBrands";
            // 
            // chkAutoAddNewBrands
            // 
            resources.ApplyResources(this.chkAutoAddNewBrands, "chkAutoAddNewBrands");
            this.chkAutoAddNewBrands.Name = "chkAutoAddNewBrands";
            this.chkAutoAddNewBrands.UseVisualStyleBackColor = true;
            // 
            // BrandAssociations
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbxBrands);
            this.Name = "BrandAssociations";
            this.gbxBrands.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.pnlAutoAddNewBrands.ResumeLayout(false);
            this.pnlAutoAddNewBrands.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion


        /// <summary>
        /// Creating the lists here means AssociatedBrands returns an empty list if Initialize is
        /// never called.
        /// </summary>
        public BrandAssociations()
        {
            InitializeComponent();

            m_lAvailableBrands = new CPBrandList();
            m_lCurrentBrands = new List<int>();
            m_lAssociatedBrands = new List<int>();            
            m_lRetainedBrands = new List<int>();
        }

        #region "Initialization"

        /// <summary>
        /// A null CurrentBrands keeps the empty list from the constructor. Example: with no
        /// available brands and current IDs {3, 7}, the checklist stays empty and AssociatedBrands
        /// later returns {3, 7}.
        /// </summary>
        public void Initialize(clsApplicationObject AppObject, List<int> CurrentBrands, CPBrandList AvailableBrands, bool AutoAddNewBrands, bool ShowAutoAddNewBrands)
        {
            m_oAppObject = AppObject;
            m_lAvailableBrands = AvailableBrands;

            if (CurrentBrands != null)
            {
                m_lCurrentBrands = CurrentBrands;
            }
            // if no brands are available for display, keep the current associations as they are
            if (m_lAvailableBrands == null || m_lAvailableBrands.Count == 0)
            {
                if (m_lCurrentBrands != null)
                {
                    m_lRetainedBrands.AddRange(m_lCurrentBrands);
                }
            }
            else
            {
                // These settings apply only when there are brands to show; otherwise the panel
                // keeps its designer state.
                pnlAutoAddNewBrands.Visible = ShowAutoAddNewBrands;
                chkAutoAddNewBrands.Checked = AutoAddNewBrands;
                if (ShowAutoAddNewBrands)
                {
                    ttAutoAddNewBrands.SetToolTip(chkAutoAddNewBrands, string.Format((GeneralUIResources.Strings.WhenThisIsCheckedNewBrandsAddedToTheSystemWillAutomaticallyBeAddedToTheUserOrStore),
                        AppObject.AppConfig.SystemNameClientSingular.ToLower()));
                }
                // Filtering runs before the checklist is filled, so removed brands never appear
                // and their IDs are already retained.
                FilterAvailableBrands();
                InitializeControls();
            }
        }
        #endregion	

        #region Instance Properties
        /// <summary>
        /// Retained IDs come first, then the IDs of checked items in the checklist's sorted display
        /// order.
        /// </summary>
        public List<int> AssociatedBrands
        {
            get
            {
                m_lAssociatedBrands.Clear();
                m_lAssociatedBrands.AddRange(m_lRetainedBrands);

                foreach (CPBrand oBrand in chklstBrands.CheckedItems)
                {
                    m_lAssociatedBrands.Add(oBrand.BrandID);
                }
                return m_lAssociatedBrands;
            }
        }
        
        /// <summary>
        /// This bypasses the buttons, so it still checks every item after
        /// SetBrandChecklistToReadOnly.
        /// </summary>
        public void CheckAll()
        {
            SelectOrDeselectAllBrands(true);
        }

        public int GetAllBrandsCount()
        {
            return m_lAvailableBrands == null ? 0 : m_lAvailableBrands.Count;
        }

        public void SetBrandChecklistToReadOnly()
        {
            chklstBrands.SelectionMode = SelectionMode.None; 
            btnDeselectAll.Enabled = false;
            btnSelectAll.Enabled = false;
            chkAutoAddNewBrands.Enabled = false;
        }

        public bool AutoAddNewBrands
        {
            get
            {
                return chkAutoAddNewBrands.Checked;
            }
        }

        #endregion
        #region "Helper Functions"
        /// <summary>
        /// Brands are removed only under the two listed filter modes and only when the user lacks
        /// the CanAssignAllBrands right; a null BrandIDs removes nothing.
        /// </summary>
        private void FilterAvailableBrands()
        {
            //  If all brands are not allowed for the current system, the search 
            //  list should be filtered to only include brands that the current 
            //  user is allowed to view.
            if (m_oAppObject.AppConfig.BrandFilter == BrandFilterType.ALL_ASSOCIATED_BRANDS || 
                m_oAppObject.AppConfig.BrandFilter == BrandFilterType.ADMIN_FILTERED_BRANDS)
            {
                if (!m_oAppObject.User.ValidateSecurity("CanAssignAllBrands"))
                {
                    //if all brands is not allowed, remove from the display the brands that they do not have access to
                    for (int i = 0; i < m_lAvailableBrands.Count; i++)
                    {
                        CPBrand oBrand = m_lAvailableBrands[i];
                        if (m_oAppObject.User.BrandIDs != null && !m_oAppObject.User.BrandIDs.Contains(oBrand.BrandID))
                        {
                            m_lAvailableBrands.Remove( oBrand);
                            // Stepping back offsets the shift after removal: removing the brand at
                            // index 2 moves the next brand into index 2, and the loop's i++ brings
                            // i back to 2 so that brand is checked too.
                            i--;

                            // if the brand being removed was previously associated, add it the the associated brands list
                            // so that the current associations are not overidden when they are saved.
                            if (m_lCurrentBrands.Contains(oBrand.BrandID))
                            {
                                m_lRetainedBrands.Add(oBrand.BrandID);
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// The checklist is Sorted, so item positions follow display text rather than
        /// m_lAvailableBrands order.
        /// </summary>
        private void InitializeControls()
        {
            chklstBrands.BeginUpdate();
            chklstBrands.Items.Clear();

            // Fill the check list box.
            for (int j = 0; j < m_lAvailableBrands.Count; j++)
            {
                CPBrand oBrand = m_lAvailableBrands[j];
                // An item starts checked only if its ID is in the current associations.
                chklstBrands.Items.Add(oBrand, m_lCurrentBrands.Contains(oBrand.BrandID));
            }
            chklstBrands.EndUpdate();
        }

        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            SelectOrDeselectAllBrands(true);
        }

        private void btnDeselectAll_Click(object sender, EventArgs e)
        {
            SelectOrDeselectAllBrands(false);
        }

        /// <summary>
        /// Each SetItemChecked call updates CheckedItems, which AssociatedBrands reads.
        /// </summary>
        private void SelectOrDeselectAllBrands(bool selectAll)
        {
            for (int i = 0; i < chklstBrands.Items.Count; i++)
            {
                chklstBrands.SetItemChecked(i, selectAll);
            }
        }
#endregion
    }
}
