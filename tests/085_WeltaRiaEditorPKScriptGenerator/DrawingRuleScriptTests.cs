using System.CodeDom;
using System.CodeDom.Compiler;
using System.IO;
using WeltaRiaEditor.PKScriptGenerator;
using Xunit;

namespace Suite.Tests
{
    public class DrawingRuleScriptTests
    {
        // The drawing script generator writes the rules' statements as VB, as DrawingScriptGenerator.GenerateDrawingScript does.
        private static string AsVB(CodeStatementCollection statements)
        {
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
            rule.FloatValue = 2.5;
            Assert.True(rule.IsRuleValid());

            string vb = AsVB(rule.GenerateSetParameterValueStatements());
            Assert.Contains("If DrawingInfo.Parameters.Contains(\"SillHeight\") Then", vb);
            Assert.Contains("DrawingInfo.Parameters.SetValue(\"SillHeight\", (DrawingInfo.Parameters.GetFloatValue(\"SillHeight\", 0) + CType(2.5R,Single)))", vb);
            Assert.Contains("DrawingInfo.Parameters.Add(\"SillHeight\", (DrawingInfo.Parameters.GetFloatValue(\"SillHeight\", 0) + CType(2.5R,Single)))", vb);
        }

        [Fact]
        public void AStringParameterTakesTheRulesTextAndARuleWithoutParameterIsInvalid()
        {
            SetParameterValueDrawingRule rule = new SetParameterValueDrawingRule();
            Assert.False(rule.IsRuleValid());
            rule.Parameter = new DrawingParametricParameter { BackendName = "Label", ValueType = ParametricParameterValueTypes.StringValue };
            rule.StringValue = "Egress";
            Assert.Contains("DrawingInfo.Parameters.SetValue(\"Label\", \"Egress\")", AsVB(rule.GenerateSetParameterValueStatements()));
        }
    }
}
