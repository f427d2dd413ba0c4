/*
 * Shows a grid of price mods and their discounts, one row per mod, grouped by each mod's grouper
 * string through ModGroup objects. The constructor reads the configuration and the user's security
 * rights to decide what may be edited. When the form is editable, it swaps the incoming lists for
 * their Clone results before BuildTable splits them into groups and adds rows. Each row's RowTag
 * links it to its group and mod. Cell validation writes accepted edits into those objects and sets
 * the dirty flags, and the end of each edit redraws the numbers for the whole group. Accept checks
 * negative values against a configured limit, appends discounts that groups created, and returns
 * OK, after which the caller reads PriceMods, Discounts and the Updated flags.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace ZALDETIA.PriceMods
{
    /// <summary>
    /// Form that displays grouped price mods and discounts.
    /// </summary>
    public class FormGroupedMods : Form
    {
        /// <summary>
        /// Wraps the two ArrayLists in clsNameValueVisibleList instances and hands everything to
        /// the main constructor, so both entry points share one setup path.
        /// </summary>
        public FormGroupedMods( ArrayList PriceMods, ArrayList Discounts,
            double ListPrice, clsUser User, clsApplicationConfiguration AppConfig, bool ViewOnly )
            : this( new clsNameValueVisibleList( PriceMods ), new clsNameValueVisibleList( Discounts ),
                ListPrice, User, AppConfig, ViewOnly )
        {

        }

        /// <summary>
        /// Everything after InitializeComponent depends on the controls it creates. Permission
        /// flags must be final before BuildTable runs, because AddRow and DisplayNumbers read them
        /// to set each cell's ReadOnly state.
        /// </summary>
        public FormGroupedMods( clsNameValueVisibleList PriceMods, clsNameValueVisibleList Discounts,
            double ListPrice, clsUser User, clsApplicationConfiguration AppConfig, bool ViewOnly )
        {
            // Must run first: gridMods, the buttons and the label are created here, and the event
            // subscriptions and visibility changes below would dereference null without it.
            this.InitializeComponent();

            // The help provider ties the form's help button and F1 to one topic in a compiled help
            // file named by the constants at the end of the class.
            this.hpHelpProvider = new HelpProvider();

            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC );
            this.hpHelpProvider.SetHelpNavigator( this, HelpNavigator.Topic );
            this.hpHelpProvider.SetShowHelp(this, true);

            // Grid handlers are attached here rather than by the designer, so the grid does
            // nothing custom until this constructor has run.
            this.gridMods.SortCompare += this.gridMods_SortCompare;
            this.gridMods.CellValidating += this.gridMods_CellValidating;
            this.gridMods.CellEndEdit += this.gridMods_CellEndEdit;
            this.gridMods.CellBeginEdit += this.gridMods_CellBeginEdit;

            // Every right starts denied. If AppConfig and User are both null, the form ends up
            // view-only with Accept hidden.
            this.m_ViewAll = false;
            this.m_fMaxDealerCustomPricingNegativeValue = 0;
            this.m_CanEditDealerDiscounts = false;
            this.m_CanEditPriceMods = false;
            this.m_PriceModsDirty = false;
            this.m_DiscountsDirty = false;

            bool ShowGrouper = false;

            // The configuration only opens the possibility of editing price mods. When a User is
            // given, that user must also hold the matching right, as the next block requires.
            if( AppConfig != null )
            {
                this.m_fMaxDealerCustomPricingNegativeValue = AppConfig.MaxDealerCustomPricingNegativeValue;
                this.m_CanEditPriceMods = AppConfig.EditCustomPriceMods;
                ShowGrouper = AppConfig.GroupedDiscountFormShowsGrouper;
            }
            if( User != null )
            {
                this.m_ViewAll = User.ValidateSecurity( "viewallmodifiers" );
                this.m_CanEditPriceMods = m_CanEditPriceMods && User.ValidateSecurity( "EditCustomPriceMods" );
                // Dealer discount editing follows from price-mod editing or from its own right.
                // For example, config allows custom mods but the user lacks EditCustomPriceMods
                // and holds EditDealerDiscounts: price mods become read-only while discount and
                // dealer cells stay editable.
                this.m_CanEditDealerDiscounts = m_CanEditPriceMods || User.ValidateSecurity( "EditDealerDiscounts" );
                this.m_bLockListPrice = User.ValidateSecurity( "LockListPrice" );
                this.m_bPreventAddRemovePriceMods = User.ValidateSecurity( "PreventAddRemovePriceMods" );
                this.m_bPreventAddRemoveDiscounts = User.ValidateSecurity( "PreventAddRemoveDiscounts" );
            }
            // ViewOnly is applied after the security checks so it wins over any right granted
            // above.
            if( ViewOnly )
            {
                // Deny edit privileges when over-riding edit privileges
                this.m_CanEditDealerDiscounts = false;
                this.m_CanEditPriceMods = false;
            }

            // The Accept, Add and Remove click handlers are attached only on this path, so in
            // view-only mode those buttons have no handlers at all. Add and Remove are shown
            // unless the user is barred from adding or removing price mods.
            if( m_CanEditPriceMods || m_CanEditDealerDiscounts )
            {
                this.btnAdd.Visible = !this.m_bPreventAddRemovePriceMods;
                this.btnRemove.Visible = !this.m_bPreventAddRemovePriceMods;
                this.btnAccept.Click += this.btnAccept_Click;
                this.btnAdd.Click += this.btnAdd_Click;
                this.btnRemove.Click += this.btnRemove_Click;

                // This dialog is delayed-saving to allow the user to cancel.
                // Therefore it needs to store and give back a list of price
                // mods and discounts that are different from the ones given
                // to it. Thus, we clone the objects we are given.
                PriceMods = (clsNameValueVisibleList)PriceMods.Clone();
                Discounts = (clsNameValueVisibleList)Discounts.Clone();
            }
            else
            {
                // Read-only mode turns Cancel into a Close button and hides Accept, because there
                // is nothing to save.
                this.btnCancel.Text = PriceModsDiscountsResources.Strings.CloseButton;
                this.btnAccept.Visible = false;
            }

            // The grouper column is shown only when the configuration asks for it; the grouper
            // value is filled in either way.
            this.gridMods.Columns[COL_GROUPER].Visible = ShowGrouper;

            // The fields keep the lists as they stand here, so when the form is editable the
            // public PriceMods and Discounts properties return the cloned lists.
            this.m_PriceMods = PriceMods;
            this.m_Discounts = Discounts;

            // BuildTable needs m_PriceMods, m_Discounts, m_ViewAll and the edit flags set above,
            // so it must be the last step.
            this.BuildTable();
        }

        /// <summary>
        /// Gets whether the form saved changes to the price mods (user clicked Accept).
        /// </summary>
        /// <remarks>
        /// One mod may either be a new entry or a modification and/or deletion of an existing one,
        /// yet outside entities this form cannot tell if there are only existing entries. This
        /// property may not be entirely accurate in this case. The outside entity can do its own
        /// comparison for accuracy.
        /// </remarks>
        public bool UpdatedPriceMods { get { return this.m_PriceModsDirty; } }

        /// <summary>
        /// Gets whether the form saved changes to the discounts (user clicked Accept).
        /// </summary>
        /// <remarks>
        /// One discount may either be a new entry or a modification and/or deletion of an existing one,
        /// yet outside entities this form cannot tell if there are only existing entries. This
        /// property may not be entirely accurate in this case. The outside entity can do its own
        /// comparison for accuracy.
        /// </remarks>
        public bool UpdatedDiscounts { get { return this.m_DiscountsDirty; } }

        /// <summary>
        /// Gets the list of non-discount price mods.
        /// </summary>
        public clsNameValueVisibleList PriceMods { get { return this.m_PriceMods; } }

        /// <summary>
        /// Gets the list of discounts.
        /// </summary>
        public clsNameValueVisibleList Discounts { get { return this.m_Discounts; } }


        #region Grid Event Handlers


        /// <summary>
        /// Before the name cell opens for editing, its shown display name is replaced with
        /// ModNameStandard's form of it. The user therefore edits that form, and ValidateName later
        /// turns it back into a custom name.
        /// </summary>
        private void gridMods_CellBeginEdit( object sender, DataGridViewCellCancelEventArgs e )
        {
            if( e.ColumnIndex != COL_NAME )
            {
                return;
            }

            DataGridViewRow row = this.gridMods.Rows[e.RowIndex];
            DataGridViewCell cell = row.Cells[e.ColumnIndex];
            RowTag tag = (RowTag)row.Tag;

            cell.Value = Pricing.ModNameStandard( cell.Value.ToString() );
        }

        /// <summary>
        /// Called when a cell's contents are to be validated.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void gridMods_CellValidating( object sender, DataGridViewCellValidatingEventArgs e )
        {
            // Runs before a cell edit commits. It parses the typed text and writes the result
            // straight into the row's mod or group. Cancelling the event keeps the editor open
            // until the input is valid or the user presses Escape.
            DataGridViewRow row = this.gridMods.Rows[e.RowIndex];
            DataGridViewCell cell = row.Cells[e.ColumnIndex];

            // Read-only cells cannot have been edited, so there is nothing to check.
            if( cell.ReadOnly )
            {
                return;
            }

            // Comparing the formatted text avoids marking the lists dirty when the user leaves a
            // cell without changing it.
            if( object.Equals( cell.FormattedValue, e.FormattedValue ) )
            {
                // Empty edit.
                return;
            }

            // The validators return null for valid input and a message otherwise, so null is what
            // lets the edit through at the end.
            string errMessage = string.Empty;

            RowTag tag = (RowTag)row.Tag;
            double NewVal;

            switch( e.ColumnIndex )
            {
            case COL_NAME:
                string ValidName;
                errMessage = this.ValidateName( e.FormattedValue.ToString(), out ValidName );
                if( errMessage == null )
                {
                    // A group without a real price mod is shown through a placeholder mod that
                    // mirrors its first discount. A rename must therefore reach that discount,
                    // which makes the discount list dirty instead of the price-mod list.
                    if( tag.Group.HasNoPriceMod )
                    {
                        // If there is no price mod, then we made the change in the discount too, and only change the name.
                        tag.Group.Discounts[0].Name = ValidName;
                        this.m_DiscountsDirty = true;
                    }
                    else
                    {
                        this.m_PriceModsDirty = true;
                    }

                    tag.Mod.Name = ValidName;
                }
                break;

            // List price feeds the group's discount and dealer figures, so a change here dirties
            // both lists.
            case COL_LIST:
                errMessage = this.ValidatePrice( e.FormattedValue.ToString(), out NewVal );
                if( errMessage == null )
                {
                    // No group members are updated until user saves.
                    // Even dialog members, in case user cancels.
                    tag.Group.SetListPrice( tag.Mod, NewVal );
                    this.m_DiscountsDirty = true;
                    this.m_PriceModsDirty = true;
                }
                break;

            case COL_DISCAMT:
                errMessage = this.ValidatePrice( e.FormattedValue.ToString(), out NewVal );
                if( errMessage == null )
                {
                    // If adding or removing discounts is barred and the form has no discounts,
                    // only zero is accepted. Any other value is dropped without an error: nothing
                    // is stored, no flag is set, and CellEndEdit then redraws the old number. For
                    // example, with that flag set and an empty discount list, typing 5 reverts,
                    // while typing 0 is kept.
                    if( !this.m_bPreventAddRemoveDiscounts || NewVal == 0 || this.Discounts.Count != 0 )
                    {
                        // The override row has no group; its discount amount lives directly in the
                        // override mod's ValueD.
                        if( tag.IsOverrideRow )
                        {
                            tag.Mod.ValueD = NewVal;
                        }
                        else
                        {
                            // No group members are updated until user saves.
                            // Even dialog members, in case user cancels.
                            tag.Group.SetDiscountAmount( tag.Mod, NewVal );
                        }
                        this.m_DiscountsDirty = true;
                    }
                }
                break;

            case COL_DEALER:
                errMessage = this.ValidatePrice( e.FormattedValue.ToString(), out NewVal );
                if( errMessage == null )
                {
                    // No group members are updated until user saves.
                    // Even dialog members, in case user cancels.
                    tag.Group.SetDealerAmount( tag.Mod, NewVal );
                    this.m_DiscountsDirty = true;
                }
                break;

            // ValidatePercent returns a fraction, so 15% arrives here as 0.15.
            case COL_DISCPCT:
                errMessage = this.ValidatePercent( e.FormattedValue.ToString(), out NewVal );
                if( errMessage == null )
                {
                    if( !this.m_bPreventAddRemoveDiscounts || NewVal == 0 || this.Discounts.Count != 0 )
                    {
                        if( tag.IsOverrideRow )
                        {
                            // For the override row, the percent is turned into an amount against
                            // the total of all price mods. For example, 10% entered with a total
                            // of 2000 gives 0.10 times 2000, which stores 200.
                            tag.Mod.ValueD = NewVal * this.m_PriceMods.TotalAmount;
                        }
                        else
                        {
                            // No group members are updated until user saves.
                            // Even dialog members, in case user cancels.
                            tag.Group.DiscountPercent = NewVal;
                        }
                        this.m_DiscountsDirty = true;
                    }
                }
                break;
            }


            // Showing the message and setting Cancel keeps the user in the cell with the bad text
            // still in the editor.
            if( errMessage != null )
            {
                MessageBox.Show( this, errMessage, this.Text );
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Standardizes the typed name, rejects blank names and names starting with the reserved
        /// override prefix, and returns the custom form of the name in ValidName. It returns null
        /// on success and leaves ValidName null on failure.
        /// </summary>
        private string ValidateName( string NewName, out string ValidName )
        {
            ValidName = null;
            NewName = Pricing.ModNameStandard( NewName );
            if( NewName.Length == 0 )
            {
                return "The name may not be blank.";
            }
            if( NewName.StartsWith( "Overridden Discount" ) )
            {
                return "The name may not begin with Overridden Discount.";
            }

            ValidName = Pricing.ModNameCustom( NewName );
            return null;
        }

        /// <summary>
        /// Blank text is an error for prices, unlike percents. Parsing with NumberStyles.Currency
        /// uses the current culture, so symbols, group separators and parentheses are accepted: in
        /// en-US, "$1,250.00" gives 1250 and "(5)" gives -5.
        /// </summary>
        private string ValidatePrice( string NewPrice, out double ValidPrice )
        {
            ValidPrice = 0.0;

            NewPrice = NewPrice.Trim();
            if( NewPrice.Length == 0 )
            {
                return "The price may not be blank.";
            }

            try
            {
                ValidPrice = Double.Parse( NewPrice, NumberStyles.Currency );
            }
            catch
            {
                return "That is not a valid price. Enter a number.";
            }
            return null;
        }

        /// <summary>
        /// Strips every percent sign and treats blank text as zero. It parses with
        /// NumberStyles.Float, which allows a sign, a decimal point and an exponent but no group
        /// separators, then divides by 100: "12.5%" becomes 0.125.
        /// </summary>
        private string ValidatePercent( string NewPct, out double ValidPct )
        {
            ValidPct = 0.0;

            NewPct = NewPct.Replace( "%", "" ).Trim();
            if( NewPct.Length == 0 )
            {
                NewPct = "0";
            }

            try
            {
                ValidPct = Double.Parse( NewPct, NumberStyles.Float );
                ValidPct /= 100.0;
            }
            catch
            {
                return "That is not a valid percentage. Enter a number.";
            }


            return null;
        }

        /// <summary>
        /// Called after a cell has successfully been edited.
        /// </summary>
        private void gridMods_CellEndEdit( object sender, DataGridViewCellEventArgs e )
        {
            // Runs after a cell edit ends, whether it was accepted or abandoned. It rewrites the
            // cells from the stored objects, so the grid always shows what was actually kept.
            DataGridViewRow row = this.gridMods.Rows[e.RowIndex];
            DataGridViewCell cell = row.Cells[e.ColumnIndex];

            RowTag tag = (RowTag)row.Tag;
            switch( e.ColumnIndex )
            {
            case COL_NAME:

                // The name may have been standardized, and we want it to display as
                // it is stored rather than what the user typed.
                cell.Value = tag.Mod.Name;
                break;

            // All four numeric columns share one group calculation, so any of them can change the
            // other figures in the same group.
            case COL_LIST:
            case COL_DISCAMT:
            case COL_DEALER:
            case COL_DISCPCT:

                // There are cases when exactly enough records were entered to cause percentages to be wrong.
                // The easiest, and perhaps only, way to detect this is to simply have every row do
                // a recalculation when one cell has finished editing.

                foreach( DataGridViewRow orow in this.gridMods.Rows )
                {
                    RowTag otag = (RowTag)orow.Tag;
                    // Rows are matched by ModGroup reference. When the override row was edited,
                    // its Group is null, and only the override row also has a null Group, so it is
                    // redrawn alone.
                    if( otag.Group == tag.Group )
                    {
                        this.DisplayNumbers( orow, otag );
                    }
                }
                break;
            }
        }

        /// <summary>
        /// Called when a cell value is to be compared to another for sorting.
        /// </summary>
        private void gridMods_SortCompare( object sender, DataGridViewSortCompareEventArgs e )
        {
            // The override row ranks ahead of every other row in the comparison, so the single
            // global discount keeps its place apart from the group rows.
            RowTag t1 = (RowTag)this.gridMods.Rows[e.RowIndex1].Tag;
            RowTag t2 = (RowTag)this.gridMods.Rows[e.RowIndex2].Tag;

            if( t1.IsOverrideRow )
            {
                e.SortResult = -1;
                e.Handled = true;
                return;
            }
            if( t2.IsOverrideRow )
            {
                e.SortResult = 1;
                e.Handled = true;
                return;
            }

            double d1, d2;

            // Numeric columns compare the underlying doubles, because their cells hold formatted
            // currency and percent text that would sort badly as strings. For example, "$1,000.00"
            // would sort before "$200.00" as text. Other columns fall back to the grid's default
            // comparison.
            switch( e.Column.Index )
            {
            case COL_LIST:
                d1 = t1.Mod.ValueD;
                d2 = t2.Mod.ValueD;

                e.SortResult = d1.CompareTo( d2 );
                e.Handled = true;
                break;

            case COL_DISCPCT:
                d1 = t1.Group.DiscountPercent;
                d2 = t2.Group.DiscountPercent;

                e.SortResult = d1.CompareTo( d2 );
                e.Handled = true;
                break;

            case COL_DISCAMT:

                d1 = t1.Group.GetDiscountAmount( t1.Mod );
                d2 = t2.Group.GetDiscountAmount( t2.Mod );

                e.SortResult = d1.CompareTo( d2 );
                e.Handled = true;
                break;

            case COL_DEALER:
                d1 = t1.Group.GetDealerPrice( t1.Mod );
                d2 = t2.Group.GetDealerPrice( t2.Mod );

                e.SortResult = d1.CompareTo( d2 );
                e.Handled = true;
                break;

            default:
                e.Handled = false;
                break;
            }
        }

        #endregion

        #region Button Event Handlers

        /// <summary>
        /// Removes the row of the selected cell, provided it is a custom mod and not the override
        /// row, then updates the dirty flags, the lists and the group map.
        /// </summary>
        private void btnRemove_Click( object sender, EventArgs e )
        {
            if( (this.gridMods.SelectedCells.Count) == 0 )
            {
                MessageBox.Show( this, PriceModsDiscountsResources.Strings.SelectACellInTheRowThatYouWishToRemove, this.Text );
                return;
            }

            // The grid's MultiSelect is off, so the first selected cell identifies the only
            // selected row.
            DataGridViewRow row = gridMods.Rows[this.gridMods.SelectedCells[0].RowIndex];
            RowTag tag = (RowTag)row.Tag;

            if( tag.IsOverrideRow )
            {
                MessageBox.Show( this, PriceModsDiscountsResources.Strings.YouMayNotRemoveTheOverrideDiscount, this.Text );
                return;
            }

            if( !tag.Mod.Custom )
            {
                MessageBox.Show( this, PriceModsDiscountsResources.Strings.YouMayOnlyRemoveCustomRows, this.Text );
                return;
            }

            ModGroup group = tag.Group;

            // If there is at least one non-discount price mod, then we have to mark it as dirty.
            if( !group.HasNoPriceMod )
            {
                // A group with real price mods loses one, so the price-mod list changes.
                this.m_PriceModsDirty = true;
            }

            // If this "price mod" controls a discount at all, then there is a discount that is dirty too.
            if( group.Discounts != null && group.Discounts.Count > 0 )
            {
                // The group's discounts belong to a mod that is going away, so the discount list
                // is marked as changed as well.
                this.m_DiscountsDirty = true;
            }

            // The grid row and the mod are removed first. The group is then either dropped,
            // together with its discounts matched by grouper, or just loses this one mod.
            this.gridMods.Rows.Remove( row );
            this.m_PriceMods.Remove( tag.Mod );

            // If this is the last mod in the group, remove the group.
            if( group.PriceMods.Count < 2 )
            {
                this.m_Groups.Remove( group.Grouper );
                this.m_Discounts.RemoveGroup( group.Grouper );
            }
            else
            {
                tag.Group.RemovePriceMod( tag.Mod );
            }
        }

        /// <summary>
        /// Creates a zero-valued custom mod in a new group named "Custom", or "CustomN" with the
        /// first N that is free. For example, if Custom and Custom1 exist, the new group is
        /// Custom2.
        /// </summary>
        private void btnAdd_Click( object sender, EventArgs e )
        {
            int nextID = 0;
            string NewGroup = "Custom";
            while( this.m_Groups.ContainsKey( NewGroup ) )
            {
                NewGroup = "Custom" + (++nextID).ToString();
            }

            clsNameValueVisible NewPriceMod = new clsNameValueVisible();
            NewPriceMod.Name = Pricing.ModNameCustom( "Adjustment" );
            NewPriceMod.ValueD = 0;
            NewPriceMod.Custom = true;
            NewPriceMod.Visible = true;
            // The new mod is marked custom, visible and Replace-type. Its grouper must match the
            // dictionary key so BuildTable-style lookups find its group.
            NewPriceMod.ModOverrideType = PriceModOverrideType.Replace;
            NewPriceMod.Grouper = NewGroup;

            ModGroup newGroup;
            // With price-mod rights, the new entry becomes a real price mod. Otherwise it becomes
            // a discount in a group with no price-mod list, so the row shows through that group's
            // placeholder.
            if( this.m_CanEditPriceMods )
            {
                // New mod group need to hold a non-discount price mod.
                var modList = new clsNameValueVisibleList( 1 );
                modList.Add( NewPriceMod );
                this.m_PriceMods.Add( NewPriceMod );

                newGroup = new ModGroup( NewGroup, modList, null );
            }
            else
            {
                // New mod group needs to hold a discount.
                var modList = new clsNameValueVisibleList( 1 );
                modList.Add( NewPriceMod );
                this.m_Discounts.Add( NewPriceMod );

                newGroup = new ModGroup( NewGroup, null, modList );
            }
            this.m_Groups.Add( NewGroup, newGroup );

            // The row is added for the group's first PriceMods entry, the same entry BuildTable
            // uses for groups with only discounts. Selecting its name cell and focusing the grid
            // lets the user type the name at once.
            int nRow = this.AddRow( newGroup, newGroup.PriceMods[0] );
            this.gridMods.Rows[nRow].Cells[COL_NAME].Selected = true;
            this.gridMods.Focus();
        }

        /// <summary>
        /// Validates custom and override rows, adds the discounts that groups created, then sets
        /// DialogResult to OK. This closes the modal dialog, and the caller then reads the lists
        /// and flags.
        /// </summary>
        private void btnAccept_Click( object sender, EventArgs e )
        {
            // Make sure all rows are valid, i.e. have a positive non-zero value if it's custom or override.
            foreach( DataGridViewRow row in this.gridMods.Rows )
            {
                RowTag tag = (RowTag)row.Tag;
                if( tag.IsOverrideRow )
                {
                    continue;
                }
                // Only custom or overridden mods are checked against the negative limit. The
                // override row and standard mods are never rejected here.
                if( tag.Mod.Custom || tag.Mod.Override )
                {
                    // A value is rejected only when it is negative and below the configured limit.
                    // With a limit of -100, -150 is rejected and -50 passes; with the default
                    // limit of 0, any negative value is rejected.
                    if( tag.Mod.ValueD < 0 && tag.Mod.ValueD < this.m_fMaxDealerCustomPricingNegativeValue )
                    {
                        MessageBox.Show( this, PriceModsDiscountsResources.Strings.PleaseEnterAValidNumber + this.m_fMaxDealerCustomPricingNegativeValue.ToString() + ") for price modifier " + tag.Mod.Name + ".", this.Text );
                        return;
                    }
                }
            }

            // Add any new mods that were created we need it's discount to be added
            if( !this.m_bPreventAddRemoveDiscounts )
            {
                // Discounts that a group created during editing exist only inside that group until
                // this point. They are appended to m_Discounts only when adding discounts is
                // allowed.
                foreach( ModGroup Mod in this.m_Groups.Values )
                {
                    if( Mod.CreatedDiscount )
                    {
                        m_Discounts.Add( Mod.Discounts[0] );
                    }
                }
            }

            this.DialogResult = DialogResult.OK;
        }

        #endregion

        #region Private Class RowTag


        /// <summary>
        /// Stored in each grid row's Tag to link the row back to its ModGroup and the mod it shows.
        /// The override row has no group, so code must check IsOverrideRow before reading Group.
        /// </summary>
        private class RowTag
        {
            public RowTag( ModGroup Group, clsNameValueVisible PriceMod )
            {
                this.Group = Group;
                this.Mod = PriceMod;
                this.IsOverrideRow = false;
            }
            /// <summary>
            /// Builds the tag for the single global override discount, which belongs to no group.
            /// </summary>
            public RowTag( clsNameValueVisible OverrideDiscount )
            {
                this.Mod = OverrideDiscount;
                this.Group = null;
                this.IsOverrideRow = true;
            }

            public ModGroup Group;
            public clsNameValueVisible Mod;
            public bool IsOverrideRow;
        }


        #endregion

        #region Private Methods


        /// <summary>
        /// Build the contents of the mods/discounts table. Should only be done once.
        /// </summary>
        /// <remarks>
        /// Use sorting to change the display after this has been called.
        /// </remarks>
        private void BuildTable()
        {
            // Clears the grid, splits the lists into groups, then adds rows in a fixed order. The
            // override row comes first, then one row per shown price mod, then one row per group
            // that has only discounts.
            this.gridMods.Rows.Clear();

            clsNameValueVisible OverrideDiscount;
            // Without the viewallmodifiers right, hidden discounts are left out before grouping,
            // so they neither get rows nor count in group figures.
            clsNameValueVisibleList visibleDiscounts = this.m_ViewAll ? this.m_Discounts : this.m_Discounts.SubsetVisible( true );
            // Split builds the grouper-keyed map and separates out the override discount, if there
            // is one. Its presence then changes how every other row is locked and colored.
            this.m_Groups = ModGroup.Split( this.m_PriceMods, visibleDiscounts, out OverrideDiscount );
            this.m_HasOverrideDiscount = (OverrideDiscount != null);

            // The override row shows only amounts. Its discount amount is the one cell that may be
            // editable, and DisplayNumbers decides the percent cell.
            if( this.m_HasOverrideDiscount )
            {
                int nRow = this.gridMods.Rows.Add();
                DataGridViewRow dRow = this.gridMods.Rows[nRow];
                RowTag tag = new RowTag( OverrideDiscount );
                dRow.Tag = tag;
                dRow.Cells[COL_GROUPER].ReadOnly = true;
                dRow.Cells[COL_NAME].ReadOnly = true;
                dRow.Cells[COL_LIST].ReadOnly = true;
                dRow.Cells[COL_DISCAMT].ReadOnly = !m_CanEditDealerDiscounts;
                dRow.Cells[COL_DEALER].ReadOnly = true;

                dRow.Cells[COL_GROUPER].Value = string.Empty;
                dRow.Cells[COL_NAME].Value = "Override Discount";
                this.DisplayNumbers( dRow, tag );
            }
            this.lblGlobalChange.Visible = this.m_HasOverrideDiscount;

            // grouper, name, list, disc %, disc amt, dealer amt
            IEnumerable<clsNameValueVisible> visibleMods = this.m_ViewAll ? this.m_PriceMods : this.m_PriceMods.SubsetVisible( true );
            // Rows follow the order of the price-mod list. A null grouper is replaced by an empty
            // string, because a Dictionary indexer throws on a null key.
            foreach( clsNameValueVisible pm in visibleMods )
            {
                if( pm.Grouper == null )
                {
                    pm.Grouper = string.Empty;
                }
                AddRow( this.m_Groups[pm.Grouper], pm );
            }

            // modgroups with no price mods
            foreach( ModGroup group in this.m_Groups.Values )
            {
                // Groups that hold only discounts would get no row from the loop above, so each is
                // shown through its first PriceMods entry.
                if( group.HasNoPriceMod )
                {
                    AddRow( group, group.PriceMods[0] );
                }
            }
        }

        /// <summary>
        /// Add one row, which represents one price mod, to the table.
        /// </summary>
        /// <param name="group">The group of discount and associated mod (or previously created blank mod).</param>
        /// <param name="pmod">The one mod represented by this row.</param>
        private int AddRow( ModGroup group, clsNameValueVisible pmod )
        {
            // Adds one row, sets each cell's ReadOnly state from the form's rights and the group's
            // shape, fills in the numbers and name, and returns the new row's index.
            if( group.HasNoPriceMod )
            {
                // For a group with only discounts, the placeholder takes the discount's display
                // name and custom flag, so the name rules below and Remove's custom check see the
                // discount's values.
                pmod.Name = group.Discounts[0].DisplayName;
                pmod.Custom = group.Discounts[0].Custom;
            };
            int nRow = this.gridMods.Rows.Add();
            DataGridViewRow dRow = this.gridMods.Rows[nRow];
            RowTag tag = new RowTag( group, pmod );
            dRow.Tag = tag;
            dRow.Cells[COL_GROUPER].ReadOnly = true;
            dRow.Cells[COL_GROUPER].Value = group.Grouper;
            dRow.Cells[COL_DISCAMT].ReadOnly = !m_CanEditDealerDiscounts;
            dRow.Cells[COL_DEALER].ReadOnly = !m_CanEditDealerDiscounts;

            // List price is editable only with price-mod rights, a real price mod behind the row,
            // and no list-price lock.
            dRow.Cells[COL_LIST].ReadOnly = !this.m_CanEditPriceMods || group.HasNoPriceMod || m_bLockListPrice;

            this.DisplayNumbers( dRow, tag );

            if( group.HasNoPriceMod )
            {
                clsNameValueVisible ddisc = group.Discounts[0];
                // A name is editable only for custom entries, under the right that matches what
                // the row really stands for: the discount right for groups with only discounts,
                // the price-mod right otherwise.
                dRow.Cells[COL_NAME].ReadOnly = !m_CanEditDealerDiscounts || !ddisc.Custom;
                dRow.Cells[COL_NAME].Value = ddisc.DisplayName;
            }
            else
            {
                dRow.Cells[COL_NAME].ReadOnly = !this.m_CanEditPriceMods || !pmod.Custom;
                dRow.Cells[COL_NAME].Value = pmod.DisplayName;
            }

            // With an override discount present, every per-row discount column is grayed out and
            // locked. This runs after DisplayNumbers so it wins for the amount and dealer cells.
            if( this.m_HasOverrideDiscount )
            {
                dRow.Cells[COL_DISCPCT].Style.ForeColor = SystemColors.GrayText;
                dRow.Cells[COL_DISCAMT].Style.ForeColor = SystemColors.GrayText;
                dRow.Cells[COL_DEALER].Style.ForeColor = SystemColors.GrayText;
                dRow.Cells[COL_DISCPCT].ReadOnly = true;
                dRow.Cells[COL_DISCAMT].ReadOnly = true;
                dRow.Cells[COL_DEALER].ReadOnly = true;
            }

            return nRow;
        }

        /// <summary>
        /// Fills the numeric cells from the stored objects and also sets whether the percent cell
        /// may be edited. It is rerun after each numeric edit, so these ReadOnly states can change
        /// while the form is open.
        /// </summary>
        private void DisplayNumbers( DataGridViewRow row, RowTag tag )
        {
            if( tag.IsOverrideRow )
            {
                double TotalAmount = this.m_PriceMods.TotalAmount;
                row.Cells[COL_LIST].Value = string.Empty;
                row.Cells[COL_DEALER].Value = string.Empty;
                row.Cells[COL_DISCAMT].Value = tag.Mod.ValueD.ToString( PRICE_FORMAT );
                if( TotalAmount == 0 )
                {
                    row.Cells[COL_DISCPCT].ReadOnly = true;
                    row.Cells[COL_DISCPCT].Value = string.Empty;
                }
                else
                {
                    // The override percent is the amount over the total of all price mods, rounded
                    // to four places of the fraction. For example, 123.4567 over 1000 gives
                    // 0.1234567, which rounds to 0.1235 and shows as 12.35% in en-US.
                    double Pct = (tag.Mod.ValueD / TotalAmount);
                    Pct = Math.Round( Pct, PCT_ROUND );
                    row.Cells[COL_DISCPCT].Value = Pct.ToString( PCT_FORMAT );
                    row.Cells[COL_DISCPCT].ReadOnly = !m_CanEditDealerDiscounts;
                }
            }
            else
            {
                row.Cells[COL_LIST].Value = tag.Mod.ValueD.ToString( PRICE_FORMAT );
                row.Cells[COL_DISCAMT].Value = tag.Group.GetDiscountAmount( tag.Mod ).ToString( PRICE_FORMAT );
                row.Cells[COL_DEALER].Value = tag.Group.GetDealerPrice( tag.Mod ).ToString( PRICE_FORMAT );
                // A zero list price leaves the percent undefined, so the cell is blanked and
                // locked instead of showing a division result.
                if( tag.Group.ListPrice == 0 )
                {
                    row.Cells[COL_DISCPCT].ReadOnly = true;
                    row.Cells[COL_DISCPCT].Value = string.Empty;
                }
                else
                {
                    double Pct = Math.Round( tag.Group.DiscountPercent, PCT_ROUND );
                    row.Cells[COL_DISCPCT].Value = Pct.ToString( PCT_FORMAT );
                    row.Cells[COL_DISCPCT].ReadOnly = !m_CanEditDealerDiscounts || this.m_HasOverrideDiscount;
                }
            }
        }


        #endregion

        #region Windows Forms Designer Generated

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Only the designer's component container is disposed here. The help provider created
            // in the constructor is not added to it.
            if( disposing )
            {
                if( this.components != null )
                {
                    this.components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( FormGroupedMods ) );
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.gridMods = new System.Windows.Forms.DataGridView();
            this.colGrouper = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colPriceModName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colListPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDiscountPercent = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDiscountAmount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDealerPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnRemove = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.lblGlobalChange = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.gridMods)).BeginInit();
            this.SuspendLayout();
            // 
            // btnAccept
            // 
            resources.ApplyResources( this.btnAccept, "btnAccept" );
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            resources.ApplyResources( this.btnCancel, "btnCancel" );
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // gridMods
            // 
            this.gridMods.AllowUserToAddRows = false;
            this.gridMods.AllowUserToDeleteRows = false;
            resources.ApplyResources( this.gridMods, "gridMods" );
            this.gridMods.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.gridMods.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.gridMods.Columns.AddRange( new System.Windows.Forms.DataGridViewColumn[] {
            this.colGrouper,
            this.colPriceModName,
            this.colListPrice,
            this.colDiscountPercent,
            this.colDiscountAmount,
            this.colDealerPrice} );
            this.gridMods.MultiSelect = false;
            this.gridMods.Name = "gridMods";
            this.gridMods.RowHeadersVisible = false;
            // 
            // colGrouper
            // 
            resources.ApplyResources( this.colGrouper, "colGrouper" );
            this.colGrouper.MaxInputLength = 50;
            this.colGrouper.Name = "colGrouper";
            this.colGrouper.ReadOnly = true;
            // 
            // colPriceModName
            // 
            this.colPriceModName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources( this.colPriceModName, "colPriceModName" );
            this.colPriceModName.MaxInputLength = 90;
            this.colPriceModName.Name = "colPriceModName";
            this.colPriceModName.ReadOnly = true;
            // 
            // colListPrice
            // 
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.colListPrice.DefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources( this.colListPrice, "colListPrice" );
            this.colListPrice.Name = "colListPrice";
            this.colListPrice.ReadOnly = true;
            // 
            // colDiscountPercent
            // 
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.colDiscountPercent.DefaultCellStyle = dataGridViewCellStyle3;
            resources.ApplyResources( this.colDiscountPercent, "colDiscountPercent" );
            this.colDiscountPercent.Name = "colDiscountPercent";
            this.colDiscountPercent.ReadOnly = true;
            // 
            // colDiscountAmount
            // 
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.colDiscountAmount.DefaultCellStyle = dataGridViewCellStyle4;
            resources.ApplyResources( this.colDiscountAmount, "colDiscountAmount" );
            this.colDiscountAmount.Name = "colDiscountAmount";
            this.colDiscountAmount.ReadOnly = true;
            // 
            // colDealerPrice
            // 
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.colDealerPrice.DefaultCellStyle = dataGridViewCellStyle5;
            resources.ApplyResources( this.colDealerPrice, "colDealerPrice" );
            this.colDealerPrice.Name = "colDealerPrice";
            this.colDealerPrice.ReadOnly = true;
            // 
            // btnRemove
            // 
            resources.ApplyResources( this.btnRemove, "btnRemove" );
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.UseVisualStyleBackColor = true;
            // 
            // btnAdd
            // 
            resources.ApplyResources( this.btnAdd, "btnAdd" );
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.UseVisualStyleBackColor = true;
            // 
            // lblGlobalChange
            // 
            resources.ApplyResources( this.lblGlobalChange, "lblGlobalChange" );
            this.lblGlobalChange.Name = "lblGlobalChange";
            // 
            // FormGroupedMods
            // 
            resources.ApplyResources( this, "$this" );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add( this.lblGlobalChange );
            this.Controls.Add( this.btnRemove );
            this.Controls.Add( this.btnAdd );
            this.Controls.Add( this.gridMods );
            this.Controls.Add( this.btnAccept );
            this.Controls.Add( this.btnCancel );
            this.Name = "FormGroupedMods";
            ((System.ComponentModel.ISupportInitialize)(this.gridMods)).EndInit();
            this.ResumeLayout( false );
            this.PerformLayout();

        }

        #endregion
        /// <summary>
        /// Created in the constructor rather than by the designer, and configured there with the
        /// two constants below.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Line_Item_Pricing_Form.htm";

        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Column indices used throughout the handlers. They must match the order of the
        /// Columns.AddRange call in InitializeComponent.
        /// </summary>
        private const int COL_GROUPER = 0;
        private const int COL_NAME = 1;
        private const int COL_LIST = 2;
        private const int COL_DISCPCT = 3;
        private const int COL_DISCAMT = 4;
        private const int COL_DEALER = 5;
        private const int COL_COUNT = 6;        // number of columns in table

        /// <summary>
        /// Percents are rounded to four places of the fraction, which is two decimals once the P
        /// format multiplies by 100. Both P and C follow the current culture.
        /// </summary>
        private const int PCT_ROUND = 4;
        private const string PCT_FORMAT = "P";
        private const string PRICE_FORMAT = "C";

        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.DataGridView gridMods;
        private System.Windows.Forms.DataGridViewTextBoxColumn colGrouper;
        private System.Windows.Forms.DataGridViewTextBoxColumn colPriceModName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colListPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDiscountPercent;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDiscountAmount;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDealerPrice;
        private System.Windows.Forms.Button btnRemove;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Label lblGlobalChange;

        /// <summary>
        /// Rights fixed by the constructor from the configuration, the user's security and
        /// ViewOnly. Later code only reads them.
        /// </summary>
        private bool m_CanEditDealerDiscounts;
        private bool m_CanEditPriceMods;
        private bool m_ViewAll;
        /// <summary>
        /// Lower bound for negative custom or override values, checked in Accept. It is 0 when no
        /// configuration is given.
        /// </summary>
        private float m_fMaxDealerCustomPricingNegativeValue;
        private bool m_bLockListPrice;
        private bool m_bPreventAddRemovePriceMods;
        private bool m_bPreventAddRemoveDiscounts;

        /// <summary>
        /// Groups keyed by grouper string, rebuilt by BuildTable and kept in step with the grid by
        /// Add and Remove.
        /// </summary>
        private Dictionary<string, ModGroup> m_Groups;
        private clsNameValueVisibleList m_PriceMods;
        private clsNameValueVisibleList m_Discounts;
        private bool m_HasOverrideDiscount;

        /// <summary>
        /// Set as soon as an edit validates or a row is removed, not when Accept is clicked.
        /// Nothing shown here clears them if the user cancels.
        /// </summary>
        private bool m_PriceModsDirty;
        private bool m_DiscountsDirty;



        #endregion


    }
}
