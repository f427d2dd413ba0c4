/*
 * Fills the iGridConditions grid with one row per rule condition, and holds the switches and lists
 * that decide which kinds of condition the control shows. Every Populate method follows the same
 * path: add a row, stamp it with m_iCurrentCase, call SelectNewCondition, type the Case, Field,
 * Relationship and Value cells, set the Field text and its AuxValue, and build a relationship
 * drop-down from a shared listing. It then selects the rule's condition type by its VBDescription
 * text, falling back to "=", fills the Value cell, and sets the row Tag to a backslash-and-caret
 * path. Most setters compare before assigning, so their On...Changed handlers run only on a real
 * change.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.ComponentModel;
using TenTec.Windows.iGridLib;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls
{
    public partial class StandardConditionControl : BaseControl
    {
        /// <summary>
        /// The rule whose conditions this control edits. Assigning the same reference again is
        /// ignored, and only a different instance triggers OnSourceRuleChanged. The Populate
        /// methods below take their own SourceRule parameter, which shadows this property inside
        /// them.
        /// </summary>
        public SimpleRule SourceRule
        {
            get { return oSourceRule; }
            set
            {
                if (oSourceRule != value)
                {
                    oSourceRule = value;
                    OnSourceRuleChanged();
                }
            }
        }

        /// <summary>
        /// Returns the control's own list, not a copy, so a caller that adds or clears entries
        /// changes the list this control holds.
        /// </summary>
        public List<String> ActiveErrors
        {
            get { return m_lActiveErrors; }
        }

        /// <summary>
        /// Same live-list behavior as ActiveErrors, for the separate data error list.
        /// </summary>
        public List<String> DataErrors
        {
            get { return m_lDataErrors; }
        }

        /// <summary>
        /// Setting the current value again does nothing. Only a real change runs
        /// OnCustomFunctionTypeChanged.
        /// </summary>
        public CustomFunctionTypes CustomFunctionType
        {
            get { return oCustomFunctionType; }
            set
            {
                if (oCustomFunctionType != value)
                {
                    oCustomFunctionType = value;
                    OnCustomFunctionTypeChanged();
                }
            }
        }

        /// <summary>
        /// Unlike the other settable properties here, a new price book ID is stored without calling
        /// any change handler.
        /// </summary>
        public int PriceBookID
        {
            get { return iPriceBookID; }
            set
            {
                if (iPriceBookID != value)
                {
                    iPriceBookID = value;
                }
            }
        }

        /// <summary>
        /// DefaultValue only tells the designer which value need not be serialized. It does not set
        /// bShowCustomSizingConditions itself. A real change calls
        /// OnShowCustomSizingConditionsChanged.
        /// </summary>
        [DefaultValue(false)]
        public bool ShowCustomSizingConditions
        {
            get { return bShowCustomSizingConditions; }
            set
            {
                if (bShowCustomSizingConditions != value)
                {
                    bShowCustomSizingConditions = value;
                    OnShowCustomSizingConditionsChanged();
                }
            }
        }


        /// <summary>
        /// Same pattern as ShowCustomSizingConditions: the designer default is false, and the
        /// handler runs only when the flag flips.
        /// </summary>
        [DefaultValue(false)]
        public bool ShowWindowLocationConditions
        {
            get { return bShowWindowLocationConditions; }
            set
            {
                if (bShowWindowLocationConditions != value)
                {
                    bShowWindowLocationConditions = value;
                    OnShowWindowLocationConditionsChanged();
                }
            }
        }

        /// <summary>
        /// The designer default is true for this flag and for the QA, grille and DA flags that
        /// follow. Each setter calls its own handler only when the value actually flips.
        /// </summary>
        [DefaultValue(true)]
        public bool ShowWindowQAConditions
        {
            get { return bShowWindowQAConditions; }
            set
            {
                if (bShowWindowQAConditions != value)
                {
                    bShowWindowQAConditions = value;
                    OnShowWindowQAConditionsChanged();
                }
            }
        }

        /// <summary>
        /// The setter calls OnShowGrilleAppQAConditionsChanged, whose spelling differs from this
        /// property's name.
        /// </summary>
        [DefaultValue(true)]
        public bool ShowGrilleAppQACondiations
        {
            get { return bShowGrilleAppQACondiations; }
            set
            {
                if (bShowGrilleAppQACondiations != value)
                {
                    bShowGrilleAppQACondiations = value;
                    OnShowGrilleAppQAConditionsChanged();
                }
            }
        }

        [DefaultValue(true)]
        public bool ShowWrappingQAConditions
        {
            get { return bShowWrappingQAConditions; }
            set
            {
                if (bShowWrappingQAConditions != value)
                {
                    bShowWrappingQAConditions = value;
                    OnShowWrappingQAConditionsChanged();
                }
            }
        }

        [DefaultValue(true)]
        public bool ShowGrilleAppConditions
        {
            get { return bShowGrilleAppConditions; }
            set
            {
                if (bShowGrilleAppConditions != value)
                {
                    bShowGrilleAppConditions = value;
                    OnShowGrilleAppConditionsChanged();
                }
            }
        }

        [DefaultValue(true)]
        public bool ShowGrillePatternConditions
        {
            get { return bShowGrillePatternConditions; }
            set
            {
                if (bShowGrillePatternConditions != value)
                {
                    bShowGrillePatternConditions = value;
                    OnShowGrillePatternConditionsChanged();
                }
            }
        }

        [DefaultValue(true)]
        public bool ShowWindowDAConditions
        {
            get { return bShowWindowDAConditions; }
            set
            {
                if (bShowWindowDAConditions != value)
                {
                    bShowWindowDAConditions = value;
                    OnShowWindowDAConditionsChanged();
                }
            }
        }

        /// <summary>
        /// Overrides BaseControl's Type with a constant, so the answer never depends on the
        /// control's state.
        /// </summary>
        public override RuleDetailControlTypes Type
        {
            get { return RuleDetailControlTypes.Condition; }
        }

        /// <summary>
        /// Adds a row for a sub unit name condition. FieldName becomes the visible field text, but
        /// AuxValue is always built from the Window and SubUnitName keys. The relationship list
        /// offers the EqualOrNotEqual choices, and NameValue is written as free text.
        /// </summary>
        void PopulateSubUnitNameConditionRow(SimpleRule SourceRule, String FieldName, String NameValue)
        {
            // Rows.Add appends and returns the new row, and everything below configures only that
            // row.
            iGRow iGRow = iGridConditions.Rows.Add();
            iGRow.Cells["Field"].ReadOnly = iGBool.False;
            // Each row takes the value m_iCurrentCase holds at the moment it is added. Changing
            // that field later does not update rows that already exist.
            iGRow.Cells["Case"].Value = m_iCurrentCase;
            SelectNewCondition(iGRow);

            {
                #region Handle the Field

                // Here the cell value types are fixed after SelectNewCondition has run. The other
                // Populate methods set them before that call.
                iGRow.Cells["Case"].ValueType = typeof(int);
                iGRow.Cells["Field"].ValueType = typeof(string);
                iGRow.Cells["Relationship"].ValueType = typeof(string);
                iGRow.Cells["Value"].ValueType = typeof(string);

                iGRow.Cells["Field"].Value = FieldName;
                // AuxValue is built from fixed category and field keys, so it stays the same
                // whatever display text FieldName supplies.
                iGRow.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "SubUnitName", "", "");
                #endregion
            }

            {
                #region Handle the Relationship

                // Each row gets a fresh drop-down, copied item by item from the shared
                // EqualOrNotEqual listing, so the selection on this row's list is not shared with
                // other rows or with the listing.
                iGDropDownList _oRSList = new iGDropDownList();
                _oRSList.AutoSubstitution = true;
                foreach (iGDropDownListItem iGDropDownListItem in oAvailableRelationshipTypeListings["EqualOrNotEqual"].Items)
                    _oRSList.Items.Add(iGDropDownListItem.Value, iGDropDownListItem.Text);

                iGRow.Cells["Relationship"].DropDownControl = _oRSList;

                // The rule's condition type is looked up through its descriptor attribute. The
                // item built from it is matched against the list by its text (VBDescription), not
                // by its value.
                ConditionTypeDescriptorAttribute oAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.SubUnitNameCondition);
                iGDropDownListItem _oRelationshipListItem = new iGDropDownListItem(SourceRule.ConditionTypes.SubUnitNameCondition, oAttribute.VBDescription);

                iGRow.Cells["Relationship"].DropDownControl.SelectedItem
                    = (iGDropDownListItem)iGRow.Cells["Relationship"].DropDownControl.GetItemByText(_oRelationshipListItem.Text);

                // A rule whose condition type is not offered by this row's relationship list falls
                // back to "=" (Equal), so the row never shows an empty relationship.
                if (iGRow.Cells["Relationship"].DropDownControl.SelectedItem == null)
                {
                    _oRelationshipListItem = new iGDropDownListItem(ConditionTypes.Equal, "=");
                    iGRow.Cells["Relationship"].DropDownControl.SelectedItem
                        = (iGDropDownListItem)iGRow.Cells["Relationship"].DropDownControl.GetItemByText(_oRelationshipListItem.Text);
                }
                // The stored cell value is the ToString text of the item that was kept: the rule's
                // own condition type when its description matched, or ConditionTypes.Equal after
                // the fallback.
                iGRow.Cells["Relationship"].Value = _oRelationshipListItem.Value.ToString();
                #endregion
            }

            // A null NameValue leaves the Value cell empty, while an empty string is still
            // written.
            if (NameValue != null)
            {
                #region Handle the Condition

                iGRow.Cells["Value"].Value = NameValue;

                #endregion
            }

            // COLKEY_VISIBILITY is touched only when m_bSetVisibilityColumnData is true. Otherwise
            // the cell keeps whatever state the grid gives a new row.
            if (m_bSetVisibilityColumnData == true)
                DisableCell(iGRow.Cells[COLKEY_VISIBILITY]);

            // In C# the doubled backslash is one character, so the Tag reads Window\Sub Unit
            // Name^, with a trailing caret and nothing after it.
            iGRow.Tag = "Window\\Sub Unit Name^";
        }

        /// <summary>
        /// Adds a custom sizing row with fixed field text and an EqualOnly relationship list. The
        /// Value drop-down is built from oAvailableCustomSizingOptions, and FieldValue picks which
        /// option is selected.
        /// </summary>
        void PopulateCustomSizingConditionRow(SimpleRule SourceRule, int FieldValue)
        {
            iGRow iGRow = iGridConditions.Rows.Add();
            iGRow.Cells["Field"].ReadOnly = iGBool.False;
            iGRow.Cells["Case"].Value = m_iCurrentCase;
            iGRow.Cells["Case"].ValueType = typeof(int);
            iGRow.Cells["Field"].ValueType = typeof(string);
            iGRow.Cells["Relationship"].ValueType = typeof(string);
            iGRow.Cells["Value"].ValueType = typeof(string);
            // Here the Field text is set before SelectNewCondition runs. In the window location
            // and shape type rows it is set after.
            iGRow.Cells["Field"].Value = "Custom Sizing";
            SelectNewCondition(iGRow);
            iGRow.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "CustomSizing", "", "");
            {
                #region Handle the Relationship

                iGDropDownList _oRSList = new iGDropDownList();
                _oRSList.AutoSubstitution = true;
                // Using EqualOnly instead of EqualOrNotEqual narrows the relationship choices
                // offered for custom sizing.
                foreach (iGDropDownListItem iGDropDownListItem in oAvailableRelationshipTypeListings["EqualOnly"].Items)
                    _oRSList.Items.Add(iGDropDownListItem.Value, iGDropDownListItem.Text);

                iGRow.Cells["Relationship"].DropDownControl = _oRSList;

                ConditionTypeDescriptorAttribute oAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.CustomSizingCondition);
                iGDropDownListItem _oRelationshipListItem = new iGDropDownListItem(SourceRule.ConditionTypes.CustomSizingCondition, oAttribute.VBDescription);

                iGRow.Cells["Relationship"].DropDownControl.SelectedItem
                    = (iGDropDownListItem)iGRow.Cells["Relationship"].DropDownControl.GetItemByText(_oRelationshipListItem.Text);

                // If the "=" item were also missing from this list, SelectedItem would stay null,
                // yet the cell value below would still record Equal.
                if (iGRow.Cells["Relationship"].DropDownControl.SelectedItem == null)
                {
                    _oRelationshipListItem = new iGDropDownListItem(ConditionTypes.Equal, "=");
                    iGRow.Cells["Relationship"].DropDownControl.SelectedItem
                        = (iGDropDownListItem)iGRow.Cells["Relationship"].DropDownControl.GetItemByText(_oRelationshipListItem.Text);
                }
                iGRow.Cells["Relationship"].Value = _oRelationshipListItem.Value.ToString();
                #endregion

                iGRow.Tag = "Window\\Custom Sizing^";

                {
                    #region Return the Values

                    // Each option is copied into a new list, so the shared
                    // oAvailableCustomSizingOptions is not itself attached to this cell.
                    iGDropDownList _oDataGridViewListItems = new iGDropDownList();
                    _oDataGridViewListItems.AutoSubstitution = true;

                    iGDropDownListItem _oDataGridViewListItem = null;                    

                    foreach (iGDropDownListItem iGDropDownListItem in oAvailableCustomSizingOptions.Items)
                    {
                        iGDropDownListItem _oListItem = new iGDropDownListItem(iGDropDownListItem.Value, iGDropDownListItem.Text);
                        _oDataGridViewListItems.Items.Add(_oListItem);

                        // The (int) cast unboxes the option value, so every option Value must be a
                        // boxed int or an InvalidCastException is thrown. If several options equal
                        // FieldValue, the last one wins. Example: with option values 0, 1 and 2, a
                        // FieldValue of 2 selects the third copy, while a FieldValue of 7 leaves
                        // the selection null.
                        if ((int)iGDropDownListItem.Value == FieldValue)
                        {
                            // The copy in the new list is kept, so the selected item belongs to
                            // the list assigned to this cell.
                            _oDataGridViewListItem = _oListItem;
                        }
                    }

                    iGRow.Cells["Value"].DropDownControl = _oDataGridViewListItems;
                    iGRow.Cells["Value"].DropDownControl.SelectedItem = _oDataGridViewListItem;

                    // The cell value is written only when an option matched and its text is
                    // non-empty. Otherwise the Value cell stays empty.
                    if (_oDataGridViewListItem != null && _oDataGridViewListItem.Text.Length > 0)
                    {
                        iGRow.Cells["Value"].Value = _oDataGridViewListItem.Value;
                    }

                    if (m_bSetVisibilityColumnData == true)
                        DisableCell(iGRow.Cells[COLKEY_VISIBILITY]);

                    #endregion
                }
            }
        }

        /// <summary>
        /// Adds a window location row in the same way as custom sizing, with its options taken from
        /// oAvailableWindowLocationOptions.
        /// </summary>
        void PopulateWindowLocationConditionRow(SimpleRule SourceRule, int FieldValue)
        {
            iGRow iGRow = iGridConditions.Rows.Add();
            iGRow.Cells["Field"].ReadOnly = iGBool.False;
            iGRow.Cells["Case"].Value = m_iCurrentCase;
            iGRow.Cells["Case"].ValueType = typeof(int);
            iGRow.Cells["Field"].ValueType = typeof(string);
            iGRow.Cells["Relationship"].ValueType = typeof(string);
            iGRow.Cells["Value"].ValueType = typeof(string);
            SelectNewCondition(iGRow);
            iGRow.Cells["Field"].Value = "Window Location";
            iGRow.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "WindowLocation", "", "");
            {
                #region Handle the Relationship

                iGDropDownList _oRSList = new iGDropDownList();
                _oRSList.AutoSubstitution = true;
                foreach (iGDropDownListItem iGDropDownListItem in oAvailableRelationshipTypeListings["EqualOnly"].Items)
                    _oRSList.Items.Add(iGDropDownListItem.Value, iGDropDownListItem.Text);

                iGRow.Cells["Relationship"].DropDownControl = _oRSList;

                ConditionTypeDescriptorAttribute oAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.WindowLocationCondition);
                iGDropDownListItem _oRelationshipListItem = new iGDropDownListItem(SourceRule.ConditionTypes.WindowLocationCondition, oAttribute.VBDescription);

                iGRow.Cells["Relationship"].DropDownControl.SelectedItem
                    = (iGDropDownListItem)iGRow.Cells["Relationship"].DropDownControl.GetItemByText(_oRelationshipListItem.Text);

                if (iGRow.Cells["Relationship"].DropDownControl.SelectedItem == null)
                {
                    _oRelationshipListItem = new iGDropDownListItem(ConditionTypes.Equal, "=");
                    iGRow.Cells["Relationship"].DropDownControl.SelectedItem
                        = (iGDropDownListItem)iGRow.Cells["Relationship"].DropDownControl.GetItemByText(_oRelationshipListItem.Text);
                }
                iGRow.Cells["Relationship"].Value = _oRelationshipListItem.Value.ToString();
                #endregion

                {
                    // The Tag is Window\Window Location^, built with the same backslash-and-caret
                    // form as the other Window rows.
                    iGRow.Tag = "Window\\Window Location^";

                    #region Return the Values

                    iGDropDownList _oDataGridViewListItems = new iGDropDownList();
                    _oDataGridViewListItems.AutoSubstitution = true;

                    iGDropDownListItem _oDataGridViewListItem = null;

                    iGRow.Cells["Value"].DropDownControl = _oDataGridViewListItems;

                    foreach (iGDropDownListItem iGDropDownListItem in oAvailableWindowLocationOptions.Items)
                    {
                        iGDropDownListItem _oListItem = new iGDropDownListItem(iGDropDownListItem.Value, iGDropDownListItem.Text);
                        _oDataGridViewListItems.Items.Add(_oListItem);

                        if ((int)iGDropDownListItem.Value == FieldValue)
                        {
                            _oDataGridViewListItem = iGDropDownListItem;
                        }
                    }

                    iGRow.Cells["Value"].DropDownControl = _oDataGridViewListItems;
                    iGRow.Cells["Value"].DropDownControl.SelectedItem = _oDataGridViewListItem;
                    // The value is converted through its string form into an int, so an option
                    // Value whose text is not a whole number would make Convert.ToInt32 throw a
                    // FormatException.
                    if (_oDataGridViewListItem != null && _oDataGridViewListItem.Value != null)
                        iGRow.Cells["Value"].Value = Convert.ToInt32(_oDataGridViewListItem.Value.ToString());
                    #endregion

                }
            }
        }

        /// <summary>
        /// Adds a shape type row. The relationship comes from the rule's ShapeGroupCondition, the
        /// choices from EqualOrNotEqual, and the value from oAvailableShapeTypeOptions matched
        /// against FieldValue.
        /// </summary>
        void PopulateShapeTypeConditionRow(SimpleRule SourceRule, int FieldValue)
        {
            iGRow iGRow = iGridConditions.Rows.Add();
            iGRow.Cells["Field"].ReadOnly = iGBool.False;
            iGRow.Cells["Case"].Value = m_iCurrentCase;
            iGRow.Cells["Case"].ValueType = typeof(int);
            iGRow.Cells["Field"].ValueType = typeof(string);
            iGRow.Cells["Relationship"].ValueType = typeof(string);
            iGRow.Cells["Value"].ValueType = typeof(string);
            SelectNewCondition(iGRow);
            iGRow.Cells["Field"].Value = "Shape Type";
            iGRow.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "ShapeType", "", "");
            {
                #region Handle the Relationship

                iGDropDownList _oRSList = new iGDropDownList();
                _oRSList.AutoSubstitution = true;
                foreach (iGDropDownListItem iGDropDownListItem in oAvailableRelationshipTypeListings["EqualOrNotEqual"].Items)
                    _oRSList.Items.Add(iGDropDownListItem.Value, iGDropDownListItem.Text);

                iGRow.Cells["Relationship"].DropDownControl = _oRSList;

                // A shape type row reads its condition type from ShapeGroupCondition, not from a
                // property named after shape type.
                ConditionTypeDescriptorAttribute oAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.ShapeGroupCondition);
                iGDropDownListItem _oRelationshipListItem = new iGDropDownListItem(SourceRule.ConditionTypes.ShapeGroupCondition, oAttribute.VBDescription);

                iGRow.Cells["Relationship"].DropDownControl.SelectedItem
                    = (iGDropDownListItem)iGRow.Cells["Relationship"].DropDownControl.GetItemByText(_oRelationshipListItem.Text);

                if (iGRow.Cells["Relationship"].DropDownControl.SelectedItem == null)
                {
                    _oRelationshipListItem = new iGDropDownListItem(ConditionTypes.Equal, "=");
                    iGRow.Cells["Relationship"].DropDownControl.SelectedItem
                        = (iGDropDownListItem)iGRow.Cells["Relationship"].DropDownControl.GetItemByText(_oRelationshipListItem.Text);
                }
                iGRow.Cells["Relationship"].Value = _oRelationshipListItem.Value.ToString();
                #endregion

                iGRow.Tag = "Window\\Shape Type^";
                {
                    #region Return the Values

                    iGDropDownList _oDataGridViewListItems = new iGDropDownList();
                    _oDataGridViewListItems.AutoSubstitution = true;

                    iGDropDownListItem _oDataGridViewListItem = null;

                    iGRow.Cells["Value"].DropDownControl = _oDataGridViewListItems;

                    foreach (iGDropDownListItem iGDropDownListItem in oAvailableShapeTypeOptions.Items)
                    {
                        iGDropDownListItem _oListItem = new iGDropDownListItem(iGDropDownListItem.Value, iGDropDownListItem.Text);
                        _oDataGridViewListItems.Items.Add(_oListItem);

                        // The same unboxing rule applies as in the other option rows: each option
                        // Value must be a boxed int, and the last option equal to FieldValue is
                        // the one chosen.
                        if ((int)iGDropDownListItem.Value == FieldValue)
                        {
                            _oDataGridViewListItem = iGDropDownListItem;
                        }

                    }

                    iGRow.Cells["Value"].DropDownControl = _oDataGridViewListItems;

                    iGRow.Cells["Value"].DropDownControl.SelectedItem = _oDataGridViewListItem;
                    // With no match the Value cell is left blank rather than set to zero.
                    if (_oDataGridViewListItem != null && _oDataGridViewListItem.Value != null)
                        iGRow.Cells["Value"].Value = Convert.ToInt32(_oDataGridViewListItem.Value.ToString());

                    if (m_bSetVisibilityColumnData == true)
                        DisableCell(iGRow.Cells[COLKEY_VISIBILITY]);

                    #endregion
                }
            }
        }

        /// <summary>
        /// Adds a row that tests a custom function's return value. The function name appears in the
        /// Field text, keys the AuxValue under CustomFunctions, and is repeated in the Tag together
        /// with CustomFunctionID.
        /// </summary>
        void PopulateCustomConditionRow(SimpleRule SourceRule, String CustomFunctionName, String CustomFunctionID)
        {
            iGRow iGRow = iGridConditions.Rows.Add();
            iGRow.Cells["Field"].ReadOnly = iGBool.False;
            iGRow.Cells["Case"].Value = m_iCurrentCase;
            iGRow.Cells["Case"].ValueType = typeof(int);
            iGRow.Cells["Field"].ValueType = typeof(string);
            iGRow.Cells["Relationship"].ValueType = typeof(string);
            iGRow.Cells["Value"].ValueType = typeof(string);
            SelectNewCondition(iGRow);
            // Example: a CustomFunctionName of Check gives the text Custom function 'Check' return
            // value.
            iGRow.Cells["Field"].Value = "Custom function '" + CustomFunctionName + "' return value";
            iGRow.Cells["Field"].AuxValue = GetFieldAuxValue("CustomFunctions", CustomFunctionName, "", "");
            {
                #region Relationship

                iGDropDownList _oRSList = new iGDropDownList();
                _oRSList.AutoSubstitution = true;
                // Unlike the sizing and location rows, custom function rows allow both equal and
                // not-equal relationships.
                foreach (iGDropDownListItem iGDropDownListItem in oAvailableRelationshipTypeListings["EqualOrNotEqual"].Items)
                    _oRSList.Items.Add(iGDropDownListItem.Value, iGDropDownListItem.Text);

                iGRow.Cells["Relationship"].DropDownControl = _oRSList;

                ConditionTypeDescriptorAttribute oAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.CustomConditionCondition);
                iGDropDownListItem _oRelationshipListItem = new iGDropDownListItem(SourceRule.ConditionTypes.CustomConditionCondition, oAttribute.VBDescription);

                iGRow.Cells["Relationship"].DropDownControl.SelectedItem
                    = (iGDropDownListItem)iGRow.Cells["Relationship"].DropDownControl.GetItemByText(_oRelationshipListItem.Text);

                if (iGRow.Cells["Relationship"].DropDownControl.SelectedItem == null)
                {
                    _oRelationshipListItem = new iGDropDownListItem(ConditionTypes.Equal, "=");
                    iGRow.Cells["Relationship"].DropDownControl.SelectedItem
                        = (iGDropDownListItem)iGRow.Cells["Relationship"].DropDownControl.GetItemByText(_oRelationshipListItem.Text);
                }
                iGRow.Cells["Relationship"].Value = _oRelationshipListItem.Value.ToString();
                #endregion

                {
                    #region Value

                    // The compared value always starts as the text True. ReadOnly is set to false
                    // so the cell can be edited.
                    iGRow.Cells["Value"].Value = "True";
                    iGRow.Cells["Value"].ReadOnly = iGBool.False;

                    #endregion
                }

                if (m_bSetVisibilityColumnData == true)
                    DisableCell(iGRow.Cells[COLKEY_VISIBILITY]);

                // Example: the name Check and the ID 12 give Custom Functions\Check^0^12^Check.
                // The name appears twice, with the fixed 0 and the ID between the two copies.
                iGRow.Tag = "Custom Functions\\" + CustomFunctionName + "^0^" + CustomFunctionID + "^" + CustomFunctionName;
            }
        }

    }
}
