' Works out the text value of individual window instructions for a bill of materials, with one
' private function per case number, each returning a string. Most cases bind a new BOMRule to the
' window, its parent wrapping and its grille app. They then apply their rules in order: an
' unconditional default first, then conditional rules whose matches overwrite the value, so the
' last matching rule wins. Each value set or adjusted is recorded through
' AddHistoryLogEntryStandardValueRule or AddHistoryLogEntryVirtualFunctionRule with its rule id.
' Custom conditions are cached on a per-window info object, where a CFNotSet flag guards each
' CustomCondition call so that each condition is computed once and reused. Case 709's caller
' supplies the rule, window info and attributes, plus a prior value that comes back when no rule
' matches.
#Region " Imports "
Imports ZALDETIA.Data
Imports System.Collections.Generic
#End Region

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Case "
#Region " GetWindowInstructionValue_Case709_R61719 "
    ''' <summary>
    ''' Chooses "F" (rule 61717) or "S" (rule 61720) from the Direct Set Sidelite Options answer,
    ''' the Sidelite Custom Slab Made To Order answer and the custom left and right sidelite
    ''' conditions. Both rules are tested in turn, and "S" is checked last, so it wins when both
    ''' match. rc is ByVal, so its value leaves only through the return, and it comes back unchanged
    ''' if neither rule matches. Example: option "Other", a slab answer that is not "Cut Slab" and a
    ''' custom left sidelite give "F" from the second branch, then "S" because "Other" is listed, so
    ''' "S" is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case709_R61719(ByVal AssemblyID As Integer, _
                                                    ByVal InstructionID As Integer, _
                                                    ByVal rc As String, _
                                                    ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                    ByVal winProps As WindowInfo_WNAIV709, _
                                                    ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim strResult As String = String.Empty

        ' Sets oRule's main properties with 61717, the id the first rule logs under, before its
        ' variable reads. The second rule resets them to 61720 further down.
        oRule.SetMainProperties(61717, 0, 709, 0, 0, 0)

        ' First branch of rule 61717: true only when the sidelite option is none of the five
        ' listed answers. AndAlso stops at the first listed answer matched, so later reads are
        ' skipped, and each operand reads the variable again through CSRuleVariableValue.
        Dim blnCondition As Boolean = _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.List, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "1/2 Lite") AndAlso _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.List, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "3/4 Lite") AndAlso _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.List, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "53") AndAlso _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.List, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "64") AndAlso _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.List, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "Other")

        ' With the option unlisted, the branch also needs no custom left sidelite. The condition
        ' is computed only while its CFNotSet flag is set, and the flag is then cleared so every
        ' later check on this winProps reuses the cached answer.
        If blnCondition Then
            If winProps.CFNotSet_HasCustomLeftSidelite Then
                winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", _
                                                       New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasCustomLeftSidelite = False
            End If
            blnCondition = Not (winProps.CF_HasCustomLeftSidelite)
        End If

        ' Same cached check for the right side. It is reached only if the left check left the
        ' branch true, so the right condition may not be computed here at all.
        If blnCondition Then
            If winProps.CFNotSet_HasCustomRightSidelite Then
                winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", _
                                                       New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasCustomRightSidelite = False
            End If
            blnCondition = Not (winProps.CF_HasCustomRightSidelite)
        End If

        ' Second branch, tried whenever the first failed, including when it failed only because a
        ' custom sidelite exists: a slab answer other than "Cut Slab" together with a custom left
        ' sidelite.
        If Not blnCondition Then
            blnCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.List, winProps.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) <> "Cut Slab")
            If blnCondition Then
                If winProps.CFNotSet_HasCustomLeftSidelite Then
                    winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", _
                                                                        New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomLeftSidelite = False
                End If
                blnCondition = winProps.CF_HasCustomLeftSidelite
            End If
        End If

        ' Third branch: a slab answer other than "Cut Slab" together with a custom right sidelite.
        If Not blnCondition Then
            blnCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.List, winProps.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) <> "Cut Slab")
            If blnCondition Then
                If winProps.CFNotSet_HasCustomRightSidelite Then
                    winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", _
                                                                         New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomRightSidelite = False
                End If
                blnCondition = winProps.CF_HasCustomRightSidelite
            End If
        End If

        ' Any true branch sets "F" and logs it under 61717. rc then holds "F", but the second rule
        ' may still overwrite it.
        If blnCondition Then
            strResult = "F"
            rc = strResult
            AddHistoryLogEntryStandardValueRule(61717, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "F")
        End If

        ' Re-points oRule's main properties to 61720 before the second rule reads its variables.
        oRule.SetMainProperties(61720, 0, 709, 0, 0, 0)

        ' Rule 61720 mirrors 61717 with the comparisons inverted. It is true as soon as the option
        ' equals one of the same five answers, with OrElse stopping at the first match.
        blnCondition = _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.List, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "1/2 Lite") OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.List, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "3/4 Lite") OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.List, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "53") OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.List, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "64") OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.List, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "Other")

        ' Otherwise a "Cut Slab" answer with a custom left sidelite. A condition already cached by
        ' rule 61717 is reused here without another CustomCondition call.
        If Not blnCondition Then
            blnCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.List, winProps.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Cut Slab")
            If blnCondition Then
                If winProps.CFNotSet_HasCustomLeftSidelite Then
                    winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", _
                                                                        New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomLeftSidelite = False
                End If
                blnCondition = winProps.CF_HasCustomLeftSidelite
            End If
        End If

        ' Last branch: "Cut Slab" with a custom right sidelite, using the same cache.
        If Not blnCondition Then
            blnCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.List, winProps.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Cut Slab")
            If blnCondition Then
                If winProps.CFNotSet_HasCustomRightSidelite Then
                    winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", _
                                                                         New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomRightSidelite = False
                End If
                blnCondition = winProps.CF_HasCustomRightSidelite
            End If
        End If

        ' Overwrites any "F" set above, because this rule runs later.
        If blnCondition Then
            strResult = "S"
            rc = strResult
            AddHistoryLogEntryStandardValueRule(61720, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "S")
        End If

        Return rc

    End Function
#End Region
#Region " GetWindowInstructionValue_Case186 "
    ''' <summary>
    ''' Case 186 has only a default rule: it returns the window's current float answer to the Frame
    ''' question "Base Jamb Depth" and logs it as virtual function rule 8262.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case186(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 186

        ' Common setup, built the same way in each case below: a fresh BOMRule bound to the
        ' window, its parent wrapping and its grille app.
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strReturn As String = String.Empty
        Dim strResult As String = String.Empty
        ' Attributes built from the source window and the assembly id are what the lookup helpers
        ' and custom conditions receive.
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The condition is the literal True, so this block runs on every call. Whatever
        ' GetWindowQuestionCurrentFloatValue returns, empty text included, is returned without
        ' checks.
        If True Then   'default case
            strResult = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Base Jamb Depth")
            strReturn = strResult
            AddHistoryLogEntryVirtualFunctionRule(8262, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "Get Question Float Value (Window)", "Frame", "Base Jamb Depth")
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case698 "
    ''' <summary>
    ''' Case 698 returns "HNG" when custom condition ICAP28 holds, otherwise "STK" when ICAP432
    ''' holds, otherwise the default "FX". Each value set is logged under its own rule id: 61142,
    ''' 61143 or 61144.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case698(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 698

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strReturn As String = String.Empty
        Dim strResult As String = String.Empty

        ' Per-window info whose CF_ fields cache custom condition results and whose CFNotSet_
        ' flags mark the ones not yet computed.
        Dim winProps As New WindowInfo_WNAIV698(oWindow)

        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Unconditional default, overwritten by either rule below when it matches.
        If True Then
            strResult = "FX"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(61142, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "FX")
        End If

        ' Computes ICAP28 once and clears its flag, so the following checks read the cached value.
        If winProps.CFNotSet_ICAP28 Then
            winProps.CF_ICAP28 = CustomCondition("ICAP28", _
                                                   New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_ICAP28 = False
        End If

        If (winProps.CF_ICAP28) Then
            strResult = "HNG"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(61143, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "HNG")
        End If

        ' The block above has already cleared the flag, so this guard finds it false and the
        ' cached ICAP28 is reused.
        If winProps.CFNotSet_ICAP28 Then
            winProps.CF_ICAP28 = CustomCondition("ICAP28", _
                                                   New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_ICAP28 = False
        End If

        ' ICAP432 is computed and tested only when ICAP28 is false, which keeps "HNG" and "STK"
        ' mutually exclusive.
        If Not (winProps.CF_ICAP28) Then

            If winProps.CFNotSet_ICAP432 Then
                winProps.CF_ICAP432 = CustomCondition("ICAP432", _
                                                      New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP432 = False
            End If

            If winProps.CF_ICAP432 Then
                strResult = "STK"
                strReturn = strResult
                AddHistoryLogEntryStandardValueRule(61144, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "STK")
            End If
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case624 "
    ''' <summary>
    ''' Case 624 derives a length: Panel Height minus the Glass Height instruction of the "IG Unit -
    ''' Sidelite IG1" assembly, minus 1.5. Example: a height of 80 and a glass height of 70 give 80
    ''' - 70 = 10, then 10 - 1.5 = 8.5, which is formatted by SingleToString.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case624(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 624

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strReturn As String = String.Empty
        Dim strResult As String = String.Empty
        ' Parsed operands for the two subtraction steps. FormatAsSingle fills them when it accepts
        ' the text.
        Dim sngResult As Single = 0
        Dim sngOtherValue As Single = 0
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then 'Default case
            ' The default rule starts from the Panel Height dimension, logged as 50641.
            strResult = GetWindowDimensionValue(oAttributes, "Panel Height")
            strReturn = strResult
            AddHistoryLogEntryVirtualFunctionRule(50641, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "Get Dimension Value (Window)", "Panel Height")
            strResult = GetOtherAssemblyInstructionValue(oAttributes, "IG Unit - Sidelite IG1", "Glass Height")
            ' Subtracts only when both texts parse. If the glass height does not parse, its text
            ' replaces the result. If the panel height does not parse, non-empty text passes
            ' through unchanged, and empty text becomes the m_sError message for rule 50642.
            If FormatAsSingle(strReturn, sngResult) Then
                If FormatAsSingle(strResult, sngOtherValue) Then
                    sngResult -= sngOtherValue
                    strReturn = SingleToString(sngResult)
                Else
                    strReturn = strResult
                End If
            ElseIf strReturn.Length = 0 Then
                strReturn = String.Format(m_sError, 50642, "subtract from")
            End If
            ' Logged as a subtraction whatever the outcome, so the history shows this step even
            ' when it fell back to raw or error text.
            AddHistoryLogEntryVirtualFunctionRule(50642, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSubtractedFromValue, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "IG Unit - Sidelite IG1", "Glass Height")
            strResult = "1.5"
            ' The second step takes off the constant 1.5 the same way. A running value that does
            ' not parse is kept as it is if non-empty, and becomes the m_sError message for 50643
            ' if empty.
            If FormatAsSingle(strReturn, sngResult) Then
                If FormatAsSingle(strResult, sngOtherValue) Then
                    sngResult -= sngOtherValue
                    strReturn = SingleToString(sngResult)
                Else
                    strReturn = strResult
                End If
            ElseIf strReturn.Length = 0 Then
                strReturn = String.Format(m_sError, 50643, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(50643, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSubtractedFromValue, BomHistoryTargets.Instruction, "1.5")
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case679 "
    ''' <summary>
    ''' Case 679 returns the value DecreaseWindowDimensionValue gives for "Panel Width" and ".5"
    ''' (rule 57682). Panel widths of exactly 13.875 or 11.875 instead get the plain Panel Width
    ''' (rule 60323). Example: a width of 20 keeps the decreased value, while 13.875 returns the
    ''' undecreased width.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case679(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 679

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strReturn As String = String.Empty
        Dim strResult As String = String.Empty

        ' winProps supplies DV1_PanelWidthValue for the override check.
        Dim winProps As New WindowInfo_WNAIV679(oWindow)

        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The default always calls DecreaseWindowDimensionValue, even when the override below
        ' replaces its result.
        If True Then
            strResult = DecreaseWindowDimensionValue(oAttributes, "Panel Width", ".5")
            strReturn = strResult
            AddHistoryLogEntryVirtualFunctionRule(57682, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "Decrease Dimension Value (Window)", "Panel Width", ".5")
        End If

        ' Exact equality against the two widths; a value that differs from both by any amount
        ' keeps the decreased result.
        If (winProps.DV1_PanelWidthValue = 13.875) OrElse _
        (winProps.DV1_PanelWidthValue = 11.875) Then
            strResult = GetWindowDimensionValue(oAttributes, "Panel Width")
            strReturn = strResult  
            AddHistoryLogEntryVirtualFunctionRule(60323, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "Get Dimension Value (Window)", "Panel Width")
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case48 "
    ''' <summary>
    ''' Case 48 returns the literal text "[LIWorkOrderNumber]", brackets included, and logs it under
    ''' 5438. Nothing in this method replaces the bracketed name.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case48(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 48

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

    Dim strReturn As String = String.Empty
    Dim strResult As String = String.Empty

        If True Then 'default case
            strResult = "[LIWorkOrderNumber]"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(5438, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "[LIWorkOrderNumber]")
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case56 "
    ''' <summary>
    ''' Case 56 returns the constant "1", logged as rule 5445.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case56(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 56

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

    Dim strReturn As String = String.Empty
    Dim strResult As String = String.Empty

        If True Then
            strResult = "1"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(5445, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "1")
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case57 "
    ''' <summary>
    ''' Case 57 returns "9" when the Unit Type question Slab Material is answered "Fiberglass",
    ''' otherwise the default "8". Any other answer, an empty one included, keeps "8".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case57(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 57

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strReturn As String = String.Empty
        Dim strResult As String = String.Empty

    ' Supplies the Slab Material answer that the rule variable below wraps.
    Dim winProps As New WindowInfo_WNAIV57(oWindow)

        If True Then
            strResult = "8"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(5446, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "8")
        End If

        ' Sets oRule's main properties with 10091 before the variable read; the match is logged
        ' under the same id.
        oRule.SetMainProperties(10091, 0, 57, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.List, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" Then
            strResult = "9"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(10091, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "9")
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case58 "
    ''' <summary>
    ''' Case 58 returns "1.0" with the decimal point kept as written, logged as 5447.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case58(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 58

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

    Dim strReturn As String = String.Empty
    Dim strResult As String = String.Empty

        If True Then
            strResult = "1.0"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(5447, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "1.0")
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case59 "
    ''' <summary>
    ''' Case 59 returns "0", logged as 5448.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case59(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 59

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

    Dim strReturn As String = String.Empty
    Dim strResult As String = String.Empty

        If True Then
            strResult = "0"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(5448, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "0")
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case60 "
    ''' <summary>
    ''' Case 60 returns "3", logged as 5449.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case60(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 60

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

    Dim strReturn As String = String.Empty
    Dim strResult As String = String.Empty

        If True Then
            strResult = "3"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(5449, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "3")
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case61 "
    ''' <summary>
    ''' Case 61 returns "1", logged as 5450. The value is the same as case 56, but it is recorded
    ''' under its own rule id.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case61(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 61

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

    Dim strReturn As String = String.Empty
    Dim strResult As String = String.Empty

        If True Then
            strResult = "1"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(5450, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "1")
        End If

        Return strReturn

    End Function
#End Region
#Region " GetWindowInstructionValue_Case49 "
    ''' <summary>
    ''' Case 49 returns "HD", logged as rule 5437.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case49(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Const CASENUMBER As Integer = 49

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strReturn As String = String.Empty
        Dim strResult As String = String.Empty

        If True Then
            strResult = "HD"
            strReturn = strResult
            AddHistoryLogEntryStandardValueRule(5437, strReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsSetToValue, BomHistoryTargets.Instruction, "HD")
        End If

        Return strReturn

    End Function
#End Region
#End Region
End Class
