/*
 * Generates VB script functions for bill-of-materials rules. Each one loads the rules of a single
 * type from the database and emits a Select Case over the target ID, with one If block per
 * distinct condition. Each public Generate method only fixes the signature, parameter names, a
 * Clear suffix, the custom-condition argument and which IDs history calls can pass, then hands off
 * to one of two builders: exclusion functions return a Boolean, value functions return a String.
 * Each case body is built into its own buffer first, because generating conditions and actions
 * sets the Used flags that decide which declarations go above it. The returned list holds the
 * variable-container scripts of every case, then the function itself.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data.SqlClient;

namespace WeltaRiaEditor.PKScriptGenerator
{
	/// <summary>
	/// Adds BOM-specific function builders and extra target conditions to the simple-rule
	/// generator. Indentation, containers and scratch variables live in instance fields that every
	/// generation method reads and resets.
	/// </summary>
	internal class BOMScriptGenerator : SimpleRuleScriptGenerator
	{
		#region Constructor

		/// <summary>
		/// Nothing is loaded here; the first generation call creates the support records from the
		/// base's connection string.
		/// </summary>
		public BOMScriptGenerator(string sPPlusConnection)
			: base(sPPlusConnection)
		{
		}

		#endregion

		#region Stuff needed for certain value-object GenerateScript functions

		/// <summary>
		/// Parameter names of the generated VB signatures. They are written as the Select Case
		/// subject and as ID arguments of history calls, so they must match the names spelled out
		/// in each method declaration string.
		/// </summary>
		private const string PARAM_ASSEMBLY_ID = "AssemblyID";
		private const string PARAM_INSTR_ID = "InstructionID";
		private const string PARAM_PART_ID = "PartID";
		private const string PARAM_RCODE_ID = "RoutingCodeID";
		/// <summary>
		/// Names of locals in the generated code. VAR_RC must equal the 'rc' declared by both
		/// builders, because history calls pass it as the current result.
		/// </summary>
		private const string VAR_RC = "rc";
		private const string VAR_TMPVAL = "sVal";
		private const string VAR_TMP_PRICE_RC = "tmpReturnCode";
		/// <summary>
		/// Name of the generated attributes object. It matches the 'oAttributes' that the value
		/// generators write into m_sCustomConditionParams and that value actions pass to custom and
		/// virtual functions.
		/// </summary>
		private const string VAR_BOMATTR = "oAttributes";

		/// <summary>
		/// Created on first use and kept for the life of the instance, so every later generation
		/// reuses the same records.
		/// </summary>
		private BOMSupportRecords m_SupportRecs;
		/// <summary>
		/// Scratch variables of the generated value function. fRC and fVal hold parsed numbers for
		/// arithmetic and rounding, oAttributes holds the lookup attributes, and sAttr1 to sAttr3
		/// hold lookup key parts. A declaration is written only for those whose Used flag was set.
		/// </summary>
		private ScriptVariable m_VarFRC;
		private ScriptVariable m_VarFVal;
		private ScriptVariable m_VarBomAttr;
		private ScriptVariable m_VarAttr1;
		private ScriptVariable m_VarAttr2;
		private ScriptVariable m_VarAttr3;
		/// <summary>
		/// True when the standard version is above 2.0.1006.0. Value scripts then declare an oRule
		/// object, stamp it per condition group, and route question lookups through
		/// CSRuleVariableValue.
		/// </summary>
		private bool m_bApplyRuleVariableOverride;

		/// <summary>
		/// Recreates the scratch variables on every reset, so their Used flags start false in each
		/// case and a case only declares what its own code marked.
		/// </summary>
		protected override void Clear(string Suffix, bool ResetIndentation)
		{
			//need to create new variables because script is not being executed at same time as GenerateScript functions are being executed
			base.Clear(Suffix, ResetIndentation);
			m_VarFRC = new ScriptVariable("fRC", "Single", "0.0F", null);
			m_VarFVal = new ScriptVariable("fVal", "Single", "0.0F", null);
			m_VarBomAttr = new ScriptVariable(VAR_BOMATTR, "BOMLookupRoutineAttributes", null, null);
			m_VarAttr1 = new ScriptVariable("sAttr1", "String", null, null);
			m_VarAttr2 = new ScriptVariable("sAttr2", "String", null, null);
			m_VarAttr3 = new ScriptVariable("sAttr3", "String", null, null);
			// The comparison is strict: '2.0.1006.0' gives false and '2.0.1007.0' gives true. An
			// empty or null version gives false without parsing, while a non-empty string that is
			// not a valid version makes the Version constructor throw.
			m_bApplyRuleVariableOverride = (!string.IsNullOrEmpty(m_sStdPKVersion)) && (new Version(m_sStdPKVersion) > new Version(2, 0, 1006, 0));
		}

		#endregion

		#region Function: Window exclusion rule

		//Function: Window exclusion rule
		public List<ScriptComponent> GenerateWindowPartInstrExclusionScript()
		{
			// Custom conditions in window exclusion functions receive the SourceWindow parameter
			// through this constructor call text.
			this.m_sCustomConditionParams = "new CustomWindowBOMExclusionConditionParam(SourceWindow)";
			string sMethodDecl = "Public Overrides Function CSAssemblyPartInstructionFiltering(" +
								 "ByVal SourceWindow As AWindow, " +
								 "ByVal AssemblyID As Integer, " +
								 "ByVal PartID As Integer, " +
								 "ByVal InstructionID As Integer) As Boolean";
			string sSourceParam = PARAM_WINDOW;
			string sTargetParam = PARAM_INSTR_ID;
			string sClearSuffix = "WNPIE";

			// History flags mirror the signature: each ID that is a parameter is passed by name to
			// history calls, and the others become -1.
			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasPart = true;
			historyGenerator.HasInstruction = true;

			// Switches on InstructionID, so each case covers one instruction beneath a part of an
			// assembly.
			return GenerateExclusionScriptGeneralized(
				SimpleRuleTypes.WindowPartInstrExclusion,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, historyGenerator);
		}

		/// <summary>
		/// Same pattern as the part-instruction filter, minus PartID, so history calls pass -1 for
		/// the part.
		/// </summary>
		public List<ScriptComponent> GenerateWindowAssmInstrExclusionScript()
		{
			this.m_sCustomConditionParams = "new CustomWindowBOMExclusionConditionParam(SourceWindow)";
			string sMethodDecl = "Public Overrides Function CSAssemblyInstructionFiltering(" +
								 "ByVal SourceWindow As AWindow, " +
								 "ByVal AssemblyID As Integer, " +
								 "ByVal InstructionID As Integer) As Boolean";
			string sSourceParam = PARAM_WINDOW;
			string sTargetParam = PARAM_INSTR_ID;
			string sClearSuffix = "WNAIE";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasInstruction = true;

			// Assembly-instruction exclusions get an AssemblyID clause from
			// GenerateSingleExtraCondition when a rule names a target assembly.
			return GenerateExclusionScriptGeneralized(
				SimpleRuleTypes.WindowAssmInstrExclusion,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, historyGenerator);
		}

		/// <summary>
		/// Switches on RoutingCodeID; only the assembly and routing code IDs reach history calls.
		/// </summary>
		public List<ScriptComponent> GenerateWindowRoutingCodeExclusionScript()
		{
			this.m_sCustomConditionParams = "new CustomWindowBOMExclusionConditionParam(SourceWindow)";
			string sMethodDecl = "Public Overrides Function CSAssemblyRoutingCodeFiltering(" +
								 "ByVal SourceWindow As AWindow, " +
								 "ByVal AssemblyID As Integer, " +
								 "ByVal RoutingCodeID As Integer) As Boolean";
			string sSourceParam = PARAM_WINDOW;
			string sTargetParam = PARAM_RCODE_ID;
			string sClearSuffix = "WNRCE";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasRoutingCode = true;

			return GenerateExclusionScriptGeneralized(
				SimpleRuleTypes.WindowRoutingCodeExclusion,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, historyGenerator);
		}

		/// <summary>
		/// Switches on PartID within an assembly; instruction and routing code go to history as -1.
		/// </summary>
		public List<ScriptComponent> GenerateWindowPartExclusionScript()
		{
			this.m_sCustomConditionParams = "new CustomWindowBOMExclusionConditionParam(SourceWindow)";
			string sMethodDecl = "Public Overrides Function CSAssemblyPartFiltering(" +
									"ByVal SourceWindow As AWindow, " +
									"ByVal AssemblyID As Integer, " +
									"ByVal PartID As Integer) As Boolean";
			string sSourceParam = PARAM_WINDOW;
			string sTargetParam = PARAM_PART_ID;
			string sClearSuffix = "WNPE";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasPart = true;

			return GenerateExclusionScriptGeneralized(
				SimpleRuleTypes.WindowPartExclusion,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, historyGenerator);
		}

		/// <summary>
		/// Switches on AssemblyID itself, so the case label and the history assembly argument are
		/// the same parameter.
		/// </summary>
		public List<ScriptComponent> GenerateWindowAssemblyExclusionScript()
		{
			this.m_sCustomConditionParams = "new CustomWindowBOMExclusionConditionParam(SourceWindow)";
			string sMethodDecl = "Public Overrides Function CSAssemblyFiltering(" +
								 "ByVal SourceWindow As AWindow, " +
								 "ByVal AssemblyID As Integer) As Boolean";
			string sSourceParam = PARAM_WINDOW;
			string sTargetParam = PARAM_ASSEMBLY_ID;
			string sClearSuffix = "WNAE";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;

			return GenerateExclusionScriptGeneralized(
				SimpleRuleTypes.WindowAssemblyExclusion,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, historyGenerator);
		}

		#endregion

		#region Function: Wrapping exclusion rule

		//Function: Wrapping exclusion rule
		public List<ScriptComponent> GenerateWrappingPartInstrExclusionScript()
		{
			// Wrapping variants take SourceCommon instead of a window. The builder then emits the
			// common-to-window setup and registers custom-condition variables in the wrapping
			// container.
			this.m_sCustomConditionParams = "new CustomWrappingBOMExclusionConditionParam(SourceCommon)";
			string sMethodDecl = "Public Overrides Function CSWrappingAssemblyPartInstructionFiltering(ByVal SourceCommon As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean";
			string sSourceParam = PARAM_COMMON;
			string sTargetParam = PARAM_INSTR_ID;
			string sClearSuffix = "WRPIE";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasPart = true;
			historyGenerator.HasInstruction = true;

			return GenerateExclusionScriptGeneralized(
				SimpleRuleTypes.WrappingPartInstrExclusion,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, historyGenerator);
		}

		/// <summary>
		/// Wrapping part filter: Select Case on PartID, history with assembly and part IDs.
		/// </summary>
		public List<ScriptComponent> GenerateWrappingPartExclusionScript()
		{
			this.m_sCustomConditionParams = "new CustomWrappingBOMExclusionConditionParam(SourceCommon)";
			string sMethodDecl = "Public Overrides Function CSWrappingAssemblyPartFiltering(ByVal SourceCommon As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean";
			string sSourceParam = PARAM_COMMON;
			string sTargetParam = PARAM_PART_ID;
			string sClearSuffix = "WRPE";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasPart = true;

			return GenerateExclusionScriptGeneralized(
				SimpleRuleTypes.WrappingPartExclusion,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, historyGenerator);
		}

		/// <summary>
		/// Wrapping assembly-instruction filter: Select Case on InstructionID, with part and
		/// routing code passed to history as -1.
		/// </summary>
		public List<ScriptComponent> GenerateWrappingAssmInstrExclusionScript()
		{
			this.m_sCustomConditionParams = "new CustomWrappingBOMExclusionConditionParam(SourceCommon)";
			string sMethodDecl = "Public Overrides Function CSWrappingAssemblyInstructionFiltering(ByVal SourceCommon As MIREVELCommon, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean";
			string sSourceParam = PARAM_COMMON;
			string sTargetParam = PARAM_INSTR_ID;
			string sClearSuffix = "WRAIE";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasInstruction = true;

			return GenerateExclusionScriptGeneralized(
				SimpleRuleTypes.WrappingAssmInstrExclusion,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, historyGenerator);
		}

		/// <summary>
		/// Wrapping routing code filter: Select Case on RoutingCodeID.
		/// </summary>
		public List<ScriptComponent> GenerateWrappingRoutingCodeExclusionScript()
		{
			this.m_sCustomConditionParams = "new CustomWrappingBOMExclusionConditionParam(SourceCommon)";
			string sMethodDecl = "Public Overrides Function CSWrappingAssemblyRoutingCodeFiltering(ByVal SourceCommon As MIREVELCommon, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean";
			string sSourceParam = PARAM_COMMON;
			string sTargetParam = PARAM_RCODE_ID;
			string sClearSuffix = "WRRCE";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasRoutingCode = true;

			return GenerateExclusionScriptGeneralized(
				SimpleRuleTypes.WrappingRoutingCodeExclusion,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, historyGenerator);
		}

		/// <summary>
		/// Wrapping assembly filter: Select Case on AssemblyID, where only the base-unit clause is
		/// added as an extra condition.
		/// </summary>
		public List<ScriptComponent> GenerateWrappingAssemblyExclusionScript()
		{
			this.m_sCustomConditionParams = "new CustomWrappingBOMExclusionConditionParam(SourceCommon)";
			string sMethodDecl = "Public Overrides Function CSWrappingAssemblyFiltering(ByVal SourceCommon As MIREVELCommon, ByVal AssemblyID As Integer) As Boolean";
			string sSourceParam = PARAM_COMMON;
			string sTargetParam = PARAM_ASSEMBLY_ID;
			string sClearSuffix = "WRAE";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;

			return GenerateExclusionScriptGeneralized(
				SimpleRuleTypes.WrappingAssemblyExclusion,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, historyGenerator);
		}

		#endregion

		#region Meat of GenerateScript for exclusion rules

		/// <summary>
		/// Builds the whole Boolean filter override for one rule type, plus three container scripts
		/// for every target case it contains.
		/// </summary>
		private List<ScriptComponent> GenerateExclusionScriptGeneralized(
			SimpleRuleTypes RuleType,
			string ClearSuffix,
			string MethodDecl,
			string SourceParam,
			string TargetParam,
			BomScriptHistoryEntryGenerator historyGenerator)
		{
			List<ScriptComponent> rc = new List<ScriptComponent>();
			ScriptComponent oScript;
			BOMRuleList boms = new BOMRuleList();
			// Resets the shared generator state before any text is written for this function.
			Clear();

			// Support records are loaded once and passed to every rule load on this instance.
			if (m_SupportRecs == null)
			{
				m_SupportRecs = new BOMSupportRecords(m_sPPlusConn);
			}

			boms.LoadFromDB(m_sPPlusConn, RuleType, m_SupportRecs);
			StringBuilder sb = new StringBuilder();

			sb.AppendLine(m_sIndent + MethodDecl);

			// With no rules the override still exists and lets everything through, and the result
			// holds that single function component.
			if (boms.Count == 0)
			{
				sb.AppendLine(m_sIndent + "    Return True");
				sb.AppendLine(m_sIndent + "End Function");
				rc.Add(new ScriptComponent(ScriptComponentTypes.Function, sb.ToString()));
				return rc;
			}

			IncreaseIndent();

			// rc starts True, so an item stays visible unless a matching rule sets it False.
			sb.AppendLine(m_sIndent + "Dim rc As Boolean = True");
			sb.AppendLine(m_sIndent + "Dim tmpCondition As Boolean");

			// A missing source returns True before any property is read.
			sb.AppendLine(m_sIndent + "If " + SourceParam + " Is Nothing Then Return rc");
			// The source parameter picks which base helper writes the code that derives the other
			// context objects.
			if (SourceParam == PARAM_WINDOW)
			{
				SetWrapGAppFromWindow(sb);
			}
			else
			{
				SetWindowWrapGAppFromCommon(sb);
			}

			sb.AppendLine(m_sIndent + "Select Case " + TargetParam);
			IncreaseIndent();

			StringBuilder sbTarget;
			// One list per target ID. rulesForOne[0] supplies the case label and a trailing VB
			// comment with the target's name, for example: Case 42 'name.
			List<BOMRuleList> oRuleLists = boms.SplitByTrueTarget();
			foreach (BOMRuleList rulesForOne in oRuleLists)
			{
				// The body goes to its own buffer because the declarations that must precede it
				// are only known once it has been generated.
				sbTarget = new StringBuilder();
				sb.AppendLine();
				sb.AppendLine(m_sIndent + "Case " + rulesForOne[0].TrueTargetID + " '" + rulesForOne[0].TrueTargetName);
				IncreaseIndent();

				// Per-case reset with the rule-type suffix plus the target ID, for example WNPIE
				// and 42 give WNPIE42. The override above also recreates this class's scratch
				// variables here.
				Clear(ClearSuffix + rulesForOne[0].TrueTargetID.ToString(), false);
				// Set after the reset; this chooses the container in which custom conditions
				// register the variables they read.
				if (SourceParam == PARAM_WINDOW)
				{
					m_CustomConditionContainer = m_WindowVariables;
				}
				else
				{
					m_CustomConditionContainer = m_WrapVariables;
				}

				// Consecutive rules with equal conditions share one If block. A new condition
				// closes the previous block, if any, and opens another, so rules with conditions
				// A, A, B produce two blocks, the first holding two actions.
				BOMRule oLastOne = null;
				foreach (BOMRule r in rulesForOne)
				{
					if (!r.SameCondition(oLastOne))
					{
						if (oLastOne != null)
						{
							DecreaseIndent();
							sbTarget.AppendLine(m_sIndent + "End If");
						}
						sbTarget.Append(GenerateCondition(r));
						sbTarget.AppendLine(m_sIndent + "If tmpCondition Then");
						IncreaseIndent();
					}

					GenerateExclusionAction(sbTarget, r, historyGenerator);
					oLastOne = r;
				}
				// Closes the last open block. The first rule was already read for the case label,
				// so the loop ran at least once and a block is open.
				DecreaseIndent();
				sbTarget.AppendLine(m_sIndent + "End If");

				// Declarations are written into the main buffer ahead of the body, and only for
				// containers the conditions marked as used.
				if (m_GAVariables.Used)
				{
					sb.Append(m_sIndent + "Dim gaProps As " + m_GAVariables.ClassName);
					sb.AppendLine(" = New " + m_GAVariables.ClassName + "(ga)");
				}
				if (m_WrapVariables.Used)
				{
					sb.Append(m_sIndent + "Dim wrapProps As " + m_WrapVariables.ClassName);
					sb.AppendLine(" = New " + m_WrapVariables.ClassName + "(wrap)");
				}
				if (m_WindowVariables.Used)
				{
					sb.Append(m_sIndent + "Dim winProps As " + m_WindowVariables.ClassName);
					sb.AppendLine(" = New " + m_WindowVariables.ClassName + "(window)");
				}
				sb.Append(sbTarget.ToString());

				DecreaseIndent();

				// Each case adds the wrap, window and grille-app container scripts, flagged for
				// deletion when unused. With N cases the list ends with 3N container components
				// followed by the function.
				oScript = m_WrapVariables.ToScript();
				oScript.Delete = !m_WrapVariables.Used;
				rc.Add(oScript);

				oScript = m_WindowVariables.ToScript();
				oScript.Delete = !m_WindowVariables.Used;
				rc.Add(oScript);

				oScript = m_GAVariables.ToScript();
				oScript.Delete = !m_GAVariables.Used;
				rc.Add(oScript);
			} // end foreach rule group

			// Leaves the Select Case level, then the method level after the return.
			DecreaseIndent();
			sb.AppendLine(m_sIndent + "End Select");
			sb.AppendLine(m_sIndent + "Return rc");
			DecreaseIndent();
			sb.AppendLine(m_sIndent + "End Function");

			// Resets shared state once the function text is complete.
			Clear();

			string sMethodScript = sb.ToString();
			rc.Add(new ScriptComponent(ScriptComponentTypes.Function, sMethodScript));

			return rc;
		}

		/// <summary>
		/// Writes one rule's description comment and its assignment. Later assignments overwrite
		/// earlier ones, so within a case the last matching rule decides the result.
		/// </summary>
		private void GenerateExclusionAction(StringBuilder sb, BOMRule rule, BomScriptHistoryEntryGenerator historyGenerator)
		{
			sb.AppendLine(GetDescriptionAsMultiLineCommment(rule));
			switch (rule.Action)
			{
				case SRActions.Hide:
					sb.AppendLine(m_sIndent + "rc = False");
					break;
				case SRActions.Show:
					sb.AppendLine(m_sIndent + "rc = True");
					break;
				// Exclusion rules accept only Hide and Show; any other action aborts the whole
				// generation with the rule ID in the message.
				default:
					throw new NotImplementedException("BOM assembly, instruction, part, or routing code exclusion rules do not support action " + rule.Action + ". (rule ID = " + rule.ID + ")");
			}

			// History calls are written only for standard versions of at least 3.5.1011.0:
			// '3.5.1011.0' itself qualifies, '3.5.1010.0' does not.
			if (!String.IsNullOrEmpty(m_sStdPKVersion) && new System.Version(m_sStdPKVersion) >= new System.Version(3, 5, 1011, 0))
			{
				sb.Append(m_sIndent).AppendLine(historyGenerator.GetScript(rule));
			}
		}
		#endregion

		#region Function: Wrapping Assm Instr Value rule

		//Function: Wrapping Assm Instr Value rule
		public List<ScriptComponent> GenerateWrappingAssmInstrValueScript()
		{
			// Value custom conditions receive the attributes object; the builder declares it
			// whenever a condition group in the case uses a custom condition.
			this.m_sCustomConditionParams = "new CustomBOMValueConditionParam(oAttributes)";
			// Becomes the tail of: Dim oAttributes As New BOMLookupRoutineAttributes(SourceCommon,
			// AssemblyID).
			string sNewAttr = "New BOMLookupRoutineAttributes(SourceCommon, AssemblyID)";
			string sMethodDecl = "Public Overrides Function GetInstructionValue(" +
				"ByVal SourceCommon As MIREVELCommon, " +
				"ByVal AssemblyID As Integer, " +
				"ByVal InstructionID As Integer) As String";
			// Body used when no rules exist for this type, so the base value is returned
			// unchanged.
			string sMyBaseCall = "MyBase.GetInstructionValue(SourceCommon, AssemblyID, InstructionID)";
			string sSourceParam = PARAM_COMMON;
			string sTargetParam = PARAM_INSTR_ID;
			string sClearSuffix = "WRAIV";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasInstruction = true;

			return GenerateValueScriptGeneralized(
				SimpleRuleTypes.WrappingAssmInstrValue,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, sNewAttr, sMyBaseCall, historyGenerator);
		}

		//Function: Wrapping Part Value rule
		public List<ScriptComponent> GenerateWrappingPartValueScript()
		{
			// Wrapping part value: Select Case on PartID, with attributes built from the common
			// object and assembly.
			this.m_sCustomConditionParams = "new CustomBOMValueConditionParam(oAttributes)";
			string sNewAttr = "New BOMLookupRoutineAttributes(SourceCommon, AssemblyID)";
			string sMethodDecl = "Public Overrides Function GetPartValue(" +
				"ByVal SourceCommon As MIREVELCommon, " +
				"ByVal AssemblyID As Integer, " +
				"ByVal PartID As Integer) As String";
			string sMyBaseCall = "MyBase.GetPartValue(SourceCommon, AssemblyID, PartID)";
			string sSourceParam = PARAM_COMMON;
			string sTargetParam = PARAM_PART_ID;
			string sClearSuffix = "WRPV";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasPart = true;

			return GenerateValueScriptGeneralized(
				SimpleRuleTypes.WrappingPartValue,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, sNewAttr, sMyBaseCall, historyGenerator);
		}

		//Function: Wrapping Part Code rule
		public List<ScriptComponent> GenerateWrappingPartCodeScript()
		{
			// Same signature shape as the part value rule, but overrides GetPartIDValue and is
			// logged with the PartCode history target.
			this.m_sCustomConditionParams = "new CustomBOMValueConditionParam(oAttributes)";
			string sNewAttr = "New BOMLookupRoutineAttributes(SourceCommon, AssemblyID)";
			string sMethodDecl = "Public Overrides Function GetPartIDValue(" +
				"ByVal SourceCommon As MIREVELCommon, " +
				"ByVal AssemblyID As Integer, " +
				"ByVal PartID As Integer) As String";
			string sMyBaseCall = "MyBase.GetPartIDValue(SourceCommon, AssemblyID, PartID)";
			string sSourceParam = PARAM_COMMON;
			string sTargetParam = PARAM_PART_ID;
			string sClearSuffix = "WRPC";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasPart = true;

			return GenerateValueScriptGeneralized(
				SimpleRuleTypes.WrappingPartCode,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, sNewAttr, sMyBaseCall, historyGenerator);
		}

		//Function: Wrapping Part Instruction Value rule
		public List<ScriptComponent> GenerateWrappingPartInstrValueScript()
		{
			this.m_sCustomConditionParams = "new CustomBOMValueConditionParam(oAttributes)";
			// Part-instruction attributes also receive PartID, unlike the assembly-level value
			// rules.
			string sNewAttr = "New BOMLookupRoutineAttributes(SourceCommon, AssemblyID, PartID)";
			string sMethodDecl = "Public Overrides Function GetPartInstructionValue(" +
				"ByVal SourceCommon As MIREVELCommon, " +
				"ByVal AssemblyID As Integer, " +
				"ByVal PartID As Integer, " +
				"ByVal InstructionID As Integer) As String";
			string sMyBaseCall = "MyBase.GetPartInstructionValue(SourceCommon, AssemblyID, PartID, InstructionID)";
			string sSourceParam = PARAM_COMMON;
			string sTargetParam = PARAM_INSTR_ID;
			string sClearSuffix = "WRPIV";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasPart = true;
			historyGenerator.HasInstruction = true;

			return GenerateValueScriptGeneralized(
				SimpleRuleTypes.WrappingPartInstrValue,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, sNewAttr, sMyBaseCall, historyGenerator);
		}

		#endregion

		#region Function: Window Assm Instr Value rule

		//Function: Window Assm Instr Value rule
		public List<ScriptComponent> GenerateWindowAssmInstrValueScript()
		{
			// Window variants build the attributes from SourceWindow and use the window container
			// for custom conditions.
			this.m_sCustomConditionParams = "new CustomBOMValueConditionParam(oAttributes)";
			string sNewAttr = "New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)";
			string sMethodDecl = "Public Overrides Function GetInstructionValue(" +
				"ByVal SourceWindow As AWindow, " +
				"ByVal AssemblyID As Integer, " +
				"ByVal InstructionID As Integer) As String";
			string sMyBaseCall = "MyBase.GetInstructionValue(SourceWindow, AssemblyID, InstructionID)";
			string sSourceParam = PARAM_WINDOW;
			string sTargetParam = PARAM_INSTR_ID;
			string sClearSuffix = "WNAIV";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasInstruction = true;

			return GenerateValueScriptGeneralized(
				SimpleRuleTypes.WindowAssmInstrValue,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, sNewAttr, sMyBaseCall, historyGenerator);
		}

		//Function: Window Part Value rule
		public List<ScriptComponent> GenerateWindowPartValueScript()
		{
			// Window part value: Select Case on PartID, falling back to the base GetPartValue when
			// no rules exist.
			this.m_sCustomConditionParams = "new CustomBOMValueConditionParam(oAttributes)";
			string sNewAttr = "New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)";
			string sMethodDecl = "Public Overrides Function GetPartValue(" +
				"ByVal SourceWindow As AWindow, " +
				"ByVal AssemblyID As Integer, " +
				"ByVal PartID As Integer) As String";
			string sMyBaseCall = "MyBase.GetPartValue(SourceWindow, AssemblyID, PartID)";
			string sSourceParam = PARAM_WINDOW;
			string sTargetParam = PARAM_PART_ID;
			string sClearSuffix = "WNPV";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasPart = true;

			return GenerateValueScriptGeneralized(
				SimpleRuleTypes.WindowPartValue,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, sNewAttr, sMyBaseCall, historyGenerator);
		}

		//Function: Window Part Code rule
		public List<ScriptComponent> GenerateWindowPartCodeScript()
		{
			// Window part code rule, overriding GetPartIDValue with the window as source.
			this.m_sCustomConditionParams = "new CustomBOMValueConditionParam(oAttributes)";
			string sNewAttr = "New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)";
			string sMethodDecl = "Public Overrides Function GetPartIDValue(" +
				"ByVal SourceWindow As AWindow, " +
				"ByVal AssemblyID As Integer, " +
				"ByVal PartID As Integer) As String";
			string sMyBaseCall = "MyBase.GetPartIDValue(SourceWindow, AssemblyID, PartID)";
			string sSourceParam = PARAM_WINDOW;
			string sTargetParam = PARAM_PART_ID;
			string sClearSuffix = "WNPC";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasPart = true;

			return GenerateValueScriptGeneralized(
				SimpleRuleTypes.WindowPartCode,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, sNewAttr, sMyBaseCall, historyGenerator);
		}

		//Function: Window Part Instruction Value rule
		public List<ScriptComponent> GenerateWindowPartInstrValueScript()
		{
			this.m_sCustomConditionParams = "new CustomBOMValueConditionParam(oAttributes)";
			// Window part-instruction attributes include PartID as well as AssemblyID.
			string sNewAttr = "New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)";
			string sMethodDecl = "Public Overrides Function GetPartInstructionValue(" +
				"ByVal SourceWindow As AWindow, " +
				"ByVal AssemblyID As Integer, " +
				"ByVal PartID As Integer, " +
				"ByVal InstructionID As Integer) As String";
			string sMyBaseCall = "MyBase.GetPartInstructionValue(SourceWindow, AssemblyID, PartID, InstructionID)";
			string sSourceParam = PARAM_WINDOW;
			string sTargetParam = PARAM_INSTR_ID;
			string sClearSuffix = "WNPIV";

			BomScriptHistoryEntryGenerator historyGenerator = new BomScriptHistoryEntryGenerator();
			historyGenerator.HasAssembly = true;
			historyGenerator.HasPart = true;
			historyGenerator.HasInstruction = true;

			return GenerateValueScriptGeneralized(
				SimpleRuleTypes.WindowPartInstrValue,
				sClearSuffix, sMethodDecl, sSourceParam, sTargetParam, sNewAttr, sMyBaseCall, historyGenerator);
		}

		#endregion

		#region Meat of GenerateScript for value rules

		/// <summary>
		/// Builds the whole String value override for one rule type, plus three container scripts
		/// for every target case.
		/// </summary>
		private List<ScriptComponent> GenerateValueScriptGeneralized(
			SimpleRuleTypes RuleType,
			string ClearSuffix,
			string MethodDecl,
			string SourceParam,
			string TargetParam,
			string NewAttr,
			string MyBaseCall,
			BomScriptHistoryEntryGenerator historyEntryGenerator)
		{
			// Capacity fits the no-rules case or a single target case; the list grows as more
			// cases are added.
			List<ScriptComponent> rc = new List<ScriptComponent>(4);
			ScriptComponent oScript;
			BOMRuleList boms = new BOMRuleList();
			Clear();

			if (m_SupportRecs == null)
			{
				m_SupportRecs = new BOMSupportRecords(m_sPPlusConn);
			}

			boms.LoadFromDB(m_sPPlusConn, RuleType, m_SupportRecs);
			StringBuilder sb = new StringBuilder();

			sb.AppendLine(m_sIndent + MethodDecl);

			// Without rules the override defers entirely to the base implementation.
			if (boms.Count == 0)
			{
				sb.AppendLine(m_sIndent + "    Return " + MyBaseCall);
				sb.AppendLine(m_sIndent + "End Function");
				rc.Add(new ScriptComponent(ScriptComponentTypes.Function, sb.ToString()));
				return rc;
			}

			IncreaseIndent();

			// A missing source returns an empty string, unlike the exclusion builder, which
			// returns True.
			sb.AppendLine(m_sIndent + "If " + SourceParam + " Is Nothing Then Return String.Empty");
			sb.AppendLine();
			sb.AppendLine(m_sIndent + "Dim tmpCondition As Boolean");
			// rc accumulates across matching rules, while sVal holds the current rule's value
			// before the action combines it into rc.
			sb.AppendLine(m_sIndent + "Dim rc As String = String.Empty");
			sb.AppendLine(m_sIndent + "Dim sVal As String = String.Empty");

			// oRule and oVar are declared only when the override is on, matching the
			// SetRuleMainProperties and CSRuleVariableValue output emitted later.
			if (m_bApplyRuleVariableOverride)
			{
				sb.AppendLine(m_sIndent + "Dim oRule As BOMRule = New BOMRule()");
				sb.AppendLine(m_sIndent + "Dim oVar As RuleVariable = Nothing");
			}

			if (SourceParam == PARAM_WINDOW)
			{
				SetWrapGAppFromWindow(sb, m_bApplyRuleVariableOverride);
			}
			else
			{
				SetWindowWrapGAppFromCommon(sb, m_bApplyRuleVariableOverride);
			}

			sb.AppendLine(m_sIndent + "Select Case " + TargetParam);
			IncreaseIndent();

			StringBuilder sbTarget;
			List<BOMRuleList> oRuleLists = boms.SplitByTrueTarget();
			foreach (BOMRuleList rulesForOne in oRuleLists)
			{
				sbTarget = new StringBuilder();
				sb.AppendLine();
				sb.AppendLine(m_sIndent + "Case " + rulesForOne[0].TrueTargetID + " '" + rulesForOne[0].TrueTargetName);
				IncreaseIndent();

				Clear(ClearSuffix + rulesForOne[0].TrueTargetID.ToString(), false);
				if (SourceParam == PARAM_WINDOW)
				{
					m_CustomConditionContainer = m_WindowVariables;
				}
				else
				{
					m_CustomConditionContainer = m_WrapVariables;
				}

				BOMRule oLastOne = null;
				// Records whether any condition group in this case uses a custom condition,
				// because those reference oAttributes even when no action does.
				bool bSomeCustomCondition = false;

				foreach (BOMRule r in rulesForOne)
				{
					if (!r.SameCondition(oLastOne))
					{
						bSomeCustomCondition |= r.UsesCustomCondition;
						if (oLastOne != null)
						{
							DecreaseIndent();
							sbTarget.AppendLine(m_sIndent + "End If");
						}

						if(m_bApplyRuleVariableOverride)
						{
							// oRule is cleared and stamped only for groups whose condition has
							// questions or whose rule uses a lookup table, before the condition
							// code that may read it.
							if(r.ContainsQuestionCondition() || r.LookupTable != null)
							{
								SetRuleMainProperties(sbTarget, r);
							}
						}

						sbTarget.Append(GenerateCondition(r, m_bApplyRuleVariableOverride));

						sbTarget.AppendLine(m_sIndent + "If tmpCondition Then");
						IncreaseIndent();
					}

					GenerateValueAction(sbTarget, r, historyEntryGenerator);
					oLastOne = r;
				}
				DecreaseIndent();
				sbTarget.AppendLine(m_sIndent + "End If");

				if (m_GAVariables.Used)
				{
					sb.Append(m_sIndent + "Dim gaProps As " + m_GAVariables.ClassName);
					sb.AppendLine(" = New " + m_GAVariables.ClassName + "(ga)");
				}
				if (m_WrapVariables.Used)
				{
					sb.Append(m_sIndent + "Dim wrapProps As " + m_WrapVariables.ClassName);
					sb.AppendLine(" = New " + m_WrapVariables.ClassName + "(wrap)");
				}
				if (m_WindowVariables.Used)
				{
					sb.Append(m_sIndent + "Dim winProps As " + m_WindowVariables.ClassName);
					sb.AppendLine(" = New " + m_WindowVariables.ClassName + "(window)");
				}

				// Declarations follow a fixed order ahead of the body: container objects, fRC,
				// fVal, oAttributes, then sAttr1 to sAttr3, each only if marked.
				if (m_VarFRC.Used)
				{
					sb.AppendLine(m_sIndent + m_VarFRC.GetDeclaration());
				}
				if (m_VarFVal.Used)
				{
					sb.AppendLine(m_sIndent + m_VarFVal.GetDeclaration());
				}
				// For a window part value rule this writes: Dim oAttributes As New
				// BOMLookupRoutineAttributes(SourceWindow, AssemblyID).
				if (bSomeCustomCondition || m_VarBomAttr.Used)
				{
					sb.AppendLine(m_sIndent + "Dim " + m_VarBomAttr.VariableName + " As " + NewAttr);
				}
				if (m_VarAttr1.Used)
				{
					sb.AppendLine(m_sIndent + m_VarAttr1.GetDeclaration());
				}
				if (m_VarAttr2.Used)
				{
					sb.AppendLine(m_sIndent + m_VarAttr2.GetDeclaration());
				}
				if (m_VarAttr3.Used)
				{
					sb.AppendLine(m_sIndent + m_VarAttr3.GetDeclaration());
				}
				sb.Append(sbTarget.ToString());

				DecreaseIndent();

				// As in the exclusion builder, three container components per case, deleted when
				// their container went unused.
				oScript = m_WrapVariables.ToScript();
				oScript.Delete = !m_WrapVariables.Used;
				rc.Add(oScript);

				oScript = m_WindowVariables.ToScript();
				oScript.Delete = !m_WindowVariables.Used;
				rc.Add(oScript);

				oScript = m_GAVariables.ToScript();
				oScript.Delete = !m_GAVariables.Used;
				rc.Add(oScript);
			} // end foreach rule group

			DecreaseIndent();
			sb.AppendLine(m_sIndent + "End Select");
			sb.AppendLine(m_sIndent + "Return rc");
			DecreaseIndent();
			sb.AppendLine(m_sIndent + "End Function");

			// Resets shared state after the value function text is finished.
			Clear();

			string sMethodScript = sb.ToString();
			rc.Add(new ScriptComponent(ScriptComponentTypes.Function, sMethodScript));

			return rc;
		}

		/// <summary>
		/// Emits code that first sets sVal from one source, in priority order: standard value,
		/// custom function, virtual function, lookup table. It then combines sVal into rc by the
		/// rule's action, optionally rounds, and logs history.
		/// </summary>
		private void GenerateValueAction(StringBuilder sb, BOMRule rule, BomScriptHistoryEntryGenerator historyGenerator)
		{
			sb.AppendLine(GetDescriptionAsMultiLineCommment(rule));
			if(rule.StandardValue != null)
			{
				// The standard value is written as a quoted literal, so the generated code assigns
				// it as text.
				sb.AppendLine(m_sIndent + "sVal = " + StringInQuotes(rule.StandardValue));
			}
			else if(rule.CustomValueFunction != null)
			{
				// Custom value functions are called through CustomBOMValue with the function's
				// name and the attributes object, which therefore must be declared.
				sb.Append(m_sIndent + "sVal = CustomBOMValue(" + StringInQuotes(rule.CustomValueFunction.Name));
				sb.AppendLine(", new CustomBOMValueParam(" + m_VarBomAttr.VariableName + "))");
				m_VarBomAttr.Used = true;
			}
			else if(rule.VirtualFunction != null)
			{
				this.m_VarBomAttr.Used = true;
				// A virtual function F with arguments a and b yields: sVal = F(oAttributes, "a",
				// "b").
				sb.Append(m_sIndent + "sVal = ");
				sb.Append(rule.VirtualFunction.FunctionName + "(" + this.m_VarBomAttr.VariableName);
				if(rule.VirtualFunctionArgs != null)
				{
					for(int i = 0; i < rule.VirtualFunctionArgs.Length; i++)
					{
						sb.Append(", " + SimpleRuleScriptGenerator.StringInQuotes(rule.VirtualFunctionArgs[i]));
					}
				}
				sb.AppendLine(")");
			}
			else if(rule.LookupTable != null)
			{
				// Lookup tables emit their own key-building code, ending in an assignment to sVal.
				GenerateLookupValue(sb, rule.LookupTable);
			}

			// Rounding applies only when a direction is chosen and the precision is nonzero.
			bool bRoundingRules = (rule.RoundingDirection != RoundingDirections.None) &&
				(rule.RoundingPrecision != 0);
			// Set by the arithmetic branches, which round inside their own code, so the later
			// rounding pass is skipped for them.
			bool bTagAlreadyDone = false;

			switch (rule.Action)
			{
				case SRActions.Set:
					sb.AppendLine(m_sIndent + "rc = sVal");
					break;
				case SRActions.ConcatenateA2B:
					sb.AppendLine(m_sIndent + "rc = rc & sVal");
					break;
				case SRActions.ConcatenateB2A:
					sb.AppendLine(m_sIndent + "rc = sVal & rc");
					break;
				// If rc and sVal both parse as Single, rc becomes the optionally rounded result in
				// invariant format. If only rc parses, rc takes sVal. If rc is empty, rc becomes
				// an error text naming the rule; any other non-numeric rc stays unchanged.
				// Example: rc 2.5, sVal 3, TimesEquals gives 7.5.
				case SRActions.PlusEquals:
				case SRActions.TimesEquals:
					string sv = (rule.Action == SRActions.TimesEquals) ? "*" : "+";
					string sVerb = (rule.Action == SRActions.TimesEquals) ? "multiply by" : "add to";

					bTagAlreadyDone = true;
					m_VarFRC.Used = true;
					m_VarFVal.Used = true;

					// Invariant culture on both parse and format keeps values like 2.5 readable
					// regardless of the machine's locale.
					sb.AppendLine(m_sIndent + "If Single.TryParse(rc, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, fRC) Then");
					IncreaseIndent();
					sb.AppendLine(m_sIndent + "If Single.TryParse(sVal, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, fVal) Then");
					IncreaseIndent();
					sb.AppendLine(m_sIndent + "fRC = fRC " + sv + " fVal");
					if (bRoundingRules)
					{
						sb.Append(m_sIndent + "fRC = Round(fRC, ");
						sb.Append(FloatConstant(rule.RoundingPrecision) + ", RoundingDirections.");
						sb.AppendLine(rule.RoundingDirection.ToString() + ")");
					}
					sb.AppendLine(m_sIndent + "rc = fRC.ToString(System.Globalization.CultureInfo.InvariantCulture)");
					DecreaseIndent();
					sb.AppendLine(m_sIndent + "Else");
					IncreaseIndent();
					sb.AppendLine(m_sIndent + "rc = sVal 'not numeric, probably contains an error message");
					DecreaseIndent();
					sb.AppendLine(m_sIndent + "End If");
					DecreaseIndent();
					
					// This ElseIf belongs to the outer TryParse on rc, so it runs only when rc did
					// not parse.
					sb.AppendLine(m_sIndent + "ElseIf rc.Length = 0 Then");
					IncreaseIndent();
					sb.AppendLine(m_sIndent + "rc = " + StringInQuotes("**A rule (rule ID " + rule.ID + ") attempted to " + sVerb + " this value before the value had been set**"));
					DecreaseIndent();
					sb.AppendLine(m_sIndent + "End If");

					break;
				// Same emitted logic with subtraction or division; for example rc 10, sVal 4 with
				// MinusEquals gives 6.
				case SRActions.MinusEquals:
				case SRActions.DivideEquals:
					sv = (rule.Action == SRActions.DivideEquals) ? "/" : "-";
					sVerb = (rule.Action == SRActions.DivideEquals) ? "divide by" : "subtract from";

					bTagAlreadyDone = true;
					m_VarFRC.Used = true;
					m_VarFVal.Used = true;

					sb.AppendLine(m_sIndent + "If Single.TryParse(rc, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, fRC) Then");
					IncreaseIndent();
					sb.AppendLine(m_sIndent + "If Single.TryParse(sVal, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, fVal) Then");
					IncreaseIndent();
					sb.AppendLine(m_sIndent + "fRC = fRC " + sv + " fVal");
					if (bRoundingRules)
					{
						sb.Append(m_sIndent + "fRC = Round(fRC, ");
						sb.Append(FloatConstant(rule.RoundingPrecision) + ", RoundingDirections.");
						sb.AppendLine(rule.RoundingDirection.ToString() + ")");
					}
					sb.AppendLine(m_sIndent + "rc = fRC.ToString(System.Globalization.CultureInfo.InvariantCulture)");
					DecreaseIndent();
					sb.AppendLine(m_sIndent + "Else");
					IncreaseIndent();
					sb.AppendLine(m_sIndent + "rc = sVal 'not numeric, probably contains an error message");
					DecreaseIndent();
					sb.AppendLine(m_sIndent + "End If");
					DecreaseIndent();

					sb.AppendLine(m_sIndent + "ElseIf rc.Length = 0 Then");
					IncreaseIndent();
					sb.AppendLine(m_sIndent + "rc = " + StringInQuotes("**A rule (rule ID " + rule.ID + ") attempted to " + sVerb + " this value before the value had been set**"));
					DecreaseIndent();
					sb.AppendLine(m_sIndent + "End If");

					break;
				default:
					throw new NotImplementedException("BOM instruction value, part value, and part code rules do not support action " + rule.Action + ". (rule ID = " + rule.ID + ")");
			}

			// For Set and concatenation actions, rounding is applied to the final rc, and only
			// when it parses as a number; a text result stays untouched.
			if (bRoundingRules && !bTagAlreadyDone)
			{
				m_VarFRC.Used = true;
				sb.AppendLine(m_sIndent + "If Single.TryParse(rc, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, fRC) Then");
				IncreaseIndent();
				sb.Append(m_sIndent + "rc = Round(fRC");
				sb.Append(", " + FloatConstant(rule.RoundingPrecision) + ", RoundingDirections.");
				sb.AppendLine(rule.RoundingDirection.ToString() + ").ToString(System.Globalization.CultureInfo.InvariantCulture)");
				DecreaseIndent();
				sb.AppendLine(m_sIndent + "End If");
			}

			// Same version gate as exclusion history: at least 3.5.1011.0.
			if (!String.IsNullOrEmpty(m_sStdPKVersion) && new System.Version(m_sStdPKVersion) >= new System.Version(3, 5, 1011, 0))
			{
				sb.Append(m_sIndent).AppendLine(historyGenerator.GetScript(rule));
			}
		}

		/// <summary>
		/// Emits code that builds up to three attribute keys from the lookup table's columns, then
		/// calls DataAccess.LookupAttribute with them and the table's group ID.
		/// </summary>
		private void GenerateLookupValue(StringBuilder sb, BOMLookupTable table)
		{
			// bUseAttN stays true until attribute N gets its first value. iAtt cycles 1, 2, 3, 1,
			// so columns are dealt round-robin across the three attributes.
			bool bFirstRangeLookup = true;
			bool bUseAtt1 = true;
			bool bUseAtt2 = true;
			bool bUseAtt3 = true;
			int iAtt = 1;

			string v = "";
			// Joins a later column onto an attribute: sAttr1 = sAttr1 & "||" & value.
			string sNextAtt = " & " + StringInQuotes("||") + " & ";
			string sQuestionGroup = string.Empty;
			string sQuestion = string.Empty;

			// The lookup's identity goes onto oRule before any column code, so question values
			// wrapped below are read with it set.
			if(this.m_bApplyRuleVariableOverride)
			{
				SetRuleLookupProperties(sb, table);
			}
			
			foreach (BOMLookupColumn oCol in table.Columns)
			{
				// v is reset per column; each branch below assigns the expression for that
				// column's value.
				v = null;
				ScriptVariable oVar = null;
				switch (oCol.ColumnType)
				{
					// Template columns read the matching template variable from the unit or
					// subunit container, converted with CStr, and mark it used so its declaration
					// is emitted.
					case BOMLookupColumnTypes.Template:
						switch (oCol.TemplateType)
						{
							case WeltaRia.TemplateTypes.BaseProductType:
								v = VAR_BASEPTYPE; break;
							case WeltaRia.TemplateTypes.ProductConfiguration:
								v = VAR_PCONF; break;
							case WeltaRia.TemplateTypes.ProductType:
								v = VAR_PTYPE; break;
							case WeltaRia.TemplateTypes.Series:
								v = VAR_SERIES; break;
							case WeltaRia.TemplateTypes.Shape:
								v = VAR_SHAPE; break;
							case WeltaRia.TemplateTypes.SubUnitType:
								v = VAR_SUTYPE; break;
						}
						oVar = m_UnitOrSubunitVariables.FindVariable(v);
						oVar.Used = true;
						v = "CStr(" + oVar.FullVariableName + ")";
						break;
					case BOMLookupColumnTypes.GrilleApp:
						oVar = m_GAVariables.FindVariable(VAR_GAI);
						oVar.Used = true;
						v = "CStr(" + oVar.FullVariableName + ")";
						break;
					case BOMLookupColumnTypes.GrillePattern:
						oVar = m_UnitOrSubunitVariables.FindVariable(VAR_GPI);
						oVar.Used = true;
						v = "CStr(" + oVar.FullVariableName + ")";
						break;
					case BOMLookupColumnTypes.SimpleRuleQuestion:
						switch (oCol.SRQ.Type)
						{
							case SimpleRuleQuestionTypes.GrilleApp:
								oVar = m_GAVariables.FindVariable(VAR_GAI);
								oVar.Used = true;
								v = "CStr(" + oVar.FullVariableName + ")";
								break;
							case SimpleRuleQuestionTypes.GrillePattern:
								oVar = m_UnitOrSubunitVariables.FindVariable(VAR_GPI);
								oVar.Used = true;
								v = "CStr(" + oVar.FullVariableName + ")";
								break;
							case SimpleRuleQuestionTypes.WindowQuestion:
							case SimpleRuleQuestionTypes.WrappingQuestion:
							case SimpleRuleQuestionTypes.GrilleAppQuestion:
								// Question columns must resolve to a group and a question in it;
								// otherwise generation stops with an error naming the table.
								QuestionListVariable oGrp = FindOrCreateQuestionList(oCol.SRQ);
								if (oGrp == null)
								{
									throw new ApplicationException("Lookup table " + table.Name + " does not specify a question group for one of its question columns");
								}
								QuestionVariable oQ = FindOrCreateQuestion(oCol.SRQ, oGrp);
								if (oQ == null)
								{
									throw new ApplicationException("Lookup table " + table.Name + " does not specify a question within question group " + oGrp.GroupBackendName);
								}
								QuestionValueVariable oVal = oQ.ValueVariable;
								oVal.Used = true;

								v = oVal.FullVariableName;

								// With the override on, the raw value is wrapped in
								// CSRuleVariableValue together with the variable name, group and
								// question. Grille-app questions pass an empty group name.
								if (this.m_bApplyRuleVariableOverride)
								{
									sQuestionGroup = StringInQuotes(oCol.SRQ.Type == SimpleRuleQuestionTypes.GrilleAppQuestion ? string.Empty : oGrp.GroupBackendName);
									sQuestion = StringInQuotes(oQ.QuestionBackendName);
									v = "CSRuleVariableValue(oRule, new RuleVariable(\"" + oVal.VariableName + "\", RuleVariableTypes.Question, " + oVal.FullVariableName + ", RuleSections.Value, " + sQuestionGroup + ", " + sQuestion + "))";
								}
								break;
							case SimpleRuleQuestionTypes.NotSet:
								throw new ApplicationException("Lookup table " + table.Name + " does not have a question");
							default:
								throw new NotImplementedException("Lookup table " + table.Name + " has an unrecognized question type " + oCol.SRQ.Type.ToString());
						}
						break;
					// Range columns return a best-fit lookup expression. Only the first one
					// declares tmpReturnCode, and every later range call in the same lookup reuses
					// it.
					case BOMLookupColumnTypes.TableLookup:
						v = GenerateRangeLookup(oCol, sb, bFirstRangeLookup);
						bFirstRangeLookup = false;
						break;
					default:
						throw new NotImplementedException("Lookup table " + table.Name + " has an unrecognized column type " + oCol.ColumnType.ToString());
				}
				// With five columns: column 1 sets sAttr1, 2 sets sAttr2, 3 sets sAttr3, 4 appends
				// to sAttr1, and 5 appends to sAttr2.
				switch (iAtt)
				{
					case 1:
						if (bUseAtt1)
						{
							sb.AppendLine(m_sIndent + m_VarAttr1.VariableName + " = " + v);
							bUseAtt1 = false;
						}
						else
						{
							sb.AppendLine(m_sIndent + m_VarAttr1.VariableName + " = " +
								m_VarAttr1.VariableName + sNextAtt + v);
						}
						m_VarAttr1.Used = true;
						iAtt = 2;
						break;
					case 2:
						if (bUseAtt2)
						{
							sb.AppendLine(m_sIndent + m_VarAttr2.VariableName + " = " + v);
							bUseAtt2 = false;
						}
						else
						{
							sb.AppendLine(m_sIndent + m_VarAttr2.VariableName + " = " +
								m_VarAttr2.VariableName + sNextAtt + v);
						}
						m_VarAttr2.Used = true;
						iAtt = 3;
						break;
					default:
						if (bUseAtt3)
						{
							sb.AppendLine(m_sIndent + m_VarAttr3.VariableName + " = " + v);
							bUseAtt3 = false;
						}
						else
						{
							sb.AppendLine(m_sIndent + m_VarAttr3.VariableName + " = " +
								m_VarAttr3.VariableName + sNextAtt + v);
						}
						m_VarAttr3.Used = true;
						iAtt = 1;
						break;
				} // end switch iAtt
			} // end foreach column

			// Attributes that never got a value are passed as String.Empty, so a one-column table
			// yields LookupAttribute(sAttr1, String.Empty, String.Empty, "<group ID>").
			sb.Append(m_sIndent + "sVal = DataAccess.LookupAttribute(");
			if (bUseAtt1)
			{
				sb.Append("String.Empty");
			}
			else
			{
				sb.Append(m_VarAttr1.VariableName);
			}
			if (bUseAtt2)
			{
				sb.Append(", String.Empty");
			}
			else
			{
				sb.Append(", " + m_VarAttr2.VariableName);
			}
			if (bUseAtt3)
			{
				sb.Append(", String.Empty");
			}
			else
			{
				sb.Append(", " + m_VarAttr3.VariableName);
			}
			sb.AppendLine(", \"" + table.GroupID + "\")");
		}

		/// <summary>
		/// Finds the range table whose group ID equals the column's lookup ID and returns a
		/// LookupDimAttrBestFit expression over that table's dimension value. Returns an empty
		/// string when no range table matches.
		/// </summary>
		private string GenerateRangeLookup(BOMLookupColumn oCol, StringBuilder sbCode, bool bFirstLookup)
		{
			string rc = string.Empty;
			BOMLookupTable oFound = null;
			BOMLookupTableList oTables = new BOMLookupTableList();
			DimensionVariable oDimVar = null;
			DimensionValueVariable oDimValVar = null;

			// All range tables are loaded from the database on each call, and the first one with a
			// matching group ID is used.
			oTables.LoadTablesByType(m_sPPlusConn, BOMLookupTableTypes.Range);
			foreach (BOMLookupTable oTable in oTables)
			{
				if (oTable.GroupID == oCol.LookupID)
				{
					oFound = oTable;
					break;
				}
			}
			// Dimensions are reused by ID, so a dimension read by several columns is declared once
			// in the container.
			if (oFound != null)
			{
				//check if this dimension is already declared
				foreach (DimensionVariable oVar in m_UnitOrSubunitVariables.Dimensions)
				{
					if (oFound.DimensionID == oVar.DimensionID)
					{
						oDimVar = oVar;
						break;
					}
				}
				// A new dimension variable takes the next counter value and the container's object
				// name for both itself and its value variable before joining the container.
				if (oDimVar == null)
				{
					//need to create and add to collection
					oDimVar = new DimensionVariable(
						oFound.DimensionID, //id
						oFound.DimensionBackendName, //and the group name
						m_iCounter++, //the variable counter
						QuestionConditionTypes.FreeNumeric
						);
					oDimVar.ContainerName = this.m_UnitOrSubunitVariables.ObjectName;
					oDimVar.ValueVariable.ContainerName = this.m_UnitOrSubunitVariables.ObjectName;
					m_UnitOrSubunitVariables.Dimensions.Add(oDimVar);
				}
				if (oDimVar != null)
				{
					oDimValVar = oDimVar.ValueVariable;
				}
				// Marking the value variable used makes the container declare and fill it.
				oDimValVar.Used = true;

				if (bFirstLookup)
				{
					sbCode.AppendLine(m_sIndent + "Dim tmpReturnCode as WeltaRia.Data.PricingReturnCodes");
				}
				// Example result for group 17: DataAccess.LookupDimAttrBestFit("-", "17",
				// <dimension value>, 0, tmpReturnCode).
				rc = "DataAccess.LookupDimAttrBestFit(";
				rc += StringInQuotes("-") + ", ";
				rc += StringInQuotes(oFound.GroupID.ToString()) + ", ";
				rc += oDimValVar.FullVariableName + ", ";
				rc += "0, tmpReturnCode)";
			}
			return rc;
		}

		/// <summary>
		/// Emits code that clears the shared oRule and stamps it with this rule's ID and all target
		/// IDs, so CSRuleVariableValue calls that follow in the same block see the current rule.
		/// </summary>
		private void SetRuleMainProperties(StringBuilder sb, BOMRule rule)
		{
			sb.AppendLine(this.m_sIndent + "oRule.Clear(False)");
			sb.AppendLine(this.m_sIndent + "oRule.RuleID = " + rule.ID.ToString());
			sb.AppendLine(this.m_sIndent + "oRule.AssemblyID = " + rule.TargetAssemblyID.ToString());
			sb.AppendLine(this.m_sIndent + "oRule.AssemblyInstructionID = " + rule.TargetAssmInstrID.ToString());
			sb.AppendLine(this.m_sIndent + "oRule.PartID = " + rule.TargetPartID.ToString());
			sb.AppendLine(this.m_sIndent + "oRule.PartInstructionID = " + rule.TargetPartInstrID.ToString());
			sb.AppendLine(this.m_sIndent + "oRule.RoutingCodeID = " + rule.TargetRoutingCodeID.ToString());
		}

		/// <summary>
		/// Adds the lookup's ID, table group ID and quoted name to oRule.
		/// </summary>
		private void SetRuleLookupProperties(StringBuilder sb, BOMLookupTable table)
		{
			sb.AppendLine(this.m_sIndent + "oRule.LookupID = " + table.ID.ToString());
			sb.AppendLine(this.m_sIndent + "oRule.LookupTableID = " + table.GroupID.ToString());
			sb.AppendLine(this.m_sIndent + "oRule.LookupName = " + SimpleRuleScriptGenerator.StringInQuotes(table.Name));
		}
		#endregion

		/// <summary>
		/// Appends target-ID clauses to a rule's condition, each prefixed with AND_SCRIPT. An ID of
		/// zero means no clause for that target.
		/// </summary>
		protected override void GenerateSingleExtraCondition(StringBuilder sb, SimpleRule rule)
		{
			BOMRule bRule;
			// A rule that is not a BOMRule fails the cast, and the method returns without
			// appending anything.
			try
			{
				bRule = (BOMRule)rule;
			}
			catch
			{
				return;
			}
			switch (bRule.RuleType)
			{
				// Assembly exclusions already switch on AssemblyID, so only the base-unit clause
				// can be added.
				case SimpleRuleTypes.WindowAssemblyExclusion:
				case SimpleRuleTypes.WrappingAssemblyExclusion:
					if (bRule.TargetBaseUnitID != 0)
					{
						sb.Append(AND_SCRIPT);
						if (bRule.ConditionTypes.TargetBaseUnitCondition == ConditionTypes.NotEqual)
						{
							sb.Append("Not ");
						}
						sb.Append("ShortDescriptionIDList.Contains(" +
							bRule.TargetBaseUnitID.ToString() + ")");
					}
					break;
				case SimpleRuleTypes.WindowAssmInstrExclusion:
				case SimpleRuleTypes.WrappingAssmInstrExclusion:
				case SimpleRuleTypes.WindowPartExclusion:
				case SimpleRuleTypes.WrappingPartExclusion:
				case SimpleRuleTypes.WindowRoutingCodeExclusion:
				case SimpleRuleTypes.WrappingRoutingCodeExclusion:
				case SimpleRuleTypes.WindowAssmInstrValue:
				case SimpleRuleTypes.WrappingAssmInstrValue:
				case SimpleRuleTypes.WindowPartValue:
				case SimpleRuleTypes.WrappingPartValue:
				case SimpleRuleTypes.WindowPartCode:
				case SimpleRuleTypes.WrappingPartCode:
					// Example: TargetAssemblyID 12 with NotEqual appends AssemblyID <> 12, and
					// base unit 5 with a non-NotEqual condition appends
					// ShortDescriptionIDList.Contains(5).
					if (bRule.TargetAssemblyID != 0)
					{
						sb.Append(AND_SCRIPT);
						sb.Append("AssemblyID ");
						if (bRule.ConditionTypes.TargetAssemblyCondition == ConditionTypes.NotEqual)
						{
							sb.Append("<> ");
						}
						else
						{
							sb.Append("= ");
						}
						sb.Append(bRule.TargetAssemblyID.ToString());
					}
					if (bRule.TargetBaseUnitID != 0)
					{
						sb.Append(AND_SCRIPT);
						if (bRule.ConditionTypes.TargetBaseUnitCondition == ConditionTypes.NotEqual)
						{
							sb.Append("Not ");
						}
						sb.Append("ShortDescriptionIDList.Contains(" +
							bRule.TargetBaseUnitID.ToString() + ")");
					}
					break;
				// Part-instruction types switch on InstructionID, so they may also restrict
				// AssemblyID and PartID.
				case SimpleRuleTypes.WindowPartInstrExclusion:
				case SimpleRuleTypes.WrappingPartInstrExclusion:
				case SimpleRuleTypes.WindowPartInstrValue:
				case SimpleRuleTypes.WrappingPartInstrValue:
					if (bRule.TargetAssemblyID != 0)
					{
						sb.Append(AND_SCRIPT);
						sb.Append("AssemblyID ");
						if (bRule.ConditionTypes.TargetAssemblyCondition == ConditionTypes.NotEqual)
						{
							sb.Append("<> ");
						}
						else
						{
							sb.Append("= ");
						}
						sb.Append(bRule.TargetAssemblyID.ToString());
					}
					if (bRule.TargetPartID != 0)
					{
						sb.Append(AND_SCRIPT);
						sb.Append("PartID ");
						if (bRule.ConditionTypes.TargetPartCondition == ConditionTypes.NotEqual)
						{
							sb.Append("<> ");
						}
						else
						{
							sb.Append("= ");
						}
						sb.Append(bRule.TargetPartID.ToString());
					}
					if (bRule.TargetBaseUnitID != 0)
					{
						sb.Append(AND_SCRIPT);
						if (bRule.ConditionTypes.TargetBaseUnitCondition == ConditionTypes.NotEqual)
						{
							sb.Append("Not ");
						}
						sb.Append("ShortDescriptionIDList.Contains(" +
							bRule.TargetBaseUnitID.ToString() + ")");
					}
					break;
				default:
					// Rule types not listed above stop generation with the type and rule ID in the
					// message.
					throw new NotImplementedException("Unrecognized BOM rule type " + bRule.RuleType.ToString() + " (rule ID " + bRule.ID + ")");
			}
		}

		/// <summary>
		/// Builds the history-log call written after each rule's action. The Has flags say which ID
		/// parameters exist in the generated signature.
		/// </summary>
		private class BomScriptHistoryEntryGenerator
		{
			public bool HasAssembly
			{
				get;
				set;
			}

			public bool HasPart
			{
				get;
				set;
			}

			public bool HasInstruction
			{
				get;
				set;
			}

			public bool HasRoutingCode
			{
				get;
				set;
			}

			/// <summary>
			/// All flags start false; each Generate method sets only those matching its signature.
			/// </summary>
			public BomScriptHistoryEntryGenerator()
			{
				this.HasAssembly = false;
				this.HasPart = false;
				this.HasInstruction = false;
				this.HasRoutingCode = false;
			}

			/// <summary>
			/// Picks the history method from the rule type and value source and appends its
			/// argument list. A value rule with none of the four value sources yields an empty
			/// string.
			/// </summary>
			public string GetScript(BOMRule rule)
			{
				string methodName = string.Empty;
				string methodArgs = string.Empty; ;
				// Any rule type whose name contains 'Exclusion', ignoring case, is logged as a
				// filter rule with no description arguments.
				if (rule.RuleType.ToString().IndexOf("Exclusion", StringComparison.OrdinalIgnoreCase) >= 0)
				{
					methodName = "AddHistoryLogEntryFilterRule";
					methodArgs = this.GetGenericFunctionArgs(rule); //no args
				}
				else
				{
					// Value sources are checked in the same priority order as GenerateValueAction,
					// so the log matches the code that set sVal.
					if (rule.StandardValue != null)
					{
						methodName = "AddHistoryLogEntryStandardValueRule";
						methodArgs = this.GetGenericFunctionArgs(rule, rule.StandardValue);
					}
					else if (rule.CustomValueFunction != null)
					{
						methodName = "AddHistoryLogEntryCustomFunctionRule";
						methodArgs = this.GetGenericFunctionArgs(rule, rule.CustomValueFunction.Name);
					}
					else if (rule.VirtualFunction != null)
					{
						// The virtual function's Name comes first, followed by its configured
						// arguments, each quoted later.
						methodName = "AddHistoryLogEntryVirtualFunctionRule";

						List<string> virtualFunctionArgs = new List<string>();
						virtualFunctionArgs.Add(rule.VirtualFunction.Name);
						if (rule.VirtualFunctionArgs != null && rule.VirtualFunctionArgs.Length > 0)
						{
							virtualFunctionArgs.AddRange(rule.VirtualFunctionArgs);
						}

						methodArgs = this.GetGenericFunctionArgs(rule, virtualFunctionArgs.ToArray());
					}
					else if (rule.LookupTable != null)
					{
						methodName = "AddHistoryLogEntryLookupTableRule";
						methodArgs = this.GetGenericFunctionArgs(rule, rule.LookupTable.Name);
					}
				}

				return methodName + methodArgs;
			}

			/// <summary>
			/// Argument order is rule ID, rc, assembly, instruction, part, routing code, action,
			/// target, then quoted descriptions. Window part value rule 7 with standard value ABC
			/// yields (7, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue,
			/// BomHistoryTargets.Part, "ABC").
			/// </summary>
			private string GetGenericFunctionArgs(BOMRule rule, params string[] description)
			{
				// -1 is passed for any ID that is not a parameter of the generated function.
				string sRoutingCodeId = this.HasRoutingCode ? PARAM_RCODE_ID : "-1";
				string sAssemblyId = this.HasAssembly ? PARAM_ASSEMBLY_ID : "-1";
				string sPartId = this.HasPart ? PARAM_PART_ID : "-1";
				string sInstructionId = this.HasInstruction ? PARAM_INSTR_ID : "-1";

				StringBuilder methodArgsText = new StringBuilder();
				methodArgsText.AppendFormat("({0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}",
					rule.ID, VAR_RC, sAssemblyId, sInstructionId, sPartId, sRoutingCodeId,
					GetRuleAction(rule), GetRuleTarget(rule));

				if (description.Length > 0)
				{
					foreach (string singleDescription in description)
					{
						methodArgsText.Append(", ");
						methodArgsText.Append(StringInQuotes(singleDescription));
					}
				}

				methodArgsText.Append(")");

				return methodArgsText.ToString();
			}

			/// <summary>
			/// Maps the rule action to a BomHistoryActions member name; actions not listed map to
			/// NoAction.
			/// </summary>
			private static string GetRuleAction(BOMRule rule)
			{
				string ruleAction = "BomHistoryActions.NoAction";

				switch (rule.Action)
				{
					case SRActions.Hide:
						ruleAction = "BomHistoryActions.Hide";
						break;
					case SRActions.Show:
						ruleAction = "BomHistoryActions.Show";
						break;
					case SRActions.Set:
						ruleAction = "BomHistoryActions.SetValue";
						break;
					case SRActions.PlusEquals:
						ruleAction = "BomHistoryActions.Add";
						break;
					case SRActions.TimesEquals:
						ruleAction = "BomHistoryActions.Multiply";
						break;
					case SRActions.ConcatenateA2B:
						ruleAction = "BomHistoryActions.Suffix";
						break;
					case SRActions.ConcatenateB2A:
						ruleAction = "BomHistoryActions.Prefix";
						break;
					case SRActions.MinusEquals:
						ruleAction = "BomHistoryActions.Subtract";
						break;
					case SRActions.DivideEquals:
						ruleAction = "BomHistoryActions.Divide";
						break;
				}

				return ruleAction;
			}

			/// <summary>
			/// Maps the rule type to a BomHistoryTargets member name; types not listed map to
			/// NoTarget.
			/// </summary>
			private static string GetRuleTarget(BOMRule rule)
			{
				string ruleAction = "BomHistoryTargets.NoTarget";

				switch (rule.RuleType)
				{
					case SimpleRuleTypes.WindowAssemblyExclusion:
					case SimpleRuleTypes.WrappingAssemblyExclusion:
						ruleAction = "BomHistoryTargets.Assembly";
						break;
					case SimpleRuleTypes.WindowAssmInstrExclusion:
					case SimpleRuleTypes.WrappingAssmInstrExclusion:
					case SimpleRuleTypes.WindowAssmInstrValue:
					case SimpleRuleTypes.WrappingAssmInstrValue:
						ruleAction = "BomHistoryTargets.Instruction";
						break;
					case SimpleRuleTypes.WindowPartExclusion:
					case SimpleRuleTypes.WrappingPartExclusion:
					case SimpleRuleTypes.WindowPartValue:
					case SimpleRuleTypes.WrappingPartValue:
						ruleAction = "BomHistoryTargets.Part";
						break;
					case SimpleRuleTypes.WindowPartInstrExclusion:
					case SimpleRuleTypes.WrappingPartInstrExclusion:
					case SimpleRuleTypes.WindowPartInstrValue:
					case SimpleRuleTypes.WrappingPartInstrValue:
						ruleAction = "BomHistoryTargets.PartInstruction";
						break;
					case SimpleRuleTypes.WindowRoutingCodeExclusion:
					case SimpleRuleTypes.WrappingRoutingCodeExclusion:
						ruleAction = "BomHistoryTargets.RoutingCode";
						break;
					case SimpleRuleTypes.WindowPartCode:
					case SimpleRuleTypes.WrappingPartCode:
						ruleAction = "BomHistoryTargets.PartCode";
						break;
				}

				return ruleAction;
			}
		}
	}
}
