/*
 * Builds and runs the SQL INSERT that stores the pricing-specific or drawing-specific part of a
 * rule as one row, linked to the rule's simple-rule row by SimpleRuleID. Each method collects
 * column names and value text in two parallel lists, adding to both in lockstep so the nth field
 * always matches the nth value, then joins them into one INSERT statement. Optional numeric
 * settings that are zero, unset or absent are written as the literal NULL. The new row's ID comes
 * from a max-ID helper before the insert and is handed back through the out parameter even when
 * the insert fails. The bool result is true only when the statement reports at least one affected
 * row.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Globalization;

namespace WeltaRiaEditor.TemplatesLogicCore
{
    public partial class CoreRoutines
    {
        #region Pricing and Miscillaneous Rules
        /// <summary>
        /// Add a Pricing Rule to SQL
        /// </summary>
        public static bool AddPricingRule(PKScriptGenerator.PricingRule SourceRule, out string NewID)
        {
            NewID = "";
            // The two price-mod property columns exist only from schema version 41 onward; below
            // that they are left out of the insert entirely rather than set to NULL, so the
            // statement stays valid on older databases.
            bool supportsNewProperties = (int)PKScriptGenerator.DataAccess.DBSchema(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection) >= 41;
            
            List<string> Fields = new List<string>();
            List<string> Values = new List<string>();
            Fields.Add("ID");
            // The ID is fetched before the statement is built and written as the ID column; the
            // same text is what the caller receives through NewID.
            NewID = GetPricingRuleMaxID();
            Values.Add(NewID);

            Fields.Add("PricebookID");
            Values.Add(SourceRule.PriceBookID.ToString());

            Fields.Add("SimpleRuleID");
            // SourceRule.ID must already hold the saved simple-rule ID, which is why SaveRule
            // assigns it before calling this method.
            Values.Add(SourceRule.ID.ToString());

            // Any ID of zero or below counts as "not chosen" and becomes NULL; the same rule
            // applies to the price book, value price mod, pricing variable and lookup IDs below.
            if (SourceRule.TargetPriceModID > 0)
            {
                Fields.Add("TargetPriceModID");
                Values.Add(SourceRule.TargetPriceModID.ToString());
            }
            else
                {
                    Fields.Add("TargetPriceModID");
                    Values.Add("NULL");
                }

            if (supportsNewProperties)
            {
                Fields.Add("TargetPriceModProperty");
                // The property is written only alongside a chosen price mod; with TargetPriceModID
                // 0 it becomes NULL whatever the property holds. The enum is stored as its integer
                // value.
                Values.Add((SourceRule.TargetPriceModID > 0) ? Convert.ToInt32(SourceRule.TargetPriceModProperty).ToString() : "NULL");
            }


             if (SourceRule.TargetPriceBookID > 0)
            {
                Fields.Add("TargetPriceBookID");
                Values.Add(SourceRule.TargetPriceBookID.ToString());
            }
             else
             {
                 Fields.Add("TargetPriceBookID");
                 Values.Add("NULL");
             }
             if (SourceRule.ValuePriceModID > 0)
            {
                Fields.Add("ValuePriceModID");
                Values.Add(SourceRule.ValuePriceModID.ToString());
            }
             else
             {
                 Fields.Add("ValuePriceModID");
                 Values.Add("NULL");
             }

            if (supportsNewProperties)
            {
                Fields.Add("ValuePriceModProperty");
                Values.Add((SourceRule.ValuePriceModID > 0) ? Convert.ToInt32(SourceRule.ValuePriceModProperty).ToString() : "NULL");
            }
            // NotSet maps to NULL; every other enum value is stored as its integer.
            if (SourceRule.ValueStandardPricingVariable != PKScriptGenerator.PricingStandardVariables.NotSet)
            {
                Fields.Add("ValueStandardPricingVariable");
                Values.Add(Convert.ToInt32(SourceRule.ValueStandardPricingVariable).ToString());
            }
            else
            {
                Fields.Add("ValueStandardPricingVariable");
                Values.Add("NULL");
            }
            if (SourceRule.ValuePricingVariableID > 0)
            {
                Fields.Add("ValuePricingVariableID");
                Values.Add(SourceRule.ValuePricingVariableID.ToString());
            }
            else
            {
                Fields.Add("ValuePricingVariableID");
                Values.Add("NULL");
            }
            if (SourceRule.ValuePricingLookupID > 0)
            {
                Fields.Add("ValuePricingLookupID");
                Values.Add(SourceRule.ValuePricingLookupID.ToString());
            }
            else
            {
                Fields.Add("ValuePricingLookupID");
                Values.Add("NULL");
            }

            // Both a missing function object and one whose ID is zero or below give NULL.
            if (SourceRule.CustomValueFunction != null && SourceRule.CustomValueFunction.ID > 0)
            {
                Fields.Add("CustomValueFunctionID");
                Values.Add(SourceRule.CustomValueFunction.ID.ToString());
            }
            else
            {
                Fields.Add("CustomValueFunctionID");
                Values.Add("NULL");
            }

            // Presence is decided by the MultiplierExists flag, not by the value, so a flagged
            // multiplier of 0 is stored as 0 rather than NULL.
            if (SourceRule.MultiplierExists)
            {
                Fields.Add("Multiplier");
                // The invariant culture is used so the text placed in the SQL does not depend on
                // the machine's regional settings.
                Values.Add(SourceRule.Multiplier.ToString(CultureInfo.InvariantCulture));
            }
            else
            {
                Fields.Add("Multiplier");
                Values.Add("NULL");
            }

            // Unlike the multiplier, the adder uses its value as the test: Adder 0 is stored as
            // NULL, while Adder -2.5 is written as -2.5.
            if (SourceRule.Adder != 0)
            {
                Fields.Add("Adder");
                Values.Add(SourceRule.Adder.ToString(CultureInfo.InvariantCulture));
            }
            else
            {
                Fields.Add("Adder");
                Values.Add("NULL");
            }

            // None is stored as NULL; any other direction is stored as its enum integer.
            if (SourceRule.RoundingDirection != PKScriptGenerator.RoundingDirections.None)
            {
                Fields.Add("RoundingDirection");
                Values.Add(Convert.ToInt32(SourceRule.RoundingDirection).ToString());
            }
            else
            {
                Fields.Add("RoundingDirection");
                Values.Add("NULL");
            }
            // A precision of zero or less is stored as NULL.
            if (SourceRule.RoundingPrecision > 0)
            {
                Fields.Add("RoundingPrecision");
                Values.Add(SourceRule.RoundingPrecision.ToString(CultureInfo.InvariantCulture));
            }
            else
            {
                Fields.Add("RoundingPrecision");
                Values.Add("NULL");
            }
            // Produces text such as INSERT INTO PricingRules (ID, PricebookID, SimpleRuleID, ...)
            // VALUES (12, 3, 40, ...); adding a column means adding to both lists at the same
            // point.
            string Sql = "";
            Sql += "INSERT INTO PricingRules ";
            Sql += "(" + string.Join(", ", Fields.ToArray()) + ")";
            Sql += " VALUES ";
            Sql += "(" + string.Join(", ", Values.ToArray()) + ")";

            if (SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql) > 0)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Every column is added in every case, in a fixed order; only the values change with
        /// DrawingRuleType. The subclass casts rely on DrawingRuleType matching the object's actual
        /// type, otherwise they throw InvalidCastException.
        /// </summary>
        public static bool AddDrawingRule(PKScriptGenerator.ADrawingRule SourceRule, out string NewID)
        {
            NewID = "";
            List<string> Fields = new List<string>();
            List<string> Values = new List<string>();
            Fields.Add("ID");
            NewID = GetDrawingRuleMaxID();
            Values.Add(NewID);
            Fields.Add("SimpleRuleID");
            Values.Add(SourceRule.ID.ToString());
            Fields.Add("DrawingRuleType");
            Values.Add(Convert.ToInt32(SourceRule.DrawingRuleType).ToString());
            Fields.Add("StandardRule");
            Values.Add(Convert.ToInt32(SourceRule.StandardRule).ToString());
            Fields.Add("TargetParametric");
            // For SetParametric the target is the rule's own parametric; for SetParameterValue it
            // is the parametric the chosen parameter is assigned to; any other type stores NULL.
            if (SourceRule.DrawingRuleType == PKScriptGenerator.DrawingRuleTypes.SetParametric)
            {
                Values.Add(((PKScriptGenerator.SetParametricDrawingRule)
                    SourceRule).Parametric.ID.ToString());
            }
            else if (SourceRule.DrawingRuleType == PKScriptGenerator.DrawingRuleTypes.SetParameterValue)
            {
                Values.Add(((PKScriptGenerator.SetParameterValueDrawingRule)
                    SourceRule).Parameter.AssignedParametric.ID.ToString());
            }
            else
            {
                Values.Add("NULL");
            }
            Fields.Add("TargetParametricParameter");
            if (SourceRule.DrawingRuleType == PKScriptGenerator.DrawingRuleTypes.SetParameterValue)
            {
                Values.Add(((PKScriptGenerator.SetParameterValueDrawingRule)
                    SourceRule).Parameter.ID.ToString());
            }
            else
            {
                Values.Add("NULL");
            }
            Fields.Add("ParameterStringValue");
            // The && short-circuits, so the cast to SetParameterValueDrawingRule only happens for
            // that rule type. An empty string value is stored as NULL; otherwise the text is
            // passed through GetSQLSafeString and wrapped in single quotes.
            if (SourceRule.DrawingRuleType == PKScriptGenerator.DrawingRuleTypes.SetParameterValue &&
                ((PKScriptGenerator.SetParameterValueDrawingRule)
                    SourceRule).StringValue.Length > 0)
            {
                Values.Add("'" + GetSQLSafeString(((PKScriptGenerator.SetParameterValueDrawingRule)
                    SourceRule).StringValue)+"'");
            }
            else
            {
                Values.Add("NULL");
            }
            Fields.Add("ParameterFloatValue");
            // Every SetParameterValue rule gets a float value, including 0, written with the
            // invariant culture so the decimal separator is always a dot.
            if (SourceRule.DrawingRuleType == PKScriptGenerator.DrawingRuleTypes.SetParameterValue)
            {
                Values.Add(((PKScriptGenerator.SetParameterValueDrawingRule)
                    SourceRule).FloatValue.ToString(CultureInfo.InvariantCulture));
            }
            else
            {
                Values.Add("NULL");
            }

            string Sql = "";
            Sql += "INSERT INTO DrawingRules ";
            Sql += "(" + string.Join(", ", Fields.ToArray()) + ")";
            Sql += " VALUES ";
            Sql += "(" + string.Join(", ", Values.ToArray()) + ")";

            // As with pricing rules, success means the insert reported at least one affected row.
            if (SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql) > 0)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion
    }
}
