/*
 * Dialog that lists the vendor definitions as icons, with an extra "No vendor" entry, and
 * preselects the vendor whose ID matches the one given to the constructor. The list is filled on
 * Load, not in the constructor. Each item carries its definition in Tag, and the selection handler
 * copies the selected Tag into SelectedVendor, which the caller reads after the dialog closes.
 * Done and Cancel only set the dialog result.
 */
namespace WeltaRia
{
    using System;
    using System.Drawing;
    using System.Runtime.Remoting;
    using System.Windows.Forms;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.DealerVendor;

    /// <summary>Form for selecting which vendor to load.</summary>
    public class SelectVendor : Form
    {
        private HelpProvider hpHelpProvider;

        #region - Constant Values -

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        #endregion

        #region - Private Variables -

        private DealerVendorDefinitionList m_lVendors;

        private DealerVendorDefinition m_oSelectedVendor;

        /// <summary>
        /// ID of the vendor to preselect; compared against each definition's ID while the list is
        /// built.
        /// </summary>
        private int m_iCurrentVendor;
        #endregion

        #region - WinForms Designer Components -
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox gbxVendors;
        private System.Windows.Forms.Button btnDone;
        private System.Windows.Forms.Button btnCancel;
        private ListView lstvwVendors;
        #endregion

        /// <summary>Public Constructor</summary>
        public SelectVendor(DealerVendorDefinitionList vendors, int currentVendor)
        {
            InitializeComponent();
            this.hpHelpProvider = new HelpProvider();

            this.HelpButton = true;

            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            m_lVendors = vendors;
            m_iCurrentVendor = currentVendor;
        }

        #region - Properties -

        /// <summary>
        /// Null until the user selects an item. It is set again on every selection change, so it
        /// reflects the last selection, even when the dialog was cancelled.
        /// </summary>
        public DealerVendorDefinition SelectedVendor
        {
            get
            {
                return m_oSelectedVendor;
            }
        }
        #endregion

        /// <summary>Initializes the form.</summary>
        private void Initialize()
        {
            ImageList imageList = new ImageList();
            ListViewItem item;
            int indexToSelect = 0;

            lstvwVendors.BeginUpdate();
            lstvwVendors.Clear();

            // Built here, not taken from the list: it uses the form's own icon, has ID 0 and is
            // added first with image 0, so it is the default selection when no ID matches.
            DealerVendorDefinition none = new DealerVendorDefinition();
            none.Name = "No vendor";
            none.Icon = Icon.ToBitmap();
            none.Type = DealerVendorType.CachingOnly;
            none.ID = 0;
            item = new ListViewItem(none.Name);
            item.Tag = none;
            imageList.Images.Add(none.Icon);
            item.ImageIndex = 0;
            lstvwVendors.Items.Add(item);

            for (int index = 0; index < m_lVendors.Count; index++)
            {
                DealerVendorDefinition vendor = m_lVendors[index];

                // Definitions of type None are skipped and never shown.
                if (vendor.Type == DealerVendorType.None)
                {
                    continue;
                }
                item = new ListViewItem(vendor.Name);
                item.Tag = vendor;

                // A vendor without an icon adds no image, so its item keeps the default ImageIndex
                // of -1 and shows no picture, while the image indexes of later vendors stay in
                // step.
                if (vendor.Icon != null)
                {
                    imageList.Images.Add(vendor.Icon);
                    item.ImageIndex = imageList.Images.Count - 1;
                }
                lstvwVendors.Items.Add(item);

                // A later vendor with the same ID overrides an earlier match. If a real vendor has
                // ID 0 and currentVendor is 0, that vendor is chosen over "No vendor".
                if (m_iCurrentVendor == vendor.ID)
                {
                    indexToSelect = lstvwVendors.Items.IndexOf(item);
                }

            }

            lstvwVendors.LargeImageList = imageList;
            // The index is taken before sorting, so it refers to the unsorted insertion order.
            lstvwVendors.Items[indexToSelect].Selected = true;
            lstvwVendors.Sorting = SortOrder.Ascending;
            lstvwVendors.Sort();
            lstvwVendors.EndUpdate();

        }

        private void SelectVendor_Load(object sender, EventArgs e)
        {
            Initialize();
        }

        private void lstvwVendors_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Cleared first so that losing the selection leaves SelectedVendor null instead of
            // keeping the previous vendor.
            m_oSelectedVendor = null;

            if (lstvwVendors.SelectedItems.Count > 0)
            {
                m_oSelectedVendor = (DealerVendorDefinition)lstvwVendors.SelectedItems[0].Tag;
            }
        }

        #region - Windows Form Designer generated code -
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SelectVendor));
            gbxVendors = new GroupBox();
            lstvwVendors = new ListView();
            btnDone = new Button();
            btnCancel = new Button();
            gbxVendors.SuspendLayout();
            SuspendLayout();
            // 
            // gbxVendors
            // 
            resources.ApplyResources(gbxVendors, "gbxVendors");
            gbxVendors.Controls.Add(lstvwVendors);
            gbxVendors.Name = "gbxVendors";
            gbxVendors.TabStop = false;
            // 
            // lstvwVendors
            // 
            resources.ApplyResources(lstvwVendors, "lstvwVendors");
            lstvwVendors.MultiSelect = false;
            lstvwVendors.Name = "lstvwVendors";
            lstvwVendors.UseCompatibleStateImageBehavior = false;
            lstvwVendors.SelectedIndexChanged += new EventHandler(lstvwVendors_SelectedIndexChanged);
            // 
            // btnDone
            // 
            resources.ApplyResources(btnDone, "btnDone");
            btnDone.DialogResult = DialogResult.OK;
            btnDone.Name = "btnDone";
            btnDone.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            resources.ApplyResources(btnCancel, "btnCancel");
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Name = "btnCancel";
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // SelectVendor
            // 
            AcceptButton = btnDone;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            CancelButton = btnCancel;
            Controls.Add(btnCancel);
            Controls.Add(btnDone);
            Controls.Add(gbxVendors);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            Name = "SelectVendor";
            Load += new EventHandler(SelectVendor_Load);
            gbxVendors.ResumeLayout(false);
            ResumeLayout(false);
        }
        #endregion
    }
}
