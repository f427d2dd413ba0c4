/*
 * Shows the mull/window groups of one window group as a tree grid, with one column per performance
 * rating definition, and keeps the grid's row selection in step with the host. Initialize stores
 * the data source. RefreshData rebuilds rows and columns only when the represented IDs no longer
 * match the data; otherwise it refills values and visibility, then reapplies the remembered
 * selection. User selection flows through ValidateSelected and ProcessSelected into the Select*
 * events, and the SetSelected* methods push host selection back into the grid. m_dicRowTypes
 * records each row's kind by row index, and m_bProcessSelected and Processing keep the two
 * directions from feeding back into each other.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Linq;
using TenTec.Windows.iGridLib;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using WeltaRia.Data;
using WeltaRia.UI;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// This control will be used to display and manipulate performable units
    /// </summary>
    public partial class PerformanceControl : UserControl
    {
        /// <summary>
        /// Raised from ProcessSelected with the window IDs of the selected window rows and the
        /// window sets found for them. It is also raised with empty lists when nothing selectable
        /// is selected.
        /// </summary>
        public delegate void SelectUnitHandler(List<AWindowset> WindowSets, List<Guid> WindowIDs);
        public event SelectUnitHandler SelectUnit;

        /// <summary>
        /// Raised from ProcessSelected with the MullID of every selected mull row, or with an empty
        /// list when the selection is cleared.
        /// </summary>
        public delegate void SelectMullHandler(List<Guid> MullIDs);
        public event SelectMullHandler SelectMull;

        /// <summary>
        /// Raised with the ID of a selected mull/window group row, or with Guid.Empty when the
        /// selection is cleared. If several group rows are selected, only the last one visited is
        /// passed.
        /// </summary>
        public delegate void SelectWrappingHandler(Guid MullWindowGroupID);
        public event SelectWrappingHandler SelectWrapping;

        /// <summary>
        /// Raised after the three Select* events when no selected row produced an ID; the grid
        /// selection is then cleared as well.
        /// </summary>
        public delegate void SelectionClearedHandler();
        public event SelectionClearedHandler SelectionCleared;

        #region Declarations
        /// <summary>
        /// Key of column 0, which holds the row description and the tree. Loops over columns or
        /// cells skip it because, unlike every other column, it has no PerformanceRatingDefinition
        /// in its Tag.
        /// </summary>
        private const string COLKEY_UNITS = "Units";
        /// <summary>
        /// When non-null, the window group and data access are taken from this configuration;
        /// otherwise m_oWindowGroup is used. See GetWindowGroup and GetDataAccess.
        /// </summary>
        private DecGraphicConfiguration m_oDECConfig = null;
        public AWindowGroup m_oWindowGroup = null;
        private ConfiguratorAppObject m_oConfigApp = null;
        /// <summary>
        /// Definitions behind the value columns, in sorted order. Column i+1 shows definition i,
        /// and the list is reused to regenerate rating values on each group's CommonDLL.
        /// </summary>
        private PerformanceRatingDefinitionList m_oPRDefList = null;
        /// <summary>
        /// Row template for mull/window group rows, built in InitializeShared. Initialize must
        /// therefore run before the first RefreshData.
        /// </summary>
        private iGRowPattern m_WrapRowPattern = null;
        /// <summary>
        /// Maps a row index to its row kind. It is filled only while rows are generated, so it
        /// stays valid only as long as rows are not added, removed or reordered outside SetupGrid.
        /// </summary>
        private Dictionary<int, PerformanceRowType> m_dicRowTypes = null;
        /// <summary>
        /// Column index to definition description, shown as a header tooltip. Column 0 has no
        /// entry.
        /// </summary>
        private Dictionary<int, string> m_dicToolTips = null;
        /// <summary>
        /// Only one of these three remembered selection lists is non-null at a time, because each
        /// SetSelected* method nulls the other two. RefreshData reapplies whichever one is set.
        /// </summary>
        private List<Guid> m_lsSelectedMullIDs = null;
        private List<Guid> m_lsSelectedWindowIDs = null;
        private List<Guid> m_lsSelectedMullWindowGroupIDs = null;
        /// <summary>
        /// IDs of every group, window and mull that received a row in the last full build.
        /// IsConfigurationRepersentedCorrectly compares the current data against this list to
        /// decide whether the grid must be rebuilt.
        /// </summary>
        private List<Guid> m_lsRepersentedGuids = null;
        /// <summary>
        /// Scratch list filled during the representation check. It is then compared by count with
        /// m_lsRepersentedGuids.
        /// </summary>
        private List<Guid> m_lsFoundRepersentedGuids = null;
        #endregion

        #region Constructors
        public PerformanceControl()
        {
            this.InitializeComponent();
        }
        #endregion

        #region Properties
        /// <summary>
        /// Indicates if the UI is making changes to the data, thus all selection events
        /// will be ignored until all processing is complete
        /// </summary>
        public bool Processing { get; private set; }

        /// <summary>
        /// Row kinds stored in m_dicRowTypes; they decide how a row's Tag is read. WrapGroup rows
        /// hold a Guid, Window rows an AWindow and Mull rows a Mull.
        /// </summary>
        private enum PerformanceRowType
        {
            NotSet,
            WrapGroup,
            Window,
            Mull,
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// The expand and collapse buttons act only when the grid has rows.
        /// </summary>
        private void tsbExpand_Click(object sender, EventArgs e)
        {
            if ((this.iGridPerformance.Rows != null) && (this.iGridPerformance.Rows.Count > 0))
            {
                this.iGridPerformance.Rows.ExpandAll();
            }
        }

        private void tsbCollapse_Click(object sender, EventArgs e)
        {
            if ((this.iGridPerformance.Rows != null) && (this.iGridPerformance.Rows.Count > 0))
            {
                this.iGridPerformance.Rows.CollapseAll();
            }
        }
        #endregion

        #region Control Events
        /// <summary>
        /// While false, SelectionChanged is ignored. It is switched off around every selection
        /// change made from code, so such changes never raise the Select* events. Each user of it
        /// saves and restores the previous value instead of just resetting it to true.
        /// </summary>
        private bool m_bProcessSelected = true;

        private void iGridPerformance_CellMouseEnter(object sender, iGCellMouseEnterLeaveEventArgs e)
        {
        }

        /// <summary>
        /// Any tooltip is removed when the pointer leaves a cell. Header tooltips are set only from
        /// ColHdrMouseEnter.
        /// </summary>
        private void iGridPerformance_CellMouseLeave(object sender, iGCellMouseEnterLeaveEventArgs e)
        {
            ClearToolTip();
        }

        /// <summary>
        /// Selection changes made by the user first have mixed row kinds reduced to a single kind
        /// and are then reported to the host.
        /// </summary>
        private void iGridPerformance_SelectionChanged(object sender, EventArgs e)
        {
            if (this.m_bProcessSelected)
            {
                this.ValidateSelected();
                this.ProcessSelected();
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Uses a DEC graphic configuration as the data source. Clearing m_oWindowGroup makes
        /// GetWindowGroup read the group from the configuration.
        /// </summary>
        public void Initialize(DecGraphicConfiguration DECConfiguration, ConfiguratorAppObject oConfigApp)
        {
            this.m_oConfigApp = oConfigApp;
            this.m_oDECConfig = DECConfiguration;
            this.m_oWindowGroup = null;

            this.InitializeShared();
        }

        /// <summary>
        /// Uses a window group directly as the data source. The DataAccess argument is not stored:
        /// GetDataAccess later reads it from the window group, because m_oDECConfig is null.
        /// </summary>
        public void Initialize(AWindowGroup WindowGroup, IDataAccess DataAccess, ConfiguratorAppObject oConfigApp)
        {
            this.m_oConfigApp = oConfigApp;
            this.m_oDECConfig = null;
            this.m_oWindowGroup = WindowGroup;

            this.InitializeShared();
        }

        private void InitializeShared()
        {
            // Group rows are cloned from the grid's default row and given their own khaki style,
            // tree level 1 and a visible tree button. Window and mull rows are then placed beneath
            // them at level 2 or deeper.
            this.m_WrapRowPattern = this.iGridPerformance.DefaultRow.Clone();
            this.m_WrapRowPattern.CellStyle = new iGCellStyle();
            this.m_WrapRowPattern.CellStyle.BackColor = Color.Khaki;
            this.m_WrapRowPattern.Level = 1;
            this.m_WrapRowPattern.TreeButton = iGTreeButtonState.Visible;
        }

        /// <summary>
        /// Any exception thrown by Focus is caught and ignored, so the caller continues normally.
        /// </summary>
        public void FocusOnPerformance()
        {
            try
            {
                this.iGridPerformance.Focus();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Regenerates the grid and then reselects from the remembered ID lists, because
        /// regeneration may have rebuilt every row.
        /// </summary>
        public void RefreshData()
        {
            this.GenerateData();
            this.SetSelectedRows();
        }

        /// <summary>
        /// Ignored while ProcessSelected is raising events, so a host that answers an event by
        /// calling back in cannot rewrite the selection mid-way. The list is kept and reapplied
        /// after each RefreshData.
        /// </summary>
        public void SetSelectedMulls(List<Guid> MullIDs)
        {
            if (this.Processing == true)
            {
                return;
            }

            this.m_lsSelectedMullIDs = MullIDs;
            this.m_lsSelectedMullWindowGroupIDs = null;
            this.m_lsSelectedWindowIDs = null;

            this.SetSelectedRows(PerformanceRowType.Mull, MullIDs);
        }

        /// <summary>
        /// The WindowSets argument is not used here; only the window IDs are remembered and
        /// selected.
        /// </summary>
        public void SetSelectedWindows(List<AWindowset> WindowSets, List<Guid> WindowIDs)
        {
            if (this.Processing == true)
            {
                return;
            }

            this.m_lsSelectedMullIDs = null;
            this.m_lsSelectedMullWindowGroupIDs = null;
            this.m_lsSelectedWindowIDs = WindowIDs;

            this.SetSelectedRows(PerformanceRowType.Window, WindowIDs);
        }

        /// <summary>
        /// Wraps the single group ID in two lists: one passed to SetSelectedRows now, and one
        /// remembered for RefreshData.
        /// </summary>
        public void SetSelectedWrapping(Guid MullWindowGroupID)
        {
            if (this.Processing == true)
            {
                return;
            }

            List<Guid> IDs = new List<Guid>();

            this.m_lsSelectedMullIDs = null;
            this.m_lsSelectedMullWindowGroupIDs = new List<Guid>();
            this.m_lsSelectedWindowIDs = null;

            IDs.Add(MullWindowGroupID);
            this.m_lsSelectedMullWindowGroupIDs.Add(MullWindowGroupID);
            this.SetSelectedRows(PerformanceRowType.WrapGroup, IDs);
        }
        #endregion

        #region Data Grid  Related Methods
        /// <summary>
        /// Rebuilds rows and columns only when the represented IDs no longer match the data.
        /// Otherwise it keeps the existing rows and resets column visibility. In both cases it
        /// refills all values, recalculates row and column visibility and sets the tree buttons.
        /// </summary>
        private void GenerateData()
        {
            // On the first call m_lsRepersentedGuids is null, so this returns false and the grid
            // is built from scratch.
            bool IsConfigurationRapersentedCorrectly = this.IsConfigurationRepersentedCorrectly();

            if (IsConfigurationRapersentedCorrectly == false)
            {
                this.SetupGrid();
            }
            else
            {
                this.ResetColumnVisibility();
            }

            // Rows are populated before column visibility is recalculated. Rows shown only when
            // data is present therefore judge "visible column" against the state set by
            // ResetColumnVisibility, in which OnValue columns count as visible.
            this.PopulateRowValues();
            this.SetColumnVisibility();

            if (this.iGridPerformance.Rows.Count > 0)
            {
                // Works out which rows get a tree button. Every button is hidden, and a parent's
                // button is shown again when a visible row sits below it. The stack holds the
                // chain of parents: the previous row is pushed when the level rises, and one entry
                // is popped when it falls. Example with levels 1,2,2,1: at row 1, row 0 is pushed
                // and its button is shown because row 1 is visible; row 2 shows it again; at row 3
                // the stack is popped.
                Stack<iGRow> ParentRows = new Stack<iGRow>();
                int CurLevel = this.iGridPerformance.Rows[0].Level;

                for (int R = 0; R < this.iGridPerformance.Rows.Count; R++)
                {
                    if (this.iGridPerformance.Rows[R].Level > CurLevel)
                    {
                        ParentRows.Push(this.iGridPerformance.Rows[R - 1]);
                    }

                    if (this.iGridPerformance.Rows[R].Level < CurLevel)
                    {
                        ParentRows.Pop();
                    }

                    this.iGridPerformance.Rows[R].TreeButton = iGTreeButtonState.Hidden;

                    if (this.iGridPerformance.Rows[R].Visible == true && ParentRows.Count > 0)
                    {
                        ParentRows.Peek().TreeButton = iGTreeButtonState.Visible;
                    }

                    CurLevel = this.iGridPerformance.Rows[R].Level;
                }
            }

            // Column widths are fitted to content only after a full rebuild, so widths the user
            // changed survive a refresh of values.
            if(IsConfigurationRapersentedCorrectly == false)
            {
                this.SetDefaultColumnWidths();
            }
        }

        /// <summary>
        /// Shows OnValue columns again before the rows are refilled, so their earlier hidden state
        /// does not affect row visibility. SetColumnVisibility decides their final state
        /// afterwards.
        /// </summary>
        private void ResetColumnVisibility()
        {
            foreach (iGCol col in this.iGridPerformance.Cols)
            {
                if (col.Key == COLKEY_UNITS)
                {
                    continue;
                }

                // Every column except the units column is expected to carry a
                // PerformanceRatingDefinition in its Tag, as set by GenerateColumns.
                switch (((PerformanceRatingDefinition)col.Tag).Visibility)
                {
                    case PerformanceRatingDefinitionVisibility.Always:
                        col.Visible = true;
                        continue;
                    case PerformanceRatingDefinitionVisibility.Never:
                        col.Visible = false;
                        continue;
                    case PerformanceRatingDefinitionVisibility.OnValue:
                        col.Visible = true;
                        continue;
                }
            }
        }

        /// <summary>
        /// Full rebuild. The row-type map and the represented-ID list are recreated empty and then
        /// filled while rows are generated.
        /// </summary>
        private void SetupGrid()
        {
            this.m_dicRowTypes = new Dictionary<int, PerformanceRowType>();
            this.m_lsRepersentedGuids = new List<Guid>();

            this.ClearGrid();
            this.GenerateColumns();
            this.GenerateRows();
        }

        private void ClearGrid()
        {
            this.iGridPerformance.Rows.Clear();
            this.iGridPerformance.Cols.Clear();
        }

        /// <summary>
        /// Follows the same source choice as GetWindowGroup: the configuration when one was given,
        /// otherwise the window group's own DataAccess.
        /// </summary>
        private IDataAccess GetDataAccess()
        {
            IDataAccess DataAccess = null;

            if (this.m_oDECConfig == null)
            {
                DataAccess = this.GetWindowGroup().DataAccess;
            }
            else
            {
                DataAccess = this.m_oDECConfig.DataAccess;
            }

            return DataAccess;
        }

        private AWindowGroup GetWindowGroup()
        {
            AWindowGroup WindowGroup = null;

            if (this.m_oDECConfig == null)
            {
                WindowGroup = this.m_oWindowGroup;
            }
            else
            {
                WindowGroup = this.m_oDECConfig.WindowGroup;
            }

            return WindowGroup;
        }

        /// <summary>
        /// Generates the columns for the grid
        /// </summary>
        private void GenerateColumns()
        {
            iGCol Col = null;
            int ColIndex = 0;
            // Definitions are asked of the window group's library object for this group and then
            // sorted, which fixes the left-to-right column order.
            this.m_oPRDefList = this.GetWindowGroup().LibraryObject.GetPerformanceRatingDefinitions(this.GetWindowGroup());
            this.m_oPRDefList.Sort();
            this.m_dicToolTips = new Dictionary<int, string>();
            // One column per definition plus the leading units column.
            this.iGridPerformance.Cols.AddRange(this.m_oPRDefList.Count + 1);

            //Add first fixed column that is just the row description
            Col = this.iGridPerformance.Cols[ColIndex];
            // The first column holds the tree lines and the row descriptions, and uses
            // COLKEY_UNITS as its key.
            this.iGridPerformance.TreeCol = Col;
            Col.Key = COLKEY_UNITS;
            this.iGridPerformance.Header.Cells[0, ColIndex].Value = COLKEY_UNITS;
            Col.CellStyle.ValueType = typeof(System.String);
            Col.Width = 150;

            foreach (PerformanceRatingDefinition oDefinition in this.m_oPRDefList)
            {
                ColIndex++;
                Col = this.iGridPerformance.Cols[ColIndex];
                // Each column is keyed by the definition's BackendName. SetRowValues uses that key
                // to look up the matching value in a PerformanceRatingValueList.
                Col.Key = oDefinition.BackendName;
                this.iGridPerformance.Header.Cells[0, ColIndex].Value = oDefinition.DisplayName;
                Col.Tag = oDefinition;
                Col.CellStyle.ValueType = typeof(System.String);
                Col.Width = 100;

                // The tooltip key is the column index, which matches e.ColIndex from the header
                // mouse-enter event.
                this.m_dicToolTips.Add(ColIndex, oDefinition.Description);
            }
        }

        /// <summary>
        /// Generates the rows for the grid
        /// </summary>
        private void GenerateRows()
        {
            // Builds the rows in tree order. Each group row is followed by its windows
            // (recursively), then its vertical mulls, then its horizontal mulls. Every row is
            // recorded in m_dicRowTypes and its ID in m_lsRepersentedGuids.
            MullWindowGroupList oMWGroupList = this.GetWindowGroup().GetMullWindowGroups(false);
            iGRow Row = null;
            int Count = 1;

            //Loop through all the mull/window groups to create the object rows
            foreach (AMullWindowGroup MWGroup in oMWGroupList)
            {
                // The group's rating values are regenerated against the current definitions before
                // its rows are built. PopulateRowValues repeats this for group rows on every
                // refresh.
                MWGroup.CommonDLL.GeneratePerformanceRatingValues(this.m_oPRDefList);

                Row = this.iGridPerformance.Rows.Add(this.m_WrapRowPattern);
                Row.CellStyle.ReadOnly = iGBool.False;
                // Group rows store the group's Guid in Tag, while window and mull rows store the
                // object itself. Readers of Tag must switch on the row type.
                Row.Tag = MWGroup.ID; ;
                Row.Cells[COLKEY_UNITS].Type = iGCellType.Text;
                // The group label is its 1-based position in the list, e.g. the third group
                // becomes "Mull Group 3".
                Row.Cells[COLKEY_UNITS].Value = "Mull Group " + (oMWGroupList.IndexOf(MWGroup) + 1).ToString();
                this.m_dicRowTypes.Add(Row.Index, PerformanceRowType.WrapGroup);
                this.m_lsRepersentedGuids.Add(MWGroup.ID);

                // Numbering restarts at 1 for the top-level windows, the vertical mulls and the
                // horizontal mulls of each group, so a group can have both a vertical and a
                // horizontal mull numbered 1.
                Count = 1;
                foreach (AWindow Window in MWGroup.Windows)
                {
                    this.GenerateWindowRow(Window, Count, 2);
                    Count++;
                }

                //First loop through all the vertical mulls

                Count = 1;
                foreach (Mull oMull in MWGroup.Mulls.FilterByOrientation(MullOrientations.Vertical))
                {
                    this.GenerateMullRow(oMull, Count);
                    Count++;
                }

                //Then loop through all the horizontal mulls

                Count = 1;
                foreach (Mull oMull in MWGroup.Mulls.FilterByOrientation(MullOrientations.Horizontal))
                {
                    this.GenerateMullRow(oMull, Count);
                    Count++;
                }
            }
        }

        /// <summary>
        /// Generates a single ROW object for the mull
        /// </summary>
        /// <param name="oMull"></param>
        private void GenerateMullRow(Mull oMull, int Count)
        {
            // Mull rows always sit at level 2, directly under their group row. Whether they are
            // shown is decided later in PopulateRowValues.
            iGRow Row = null;

            Row = this.iGridPerformance.Rows.Add();
            Row.Tag = oMull;
            Row.Level = 2;
            Row.CellStyle.ReadOnly = iGBool.False;
            Row.Cells[COLKEY_UNITS].Type = iGCellType.Text;
            Row.Cells[COLKEY_UNITS].Value = this.GenerateUnitsDisplayName(oMull, Count);

            //Add related items
            this.m_dicRowTypes.Add(Row.Index, PerformanceRowType.Mull);
            this.m_lsRepersentedGuids.Add(oMull.MullID);
        }

        /// <summary>
        /// Generates the single ROW object for the window
        /// </summary>
        /// <param name="oWindow"></param>
        private void GenerateWindowRow(AWindow oWindow, int Count, int Level)
        {
            // A window gets a row if it is a top-level unit (no sub-unit type) or if it has rating
            // values. A sub-unit without values gets no row, but its sub-units are still walked.
            bool ShouldDisplay = false;
            iGRow Row = null;

            if (oWindow.SubUnitType == SubUnitTypes.NotSpecified)
            {
                ShouldDisplay = true;
            }
            else if (oWindow.PerformanceRatingValues.Count > 0)
            {
                ShouldDisplay = true;
            }

            if (ShouldDisplay == true)
            {
                Row = this.iGridPerformance.Rows.Add();
                Row.Tag = oWindow;
                Row.Level = Level;
                Row.CellStyle.ReadOnly = iGBool.False;
                Row.Cells[COLKEY_UNITS].Type = iGCellType.Text;
                Row.Cells[COLKEY_UNITS].Value = this.GenerateUnitsDisplayName(oWindow, Count);

                //Add related items
                this.m_dicRowTypes.Add(Row.Index, PerformanceRowType.Window);
                this.m_lsRepersentedGuids.Add(oWindow.ID);
            }

            //Recursively loop through all the sub-windows
            if (oWindow.SubUnits != null)
            {
                foreach (AWindow oSubWindow in oWindow.SubUnits)
                {
                    // Sub-units are numbered by their 1-based position among their siblings. They
                    // go one level deeper only if this window got a row; otherwise they take this
                    // window's level and attach to the nearest shown ancestor. Example: a level-2
                    // unit with a value-less sub-unit puts that sub-unit's children at level 3,
                    // not 4.
                    this.GenerateWindowRow(oSubWindow, (oWindow.SubUnits.IndexOf(oSubWindow) + 1), ((ShouldDisplay == true) ? (Level + 1) : Level));
                }
            }
        }

        /// <summary>
        /// Populages the performable unit values for all columns in all rows
        /// </summary>
        private void PopulateRowValues()
        {
            // Fills each row's cells according to its row kind and sets the visibility of window
            // and mull rows. Every row index must be present in m_dicRowTypes.
            PerformanceRowType RowType;
            Mull oMull = null;
            AWindow oWindow = null;
            AMullWindowGroup oGroup = null;

            foreach (iGRow Row in this.iGridPerformance.Rows)
            {
                RowType = this.m_dicRowTypes[Row.Index];

                switch (RowType)
                {
                    case PerformanceRowType.Mull:
                        //Populate related cell values
                        oMull = Row.Tag as Mull;
                        this.SetRowValues(Row, oMull.PerformanceRatingValues);

                        // Hide and Show force the row state. OnlyIfDataIsPresent shows the row
                        // only if some visible value column holds a real value, i.e. neither
                        // placeholder.
                        switch (oMull.DisplayPerformanceData)
                        {
                            case PerformanceDataVisibility.Hide:
                                Row.Visible = false;
                                break;
                            case PerformanceDataVisibility.Show:
                                Row.Visible = true;
                                break;
                            case PerformanceDataVisibility.OnlyIfDataIsPresent:
                                Row.Visible = this.RowContainsValueInVisibleColumn(Row);
                                break;
                        }

                        break;
                    case PerformanceRowType.Window:
                        oWindow = Row.Tag as AWindow;
                        this.SetRowValues(Row, oWindow.PerformanceRatingValues);

                        switch (oWindow.DisplayPerformanceData)
                        {
                            case PerformanceDataVisibility.Hide:
                                Row.Visible = false;
                                break;
                            case PerformanceDataVisibility.Show:
                                Row.Visible = true;
                                break;
                            case PerformanceDataVisibility.OnlyIfDataIsPresent:
                                Row.Visible = this.RowContainsValueInVisibleColumn(Row);
                                break;
                        }

                        break;
                    case PerformanceRowType.WrapGroup:
                        // The group is looked up again by the Guid in Tag, and its values are
                        // regenerated so the row reflects the current data. If no group matches,
                        // the row's cells keep their previous contents.
                        MullWindowGroupList oMWGroupList = this.GetWindowGroup().GetMullWindowGroups(false);
                        oGroup = null;

                        foreach (AMullWindowGroup oMWGroup in oMWGroupList)
                        {
                            if ((Guid)Row.Tag == oMWGroup.ID)
                            {
                                oGroup = oMWGroup;
                                break;
                            }
                        }

                        if (oGroup != null)
                        {
                            oGroup.CommonDLL.GeneratePerformanceRatingValues(this.m_oPRDefList);
                            this.SetRowValues(Row, oGroup.CommonDLL.PerformanceRatingValues);
                        }

                        break;
                }
            }
        }

        /// <summary>
        /// Sets all of the cell values in a given row
        /// </summary>
        /// <param name="oRow"></param>
        /// <param name="Values"></param>
        private void SetRowValues(iGRow oRow, PerformanceRatingValueList Values)
        {
            // Fills every value cell from the list, matched by column key. A missing value shows
            // the definition's NotSetValue. Picture values become an image, and text values show
            // the NotApplicable or NotSet placeholder before the real display text.
            PerformanceRatingDefinition oDef = null;
            PerformanceRatingValue oValue = null;

            foreach (iGCell Cell in oRow.Cells)
            {
                if (Cell.ColKey == COLKEY_UNITS)
                {
                    continue;
                }

                oDef = (PerformanceRatingDefinition)Cell.Col.Tag;
                oValue = Values[Cell.ColKey];

                Cell.Type = iGCellType.Text; //Do this so the value can later be compared on the Select_Changed event

                if (oValue != null)
                {
                    switch (oValue.Type)
                    {
                        case PerformanceRatingValueType.Picture:
                            this.SetCellImage(Cell, oDef, oValue);
                            break;
                        case PerformanceRatingValueType.Text:
                            if(oValue.NotApplicable == true)
                            {
                                Cell.Value = oDef.NotApplicableValue;
                            }
                            else if(oValue.NotSet == true)
                            {
                                Cell.Value = oDef.NotSetValue;
                            }
                            else
                            {
                                Cell.Value = oValue.DisplayTextValue;
                            }
                            break;
                    }
                }
                else
                {
                    Cell.Value = oDef.NotSetValue;
                }
            }
        }

        /// <summary>
        /// Sets the image associated with a cell
        /// </summary>
        /// <param name="oCell"></param>
        /// <param name="oPRDefinition"></param>
        /// <param name="oPRValue"></param>
        private void SetCellImage(iGCell oCell, PerformanceRatingDefinition oPRDefinition, PerformanceRatingValue oPRValue)
        {
            // Image names are resolved against the data access's configurator image folder. The
            // placeholder names come from the definition, so its NotApplicableValue and
            // NotSetValue are file names for picture columns.
            IDataAccess DataAccess = this.GetDataAccess();
            string ImagePath = DataAccess.ConfiguratorImagesPath;
            string ImageFile = String.Empty;

            if (oPRValue.NotApplicable == true)
            {
                ImageFile = Path.Combine(ImagePath, oPRDefinition.NotApplicableValue);
            }
            else if (oPRValue.NotSet == true)
            {
                ImageFile = Path.Combine(ImagePath, oPRDefinition.NotSetValue);
            }
            else
            {
                ImageFile = Path.Combine(ImagePath, oPRValue.ImageFileName);
            }

            // When the file exists, the cell gets its own single-image list scaled to 15x15 and
            // centred. Otherwise the value's display text is shown instead, even when the value is
            // marked not applicable or not set.
            if (File.Exists(ImageFile) == true)
            {
                oCell.ImageList = new ImageList();
                oCell.ImageList.ImageSize = new Size(15, 15);
                oCell.ImageAlign = iGContentAlignment.MiddleCenter;

                oCell.ImageList.Images.Add(Image.FromFile(ImageFile));
                oCell.ImageIndex = 0;
            }
            else
            {
                oCell.Value = oPRValue.DisplayTextValue;
            }
        }

        /// <summary>
        /// Sets column visibility state based on PerformanceRatingDefinition
        /// </summary>
        private void SetColumnVisibility()
        {
            // Final column visibility after the rows are filled. OnValue columns stay visible only
            // if some cell holds a real value.
            PerformanceRatingDefinition oPRDef = null;

            foreach (iGCol Col in this.iGridPerformance.Cols)
            {
                if (Col.Key == COLKEY_UNITS)
                {
                    continue;
                }

                oPRDef = (PerformanceRatingDefinition)Col.Tag;

                switch (oPRDef.Visibility)
                {
                    case PerformanceRatingDefinitionVisibility.Always:
                        Col.Visible = true;
                        continue;
                    case PerformanceRatingDefinitionVisibility.Never:
                        Col.Visible = false;
                        continue;
                    case PerformanceRatingDefinitionVisibility.OnValue:
                        Col.Visible = this.ColumnContainsValue(oPRDef, Col);
                        continue;
                }

            }
        }

        /// <summary>
        /// Returns bool as to whether the column contains a value that isn't "Not Appliable" or "Not Set"
        /// </summary>
        /// <param name="oDefinition"></param>
        /// <param name="oCol"></param>
        /// <returns></returns>
        private bool ColumnContainsValue(PerformanceRatingDefinition oDefinition, iGCol oCol)
        {
            // Scans the column's cells until it finds a non-null value whose text matches neither
            // the NotApplicable nor the NotSet placeholder. An empty or all-placeholder column
            // returns false.
            string CellValue = String.Empty;
            bool ColumnHasValue = false;

            foreach (object oCell in oCol.Cells)
            {
                if (((iGCell)oCell).Value == null)
                {
                    continue;
                }

                CellValue = ((iGCell)oCell).Value.ToString();

                if (CellValue.Equals(oDefinition.NotApplicableValue) == false && CellValue.Equals(oDefinition.NotSetValue) == false)
                {
                    ColumnHasValue = true;
                    break;
                }
            }

            return ColumnHasValue;
        }

        /// <summary>
        /// Returns bool as to whether the row contains a value that isn't "Not Appliable" or "Not Set" in a visible column.
        /// </summary>
        /// <param name="oRow"></param>
        /// <returns></returns>
        private bool RowContainsValueInVisibleColumn(iGRow oRow)
        {
            // Like ColumnContainsValue, but over one row and only in visible value columns. Cells
            // whose column has no definition are never counted.
            string CellValue = String.Empty;
            bool ColumnHasValue = false;
            PerformanceRatingDefinition oPRDef;

            foreach (iGCell Cell in oRow.Cells)
            {
                if (Cell.Col.Key == COLKEY_UNITS)
                {
                    continue;
                }

                if (Cell.Col.Visible == false)
                {
                    continue;
                }

                if (Cell.Value == null)
                {
                    continue;
                }

                oPRDef = oRow.Grid.Cols[Cell.ColIndex].Tag as PerformanceRatingDefinition;

                CellValue = Cell.Value.ToString();

                if (oPRDef != null && CellValue.Equals(oPRDef.NotApplicableValue) == false && CellValue.Equals(oPRDef.NotSetValue) == false)
                {
                    ColumnHasValue = true;
                    break;
                }
            }

            return ColumnHasValue;
        }

        /// <summary>
        /// Generates the units display name for a Window
        /// </summary>
        /// <param name="window"></param>
        /// <returns></returns>
        private string GenerateUnitsDisplayName(AWindow window, int Count)
        {
            // Top-level units are named "Unit n". A sub-unit uses its SubUnitDisplayName, prefixed
            // with its parent's name when the parent has no rating values of its own. Example: a
            // sub-unit of "Unit 2" whose parent has no values becomes "Unit 2 " followed by its
            // own name. Count is passed unchanged to the parent call.
            string DisplayName = String.Empty;

            if (window.SubUnitType == SubUnitTypes.NotSpecified)
            {
                DisplayName = "Unit " + Count.ToString();
            }
            else
            {
                if (window.ParentWindow != null)
                {
                    if (window.ParentWindow.PerformanceRatingValues.Count.Equals(0))
                    {
                        DisplayName = this.GenerateUnitsDisplayName(window.ParentWindow, Count);
                    }
                }

                if (DisplayName.Length > 0)
                {
                    DisplayName += " ";
                }

                DisplayName += window.SubUnitDisplayName;
            }

            return DisplayName;
        }

        /// <summary>
        /// Generates the units display name for a mull
        /// </summary>
        /// <param name="oMull"></param>
        /// <param name="Count"></param>
        /// <returns></returns>
        private string GenerateUnitsDisplayName(Mull oMull, int Count)
        {
            // The label is the orientation's name followed by " Mull " and the number within that
            // orientation, e.g. the first vertical mull gets number 1.
            return oMull.MullOrientation.ToString() + " Mull " + Count.ToString();
        }

        /// <summary>
        /// Reapplies the remembered selection after a refresh. The order mull, group, window only
        /// matters if more than one list were set, which the SetSelected* methods prevent.
        /// </summary>
        private void SetSelectedRows()
        {
            if (this.m_lsSelectedMullIDs != null)
            {
                this.SetSelectedRows(PerformanceRowType.Mull, this.m_lsSelectedMullIDs);
            }
            else if (this.m_lsSelectedMullWindowGroupIDs != null)
            {
                this.SetSelectedRows(PerformanceRowType.WrapGroup, this.m_lsSelectedMullWindowGroupIDs);
            }
            else if (this.m_lsSelectedWindowIDs != null)
            {
                this.SetSelectedRows(PerformanceRowType.Window, this.m_lsSelectedWindowIDs);
            }
        }

        /// <summary>
        /// Selects every row of the given kind whose ID is in IDs and scrolls each one into view.
        /// The earlier selection is cleared first, and selection processing is off throughout so
        /// these changes raise no Select* events.
        /// </summary>
        private void SetSelectedRows(PerformanceRowType Type, List<Guid> IDs)
        {
            AWindow oWindow = null;
            Mull oMull = null;
            bool ProcessSelected = this.m_bProcessSelected;

            this.ClearGridSelections(true, true);
            this.m_bProcessSelected = false;

            foreach (iGRow Row in this.iGridPerformance.Rows)
            {
                if (this.m_dicRowTypes[Row.Index] != Type)
                {
                    continue;
                }

                switch (Type)
                {
                    case PerformanceRowType.Mull:
                        oMull = (Mull)Row.Tag;

                        if (IDs.Contains(oMull.MullID) == false)
                        {
                            continue;
                        }

                        Row.Selected = true;
                        Row.EnsureVisible();
                        break;
                    case PerformanceRowType.Window:
                        oWindow = (AWindow)Row.Tag;

                        if (IDs.Contains(oWindow.ID) == false)
                        {
                            continue;
                        }

                        Row.Selected = true;
                        Row.EnsureVisible();
                        break;
                    case PerformanceRowType.WrapGroup:
                        if (IDs.Contains((Guid)Row.Tag) == true)
                        {
                            Row.Selected = true;
                            Row.EnsureVisible();
                        }
                        break;
                }
            }

            this.m_bProcessSelected = ProcessSelected;
        }

        private void ClearGridSelections(bool ClearRows, bool ClearCells)
        {
            bool ProcessSelected = this.m_bProcessSelected;

            this.m_bProcessSelected = false;

            if (ClearRows == true)
            {
                this.iGridPerformance.CurRow = null;
                this.iGridPerformance.PerformAction(iGActions.SelectNone);
            } 

            if (ClearCells == true)
            {
                this.iGridPerformance.CurCell = null;
                this.iGridPerformance.PerformAction(iGActions.MarkNone);
            }

            this.m_bProcessSelected = ProcessSelected;
        }

        /// <summary>
        /// Allows only one row kind in a multi-selection. If any other selected row differs in kind
        /// from the current row, the selection is cleared and only the current row plus the other
        /// selected rows of the same kind are selected again. The index list collects those
        /// same-kind rows.
        /// </summary>
        private void ValidateSelected()
        {
            if (this.iGridPerformance.CurRow == null || this.iGridPerformance.CurRow.Selected == false)
            {
                return;
            }

            PerformanceRowType CurRowType = this.m_dicRowTypes[this.iGridPerformance.CurRow.Index];
            iGRow CurRow = this.iGridPerformance.CurRow;
            List<int> DiffTypeRowIndexList = new List<int>();

            bool CurRowTypeMatches = true;
            foreach (iGRow Row in this.iGridPerformance.SelectedRows)
            {
                if (Row.Equals(CurRow))
                {
                    continue;
                }

                if (this.m_dicRowTypes[Row.Index] != CurRowType)
                {
                    CurRowTypeMatches = false;
                }
                else
                {
                    DiffTypeRowIndexList.Add(Row.Index);
                }
            }

            if (CurRowTypeMatches == false)
            {
                //Only Reselecte the first curr row
                this.ClearGridSelections(true, true); //Clear the grid so we can reselect the only one and make it active
                CurRow.Selected = true;
                this.iGridPerformance.CurRow = CurRow;
                foreach (int Index in DiffTypeRowIndexList)
                {
                    this.iGridPerformance.Rows[Index].Selected = true;
                }
            }
        }

        /// <summary>
        /// Turns the selected rows into IDs and raises the events. Processing is true throughout,
        /// so SetSelected* calls made by event handlers return at once.
        /// </summary>
        private void ProcessSelected()
        {
            List<AWindowset> oWindowSetList = new List<AWindowset>();
            List<Guid> oWindowIDs = new List<Guid>();
            List<Guid> oMullIDs = new List<Guid>();
            List<iGRow> oRowList = new List<iGRow>();
            Guid MWGroupID = Guid.Empty;
            AWindowset oWindowSet = null;
            AWindow oWindow = null;
            // Stays true only if no selected row produced an ID. A window row counts only when a
            // shown-separate ancestor is found. When it stays true, every event is raised with
            // empty data and the grid is cleared.
            bool ClearSelection = true;

            this.Processing = true;

            foreach (iGRow Row in this.iGridPerformance.SelectedRows)
            {
                switch (this.m_dicRowTypes[Row.Index])
                {
                    case PerformanceRowType.Mull:
                        oMullIDs.Add(((Mull)Row.Tag).MullID);
                        ClearSelection = false;
                        break;
                    case PerformanceRowType.Window:
                        // A sub-unit that is not shown separately reports the nearest ancestor
                        // that is, so the host receives windows it can select itself.
                        oWindow = this.GetFirstShownSeparateWindow((AWindow)Row.Tag);

                        if (oWindow != null)
                        {
                            oWindowIDs.Add(oWindow.ID);
                            oWindowSet = this.GetWindowSet(oWindow);
                            
                            if (oWindowSet != null)
                            {
                                oWindowSetList.Add(oWindowSet);
                            }

                            ClearSelection = false;
                        }
                        break;
                    case PerformanceRowType.WrapGroup:
                        MWGroupID = (Guid)Row.Tag;
                        ClearSelection = false;
                        break;
                }
            }

            // Each event is raised only when it has something to report or the whole selection is
            // being cleared. Example: selecting two mull rows raises SelectMull with two IDs and
            // neither SelectWrapping nor SelectUnit.
            if (this.SelectWrapping != null && (MWGroupID != Guid.Empty || ClearSelection == true))
            {
                this.SelectWrapping.Invoke(MWGroupID);
            }

            if (this.SelectMull != null && (oMullIDs.Count > 0 || ClearSelection == true))
            {
                this.SelectMull.Invoke(oMullIDs);
            }

            if (this.SelectUnit != null && (oWindowIDs.Count > 0 || ClearSelection == true))
            {
                this.SelectUnit.Invoke(oWindowSetList, oWindowIDs);
            }

            if (this.SelectionCleared != null && ClearSelection == true)
            {
                this.SelectionCleared.Invoke();
                // The grid selection is cleared only when a SelectionCleared handler is attached.
                this.ClearGridSelections(true, true);
            }

            this.Processing = false;
        }

        /// <summary>
        /// Returns the first window set of the current window group whose Windows contains the
        /// window, or null if there is none. ProcessSelected then still reports the window ID, but
        /// without a set.
        /// </summary>
        private AWindowset GetWindowSet(AWindow window)
        {
            foreach (AWindowset WindowSet in this.GetWindowGroup().WindowSets)
            {
                if (WindowSet.Windows.Contains(window) == true)
                {
                    return WindowSet;
                }
            }

            return null;
        }

        /// <summary>
        /// Walks up the parent chain until it reaches a top-level unit or one marked as shown
        /// separately. Returns null if the chain ends first.
        /// </summary>
        private AWindow GetFirstShownSeparateWindow(AWindow window)
        {
            if (window.SubUnitType == SubUnitTypes.NotSpecified || window.SubUnitShownSeparate == true)
            {
                return window;
            }

            if (window.ParentWindow != null)
            {
                return this.GetFirstShownSeparateWindow(window.ParentWindow);
            }

            return null;
        }
        #endregion

        #region Tool Tip Methods
        private void ClearToolTip()
        {
            this.toolTip1.RemoveAll();
        }

        /// <summary>
        /// Shows the definition description for a value column. Nothing happens before the columns
        /// exist or for the units column.
        /// </summary>
        private void SetToolTip(int ColumnIndex)
        {
            if(this.m_dicToolTips != null)
            {
                if(this.m_dicToolTips.ContainsKey(ColumnIndex) == true)
                {
                    this.toolTip1.SetToolTip(this.iGridPerformance, this.m_dicToolTips[ColumnIndex]);
                }
            }
            
        }
        #endregion

        #region Testing
        /// <summary>
        /// Decides whether the existing rows still fit the data: every group, mull and qualifying
        /// window must already have a row, and the number of IDs found must equal the number
        /// recorded at the last build. Any miss returns false at once, which makes GenerateData
        /// rebuild.
        /// </summary>
        private bool IsConfigurationRepersentedCorrectly()
        {
            if (this.m_lsRepersentedGuids == null || this.m_lsRepersentedGuids.Count.Equals(0))
            {
                return false;
            }

            this.m_lsFoundRepersentedGuids = new List<Guid>();

            foreach (AMullWindowGroup oMWGroup in this.GetWindowGroup().GetMullWindowGroups(false))
            {
                if (this.m_lsRepersentedGuids.Contains(oMWGroup.ID) == false)
                {
                    return false;
                }

                this.m_lsFoundRepersentedGuids.Add(oMWGroup.ID);

                foreach (AWindow Window in oMWGroup.Windows)
                {
                    if (this.IsWindowRepersentedCorrectly(Window) == false)
                    {
                        return false;
                    }
                }

                // All mulls of the group are checked here without filtering by orientation.
                foreach (Mull oMull in oMWGroup.Mulls)
                {
                    if (this.m_lsRepersentedGuids.Contains(oMull.MullID) == false)
                    {
                        return false;
                    }

                    this.m_lsFoundRepersentedGuids.Add(oMull.MullID);
                }
            }

            return this.m_lsFoundRepersentedGuids.Count == this.m_lsRepersentedGuids.Count;
        }

        /// <summary>
        /// A top-level unit must have a row. A sub-unit must have a row exactly when it has rating
        /// values. The ID goes into the found list in every case that passes. Sub-units are checked
        /// recursively, and the check stops at the first failure.
        /// </summary>
        private bool IsWindowRepersentedCorrectly(AWindow window)
        {
            bool Result = true;

            if (window.SubUnitType == SubUnitTypes.NotSpecified)
            {
                if (this.m_lsRepersentedGuids.Contains(window.ID) == false)
                {
                    Result = false;
                }
                else
                {
                    this.m_lsFoundRepersentedGuids.Add(window.ID);
                }
            }
            else
            {
                if ((window.PerformanceRatingValues.Count.Equals(0) == true) && (this.m_lsRepersentedGuids.Contains(window.ID) == true))
                {
                    Result = false;
                }
                else if ((window.PerformanceRatingValues.Count > 0) && (this.m_lsRepersentedGuids.Contains(window.ID) == false))
                {
                    Result = false;
                }
                else
                {
                    this.m_lsFoundRepersentedGuids.Add(window.ID);
                }
            }

            if (Result == true && window.SubUnits != null)
            {
                foreach (AWindow SubWindow in window.SubUnits)
                {
                    Result = this.IsWindowRepersentedCorrectly(SubWindow);

                    if (Result == false)
                    {
                        break;
                    }
                }
            }

            return Result;
        }

        /// <summary>
        /// Each column is fitted to its content, and that width becomes its minimum so the user
        /// cannot make it narrower.
        /// </summary>
        private void SetDefaultColumnWidths()
        {
            foreach (iGCol col in this.iGridPerformance.Cols)
            {
                col.AutoWidth();
                col.MinWidth = col.Width;
            }
        }
        #endregion

        /// <summary>
        /// Header tooltips follow the pointer: they are set on entering a column header and removed
        /// on leaving it.
        /// </summary>
        private void iGridPerformance_ColHdrMouseEnter(object sender, iGColHdrMouseEnterLeaveEventArgs e)
        {
            this.SetToolTip(e.ColIndex);
        }

        private void iGridPerformance_ColHdrMouseLeave(object sender, iGColHdrMouseEnterLeaveEventArgs e)
        {
            this.ClearToolTip();
        }
    }
}
