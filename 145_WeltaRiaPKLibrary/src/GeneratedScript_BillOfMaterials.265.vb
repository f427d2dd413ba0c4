Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	' This class contains all the routines that replicate GetWindowInstructionValue() for each WNAI
	' It also contains routines that are called by the GetWindowInstructionValue to support data structures
	' that are not available to Interface - the routines are otherwise a direct conversion of the equivalent VSA script code
	Private Function GetWindowInstructionValue_Case482(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' GetWindowInstructionValue() for WNAI 482
		' VSA script code line numbers correspond to line numbers in WNAI instruction
		'
		Dim bom As String = String.Empty

		Dim sWindow As AWindow
		Dim sWrap As MIREVELWrapping
		Dim sAGrilleApp As AGrilleApp
		Dim BOMData As BOMRule
		Dim QuestionAnswer As String
		Dim iPConf As Integer
		Dim iPType As Integer
		Dim sConfigurationOperationVentingAnswer As String
		Dim sKPValue As String
		Dim sServiceCenterColor As String
		Dim sServiceCenterGlass As String
		Dim sSubBOMItems As BOMRule
		Dim srequired As String
		Dim sTempFDHeadAnchor As String
		Dim sTransomRequiredAnswer As String
		Dim x As Integer


		' Launch FlexPath script
		' User defined variables
		'

		' The original Standard FlexPath code did not include a local variable declaration for WindowInfo()
		' but instead had a class level Public declaration.  This has been changed to component level variable
		' Implement code similar to the following to initialize variable WindowInfo() with the information
		' required to build the Bill of Materials for the scheduled item this window represents
		' Array size, contents, and associated structure are the responsibility of the Company
		' WindowInfo(index, 1) is changed to WindowInfo(1) to convert to single dimension array
		' coded for single window having single array index

		'************* Insert Edits Below This Container Line - Do Not Modify or Delete This Line *************

		' Initialize script base variables
		sWindow = SourceWindow
		sWrap = Nothing
		sAGrilleApp = Nothing
		' Initialize input variables
		sWrap = sWindow.ParentWrapping
		sAGrilleApp = sWindow.GrilleApp

		' A new rule context is built on every call and carries the window, its parent
		' wrapping and its grille app. Each rule below calls SetMainProperties on it first,
		' with the same rule number it later passes to its history log entry.
		BOMData = New NonCS_BillOfMaterials.BOMRule
		BOMData.Window = sWindow
		BOMData.Wrapping = sWrap
		BOMData.GrilleApp = sAGrilleApp

		'--------------------------------------
		' Initialize user defined variables.
		'--------------------------------------
		Dim LookupTableAttributeValue As String
		LookupTableAttributeValue = CStr("")

		Dim sSystemColor As String = String.Empty
		Dim sPostTypeAnswer As Object
		Dim bRequired As Boolean

		' FPWindowInfo variable -set in Case Statement
		Dim WindowInfo As WindowInfo_WNAIV482

		' get the FPWindowInfo variable
		WindowInfo = New WindowInfo_WNAIV482(sWindow)

		' Get the lookup table context variables to be used to call BOM.ini once
		BOMData.SetMainProperties(42624, 0,482, 0, 0, 0)

		' LINE 004
		bRequired = (WindowInfo.iPConf = ProductConfigurations.OXNogging) AndAlso (CSRuleVariableValue(BOMData, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Length, "Unit Type", "Swing Orientation")) = "Inswing")
		' Rules 42624 and 42625 test exactly the same condition. Whenever this block runs, the
		' next one runs too, and its table 319 lookup replaces the value set here. The table
		' 320 result then remains visible only in this rule's history log entry.
		If bRequired Then
			' The second number and the "320" passed to LookupAttribute below name the same
			' table. Keep them in step when either changes. The text argument is the label
			' echoed in the history log entry.
			BOMData.SetLookupProperties(276, 320,  "Post 2 Type Standard (end post)")

			' Set Looup options
			sConfigurationOperationVentingAnswer = CSRuleVariableValue(BOMData, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WindowInfo.QV3_UnitType_OperationVentingAnswer, RuleSections.Width, "Unit Type", "Operation / Venting"))
			' Call BOMData.ini
			sKPValue = DataAccess.LookupAttribute(sConfigurationOperationVentingAnswer, String.Empty, String.Empty, "320")
			' Test KP returns
			bom = sKPValue
			' history log entry
			AddHistoryLogEntryLookupTableRule(42624, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "Post 2 Type Standard (end post)")
		End If


		' Get the lookup table context variables to be used to call BOM.ini once
		BOMData.SetMainProperties(42625, 0,482, 0, 0, 0)

		' LINE 006
		bRequired = (WindowInfo.iPConf = ProductConfigurations.OXNogging) AndAlso (CSRuleVariableValue(BOMData, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Length, "Unit Type", "Swing Orientation")) = "Inswing")
		' This lookup reads the configuration answer (QV4), while the standard post lookup
		' reads the operation answer (QV3). It assigns bom rather than appending to it.
		If bRequired Then
			BOMData.SetLookupProperties(275, 319,  "Post 2 Type Sidelite (end post)")

			' Set Looup options
			sConfigurationOperationVentingAnswer = CSRuleVariableValue(BOMData, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Width, "Unit Type", "Configuration Operation / Venting"))
			' Call BOMData.ini
			sKPValue = DataAccess.LookupAttribute(sConfigurationOperationVentingAnswer, String.Empty, String.Empty, "319")
			' Test KP returns
			bom = sKPValue
			' history log entry
			AddHistoryLogEntryLookupTableRule(42625, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "Post 2 Type Sidelite (end post)")
		End If


		' Get the lookup table context variables to be used to call BOM.ini once
		BOMData.SetMainProperties(57426, 0,482, 0, 0, 0)

		' LINE 009
		bRequired = (WindowInfo.iPConf = ProductConfigurations.OXNogging) AndAlso (CSRuleVariableValue(BOMData, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Length, "Unit Type", "Swing Orientation")) = "Outswing")
		' The outswing pair mirrors the inswing pair: table 315 first, then table 316 under
		' the same condition. An outswing OXNogging unit therefore leaves this pair holding
		' the table 316 result. A single swing answer cannot equal both "Inswing" and
		' "Outswing", so at most one pair runs.
		If bRequired Then
			BOMData.SetLookupProperties(271, 315,  "Post 1 Type Standard")

			' Set Looup options
			sConfigurationOperationVentingAnswer = CSRuleVariableValue(BOMData, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WindowInfo.QV3_UnitType_OperationVentingAnswer, RuleSections.Width, "Unit Type", "Operation / Venting"))
			' Call BOMData.ini
			sKPValue = DataAccess.LookupAttribute(sConfigurationOperationVentingAnswer, String.Empty, String.Empty, "315")
			' Test KP returns
			bom = sKPValue
			' history log entry
			AddHistoryLogEntryLookupTableRule(57426, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "Post 1 Type Standard")
		End If


		' Get the lookup table context variables to be used to call BOM.ini once
		BOMData.SetMainProperties(57427, 0,482, 0, 0, 0)

		' LINE 011
		bRequired = (WindowInfo.iPConf = ProductConfigurations.OXNogging) AndAlso (CSRuleVariableValue(BOMData, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Length, "Unit Type", "Swing Orientation")) = "Outswing")
		If bRequired Then
			BOMData.SetLookupProperties(272, 316,  "Post 1 Type Sidelite")

			' Set Looup options
			sConfigurationOperationVentingAnswer = CSRuleVariableValue(BOMData, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Width, "Unit Type", "Configuration Operation / Venting"))
			' Call BOMData.ini
			sKPValue = DataAccess.LookupAttribute(sConfigurationOperationVentingAnswer, String.Empty, String.Empty, "316")
			' Test KP returns
			bom = sKPValue
			' history log entry
			AddHistoryLogEntryLookupTableRule(57427, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "Post 1 Type Sidelite")
		End If


		' Get the lookup table context variables to be used to call BOM.ini once
		BOMData.SetMainProperties(66026, 0,482, 0, 0, 0)

		' LINE 013
		If (CSRuleVariableValue(BOMData, New RuleVariable("QV5_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV5_UnitType_MullingConstructionMethodAnswer, RuleSections.Length, "Unit Type", "Mulling Construction Method")) = "Double-Jamb Continuous") Then

			' Set Look Up options
			sKPValue = "BX"
			' Test Return from KP
			bom = sKPValue
			' "BX" replaces whatever post code was chosen above instead of adding to it. For a
			' Double-Jamb Continuous unit, the post lookups therefore show up only in the
			' history log. The answer must match this text exactly for the rule to fire.
			AddHistoryLogEntryStandardValueRule(66026, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "BX")
		End If

		' LINE 015
		If (True) Then

			' Set Look Up options
			sServiceCenterColor = "-RT"
			' Test Return from KP
			bom = bom & sServiceCenterColor
			' The suffix is appended unconditionally and last, so the result always ends in
			' "-RT". If table 319 returns P for an inswing OXNogging unit that is not
			' Double-Jamb Continuous, the result is "P-RT". A Double-Jamb Continuous unit
			' gives "BX-RT". A unit meeting none of the conditions gives "-RT" alone.
			AddHistoryLogEntryStandardValueRule(33145, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendToBillOfMaterials, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "-RT")
		End If


		' The result is the last value assigned by a matching rule, followed by "-RT".
		Return bom
	End Function


	Private Function GetWindowInstructionValue_Case483(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' GetWindowInstructionValue() for WNAI 483
		' VSA script code line numbers correspond to line numbers in WNAI instruction
		'
		Dim bom As String = String.Empty

		Dim sWindow As AWindow
		Dim sWrap As MIREVELWrapping
		Dim sAGrilleApp As AGrilleApp
		Dim BOMData As BOMRule
		Dim QuestionAnswer As String
		Dim iPConf As Integer
		Dim iPType As Integer
		Dim sConfigurationOperationVentingAnswer As String
		Dim sKPValue As String
		Dim sServiceCenterColor As String
		Dim sServiceCenterGlass As String
		Dim sSubBOMItems As BOMRule
		Dim srequired As String
		Dim sTempFDHeadAnchor As String
		Dim sTransomRequiredAnswer As String
		Dim x As Integer


		' Launch FlexPath script
		' User defined variables
		'

		' The original Standard FlexPath code did not include a local variable declaration for WindowInfo()
		' but instead had a class level Public declaration.  This has been changed to component level variable
		' Implement code similar to the following to initialize variable WindowInfo() with the information
		' required to build the Bill of Materials for the scheduled item this window represents
		' Array size, contents, and associated structure are the responsibility of the Company
		' WindowInfo(index, 1) is changed to WindowInfo(1) to convert to single dimension array
		' coded for single window having single array index

		'************* Insert Edits Below This Container Line - Do Not Modify or Delete This Line *************

		' Initialize script base variables
		sWindow = SourceWindow
		sWrap = Nothing
		sAGrilleApp = Nothing
		' Initialize input variables
		sWrap = sWindow.ParentWrapping
		sAGrilleApp = sWindow.GrilleApp

		BOMData = New NonCS_BillOfMaterials.BOMRule
		BOMData.Window = sWindow
		BOMData.Wrapping = sWrap
		BOMData.GrilleApp = sAGrilleApp

		'--------------------------------------
		' Initialize user defined variables.
		'--------------------------------------
		Dim LookupTableAttributeValue As String
		LookupTableAttributeValue = CStr("")

		Dim sDetailTypeAnswer As String = String.Empty
		Dim sPostTypeAnswer As Object
		Dim bRequired As Boolean

		' FPWindowInfo variable -set in Case Statement
		Dim WindowInfo As WindowInfo_WNAIV483

		' get the FPWindowInfo variable
		WindowInfo = New WindowInfo_WNAIV483(sWindow)

		' Get the lookup table context variables to be used to call BOM.ini once
		Dim LookupRoutineAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		BOMData.SetMainProperties(28386, 0,483, 0, 0, 0)

		' LINE 004
		bRequired = (WindowInfo.iPConf <> ProductConfigurations.OXNogging)
		' The conditions of rules 28386 and 42626 are complements on iPConf, so exactly one of
		' the two post lookups runs. A unit that is not OXNogging uses sidelite table 318 with
		' the configuration answer. An OXNogging unit uses standard table 317 with the
		' operation answer.
		If bRequired Then
			BOMData.SetLookupProperties(274, 318,  "Post 3 Type Sidelite (middle post)")

			' Set Looup options
			sConfigurationOperationVentingAnswer = CSRuleVariableValue(BOMData, New RuleVariable("QV2_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Width, "Unit Type", "Configuration Operation / Venting"))
			' Call BOMData.ini
			sKPValue = DataAccess.LookupAttribute(sConfigurationOperationVentingAnswer, String.Empty, String.Empty, "318")
			' Test KP returns
			bom = sKPValue
			' history log entry
			AddHistoryLogEntryLookupTableRule(28386, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "Post 3 Type Sidelite (middle post)")
		End If


		' Get the lookup table context variables to be used to call BOM.ini once
		BOMData.SetMainProperties(42626, 0,483, 0, 0, 0)

		' LINE 006
		bRequired = (WindowInfo.iPConf = ProductConfigurations.OXNogging)
		If bRequired Then
			BOMData.SetLookupProperties(273, 317,  "Post 3 Type Standard (middle post)")

			' Set Looup options
			sConfigurationOperationVentingAnswer = CSRuleVariableValue(BOMData, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WindowInfo.QV3_UnitType_OperationVentingAnswer, RuleSections.Width, "Unit Type", "Operation / Venting"))
			' Call BOMData.ini
			sKPValue = DataAccess.LookupAttribute(sConfigurationOperationVentingAnswer, String.Empty, String.Empty, "317")
			' Test KP returns
			bom = sKPValue
			' history log entry
			AddHistoryLogEntryLookupTableRule(42626, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "Post 3 Type Standard (middle post)")
		End If


		' Get the lookup table context variables to be used to call BOM.ini once
		BOMData.SetMainProperties(66027, 0,483, 0, 0, 0)

		' LINE 008
		If (CSRuleVariableValue(BOMData, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Length, "Unit Type", "Mulling Construction Method")) = "Double-Jamb Continuous") Then

			' Set Look Up options
			sKPValue = "BX"
			' Test Return from KP
			bom = sKPValue
			' As with the post rules, "BX" replaces the post code chosen above rather than
			' extending it. Any suffix rules that follow append to "BX".
			AddHistoryLogEntryStandardValueRule(66027, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "BX")
		End If

		' LINE 010
		If (WindowInfo.CFNotSet_A11I519Cac) Then
			' CustomCondition results are cached on WindowInfo behind the CFNotSet flags, so
			' each named condition is evaluated at most once per call. WindowInfo is created
			' anew on every call, so no cached value carries over between calls. Set the value
			' before clearing the flag, or a later test reads an unset result.
			WindowInfo.CF_A11I519Cac = CustomCondition("A11I519Cac", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(LookupRoutineAttributes))
			WindowInfo.CFNotSet_A11I519Cac = False
		End If
		bRequired = Not WindowInfo.CF_A11I519Cac
		If bRequired Then
			If (WindowInfo.CFNotSet_A11I520Cac) Then
				WindowInfo.CF_A11I520Cac = CustomCondition("A11I520Cac", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(LookupRoutineAttributes))
				WindowInfo.CFNotSet_A11I520Cac = False
			End If
			bRequired = Not WindowInfo.CF_A11I520Cac
		End If
		If Not bRequired Then
			If (WindowInfo.CFNotSet_A11I521Cac) Then
				WindowInfo.CF_A11I521Cac = CustomCondition("A11I521Cac", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(LookupRoutineAttributes))
				WindowInfo.CFNotSet_A11I521Cac = False
			End If
			bRequired = WindowInfo.CF_A11I521Cac
		End If
		If Not bRequired Then
			If (WindowInfo.CFNotSet_A11I522Cac) Then
				WindowInfo.CF_A11I522Cac = CustomCondition("A11I522Cac", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(LookupRoutineAttributes))
				WindowInfo.CFNotSet_A11I522Cac = False
			End If
			bRequired = WindowInfo.CF_A11I522Cac
		End If
		If bRequired Then

			' Set Look Up options
			sServiceCenterColor = "-LT"
			' Test Return from KP
			bom = bom & sServiceCenterColor
			AddHistoryLogEntryStandardValueRule(33148, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendToBillOfMaterials, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "-LT")
		End If

		' LINE 012
		If (WindowInfo.CFNotSet_A11I521Cac) Then
			WindowInfo.CF_A11I521Cac = CustomCondition("A11I521Cac", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(LookupRoutineAttributes))
			WindowInfo.CFNotSet_A11I521Cac = False
		End If
		bRequired = Not WindowInfo.CF_A11I521Cac
		If bRequired Then
			If (WindowInfo.CFNotSet_A11I522Cac) Then
				WindowInfo.CF_A11I522Cac = CustomCondition("A11I522Cac", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(LookupRoutineAttributes))
				WindowInfo.CFNotSet_A11I522Cac = False
			End If
			bRequired = Not WindowInfo.CF_A11I522Cac
		End If
		' The suffixes follow rule order, so "-LT" always comes before "-RT". With all four
		' conditions false, the post code gets "-LT-RT". With only A11I519Cac true, it gets
		' "-RT". With A11I521Cac true, it gets "-LT" alone.
		If bRequired Then

			' Set Look Up options
			sServiceCenterColor = "-RT"
			' Test Return from KP
			bom = bom & sServiceCenterColor
			AddHistoryLogEntryStandardValueRule(60350, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendToBillOfMaterials, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "-RT")
		End If

		' The result is the post code or "BX", followed by zero, one or both direction
		' suffixes. If no earlier rule set a value, it can be only a suffix.
		Return bom
	End Function


	Private Function GetWindowInstructionValue_Case738(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' GetWindowInstructionValue() for WNAI 738
		' VSA script code line numbers correspond to line numbers in WNAI instruction
		'
		Dim bom As String = String.Empty

		Dim sWindow As AWindow
		Dim sWrap As MIREVELWrapping
		Dim sAGrilleApp As AGrilleApp
		Dim BOMData As BOMRule
		Dim QuestionAnswer As String
		Dim iPConf As Integer
		Dim iPType As Integer
		Dim sConfigurationOperationVentingAnswer As String
		Dim sKPValue As String
		Dim sServiceCenterColor As String
		Dim sServiceCenterGlass As String
		Dim sSubBOMItems As BOMRule
		Dim srequired As String
		Dim sTempFDHeadAnchor As String
		Dim sTransomRequiredAnswer As String
		Dim x As Integer


		' Launch FlexPath script
		' User defined variables
		'

		' The original Standard FlexPath code did not include a local variable declaration for WindowInfo()
		' but instead had a class level Public declaration.  This has been changed to component level variable
		' Implement code similar to the following to initialize variable WindowInfo() with the information
		' required to build the Bill of Materials for the scheduled item this window represents
		' Array size, contents, and associated structure are the responsibility of the Company
		' WindowInfo(index, 1) is changed to WindowInfo(1) to convert to single dimension array
		' coded for single window having single array index

		'************* Insert Edits Below This Container Line - Do Not Modify or Delete This Line *************

		' Initialize script base variables
		sWindow = SourceWindow
		sWrap = Nothing
		sAGrilleApp = Nothing
		' Initialize input variables
		sWrap = sWindow.ParentWrapping
		sAGrilleApp = sWindow.GrilleApp

		BOMData = New NonCS_BillOfMaterials.BOMRule
		BOMData.Window = sWindow
		BOMData.Wrapping = sWrap
		BOMData.GrilleApp = sAGrilleApp

		'--------------------------------------
		' Initialize user defined variables.
		'--------------------------------------
		Dim LookupTableAttributeValue As String
		Dim sMountingHole As String = String.Empty

		' LINE 006
		If (True) Then

			' Set Look Up options
			sMountingHole = "PREP"
			' Test Return from KP
			bom = sMountingHole
			' This case always returns "PREP". Cases 735, 736 and 737 differ from it only in
			' the rule number sent to the history log (66508 through 66511). A change to the
			' prep value has to be made in all four.
			AddHistoryLogEntryStandardValueRule(66508, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "PREP")
		End If


		Return bom
	End Function


	Private Function GetWindowInstructionValue_Case735(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' GetWindowInstructionValue() for WNAI 735
		' VSA script code line numbers correspond to line numbers in WNAI instruction
		'
		Dim bom As String = String.Empty

		Dim sWindow As AWindow
		Dim sWrap As MIREVELWrapping
		Dim sAGrilleApp As AGrilleApp
		Dim BOMData As BOMRule
		Dim QuestionAnswer As String
		Dim iPConf As Integer
		Dim iPType As Integer
		Dim sConfigurationOperationVentingAnswer As String
		Dim sKPValue As String
		Dim sServiceCenterColor As String
		Dim sServiceCenterGlass As String
		Dim sSubBOMItems As BOMRule
		Dim srequired As String
		Dim sTempFDHeadAnchor As String
		Dim sTransomRequiredAnswer As String
		Dim x As Integer


		' Launch FlexPath script
		' User defined variables
		'

		' The original Standard FlexPath code did not include a local variable declaration for WindowInfo()
		' but instead had a class level Public declaration.  This has been changed to component level variable
		' Implement code similar to the following to initialize variable WindowInfo() with the information
		' required to build the Bill of Materials for the scheduled item this window represents
		' Array size, contents, and associated structure are the responsibility of the Company
		' WindowInfo(index, 1) is changed to WindowInfo(1) to convert to single dimension array
		' coded for single window having single array index

		'************* Insert Edits Below This Container Line - Do Not Modify or Delete This Line *************

		' Initialize script base variables
		sWindow = SourceWindow
		sWrap = Nothing
		sAGrilleApp = Nothing
		' Initialize input variables
		sWrap = sWindow.ParentWrapping
		sAGrilleApp = sWindow.GrilleApp

		BOMData = New NonCS_BillOfMaterials.BOMRule
		BOMData.Window = sWindow
		BOMData.Wrapping = sWrap
		BOMData.GrilleApp = sAGrilleApp

		'--------------------------------------
		' Initialize user defined variables.
		'--------------------------------------
		Dim LookupTableAttributeValue As String
		Dim sMountingHole As String = String.Empty

		' LINE 006
		If (True) Then

			' Set Look Up options
			sMountingHole = "PREP"
			' Test Return from KP
			bom = sMountingHole
			' This is the same fixed "PREP" as case 738. Only the logged rule number 66509
			' differs.
			AddHistoryLogEntryStandardValueRule(66509, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "PREP")
		End If


		Return bom
	End Function


	Private Function GetWindowInstructionValue_Case736(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' GetWindowInstructionValue() for WNAI 736
		' VSA script code line numbers correspond to line numbers in WNAI instruction
		'
		Dim bom As String = String.Empty

		Dim sWindow As AWindow
		Dim sWrap As MIREVELWrapping
		Dim sAGrilleApp As AGrilleApp
		Dim BOMData As BOMRule
		Dim QuestionAnswer As String
		Dim iPConf As Integer
		Dim iPType As Integer
		Dim sConfigurationOperationVentingAnswer As String
		Dim sKPValue As String
		Dim sServiceCenterColor As String
		Dim sServiceCenterGlass As String
		Dim sSubBOMItems As BOMRule
		Dim srequired As String
		Dim sTempFDHeadAnchor As String
		Dim sTransomRequiredAnswer As String
		Dim x As Integer


		' Launch FlexPath script
		' User defined variables
		'

		' The original Standard FlexPath code did not include a local variable declaration for WindowInfo()
		' but instead had a class level Public declaration.  This has been changed to component level variable
		' Implement code similar to the following to initialize variable WindowInfo() with the information
		' required to build the Bill of Materials for the scheduled item this window represents
		' Array size, contents, and associated structure are the responsibility of the Company
		' WindowInfo(index, 1) is changed to WindowInfo(1) to convert to single dimension array
		' coded for single window having single array index

		'************* Insert Edits Below This Container Line - Do Not Modify or Delete This Line *************

		' Initialize script base variables
		sWindow = SourceWindow
		sWrap = Nothing
		sAGrilleApp = Nothing
		' Initialize input variables
		sWrap = sWindow.ParentWrapping
		sAGrilleApp = sWindow.GrilleApp

		BOMData = New NonCS_BillOfMaterials.BOMRule
		BOMData.Window = sWindow
		BOMData.Wrapping = sWrap
		BOMData.GrilleApp = sAGrilleApp

		'--------------------------------------
		' Initialize user defined variables.
		'--------------------------------------
		Dim LookupTableAttributeValue As String
		Dim sMountingHole As String = String.Empty

		' LINE 006
		If (True) Then

			' Set Look Up options
			sMountingHole = "PREP"
			' Test Return from KP
			bom = sMountingHole
			' This is the same fixed "PREP" as case 738. Only the logged rule number 66510
			' differs.
			AddHistoryLogEntryStandardValueRule(66510, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "PREP")
		End If


		Return bom
	End Function


	Private Function GetWindowInstructionValue_Case737(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' GetWindowInstructionValue() for WNAI 737
		' VSA script code line numbers correspond to line numbers in WNAI instruction
		'
		Dim bom As String = String.Empty

		Dim sWindow As AWindow
		Dim sWrap As MIREVELWrapping
		Dim sAGrilleApp As AGrilleApp
		Dim BOMData As BOMRule
		Dim QuestionAnswer As String
		Dim iPConf As Integer
		Dim iPType As Integer
		Dim sConfigurationOperationVentingAnswer As String
		Dim sKPValue As String
		Dim sServiceCenterColor As String
		Dim sServiceCenterGlass As String
		Dim sSubBOMItems As BOMRule
		Dim srequired As String
		Dim sTempFDHeadAnchor As String
		Dim sTransomRequiredAnswer As String
		Dim x As Integer


		' Launch FlexPath script
		' User defined variables
		'

		' The original Standard FlexPath code did not include a local variable declaration for WindowInfo()
		' but instead had a class level Public declaration.  This has been changed to component level variable
		' Implement code similar to the following to initialize variable WindowInfo() with the information
		' required to build the Bill of Materials for the scheduled item this window represents
		' Array size, contents, and associated structure are the responsibility of the Company
		' WindowInfo(index, 1) is changed to WindowInfo(1) to convert to single dimension array
		' coded for single window having single array index

		'************* Insert Edits Below This Container Line - Do Not Modify or Delete This Line *************

		' Initialize script base variables
		sWindow = SourceWindow
		sWrap = Nothing
		sAGrilleApp = Nothing
		' Initialize input variables
		sWrap = sWindow.ParentWrapping
		sAGrilleApp = sWindow.GrilleApp

		BOMData = New NonCS_BillOfMaterials.BOMRule
		BOMData.Window = sWindow
		BOMData.Wrapping = sWrap
		BOMData.GrilleApp = sAGrilleApp

		'--------------------------------------
		' Initialize user defined variables.
		'--------------------------------------
		Dim LookupTableAttributeValue As String
		Dim sMountingHole As String = String.Empty

		' LINE 006
		If (True) Then

			' Set Look Up options
			sMountingHole = "PREP"
			' Test Return from KP
			bom = sMountingHole
			' This is the same fixed "PREP" as case 738. Only the logged rule number 66511
			' differs.
			AddHistoryLogEntryStandardValueRule(66511, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "PREP")
		End If


		Return bom
	End Function


	Private Function GetWindowInstructionValue_Case523(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' GetWindowInstructionValue() for WNAI 523
		' VSA script code line numbers correspond to line numbers in WNAI instruction
		'
		Dim bom As String = String.Empty

		Dim sWindow As AWindow
		Dim sWrap As MIREVELWrapping
		Dim sAGrilleApp As AGrilleApp
		Dim BOMData As BOMRule
		Dim QuestionAnswer As String
		Dim iPConf As Integer
		Dim iPType As Integer
		Dim sConfigurationOperationVentingAnswer As String
		Dim sKPValue As String
		Dim sServiceCenterColor As String
		Dim sServiceCenterGlass As String
		Dim sSubBOMItems As BOMRule
		Dim srequired As String
		Dim sTempFDHeadAnchor As String
		Dim sTransomRequiredAnswer As String
		Dim x As Integer


		' Launch FlexPath script
		' User defined variables
		'

		' The original Standard FlexPath code did not include a local variable declaration for WindowInfo()
		' but instead had a class level Public declaration.  This has been changed to component level variable
		' Implement code similar to the following to initialize variable WindowInfo() with the information
		' required to build the Bill of Materials for the scheduled item this window represents
		' Array size, contents, and associated structure are the responsibility of the Company
		' WindowInfo(index, 1) is changed to WindowInfo(1) to convert to single dimension array
		' coded for single window having single array index

		'************* Insert Edits Below This Container Line - Do Not Modify or Delete This Line *************

		' Initialize script base variables
		sWindow = SourceWindow
		sWrap = Nothing
		sAGrilleApp = Nothing
		' Initialize input variables
		sWrap = sWindow.ParentWrapping
		sAGrilleApp = sWindow.GrilleApp

		BOMData = New NonCS_BillOfMaterials.BOMRule
		BOMData.Window = sWindow
		BOMData.Wrapping = sWrap
		BOMData.GrilleApp = sAGrilleApp

		'--------------------------------------
		' Initialize user defined variables.
		'--------------------------------------
		Dim LookupTableAttributeValue As String
		LookupTableAttributeValue = CStr("")

		Dim sPostTypeAnswer As Object

		' Get the lookup table context variables to be used to call BOM.ini once
		Dim LookupRoutineAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' LINE 006
		If (True) Then
			' The result is the backend name of the window's current "Unit Type" / "Product
			' Branding" answer, passed through with no suffix. Whatever this call returns for
			' the window becomes the result unchanged.
			LookupTableAttributeValue = GetWindowQuestionCurrentAnswerBackendName(LookupRoutineAttributes, "Unit Type", "Product Branding")
			bom = LookupTableAttributeValue
			' The history entry records the question and section names, not the answer. The
			' answer appears only as the logged bom value.
			AddHistoryLogEntryVirtualFunctionRule(42639, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "Get Question Current Answer Backend Name (Window)", "Unit Type", "Product Branding")
		End If

		Return bom
	End Function


	Private Function GetWindowInstructionValue_Case446(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' GetWindowInstructionValue() for WNAI 446
		' VSA script code line numbers correspond to line numbers in WNAI instruction
		'
		Dim bom As String = String.Empty

		Dim sWindow As AWindow
		Dim sWrap As MIREVELWrapping
		Dim sAGrilleApp As AGrilleApp
		Dim BOMData As BOMRule
		Dim QuestionAnswer As String
		Dim iPConf As Integer
		Dim iPType As Integer
		Dim sConfigurationOperationVentingAnswer As String
		Dim sKPValue As String
		Dim sServiceCenterColor As String
		Dim sServiceCenterGlass As String
		Dim sSubBOMItems As BOMRule
		Dim srequired As String
		Dim sTempFDHeadAnchor As String
		Dim sTransomRequiredAnswer As String
		Dim x As Integer


		' Launch FlexPath script
		' User defined variables
		'

		' The original Standard FlexPath code did not include a local variable declaration for WindowInfo()
		' but instead had a class level Public declaration.  This has been changed to component level variable
		' Implement code similar to the following to initialize variable WindowInfo() with the information
		' required to build the Bill of Materials for the scheduled item this window represents
		' Array size, contents, and associated structure are the responsibility of the Company
		' WindowInfo(index, 1) is changed to WindowInfo(1) to convert to single dimension array
		' coded for single window having single array index

		'************* Insert Edits Below This Container Line - Do Not Modify or Delete This Line *************

		' Initialize script base variables
		sWindow = SourceWindow
		sWrap = Nothing
		sAGrilleApp = Nothing
		' Initialize input variables
		sWrap = sWindow.ParentWrapping
		sAGrilleApp = sWindow.GrilleApp

		BOMData = New NonCS_BillOfMaterials.BOMRule
		BOMData.Window = sWindow
		BOMData.Wrapping = sWrap
		BOMData.GrilleApp = sAGrilleApp

		'--------------------------------------
		' Initialize user defined variables.
		'--------------------------------------
		Dim LookupTableAttributeValue As String
		LookupTableAttributeValue = CStr("")

		' Get the lookup table context variables to be used to call BOM.ini once
		Dim LookupRoutineAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' LINE 006
		If (True) Then
			' The product configuration is returned exactly as the call gives it, with no
			' lookup or suffix applied.
			LookupTableAttributeValue = GetWindowProductConfiguration(LookupRoutineAttributes)
			bom = LookupTableAttributeValue
			AddHistoryLogEntryVirtualFunctionRule(26826, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "Get Window Product Configuration")
		End If

		Return bom
	End Function


	Private Function GetWindowInstructionValue_Case940(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' GetWindowInstructionValue() for WNAI 940
		' VSA script code line numbers correspond to line numbers in WNAI instruction
		'
		Dim bom As String = String.Empty

		Dim sWindow As AWindow
		Dim sWrap As MIREVELWrapping
		Dim sAGrilleApp As AGrilleApp
		Dim BOMData As BOMRule
		Dim QuestionAnswer As String
		Dim iPConf As Integer
		Dim iPType As Integer
		Dim sConfigurationOperationVentingAnswer As String
		Dim sKPValue As String
		Dim sServiceCenterColor As String
		Dim sServiceCenterGlass As String
		Dim sSubBOMItems As BOMRule
		Dim srequired As String
		Dim sTempFDHeadAnchor As String
		Dim sTransomRequiredAnswer As String
		Dim x As Integer


		' Launch FlexPath script
		' User defined variables
		'

		' The original Standard FlexPath code did not include a local variable declaration for WindowInfo()
		' but instead had a class level Public declaration.  This has been changed to component level variable
		' Implement code similar to the following to initialize variable WindowInfo() with the information
		' required to build the Bill of Materials for the scheduled item this window represents
		' Array size, contents, and associated structure are the responsibility of the Company
		' WindowInfo(index, 1) is changed to WindowInfo(1) to convert to single dimension array
		' coded for single window having single array index

		'************* Insert Edits Below This Container Line - Do Not Modify or Delete This Line *************

		' Initialize script base variables
		sWindow = SourceWindow
		sWrap = Nothing
		sAGrilleApp = Nothing
		' Initialize input variables
		sWrap = sWindow.ParentWrapping
		sAGrilleApp = sWindow.GrilleApp

		BOMData = New NonCS_BillOfMaterials.BOMRule
		BOMData.Window = sWindow
		BOMData.Wrapping = sWrap
		BOMData.GrilleApp = sAGrilleApp

		'--------------------------------------
		' Initialize user defined variables.
		'--------------------------------------
		Dim LookupTableAttributeValue As String

		Dim sComponentBehaviorAnswer As String = String.Empty
		Dim sDetailTypeAnswer As String
		Dim sDetailColor As String
		Dim bRequired As Boolean

		' FPWindowInfo variable -set in Case Statement
		Dim WindowInfo As WindowInfo_WNAIV940

		' get the FPWindowInfo variable
		WindowInfo = New WindowInfo_WNAIV940(sWindow)

		' Get the lookup table context variables to be used to call BOM.ini once
		Dim LookupRoutineAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' LINE 005
		If (True) Then
			' "D" is only the starting value. Each later rule that matches replaces bom, so
			' the last matching rule decides the result.
			sComponentBehaviorAnswer = "D"
			bom = sComponentBehaviorAnswer
			AddHistoryLogEntryStandardValueRule(72622, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "D")
		End If

		BOMData.SetMainProperties(72624, 0,0, 0, 0, 0)

		' LINE 007
bRequired = (WindowInfo.iPType = ProductTypes.T_Placeholder) AndAlso (WindowInfo.iPConf = ProductConfigurations.OXNogging) AndAlso (CSRuleVariableValue(BOMData, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Length, "Unit Type", "Swing Orientation")) = "Inswing")
' The helper receives the current bom and its return value replaces it. Whether the starting "D"
' survives depends on what the helper does with its input.
If bRequired Then
bom = GetWindowInstructionValue_Case940_R72624(AssemblyID, InstructionID, bom, BOMData,  WindowInfo, LookupRoutineAttributes)
End If

		' LINE 010
bRequired = (WindowInfo.iPType <> ProductTypes.Screen)
bRequired = bRequired AndAlso (WindowInfo.iPType <> ProductTypes.Placeholder7)
bRequired = bRequired AndAlso (WindowInfo.iPType <> ProductTypes.Placeholder8)
bRequired = bRequired AndAlso (WindowInfo.iPType <> ProductTypes.Placeholder6)
bRequired = bRequired AndAlso (WindowInfo.iPType <> ProductTypes.Placeholder9)
bRequired = bRequired AndAlso (WindowInfo.iPType <> ProductTypes.Placeholder14)
If bRequired Then
' This rule runs after rule 72624, so when both apply it receives that rule's result as its
' input bom.
bom = GetWindowInstructionValue_Case940_R74306(AssemblyID, InstructionID, bom, BOMData,  WindowInfo, LookupRoutineAttributes)
End If

		' LINE 013
		If (WindowInfo.iPType = ProductTypes.Placeholder6) OrElse (WindowInfo.iPType = ProductTypes.Placeholder7) OrElse (WindowInfo.iPType = ProductTypes.Placeholder8) OrElse (WindowInfo.iPType = ProductTypes.Placeholder9) OrElse (WindowInfo.AU14_EQ_iBasePType()) OrElse (WindowInfo.AU15_EQ_iBasePType()) OrElse (WindowInfo.AU16_EQ_iBasePType()) OrElse (WindowInfo.AU17_EQ_iBasePType()) Then
			sDetailTypeAnswer = "A"
			bom = sDetailTypeAnswer
			AddHistoryLogEntryStandardValueRule(72621, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "A")
		End If

		' LINE 018
		If (WindowInfo.iSeriesID = 20) Then
			sDetailColor = "T"
			bom = sDetailColor
			AddHistoryLogEntryStandardValueRule(72626, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "T")
		End If

		' LINE 019
		If (WindowInfo.iPType = ProductTypes.Screen) Then
			sDetailTypeAnswer = "P"
			bom = sDetailTypeAnswer
			AddHistoryLogEntryStandardValueRule(74401, bom, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetLookupValueFromSpreadsheet, NonCS_BillOfMaterials.BomHistoryTargets.ToBomIni, "P")
		End If

		' The result is a single code from the rules above and never carries a suffix.
		Return bom
	End Function


End Class
