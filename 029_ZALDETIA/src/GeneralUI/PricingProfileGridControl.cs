/*
 * Edits one pricing profile preference group as a two-level tree in an iGrid, one branch per
 * profile section. Initialize stores the configuration, user, series and category discount code
 * lists and the group. InitializeGrid then builds the row patterns and six columns, and LoadData
 * builds, for each section, a level-0 group row with a series drop-down, a level-2 title row of
 * captions and one level-2 row per category code, each row keeping its data object in Tag. While
 * the user types, the markup and gross margin (or discount and multiplier) cells of a row are
 * recomputed from each other, committed edits set IsDirty and raise ValueChanged, and the toolbar
 * adds, copies or deletes whole groups. GetPricingProfilePreferenceData validates the series
 * column, writes every row back into the Tag objects and returns the group, or null when
 * validation fails.
 */
#region Reference


using System;
using System.Data;
using System.Linq;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections.Generic;

//Third Party Controls
using TenTec.Windows.iGridLib;

using ZALDETIA.User;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.ApplicationConfiguration;
using Image = System.Drawing.Image;
using Strings = ZALDETIA.GeneralUI.GeneralUIResources.Strings;
#endregion

namespace ZALDETIA.GeneralUI
{
    public class PricingProfileGridControl : UserControl
    {
        #region Fields

        /// <summary>
        /// Number of columns InitializeGrid adds; it matches the six COLKEY_ constants, which are
        /// assigned to columns 0 to 5 in that order.
        /// </summary>
        private const int m_iInitialColumnCount = 6;

        private const string COLKEY_TREENAME = "tn";
        private const string COLKEY_GROUP = "series_categories";
        private const string COLKEY_GROSSMARGIN = "grossmargin";
        private const string COLKEY_MARKUP = "markup";
        private const string COLKEY_MARKUP_AMOUNT = "markupamount";
        private const string COLKEY_CHECKBOX = "check";

        private const string ROWKEY_TITLE = "title_row";
        private const string ROWKEY_GROUP = "group_row";
        private const string ROWKEY_CATEGORY = "category_row";

        /// <summary>
        /// Row templates cloned from the grid's default row; each carries the ROWKEY_ value that
        /// the event handlers and CopyRowToDataObject switch on to tell group, title and category
        /// rows apart.
        /// </summary>
        private iGRowPattern m_GroupRowPattern;
        private iGRowPattern m_CategoryRowPatternEven;
        private iGRowPattern m_CategoryRowPatternOdd;
        private iGRowPattern m_TitleRowPattern;

        /// <summary>
        /// Holds one item per series discount code and is shared by the series cell of every group
        /// row; CopyProfilePreferenceToRow also searches its items to show a section's saved
        /// series.
        /// </summary>
        private iGDropDownList m_oSeriesDropDown;

        /// <summary>
        /// The checkbox cell of the one group row currently checked, or null. Copy and Delete act
        /// on its row, and iGridPricingProfile_CellClick unchecks it when another group's checkbox
        /// is clicked, so at most one group is checked at a time.
        /// </summary>
        private iGCell m_PrevCheckedCell;

        /// <summary>
        /// Chooses between the markup and gross margin pair and the discount and multiplier pair,
        /// both for the title captions and for the conversions in UpdateMultiplierOrGrossMargin and
        /// UpdateMarkupOrDiscount; set through SetMarkupType.
        /// </summary>
        private MarkupTypes m_eMarkupType;
        private PricingProfilePreferenceGroup m_oProfileGroup;
        /// <summary>
        /// The sections being edited; rows hold references to its members in Tag, so writes made by
        /// CopyRowToDataObject land directly in these objects.
        /// </summary>
        private PricingProfilePreferenceSections m_oProfileSections;
        private DiscountCodeList m_oSeriesDiscountCodeList;
        private DiscountCodeList m_oCategoryDiscountCodeList;
        private clsUser m_oUser;
        private clsApplicationConfiguration m_oAppConfig;
        /// <summary>
        /// Read by LoadData to lock the grid and the Add button; SetReadOnlyState changes the same
        /// controls later without touching this field.
        /// </summary>
        private bool m_bReadonly;
        private bool m_bIsDirty;

        private IContainer components;
        private iGrid iGridPricingProfile;
        private ToolStrip toolStripPricingProfile;
        private ToolStripButton tsbAdd;
        private ToolStripButton tsbCopy;
        private ToolStripButton tsbDelete;
        private ToolStripButton tsbExpandAll;
        private ToolStripButton tsbCollapseAll;

        #endregion Fields

        #region Properties

        public bool IsDirty
        {
            get { return m_bIsDirty; }
            // Only a change to true raises ValueChanged; clearing the flag after a successful save
            // is silent.
            private set
            {
                m_bIsDirty = value;
                if (value && ValueChanged != null)
                    ValueChanged(this, new EventArgs());
            }
        }

        #endregion

        #region Events

        /// <summary>
        /// Raised each time IsDirty is set to true, including repeated sets while the control is
        /// already dirty.
        /// </summary>
        public event EventHandler ValueChanged;

        #endregion

        public PricingProfileGridControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Back color for cells holding duplicate series values in CheckForUniqueValues; blank
        /// series cells are painted red instead.
        /// </summary>
        System.Drawing.Color m_oBackColorError = System.Drawing.Color.Yellow;

        // The design order of the rows and columns is
        // For each group of profile preferences, perform an iteration:
        //      - Put series as the header row in the iGrid.
        //      - put the categories in the tree list.

        #region InitializeGrid
        private void InitializeGrid()
        {
            iGridPricingProfile.DefaultCol.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            iGridPricingProfile.DefaultCol.CellStyle.SingleClickEdit = iGBool.True;

            iGridPricingProfile.DefaultCol.CellStyle.EmptyStringAs =
                                                         iGEmptyStringAs.Empty;

            // Group row pattern.
            m_GroupRowPattern = iGridPricingProfile.DefaultRow.Clone();
            m_GroupRowPattern.CellStyle = new iGCellStyle();
            m_GroupRowPattern.CellStyle.BackColor = Color.Khaki;
            // The visible tree button lets a group row fold away the level-2 title and category
            // rows that follow it.
            m_GroupRowPattern.TreeButton = iGTreeButtonState.Visible;

            m_GroupRowPattern.Key = ROWKEY_GROUP;

            // Category row patter 1, even row.
            m_CategoryRowPatternEven = iGridPricingProfile.DefaultRow.Clone();
            m_CategoryRowPatternEven.CellStyle = new iGCellStyle();
            m_CategoryRowPatternEven.CellStyle.BackColor = iGridPricingProfile.BackColorEvenRows;
            m_CategoryRowPatternEven.Key = ROWKEY_CATEGORY;

            // Category row pattern 2, odd row.
            m_CategoryRowPatternOdd = iGridPricingProfile.DefaultRow.Clone();
            m_CategoryRowPatternOdd.CellStyle = new iGCellStyle();
            // Odd category rows take the application's alternate row color when a configuration
            // was passed to Initialize, which sets m_oAppConfig before calling this method.
            if (m_oAppConfig != null) m_CategoryRowPatternOdd.CellStyle.BackColor = m_oAppConfig.AlternateRowColor;
            else m_CategoryRowPatternOdd.CellStyle.BackColor = iGridPricingProfile.BackColorOddRows;

            m_CategoryRowPatternOdd.Key = ROWKEY_CATEGORY;

            // Title row pattern.
            m_TitleRowPattern = iGridPricingProfile.DefaultRow.Clone();
            m_TitleRowPattern.CellStyle = new iGCellStyle();
            m_TitleRowPattern.CellStyle.BackColor = Color.White;
            m_TitleRowPattern.Key = ROWKEY_TITLE;

            // Columns are keyed by position: 0 tree name, 1 series or category name, 2 gross
            // margin or multiplier, 3 markup or discount percent, 4 amount, 5 checkbox. Columns 2
            // to 4 are typed as double.
            int iCounter = 0;
            iGridPricingProfile.Cols.AddRange(m_iInitialColumnCount);
            iGridPricingProfile.Cols[iCounter].Key = COLKEY_TREENAME;
            iCounter++;
            iGridPricingProfile.Cols[iCounter].Key = COLKEY_GROUP;
            iGridPricingProfile.Cols[iCounter].Width = 150;
            iGridPricingProfile.Cols[iCounter].AllowMoving = false;
            iCounter++;
            iGridPricingProfile.Cols[iCounter].Key = COLKEY_GROSSMARGIN;
            iGridPricingProfile.Cols[iCounter].CellStyle.ValueType = typeof(double);
            iGridPricingProfile.Cols[iCounter].Width = 110;
            iCounter++;
            iGridPricingProfile.Cols[iCounter].Key = COLKEY_MARKUP;
            iGridPricingProfile.Cols[iCounter].CellStyle.ValueType = typeof(double);
            iGridPricingProfile.Cols[iCounter].Width = 110;
            iCounter++;
            iGridPricingProfile.Cols[iCounter].Key = COLKEY_MARKUP_AMOUNT;
            iGridPricingProfile.Cols[iCounter].CellStyle.ValueType = typeof(double);
            iGridPricingProfile.Cols[iCounter].Width = 110;
            iCounter++;
            iGridPricingProfile.Cols[iCounter].Key = COLKEY_CHECKBOX;
            iGridPricingProfile.Cols[iCounter].Width = 20;
        }
        #endregion

        #region Initialize (this method should be called after setting the property member)
        /// <summary>
        /// Must run once, after construction and before the other public methods. It stores the
        /// inputs, then builds the drop-down, the columns and the rows in that order, because
        /// CreateRowGroup attaches m_oSeriesDropDown and LoadData reads m_bReadonly. Each call adds
        /// another six columns and a new set of rows. profileGroup must not be null, since it is
        /// dereferenced at once.
        /// </summary>
        public void Initialize(clsApplicationConfiguration appConfig, clsUser user, DiscountCodeList seriesDiscountCodeList, DiscountCodeList categoryDiscountCodeList, PricingProfilePreferenceGroup profileGroup, bool isReadonly)
        {
            m_oAppConfig = appConfig;
            m_oUser = user;
            m_oSeriesDiscountCodeList = seriesDiscountCodeList;
            m_oCategoryDiscountCodeList = categoryDiscountCodeList;
            m_oProfileGroup = profileGroup;
            // A group without sections gets a fresh, empty collection, which LoadData then fills
            // with one default section; the group object itself only receives the collection when
            // GetPricingProfilePreferenceData succeeds.
            m_oProfileSections = profileGroup.ProfilePreferenceSections ?? new PricingProfilePreferenceSections();
            m_oSeriesDropDown = LoadSeriesDropDown();
            m_bReadonly = isReadonly;

            InitializeGrid();
            LoadData();
        }

        #endregion

        #region Load/Create Data


        /// <summary>
        /// Builds the rows for every section in m_oProfileSections, in collection order, with the
        /// wait cursor shown and restored in finally even if an exception is thrown.
        /// </summary>
        private void LoadData()
        {
            if (m_bReadonly)
            {
                tsbAdd.Enabled = false;
                iGridPricingProfile.ReadOnly = true;
            }

            Cursor oCursor = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;

            try
            {
                // With no sections, one default section is created with a preference per category,
                // its rows are built and it is added to the collection. The return skips the
                // CollapseAll call below, while finally still restores the cursor.
                if (m_oProfileSections.Count == 0)
                {
                    PricingProfilePreferenceSection oSection = CreateNewSection(true);
                    CreateDefaultProfileGroup(oSection);
                    m_oProfileSections.Add(oSection);
                    return;
                }
                else
                {
                    // A section whose series ID is set but absent from the series list gets no
                    // rows, yet it stays in m_oProfileSections and is handed back unchanged on
                    // save.
                    foreach (PricingProfilePreferenceSection oSection in m_oProfileSections)
                    {
                        // Create the default profile group row, else if DiscountCodeID is missing or not found, then the grid is not built.
                        if (oSection.DiscountCodeID == Guid.Empty)
                            CreateDefaultProfileGroup(oSection);
                        else if (DiscountCodeExists(oSection.DiscountCodeID))
                        {
                            // Create the profile group row.
                            CreateRowGroup(oSection);
                            CreateRows(oSection);
                        }
                    }
                }

                // Invokes the Collapse All handler directly, leaving every group folded to its
                // group row after loading.
                tsbCollapseAll_Click(tsbCollapseAll, new EventArgs());
            }
            finally
            {
                Cursor.Current = oCursor;
            }
        }

        /// <summary>
        /// Linear search of the series list by ID; an empty list always yields false.
        /// </summary>
        private bool DiscountCodeExists(Guid seriesDiscountCodeID)
        {
            foreach (DiscountCode oDiscountCode in m_oSeriesDiscountCodeList)
            {
                if (oDiscountCode.ID == seriesDiscountCodeID)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Each item stores the DiscountCode object as its value and shows its Description;
        /// CopyRowToDataObject later reads the object back from the selected item.
        /// </summary>
        private iGDropDownList LoadSeriesDropDown()
        {
            iGDropDownList oDropDown = new iGDropDownList();

            foreach (DiscountCode oDiscountCode in m_oSeriesDiscountCodeList)
            {
                oDropDown.Items.Add(oDiscountCode, oDiscountCode.Description);
            }

            return oDropDown;
        }

        /// <summary>
        /// Relabels every title row for the new type and recomputes the gross margin column of all
        /// other rows from their current markup text. Numbers typed under the old type are
        /// reinterpreted, not converted, and markup cells keep their values.
        /// </summary>
        public void SetMarkupType(MarkupTypes eType)
        {
            m_eMarkupType = eType;
            foreach (iGRow oRow in iGridPricingProfile.Rows)
            {
                if (oRow.Key == ROWKEY_TITLE)
                {
                    if (m_eMarkupType == MarkupTypes.DEFAULT)
                    {
                        oRow.Cells[COLKEY_GROSSMARGIN].Value = GeneralUI.GeneralUIResources.Strings.GrossMargin;
                        oRow.Cells[COLKEY_MARKUP].Value = GeneralUI.GeneralUIResources.Strings.MarkupPercentage;
                        oRow.Cells[COLKEY_MARKUP_AMOUNT].Value = GeneralUI.GeneralUIResources.Strings.MarkupAmount;
                    }
                    else
                    {
                        oRow.Cells[COLKEY_GROSSMARGIN].Value = GeneralUI.GeneralUIResources.Strings.Multiplier;
                        oRow.Cells[COLKEY_MARKUP].Value = GeneralUI.GeneralUIResources.Strings.DiscountPercent;
                        oRow.Cells[COLKEY_MARKUP_AMOUNT].Value = GeneralUI.GeneralUIResources.Strings.DiscountAmount;
                    }
                }
                else
                {
                    string sMarkup = null == oRow.Cells[COLKEY_MARKUP].Value ? string.Empty : oRow.Cells[COLKEY_MARKUP].Value.ToString();
                    UpdateMultiplierOrGrossMargin(sMarkup, oRow);
                }
            }
        }
        /// <summary>
        /// Toggles only the Add button and grid editing; Copy and Delete keep their state, which
        /// follows the checkbox in iGridPricingProfile_CellClick.
        /// </summary>
        public void SetReadOnlyState(bool isReadOnly)
        {
            tsbAdd.Enabled = !isReadOnly;
            iGridPricingProfile.ReadOnly = isReadOnly;
        }
        #endregion

        #region Called by SecurityGroupEdit
        /// <summary>
        /// Validates first through TrySave. On failure the errors have already been shown, null is
        /// returned and IsDirty stays set. On success the edited section collection is attached to
        /// the same group object that was passed to Initialize, and that object is returned.
        /// </summary>
        public PricingProfilePreferenceGroup GetPricingProfilePreferenceData()
        {
            bool bSaved = TrySave();

            if (bSaved)
            {
                m_oProfileGroup.ProfilePreferenceSections = m_oProfileSections;
                IsDirty = false;
                return m_oProfileGroup; // return updated copy.
            }
            else
                return null;
        }
        #endregion

        #region RowGroup methods

        /// <summary>
        /// Adds a level-0 group row followed directly by its level-2 title row, so the title row is
        /// always the group's first child; category rows must be appended after this call. Only the
        /// group row is returned.
        /// </summary>
        private iGRow CreateRowGroup(PricingProfilePreferenceSection groupPreference)
        {
            iGRow oRow = iGridPricingProfile.Rows.Add(m_GroupRowPattern);
            oRow.Level = 0;
            oRow.Tag = groupPreference;

            // Give a hint about what this row is for when the row is empty.
            oRow.Cells[COLKEY_TREENAME].Value = GeneralUI.GeneralUIResources.Strings.Series;
            oRow.Cells[COLKEY_TREENAME].ReadOnly = iGBool.False;
            // CopyProfilePreferenceToRow puts an iGDropDownListItem into this cell, and
            // CopyRowToDataObject accepts either such an item or a bare DiscountCode.
            oRow.Cells[COLKEY_GROUP].DropDownControl = m_oSeriesDropDown;

            // The checkbox selects the group for Copy and Delete; its clicks are handled in
            // iGridPricingProfile_CellClick, and its commits do not mark the control dirty.
            oRow.Cells[COLKEY_CHECKBOX].Type = iGCellType.Check;
            oRow.Cells[COLKEY_CHECKBOX].ValueType = typeof(bool);
            oRow.Cells[COLKEY_CHECKBOX].SingleClickEdit = iGBool.False;

            // The grid header is hidden, so each group carries its own caption row for the numeric
            // columns, labelled by the current markup type.
            iGRow oRowColumnValues = iGridPricingProfile.Rows.Add(m_TitleRowPattern);
            oRowColumnValues.Level = 2;

            if (m_eMarkupType == MarkupTypes.DEFAULT)
            {
                oRowColumnValues.Cells[COLKEY_GROSSMARGIN].Value = GeneralUI.GeneralUIResources.Strings.GrossMargin;
                oRowColumnValues.Cells[COLKEY_MARKUP].Value = GeneralUI.GeneralUIResources.Strings.MarkupPercentage;
                oRowColumnValues.Cells[COLKEY_MARKUP_AMOUNT].Value = GeneralUI.GeneralUIResources.Strings.MarkupAmount;
            }
            else
            {
                oRowColumnValues.Cells[COLKEY_GROSSMARGIN].Value = GeneralUI.GeneralUIResources.Strings.Multiplier;
                oRowColumnValues.Cells[COLKEY_MARKUP].Value = GeneralUI.GeneralUIResources.Strings.DiscountPercent;
                oRowColumnValues.Cells[COLKEY_MARKUP_AMOUNT].Value = GeneralUI.GeneralUIResources.Strings.DiscountAmount;
            }

            foreach (iGCell oCell in oRowColumnValues.Cells)
                oCell.ReadOnly = iGBool.False;

            // Fills the group row's numeric cells and series from the section's default
            // preference; Tag must be set before this call because the copy reads it.
            CopyProfilePreferenceToRow(oRow);

            return oRow;
        }

        #endregion

        #region RowCategory methods and associates

        /// <summary>
        /// Appends one row bound to a preference through Tag. Its color follows the row count
        /// before the add: with the group and title rows present (count 2), (2 - 1) % 2 is 1, so
        /// the first category takes the odd pattern and the next one, added at count 3, takes the
        /// even pattern.
        /// </summary>
        private void CreateCategoryRow(PricingProfilePreference preference, int level)
        {
            iGRow oRow;

            // Toggle colors between alt.color1 and alt.color2 in the grid.
            if ((iGridPricingProfile.Rows.Count - 1) % 2 == 0)
                oRow = iGridPricingProfile.Rows.Add(m_CategoryRowPatternEven);
            else
                oRow = iGridPricingProfile.Rows.Add(m_CategoryRowPatternOdd);

            oRow.Tag = preference;
            oRow.Level = level;
            oRow.Cells[0].ReadOnly = iGBool.False;

            oRow.Cells[COLKEY_GROUP].Value = preference.DiscountCodeDisplayName;
            oRow.Cells[COLKEY_GROUP].ReadOnly = iGBool.False;

            // Allow checkbox.
            oRow.Cells[COLKEY_CHECKBOX].ReadOnly = iGBool.False;

            CopyProfilePreferenceToRow(oRow);
        }

        #endregion

        #region Helper methods


        /// <summary>
        /// Pushes stored values from a row's Tag object into its cells, switching on the row key.
        /// Percentages are stored as fractions and shown times 100, so 0.25 appears as 25; an unset
        /// Percentage or Amount leaves the cell as it was. The gross margin or multiplier cell is
        /// always recalculated from the markup cell and never read from the data.
        /// </summary>
        private void CopyProfilePreferenceToRow(iGRow RowToUpdate)
        {
            switch (RowToUpdate.Key)
            {
                case ROWKEY_GROUP:
                    {
                        PricingProfilePreferenceSection oSection = (PricingProfilePreferenceSection)RowToUpdate.Tag;

                        // The group row shows the section's default preference, the one identified
                        // by an empty discount code ID.
                        PricingProfilePreference oPreference = FindDefaultPreference(oSection.ProfilePreferences);

                        if (oPreference.Percentage.HasValue)
                            RowToUpdate.Cells[COLKEY_MARKUP].Value = oPreference.Percentage.Value * 100.0;

                        if (oPreference.Amount.HasValue)
                            RowToUpdate.Cells[COLKEY_MARKUP_AMOUNT].Value = oPreference.Amount.Value;

                        UpdateMultiplierOrGrossMargin(null == RowToUpdate.Cells[COLKEY_MARKUP].Value ? string.Empty : RowToUpdate.Cells[COLKEY_MARKUP].Value.ToString(), RowToUpdate);

                        // A section with an empty series ID leaves the series cell as it is;
                        // otherwise the cell gets the drop-down item whose DiscountCode has that
                        // ID, and nothing is set if no item matches.
                        if (oSection.DiscountCodeID != Guid.Empty)
                        {
                            foreach (iGDropDownListItem oItem in m_oSeriesDropDown.Items)
                            {
                                if (((DiscountCode)oItem.Value).ID == oSection.DiscountCodeID)
                                {
                                    RowToUpdate.Cells[COLKEY_GROUP].Value = oItem;
                                    break;
                                }
                            }
                        }
                    }
                    break;

                case ROWKEY_CATEGORY:
                    {
                        PricingProfilePreference oPreference = (PricingProfilePreference)RowToUpdate.Tag;

                        if (oPreference.Percentage.HasValue)
                            RowToUpdate.Cells[COLKEY_MARKUP].Value = oPreference.Percentage.Value * 100.0;

                        if (oPreference.Amount.HasValue)
                            RowToUpdate.Cells[COLKEY_MARKUP_AMOUNT].Value = oPreference.Amount.Value;

                        UpdateMultiplierOrGrossMargin(null == RowToUpdate.Cells[COLKEY_MARKUP].Value ? string.Empty : RowToUpdate.Cells[COLKEY_MARKUP].Value.ToString(), RowToUpdate);
                    }
                    break;

                default:
                    // There are no other rows. Title is not touched.
                    break;
            }
        }

        #endregion

        #region Default Profile Group

        /// <summary>
        /// Builds the rows for the section that has no series. The label and Enabled flag are
        /// written to grid row 0, which is the group row of the first section built. Enabled = True
        /// is the marker that IsDefaultRow and CheckForBlankValues use to recognise the default
        /// group.
        /// </summary>
        private void CreateDefaultProfileGroup(PricingProfilePreferenceSection section)
        {
            CreateRowGroup(section);

            iGridPricingProfile.Rows[0].Cells[COLKEY_GROUP].Value = Strings.DefaultProfileGroup;
            iGridPricingProfile.Rows[0].Cells[COLKEY_GROUP].Enabled = iGBool.True;

            CreateRows(section);
        }

        /// <summary>
        /// Makes sure the section has one preference per category code and appends a row for each,
        /// in category list order. Missing preferences are created and added to the section, and
        /// display and backend names are refreshed from the code on every call. Preferences whose
        /// ID matches no category, including the default one, get no row.
        /// </summary>
        private void CreateRows(PricingProfilePreferenceSection section)
        {
            // Create category rows
            foreach (DiscountCode oCategory in m_oCategoryDiscountCodeList)
            {
                // SingleOrDefault throws if two preferences in the section share this category ID.
                PricingProfilePreference oPreference = section.ProfilePreferences.SingleOrDefault(x => x.PreferenceDiscountCodeID == oCategory.ID);
                if (oPreference == null)
                {
                    oPreference = new PricingProfilePreference();
                    oPreference.PreferenceDiscountCodeID = oCategory.ID;
                    section.ProfilePreferences.Add(oPreference);
                }
                oPreference.DiscountCodeDisplayName = oCategory.Description;
                oPreference.PreferenceCodeBackendName = oCategory.Name;
                CreateCategoryRow(oPreference, 2);
            }
        }

        #endregion

        #region Event handling methods and Helper

        #region Add Delete buttons

        /// <summary>
        /// Builds an unsaved section: one default preference with an empty discount code ID, which
        /// the group row displays, then one preference per category code. Only the default section
        /// gets a section backend name here; other sections receive theirs from the chosen series
        /// in CopyRowToDataObject.
        /// </summary>
        private PricingProfilePreferenceSection CreateNewSection(bool isDefault)
        {
            PricingProfilePreferenceSection section = new PricingProfilePreferenceSection();
            if (isDefault)
                section.SectionCodeBackendName = "DEFAULT_PROFILE_CODE";

            PricingProfilePreference defaultPreference = new PricingProfilePreference();
            defaultPreference.PreferenceCodeBackendName = "DEFAULT_PROFILE_CODE";
            section.ProfilePreferences.Add(defaultPreference);

            foreach (DiscountCode oCategory in m_oCategoryDiscountCodeList)
            {
                PricingProfilePreference oPreference = new PricingProfilePreference();
                oPreference.PreferenceDiscountCodeID = oCategory.ID;
                oPreference.DiscountCodeDisplayName = oCategory.Description;
                oPreference.PreferenceCodeBackendName = oCategory.Name;
                section.ProfilePreferences.Add(oPreference);
            }

            return section;
        }

        /// <summary>
        /// Appends a new group at the bottom of the grid, adds its section to m_oProfileSections at
        /// once, then selects the new series cell so a series can be picked.
        /// </summary>
        private void tsbAdd_Click(object sender, EventArgs e)
        {
            PricingProfilePreferenceSection oSection = CreateNewSection(false);
            iGRow oRowGroup = CreateRowGroup(oSection);

            // The default preference is skipped because its values live on the group row, not on a
            // category row.
            foreach (PricingProfilePreference oPreference in oSection.ProfilePreferences.Where(x => x.PreferenceDiscountCodeID != Guid.Empty))
                CreateCategoryRow(oPreference, 2);

            m_oProfileSections.Add(oSection);

            ClearGridSelections(true, true);
            oRowGroup.Cells[COLKEY_GROUP].Selected = true;
            IsDirty = true;
        }

        /// <summary>
        /// Duplicates the checked group. The button is enabled only while m_PrevCheckedCell is set.
        /// The selected group's rows are first written back to their data objects, so the clone
        /// carries the values currently on screen rather than the ones last loaded.
        /// </summary>
        private void tsbCopy_Click(object sender, EventArgs e)
        {
            iGRow oRowSelected = m_PrevCheckedCell.Row;

            // Pending text is committed before the rows are written back.
            iGridPricingProfile.CommitEditCurCell();

            //no session, so populate object from grid.
            int iEndIndex = GetLastChildRow(iGridPricingProfile, oRowSelected.Index);    //Save the order of grid to data object.
            // Runs from the group row through its last category row; the title row in between is
            // skipped by CopyRowToDataObject's default case. Example: a group at 5, its title at
            // 6, categories at 7 to 9 and the next group at 10 give indexes 5 to 9.
            for (int i = oRowSelected.Index; i <= iEndIndex; i++)
                CopyRowToDataObject(iGridPricingProfile.Rows[i]);

            PricingProfilePreferenceSection oSectionCopyFrom = (oRowSelected.Tag as PricingProfilePreferenceSection);
            // CreateRows then adds any category preference the clone lacks and refreshes the names
            // before the category rows are appended.
            PricingProfilePreferenceSection oSectionCreated = oSectionCopyFrom.Clone(false);
            iGRow oRowGroup = CreateRowGroup(oSectionCreated);
            CreateRows(oSectionCreated);
            m_oProfileSections.Add(oSectionCreated);

            ClearGridSelections(true, true);
            oRowGroup.Cells[COLKEY_GROUP].Selected = true;
            IsDirty = true;
        }

        /// <summary>
        /// After confirmation, removes the checked group's section and all of its rows, then resets
        /// the checkbox state and the toolbar to the state with no group checked.
        /// </summary>
        private void tsbDelete_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show(Strings.YouAreAboutToDeleteAProfileGroupDoYouWishToContinue, ParentForm.Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                iGridPricingProfile.CommitEditCurCell();

                List<int> rowIndexesToDelete = new List<int>();

                iGRow oRowSelected = m_PrevCheckedCell.Row;

                //add all indexes of children to delete list.
                //GetLastChildRow returns the index of the last row of the group.
                int iEndIndex = GetLastChildRow(iGridPricingProfile, oRowSelected.Index);
                for (int i = oRowSelected.Index; i <= iEndIndex; i++)
                {
                    if (!rowIndexesToDelete.Contains(i)) rowIndexesToDelete.Add(i);
                }

                ClearGridSelections(true, true);

                //rows are removed in descending order of index.
                rowIndexesToDelete.Sort();

                // Remove from session.
                PricingProfilePreferenceSection oSection = (PricingProfilePreferenceSection)oRowSelected.Tag;
                // The section is found through the group row's Tag, so the data object and its
                // rows leave together.
                m_oProfileSections.Remove(oSection);

                // Walking the sorted list from its end removes the highest index first, so the
                // lower indexes still point at the same rows.
                for (int i = rowIndexesToDelete.Count - 1; i >= 0; i--)
                {
                    int iIndex = rowIndexesToDelete[i];
                    iGridPricingProfile.Rows.RemoveAt(iIndex);
                }

                IsDirty = true;
                m_PrevCheckedCell = null;
                tsbAdd.Enabled = true;
                tsbDelete.Enabled = false;
                tsbCopy.Enabled = false;
            }
        }

        #endregion

        #region iGrid event handling
        /// <summary>
        /// Handles only clicks on a group row's checkbox while the grid is editable, keeping at
        /// most one group checked and setting the toolbar to match. With a group checked, Add is
        /// off, Copy is on and Delete is on unless the row is the default group; with none checked,
        /// only Add is on.
        /// </summary>
        private void iGridPricingProfile_CellClick(object sender, iGCellClickEventArgs e)
        {
            if (iGridPricingProfile.CurCell != null && !iGridPricingProfile.ReadOnly)
            {
                if (iGridPricingProfile.CurRow.Key == ROWKEY_GROUP && iGridPricingProfile.CurCell.Type == iGCellType.Check)
                {
                    // The state this click is turning on: a null or false value becomes checked.
                    bool bIsChecked = iGridPricingProfile.CurCell.Value == null || !(bool)iGridPricingProfile.CurCell.Value;
                    // Clicking a different group's checkbox first clears the old one and resets
                    // the buttons before the new state is applied.
                    if (m_PrevCheckedCell != null && m_PrevCheckedCell.RowIndex != iGridPricingProfile.CurCell.RowIndex)
                    {
                        tsbAdd.Enabled = true;
                        tsbDelete.Enabled = false;
                        tsbCopy.Enabled = false;
                        m_PrevCheckedCell.Value = false;
                    }

                    if (bIsChecked)
                    {
                        m_PrevCheckedCell = iGridPricingProfile.CurCell;
                        tsbAdd.Enabled = false;
                        if (!IsDefaultRow(iGridPricingProfile.CurCell.Row))
                            tsbDelete.Enabled = true;
                        tsbCopy.Enabled = true;
                    }
                    else
                    {
                        m_PrevCheckedCell = null;
                        tsbAdd.Enabled = true;
                        tsbDelete.Enabled = false;
                        tsbCopy.Enabled = false;
                    }
                }
            }
        }

        /// <summary>
        /// Recomputes the partner column on every keystroke, before the edit is committed. Typing
        /// in the gross margin column rewrites the markup cell, and typing in the markup column
        /// rewrites the gross margin cell of the same row. Title rows are ignored.
        /// </summary>
        private void iGridPricingProfile_TextBoxTextChanged(object sender, iGTextBoxTextChangedEventArgs e)
        {
            if (iGridPricingProfile.CurCell != null)
            {
                if (iGridPricingProfile.CurRow.Key == ROWKEY_CATEGORY || iGridPricingProfile.CurRow.Key == ROWKEY_GROUP)
                {
                    if (iGridPricingProfile.Cols[e.ColIndex].Key == COLKEY_GROSSMARGIN)
                    {
                        string sGrossMargin = null == iGridPricingProfile.TextBox.Text ? string.Empty : iGridPricingProfile.TextBox.Text.ToString();
                        UpdateMarkupOrDiscount(sGrossMargin, iGridPricingProfile.CurRow);
                    }
                    else if (iGridPricingProfile.Cols[e.ColIndex].Key == COLKEY_MARKUP)
                    {
                        string sMarkup = null == iGridPricingProfile.TextBox.Text ? string.Empty : iGridPricingProfile.TextBox.Text.ToString();
                        UpdateMultiplierOrGrossMargin(sMarkup, iGridPricingProfile.CurRow);
                    }
                }
            }
        }

        // When text change ends, check whether change is valid one. This event is not being
        // triggered if no change is made to the cell.
        private void iGridPricingProfile_BeforeCommitEdit(object sender, iGBeforeCommitEditEventArgs e)
        {
            // Read before any rounding, so the value after rounding can be compared with what the
            // cell held before.
            object elapsedOriginalValue = iGridPricingProfile.Cells[e.RowIndex, e.ColIndex].Value;

            if ((iGridPricingProfile.CurRow.Key == ROWKEY_CATEGORY || iGridPricingProfile.CurRow.Key == ROWKEY_GROUP))
            {
                double fResult;
                if (iGridPricingProfile.Cols[e.ColIndex].Key == COLKEY_GROSSMARGIN && double.TryParse(e.NewText, out fResult))
                {
                    // Gross margins are rounded to clsQuotation.GrossMarginRoundingPrecision with
                    // halves away from zero; multipliers are rounded to four places, so 0.123456
                    // is stored as 0.1235.
                    if (m_eMarkupType == MarkupTypes.DEFAULT)
                        fResult = Math.Round(fResult, clsQuotation.GrossMarginRoundingPrecision, MidpointRounding.AwayFromZero);
                    else
                        fResult = Math.Round(fResult, 4);

                    if (null == e.NewValue || Convert.ToDouble(e.NewValue) != fResult)
                        e.NewValue = fResult;
                }
            }

            // Assume that elapsedOriginalValue is the new value and then set the result as no change.
            bool isValueUnchanged = false;

            // Case 1: If value is already the new one, found out that it is the same new value.
            if (e.NewValue == elapsedOriginalValue)
                isValueUnchanged = true;
            // Case 2: Compare whether the two values are the same value by comparing their
            //         string represetantation.
            else if (null != e.NewValue && null != elapsedOriginalValue)
                isValueUnchanged = e.NewValue.ToString().Equals(elapsedOriginalValue.ToString());

            if (isValueUnchanged)
                e.Result = iGEditResult.Default;
        }

        /// <summary>
        /// Any committed cell other than a checkbox marks the data as changed and raises
        /// ValueChanged through IsDirty; ticking a group only selects it.
        /// </summary>
        private void iGridPricingProfile_AfterCommitEdit(object sender, iGAfterCommitEditEventArgs e)
        {
            if (iGridPricingProfile.Cells[e.RowIndex, e.ColIndex].ColKey != COLKEY_CHECKBOX)
                IsDirty = true;
        }


        /// <summary>
        /// Drops any key that CharacterIsValidNumber rejects while a numeric cell of a group or
        /// category row is being typed in; setting Char to '\0' discards the keystroke.
        /// </summary>
        private void iGridPricingProfile_TextBoxFilterChar(object sender, iGTextBoxFilterCharEventArgs e)
        {
            if (iGridPricingProfile.CurCell != null)
            {
                if (iGridPricingProfile.CurRow.Key == ROWKEY_CATEGORY || iGridPricingProfile.CurRow.Key == ROWKEY_GROUP)
                {
                    if (iGridPricingProfile.Cols[e.ColIndex].Key == COLKEY_GROSSMARGIN ||
                        iGridPricingProfile.Cols[e.ColIndex].Key == COLKEY_MARKUP ||
                        iGridPricingProfile.Cols[e.ColIndex].Key == COLKEY_MARKUP_AMOUNT)
                    {
                        if (!CharacterIsValidNumber(e.Char))
                        {
                            e.Char = '\0';
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Makes a click on a row header move the current row to that row.
        /// </summary>
        private void iGridPricingProfile_RowHdrClick(object sender, iGRowHdrClickEventArgs e)
        {
            iGridPricingProfile.CurRow = iGridPricingProfile.Rows[e.RowIndex];
        }

        #endregion

        #region Expand and Collapse buttons
        private void tsbExpandAll_Click(object sender, EventArgs e)
        {
            iGridPricingProfile.Rows.ExpandAll();
        }

        private void tsbCollapseAll_Click(object sender, EventArgs e)
        {
            iGridPricingProfile.Rows.CollapseAll();
        }
        #endregion

        #region Try Save

        /// <summary>
        /// Commits any pending text and clears selections. It then resets every cell's back color
        /// to its row's color, so highlights from an earlier attempt disappear, and runs both
        /// validations. On failure the collected messages are shown and nothing is written back; on
        /// success every row is copied into its Tag object.
        /// </summary>
        private bool TrySave()
        {
            iGridPricingProfile.CommitEditCurCell();
            ClearGridSelections(true, true);

            bool bSuccessfulSave;
            StringBuilder sbErrors = new StringBuilder();

            try
            {
                Cursor.Current = Cursors.WaitCursor;

                // Do validation before trying to save
                foreach (iGCell oCell in iGridPricingProfile.Cells)
                {
                    oCell.BackColor = oCell.Row.CellStyle.BackColor;
                }

                bSuccessfulSave = CheckForBlankValues(sbErrors, iGridPricingProfile.Cols[COLKEY_GROUP]);
                // The uniqueness check comes first in the && so it still runs, and paints its
                // cells, when blanks were already found; both messages end up in one box.
                bSuccessfulSave = CheckForUniqueValues(sbErrors, iGridPricingProfile.Cols[COLKEY_GROUP], ROWKEY_GROUP) && bSuccessfulSave;
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }

            if (!bSuccessfulSave)
            {
                // sbErrors is ready. Pass to error message.
                ZALDETIABox.Show(sbErrors.ToString(), ParentForm.Text, MessageBoxButtons.OK, true);
                return false;
            }

            try
            {
                // Copies every row, title rows included; CopyRowToDataObject returns on those
                // without changing anything.
                Cursor.Current = Cursors.WaitCursor;

                // validation passed - copy all rows to send to backend
                foreach (iGRow oRow in iGridPricingProfile.Rows)
                    CopyRowToDataObject(oRow);
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
            return true;
        }

        #region Copy grid row to data object

        /// <summary>
        /// Reverse of CopyProfilePreferenceToRow. It reads the markup and amount cells as text and
        /// stores them in the row's Tag object, dividing the percentage by 100, so a cell showing
        /// 25 is saved as 0.25. Empty text becomes null. Text is parsed with double.Parse in the
        /// current culture, which throws if it is not a number.
        /// </summary>
        private void CopyRowToDataObject(iGRow oRow)
        {
            string sPercentage = oRow.Cells[COLKEY_MARKUP].Value == null ? null : oRow.Cells[COLKEY_MARKUP].Value.ToString();
            string sAmount = oRow.Cells[COLKEY_MARKUP_AMOUNT].Value == null ? null : oRow.Cells[COLKEY_MARKUP_AMOUNT].Value.ToString();

            switch (oRow.Key)
            {
                case ROWKEY_GROUP:
                    {
                        PricingProfilePreferenceSection oSection = (PricingProfilePreferenceSection)oRow.Tag;

                        // Case of default row.
                        PricingProfilePreference oPreference = FindDefaultPreference(oSection.ProfilePreferences);

                        // The series cell may hold a drop-down item or a bare DiscountCode, and
                        // both resolve to the code; any other value, such as the default group's
                        // label text, gives null.
                        iGDropDownListItem oSelectedItem = oRow.Cells[COLKEY_GROUP].Value as iGDropDownListItem;
                        DiscountCode oDiscountCode = oSelectedItem != null ? oSelectedItem.Value as DiscountCode : oRow.Cells[COLKEY_GROUP].Value as DiscountCode;

                        if (oDiscountCode != null)
                        {
                            oSection.DiscountCodeID = oDiscountCode.ID;
                            oSection.SectionCodeBackendName = oDiscountCode.Name;
                            oSection.SectionCodeDisplayName = oDiscountCode.Description;
                        }
                        else
                        {
                            // Without a series, the section is saved under the default backend
                            // name, and its DiscountCodeID and display name are left as they were.
                            oSection.SectionCodeBackendName = "DEFAULT_PROFILE_CODE";
                        }
                        oPreference.Percentage = string.IsNullOrEmpty(sPercentage) ? default(double?) : double.Parse(sPercentage) / 100;
                        oPreference.Amount = string.IsNullOrEmpty(sAmount) ? default(double?) : double.Parse(sAmount);
                    }
                    break;

                case ROWKEY_CATEGORY:
                    {
                        PricingProfilePreference oPreference = (PricingProfilePreference)oRow.Tag;
                        oPreference.Percentage = string.IsNullOrEmpty(sPercentage) ? default(double?) : double.Parse(sPercentage) / 100;
                        oPreference.Amount = string.IsNullOrEmpty(sAmount) ? default(double?) : double.Parse(sAmount);
                    }
                    break;
                default:
                    return; // the title row is not copied.
            }
        }

        #endregion

        #region User input check method

        /// <summary>
        /// Groups the rows whose key equals rowKey by the displayed text of their cell in Col and
        /// records every text found on more than one row. Each duplicate row's cell is painted
        /// m_oBackColorError, and its text is listed, tab-indented, under two headings appended to
        /// sbErrors. Example: series texts A, B, A on rows 0, 5 and 10 mark rows 0 and 10 and add
        /// one line for A. Returns false if any duplicate was found.
        /// </summary>
        private bool CheckForUniqueValues(StringBuilder sbErrors, iGCol Col, string rowKey)
        {
            // Key: Value of the cell. Value: List of rows where it is found.
            Dictionary<object, List<int>> dictStringToRowIndex
                = new Dictionary<object, List<int>>(iGridPricingProfile.Rows.Count);

            for (int i = 0; i < iGridPricingProfile.Rows.Count; i++)
            {
                if (iGridPricingProfile.Rows[i].Key == rowKey)
                {
                    // Comparison uses the cell text, so two codes with the same description count
                    // as duplicates, and the default group's label takes part as well.
                    object key = Col.Cells[i].Text;

                    if (key != null && key != DBNull.Value)
                    {
                        List<int> Occurences;
                        if (!dictStringToRowIndex.TryGetValue(key, out Occurences))
                        {
                            Occurences = new List<int>(4); // initial capacity 4.
                            dictStringToRowIndex.Add(key, Occurences);
                        }
                        Occurences.Add(i);
                    }
                }
            }

            // String builder.
            StringBuilder sbLines = new StringBuilder();

            foreach (object key in dictStringToRowIndex.Keys)
            {
                if (dictStringToRowIndex[key].Count > 1)
                {
                    sbLines.Append('\t');
                    sbLines.AppendLine(key.ToString());

                    foreach (int index in dictStringToRowIndex[key])
                    {
                        Col.Cells[index].BackColor = m_oBackColorError;
                    }
                }
            }

            if (sbLines.Length != 0)
            {
                // A blank line separates these messages from any already in sbErrors.
                if (sbErrors.Length != 0) sbErrors.AppendLine();

                sbErrors.AppendLine(Strings.ProfileGroupMustHaveUniqueValue);
                sbErrors.AppendLine(Strings.DuplicateValues);
                sbErrors.Append(sbLines.ToString());
                return false;
            }

            return true;
        }

        /// <summary>
        /// Paints red the series cell of every non-default group row that is null, DBNull or empty,
        /// and adds the series message to sbErrors once, however many rows are blank. Returns false
        /// if any blank was found.
        /// </summary>
        private bool CheckForBlankValues(StringBuilder sbErrors, iGCol Col)
        {
            bool bSuccessful = true;

            for (int i = 0; i < iGridPricingProfile.Rows.Count; i++)
            {
                if (iGridPricingProfile.Rows[i].Key == ROWKEY_GROUP)
                {
                    iGCell cell = Col.Cells[i];

                    // Enabled == True is set on a series cell only by CreateDefaultProfileGroup.
                    if (cell.Enabled != iGBool.True) // not default group
                    {
                        if (null == cell.Value || null != cell.Value && cell.Value == DBNull.Value || cell.Value.ToString().Length == 0)
                        {
                            cell.BackColor = Color.Red;

                            if (bSuccessful)
                            {
                                bSuccessful = false;
                                if (sbErrors.Length != 0)
                                    sbErrors.AppendLine();
                                string sColHeader = (string)iGridPricingProfile.Header.Cells[0, Col.Index].Value;
                                sbErrors.AppendLine(Strings.YouMustChooseASeries);
                            }
                        }
                    }
                }
            }

            return bSuccessful;
        }
        #endregion

        #region Handle specific cell edit events

        /// <summary>
        /// When an edit starts with a numeric key press, recalculates the partner column from the
        /// starting text, in the same way iGridPricingProfile_TextBoxTextChanged does for later
        /// keystrokes.
        /// </summary>
        private void iGridPricingProfile_RequestEdit(object sender, iGRequestEditEventArgs e)
        {
            if (iGridPricingProfile.CurCell != null)
            {
                if (iGridPricingProfile.CurRow.Key == ROWKEY_CATEGORY || iGridPricingProfile.CurRow.Key == ROWKEY_GROUP)
                {
                    if (CharacterIsValidNumber(e.KeyChar))
                    {
                        if (iGridPricingProfile.Cols[e.ColIndex].Key == COLKEY_GROSSMARGIN)
                        {
                            UpdateMarkupOrDiscount(e.Text, iGridPricingProfile.CurRow);
                        }
                        else if (iGridPricingProfile.Cols[e.ColIndex].Key == COLKEY_MARKUP)
                        {
                            UpdateMultiplierOrGrossMargin(e.Text, iGridPricingProfile.CurRow);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Accepts control keys such as Backspace, digits, and the current culture's decimal
        /// separator and negative sign; any other character is refused.
        /// </summary>
        private bool CharacterIsValidNumber(char enteredCharacter)
        {
            // check for valid number characters
            // allow control, digit, decimal separator and minus sign
            if (char.IsControl(enteredCharacter) ||
                 char.IsDigit(enteredCharacter) ||
                 Convert.ToChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) == enteredCharacter ||
                 Convert.ToChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NegativeSign) == enteredCharacter)
            {
                return true; // continue.
            }
            return false; // break.
        }


        #endregion

        #region Profile Calcuation

        /// <summary>
        /// Writes the gross margin or multiplier cell from a markup or discount percentage given as
        /// text. With the default markup type, Pricing.MarkupPctToGrossMargin does the conversion.
        /// Otherwise the result starts at 1 and the percentage divided by 100 is subtracted: 25
        /// gives 1 - 0.25 = 0.75. For users who see multipliers, a positive value is first turned
        /// into its complement, so 25 gives 0.25, then 0.75, and the cell shows 0.25.
        /// </summary>
        private void UpdateMultiplierOrGrossMargin(string cellValue, iGRow row)
        {
            // call utility function to calculate markup from gm
            string sMultiplierOrGrossMargin = string.Empty;

            if (m_eMarkupType == MarkupTypes.DEFAULT)
                sMultiplierOrGrossMargin = Pricing.MarkupPctToGrossMargin(cellValue);
            else
            {
                double fMultiplierOrGrossMargin = 1;
                double fCellValue = 0;
                // Text that does not parse leaves the result empty, so the cell is cleared.
                if (double.TryParse(cellValue, out fCellValue))
                {
                    fCellValue = fCellValue / 100;
                    if (m_oUser.MarkupDisplayType == MarkupDisplayTypes.Multiplier && fCellValue > 0)
                        fCellValue = Math.Round(1 - fCellValue, 4);
                    fMultiplierOrGrossMargin -= fCellValue;
                    sMultiplierOrGrossMargin = fMultiplierOrGrossMargin.ToString();
                }
            }

            row.Cells[COLKEY_GROSSMARGIN].Value = sMultiplierOrGrossMargin;
        }

        /// <summary>
        /// Inverse of UpdateMultiplierOrGrossMargin: writes the markup or discount percentage from
        /// a gross margin or multiplier text, and empty input clears the cell. With the default
        /// markup type, Pricing.GrossMarginToMarkupPct does the work. Otherwise the value is
        /// rounded to four places. For the default display type the discount is 1 minus that value,
        /// so 0.75 gives 0.25, shown as 25. For other display types a positive value is used as it
        /// is, so 0.25 gives 25, while zero or less gives 0.
        /// </summary>
        private void UpdateMarkupOrDiscount(string cellValue, iGRow row)
        {
            // call utility function to calculate markup from gm
            string sMarkupOrDiscount = string.Empty;

            if (!string.IsNullOrEmpty(cellValue))
            {
                if (m_eMarkupType == MarkupTypes.DEFAULT)
                    sMarkupOrDiscount = Pricing.GrossMarginToMarkupPct(cellValue);
                else
                {
                    double fMarkupOrDiscount = 0;
                    double fCellValue = 0;
                    if (double.TryParse(cellValue, out fCellValue))
                    {
                        fCellValue = Math.Round(fCellValue, 4);

                        if (m_oUser.MarkupDisplayType == MarkupDisplayTypes.DEFAULT)
                            fMarkupOrDiscount = Math.Round(1 - fCellValue, 4);
                        else if (fCellValue > 0)
                            fMarkupOrDiscount = fCellValue;
                        fMarkupOrDiscount *= 100;
                        sMarkupOrDiscount = fMarkupOrDiscount.ToString();
                    }
                }
            }

            // Only the Pricing call can yield null here, in which case the markup cell is left
            // untouched.
            if (sMarkupOrDiscount != null)
                row.Cells[COLKEY_MARKUP].Value = sMarkupOrDiscount;
        }
        #endregion

        #region Helper method

        // return last child index of the group based upon ParentRowIndex
        private int GetLastChildRow(iGrid Grid, int ParentRowIndex)
        {
            // Scans forward from the group row until it reaches a row at the same or a lower
            // level, which is the next group row, since children sit at level 2. Example: a group
            // at 0, its title at 1, categories at 2 to 4 and the next group at 5: the loop stops
            // at 5 and 4 is returned. For the last group the loop runs off the end and the last
            // row index is returned.
            int iCurLevel = Grid.Rows[ParentRowIndex].Level;
            int iIndex;

            // declare iIndex out of loop scope.
            for (iIndex = ParentRowIndex + 1; Grid.Rows.Count > iIndex; iIndex++)
            {
                // if beyond the group -- where grouped rows have its own level
                if (Grid.Rows[iIndex].Level <= iCurLevel) break;
            }
            return iIndex - 1;
        }

        /// <summary>
        /// Row selection and cell selection are cleared separately; clearing cells also commits the
        /// current edit first, so typed text is not dropped when CurCell is set to null.
        /// </summary>
        private void ClearGridSelections(bool ClearRows, bool ClearCells)
        {
            if (ClearRows)
                iGridPricingProfile.PerformAction(iGActions.ClearRowsSelection);

            if (ClearCells)
            {
                iGridPricingProfile.CommitEditCurCell();
                iGridPricingProfile.CurCell = null;
                iGridPricingProfile.PerformAction(iGActions.ClearCellsSelection);
            }
        }

        /// <summary>
        /// A group row is the default one when its series cell's Enabled is True, which only
        /// CreateDefaultProfileGroup sets.
        /// </summary>
        private bool IsDefaultRow(iGRow row)
        {
            return row.Cells[COLKEY_GROUP].Enabled == iGBool.True;
        }

        #endregion

        #endregion

        #endregion

        #region Need internationalization

        /// <summary>
        /// Returns the first preference with an empty discount code ID, which marks a section's
        /// default preference, or null if there is none or the list is empty.
        /// </summary>
        public PricingProfilePreference FindDefaultPreference(PricingProfilePreferences profilePreferences)
        {
            foreach (PricingProfilePreference oPreference in profilePreferences)
            {
                if (oPreference.PreferenceDiscountCodeID == Guid.Empty) // identifies default
                    return oPreference;
            }
            return null;
        }
        #endregion

        #region Component Designer generated code

        /// <summary>
        /// Designer disposal: the designer's components container is disposed before the base class
        /// releases the control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-built layout: creates the grid and the toolbar with its five buttons, applies
        /// sizes and texts from the resource file, hides the grid's column header and wires every
        /// grid and button event handler used above. The even and odd row colors set here are the
        /// ones InitializeGrid reads for the category row patterns.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(PricingProfileGridControl));
            this.iGridPricingProfile = new iGrid();
            this.toolStripPricingProfile = new ToolStrip();
            this.tsbAdd = new ToolStripButton();
            this.tsbDelete = new ToolStripButton();
            this.tsbCopy = new ToolStripButton();
            this.tsbExpandAll = new ToolStripButton();
            this.tsbCollapseAll = new ToolStripButton();
            ((ISupportInitialize)this.iGridPricingProfile).BeginInit();
            this.toolStripPricingProfile.SuspendLayout();
            this.SuspendLayout();
            // 
            // iGridPricingProfile
            // 
            this.iGridPricingProfile.BackColorEvenRows = Color.White;
            this.iGridPricingProfile.BackColorOddRows = Color.FromArgb(225, 255, 255);
            this.iGridPricingProfile.DefaultCol.AllowGrouping = false;
            resources.ApplyResources(this.iGridPricingProfile, "iGridPricingProfile");
            this.iGridPricingProfile.Header.AllowPress = false;
            this.iGridPricingProfile.Header.HotTrackFlags = iGHdrHotTrackFlags.None;
            this.iGridPricingProfile.Header.Visible = false;
            this.iGridPricingProfile.Name = "iGridPricingProfile";
            this.iGridPricingProfile.RowSelectionInCellMode = iGRowSelectionInCellModeTypes.SingleRow;
            this.iGridPricingProfile.RequestEdit += new iGRequestEditEventHandler(this.iGridPricingProfile_RequestEdit);
            this.iGridPricingProfile.BeforeCommitEdit += new iGBeforeCommitEditEventHandler(this.iGridPricingProfile_BeforeCommitEdit);
            this.iGridPricingProfile.AfterCommitEdit += new iGAfterCommitEditEventHandler(this.iGridPricingProfile_AfterCommitEdit);
            this.iGridPricingProfile.TextBoxTextChanged += new iGTextBoxTextChangedEventHandler(this.iGridPricingProfile_TextBoxTextChanged);
            this.iGridPricingProfile.TextBoxFilterChar += new iGTextBoxFilterCharEventHandler(this.iGridPricingProfile_TextBoxFilterChar);
            this.iGridPricingProfile.CellClick += new iGCellClickEventHandler(this.iGridPricingProfile_CellClick);
            this.iGridPricingProfile.RowHdrClick += new iGRowHdrClickEventHandler(this.iGridPricingProfile_RowHdrClick);
            // 
            // toolStripPricingProfile
            // 
            this.toolStripPricingProfile.GripStyle = ToolStripGripStyle.Hidden;
            this.toolStripPricingProfile.Items.AddRange(new ToolStripItem[] {
                this.tsbAdd,
                this.tsbDelete,
                this.tsbCopy,
                this.tsbExpandAll,
                this.tsbCollapseAll});
            resources.ApplyResources(this.toolStripPricingProfile, "toolStripPricingProfile");
            this.toolStripPricingProfile.Name = "toolStripPricingProfile";
            // 
            // tsbAdd
            // 
            this.tsbAdd.Image = Properties.Resources.XPNew;
            resources.ApplyResources(this.tsbAdd, "tsbAdd");
            this.tsbAdd.Name = "tsbAdd";
            this.tsbAdd.Click += new EventHandler(this.tsbAdd_Click);
            // 
            // tsbDelete
            // 
            resources.ApplyResources(this.tsbDelete, "tsbDelete");
            this.tsbDelete.Image = Properties.Resources.XPDelete;
            this.tsbDelete.Name = "tsbDelete";
            this.tsbDelete.Click += new EventHandler(this.tsbDelete_Click);
            // 
            // tsbCopy
            // 
            resources.ApplyResources(this.tsbCopy, "tsbCopy");
            this.tsbCopy.Image = Properties.Resources.XPCopy;
            this.tsbCopy.Name = "tsbCopy";
            this.tsbCopy.Click += new EventHandler(this.tsbCopy_Click);
            // 
            // tsbExpandAll
            // 
            resources.ApplyResources(this.tsbExpandAll, "tsbExpandAll");
            this.tsbExpandAll.Name = "tsbExpandAll";
            this.tsbExpandAll.Click += new EventHandler(this.tsbExpandAll_Click);
            // 
            // tsbCollapseAll
            // 
            resources.ApplyResources(this.tsbCollapseAll, "tsbCollapseAll");
            this.tsbCollapseAll.Name = "tsbCollapseAll";
            this.tsbCollapseAll.Click += new EventHandler(this.tsbCollapseAll_Click);
            // 
            // PricingProfileGridControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.iGridPricingProfile);
            this.Controls.Add(this.toolStripPricingProfile);
            this.Name = "PricingProfileGridControl";
            ((ISupportInitialize)this.iGridPricingProfile).EndInit();
            this.toolStripPricingProfile.ResumeLayout(false);
            this.toolStripPricingProfile.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
