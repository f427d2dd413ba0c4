/*
 * Adapts the grid for purchasing views by putting one status image in the grid's image list and
 * installing a row formatter. The formatter looks up each row's ViewItem through the adapter by
 * row index. When that item's Tag reports PreviouslyPurchased, it tints the row background
 * lavender and shows image 0. Rows whose index falls outside the loaded items come back with no
 * change.
 */
using ZALDETIA.View.Properties;
using System.Windows.Forms;
using DorroTo.GroupGrid;
using System.Drawing;
using TenTec.Windows.iGridLib;

namespace ZALDETIA.View.ViewGridAdapter
{
    /// <summary>
    /// Grid Adapter for the part master view used in purchasing.
    /// </summary>
    public class PurchasingViewGridAdapter : ViewGridAdapter
    {
        public PurchasingViewGridAdapter(GroupGridControl Grid) : base(Grid) { }

        protected override void Init()
        {
            // Init runs inside the base constructor after Grid is assigned, so these setters reach
            // the grid directly.
            StatusImages = new ImageList();
            StatusImages.ColorDepth = ColorDepth.Depth32Bit;
            // The image added here becomes index 0, the index FormatValue assigns to previously
            // purchased rows.
            StatusImages.Images.Add(Resources.XPMfgStatusManufactured);
            RowFormatter = new PurchasingRowFormatter(this);
        }

        private class PurchasingRowFormatter : IGroupGridCellFormatter
        {
            private PurchasingViewGridAdapter m_oAdapter;
            public PurchasingRowFormatter(PurchasingViewGridAdapter Adapter)
            {
                this.m_oAdapter = Adapter;
            }
            public CellImageDisplayStyle DisplayStyle
            {
                get { return CellImageDisplayStyle.Image; }
            }
            public GroupGridCellFormat FormatAppearance(GroupGridCellFormat CurrentFormat)
            {
                ViewItem Item = this.m_oAdapter.GetItemByIndex(CurrentFormat.RowIndex);
                if (Item != null && Item.Tag.PreviouslyPurchased)
                {
                    CurrentFormat.CurrentStyle.BackgroundColor = Color.Lavender;
                }
                return CurrentFormat;
            }

            public GroupGridCellFormat FormatValue(GroupGridCellFormat CurrentFormat)
            {
                ViewItem Item = this.m_oAdapter.GetItemByIndex(CurrentFormat.RowIndex);
                if (Item != null && Item.Tag.PreviouslyPurchased)
                {
                    CurrentFormat.CurrentValue.ImageIndex = 0;
                }
                return CurrentFormat;
            }
        }
    }
}
