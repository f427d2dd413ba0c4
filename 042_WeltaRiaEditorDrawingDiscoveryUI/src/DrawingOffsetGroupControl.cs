/*
 * Setting DataContext to a group pushes its Name into the text box, its DrawingOffsets into the
 * offset listing control and its DrawingOffsetCases into the cases grid. The grid's five combo
 * columns draw their choices from the Available lists that the owner fills. Edits flow back into
 * the same group objects: the name through the TextChanged handler, cases through grid binding and
 * offsets through the listing control. One bChanged flag records any such edit, and bLoading keeps
 * the control's own loading of a group from setting it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRia;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    /// <summary>
    /// Edits one offset group: its name, its offsets and the cases (series, product type, base product type, shape and
    /// configuration) it applies to, chosen from the Available lists. It notes whether the user changed the group since it
    /// was given.
    /// </summary>
    public class DrawingOffsetGroupControl : ABindableControl<DrawingOffsetGroup>
    {
        /// <summary>
        /// Choices for the Series column: each pair's Key is the text shown and its Value is the
        /// series ID written into the case, as CaseColumn sets DisplayMember to Key and ValueMember
        /// to Value.
        /// </summary>
        private readonly BindingList<KeyValuePair<string, int>> oAvailableSeries = new BindingList<KeyValuePair<string, int>>();
        private readonly BindingList<KeyValuePair<string, ProductTypes>> oAvailableProductTypes = new BindingList<KeyValuePair<string, ProductTypes>>();
        private readonly BindingList<KeyValuePair<string, WindowTypes>> oAvailableShapes = new BindingList<KeyValuePair<string, WindowTypes>>();
        private readonly BindingList<KeyValuePair<string, ProductTypes>> oAvailableBaseProductTypes = new BindingList<KeyValuePair<string, ProductTypes>>();
        private readonly BindingList<KeyValuePair<string, ProductConfigurations>> oAvailableProductConfigurations = new BindingList<KeyValuePair<string, ProductConfigurations>>();

        private readonly TextBox txtName = new TextBox { Dock = DockStyle.Top };
        private readonly DrawingOffsetListingControl ctlOffsets = new DrawingOffsetListingControl { Dock = DockStyle.Fill, ListingHeader = "Offsets" };
        private readonly DataGridView dgvCases = new DataGridView { Dock = DockStyle.Bottom, Height = 150, AutoGenerateColumns = false };
        /// <summary>
        /// Set by any user edit to the current group and cleared each time a new group is given.
        /// </summary>
        private bool bChanged;
        /// <summary>
        /// True only while OnDataContextChanged fills the controls, so the events that filling
        /// fires are not taken as user edits.
        /// </summary>
        private bool bLoading;

        public DrawingOffsetGroupControl()
        {
            this.dgvCases.Columns.Add(CaseColumn("Series", "SeriesID", this.oAvailableSeries));
            this.dgvCases.Columns.Add(CaseColumn("Product Type", "ProductType", this.oAvailableProductTypes));
            this.dgvCases.Columns.Add(CaseColumn("Base Product Type", "BaseProductType", this.oAvailableBaseProductTypes));
            this.dgvCases.Columns.Add(CaseColumn("Shape", "Shape", this.oAvailableShapes));
            this.dgvCases.Columns.Add(CaseColumn("Configuration", "ProductConfiguration", this.oAvailableProductConfigurations));
            // The Fill control is added first because WinForms docks from the last-added control
            // back, so the name box and the grid claim the top and bottom edges before the offsets
            // take the rest.
            this.Controls.Add(this.ctlOffsets);
            this.Controls.Add(this.dgvCases);
            this.Controls.Add(this.txtName);

            this.txtName.TextChanged += (sender, e) =>
            {
                // Skipped while a group is being loaded, since setting txtName.Text there fires
                // this event too, and skipped when no group is given.
                if (this.bLoading || this.DataContext == null) return;
                this.DataContext.Name = this.txtName.Text;
                this.bChanged = true;
            };
            this.dgvCases.CellValueChanged += (sender, e) => { if (!this.bLoading) this.bChanged = true; };
        }

        /// <summary>
        /// Builds a combo column that shows each choice's Key and writes its Value to the case
        /// property named by Property; Choices stays the live list, so entries added later show up.
        /// </summary>
        private static DataGridViewComboBoxColumn CaseColumn(string Header, string Property, object Choices)
        {
            return new DataGridViewComboBoxColumn { HeaderText = Header, DataPropertyName = Property, DataSource = Choices, DisplayMember = "Key", ValueMember = "Value" };
        }

        public BindingList<KeyValuePair<string, int>> AvailableSeries
        {
            get { return this.oAvailableSeries; }
        }

        public BindingList<KeyValuePair<string, ProductTypes>> AvailableProductTypes
        {
            get { return this.oAvailableProductTypes; }
        }

        public BindingList<KeyValuePair<string, WindowTypes>> AvailableShapes
        {
            get { return this.oAvailableShapes; }
        }

        public BindingList<KeyValuePair<string, ProductTypes>> AvailableBaseProductTypes
        {
            get { return this.oAvailableBaseProductTypes; }
        }

        public BindingList<KeyValuePair<string, ProductConfigurations>> AvailableProductConfigurations
        {
            get { return this.oAvailableProductConfigurations; }
        }

        /// <summary>
        /// True once the name, an offset or a case of the current group was changed here since it was given.
        /// </summary>
        public bool IsDataContextChanged()
        {
            return this.bChanged;
        }

        protected override void OnDataContextChanged()
        {
            // Set first so the TextChanged and list events fired by the assignments below do not
            // mark the new group as changed; a null group clears the name and unbinds both lists.
            this.bLoading = true;
            this.txtName.Text = this.DataContext == null ? string.Empty : this.DataContext.Name;
            this.ctlOffsets.DataContext = this.DataContext == null ? null : this.DataContext.DrawingOffsets;
            this.dgvCases.DataSource = this.DataContext == null ? null : this.DataContext.DrawingOffsetCases;
            if (this.DataContext != null)
            {
                // Handlers stay attached to the lists of earlier groups, which is why
                // GroupListChanged compares the sender with the current group's lists.
                this.DataContext.DrawingOffsets.ListChanged += this.GroupListChanged;
                this.DataContext.DrawingOffsetCases.ListChanged += this.GroupListChanged;
            }
            this.bChanged = false;
            this.bLoading = false;
            base.OnDataContextChanged();
        }

        private void GroupListChanged(object sender, ListChangedEventArgs e)
        {
            if (!this.bLoading && this.DataContext != null && (sender == this.DataContext.DrawingOffsets || sender == this.DataContext.DrawingOffsetCases))
                this.bChanged = true;
        }
    }
}
