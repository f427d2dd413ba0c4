/*
 * Builds rows of the iGridConditions grid for three kinds of condition: window template conditions
 * (series, product type, shape, base product type, sub unit type, product configuration), grille
 * app or pattern conditions, and secondary target conditions (parent assembly, base unit, parent
 * part). Each method adds one row stamped with m_iCurrentCase, passes it to SelectNewCondition,
 * gives the Relationship cell its own copy of the "EqualOrNotEqual" listing and preselects a
 * relationship from the rule's condition types, falling back to "=" when that text is not in the
 * list. The Value cell gets a dropdown filled from the database or from CoreRoutines lists, with
 * the stored value preselected when it is found. Row.Tag is built as a "^"-separated string: a
 * path, a BOMLookupColumnTypes number, and for template and secondary target rows a trailing type
 * number. Template rows whose stored ID is missing from the active list also add deleted or
 * inactive messages to the shared m_lActiveErrors list.
 */
using System;
using System.Data;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Controls;
using System.Windows.Forms.Design;
using System.Collections.Generic;
using System.ComponentModel.Design;

using TenTec.Windows.iGridLib;


using WeltaRia;
using WeltaRiaEditor;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls
{
    /// <summary>
    /// This class is a UI implementation of a given PKLib SimpleRule that defines
    /// how a TargetActionCondition Rule should be constructed.
    /// </summary>
    public partial class StandardConditionControl : BaseControl
    {
        /// <summary>
        /// Adds one grid row for a window template condition. FieldName is shown in the read-only
        /// Field cell, Type selects which template kind and condition type apply, and ValueData is
        /// the stored template ID, or null when nothing is stored yet; when not null it must
        /// convert to an int.
        /// </summary>
        private void PopulateTemplateConditionRow(SimpleRule SourceRule, string FieldName,
        WeltaRia.TemplateTypes Type,object ValueData)
        {
            // The new row is the target of every later cell assignment; its Case cell ties it to
            // the case currently being built.
            iGRow row = iGridConditions.Rows.Add();
            row.Cells["Field"].ReadOnly = iGBool.True;
            row.Cells["Case"].Value = this.m_iCurrentCase;
            row.Cells["Field"].Value = FieldName;
            this.SelectNewCondition(row);
            row.Cells["Case"].ValueType = typeof(int);
            row.Cells["Field"].ValueType = typeof(string);
            row.Cells["Relationship"].ValueType = typeof(string);
            row.Cells["Value"].ValueType = typeof(string);
            
            DataSet ds;
            string strType;
            // A new list is filled with the shared listing's items, so selecting a relationship in
            // this row sets SelectedItem on the row's own list and not on the shared listing.
            iGDropDownList r = new iGDropDownList();
            r.AutoSubstitution = true;
            foreach (iGDropDownListItem item in oAvailableRelationshipTypeListings["EqualOrNotEqual"].Items)
            {
                r.Items.Add(item.Value, item.Text);
            }
            row.Cells["Relationship"].DropDownControl = r;
            
            iGDropDownListItem item2;
            {
                string strError, strFieldExpression, strName;
                ConditionTypeDescriptorAttribute oConditionTypeDescriptorAttribute = null;
                iGDropDownListItem oRelationshipConditionTypeItem = new iGDropDownListItem();
                
                // Picks the rule's condition type for this template kind and the Field aux value;
                // a Type outside these six cases leaves the default-constructed item created
                // above.
                switch (Type)
                {
                    case WeltaRia.TemplateTypes.Series://1
                        oConditionTypeDescriptorAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.SeriesCondition);
                        oRelationshipConditionTypeItem = new iGDropDownListItem(SourceRule.ConditionTypes.SeriesCondition, oConditionTypeDescriptorAttribute.VBDescription);
                        row.Cells["Field"].AuxValue = this.GetFieldAuxValue("Window", "Series", string.Empty, string.Empty);
                        break;
                    case WeltaRia.TemplateTypes.ProductType://2
                        oConditionTypeDescriptorAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.ProductTypeCondition);
                        oRelationshipConditionTypeItem = new iGDropDownListItem(SourceRule.ConditionTypes.ProductTypeCondition, oConditionTypeDescriptorAttribute.VBDescription);
                        row.Cells["Field"].AuxValue = this.GetFieldAuxValue("Window", "ProductType", string.Empty, string.Empty);
                        break;
                    case WeltaRia.TemplateTypes.Shape://3
                        oConditionTypeDescriptorAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.ShapeCondition);
                        oRelationshipConditionTypeItem = new iGDropDownListItem(SourceRule.ConditionTypes.ShapeCondition, oConditionTypeDescriptorAttribute.VBDescription);
                        row.Cells["Field"].AuxValue = this.GetFieldAuxValue("Window", "Shape", string.Empty, string.Empty);
                        break;
                    case WeltaRia.TemplateTypes.BaseProductType://5
                        oConditionTypeDescriptorAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.BaseProductTypeCondition);
                        oRelationshipConditionTypeItem = new iGDropDownListItem(SourceRule.ConditionTypes.BaseProductTypeCondition, oConditionTypeDescriptorAttribute.VBDescription);
                        row.Cells["Field"].AuxValue = this.GetFieldAuxValue("Window", "BaseProductType", string.Empty, string.Empty);
                        break;
                    case WeltaRia.TemplateTypes.SubUnitType://6
                        oConditionTypeDescriptorAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.SubUnitTypeCondition);
                        oRelationshipConditionTypeItem = new iGDropDownListItem(SourceRule.ConditionTypes.SubUnitTypeCondition, oConditionTypeDescriptorAttribute.VBDescription);
                        row.Cells["Field"].AuxValue = this.GetFieldAuxValue("Window", "SubUnitType", string.Empty, string.Empty);
                        break;
                    case WeltaRia.TemplateTypes.ProductConfiguration://4
                        oConditionTypeDescriptorAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.ProductConfigurationCondition);
                        oRelationshipConditionTypeItem = new iGDropDownListItem(SourceRule.ConditionTypes.ProductConfigurationCondition, oConditionTypeDescriptorAttribute.VBDescription);
                        row.Cells["Field"].AuxValue = this.GetFieldAuxValue("Window", "ProductConfiguration", string.Empty, string.Empty);
                        break;
                }
                
                // The relationship is located by its description text; if the list has no item
                // with that text, the code falls back to the Equal item shown as "=".
                row.Cells["Relationship"].DropDownControl.SelectedItem = row.Cells["Relationship"].DropDownControl.GetItemByText(oRelationshipConditionTypeItem.Text);
                if (row.Cells["Relationship"].DropDownControl.SelectedItem == null)
                {
                    oRelationshipConditionTypeItem = new iGDropDownListItem(ConditionTypes.Equal, "=");
                    row.Cells["Relationship"].DropDownControl.SelectedItem = row.Cells["Relationship"].DropDownControl.GetItemByText(oRelationshipConditionTypeItem.Text);
                }
                // The cell value comes from oRelationshipConditionTypeItem, which after the
                // fallback above is the Equal item, so the cell value and the selected dropdown
                // item stay in step.
                row.Cells["Relationship"].Value = oRelationshipConditionTypeItem.Value.ToString();
                
                // Base product types are listed from the templates stored under the ProductType
                // type number, not under their own type number.
                if (Type == TemplateTypes.BaseProductType)
                    strType = Convert.ToInt32(WeltaRia.TemplateTypes.ProductType).ToString();
                else
                    strType = Convert.ToInt32(Type).ToString();
                
                // Only active templates of the chosen type are listed, sorted by DisplayName; an
                // inactive stored value is handled further down.
                ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT DisplayName, ID FROM Templates WHERE Type = " + strType + " AND Active = 1 ORDER BY DisplayName");
                
                // Product configuration lists always offer a "Standard" entry; one with ID 0 is
                // added when the query returned none.
                if (Type == TemplateTypes.ProductConfiguration)
                    if (ds.Tables[0].Select("DisplayName = 'Standard'").Length == 0)
                    {
                        DataRow dr = ds.Tables[0].NewRow();
                        dr["DisplayName"] = "Standard";
                        dr["ID"] = 0;
                        // The row is inserted at position 0 and the loop below walks Rows, not
                        // DefaultView, so "Standard" is the first dropdown item.
                        ds.Tables[0].Rows.InsertAt(dr, 0);
                        ds.Tables[0].DefaultView.Sort = "DisplayName";
                    }
                
                // Stays -1 when no value is stored; it is also reused below as the ID of an
                // inactive item.
                int nInactiveID = -1;
                if (ValueData != null)
                    nInactiveID = Convert.ToInt32(ValueData);
                iGDropDownList dl = new iGDropDownList();
                dl.AutoSubstitution = true;
                iGDropDownListItem item = null;
                // Every row becomes a dropdown item of ID and DisplayName; the stored value is
                // matched by string form, so ValueData 12 gives "12" and selects the item whose ID
                // text is "12".
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    item2 = new iGDropDownListItem(dr["ID"].ToString(), dr["DisplayName"].ToString());
                    dl.Items.Add(item2);
                    if (ValueData != null && nInactiveID.ToString() == item2.Value.ToString())
                        item = item2;
                }
                row.Cells["Value"].DropDownControl = dl;
                // SelectedItem is null when nothing matched, and then the Value cell is left
                // empty, which triggers the deleted or inactive handling below.
                row.Cells["Value"].DropDownControl.SelectedItem = item;
                if (item != null && item.Value != null)
                    row.Cells["Value"].Value = item.Value.ToString();
                
                // Row.Tag starts as a display path under Window for the template kind.
                switch (Type)
                {
                    case WeltaRia.TemplateTypes.Series:
                        row.Tag = "Window\\Series";
                        break;
                    case WeltaRia.TemplateTypes.ProductType:
                        row.Tag = "Window\\Product Type";
                        break;
                    case WeltaRia.TemplateTypes.Shape:
                        row.Tag = "Window\\Shape";
                        break;
                    case WeltaRia.TemplateTypes.SubUnitType:
                        row.Tag = "Window\\Sub Unit Type";
                        break;
                    case WeltaRia.TemplateTypes.BaseProductType:
                        row.Tag = "Window\\Base Product Type";
                        break;
                    case WeltaRia.TemplateTypes.ProductConfiguration:
                        row.Tag = "Window\\Product Configuration";
                        break;
                }
                // Appends the Template lookup column number and the Type number, giving a tag
                // shaped like "Window\\Shape^<column>^<type>".
                row.Tag = row.Tag + "^" + Convert.ToInt32(BOMLookupColumnTypes.Template).ToString() + "^" + Convert.ToInt32(Type).ToString();
                
                // Reached when the stored ID was not among the active templates, or when no value
                // is stored; only a stored value leads to the extra lookup.
                if (row.Cells["Value"].Value == null || row.Cells["Value"].Value.ToString() == string.Empty)
                {
                    if (ValueData != null)
                    {
                        ds = new DataSet();
                        strError = string.Empty;
                        strFieldExpression = string.Empty;
                        switch (Type)
                        {
                            case WeltaRia.TemplateTypes.Series://1
                                // Each case looks the ID up by type and ID without the Active
                                // filter, so an inactive template is still found;
                                // strFieldExpression is the wording used in the error text.
                                ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT DisplayName, ID FROM Templates WHERE Type = " + Convert.ToString((int)WeltaRia.TemplateTypes.Series) + " AND ID = " + Convert.ToString(Convert.ToInt32(ValueData)));
                                strFieldExpression = "series";
                                break;
                            case WeltaRia.TemplateTypes.ProductType://2
                                ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT DisplayName, ID FROM Templates WHERE Type = " + Convert.ToString((int)WeltaRia.TemplateTypes.ProductType) + " AND ID = " + Convert.ToString(Convert.ToInt32(ValueData)));
                                strFieldExpression = "product type";
                                break;
                            case WeltaRia.TemplateTypes.BaseProductType://5
                                // Matches the list query above: base product types are looked up
                                // among the ProductType templates.
                                ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT DisplayName, ID FROM Templates WHERE Type = " + Convert.ToString((int)WeltaRia.TemplateTypes.ProductType) + " AND ID = " + Convert.ToString(Convert.ToInt32(ValueData)));
                                strFieldExpression = "base product type";
                                break;
                            case WeltaRia.TemplateTypes.Shape://3
                                ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT DisplayName, ID FROM Templates WHERE Type = " + Convert.ToString((int)WeltaRia.TemplateTypes.Shape) + " AND ID = " + Convert.ToString(Convert.ToInt32(ValueData)));
                                strFieldExpression = "shape";
                                break;
                            case WeltaRia.TemplateTypes.ProductConfiguration://4
                                ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT DisplayName, ID FROM Templates WHERE Type = " + Convert.ToString((int)WeltaRia.TemplateTypes.ProductConfiguration) + " AND ID = " + Convert.ToString(Convert.ToInt32(ValueData)));
                                strFieldExpression = "product configuration";
                                break;
                            case WeltaRia.TemplateTypes.SubUnitType://6
                                ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT DisplayName, ID FROM Templates WHERE Type = " + Convert.ToString((int)WeltaRia.TemplateTypes.SubUnitType) + " AND ID = " + Convert.ToString(Convert.ToInt32(ValueData)));
                                strFieldExpression = "sub unit type";
                                break;
                        }
                        // No row at all means the template no longer exists; the cell shows the
                        // raw ID, for example "**DELETED - 12**", and the message reads "The
                        // series 12 has been deleted.".
                        if (ds.Tables[0].Rows.Count == 0)
                        {
                            row.Cells["Value"].Value = "**DELETED - " + ValueData.ToString() + "**";
                            strError = "The " + strFieldExpression + " " + ValueData.ToString() + " has been deleted.";
                            // Messages are added once only, so reloading the same condition does
                            // not repeat them in m_lActiveErrors.
                            if (!m_lActiveErrors.Contains(strError)) m_lActiveErrors.Add(strError);
                        }
                        else
                        {
                            // The inactive template is appended at the end of the dropdown and
                            // selected, so the stored value stays visible and kept, and an "is
                            // inactive" message names it by DisplayName.
                            strName = ds.Tables[0].Rows[0]["DisplayName"].ToString();
                            item = new iGDropDownListItem(nInactiveID.ToString(), strName);
                            dl.Items.Add(item);
                            row.Cells["Value"].DropDownControl.SelectedItem = item;
                            row.Cells["Value"].Value = nInactiveID.ToString();
                            strError = "The " + strFieldExpression + " " + strName + " is inactive.";
                            if (!m_lActiveErrors.Contains(strError)) m_lActiveErrors.Add(strError);
                        }
                    }
                }
                // When visibility column data is in use, the visibility cell of this row is
                // disabled.
                if (m_bSetVisibilityColumnData) DisableCell(row.Cells[COLKEY_VISIBILITY]);
            }
        }

        /// <summary>
        /// Adds one grid row for a grille app or grille pattern question; the question's
        /// AnswerValue is the stored key that is preselected in the Value dropdown.
        /// </summary>
        private void PopulateGrilleConditionRow(SimpleRule SourceRule, SimpleRuleQuestion SourceQuestion)
        {
            string strSQL;
            DataSet ds = new DataSet();

            iGRow row = iGridConditions.Rows.Add();
            row.Cells["Field"].ReadOnly = iGBool.True;
            row.Cells["Case"].Value = this.m_iCurrentCase;
            this.SelectNewCondition(row);
            row.Cells["Case"].ValueType = typeof(int);
            row.Cells["Field"].ValueType = typeof(string);
            row.Cells["Relationship"].ValueType = typeof(string);
            row.Cells["Value"].ValueType = typeof(string);

            string strPropID = "PN" + tvAvailableFields.Nodes["Window"].Index.ToString().PadLeft(4, '0');
            // The tag path starts under Window; the case below appends the field name and lookup
            // column number.
            row.Tag = "Window\\";

            // Sets the Field text, aux value and tag for the question type and loads the matching
            // value table; the tag has no trailing type number, unlike template and secondary
            // target rows.
            switch (SourceQuestion.Type)
            {
                case SimpleRuleQuestionTypes.GrilleApp:
                    row.Cells["Field"].Value = "Grille App";
                    row.Cells["Field"].AuxValue = this.GetFieldAuxValue("Window", "GrilleApp", string.Empty, string.Empty);
                    row.Tag += "Grille App";
                    row.Tag = row.Tag + "^" + Convert.ToInt32(BOMLookupColumnTypes.GrilleApp).ToString();
                    // The key column is aliased to ValueKey in both queries, so the loop below
                    // reads one column name for either table.
                    strSQL = "SELECT DisplayName, GAI AS ValueKey FROM GrilleApp";
                    ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, strSQL);
                    break;
                case SimpleRuleQuestionTypes.GrillePattern:
                    row.Cells["Field"].Value = "Grille Pattern";
                    row.Cells["Field"].AuxValue = this.GetFieldAuxValue("Window", "GrillePattern", string.Empty, string.Empty);
                    row.Tag += "Grille Pattern";
                    row.Tag = row.Tag + "^" + Convert.ToInt32(BOMLookupColumnTypes.GrillePattern).ToString();
                    strSQL = "SELECT DisplayName, GPI AS ValueKey FROM GrillePattern";
                    ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, strSQL);
                    break;
            }
            iGDropDownList r = new iGDropDownList();
            r.AutoSubstitution = true;
            foreach (iGDropDownListItem item in oAvailableRelationshipTypeListings["EqualOrNotEqual"].Items)
            {
                r.Items.Add(item.Value, item.Text);
            }
            row.Cells["Relationship"].DropDownControl = r;

            // Grille rows take their default relationship from the rule's source question
            // condition type, with the same "=" fallback as template rows.
            ConditionTypeDescriptorAttribute oConditionTypeDescriptorAttribute = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.SourceQuestionCondition);
            iGDropDownListItem oConditionTypeItem = new iGDropDownListItem(SourceRule.ConditionTypes.SourceQuestionCondition, oConditionTypeDescriptorAttribute.VBDescription);
            row.Cells["Relationship"].DropDownControl.SelectedItem = row.Cells["Relationship"].DropDownControl.GetItemByText(oConditionTypeItem.Text);
            if (row.Cells["Relationship"].DropDownControl.SelectedItem == null)
            {
                oConditionTypeItem = new iGDropDownListItem(ConditionTypes.Equal, "=");
                row.Cells["Relationship"].DropDownControl.SelectedItem = row.Cells["Relationship"].DropDownControl.GetItemByText(oConditionTypeItem.Text);
            }
            // The cell value follows oConditionTypeItem, so it is the Equal value whenever the
            // fallback was used.
            row.Cells["Relationship"].Value = oConditionTypeItem.Value.ToString();
            
            iGDropDownList dl2 = new iGDropDownList();
            dl2.AutoSubstitution = true;
            iGDropDownListItem item2 = null;
            // Every row of the loaded table becomes an item of ValueKey and DisplayName, in the
            // order the query returned them.
            foreach (DataRow dr in ds.Tables[0].Rows)
            {
                iGDropDownListItem item = new iGDropDownListItem(dr["ValueKey"].ToString(), dr["DisplayName"].ToString());
                dl2.Items.Add(item);
                // A null or empty AnswerValue never matches; otherwise the match is an exact
                // string comparison with the key.
                if (SourceQuestion.AnswerValue != null && SourceQuestion.AnswerValue.Length > 0)
                    if (SourceQuestion.AnswerValue == item.Value.ToString())
                        item2 = item;
            }
            row.Cells["Value"].DropDownControl = dl2;
            row.Cells["Value"].DropDownControl.SelectedItem = item2;
            // There is no deleted or inactive handling here: an answer not found in the table
            // leaves the Value cell empty.
            if (item2 != null && item2.Value != null)
                row.Cells["Value"].Value = item2.Value.ToString();
            // Same visibility column handling as the template rows.
            if (m_bSetVisibilityColumnData) DisableCell(row.Cells[COLKEY_VISIBILITY]);
        }

        /// <summary>
        /// This method adds a condition row for a secondary target parent assembly,
        /// base unit or parent part condition.
        /// </summary>
        /// <param name="SourceRule">The rule whose secondary target is shown.</param>
        /// <param name="SourceQuestion">The question that defines the secondary target condition.</param>
        private void PopulateSecondaryTargetConditionRow(BOMRule SourceRule, SimpleRuleQuestion SourceQuestion)
        {
            // Stays null unless the question type is TargetAssembly, TargetBaseUnit or TargetPart. The
            // loop that builds the value list needs one of those three types.
            KeyValuePair<string, string>[] kvpItems = null;

            iGRow row = iGridConditions.Rows.Add();
            row.Cells["Field"].ReadOnly = iGBool.True;
            row.Cells["Case"].Value = this.m_iCurrentCase;
            this.SelectNewCondition(row);
            row.Cells["Case"].ValueType = typeof(int);
            row.Cells["Field"].ValueType = typeof(string);
            row.Cells["Relationship"].ValueType = typeof(string);
            row.Cells["Value"].ValueType = typeof(string);
            // Secondary target tags start under "Secondary Targets"; every case below uses the BOM
            // lookup column number, and the question type number is appended at the end.
            row.Tag = "Secondary Targets\\";

            switch (SourceQuestion.Type)
            {
                case SimpleRuleQuestionTypes.TargetAssembly:
                    row.Cells["Field"].Value = "Parent Assembly";
                    row.Cells["Field"].AuxValue = this.GetFieldAuxValue("SecondaryTargets", "ParentAssembly", string.Empty, string.Empty);
                    row.Tag += "Parent Assembly";
                    row.Tag = row.Tag + "^" + Convert.ToInt32(BOMLookupColumnTypes.BOM).ToString();
                    kvpItems = CoreRoutines.GetBOMAssemblies();
                    break;
                case SimpleRuleQuestionTypes.TargetBaseUnit:
                    row.Cells["Field"].Value = "Base Unit";
                    row.Cells["Field"].AuxValue = this.GetFieldAuxValue("SecondaryTargets", "BaseUnit", string.Empty, string.Empty);
                    row.Tag += "Base Unit";
                    row.Tag = row.Tag + "^" + Convert.ToInt32(BOMLookupColumnTypes.BOM).ToString();
                    
                    // The cast to SimpleRule throws InvalidCastException if the rule object is not
                    // one. Filler, splitter, baluster and hardware applied source and target rules
                    // and the QuickLite applied source rule list wrapping base units; all other
                    // rule types list window base units.
                    switch (((SimpleRule)SourceRule).RuleType)
                    {
                        case SimpleRuleTypes.FillerAppliedSourceRule:
                        case SimpleRuleTypes.FillerAppliedTargetRule:
                        case SimpleRuleTypes.SplitterAppliedSourceRule:
                        case SimpleRuleTypes.SplitterAppliedTargetRule:
                        case SimpleRuleTypes.BalusterAppliedSourceRule:
                        case SimpleRuleTypes.BalusterAppliedTargetRule:
                        case SimpleRuleTypes.HardwareAppliedSourceRule:
                        case SimpleRuleTypes.HardwareAppliedTargetRule:
                        case SimpleRuleTypes.QuickLiteAppliedSourceRule:
                            kvpItems = CoreRoutines.GetBOMWrappingBaseUnits();
                            break;
                        default:
                            kvpItems = CoreRoutines.GetBOMWindowBaseUnits();
                            break;
                    }
                    break;
                case SimpleRuleQuestionTypes.TargetPart:
                    row.Cells["Field"].Value = "Parent Part";
                    row.Cells["Field"].AuxValue = this.GetFieldAuxValue("SecondaryTargets", "ParentPart", string.Empty, string.Empty);
                    row.Tag += "Parent Part";
                    row.Tag = row.Tag + "^" + Convert.ToInt32(BOMLookupColumnTypes.BOM).ToString();
                    kvpItems = CoreRoutines.GetBOMParts();
                    break;
            }
            // Same per-row copy of the equal/not-equal listing as the other row builders.
            iGDropDownList r = new iGDropDownList();
            r.AutoSubstitution = true;
            foreach (iGDropDownListItem item in oAvailableRelationshipTypeListings["EqualOrNotEqual"].Items)
            {
                r.Items.Add(item.Value, item.Text);
            }
            row.Cells["Relationship"].DropDownControl = r;

            ConditionTypeDescriptorAttribute oConditionTypeDescriptorAttribute = null;
            iGDropDownListItem oConditionTypeItem = null;
            // Chooses the default relationship from the rule's condition type that matches the
            // question: target assembly, target base unit or target part.
            switch (SourceQuestion.Type)
            {
                case SimpleRuleQuestionTypes.TargetAssembly:
                    oConditionTypeDescriptorAttribute = ConditionTypeDescriptorAttribute.GetAttribute(((SimpleRule)SourceRule).ConditionTypes.TargetAssemblyCondition);
                    oConditionTypeItem = new iGDropDownListItem(((SimpleRule)SourceRule).ConditionTypes.TargetAssemblyCondition, oConditionTypeDescriptorAttribute.VBDescription);
                    break;
                case SimpleRuleQuestionTypes.TargetBaseUnit:
                    oConditionTypeDescriptorAttribute = ConditionTypeDescriptorAttribute.GetAttribute(((SimpleRule)SourceRule).ConditionTypes.TargetBaseUnitCondition);
                    oConditionTypeItem = new iGDropDownListItem(((SimpleRule)SourceRule).ConditionTypes.TargetBaseUnitCondition, oConditionTypeDescriptorAttribute.VBDescription);
                    break;
                case SimpleRuleQuestionTypes.TargetPart:
                    oConditionTypeDescriptorAttribute = ConditionTypeDescriptorAttribute.GetAttribute(((SimpleRule)SourceRule).ConditionTypes.TargetPartCondition);
                    oConditionTypeItem = new iGDropDownListItem(((SimpleRule)SourceRule).ConditionTypes.TargetPartCondition, oConditionTypeDescriptorAttribute.VBDescription);
                    break;
            }
            // Looked up by text with the "=" fallback, as in the other row builders.
            row.Cells["Relationship"].DropDownControl.SelectedItem = row.Cells["Relationship"].DropDownControl.GetItemByText(oConditionTypeItem.Text);
            if (row.Cells["Relationship"].DropDownControl.SelectedItem == null)
            {
                oConditionTypeItem = new iGDropDownListItem(ConditionTypes.Equal, "=");
                row.Cells["Relationship"].DropDownControl.SelectedItem = row.Cells["Relationship"].DropDownControl.GetItemByText(oConditionTypeItem.Text);
            }
            row.Cells["Relationship"].Value = oConditionTypeItem.Value.ToString();

            iGDropDownList dl2 = new iGDropDownList();
            dl2.AutoSubstitution = true;
            iGDropDownListItem item2 = null;
            foreach (KeyValuePair<string, string> kvp in kvpItems)
            {
                // In these pairs the Key is the display text and the Value is the ID string, so
                // they are passed in swapped order to the item constructor.
                iGDropDownListItem item = new iGDropDownListItem(kvp.Value, kvp.Key);
                dl2.Items.Add(item);
                // The rule's stored ID for the question's kind is compared as a string with each
                // pair's Value; for example a TargetPartID of 7 selects the pair whose Value is
                // "7".
                if ((SourceQuestion.Type == SimpleRuleQuestionTypes.TargetAssembly && SourceRule.TargetAssemblyID.ToString() == kvp.Value) ||
                    (SourceQuestion.Type == SimpleRuleQuestionTypes.TargetBaseUnit && SourceRule.TargetBaseUnitID.ToString() == kvp.Value) ||
                    (SourceQuestion.Type == SimpleRuleQuestionTypes.TargetPart && SourceRule.TargetPartID.ToString() == kvp.Value))
                        item2 = item;
            }
            row.Cells["Value"].DropDownControl = dl2;
            row.Cells["Value"].DropDownControl.SelectedItem = item2;
            if (item2 != null && item2.Value != null)
                row.Cells["Value"].Value = item2.Value.ToString();

            // Completes the tag, giving for example "Secondary Targets\\Base Unit^<BOM
            // column>^<question type>".
            row.Tag = row.Tag + "^" + Convert.ToInt32(SourceQuestion.Type).ToString();
        }
    };
}
