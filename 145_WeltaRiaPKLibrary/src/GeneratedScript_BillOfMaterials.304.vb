' Computes the string values of window bill-of-materials instructions, one entry function per
' case, each building a BOMRule, a WindowInfo_WNAIV* property object and
' BOMLookupRoutineAttributes from the source window. Rule functions with an _R suffix take the
' running result rc, may replace or adjust it, and return it, so nested calls chain one value
' through several steps. Named custom conditions are cached on the winProps object through
' CFNotSet_/CF_ flag pairs, so each is evaluated by CustomCondition once and then reused. Numeric
' steps parse with FormatAsSingle, add or subtract a constant or looked-up value, convert back
' with SingleToString, and log the result through an AddHistoryLogEntry call.
Option Strict Off
Option Explicit On

Imports ZALDETIA.Foundation.Core
Imports ZALDETIA.Foundation.Utilities
Imports ZALDETIA.Foundation.Utilities.Logging
Imports WeltaRia
Imports ZALDETIA.PropertyInterface
Imports ZALDETIA.DataAccessInterface
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

	
    ''' <summary> WNAIV 835 Case</summary>
    Private Function GetWindowInstructionValue_Case835_R89411(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV835, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' rc arrives holding the value built by earlier rules; sSourceQID holds each operand in
        ' turn, and the two Singles hold the parsed running value and operand.
        Dim sSourceQID As String = String.Empty
        Dim vSourceQID1, vSourceQID2 As Single
        vSourceQID1 = 0
        vSourceQID2 = 0

        ' oRule is given rule 89647 and case 835 before the condition is read, so
        ' CSRuleVariableValue evaluates the jamb width question against that rule.
        oRule.SetMainProperties(89647, 0, 835, 0, 0, 0)
        ' Only when the answer is exactly the text 6 5/8" (the doubled quote is an escaped inch
        ' mark) does rc become the float value of Frame/Jamb Width; otherwise rc keeps the
        ' caller's value and the subtractions below work on that.
        If CType(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")), String) = "6 5/8""" Then
            sSourceQID = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Jamb Width")
            rc = sSourceQID

            ' Logged after the assignment so the history entry records the value actually taken.
            AddHistoryLogEntryVirtualFunctionRule(89647, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaGetFloatQuestionValue, BomHistoryTargets.bhtWindow, "Get Question Float Value (Window)", "Frame", "Jamb Width")
        End If

        ' If True makes this block run unconditionally: rc minus the current assembly's Base Jamb
        ' Depth, then minus 0.25.
        If True Then
            sSourceQID = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Base Jamb Depth")
            ' If both strings parse, rc becomes their difference; if only the operand fails, rc
            ' becomes the raw operand text; if rc fails and is empty, rc becomes the m_sError
            ' message; if rc is non-empty but not numeric it passes through unchanged. Example: rc
            ' "6.625" and depth "1.5" give 5.125.
            If FormatAsSingle(rc, vSourceQID1) Then
                If FormatAsSingle(sSourceQID, vSourceQID2) Then
                    vSourceQID1 = vSourceQID1 - vSourceQID2
                    rc = SingleToString(vSourceQID1)
                Else
                    ' The numeric running value is discarded here and the operand text replaces
                    ' it.
                    rc = sSourceQID
                End If
            ElseIf (rc.Length = 0) Then
                ' The error text is built only for an empty rc, formatted with this rule id and
                ' the verb phrase.
                rc = String.Format(m_sError, "89621", "subtract from")
            End If

            ' History records rc after the subtraction, under rule 89621.
            AddHistoryLogEntryVirtualFunctionRule(89621, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractNumbers, BomHistoryTargets.bhtWindow, "Get Other Assembly Instruction Value", "Current Assembly", "Base Jamb Depth")
            ' Second fixed subtraction; continuing the example, 5.125 minus 0.25 gives 4.875.
            sSourceQID = "0.25"
            ' If rc holds the error text from the previous step it is non-empty and does not
            ' parse, so it passes through to the return unchanged.
            If FormatAsSingle(rc, vSourceQID1) Then
                If FormatAsSingle(sSourceQID, vSourceQID2) Then
                    vSourceQID1 = vSourceQID1 - vSourceQID2
                    rc = SingleToString(vSourceQID1)
                Else
                    rc = sSourceQID
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "89410", "subtract from")
            End If

            ' Logged as a standard value rule because the operand is the literal 0.25, not a
            ' lookup.
            AddHistoryLogEntryStandardValueRule(89410, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractNumbers, BomHistoryTargets.bhtWindow, "0.25")
        End If

        ' oRule is given rule 89654 before the second condition so its variable reads are
        ' attributed to that rule.
        oRule.SetMainProperties(89654, 0, 835, 0, 0, 0)
        ' The range is open below and closed above: 8.25 itself is excluded, 9.75 is included, and
        ' a width of 9.0 qualifies; the same variable is read twice, once per bound.
        If CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) > 8.25 AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) <= 9.75 Then
            sSourceQID = "2.25"
            ' Continuing the example, 4.875 plus 2.25 gives 7.125 when the custom width is in
            ' range.
            If FormatAsSingle(rc, vSourceQID1) Then
                If FormatAsSingle(sSourceQID, vSourceQID2) Then
                    vSourceQID1 = vSourceQID1 + vSourceQID2
                    rc = SingleToString(vSourceQID1)
                Else
                    rc = sSourceQID
                End If
            ElseIf (rc.Length = 0) Then
                ' Reached only when rc is empty, so the add step reports its own rule id, 89654.
                rc = String.Format(m_sError, "89654", "add to")
            End If

            AddHistoryLogEntryStandardValueRule(89654, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaAddNumbers, BomHistoryTargets.bhtWindow, "2.25")
        End If

        ' The result is whatever the last applied step left, which may be numeric text, operand
        ' text or an error message.
        Return rc
    End Function
    ''' <summary> WNAIV 842 Case</summary>
    ''' <remarks>Counts Instructions for 842</remarks>
    Private Function GetWindowInstructionValue_Case844(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sSourceQID As String = String.Empty
        Dim thisWindow As AWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrille As AGrilleApp = Nothing

        thisWindow = SourceWindow

        thisWrapping = thisWindow.ParentWrapping
        thisGrille = thisWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrille

        Dim strTemp As String = String.Empty

        ' The attributes bind the window and assembly that the custom function reads from.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' This block runs unconditionally; the result comes entirely from the custom function,
        ' with no arithmetic applied.
        If True Then
            'Custom function to count instructions (not question dependent)
            strTemp = CustomBOMValue("CountStringOccurence842|S", New CustomBOMValueParam(oAttributes))
            sSourceQID = strTemp
            ' Logged as a create-string action under rule 69778, with the function key as the
            ' description.
            AddHistoryLogEntryCustomFunctionRule(69778, sSourceQID, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaCreateString, BomHistoryTargets.bhtWindow, "CountStringOccurence842|S")
        End If
        ' The custom function's result is returned as is, empty or not.
        Return sSourceQID
    End Function
    ''' <summary> WNAIV 842U6 Case</summary>
    ''' <remarks>1 7/8" body for 842, 1st instruction</remarks>
    Private Function GetWindowInstructionValue_Case836(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sSourceQID As String = String.Empty
        Dim thisWindow As AWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrille As AGrilleApp = Nothing

        thisWindow = SourceWindow

        thisWrapping = thisWindow.ParentWrapping
        thisGrille = thisWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrille

        ' winProps carries this case's question answers and cached condition flags; it is passed
        ' down to every rule function below, which read and set those flags.
        Dim winProps As New WindowInfo_WNAIV836(thisWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' CFNotSet_ true means the condition has not been computed yet; it is evaluated once,
        ' stored, and the flag cleared so later checks reuse the stored value.
        If winProps.CFNotSet_IsInstLength8421 Then
            winProps.CF_IsInstLength8421 = CustomCondition("IsInstLength842>=1", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength8421 = False
        End If

        ' When the condition is false no rule runs and the empty string is returned.
        If winProps.CF_IsInstLength8421 Then
            ' The empty sSourceQID is passed as the starting rc.
            sSourceQID = GetWindowInstructionValue_Case836_R69707(AssemblyID, InstructionID, sSourceQID, oRule, winProps, oAttributes)
        End If

        Return sSourceQID
    End Function
    ''' <summary>1 7/8" body for 842, 1st instruction</summary>
    Private Function GetWindowInstructionValue_Case836_R69707(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV836, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Two mutually exclusive branches: regular with E1 goes to R70847, regular without E1 goes
        ' to R70857, and when not regular rc is returned unchanged.
        If winProps.CFNotSet_AcI1062Cregular Then
            winProps.CF_AcI1062Cregular = CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI1062Cregular = False
        End If

        If winProps.CF_AcI1062Cregular Then
            ' IsInstLength842E1 is evaluated only when AcI1062Cregular is true, so the length
            ' check is skipped when regular is false.
            If winProps.CFNotSet_IsInstLength842E1 Then
                winProps.CF_IsInstLength842E1 = CustomCondition("IsInstLength842E1", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength842E1 = False
            End If
        End If
        ' AndAlso short-circuits, so the E1 flag is not read when regular is false.
        If winProps.CF_AcI1062Cregular AndAlso winProps.CF_IsInstLength842E1 Then
            rc = GetWindowInstructionValue_Case836_R70847(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' The flags were cleared above, so these re-checks do not evaluate again and the second
        ' test sees the same cached values as the first.
        If winProps.CFNotSet_AcI1062Cregular Then
            winProps.CF_AcI1062Cregular = CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI1062Cregular = False
        End If

        If winProps.CF_AcI1062Cregular Then
            If winProps.CFNotSet_IsInstLength842E1 Then
                winProps.CF_IsInstLength842E1 = CustomCondition("IsInstLength842E1", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength842E1 = False
            End If
        End If
        ' Because both tests read the same cached flags, at most one of the two branches can run.
        If winProps.CF_AcI1062Cregular AndAlso Not winProps.CF_IsInstLength842E1 Then
            rc = GetWindowInstructionValue_Case836_R70857(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>1 7/8" body for 842, 1st instruction</summary>
    Private Function GetWindowInstructionValue_Case836_R70847(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV836, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sSourceQID As String = String.Empty
        Dim vSourceQID1, vSourceQID2 As Single
        vSourceQID1 = 0
        vSourceQID2 = 0

        ' The incoming rc is discarded and replaced by the current assembly's Interior Extension
        ' Depth, after which 0.0625 is subtracted.
        If True Then
            sSourceQID = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Extension Depth")
            rc = sSourceQID

            ' This entry is tagged as a subtract action under rule 70833 even though it records
            ' the fetched depth before any subtraction.
            AddHistoryLogEntryVirtualFunctionRule(70833, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractNumbers, BomHistoryTargets.bhtWindow, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Extension Depth")
            sSourceQID = "0.0625"
            ' Example: a depth of "3.5" gives 3.4375.
            If FormatAsSingle(rc, vSourceQID1) Then
                If FormatAsSingle(sSourceQID, vSourceQID2) Then
                    vSourceQID1 = vSourceQID1 - vSourceQID2
                    rc = SingleToString(vSourceQID1)
                Else
                    rc = sSourceQID
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "70846", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(70846, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractNumbers, BomHistoryTargets.bhtWindow, "0.0625")
        End If

        ' oRule is given rule 70848 before the material question is read.
        oRule.SetMainProperties(70848, 0, 836, 0, 0, 0)
        ' The match is on the exact answer text; any other material skips the second subtraction.
        If CType(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Interior Frame Material")), String) = "PVC Capped Inside" Then
            ' Continuing the example, PVC capped inside takes 3.4375 down to 3.375.
            sSourceQID = "0.0625"
            If FormatAsSingle(rc, vSourceQID1) Then
                If FormatAsSingle(sSourceQID, vSourceQID2) Then
                    vSourceQID1 = vSourceQID1 - vSourceQID2
                    rc = SingleToString(vSourceQID1)
                Else
                    rc = sSourceQID
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "70848", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(70848, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractNumbers, BomHistoryTargets.bhtWindow, "0.0625")
        End If

        Return rc
    End Function
    ''' <summary>1 7/8" body for 842, 1st instruction</summary>
    Private Function GetWindowInstructionValue_Case836_R70857(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV836, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sSourceQID As String = String.Empty
        ' The isInstMid(842,1,1)=L condition chooses between two fixed values; the incoming rc is
        ' overwritten either way.
        If winProps.CFNotSet_isInstMid84211L Then
            winProps.CF_isInstMid84211L = CustomCondition("isInstMid(842,1,1)=L", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isInstMid84211L = False
        End If

        ' Not L gives 0.875, logged under rule 69644.
        If Not winProps.CF_isInstMid84211L Then
            sSourceQID = "0.875"
            rc = sSourceQID
            AddHistoryLogEntryStandardValueRule(69644, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaCreateString, BomHistoryTargets.bhtWindow, "0.875")
        End If

        ' Already computed above, so this re-check does not evaluate again; the two branches are
        ' therefore mutually exclusive and exactly one runs.
        If winProps.CFNotSet_isInstMid84211L Then
            winProps.CF_isInstMid84211L = CustomCondition("isInstMid(842,1,1)=L", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isInstMid84211L = False
        End If

        ' L gives 1.875, logged under rule 69706.
        If winProps.CF_isInstMid84211L Then
            sSourceQID = "1.875"
            rc = sSourceQID
            AddHistoryLogEntryStandardValueRule(69706, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaCreateString, BomHistoryTargets.bhtWindow, "1.875")
        End If

        Return rc
    End Function
    ''' <summary> WNAIV 842U7 Case</summary>
    ''' <remarks>2 7/8" body for 842,2nd instruction</remarks>
    Private Function GetWindowInstructionValue_Case837(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sSourceQID As String = String.Empty
        Dim thisWindow As AWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrille As AGrilleApp = Nothing

        thisWindow = SourceWindow

        thisWrapping = thisWindow.ParentWrapping
        thisGrille = thisWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrille

        ' WindowInfo_WNAIV837 supplies the series id and the cached condition flags shared by the
        ' rule functions below.
        Dim winProps As New WindowInfo_WNAIV837(thisWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Series ids 21, 22, 23 and 24 are excluded and get the empty string; series 5, for
        ' example, continues to the rules.
        If Not winProps.iSeriesID = 21 AndAlso Not winProps.iSeriesID = 22 AndAlso Not winProps.iSeriesID = 23 AndAlso Not winProps.iSeriesID = 24 Then
            sSourceQID = GetWindowInstructionValue_Case837_R89649(AssemblyID, InstructionID, sSourceQID, oRule, winProps, oAttributes)
        End If

        Return sSourceQID
    End Function
    ''' <summary>2 7/8" body for 842,2nd instruction</summary>
    Private Function GetWindowInstructionValue_Case837_R89649(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV837, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Gates the rest of this case on IsInstLength842>=2; if false rc is returned unchanged.
        If winProps.CFNotSet_IsInstLength8422 Then
            winProps.CF_IsInstLength8422 = CustomCondition("IsInstLength842>=2", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength8422 = False
        End If

        If winProps.CF_IsInstLength8422 Then
            rc = GetWindowInstructionValue_Case837_R69710(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>2 7/8" body for 842,2nd instruction</summary>
    Private Function GetWindowInstructionValue_Case837_R69710(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV837, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' E2 true goes to R70835 and false to R70860; since the flag is cached after the first
        ' evaluation, exactly one of them runs.
        If winProps.CFNotSet_IsInstLength842E2 Then
            winProps.CF_IsInstLength842E2 = CustomCondition("IsInstLength842E2", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength842E2 = False
        End If

        If winProps.CF_IsInstLength842E2 Then
            rc = GetWindowInstructionValue_Case837_R70835(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' The flag was cleared above, so this does not re-evaluate and the test below uses the
        ' cached result.
        If winProps.CFNotSet_IsInstLength842E2 Then
            winProps.CF_IsInstLength842E2 = CustomCondition("IsInstLength842E2", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength842E2 = False
        End If

        If Not winProps.CF_IsInstLength842E2 Then
            rc = GetWindowInstructionValue_Case837_R70860(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>2 7/8" body for 842,2nd instruction</summary>
    Private Function GetWindowInstructionValue_Case837_R70835(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV837, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sSourceQID As String = String.Empty
        Dim vSourceQID1, vSourceQID2 As Single
        vSourceQID1 = 0
        vSourceQID2 = 0

        If True Then
            ' The incoming rc is replaced by the current assembly's Interior Extension Depth.
            sSourceQID = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Extension Depth")
            rc = sSourceQID

            AddHistoryLogEntryVirtualFunctionRule(70834, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractNumbers, BomHistoryTargets.bhtWindow, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Extension Depth")
            sSourceQID = "0.0625"
            ' First subtraction: a depth of "3.5" gives 3.4375.
            If FormatAsSingle(rc, vSourceQID1) Then
                If FormatAsSingle(sSourceQID, vSourceQID2) Then
                    vSourceQID1 = vSourceQID1 - vSourceQID2
                    rc = SingleToString(vSourceQID1)
                Else
                    rc = sSourceQID
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "70849", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(70849, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractNumbers, BomHistoryTargets.bhtWindow, "0.0625")
            ' Second subtraction: 3.4375 minus 1.875 gives 1.5625; an error from the previous step
            ' passes through unchanged.
            sSourceQID = "1.875"
            If FormatAsSingle(rc, vSourceQID1) Then
                If FormatAsSingle(sSourceQID, vSourceQID2) Then
                    vSourceQID1 = vSourceQID1 - vSourceQID2
                    rc = SingleToString(vSourceQID1)
                Else
                    rc = sSourceQID
                End If
            ElseIf (rc.Length = 0) Then
                ' Error id 70836 matches the history entry for this step below.
                rc = String.Format(m_sError, "70836", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(70836, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractNumbers, BomHistoryTargets.bhtWindow, "1.875")
        End If

        ' oRule is given rule 70850 before the material question is read.
        oRule.SetMainProperties(70850, 0, 837, 0, 0, 0)
        If CType(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Interior Frame Material")), String) = "PVC Capped Inside" Then
            ' Continuing the example, PVC capped inside takes 1.5625 down to 1.5.
            sSourceQID = "0.0625"
            If FormatAsSingle(rc, vSourceQID1) Then
                If FormatAsSingle(sSourceQID, vSourceQID2) Then
                    vSourceQID1 = vSourceQID1 - vSourceQID2
                    rc = SingleToString(vSourceQID1)
                Else
                    rc = sSourceQID
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "70850", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(70850, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractNumbers, BomHistoryTargets.bhtWindow, "0.0625")
        End If

        Return rc
    End Function
    ''' <summary>2 7/8" body for 842,2nd instruction</summary>
    Private Function GetWindowInstructionValue_Case837_R70860(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV837, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sSourceQID As String = String.Empty
        ' The isInstMid(842,2,1)=L condition picks between 0.875 and 1.875, overwriting the
        ' incoming rc.
        If winProps.CFNotSet_isInstMid84221L Then
            winProps.CF_isInstMid84221L = CustomCondition("isInstMid(842,2,1)=L", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isInstMid84221L = False
        End If

        ' Not L gives 0.875, logged under rule 69708.
        If Not winProps.CF_isInstMid84221L Then
            sSourceQID = "0.875"
            rc = sSourceQID
            AddHistoryLogEntryStandardValueRule(69708, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaCreateString, BomHistoryTargets.bhtWindow, "0.875")
        End If

        ' Already computed above, so this does not re-evaluate; exactly one of the two branches
        ' runs.
        If winProps.CFNotSet_isInstMid84221L Then
            winProps.CF_isInstMid84221L = CustomCondition("isInstMid(842,2,1)=L", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isInstMid84221L = False
        End If

        ' L gives 1.875, logged under rule 69709.
        If winProps.CF_isInstMid84221L Then
            sSourceQID = "1.875"
            rc = sSourceQID
            AddHistoryLogEntryStandardValueRule(69709, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaCreateString, BomHistoryTargets.bhtWindow, "1.875")
        End If

        Return rc
    End Function
    ''' <summary> WNAIV 842U8 Case</summary>
    ''' <remarks>3 7/8" body for 842, 3rd instruction</remarks>
    Private Function GetWindowInstructionValue_Case838(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sSourceQID As String = String.Empty
        Dim thisWindow As AWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrille As AGrilleApp = Nothing

        thisWindow = SourceWindow

        thisWrapping = thisWindow.ParentWrapping
        thisGrille = thisWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrille

        ' WindowInfo_WNAIV838 supplies the series id and the cached condition flags for this
        ' case's rule functions.
        Dim winProps As New WindowInfo_WNAIV838(thisWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The excluded set here is 21, 4, 23 and 19, which differs from case 837's; those series
        ' get the empty string.
        If Not winProps.iSeriesID = 21 AndAlso Not winProps.iSeriesID = 4 AndAlso Not winProps.iSeriesID = 23 AndAlso Not winProps.iSeriesID = 19 Then
            sSourceQID = GetWindowInstructionValue_Case838_R89651(AssemblyID, InstructionID, sSourceQID, oRule, winProps, oAttributes)
        End If

        Return sSourceQID
    End Function
    ''' <summary>3 7/8" body for 842, 3rd instruction</summary>
    Private Function GetWindowInstructionValue_Case838_R89651(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV838, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Gates the rest of this case on IsInstLength842>=3; if false rc is returned unchanged.
        If winProps.CFNotSet_IsInstLength8423 Then
            winProps.CF_IsInstLength8423 = CustomCondition("IsInstLength842>=3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength8423 = False
        End If

        If winProps.CF_IsInstLength8423 Then
            rc = GetWindowInstructionValue_Case838_R69713(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>3 7/8" body for 842, 3rd instruction</summary>
    Private Function GetWindowInstructionValue_Case838_R69713(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV838, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' E3 true hands rc to R70840 and false hands it to R70863; the cached flag makes the two
        ' branches mutually exclusive.
        If winProps.CFNotSet_IsInstLength842E3 Then
            winProps.CF_IsInstLength842E3 = CustomCondition("IsInstLength842E3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength842E3 = False
        End If

        If winProps.CF_IsInstLength842E3 Then
            rc = GetWindowInstructionValue_Case838_R70840(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' The flag was cleared above, so this re-check reuses the stored value rather than calling
        ' CustomCondition again.
        If winProps.CFNotSet_IsInstLength842E3 Then
            winProps.CF_IsInstLength842E3 = CustomCondition("IsInstLength842E3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength842E3 = False
        End If

        If Not winProps.CF_IsInstLength842E3 Then
            rc = GetWindowInstructionValue_Case838_R70863(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

End Class
