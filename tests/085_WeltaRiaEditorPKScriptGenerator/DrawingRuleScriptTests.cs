/*
 * Checks the VB that SetParameterValueDrawingRule writes for drawing scripts, and the sort of
 * RangeLookUpTableList through IBindingList. A helper wraps a rule's CodeDom statements in a
 * method named GetParameters and renders it with the VB code provider, so the tests match on
 * generated VB text. The sort test applies an ascending sort on Name, then checks the order,
 * IsSorted and a Reset notice.
 */
using System.CodeDom;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.IO;
using System.Linq;
using WeltaRiaEditor.PKScriptGenerator;
using Xunit;

namespace Suite.Tests
{
    public class DrawingRuleScriptTests
    {
        // The drawing script generator writes the rules' statements as VB, as DrawingScriptGenerator.GenerateDrawingScript does.
        private static string AsVB(CodeStatementCollection statements)
        {
            // GenerateCodeFromMember renders a whole member, not loose statements, so the
            // statements are placed in a method first.
            CodeMemberMethod method = new CodeMemberMethod { Name = "GetParameters" };
            method.Statements.AddRange(statements);
            StringWriter writer = new StringWriter();
            new Microsoft.VisualBasic.VBCodeProvider().GenerateCodeFromMember(method, writer, new CodeGeneratorOptions { BracingStyle = "C" });
            return writer.ToString();
        }

        [Fact]
        public void ASetParameterValueRuleWritesItsStatementsForTheDrawingScript()
        {
            SetParameterValueDrawingRule rule = new SetParameterValueDrawingRule();
            rule.Parameter = new DrawingParametricParameter { BackendName = "SillHeight", ValueType = ParametricParameterValueTypes.NumericValue };
            rule.Action = SRActions.PlusEquals;
            // With PlusEquals on a numeric parameter, 2.5 is added to the current float value,
            // read with 0 as the default. The asserts below show this.
            rule.FloatValue = 2.5;
            Assert.True(rule.IsRuleValid());

            string vb = AsVB(rule.GenerateSetParameterValueStatements());
            // Both the SetValue form and the Add form must appear, and each computes the same sum
            // cast to Single.
            Assert.Contains("If DrawingInfo.Parameters.Contains(\"SillHeight\") Then", vb);
            Assert.Contains("DrawingInfo.Parameters.SetValue(\"SillHeight\", (DrawingInfo.Parameters.GetFloatValue(\"SillHeight\", 0) + CType(2.5R,Single)))", vb);
            Assert.Contains("DrawingInfo.Parameters.Add(\"SillHeight\", (DrawingInfo.Parameters.GetFloatValue(\"SillHeight\", 0) + CType(2.5R,Single)))", vb);
        }

        [Fact]
        public void AStringParameterTakesTheRulesTextAndARuleWithoutParameterIsInvalid()
        {
            SetParameterValueDrawingRule rule = new SetParameterValueDrawingRule();
            // A new rule has no parameter, so it must be invalid before one is set.
            Assert.False(rule.IsRuleValid());
            rule.Parameter = new DrawingParametricParameter { BackendName = "Label", ValueType = ParametricParameterValueTypes.StringValue };
            rule.StringValue = "Egress";
            // A string parameter gets the text as a quoted literal, with no arithmetic.
            Assert.Contains("DrawingInfo.Parameters.SetValue(\"Label\", \"Egress\")", AsVB(rule.GenerateSetParameterValueStatements()));
        }

        // The range tables of a price book, bound to a grid and sorted by a column: tables with no name come first,
        // tables of the same name count as sorted, and the grid is told to redraw.
        [Fact]
        public void SortingRangeTablesByNameTellsTheGridAndCountsEqualNamesAsSorted()
        {
            RangeLookUpTableList tables = new RangeLookUpTableList();
            // Eight tables, of which four have no name and two share "Sill".
            foreach (string name in new[] { "Sill", null, "Head", "Sill", null, "Jamb", null, null })
                tables.Add(new RangeLookUpTable(0, name, "Width"));
            bool reset = false;
            // The |= keeps reset true once any Reset has arrived, even if other change notices
            // follow.
            tables.ListChanged += (sender, e) => reset |= e.ListChangedType == ListChangedType.Reset;

            ((IBindingList)tables).ApplySort(TypeDescriptor.GetProperties(typeof(RangeLookUpTable))["Name"], ListSortDirection.Ascending);

            // The four unnamed tables come first, then names in order, with the two "Sill" tables
            // last.
            Assert.Equal(new[] { null, null, null, null, "Head", "Jamb", "Sill", "Sill" }, tables.Select(t => t.Name));
            Assert.True(((IBindingList)tables).IsSorted);
            Assert.True(reset);
        }
    }
}
