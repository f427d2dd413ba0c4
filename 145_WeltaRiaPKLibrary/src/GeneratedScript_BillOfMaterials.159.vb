' Computes bill-of-materials instruction values for window and door assemblies as strings by
' running a fixed sequence of rules. Each rule replaces, appends to or adjusts a running result
' rc, then records a history entry under its rule id. The case methods for 509 and 514 bind a
' BOMRule to the source window, its wrapping and grille app, and build a WindowInfo property
' holder and lookup attributes. They pass these with rc to helper methods named after rule ids,
' which return the new rc because rc is passed by value. Custom conditions are cached on the
' shared winProps, so each is evaluated at most once per winProps instance.
#Region " Imports "
Imports System

Imports WeltaRia
Imports ZALDETIA.DataServices.PublicObjectModel.Business

#End Region ' Imports

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Starts from the window's "Panel Width" and applies fixed offsets: it subtracts .0625 and
	''' .522, adds .125 up to three times depending on custom conditions, and finally subtracts
	''' .0625 and .522 again. For example, a width of 36 with no additions goes 36 → 35.9375 →
	''' 35.4155 → 35.353 → 34.831. The incoming rc is overwritten at the first step, so its value on
	''' entry is never used.
	''' </summary>
	Private Function GetWindowInstructionValue_Case513_R57699(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV513, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim fValue, fCompare As Single ' 2x
		Dim sValue As String = String.Empty
		fValue = 0.0F ' Initialize
		fCompare = 0.0F ' Initialize
		Dim bCondition As Boolean

		If True Then
			' GET_DIMENSION_VALUE_WINDOW (57691)
			sValue = GetWindowDimensionValue(oAttributes, "Panel Width")

			' The looked-up dimension replaces whatever rc held. Every later step works from this
			' value.
			rc = sValue
			AddHistoryLogEntryVirtualFunctionRule(57691, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.Operand, "Get Dimension Value (Window)", "Panel Width")

			' SUBTRACT_FROM_DIMENSION (62162)
			sValue = ".0625"
			' Each arithmetic step follows one pattern. If rc parses as Single, the operand is
			' applied and the result is formatted back. Non-numeric, non-empty rc text passes
			' through unchanged. An empty rc becomes the m_sError message formatted with the rule
			' id and the verb.
			If FormatAsSingle(rc, fValue) Then
				If FormatAsSingle(sValue, fCompare) Then
					fValue -= fCompare
					rc = SingleToString(fValue)
				Else
					rc = sValue
				End If
			Else
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "62162", "subtract from")
				End If
			End If
			' The history entry is written whether or not the arithmetic succeeded, so the log
			' also records pass-through text and error strings.
			AddHistoryLogEntryStandardValueRule(62162, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Operand, ".0625")
			' SUBTRACT_FROM_DIMENSION (61805)
			sValue = ".522"
			If FormatAsSingle(rc, fValue) Then
				If FormatAsSingle(sValue, fCompare) Then
					fValue -= fCompare
					rc = SingleToString(fValue)
				Else
					rc = sValue
				End If
			Else
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "61805", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(61805, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Operand, ".522")
		End If
		' The shared oRule is set to rule 61807 before the rule variables for the 61807 condition
		' are read through CSRuleVariableValue.
		oRule.SetMainProperties(61807, 0, 513, 0, 0, 0)
		' Lines up to 96 combine into: (swing answer "Inswing" and A11I519Csl and
		' IsHingedOnLeftSL) or (swing answer "Outswing" and A11I519Csl and IsHingedOnRightSL).
		' Each later test runs only if the earlier ones leave bCondition in the needed state, so
		' custom conditions that are not needed are never computed.
		bCondition = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Actual, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Invalid, "Unit Type", "Swing Orientation"))) = "Inswing"
		If bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csl = False
			End If
			bCondition = winProps.CF_A11I519Csl
		End If
		If bCondition Then
			' If Condition
			If winProps.CFNotSet_IsHingedOnLeftSL Then
				winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_IsHingedOnLeftSL = False
			End If
			bCondition = winProps.CF_IsHingedOnLeftSL
		End If
		' Only reached when the Inswing chain failed, so the Outswing chain acts as the second
		' half of an OR.
		If Not bCondition Then
			bCondition = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Actual, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Invalid, "Unit Type", "Swing Orientation"))) = "Outswing"
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_A11I519Csl Then
					winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Csl = False
				End If
				bCondition = winProps.CF_A11I519Csl
			End If
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_IsHingedOnRightSL Then
					winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_IsHingedOnRightSL = False
				End If
				bCondition = winProps.CF_IsHingedOnRightSL
			End If
		End If
		' Adds .125 when either swing/hinge combination matched. With the 35.4155 intermediate
		' from the example, rc becomes 35.5405 before the later steps.
		If bCondition Then
			' ADD_TO_DIMENSION (61807)
			sValue = ".125"
			If FormatAsSingle(rc, fValue) Then
				If FormatAsSingle(sValue, fCompare) Then
					fValue += fCompare
					rc = SingleToString(fValue)
				Else
					rc = sValue
				End If
			Else
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "61807", "add to")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(61807, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Operand, ".125")
		End If
		' A11I519Csa is evaluated unconditionally here, unlike the short-circuited conditions
		' above.
		If winProps.CFNotSet_A11I519Csa Then
			winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I519Csa = False
		End If
		bCondition = winProps.CF_A11I519Csa
		If bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csl = False
			End If
			bCondition = Not winProps.CF_A11I519Csl
		End If
		' Reached when Csa is false or when Csl is true. In the second case Not Csl is false, and
		' the A11I519Cac test is skipped.
		If Not bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csl = False
			End If
			bCondition = Not winProps.CF_A11I519Csl
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_A11I519Cac Then
					winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Cac = False
				End If
				bCondition = winProps.CF_A11I519Cac
			End If
		End If
		' Second possible .125 addition, logged as rule 61809.
		If bCondition Then
			' ADD_TO_DIMENSION (61809)
			sValue = ".125"
			If FormatAsSingle(rc, fValue) Then
				If FormatAsSingle(sValue, fCompare) Then
					fValue += fCompare
					rc = SingleToString(fValue)
				Else
					rc = sValue
				End If
			Else
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "61809", "add to")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(61809, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Operand, ".125")
		End If
		If winProps.CFNotSet_A11I519Cac Then
			winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I519Cac = False
		End If
		' A11I519Cac alone adds a further .125. When Cac holds and Csl does not, the 61809 and
		' 61810 steps together add .25: for example, 35.4155 → 35.5405 → 35.6655.
		If winProps.CF_A11I519Cac Then
			' ADD_TO_DIMENSION (61810)
			sValue = ".125"
			If FormatAsSingle(rc, fValue) Then
				If FormatAsSingle(sValue, fCompare) Then
					fValue += fCompare
					rc = SingleToString(fValue)
				Else
					rc = sValue
				End If
			Else
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "61810", "add to")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(61810, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Operand, ".125")
		End If
		' Closing offsets are applied on every path. Together they subtract .5845 from whatever
		' the conditional additions produced.
		If True Then
			' SUBTRACT_FROM_DIMENSION (62164)
			sValue = ".0625"
			If FormatAsSingle(rc, fValue) Then
				If FormatAsSingle(sValue, fCompare) Then
					fValue -= fCompare
					rc = SingleToString(fValue)
				Else
					rc = sValue
				End If
			Else
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "62164", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(62164, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Operand, ".0625")
			' SUBTRACT_FROM_DIMENSION (61812)
			sValue = ".522"
			If FormatAsSingle(rc, fValue) Then
				If FormatAsSingle(sValue, fCompare) Then
					fValue -= fCompare
					rc = SingleToString(fValue)
				Else
					rc = sValue
				End If
			Else
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "61812", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(61812, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Operand, ".522")
		End If
		' The result is either a formatted number, pass-through text or an error message. Callers
		' cannot tell these apart from the return type alone.
		Return rc
	End Function
	''' <summary>
	''' Builds the value in up to five stages, and later stages override earlier ones. First, a
	''' table lookup keyed by the PVC multipurpose moulding answer. Second, a possible "CLP" for PVC
	''' frames with no door stopper. Third, an optional "-FX" suffix. Fourth, a moulding-based
	''' replacement for non-wood frames with certain custom conditions. Last, an unconditional "CLP"
	''' when the product type is Door.
	''' </summary>
	Private Function GetWindowInstructionValue_Case509(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As String
		Dim rc As String = String.Empty
#Region " Parameters "
		Dim oSourceWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrapping = oSourceWindow.ParentWrapping
		oGrilleApp = oSourceWindow.Grilleapp
#End Region ' Parameters

		' One BOMRule instance is reused for every rule in this case. SetMainProperties is called
		' before each group of rule variable reads to re-target it.
		Dim oRule As New BOMRule()
		oRule.Window = oSourceWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

#Region " Variable Declarations "
		Dim sValue As String = String.Empty
		Dim sKey As String = ""
#End Region ' Variable Declarations

		Dim bCondition As Boolean
		' winProps is created once here and handed to every helper, so the custom condition cache
		' in it is shared across this whole evaluation.
		Dim winProps As New WindowInfo_WNAIV509(oSourceWindow)

#Region " Rule Declarations "
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#End Region ' Rule Declarations

		oRule.SetMainProperties(42962, 0, 509, 0, 0, 0)
		If True Then
			oRule.SetLookupProperties(170, 202, "Frame Stopper Types")
			sKey = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Actual, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")))
			' The DirectCast throws InvalidCastException if this instance is not a VSAPKLibrary.
			' The lookup result replaces rc outright.
			sValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sKey, String.Empty, String.Empty, "202")
			rc = sValue
			AddHistoryLogEntryLookupTableRule(42962, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.Operand, "Frame Stopper Types")
		End If

		oRule.SetMainProperties(66148, 0, 509, 0, 0, 0)
		' Both conditions must match: the exterior material must be "PVC" and the moulding answer
		' "No Door Stopper". The lookup result is then replaced with "CLP".
		If CStr(CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Actual, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Invalid, "Frame", "Exterior Frame Material"))) = "PVC" AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Actual, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Invalid, "Frame", "PVC Multipurpose moulding"))) = "No Door Stopper" Then
			' If Condition
			sValue = "CLP"
			rc = sValue
			AddHistoryLogEntryStandardValueRule(66148, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.Operand, "CLP")
		End If

		oRule.SetMainProperties(65943, 0, 0, 0, 0, 0)
		' The moulding answer is read twice for the two alternatives. R65943 only appends to rc,
		' so it keeps the lookup or "CLP" value as a prefix.
		If CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Actual, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Invalid, "Frame", "PVC Multipurpose moulding"))) = "PVC Multipurpose moulding" OrElse CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Actual, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Invalid, "Frame", "PVC Multipurpose moulding"))) = "Two Steps PVC Installation moulding with WS guard" Then
			' If Condition
			rc = GetWindowInstructionValue_Case509_R65943(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		oRule.SetMainProperties(65944, 0, 0, 0, 0, 0)
		bCondition = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Actual, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Invalid, "Frame", "Exterior Frame Material"))) <> "Wood"
		If bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I481Cas Then
				winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I481Cas = False
			End If
			bCondition = winProps.CF_A11I481Cas
		End If
		If Not bCondition Then
			bCondition = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Actual, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Invalid, "Frame", "Exterior Frame Material"))) <> "Wood"
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_A11I482Cas Then
					winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I482Cas = False
				End If
				bCondition = winProps.CF_A11I482Cas
			End If
		End If
		If Not bCondition Then
			bCondition = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Actual, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Invalid, "Frame", "Exterior Frame Material"))) <> "Wood"
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_A11I483Cas Then
					winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I483Cas = False
				End If
				bCondition = winProps.CF_A11I483Cas
			End If
		End If
		' R65944 may replace rc completely, discarding any "-FX" suffix added by R65943.
		If bCondition Then
			' If Condition
			rc = GetWindowInstructionValue_Case509_R65944(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If
		' Door products always end with "CLP", logged under rule 73628, regardless of every rule
		' above. No SetMainProperties call precedes this rule.
		If winProps.iPType = ProductTypes.Door Then
			' If Condition
			sValue = "CLP"
			rc = sValue
			AddHistoryLogEntryStandardValueRule(73628, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.Operand, "CLP")
		End If

		Return rc
	End Function

    ''' <summary>
    ''' Appends "-FX" to the incoming rc when any of three groups holds. The groups are:
    ''' (DV4_DoorCallWidthValue &lt; 0, "Cut Slab", A11I519Cdr and A11I519Cfx); (A11I519Csl,
    ''' HasCustomLeftSidelite, IsSideliteCutSlab and A11I519Cfx); or A11I519Cfd alone. An rc of
    ''' "ABC" becomes "ABC-FX". An empty rc becomes just "-FX".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case509_R65943(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV509, ByVal oAttributes As BOMLookupRoutineAttributes) As String

#Region " Parameters "
#End Region ' Parameters

#Region " Variable Declarations "
		Dim sKey As String = String.Empty
		Dim bCondition As Boolean
#End Region ' Variable Declarations

#Region " Rule Declarations "
#End Region ' Rule Declarations

        oRule.SetMainProperties(65942, 0, 509, 0, 0, 0)
		' AndAlso skips the slab answer read when the call width is not negative.
		bCondition = winProps.DV4_DoorCallWidthValue < 0 AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Actual, winProps.QV6_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Invalid, "Door Panel", "Custom Slab Made To Order"))) = "Cut Slab"
		If bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Cdr Then
				winProps.CF_A11I519Cdr = CustomCondition("A11I519Cdr", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cdr = False
			End If
			bCondition = winProps.CF_A11I519Cdr
		End If
		If bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Cfx Then
				winProps.CF_A11I519Cfx = CustomCondition("A11I519Cfx", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cfx = False
			End If
			bCondition = winProps.CF_A11I519Cfx
		End If
		' Second group, tried only when the first failed. A11I519Cfx may already be cached from
		' the first group and is then not recomputed.
		If Not bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csl = False
			End If
			bCondition = winProps.CF_A11I519Csl
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_HasCustomLeftSidelite Then
					winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_HasCustomLeftSidelite = False
				End If
				bCondition = winProps.CF_HasCustomLeftSidelite
			End If
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_IsSideliteCutSlab Then
					winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_IsSideliteCutSlab = False
				End If
				bCondition = winProps.CF_IsSideliteCutSlab
			End If
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_A11I519Cfx Then
					winProps.CF_A11I519Cfx = CustomCondition("A11I519Cfx", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Cfx = False
				End If
				bCondition = winProps.CF_A11I519Cfx
			End If
		End If
		' A11I519Cfd is tried last, so it is computed only when both earlier groups fail.
		If Not bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Cfd Then
				winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cfd = False
			End If
			bCondition = winProps.CF_A11I519Cfd
		End If
		If bCondition Then
			sKey = "-FX"

			' Append rather than replace, and it is logged as BomHistoryActions.Append.
			rc = rc & sKey
			AddHistoryLogEntryStandardValueRule(65942, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Operand, "-FX")
		End If

		Return rc
	End Function

	''' <summary>
	''' Routes on the PVC multipurpose moulding answer. The two checks test disjoint answer values,
	''' so at most one of R80743 or R80741 runs. Any other answer returns rc unchanged.
	''' </summary>
	Private Function GetWindowInstructionValue_Case509_R65944(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV509, ByVal oAttributes As BOMLookupRoutineAttributes) As String

#Region " Parameters "
#End Region ' Parameters

#Region " Variable Declarations "
#End Region ' Variable Declarations

#Region " Rule Declarations "
#End Region ' Rule Declarations

        oRule.SetMainProperties(80743, 0, 0, 0, 0, 0)
		' "No Door Stopper" or "No Multipurpose Moulding" leads to the fixed "CLP" value.
		If CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Actual, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Invalid, "Frame", "PVC Multipurpose moulding"))) = "No Door Stopper" OrElse CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Actual, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Invalid, "Frame", "PVC Multipurpose moulding"))) = "No Multipurpose Moulding" Then
			' If Condition
			rc = GetWindowInstructionValue_Case509_R80743(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		oRule.SetMainProperties(80741, 0, 0, 0, 0, 0)
		' The same two answers as in the caller's 65943 check lead to the STP1 values.
		If CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Actual, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Invalid, "Frame", "PVC Multipurpose moulding"))) = "PVC Multipurpose moulding" OrElse CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Actual, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Invalid, "Frame", "PVC Multipurpose moulding"))) = "Two Steps PVC Installation moulding with WS guard" Then
			' If Condition
			rc = GetWindowInstructionValue_Case509_R80741(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		Return rc
	End Function

	''' <summary>
	''' Unconditionally replaces rc with "CLP". The history entry carries rule id 80742, while the
	''' caller sets oRule to 80743.
	''' </summary>
	Private Function GetWindowInstructionValue_Case509_R80743(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV509, ByVal oAttributes As BOMLookupRoutineAttributes) As String

#Region " Parameters "
#End Region ' Parameters

#Region " Variable Declarations "
		Dim sKey As String = String.Empty
#End Region ' Variable Declarations

#Region " Rule Declarations "
#End Region ' Rule Declarations
		If True Then
			sKey = "CLP"

			rc = sKey
			AddHistoryLogEntryStandardValueRule(80742, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.Operand, "CLP")
		End If

		Return rc
	End Function

	''' <summary>
	''' Sets "STP1-MO", then replaces it with "STP1-FX" under the same three groups used by R65943,
	''' plus a fourth alternative: a "Magnetic Weatherstrip" answer. The result is always one of the
	''' two values, whatever rc held on entry.
	''' </summary>
	Private Function GetWindowInstructionValue_Case509_R80741(ByVal AssemblyID As Int32, ByVal InstructionID As Int32, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV509, ByVal oAttributes As BOMLookupRoutineAttributes) As String

#Region " Parameters "
#End Region ' Parameters

#Region " Variable Declarations "
		Dim sKey As String = String.Empty
		Dim bCondition As Boolean
#End Region ' Variable Declarations

#Region " Rule Declarations "
#End Region ' Rule Declarations
		' This base value survives only when none of the conditions below hold.
		If True Then
			sKey = "STP1-MO"

			rc = sKey
			AddHistoryLogEntryStandardValueRule(65932, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.Operand, "STP1-MO")
		End If

		oRule.SetMainProperties(65933, 0, 509, 0, 0, 0)
		' Same first group as in R65943. The custom condition results may already be cached on
		' winProps from that earlier call.
		bCondition = winProps.DV4_DoorCallWidthValue < 0 AndAlso CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Actual, winProps.QV6_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Invalid, "Door Panel", "Custom Slab Made To Order"))) = "Cut Slab"
		If bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Cdr Then
				winProps.CF_A11I519Cdr = CustomCondition("A11I519Cdr", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cdr = False
			End If
			bCondition = winProps.CF_A11I519Cdr
		End If
		If bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Cfx Then
				winProps.CF_A11I519Cfx = CustomCondition("A11I519Cfx", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cfx = False
			End If
			bCondition = winProps.CF_A11I519Cfx
		End If
		If Not bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csl = False
			End If
			bCondition = winProps.CF_A11I519Csl
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_HasCustomLeftSidelite Then
					winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_HasCustomLeftSidelite = False
				End If
				bCondition = winProps.CF_HasCustomLeftSidelite
			End If
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_IsSideliteCutSlab Then
					winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_IsSideliteCutSlab = False
				End If
				bCondition = winProps.CF_IsSideliteCutSlab
			End If
			If bCondition Then
				' If Condition
				If winProps.CFNotSet_A11I519Cfx Then
					winProps.CF_A11I519Cfx = CustomCondition("A11I519Cfx", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Cfx = False
				End If
				bCondition = winProps.CF_A11I519Cfx
			End If
		End If
		If Not bCondition Then
			' If Condition
			If winProps.CFNotSet_A11I519Cfd Then
				winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cfd = False
			End If
			bCondition = winProps.CF_A11I519Cfd
		End If
		' The weatherstrip answer is read only when every custom condition group has failed.
		If Not bCondition Then
			bCondition = CStr(CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_WeatherstripAnswer", RuleVariableTypes.Actual, winProps.QV7_Frame_WeatherstripAnswer, RuleSections.Invalid, "Frame", "Weatherstrip"))) = "Magnetic Weatherstrip"
		End If
		' Replace rather than append: "STP1-MO" becomes "STP1-FX", not "STP1-MO-FX".
		If bCondition Then
			' If Condition
			sKey = "STP1-FX"

			rc = sKey
			AddHistoryLogEntryStandardValueRule(65933, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.Operand, "STP1-FX")
		End If

		Return rc
	End Function
	''' <summary>
	''' Runs R57702 unless the mulling construction method is "Box to Box - Modular". It then
	''' applies a multiply-by-1 step with rounding. When R57702 is skipped, rc is still empty, so
	''' the multiply step yields the m_sError message for rule 62170.
	''' </summary>
	Private Function GetWindowInstructionValue_Case514(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As String
		Dim rc As String = String.Empty
#Region " Parameters "
		Dim oSourceWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrapping = oSourceWindow.ParentWrapping
		oGrilleApp = oSourceWindow.Grilleapp
#End Region ' Parameters

		Dim oRule As New BOMRule()
		oRule.Window = oSourceWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

#Region " Variable Declarations "
		Dim fValue, fCompare As Single ' 2x
		Dim sValue As String = String.Empty
		fValue = 0.0F ' Initialize
		fCompare = 0.0F ' Initialize

#End Region ' Variable Declarations

		Dim bCondition As Boolean
		Dim winProps As New WindowInfo_WNAIV514(oSourceWindow)

#Region " Rule Declarations "
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#End Region ' Rule Declarations

		oRule.SetMainProperties(57702, 0, 0, 0, 0, 0)
		' R57702 receives the empty rc and returns the value the multiply step will operate on.
		If CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Actual, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Invalid, "Unit Type", "Mulling Construction Method"))) <> "Box to Box - Modular" Then
			' If Condition
			rc = GetWindowInstructionValue_Case514_R57702(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If
		' Multiplying by 1 leaves a numeric rc unchanged, so the Round call with a 0.0625 step and
		' RoundingDirections.Up is the step's only effect on the number.
		If True Then
			' MULTIPLY_DIMENSION_BY_AMOUNT (62170)
			sValue = "1"
			If FormatAsSingle(rc, fValue) Then
				If FormatAsSingle(sValue, fCompare) Then
					fValue *= fCompare
					' Rounding happens only in the numeric path. Pass-through text and the error
					' message are not rounded.
					fValue = Round(fValue, 0.0625F, RoundingDirections.Up)
					rc = SingleToString(fValue)
				Else
					rc = sValue
				End If
			Else
				' Because rc starts empty, the error message appears exactly when R57702 was
				' skipped or returned an empty string.
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "62170", "multiply by")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(62170, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.Operand, "1")
		End If

		' Every path returns a string, even when it is an error message. Callers receive no
		' separate failure signal.
		Return rc
	End Function
#Region " Generated Custom Methods "
#End Region ' Generated Custom Methods

End Class
