' Builds bill-of-materials instruction strings for one window assembly under three instructions.
' For 951, it appends another assembly's hinge instruction text plus a space; for 891, it picks a
' grille part code from the grille application index and the paint and color answers; for 537, it
' returns fixed text. Each entry function reads its context from the source window, puts it on a
' BOMRule and threads a running string through rule functions in a fixed order, each taking the
' string and returning it replaced or extended. Every value written is logged as a history entry
' with its rule number and the running string.
Option Strict Off
Option Explicit On

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Variable Definition"

#Region "Variable Class"

#Region "Zennonia Trinsic"

#Region "WindowInfo - Common Class"

#End Region

#End Region

#Region "Zennonia Vinyl"

#End Region

#End Region

#Region "Variable Class Load Functions"

#Region "Zennonia Trinsic"

#End Region

#Region "Zennonia Vinyl"

#End Region

#End Region
#End Region

#Region "CASE Statement Functions"
    'Class: AInsertBomInstruction
    'Structure ID: WNAIV
    'ID: 951
    'Instruction: Case 951: 'attach hinge plate to frame extension 

#Region "Zennonia Trinsic"


#Region "Sub: GetWindowInstructionValue_Case951_R72739"

    ''' <summary>
    ''' Appends to the incoming rc the instruction text that the current assembly holds for "Hinge
    ''' Attachment - Frame Extension", then a single space, and returns the result. For example, if
    ''' rc is empty and the lookup yields "HP12", the result is "HP12 ". Because rc is passed ByVal,
    ''' the caller sees the change only through the return value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case951_R72739(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
    ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV951, _
    ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sInstructionValue As String = String.Empty

        ' The condition is constant, so both appends happen on every call.
        If True Then

            ' The lookup takes the attribute set passed in plus the assembly and instruction
            ' names.
            sInstructionValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Hinge Attachment - Frame Extension")
            ' This appends rather than replaces, so any text already in rc is kept ahead of the
            ' looked-up value.
            rc = rc & sInstructionValue

            ' The entry records rc after the append, together with the lookup name and both of its
            ' arguments, under rule 72735.
            Me.AddHistoryLogEntryVirtualFunctionRule(72735, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Hinge Attachment - Frame Extension"})

            ' The space is appended after the looked-up text, so the returned string always ends
            ' in a space, even when the lookup returns nothing.
            sInstructionValue = " "
            rc = rc & sInstructionValue
            ' Logged as a standard value under its own rule number, 72737, separate from the
            ' lookup entry above.
            AddHistoryLogEntryStandardValueRule(72737, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            " ")

        End If

        ' The returned value is the caller's rc with both pieces added; nothing is removed from
        ' it.
        Return rc

    End Function


#End Region

#Region "Sub: GetWindowInstructionValue_Case951_R73448"

    ''' <summary>
    ''' Same two-step build as R72739, but it looks up the current assembly's "Hinge Attachment -
    ''' Toplite" instruction and logs under rules 73446 and 73447. The result is the incoming rc
    ''' plus that text plus one trailing space.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case951_R73448(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
    ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV951, _
    ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' Holds each piece before it is appended to rc.
        Dim sInstructionValue As String = String.Empty

        If True Then

            ' Only the instruction name differs from the frame-extension rule; the order of
            ' lookup, log, space and log is the same.
            sInstructionValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Hinge Attachment - Toplite")
            rc = rc & sInstructionValue

            ' The history entry carries the running rc after the append, so the log shows the
            ' whole string built so far and not just the new piece.
            Me.AddHistoryLogEntryVirtualFunctionRule(73446, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Hinge Attachment - Toplite"})

            ' The trailing space is added unconditionally, after the looked-up value.
            sInstructionValue = " "
            rc = rc & sInstructionValue
            AddHistoryLogEntryStandardValueRule(73447, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            " ")

        End If

        ' Returns the extended string; the caller has to use it because its own rc was passed by
        ' value.
        Return rc

    End Function


#End Region

#End Region

#Region "Zennonia Vinyl"

#Region "Sub: GetWindowInstructionValue_Case891"

    ''' <summary>
    ''' Chooses a grille part code from the grille application index iGAI. 1 gives "R156WHGRL" and 2
    ''' gives "A152WHGRG"; a later rule function may replace either with a painted variant. 3 gives
    ''' "A152WHGRG1" only. 4 builds "A---" plus a color code plus "GRP". 6 and 7 give "A-96WVSDL"
    ''' with "7/8" or "2". Any other index returns an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case891(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        'Variable Declaration
        Dim retVal As String = String.Empty

        ' SourceWindow must not be Nothing, because its parent wrapping and grille app are read
        ' from it right after.
        Dim devWindow As AWindow = SourceWindow, devWrapping As MIREVELWrapping = Nothing, devGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule

        devWrapping = devWindow.ParentWrapping
        devGrilleApp = devWindow.Grilleapp

        ' The rule object carries the window, wrapping and grille app. It is then passed to the
        ' rule functions, whose CSRuleVariableValue calls evaluate against it.
        oRule = New BOMRule
        With oRule
            .Window = devWindow
            .Wrapping = devWrapping
            .GrilleApp = devGrilleApp
        End With

        ' rc holds the fixed base value chosen below and is copied into retVal, which the rule
        ' functions then receive.
        Dim rc As String = String.Empty

        ' Wraps the grille app. Its iGAI picks the branches below, and its answer fields supply
        ' the user-question values the rule functions test.
        Dim winProps As New GrilleAppInfo_WNAIV891(devGrilleApp)


        ' These three checks are separate Ifs, but iGAI holds one value, so at most one base code
        ' is set.
        If winProps.iGAI = 1 Then
            rc = "R156WHGRL"
            retVal = rc
            ' Logged with the Append action under rule 86863, recording the base code as the whole
            ' running value.
            AddHistoryLogEntryStandardValueRule(86863, retVal, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.Append, BomHistoryTargets.Instruction, "R156WHGRL")
        End If

        ' Index 2 uses the A152 base code, which R86868 below may later replace.
        If winProps.iGAI = 2 Then
            rc = "A152WHGRG"
            retVal = rc
            AddHistoryLogEntryStandardValueRule(86855, retVal, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.Append, BomHistoryTargets.Instruction, "A152WHGRG")
        End If

        ' Index 3 sets its code here and has no rule function after it, so "A152WHGRG1" is
        ' returned as is.
        If winProps.iGAI = 3 Then
            rc = "A152WHGRG1"
            retVal = rc
            AddHistoryLogEntryStandardValueRule(86856, retVal, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.Append, BomHistoryTargets.Instruction, "A152WHGRG1")
        End If

        ' The rule functions run after the base value is set, so they receive it. For index 1,
        ' R86859 replaces it only when a paint condition matches. For example, with no painting
        ' the result stays "R156WHGRL", while "Yes", exterior side only and A-19 give
        ' "A156WHGRLA19".
        If winProps.iGAI = 1 Then
            retVal = GetWindowInstructionValue_Case891_R86859(AssemblyID, InstructionID, retVal, oRule, winProps)
        End If

        If winProps.iGAI = 2 Then
            ' Index 2 follows the same pattern with the A152 base and the R86868 painted codes.
            retVal = GetWindowInstructionValue_Case891_R86868(AssemblyID, InstructionID, retVal, oRule, winProps)
        End If

        ' Index 4 has no base code above, so R70449 receives an empty string and sets the whole
        ' value itself.
        If winProps.iGAI = 4 Then
            retVal = GetWindowInstructionValue_Case891_R70449(AssemblyID, InstructionID, retVal, oRule, winProps)
        End If

        ' Indexes 6 and 7 share one function, which tests iGAI again to pick its suffix.
        If winProps.iGAI = 6 OrElse winProps.iGAI = 7 Then
            retVal = GetWindowInstructionValue_Case891_R70466(AssemblyID, InstructionID, retVal, oRule, winProps)
        End If

        ' For an index with no matching branch, such as 5, retVal is still the empty string it was
        ' initialized to.
        Return retVal

    End Function

#Region "Sub: GetWindowInstructionValue_Case891_R86859"

    ''' <summary>
    ''' Replaces rc with a painted grille code when the grille is painted on one side in a listed
    ''' color. "A-19 gentek commercial brown" gives "A156WHGRLA19". "A-23 gentek black" or "S-17
    ''' Standard Matt Black" gives "A156WHGRLA23". Exterior and interior side only lead to the same
    ''' code. The two rule blocks both run, but their color conditions exclude each other, so at
    ''' most one write happens; with no match, rc returns unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case891_R86859(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
    ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV891) As String

        'Variable Declaration
        Dim sInstructionValue As String = String.Empty

        ' Sets the rule's main properties before its conditions are read; the first argument
        ' matches the rule number logged in this block.
        oRule.SetMainProperties(86857, 0, 891, 0, 0, 0)

        ' Each answer is compared as exact text. AndAlso stops at the first false test, so later
        ' questions are not evaluated when painting is not "Yes".
        If CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
        gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "A-19 gentek commercial brown" Then

            sInstructionValue = "A156WHGRLA19"
            ' This assignment replaces rc rather than appending, so the base code passed in is
            ' discarded.
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86857, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A156WHGRLA19")

        ElseIf CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Interior Side Only" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
            gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "A-19 gentek commercial brown" Then

            ' Interior side only gives the same code as exterior side only; only the configuration
            ' answer differs between these branches.
            sInstructionValue = "A156WHGRLA19"
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86857, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A156WHGRLA19")

        End If

        ' The second rule is reset onto the same rule object before its conditions, so they are
        ' evaluated under rule 86858.
        oRule.SetMainProperties(86858, 0, 891, 0, 0, 0)

        ' The first two tests are the same as in the first rule; only the color differs, so this
        ' block cannot match when the first one did.
        If CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
            gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "A-23 gentek black" Then

            sInstructionValue = "A156WHGRLA23"
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86858, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A156WHGRLA23")

        ElseIf CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Interior Side Only" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
            gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "A-23 gentek black" Then

            ' Interior side only with A-23 leads to the same A23 code.
            sInstructionValue = "A156WHGRLA23"
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86858, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A156WHGRLA23")

        ElseIf CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
            gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "S-17 Standard Matt Black" Then

            ' S-17 is mapped to the same A23 code as A-23, under the same rule number.
            sInstructionValue = "A156WHGRLA23"
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86858, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A156WHGRLA23")

        ElseIf CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Interior Side Only" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
            gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "S-17 Standard Matt Black" Then

            ' The fourth combination, interior side with S-17, also yields the A23 code.
            sInstructionValue = "A156WHGRLA23"
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86858, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A156WHGRLA23")

        End If

        ' Returns either the caller's value unchanged or one of the two painted codes.
        Return rc

    End Function


#End Region

#Region "Sub: GetWindowInstructionValue_Case891_R86868"

    ''' <summary>
    ''' Same decision table as R86859, applied to the A152 base code. A-19 gives "A152WHGRGA19", and
    ''' A-23 or S-17 gives "A152WHGRGA23", on either side only. With no matching answers, rc,
    ''' holding "A152WHGRG" when called from the index-2 path, is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case891_R86868(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
    ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV891) As String

        'Variable Declaration
        Dim sInstructionValue As String = String.Empty

        ' Sets rule 86869 on the shared rule object before the A-19 conditions are evaluated.
        oRule.SetMainProperties(86869, 0, 891, 0, 0, 0)

        ' All three answers must match exactly; the ElseIf repeats the test with interior side
        ' only.
        If CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
        gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "A-19 gentek commercial brown" Then

            sInstructionValue = "A152WHGRGA19"
            ' Replaces rc outright, dropping the base code passed in.
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86869, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A152WHGRGA19")

        ElseIf CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Interior Side Only" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
            gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "A-19 gentek commercial brown" Then

            sInstructionValue = "A152WHGRGA19"
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86869, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A152WHGRGA19")

        End If

        ' Switches the rule object to 86870 for the A-23 and S-17 conditions.
        oRule.SetMainProperties(86870, 0, 891, 0, 0, 0)

        ' These color answers differ from A-19, so this block writes only when the first rule did
        ' not.
        If CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
            gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "A-23 gentek black" Then

            sInstructionValue = "A152WHGRGA23"
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86870, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A152WHGRGA23")

        ElseIf CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Interior Side Only" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
            gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "A-23 gentek black" Then

            sInstructionValue = "A152WHGRGA23"
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86870, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A152WHGRGA23")

        ElseIf CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
            gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "S-17 Standard Matt Black" Then

            ' S-17 with exterior side only gives the same code as A-23.
            sInstructionValue = "A152WHGRGA23"
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86870, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A152WHGRGA23")

        ElseIf CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, _
        String.Empty, "Paint Grilles")) = "Yes" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, _
        String.Empty, "Painted grill configuration")) = "Painted Interior Side Only" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserQuestion, _
            gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, String.Empty, "Painted Color")) = "S-17 Standard Matt Black" Then

            sInstructionValue = "A152WHGRGA23"
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(86870, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A152WHGRGA23")

        End If

        ' Returns the painted code or the unchanged input.
        Return rc

    End Function


#End Region

#Region "Sub: GetWindowInstructionValue_Case891_R70449"

    ''' <summary>
    ''' Builds a code in three parts: "A---", then a color code, then "GRP". Brass gives
    ''' "A---BRGRP", Pewter "A---PWGRP", and White or "Unanswered" "A---WHGRP". Any other color
    ''' answer adds nothing in the middle, giving "A---GRP". The four color checks are separate
    ''' rules, but they test one answer for different values, so at most one color code is added.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case891_R70449(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
    ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV891) As String

        'Variable Declaration
        Dim sInstructionValue As String = String.Empty

        If True Then

            ' The prefix replaces rc, so anything passed in is dropped; later pieces append to it.
            sInstructionValue = "A---"
            rc = sInstructionValue
            ' The prefix is logged with Append, while the pieces after it use
            ' AppendWithoutLeadingSpace, matching how they are joined with no separator.
            AddHistoryLogEntryStandardValueRule(70448, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A---")

        End If

        ' The rule object is set to each color rule's number just before that rule's single
        ' condition.
        oRule.SetMainProperties(70450, 0, 891, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_GrilleColorAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV4_ga_GrilleColorAnswer, RuleSections.None, _
        String.Empty, "Grille Color")) = "Brass" Then

            sInstructionValue = "BR"
            ' &= appends directly after the prefix with no separator.
            rc &= sInstructionValue
            AddHistoryLogEntryStandardValueRule(70450, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "BR")

        End If

        oRule.SetMainProperties(70451, 0, 891, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_GrilleColorAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV4_ga_GrilleColorAnswer, RuleSections.None, _
        String.Empty, "Grille Color")) = "Pewter" Then

            sInstructionValue = "PW"
            rc &= sInstructionValue
            AddHistoryLogEntryStandardValueRule(70451, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "PW")

        End If

        oRule.SetMainProperties(70452, 0, 891, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_GrilleColorAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV4_ga_GrilleColorAnswer, RuleSections.None, _
        String.Empty, "Grille Color")) = "White" Then

            sInstructionValue = "WH"
            rc &= sInstructionValue
            AddHistoryLogEntryStandardValueRule(70452, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "WH")

        End If

        ' An unanswered grille color falls back to the same "WH" code as White, under its own rule
        ' number, 86860.
        oRule.SetMainProperties(86860, 0, 891, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_GrilleColorAnswer", _
        RuleVariableTypes.UserQuestion, gaProps.QV4_ga_GrilleColorAnswer, RuleSections.None, _
        String.Empty, "Grille Color")) = "Unanswered" Then

            sInstructionValue = "WH"
            rc &= sInstructionValue
            AddHistoryLogEntryStandardValueRule(86860, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "WH")

        End If

        ' The "GRP" suffix is appended on every call, whatever color matched.
        If True Then

            sInstructionValue = "GRP"
            rc &= sInstructionValue
            AddHistoryLogEntryStandardValueRule(70453, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "GRP")

        End If

        ' Returns prefix, optional color code and suffix joined with no separators.
        Return rc

    End Function


#End Region

#Region "Sub: GetWindowInstructionValue_Case891_R70466"

    ''' <summary>
    ''' Builds "A-96WVSDL" followed by a size suffix: "7/8" when iGAI is 6 and "2" when it is 7,
    ''' giving "A-96WVSDL7/8" or "A-96WVSDL2". Case891 calls it only for those two indexes, so
    ''' exactly one suffix is added there. Any other index would return the prefix alone.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case891_R70466(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
    ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV891) As String

        'Variable Declaration
        Dim sInstructionValue As String = String.Empty

        If True Then

            sInstructionValue = "A-96WVSDL"
            ' The prefix replaces the incoming rc rather than extending it.
            rc = sInstructionValue
            AddHistoryLogEntryStandardValueRule(70465, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Append, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "A-96WVSDL")

        End If

        ' The index is read again from the grille app info, because the caller merged 6 and 7 into
        ' one call.
        If gaProps.iGAI = 6 Then

            sInstructionValue = "7/8"
            rc &= sInstructionValue
            AddHistoryLogEntryStandardValueRule(70467, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "7/8")

        End If

        ' This check is separate, but iGAI cannot be both 6 and 7, so the two suffixes never both
        ' appear.
        If gaProps.iGAI = 7 Then

            sInstructionValue = "2"
            rc &= sInstructionValue
            AddHistoryLogEntryStandardValueRule(70468, rc, AssemblyID, InstructionID, -1, -1, _
            Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AppendWithoutLeadingSpace, Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, _
            "2")

        End If

        ' Returns the prefix with at most one suffix.
        Return rc

    End Function


#End Region

#End Region

#End Region
    'Class: AInsertBomInstruction
    'Structure ID: WNAIV
    'ID: 537
    'Instruction: Case 537: 'L40 HNG PLATES 

#Region "Zennonia Trinsic"


#Region "Sub: GetWindowInstructionValue_Case537"

    ''' <summary>
    ''' Returns the fixed text "L40 HNG PLATES" for every window and logs it under rule 44487. It
    ''' builds the same window, wrapping and grille app context as Case891 before choosing the
    ''' value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case537(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        'Variable Declaration
        Dim retVal As String = String.Empty

        ' SourceWindow must not be Nothing, since its wrapping and grille app are read on the next
        ' lines.
        Dim devWindow As AWindow = SourceWindow, devWrapping As MIREVELWrapping = Nothing, devGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule

        devWrapping = devWindow.ParentWrapping
        devGrilleApp = devWindow.Grilleapp

        ' The rule object is filled with the same three context values as in Case891.
        oRule = New BOMRule
        With oRule
            .Window = devWindow
            .Wrapping = devWrapping
            .GrilleApp = devGrilleApp
        End With

        Dim rc As String = String.Empty

        ' The condition is constant, so the fixed text is always chosen.
        If True Then
            rc = "L40 HNG PLATES"
            retVal = rc
            ' Logged with the Append action, recording the full value as the only piece of this
            ' instruction.
            AddHistoryLogEntryStandardValueRule(44487, retVal, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.Append, BomHistoryTargets.Instruction, "L40 HNG PLATES")
        End If

        ' Always returns the same fixed string, whatever the window.
        Return retVal

    End Function


#End Region

#End Region

#End Region

End Class
