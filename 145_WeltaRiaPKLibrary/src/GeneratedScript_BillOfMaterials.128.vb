' Computes string values for three window BOM instructions by running ordered rules against one
' window, each rule optionally overwriting or adjusting a running result string. Each case method
' binds a BOMRule to the window, its parent wrapping and grille app. It also builds a per-call
' WindowInfo_ object that caches custom-condition results behind CFNotSet_ flags. Numeric rules
' parse the running value and a literal, add or subtract, and format the result back. Text rules
' substitute a literal. Every rule that fires logs a history entry after updating the value, so
' later rules build on earlier ones.
Imports System.String
Imports System.Math
Imports ZALDETIA.Foundation.Utility
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BusinessLayer
Imports ZALDETIA.DataServiceLayer
Imports ZALDETIA.Services
Imports ZALDETIA.ApplicationServices
Imports WeltaRia.PKMath
Imports WeltaRia.PKPricing
Imports WeltaRia.PKCuts


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Case 42 - WS Panel Height(DH: JL022)"

    ''' <summary>
    ''' Returns the Case 42 value: the window's "Panel Height" dimension, plus 1.125 unless custom
    ''' condition AcI674Cas holds, minus 0.25 when Swing Orientation is "Outswing". Example: a
    ''' height of "30" with the condition false and Outswing gives 30 + 1.125 - 0.25 = 30.875; with
    ''' the condition true and any other swing answer it stays 30.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case42(ByVal SourceWindow As WeltaRia.AWindow, _
                                          ByVal AssemblyID As Integer, _
                                          ByVal InstructionID As Integer) As String

        Dim sItemValue As String = String.Empty
        Dim aWindow As WeltaRia.AWindow = SourceWindow
        Dim aWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim aGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' Window, wrapping and grille app are stored on oRule, which every CSRuleVariableValue
        ' call below receives.
        aWrapping = aWindow.ParentWrapping
        aGrilleApp = aWindow.Grilleapp
        'Defect # 17973 Changes - End
        Dim oRule As New BOMRule

        oRule.Window = aWindow
        oRule.Wrapping = aWrapping
        oRule.GrilleApp = aGrilleApp
        ' sValue is the running result that every rule reads and overwrites; fResult and
        ' fIncrement are only parsing targets for the add and subtract steps.
        Dim sValue As String = String.Empty
        Dim fResult As Single = 0
        Dim fIncrement As Single = 0

        Dim winProps As WindowInfo_WNAIV42
        ' Within this call, the CFNotSet_ guards on this instance let each custom condition be
        ' evaluated at most once, however many rules test it.
        winProps = New WindowInfo_WNAIV42(aWindow)

        Dim oNCBOMLookup As BOMLookupRoutineAttributes
        ' oNCBOMLookup carries the window and assembly into the dimension lookup and into every
        ' custom-condition parameter.
        oNCBOMLookup = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bRun As Boolean = False

        'begin execution of Case Statement -- Case #42
        bRun = True
        If bRun = True Then
            ' Seeds the running value; if the lookup comes back empty and fails to parse, the add
            ' rule below replaces it with an error message instead of adding.
            sItemValue = GetWindowDimensionValue(oNCBOMLookup, "Panel Height")
            sValue = sItemValue
            'Add History Record
            AddHistoryLogEntryVirtualFunctionRule(1661, sValue _
                                    , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubParameters _
                                    , BomHistoryTargets.Instruction, "Get Dimension Value (Window)", New String() {"Panel Height"})
            'End execution of Case Statement -- Case #42
        End If
        ' The condition is evaluated only on first use; clearing the flag makes later checks reuse
        ' the cached result.
        If winProps.CFNotSet_AcI674Cas Then
            winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oNCBOMLookup))
            winProps.CFNotSet_AcI674Cas = False
        End If
        ' The 1.125 increment applies only when the condition is false.
        bRun = Not (winProps.CF_AcI674Cas)

        If bRun = True Then
            sItemValue = "1.125"

            ' Three outcomes. If both strings parse, the sum replaces sValue. If the running value
            ' parses but the literal does not, the literal replaces it. If the running value does
            ' not parse and is empty, an error text built from m_sError with the rule number and
            ' the verb replaces it. A non-empty, unparsable running value passes through
            ' unchanged.
            If FormatAsSingle(sValue, fResult) Then
                If FormatAsSingle(sItemValue, fIncrement) Then
                    fResult += fIncrement
                    sValue = SingleToString(fResult)
                Else
                    sValue = sItemValue
                End If
            ElseIf sValue.Length = 0 Then
                sValue = String.Format(m_sError, "61346", "add to")
            End If

            'End execution of Case Statement -- Case #42
            AddHistoryLogEntryStandardValueRule(61346, sValue _
            , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faAddFromItem _
            , BomHistoryTargets.Instruction, "1.125")

        End If

        '------------Starts Here : Rule - 61326
        oRule.SetMainProperties(61326, 0, 42, 0, 0, 0)
        ' oRule is set to rule 61326's properties just before the lookup; the 0.25 subtraction
        ' fires only when the Swing Orientation answer is exactly "Outswing".
        bRun = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.SpecItemValue, winProps.QV2_UnitType_SwingOrientationAnswer, RuleSections.SpecItem, "Unit Type", "Swing Orientation")) = "Outswing")
        If bRun = True Then
            sItemValue = "0.25"

            ' Same parse-and-combine branches as the add rule, but subtracting; for example,
            ' 31.125 becomes 30.875.
            If FormatAsSingle(sValue, fResult) Then
                If FormatAsSingle(sItemValue, fIncrement) Then
                    fResult -= fIncrement
                    sValue = SingleToString(fResult)
                Else
                    sValue = sItemValue
                End If
            ElseIf sValue.Length = 0 Then
                sValue = String.Format(m_sError, "61326", "subtract from")
            End If

            'End execution of Case Statement -- Case #42
            AddHistoryLogEntryStandardValueRule(61326, sValue _
            , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubtractFromItem _
            , BomHistoryTargets.Instruction, "0.25")

        End If
        '------------Ends Here : Rule - 61326

        Return sValue

    End Function
#End Region

#Region "Case 193 - Window Rules--> WS Confg Method(DH: JL058)"

    ''' <summary>
    ''' Returns the Case 193 text value by applying substitution rules in order, with the last one
    ''' to fire winning. The default is CONTOUR; series 17 gives WOOD and series 13 gives FLAT. The
    ''' post-shape group runs next, then MASTERGRAIN for a Mastergrain Frame. Example: series 17
    ''' with the Mastergrain Frame answer ends as MASTERGRAIN, because that rule runs last.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case193(ByVal SourceWindow As WeltaRia.AWindow, _
                                          ByVal AssemblyID As Integer, _
                                          ByVal InstructionID As Integer) As String

        Dim sItemValue As String = String.Empty
        Dim aWindow As WeltaRia.AWindow = SourceWindow
        Dim aWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim aGrilleApp As WeltaRia.AGrilleApp = Nothing

        aWrapping = aWindow.ParentWrapping

        aGrilleApp = aWindow.Grilleapp
        'Defect # 17973 Changes - End
        Dim oRule As New BOMRule

        oRule.Window = aWindow
        oRule.Wrapping = aWrapping
        oRule.GrilleApp = aGrilleApp
        Dim sValue As String = String.Empty

        Dim winProps As WindowInfo_WNAIV193
        winProps = New WindowInfo_WNAIV193(aWindow)


        Dim bRun As Boolean = False
        'begin execution of Case Statement -- Case #193
        bRun = True
        If bRun = True Then
            ' Unconditional default, so the result is never empty even if no later rule fires.
            sItemValue = "CONTOUR"

            sValue = sItemValue
            'End execution of Case Statement -- Case #193
            AddHistoryLogEntryStandardValueRule(25250, sValue _
            , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubstituteItem _
            , BomHistoryTargets.Instruction, "CONTOUR")
        End If


        ' Series 17 and 13 are exclusive tests of one value, so at most one of these two overrides
        ' applies.
        bRun = (winProps.iSeriesID = 17)
        If bRun = True Then
            sItemValue = "WOOD"

            sValue = sItemValue

            AddHistoryLogEntryStandardValueRule(44056, sValue _
               , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubstituteItem _
               , BomHistoryTargets.Instruction, "WOOD")

        End If

        bRun = (winProps.iSeriesID = 13)
        If bRun = True Then
            sItemValue = "FLAT"

            sValue = sItemValue

            AddHistoryLogEntryStandardValueRule(76034, sValue _
            , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubstituteItem _
            , BomHistoryTargets.Instruction, "FLAT")
        End If

        oRule.SetMainProperties(76820, 0, 0, 0, 0, 0)
        ' First half of the guard: the Aluminium Post Shape must have some answer other than
        ' "Unanswered".
        bRun = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AluminiumPostShapeAnswer", RuleVariableTypes.SpecItemValue, winProps.QV2_UnitType_AluminiumPostShapeAnswer, RuleSections.SpecItem, "Unit Type", "Aluminium Post Shape")) <> "Unanswered")
        Dim BLLikertValue4 As Integer
        ' AndAlso skips the mulling lookup when the post shape is unanswered; the combined outcome
        ' is stored as 1 or 0.
        If (bRun) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.SpecItemValue, winProps.QV3_UnitType_MullingConstructionMethodAnswer, RuleSections.SpecItem, "Unit Type", "Mulling Construction Method")) = "Continuous-Structural") Then
            BLLikertValue4 = 1
        Else
            BLLikertValue4 = 0
        End If
        ' Converting the integer to Boolean turns 1 into True and 0 into False, so the helper runs
        ' only when both tests passed.
        bRun = BLLikertValue4
        If bRun = True Then
            ' The helper returns sValue as passed in (CONTOUR, WOOD or FLAT) if the post shape
            ' matches neither of its cases.
            sValue = GetWindowInstructionValue_Case193_R76820(AssemblyID, InstructionID, sValue, oRule, winProps)
        End If
        ' oRule may still hold rule 76820's properties or the helper's rules, so the main
        ' properties are set again before the Mastergrain lookup.
        oRule.SetMainProperties(77034, 0, 193, 0, 0, 0)
        ' Runs last among the rules, so a matching Mastergrain Frame answer overrides every
        ' earlier substitution.
        bRun = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MastergrainFrameAnswer", RuleVariableTypes.SpecItemValue, winProps.QV4_UnitType_MastergrainFrameAnswer, RuleSections.SpecItem, "Unit Type", "Mastergrain Frame")) = "Mastergrain Frame")
        If bRun = True Then
            sItemValue = "MASTERGRAIN"
            sValue = sItemValue

            AddHistoryLogEntryStandardValueRule(77034, sValue _
               , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubstituteItem _
               , BomHistoryTargets.Instruction, "MASTERGRAIN")

        End If
        Return sValue

    End Function

    ''' <summary>
    ''' Applies rule 76820's inner group. RC arrives holding the caller's running value and is
    ''' returned unchanged unless the Aluminium Post Shape answer is "Contemporain" (FLAT) or
    ''' "Contour" (CONTOUR). The two answers are distinct strings, so at most one substitution
    ''' applies, and each logs its own rule number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case193_R76820(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal RC As String, ByVal oRule As BOMRule, winProps As WindowInfo_WNAIV193) As String
        Dim sItemValue As String = String.Empty
        ' Re-targets the shared oRule, so the caller resets it afterwards before reusing it.
        oRule.SetMainProperties(76818, 0, 193, 0, 0, 0)
        Dim bRun As Boolean
        bRun = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AluminiumPostShapeAnswer", RuleVariableTypes.SpecItemValue, winProps.QV2_UnitType_AluminiumPostShapeAnswer, RuleSections.SpecItem, "Unit Type", "Aluminium Post Shape")) = "Contemporain")
        If bRun = True Then
            sItemValue = "FLAT"
            RC = sItemValue

            AddHistoryLogEntryStandardValueRule(76818, RC _
               , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubstituteItem _
               , BomHistoryTargets.Instruction, "FLAT")
        End If


        oRule.SetMainProperties(76819, 0, 193, 0, 0, 0)
        bRun = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AluminiumPostShapeAnswer", RuleVariableTypes.SpecItemValue, winProps.QV2_UnitType_AluminiumPostShapeAnswer, RuleSections.SpecItem, "Unit Type", "Aluminium Post Shape")) = "Contour")
        If bRun = True Then
            sItemValue = "CONTOUR"
            RC = sItemValue

            AddHistoryLogEntryStandardValueRule(76819, RC _
               , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubstituteItem _
               , BomHistoryTargets.Instruction, "CONTOUR")

        End If
        ' Returned to the caller, which assigns it back to its running sValue.
        Return RC
    End Function

#End Region

#Region "Case 209 - WP Panel Width(DH: JL090)"

    ''' <summary>
    ''' Returns the Case 209 value: the Unit assembly's Panel2Width instruction, adjusted by fixed
    ''' fractions under custom conditions and swing orientation. Example: "20" with A11I517C2 false
    ''' gets +.125 and +.8125, giving 20.9375. With A11I481Cas true it gets +.375, giving 21.3125.
    ''' Inswing with A11I519Csl true and IsHingedOnLeftSL false then takes .125 off, ending at
    ''' 21.1875.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case209(ByVal SourceWindow As WeltaRia.AWindow, _
                                                                  ByVal AssemblyID As Integer, _
                                                                  ByVal InstructionID As Integer) As String


        Dim sItemValue As String = String.Empty
        Dim aWindow As WeltaRia.AWindow = SourceWindow
        Dim aWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim aGrilleApp As WeltaRia.AGrilleApp = Nothing

        aWrapping = aWindow.ParentWrapping

        aGrilleApp = aWindow.Grilleapp
        'Defect # 17973 Changes - End
        Dim oRule As New BOMRule

        oRule.Window = aWindow
        oRule.Wrapping = aWrapping
        oRule.GrilleApp = aGrilleApp
        Dim sValue As String = String.Empty
        Dim fResult As Single = 0
        Dim fIncrement As Single = 0

        Dim aVRBOMGrille As WindowInfo_WNAIV209
        ' Plays the same caching role as winProps in the other cases; several conditions are
        ' shared by more than one rule below, and each is evaluated at most once here.
        aVRBOMGrille = New WindowInfo_WNAIV209(aWindow)

        Dim oNCBOMLookup As BOMLookupRoutineAttributes
        oNCBOMLookup = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        Dim bRun As Boolean = False

        bRun = True
        If bRun = True Then
            sItemValue = GetOtherAssemblyInstructionValue(oNCBOMLookup, "Unit", "Panel1Width")
            sValue = sItemValue
            'Add History Record
            AddHistoryLogEntryVirtualFunctionRule(57393, sValue _
                                    , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubParameters _
                                    , BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", New String() {"Unit", "Panel1Width"})


        End If


        '------------Starts Here : Bud Case #: 17670 Window Instruction case group 76 & 32 need to be moved to instruction table
        bRun = True

        If bRun = True Then
            ' The running value used by every later rule is taken from Panel2Width; each lookup
            ' logs its own rule number and parameter names.
            sItemValue = GetOtherAssemblyInstructionValue(oNCBOMLookup, "Unit", "Panel2Width")
            sValue = sItemValue
            'Add History Record
            AddHistoryLogEntryVirtualFunctionRule(57434, sValue _
                , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubParameters _
                , BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", New String() {"Unit", "Panel2Width"})

        End If

        ' The .125 addition applies unless both A11I517C2 and A11I519Cac hold; A11I519Cac is
        ' evaluated and cached only when A11I517C2 is true.
        If aVRBOMGrille.CFNotSet_A11I517C2 Then
            aVRBOMGrille.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oNCBOMLookup))
            aVRBOMGrille.CFNotSet_A11I517C2 = False
        End If
        bRun = aVRBOMGrille.CF_A11I517C2
        If bRun Then
            If aVRBOMGrille.CFNotSet_A11I519Cac Then
                aVRBOMGrille.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oNCBOMLookup))
                aVRBOMGrille.CFNotSet_A11I519Cac = False
            End If
            bRun = aVRBOMGrille.CF_A11I519Cac
        End If
        ' Negating the combined result makes "both conditions true" the only case that skips the
        ' addition.
        bRun = Not (bRun)

        If bRun = True Then
            sItemValue = ".125"

            If FormatAsSingle(sValue, fResult) Then
                If FormatAsSingle(sItemValue, fIncrement) Then
                    fResult += fIncrement
                    sValue = SingleToString(fResult)
                Else
                    sValue = sItemValue
                End If
            ElseIf sValue.Length = 0 Then
                sValue = String.Format(m_sError, "57437", "add to")
            End If

            'End execution of Case Statement -- Case #209
            AddHistoryLogEntryStandardValueRule(57437, sValue _
            , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faAddFromItem _
            , BomHistoryTargets.Instruction, ".125")
        End If
        '------------Ends Here : Bud Case #: 17670 Window Instruction case group 76 & 32 need to be moved to instruction table

        bRun = True
        If bRun = True Then
            ' .8125 is added unconditionally after the optional .125, so it always applies to
            ' whatever the lookup and that rule produced.
            sItemValue = ".8125"
            If FormatAsSingle(sValue, fResult) Then
                If FormatAsSingle(sItemValue, fIncrement) Then
                    fResult += fIncrement
                    sValue = SingleToString(fResult)
                Else
                    sValue = sItemValue
                End If
            ElseIf sValue.Length = 0 Then
                sValue = String.Format(m_sError, "57389", "add to")
            End If

            'End execution of Case Statement -- Case #209
            AddHistoryLogEntryStandardValueRule(57389, sValue _
                   , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faAddFromItem _
                   , BomHistoryTargets.Instruction, ".8125")


        End If


        '------------Starts Here : Bud Case #: 17670 Window Instruction case group 76 & 32 need to be moved to instruction table
        If aVRBOMGrille.CFNotSet_A11I481Cas Then
            aVRBOMGrille.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oNCBOMLookup))
            aVRBOMGrille.CFNotSet_A11I481Cas = False
        End If
        ' An extra .375 applies whenever A11I481Cas holds, independent of the other conditions.
        bRun = aVRBOMGrille.CF_A11I481Cas

        If bRun = True Then
            sItemValue = ".375"

            If FormatAsSingle(sValue, fResult) Then
                If FormatAsSingle(sItemValue, fIncrement) Then
                    fResult += fIncrement
                    sValue = SingleToString(fResult)
                Else
                    sValue = sItemValue
                End If
            ElseIf sValue.Length = 0 Then
                sValue = String.Format(m_sError, "60355", "add to")
            End If


            AddHistoryLogEntryStandardValueRule(60355, sValue _
            , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faAddFromItem _
            , BomHistoryTargets.Instruction, ".375")

        End If
        '------------Ends Here : Bud Case #: 17670 Window Instruction case group 76 & 32 need to be moved to instruction table


        '------------Starts Here : Rule - 57441
        oRule.SetMainProperties(57441, 0, 209, 0, 0, 0)
        ' Rule 57441 fires for (Inswing, A11I519Csl true, IsHingedOnLeftSL false) or for
        ' (Outswing, A11I519Csl true, IsHingedOnRightSL false); each If extends the AND chain only
        ' while bRun is still true.
        bRun = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.SpecItemValue, aVRBOMGrille.QV2_UnitType_SwingOrientationAnswer, RuleSections.SpecItem, "Unit Type", "Swing Orientation")) = "Inswing")
        If bRun Then
            If aVRBOMGrille.CFNotSet_A11I519Csl Then
                aVRBOMGrille.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oNCBOMLookup))
                aVRBOMGrille.CFNotSet_A11I519Csl = False
            End If
            bRun = aVRBOMGrille.CF_A11I519Csl
        End If
        If bRun Then
            If aVRBOMGrille.CFNotSet_IsHingedOnLeftSL Then
                aVRBOMGrille.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oNCBOMLookup))
                aVRBOMGrille.CFNotSet_IsHingedOnLeftSL = False
            End If
            bRun = Not (aVRBOMGrille.CF_IsHingedOnLeftSL)
        End If
        ' The Outswing chain is tried only when the Inswing chain fails, which makes the two an
        ' OR; A11I519Csl is already cached if the first chain reached it.
        If bRun = False Then
            bRun = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.SpecItemValue, aVRBOMGrille.QV2_UnitType_SwingOrientationAnswer, RuleSections.SpecItem, "Unit Type", "Swing Orientation")) = "Outswing")
            If bRun Then
                If aVRBOMGrille.CFNotSet_A11I519Csl Then
                    aVRBOMGrille.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oNCBOMLookup))
                    aVRBOMGrille.CFNotSet_A11I519Csl = False
                End If
                bRun = aVRBOMGrille.CF_A11I519Csl
            End If
            If bRun Then
                If aVRBOMGrille.CFNotSet_IsHingedOnRightSL Then
                    aVRBOMGrille.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oNCBOMLookup))
                    aVRBOMGrille.CFNotSet_IsHingedOnRightSL = False
                End If
                bRun = Not (aVRBOMGrille.CF_IsHingedOnRightSL)
            End If
        End If
        ' Subtracts .125 with the same parse branches as the additions; for example, 21.3125
        ' becomes 21.1875.
        If bRun Then
            sItemValue = ".125"
            If FormatAsSingle(sValue, fResult) Then
                If FormatAsSingle(sItemValue, fIncrement) Then
                    fResult -= fIncrement
                    sValue = SingleToString(fResult)
                Else
                    sValue = sItemValue
                End If
            ElseIf sValue.Length = 0 Then
                sValue = String.Format(m_sError, "57441", "subtract from")
            End If

            'End execution of Case Statement -- Case #209
            AddHistoryLogEntryStandardValueRule(57441, sValue _
               , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubtractFromItem _
               , BomHistoryTargets.Instruction, ".125")

        End If
        '------------Ends Here : Rule - 57441

        '------------Starts Here : Rule - 57447
        oRule.SetMainProperties(57447, 0, 209, 0, 0, 0)
        ' Rule 57447 mirrors 57441 with a longer AND chain: A11I517C2, A11I520Csl and A11I519Cac
        ' must all hold, and the hinge test is swapped, checking right for Inswing and left for
        ' Outswing.
        bRun = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.SpecItemValue, aVRBOMGrille.QV2_UnitType_SwingOrientationAnswer, RuleSections.SpecItem, "Unit Type", "Swing Orientation")) = "Inswing")
        If bRun Then
            If aVRBOMGrille.CFNotSet_A11I517C2 Then
                aVRBOMGrille.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oNCBOMLookup))
                aVRBOMGrille.CFNotSet_A11I517C2 = False
            End If
            bRun = aVRBOMGrille.CF_A11I517C2
        End If
        If bRun Then
            If aVRBOMGrille.CFNotSet_A11I520Csl Then
                aVRBOMGrille.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oNCBOMLookup))
                aVRBOMGrille.CFNotSet_A11I520Csl = False
            End If
            bRun = aVRBOMGrille.CF_A11I520Csl
        End If
        If bRun Then
            If aVRBOMGrille.CFNotSet_A11I519Cac Then
                aVRBOMGrille.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oNCBOMLookup))
                aVRBOMGrille.CFNotSet_A11I519Cac = False
            End If
            bRun = aVRBOMGrille.CF_A11I519Cac
        End If
        If bRun Then
            If aVRBOMGrille.CFNotSet_IsHingedOnRightSL Then
                aVRBOMGrille.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oNCBOMLookup))
                aVRBOMGrille.CFNotSet_IsHingedOnRightSL = False
            End If
            bRun = Not (aVRBOMGrille.CF_IsHingedOnRightSL)
        End If
        If bRun = False Then
            ' Outswing fallback, tried only when the Inswing chain yielded false; conditions
            ' cached by earlier rules are reused without being evaluated again.
            bRun = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.SpecItemValue, aVRBOMGrille.QV2_UnitType_SwingOrientationAnswer, RuleSections.SpecItem, "Unit Type", "Swing Orientation")) = "Outswing")
            If bRun Then
                If aVRBOMGrille.CFNotSet_A11I517C2 Then
                    aVRBOMGrille.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oNCBOMLookup))
                    aVRBOMGrille.CFNotSet_A11I517C2 = False
                End If
                bRun = aVRBOMGrille.CF_A11I517C2
            End If
            If bRun Then
                If aVRBOMGrille.CFNotSet_A11I520Csl Then
                    aVRBOMGrille.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oNCBOMLookup))
                    aVRBOMGrille.CFNotSet_A11I520Csl = False
                End If
                bRun = aVRBOMGrille.CF_A11I520Csl
            End If
            If bRun Then
                If aVRBOMGrille.CFNotSet_A11I519Cac Then
                    aVRBOMGrille.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oNCBOMLookup))
                    aVRBOMGrille.CFNotSet_A11I519Cac = False
                End If
                bRun = aVRBOMGrille.CF_A11I519Cac
            End If
            If bRun Then
                If aVRBOMGrille.CFNotSet_IsHingedOnLeftSL Then
                    aVRBOMGrille.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oNCBOMLookup))
                    aVRBOMGrille.CFNotSet_IsHingedOnLeftSL = False
                End If
                bRun = Not (aVRBOMGrille.CF_IsHingedOnLeftSL)
            End If
        End If
        ' Rules 57441 and 57447 are evaluated separately, so both can fire and take .25 off in
        ' total.
        If bRun Then
            sItemValue = ".125"
            If FormatAsSingle(sValue, fResult) Then
                If FormatAsSingle(sItemValue, fIncrement) Then
                    fResult -= fIncrement
                    sValue = SingleToString(fResult)
                Else
                    sValue = sItemValue
                End If
            ElseIf sValue.Length = 0 Then
                sValue = String.Format(m_sError, "57447", "subtract from")
            End If

            'End execution of Case Statement -- Case #209
            AddHistoryLogEntryStandardValueRule(57447, sValue _
               , AssemblyID, InstructionID, -1, -1, BomHistoryActions.faSubtractFromItem _
               , BomHistoryTargets.Instruction, ".125")

        End If
        '------------Ends Here : Rule - 57447

        Return sValue

    End Function
#End Region

End Class
