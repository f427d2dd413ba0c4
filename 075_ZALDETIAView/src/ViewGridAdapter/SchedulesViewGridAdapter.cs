/*
 * Sets up a grouped grid for the schedules view. Init fills a seven-entry status image list and
 * installs a row formatter, which colours each row and picks a status icon from flags on the row
 * item's Tag. The formatter keeps its adapter so it can map a grid row index back to a ViewItem
 * through GetItemByIndex. The image indices it writes must match the order in which Init adds the
 * images.
 */
using System.Windows.Forms;
using System.Drawing;

namespace ZALDETIA.View.ViewGridAdapter
{
    public class SchedulesViewGridAdapter : ViewGridAdapter
    {
        public SchedulesViewGridAdapter(DorroTo.GroupGrid.GroupGridControl Grid)
            : base(Grid)
        {
        }

        /// <summary>
        /// FormatValue refers to images only by position, so inserting or reordering an Add call
        /// shifts the icon shown for every flag combination. Indices 0 to 3 are loaded, but the
        /// formatter here never chooses them.
        /// </summary>
        protected override void Init()
        {
            // Build the image list.
            this.StatusImages = new ImageList();
            this.StatusImages.TransparentColor = Color.Transparent;
            //0 - Stop
            StatusImages.Images.Add(ZALDETIA.View.Properties.Resources.XPStop);
            //1 - Warning
            StatusImages.Images.Add(ZALDETIA.View.Properties.Resources.XPWarning);
            //2 - Question
            StatusImages.Images.Add(ZALDETIA.View.Properties.Resources.XPQuestion);
            //3 - Behind Schedule
            StatusImages.Images.Add(ZALDETIA.View.Properties.Resources.XPBehindSchedule);
            //4 - Rush
            StatusImages.Images.Add(ZALDETIA.View.Properties.Resources.XPRush);
            //5 - Rework
            StatusImages.Images.Add(ZALDETIA.View.Properties.Resources.XPRework);
            //6 - Rush and Rework
            StatusImages.Images.Add(ZALDETIA.View.Properties.Resources.XPRushRework);

            this.RowFormatter = new SchedulesViewRowFormatter(this);
            this.Grid.ManageGroupBox = true;
        }

        /// <summary>
        /// Formats whole rows by reading each row's ViewItem through the owning adapter, which the
        /// constructor requires.
        /// </summary>
        protected class SchedulesViewRowFormatter : DorroTo.GroupGrid.IGroupGridCellFormatter
        {
            SchedulesViewGridAdapter m_oAdapter;

            public SchedulesViewRowFormatter(SchedulesViewGridAdapter Adapter)
            {
                m_oAdapter = Adapter;                   
            }

            #region IGroupGridCellFormatter Members

            public DorroTo.GroupGrid.CellImageDisplayStyle DisplayStyle
            {
                get { return DorroTo.GroupGrid.CellImageDisplayStyle.ImageAndText; }
            }

            public DorroTo.GroupGrid.GroupGridCellFormat FormatAppearance(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                // Negative row indices are skipped, so those rows keep the style they arrived
                // with.
                if (CurrentFormat.RowIndex >= 0)
                {
                    ViewItem viewItem = m_oAdapter.GetItemByIndex(CurrentFormat.RowIndex);
                    if (viewItem != null)
                    {
                        // Rows whose start date is not overridden get blue text, whatever
                        // background the checks below set.
                        if (viewItem.Tag.StartDateAutoOverRide == false)
                        {
                            CurrentFormat.CurrentStyle.ForegroundColor = Color.Blue;
                        }
                        if (viewItem.Tag.Hold)
                        {
                            CurrentFormat.CurrentStyle.BackgroundColor = Color.Yellow;
                        }
                        // This check runs after Hold, so a row that is both held and previously
                        // purchased ends up lavender, not yellow.
                        if (viewItem.Tag.PreviouslyPurchased)
                        {
                            CurrentFormat.CurrentStyle.BackgroundColor = Color.Lavender;
                        }
                    }
                }
                return CurrentFormat;
            }

            public DorroTo.GroupGrid.GroupGridCellFormat FormatValue(DorroTo.GroupGrid.GroupGridCellFormat CurrentFormat)
            {
                if (CurrentFormat.RowIndex >= 0)
                {
                    ViewItem viewItem = m_oAdapter.GetItemByIndex(CurrentFormat.RowIndex);
                    if (viewItem != null)
                    {
                        // Rush takes precedence in the branching. RushOrder with Rework gives 6,
                        // RushOrder alone gives 4, and Rework alone gives 5. With neither flag,
                        // the image index is left as it arrived.
                        if (viewItem.Tag.RushOrder)
                        {
                            if (viewItem.Tag.Rework)
                            {
                                CurrentFormat.CurrentValue.ImageIndex = 6;// Rush and Rework
                            }
                            else
                            {
                                CurrentFormat.CurrentValue.ImageIndex = 4;// Rush
                            }
                        }
                        else if (viewItem.Tag.Rework)
                        {
                            CurrentFormat.CurrentValue.ImageIndex = 5;// Rework
                        }
                    }
                }
                return CurrentFormat;
            }

            #endregion
        }
    }
}
