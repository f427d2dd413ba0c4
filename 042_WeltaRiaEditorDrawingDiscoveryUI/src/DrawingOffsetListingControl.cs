/*
 * Shows a drawing offset list in a grid with two columns, bound by name to each item's OffsetType
 * and Value. The type column is read-only and displays the type's DisplayName. Edits to the offset
 * column are refused until they parse as a float. ListingHeader sets the caption above the grid.
 */
using System;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public partial class DrawingOffsetListingControl : GC_DrawingOffsetListingControl
    {
        #region Constructors and Destructors

        /// <summary>
        /// Constructor for the DrawingOffsetListingControl class.
        /// </summary>
        public DrawingOffsetListingControl()
        {
            this.InitializeComponent();

            // With auto-generation off, only the two designer columns appear. DataPropertyName
            // links each column to its property.
            this.dgvOffsets.AutoGenerateColumns = false;
            this.dgvOffsets.Columns["colmOffsetType"].DataPropertyName = "OffsetType";
            this.dgvOffsets.Columns["colmOffset"].DataPropertyName = "Value";
        }
        #endregion

        #region Properties and Collections

        public String ListingHeader
        {
            get { return this.lblListingHeader.Text; }
            set
            {
                // Assigning the same text is skipped.
                if (this.lblListingHeader.Text != value)
                {
                    this.lblListingHeader.Text = value;
                }
            }
        }
        #endregion

        #region Methods

        #region Event Handlers

        /// <summary>
        /// Method called when the DataContext property has changed.
        /// </summary>
        protected override void OnDataContextChanged()
        {
            // A null DataContext leaves the old rows in the grid.
            if (this.DataContext != null)
                this.dgvOffsets.DataSource = this.DataContext;

            base.OnDataContextChanged();
        }

        private void dgvOffsets_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            switch (this.dgvOffsets.Columns[e.ColumnIndex].Name)
            {
                case "colmOffsetType":
                    // Empty cells are left as they are. Other values are cast to
                    // DrawingOffsetType, so the column must hold that type.
                    if (e.Value != null)
                        e.Value = ((DrawingOffsetType)e.Value).DisplayName;
                    break;
            }
        }

        private void dgvOffsets_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
        }

        private void dgvOffsets_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            switch (this.dgvOffsets.Columns[e.ColumnIndex].Name)
            {
                case "colmOffset":
                    float fOffset = 0;

                    // The parse follows the current culture: "1.5" passes, while "abc" or an empty
                    // cell fails. Setting Cancel keeps the user in the cell until the value is
                    // corrected.
                    if (float.TryParse(e.FormattedValue.ToString(), out fOffset) == false)
                    {
                        MessageBox.Show(this, "Offsets values need to be numeric.  Please correct the offset value before continuing.", "Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        e.Cancel = true;
                    }
                    break;
            }
        }
        #endregion
        #endregion
    }
}
