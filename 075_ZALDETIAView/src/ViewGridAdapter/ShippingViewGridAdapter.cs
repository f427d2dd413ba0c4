/*
 * Adapts a grouped grid for the shipping view, whose rows carry ShippingViewTag objects that hold
 * work orders. The three getters pull all, checked or selected rows from the base adapter, drop
 * rows whose Tag is not a ShippingViewTag, and return their WorkOrder values as a WorkOrderList.
 * Init loads a three-image list and a row formatter that paints back-ordered rows.
 * GetCellFormatter hands out per-column formatters for the flag and price columns. The flag
 * formatters pick icons by position in that image list, so the order of the Add calls in Init and
 * the indices in those formatters must stay aligned.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using ZALDETIA.CommonLibrary.Scheduling;



namespace ZALDETIA.View.ViewGridAdapter
{
    public class ShippingViewGridAdapter : ViewGridAdapter
    {
        public ShippingViewGridAdapter(DorroTo.GroupGrid.GroupGridControl Grid)
            : base(Grid)
        {
        }

        /// <summary>
        /// The row formatter uses this as the background for back-ordered rows. If it is never set,
        /// it stays Color.Empty, the default value of the struct.
        /// </summary>
        public Color BackOrderedColor
        {
            get;
            set;
        }

        /// <summary>
        /// Rows whose Tag is null or of another type are skipped rather than failing the cast, so
        /// the list can hold fewer entries than the grid has rows. An empty grid gives an empty
        /// list.
        /// </summary>
        public WorkOrderList GetAllWorkOrders()
        {
            WorkOrderList workOrders = new WorkOrderList();
            workOrders.AddRange(
                GetAllItems().FindAll(item => item.Tag is ShippingViewTag).ConvertAll(new Converter<ViewItem,WorkOrder>(item => ((ShippingViewTag)item.Tag).WorkOrder)));
            return workOrders;
        }

        public WorkOrderList GetCheckedWorkOrders()
        {
            WorkOrderList workOrders = new WorkOrderList();
            workOrders.AddRange(
                GetCheckedItems().FindAll(item => item.Tag != null && item.Tag is ShippingViewTag).ConvertAll(new Converter<ViewItem, WorkOrder>(item => ((ShippingViewTag)item.Tag).WorkOrder)));
            return workOrders;
        }

        /// <summary>
        /// Applies the same filtering and projection as GetAllWorkOrders to the currently selected
        /// rows instead of the checked ones.
        /// </summary>
        public WorkOrderList GetSelectedWorkOrders()
        {
            WorkOrderList workOrders = new WorkOrderList();
            workOrders.AddRange(
                GetSelectedItems().FindAll(item => item.Tag is ShippingViewTag).ConvertAll(new Converter<ViewItem, WorkOrder>(item => ((ShippingViewTag)item.Tag).WorkOrder)));
            return workOrders;
        }

        /// <summary>
        /// Chooses a formatter by exact, case-sensitive match on the field's Name, and the three
        /// price fields share one formatter type. Any other field name returns null.
        /// </summary>
        protected override DorroTo.GroupGrid.IGroupGridCellFormatter GetCellFormatter(ViewField field)
        {
            DorroTo.GroupGrid.IGroupGridCellFormatter cellFormatter = null;
            switch (field.Name)
            {
                case "Rework":
                    cellFormatter = new ShippingViewReworkCellFormatter();
                    break;
                case "Rush":
                    cellFormatter = new ShippingViewRushCellFormatter();
                    break;
                case "Quote Reordered":
                    cellFormatter = new ShippingViewReorderCellFormatter();
                    break;
                case "LICustomerPrice":
                case "LICustomerExtendedPrice":
                case "LIDealerExtendedPrice":
                    cellFormatter = new ShippingViewPriceCellFormatter();
                    break;
            }
            return cellFormatter;
        }

        protected override void Init()
        {
            // Build the image list.
            this.StatusImages = new ImageList();
            // The colour depth and a fixed 16 by 16 size are set before any image is added, so
            // every icon is stored at that size.
            this.StatusImages.ColorDepth = ColorDepth.Depth32Bit;
            this.StatusImages.ImageSize = new Size(16, 16);
            //0 - Rush
            this.StatusImages.Images.Add(ZALDETIA.View.Properties.Resources.XPRush);
            //1 - Rework
            this.StatusImages.Images.Add(ZALDETIA.View.Properties.Resources.XPRework);
            //2 - Reorder
            StatusImages.Images.Add(ZALDETIA.View.Properties.Resources.XPReorder);

            AutoGroup = true;
            CheckBoxBehavior = new DorroTo.GroupGrid.CheckBoxBehavior(false);

            // The row formatter keeps a reference to this adapter and reads BackOrderedColor and
            // Grid each time it formats. A colour set later therefore applies to rows formatted
            // after the change.
            this.RowFormatter = new ShippingViewRowFormatter(this);
        }
        

        #region ShippingViewCellFormatter Classes

        protected class ShippingViewPriceCellFormatter : DorroTo.GroupGrid.IGroupGridCellFormatter
        {
            public ShippingViewPriceCellFormatter()
            {
            }

            #region IGroupGridCellFormatter Members

            public DorroTo.GroupGrid.CellImageDisplayStyle DisplayStyle
            {
                get { return DorroTo.GroupGrid.CellImageDisplayStyle.ImageAndText; }
            }

            public DorroTo.GroupGrid.GroupGridCellFormat FormatAppearance(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                return CurrentFormat;
            }

            /// <summary>
            /// A Double is rendered with the N format; for example, 1234.5 becomes 1,234.50 under
            /// an en-US culture. Other values are parsed from their string form and reformatted the
            /// same way. Text that does not parse is left unchanged.
            /// </summary>
            public DorroTo.GroupGrid.GroupGridCellFormat FormatValue(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                Double price;
                if (CurrentFormat.CurrentValue.Value.GetType() == typeof(Double))
                {
                    CurrentFormat.CurrentValue.Value = ((Double)CurrentFormat.CurrentValue.Value).ToString("N");
                }
                else if (Double.TryParse(CurrentFormat.CurrentValue.Value.ToString(), out price))
                {
                    CurrentFormat.CurrentValue.Value = price.ToString("N");
                }
                return CurrentFormat;
            }

            #endregion
        } 
        protected class ShippingViewReworkCellFormatter : DorroTo.GroupGrid.IGroupGridCellFormatter
        {
            #region IGroupGridCellFormatter Members
            /// <summary>
            /// Requests image-only display, unlike the ImageAndText style of the price and row
            /// formatters.
            /// </summary>
            public DorroTo.GroupGrid.CellImageDisplayStyle DisplayStyle
            {
                get { return DorroTo.GroupGrid.CellImageDisplayStyle.Image; }
            }

            public DorroTo.GroupGrid.GroupGridCellFormat FormatAppearance(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                return CurrentFormat;

            }

            /// <summary>
            /// Compares the cell text to Yes ignoring case, so yes or YES also selects the Rework
            /// icon at index 1. Any other text sets -1 instead of keeping an index the cell already
            /// had.
            /// </summary>
            public DorroTo.GroupGrid.GroupGridCellFormat FormatValue(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                if (CurrentFormat.CurrentValue.Value.ToString().Equals("Yes", StringComparison.OrdinalIgnoreCase))
                {                    
                    CurrentFormat.CurrentValue.ImageIndex = 1;                    
                }
                else
                {
                    CurrentFormat.CurrentValue.ImageIndex = -1;
                }
                return CurrentFormat;
            }

            #endregion
        }

        protected class ShippingViewRowFormatter : DorroTo.GroupGrid.IGroupGridCellFormatter
        {
            ShippingViewGridAdapter m_oAdapter;

            public ShippingViewRowFormatter(ShippingViewGridAdapter Adapter)
            {
                m_oAdapter = Adapter;
            }

            #region IGroupGridCellFormatter Members

            public DorroTo.GroupGrid.CellImageDisplayStyle DisplayStyle
            {
                get { return DorroTo.GroupGrid.CellImageDisplayStyle.ImageAndText; }
            }

            /// <summary>
            /// Only rows tagged with a ShippingViewTag are painted. Rows that are not back-ordered
            /// get the grid's background colour explicitly instead of whatever style arrived.
            /// </summary>
            public DorroTo.GroupGrid.GroupGridCellFormat FormatAppearance(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                if (CurrentFormat.RowIndex >= 0)
                {
                    ViewItem viewItem = m_oAdapter.GetItemByIndex(CurrentFormat.RowIndex);
                    if (viewItem != null )
                    {
                        if (viewItem.Tag is ShippingViewTag)
                        {
                            ShippingViewTag swViewItem = (ShippingViewTag)viewItem.Tag;
                            if (swViewItem.BackOrdered)
                            {
                                CurrentFormat.CurrentStyle.BackgroundColor = m_oAdapter.BackOrderedColor;
                            }
                            else
                            {
                                CurrentFormat.CurrentStyle.BackgroundColor = m_oAdapter.Grid.BackColor;
                            }
                        }                        
                    }
                }
                return CurrentFormat;
            }

            /// <summary>
            /// Leaves the value untouched; icons for the flag columns come from the column
            /// formatters instead.
            /// </summary>
            public DorroTo.GroupGrid.GroupGridCellFormat FormatValue(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                return CurrentFormat;
            }

            #endregion
        }

        protected class ShippingViewRushCellFormatter : DorroTo.GroupGrid.IGroupGridCellFormatter
        {
            #region IGroupGridCellFormatter Members
            public DorroTo.GroupGrid.CellImageDisplayStyle DisplayStyle
            {
                get { return DorroTo.GroupGrid.CellImageDisplayStyle.Image; }
            }

            public DorroTo.GroupGrid.GroupGridCellFormat FormatAppearance(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                return CurrentFormat;
            }

            public DorroTo.GroupGrid.GroupGridCellFormat FormatValue(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {                
                // Uses the same case-insensitive Yes test as the Rework formatter, but maps to
                // index 0, the Rush image.
                if (CurrentFormat.CurrentValue.Value.ToString().Equals("Yes", StringComparison.OrdinalIgnoreCase))
                {
                    CurrentFormat.CurrentValue.ImageIndex = 0;                    
                }
                else
                {
                    CurrentFormat.CurrentValue.ImageIndex = -1;
                }
                return CurrentFormat;
            }

            #endregion
        }
        
        protected class ShippingViewReorderCellFormatter : DorroTo.GroupGrid.IGroupGridCellFormatter
        {
            #region IGroupGridCellFormatter Members
            public DorroTo.GroupGrid.CellImageDisplayStyle DisplayStyle
            {
                get { return DorroTo.GroupGrid.CellImageDisplayStyle.Image; }
            }

            public DorroTo.GroupGrid.GroupGridCellFormat FormatAppearance(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                return CurrentFormat;
            }

            public DorroTo.GroupGrid.GroupGridCellFormat FormatValue(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                // Maps Yes to index 2, the Reorder image, for the Quote Reordered column; any
                // other text sets -1.
                if (CurrentFormat.CurrentValue.Value.ToString().Equals("Yes", StringComparison.OrdinalIgnoreCase))
                {
                    CurrentFormat.CurrentValue.ImageIndex = 2;
                }
                else
                {
                    CurrentFormat.CurrentValue.ImageIndex = -1;
                }
                return CurrentFormat;
            }

            #endregion
        }
        #endregion
    }
}
