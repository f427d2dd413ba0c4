/*
 * Builds a VB.NET drawing-logic script from drawing rules with CodeDom and stores its text in the
 * database. GenerateGeneratedDrawingScriptCompileUnit assembles one class deriving from
 * NonCS_DrawingLogic, holding two generated overrides, GetParametricName and GetParameters, plus
 * snippet members rendered from the window, GA and wrap variable sets that this class inherits.
 * GenerateDrawingScript turns that compile unit into VB text, and SaveToLibrary writes the text
 * into the PKLibrary row whose ID is PKLIBRARYID_DRAWING. At run time the generated
 * GetParametricName evaluates the parametric rules in order, and GetParameters evaluates only the
 * parameter rules grouped under the DrawingInfo.ParametricName value.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data.SqlClient;
using System.IO;
using System.CodeDom;
using System.CodeDom.Compiler;

using WeltaRiaEditor;
using WeltaRia;

namespace WeltaRiaEditor.PKScriptGenerator
{
	class DrawingScriptGenerator : SimpleRuleScriptGenerator
	{
        /// <summary>
        /// Row ID in PKLibrary that SaveToLibrary updates; only this row's Script column is
        /// written.
        /// </summary>
        public const Int32 PKLIBRARYID_DRAWING = 150;

        /// <summary>
        /// Doubles each single quote so the text can sit inside a T-SQL string literal, e.g. O'Neil
        /// becomes O''Neil; a null SourceString throws on Replace.
        /// </summary>
        public static String GetSQLSafeString(String SourceString)
        {
            String sReturnValue = SourceString;
            sReturnValue = sReturnValue.Replace("'", "''");
            return sReturnValue;
        }

		public DrawingScriptGenerator(String sPPlusConnection) : base(sPPlusConnection)
		{
			// Runs the base Clear once the base constructor has stored the connection string.
			Clear();
		}

		public bool SaveToLibrary(String Script)
		{
			bool bSucceeded = true;
			
			try
			{
			SqlConnection SQLConnection = new SqlConnection(m_sPPlusConn);
				SQLConnection.Open();

				// Update the script to PKLibrary
				SqlCommand SQLCmd = new SqlCommand("UPDATE PKLibrary SET Script = @Script WHERE ID = " + PKLIBRARYID_DRAWING.ToString(), SQLConnection);
				SQLCmd.Parameters.AddWithValue("@Script", Script);

				// ExecuteNonQuery returns the number of affected rows, so 0 means no PKLibrary row
				// has ID 150 and the save is reported as failed.
				if (SQLCmd.ExecuteNonQuery() <= 0)
				{
					bSucceeded = false;
				}
				
				SQLConnection.Close();
			}

			catch
			{
				bSucceeded = false;
			}
			return bSucceeded;
		}

        /// <summary>
        /// Create PK Script using the CompileUnit
        /// </summary>
        /// <param name="DrawingScriptUnit"></param>
        /// <returns></returns>
        public String GenerateDrawingScript( CodeCompileUnit DrawingScriptUnit)
        {
            String sReturnValue = "";


            // Convert CodeDom to Native language  
            CodeDomProvider Provider = new Microsoft.VisualBasic.VBCodeProvider();
            // The script is always emitted as VB.NET through VBCodeProvider, with these options
            // applied.
            CodeGeneratorOptions Options = new CodeGeneratorOptions();
            StringWriter StrWrite = new StringWriter();


            Options.BracingStyle = "C";

            // Create Statements based on CodeDom
            Provider.GenerateCodeFromCompileUnit(DrawingScriptUnit, StrWrite, Options);

            // Generated code, VB.Net based
            sReturnValue = StrWrite.ToString();

            // Removes the Option Strict and Option Explicit lines from the generated text, leaving
            // empty lines where they stood; each On and Off form is replaced separately.
            sReturnValue = sReturnValue.Replace("Option Strict On", "");
            sReturnValue = sReturnValue.Replace("Option Strict Off", "");
            sReturnValue = sReturnValue.Replace("Option Explicit On", "");
            sReturnValue = sReturnValue.Replace("Option Explicit Off", "");

            return sReturnValue;

        }	  

        /// <summary>
        /// Create CodeCompileUnit
        /// </summary>
        public CodeCompileUnit GenerateGeneratedDrawingScriptCompileUnit(IEnumerable<SetParametricDrawingRule> SetParametricRules, IDictionary<string, List<SetParameterValueDrawingRule>> ParametricToParametersBinding)
        {
            // The unit holds one unnamed namespace, so the class is emitted at the root with the
            // imports below as Imports statements.
            CodeCompileUnit retCompileUnit = new CodeCompileUnit();

            // Namespace Definition
            CodeNamespace Ns = new CodeNamespace();

            // Class Declaration
            CodeTypeDeclaration GenScript = new CodeTypeDeclaration("GeneratedScript_Drawing");

            // Insert Namespace Imports
            Ns.Imports.Add(new CodeNamespaceImport("System"));
            Ns.Imports.Add(new CodeNamespaceImport("ZALDETIA"));
            Ns.Imports.Add(new CodeNamespaceImport("WeltaRia"));
            Ns.Imports.Add(new CodeNamespaceImport("System.Collections"));
            Ns.Imports.Add(new CodeNamespaceImport("System.Collections.Generic"));
            Ns.Imports.Add(new CodeNamespaceImport("WeltaRia.PKLibrary.CommonConstants"));

            // Insert Class attributes
            GenScript.IsClass = true;

            // Base Type inheritance
            GenScript.BaseTypes.Add(new CodeTypeReference("NonCS_DrawingLogic"));


            // User Defined Methods
            GenScript.Members.Add(GenerateGetParametricNameMethodOverride(SetParametricRules));
            GenScript.Members.Add(GenerateGetParametersMethodOverride(ParametricToParametersBinding));

            // Each variable set renders its own script text, inserted verbatim as a snippet
            // member; CodeDom does not check it, so it must already be valid VB.
            GenScript.Members.Add(new CodeSnippetTypeMember(m_WindowVariables.ToScript().Script));
            GenScript.Members.Add(new CodeSnippetTypeMember(m_GAVariables.ToScript().Script));
            GenScript.Members.Add(new CodeSnippetTypeMember(m_WrapVariables.ToScript().Script));

            Ns.Types.Add(GenScript);

            retCompileUnit.Namespaces.Add(Ns);

            return retCompileUnit;
        }

        /// <summary>
        /// Generate Code for overriden GetParametricName method
        /// </summary>
        public CodeMemberMethod GenerateGetParametricNameMethodOverride(IEnumerable<SetParametricDrawingRule> SetParametricRules)
        {
            // Builds a public override taking an AWindow and a DrawingInformation, and first calls
            // the base GetParametricName with the same two arguments before any rule code runs.
            CodeMemberMethod retGetParamNameMethod = new CodeMemberMethod();
            StringBuilder CodeToExecute = null;

            // Attributes
            retGetParamNameMethod.Name = "GetParametricName";
            retGetParamNameMethod.Parameters.Add(new CodeParameterDeclarationExpression(new CodeTypeReference("AWindow"), PARAM_WINDOW));
            retGetParamNameMethod.Parameters.Add(new CodeParameterDeclarationExpression(new CodeTypeReference("DrawingInformation"), "DrawingInfo"));
            // Marks DrawingInfo, the last parameter, as ByRef, so values the rules set on it reach
            // the caller of the generated method.
            retGetParamNameMethod.Parameters[retGetParamNameMethod.Parameters.Count - 1].Direction = FieldDirection.Ref;

            retGetParamNameMethod.Attributes = (MemberAttributes.Public | MemberAttributes.Override);

            // Method Body
            retGetParamNameMethod.Statements.Add(new CodeMethodInvokeExpression(new CodeMethodReferenceExpression(new CodeBaseReferenceExpression(), "GetParametricName"), new CodeArgumentReferenceExpression(PARAM_WINDOW), new CodeArgumentReferenceExpression("DrawingInfo")));


            CodeToExecute = new StringBuilder();
            // SetWrapGAppFromWindow appends its code to the builder, which is emitted as one raw
            // statement ahead of the wrapper declarations that build objects from the VAR_WINDOW,
            // VAR_WRAP and VAR_GA variables.
            SetWrapGAppFromWindow(CodeToExecute);
            retGetParamNameMethod.Statements.Add(new CodeSnippetStatement(CodeToExecute.ToString()));


            // Declare Window Varaible
            retGetParamNameMethod.Statements.Add(new CodeVariableDeclarationStatement(new CodeTypeReference(m_WindowVariables.ClassName), VAR_PROPS_WIN, new CodeObjectCreateExpression(new CodeTypeReference(m_WindowVariables.ClassName), new CodeVariableReferenceExpression(VAR_WINDOW))));

            // Declare Wrap Variable
            retGetParamNameMethod.Statements.Add(new CodeVariableDeclarationStatement(new CodeTypeReference(m_WrapVariables.ClassName), VAR_PROPS_WRAP, new CodeObjectCreateExpression(new CodeTypeReference(m_WrapVariables.ClassName), new CodeVariableReferenceExpression(VAR_WRAP))));

            // Declare GA Variable
            retGetParamNameMethod.Statements.Add(new CodeVariableDeclarationStatement(new CodeTypeReference(m_GAVariables.ClassName), VAR_PROPS_GA, new CodeObjectCreateExpression(new CodeTypeReference(m_GAVariables.ClassName), new CodeVariableReferenceExpression(VAR_GA))));

            // Declare Condition Variable
            retGetParamNameMethod.Statements.Add(new CodeVariableDeclarationStatement(new CodeTypeReference(typeof(bool)), VAR_CONDITION));

            // For each rule, in enumeration order, emits GenerateCondition's text as a raw
            // statement followed by an If on the one shared condition variable that runs the
            // rule's set-parametric statements. The Ifs are not chained with Else, so every rule
            // whose condition holds runs, and a later rule can overwrite what an earlier one set.
            // With no rules the method only calls the base and declares its variables.
            foreach (var drawingRule in SetParametricRules)
            {
                CodeStatementCollection currentRuleCollection = new CodeStatementCollection();
                CodeConditionStatement cs = new CodeConditionStatement();

                // The condition text is emitted just before its If, so the If tests the value as
                // it stands after that rule's snippet.
                currentRuleCollection.Add(new CodeSnippetStatement(GenerateCondition(drawingRule)));
                cs.Condition = new CodeVariableReferenceExpression(VAR_CONDITION);
                cs.TrueStatements.AddRange(drawingRule.GenerateSetParametricStatements());

                retGetParamNameMethod.Statements.AddRange(currentRuleCollection);
                retGetParamNameMethod.Statements.Add(cs);
            }
			

            return retGetParamNameMethod;
        }

        /// <summary>
        /// Generate Code for overriden GetParameters method
        /// </summary>        
        public CodeMemberMethod GenerateGetParametersMethodOverride(IDictionary<string, List<SetParameterValueDrawingRule>> ParametricToParametersBinding)
        {
            // Same signature, base call, ByRef DrawingInfo and variable declarations as the
            // generated GetParametricName, so rule snippets can use the same variable names in
            // both methods.
            CodeMemberMethod retGetParametersMethod = new CodeMemberMethod();
            StringBuilder CodeToExecute = null;

            // Attributes
            retGetParametersMethod.Name = "GetParameters";
            retGetParametersMethod.Parameters.Add(new CodeParameterDeclarationExpression(new CodeTypeReference("AWindow"), PARAM_WINDOW));
            retGetParametersMethod.Parameters.Add(new CodeParameterDeclarationExpression(new CodeTypeReference("DrawingInformation"), "DrawingInfo"));
            retGetParametersMethod.Parameters[retGetParametersMethod.Parameters.Count - 1].Direction = FieldDirection.Ref;

            retGetParametersMethod.Attributes = (MemberAttributes.Public | MemberAttributes.Override);

            // Method Body
            retGetParametersMethod.Statements.Add(new CodeMethodInvokeExpression(new CodeMethodReferenceExpression(new CodeBaseReferenceExpression(), "GetParameters"), new CodeArgumentReferenceExpression(PARAM_WINDOW), new CodeArgumentReferenceExpression("DrawingInfo")));


            CodeToExecute = new StringBuilder();
            SetWrapGAppFromWindow(CodeToExecute);
            retGetParametersMethod.Statements.Add(new CodeSnippetStatement(CodeToExecute.ToString()));

            // Declare Window Varaible
            retGetParametersMethod.Statements.Add(new CodeVariableDeclarationStatement(new CodeTypeReference(m_WindowVariables.ClassName), VAR_PROPS_WIN, new CodeObjectCreateExpression(new CodeTypeReference(m_WindowVariables.ClassName), new CodeVariableReferenceExpression(VAR_WINDOW))));

            // Declare Wrap Variable
            retGetParametersMethod.Statements.Add(new CodeVariableDeclarationStatement(new CodeTypeReference(m_WrapVariables.ClassName), VAR_PROPS_WRAP, new CodeObjectCreateExpression(new CodeTypeReference(m_WrapVariables.ClassName), new CodeVariableReferenceExpression(VAR_WRAP))));

            // Declare GA Variable
            retGetParametersMethod.Statements.Add(new CodeVariableDeclarationStatement(new CodeTypeReference(m_GAVariables.ClassName), VAR_PROPS_GA, new CodeObjectCreateExpression(new CodeTypeReference(m_GAVariables.ClassName), new CodeVariableReferenceExpression(VAR_GA))));

            // Declare Condition Variable
            retGetParametersMethod.Statements.Add(new CodeVariableDeclarationStatement(new CodeTypeReference(typeof(bool)), VAR_CONDITION));

            // Emits one outer If per dictionary entry, testing DrawingInfo.ParametricName equal to
            // the key, so only the rules bound to the parametric name chosen earlier run. For
            // example, a key "A" with three rules becomes one If containing three
            // condition-snippet and If pairs. Outer Ifs are separate, not Else-If, and follow the
            // dictionary's enumeration order.
            foreach (KeyValuePair<string, List<SetParameterValueDrawingRule>> ParamRulePair in ParametricToParametersBinding)
            {
                CodeConditionStatement MainCondition = new CodeConditionStatement();
                MainCondition.Condition = new CodeBinaryOperatorExpression(new CodePropertyReferenceExpression(new CodeArgumentReferenceExpression("DrawingInfo"), "ParametricName"), CodeBinaryOperatorType.ValueEquality, new CodePrimitiveExpression(ParamRulePair.Key));

                // Inside an entry, rules are emitted in list order, each with its own condition
                // snippet and If on the shared condition variable, as in GetParametricName.
                foreach (var drawingRule in ParamRulePair.Value)
                {
                    CodeStatementCollection currentRuleCollection = new CodeStatementCollection();
                    CodeConditionStatement cs = new CodeConditionStatement();

                    currentRuleCollection.Add(new CodeSnippetStatement(GenerateCondition(drawingRule)));
                    cs.Condition = new CodeVariableReferenceExpression(VAR_CONDITION);
                    cs.TrueStatements.AddRange(drawingRule.GenerateSetParameterValueStatements());

                    MainCondition.TrueStatements.AddRange(currentRuleCollection);
                    MainCondition.TrueStatements.Add(cs);
                }

                // An entry with an empty list still emits its outer If, just with an empty body.
                retGetParametersMethod.Statements.Add(MainCondition);
            }
			

            return retGetParametersMethod;
        }
	}
}
