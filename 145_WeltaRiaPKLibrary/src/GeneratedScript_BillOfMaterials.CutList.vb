' Works out cut-list instruction values for windows in a partial piece of the bill-of-materials
' script class. Each case method binds a BOMRule to the window, its parent wrapping and its grille
' app. It also builds a lookup-attributes object for the window and assembly, and a case-specific
' WindowInfo object that holds questionnaire answers and cached custom conditions. Rule blocks
' then run in a fixed order: each sets the rule's main properties, tests answers or conditions,
' then either replaces the running string result or adds or subtracts a constant from it, and logs
' a history entry under the same rule id. Later blocks override or adjust earlier ones, so block
' order is precedence order; case 717 hands the running value to helper methods that return its
' replacement.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports WeltaRia
Imports WeltaRia.AddInRules
Imports WeltaRia.AddInRules.GTPShared
Imports PK40.DBAppl

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    ''' <summary>
    ''' Result for instruction case 442, chosen by AssemblyID and frame material answers. The value
    ''' starts empty. Assemblies 15 and 16 get plain Frame Height. Assemblies 79 and 124 work from
    ''' Frame Width, and 80 and 125 from Frame Height less a material-dependent deduction. Any other
    ''' AssemblyID returns the empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case442(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' In the add and subtract steps sFrameHeight holds the parsed running value, whatever
        ' dimension it came from, and sNum2 holds the parsed constant.
        Dim sFrameHeight As Single, sNum2 As Single 'used to temp store numeric values
        Dim gaGrilleApp As AGrilleApp
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim theSourceWindow As AWindow
        Dim theSourceWrapping As MIREVELWrapping
        Dim RetVal As String = String.Empty
        theSourceWindow = SourceWindow
        theSourceWrapping = Nothing
        gaGrilleApp = Nothing
        theSourceWrapping = theSourceWindow.ParentWrapping
        gaGrilleApp = theSourceWindow.Grilleapp
        oRule = New BOMRule
        ' Every CSRuleVariableValue call below receives this rule object, carrying the window, its
        ' wrapping and grille app, plus whatever main properties were set last.
        oRule.Window = theSourceWindow
        oRule.Wrapping = theSourceWrapping
        oRule.GrilleApp = gaGrilleApp
        Dim sTemp As String = String.Empty
        sFrameHeight = 0.0
        sNum2 = 0.0
        Dim Custom As Boolean
        Dim WNAIV As WindowInfo_WNAIV442
        ' WNAIV supplies the answer fields handed to each RuleVariable; oAttributes pairs the
        ' window with AssemblyID and is what the dimension helpers read.
        WNAIV = New WindowInfo_WNAIV442(theSourceWindow)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Start Case 442
        Custom = (AssemblyID = 15) OrElse (AssemblyID = 16)
        ' This block runs before any SetMainProperties call and logs under rule id 25253.
        If Custom Then
            sTemp = GetWindowDimensionValue(oAttributes, "Frame Height")
            RetVal = sTemp
            AddHistoryLogEntryVirtualFunctionRule(25253, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandaloneValue, BomHistoryTargets.StandaloneValue, "Get Dimension Value (Window)", "Frame Height")

        End If
        'Cut List 851 Old Winline Flexstile, Mullion Horizontal (Mulling)
        'Unit Type
        'Mull Spacer
        'Gap (For New)
        oRule.SetMainProperties(53853, 124, 442, 0, 0, 0)
        ' Rule 53853 matches assembly 79 or 124 with a Welded PVC transom frame. The answer is
        ' only looked up once the AssemblyID test passes. For 79 the fallback test stops at
        ' AssemblyID = 124 without a second lookup.
        Custom = (AssemblyID = 79)
        If Custom Then
            Custom = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Welded PVC") '
        End If
        If (Not Custom) Then
            Custom = (AssemblyID = 124) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Welded PVC") '
        End If
        If Custom Then
            ' Replaces RetVal outright with Frame Width less 2.375, for example a 36 width gives
            ' 33.625 in the text form the helper returns.
            sTemp = DecreaseWindowDimensionValue(oAttributes, "Frame Width", "2.375")
            RetVal = sTemp

            ' The history entry repeats the helper name and its arguments, so keep them in step
            ' with the call above when the deduction changes.
            AddHistoryLogEntryVirtualFunctionRule(53853, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandaloneValue, BomHistoryTargets.StandaloneValue, "Decrease Dimension Value (Window)", "Frame Width", "2.375")
        End If
        'Winline Mullion Horizontal 867/51
        'Winline Frame Jamb Split 870/ 53, Transom 873/54, Sill 876/ 55
        'New Aluminum Winline Multi-Frame Jamb 18/ 54, Sill 19/ 55-878, Transom 20/ 55.375-880
        'Winline New Wood Multiframe Sill 11/ 54, Jam 13/ 54, Transom 15/ 55
        'Cut List 851 Old Winline Flexstile, Mullion Horizontal (Mulling)
        oRule.SetMainProperties(53894, 124, 442, 0, 0, 0)
        ' Rule 53894 is the same test with Wood; since Welded PVC and Wood are different answers,
        ' at most one of 53853 and 53894 sets the value.
        Custom = (AssemblyID = 79)
        If Custom Then
            Custom = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood") ' WY52
        End If
        If (Not Custom) Then
            Custom = (AssemblyID = 124) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood") '' WY52
        End If
        ' Wood transoms take the Frame Width instruction of the assembly addressed as "Current
        ' Assembly" rather than deducting from the window's own width.
        If Custom Then
            ' Winline Flush Horizontal Mullion Default Width is Other Wind Frame Width - WINONLY-1102
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            RetVal = sTemp

            AddHistoryLogEntryVirtualFunctionRule(53894, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandaloneValue, BomHistoryTargets.StandaloneValue, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Width")
        End If
        ' Mullion Jamb to Sill Gap
        ' New Aluminum Multi-Frame Inside Bead 18/ 54.25-878.125, Transom 20/55.625
        ' New Wood Multi-Frame Sill 11.1, Jam 13.1, T 15.1
        oRule.SetMainProperties(53898, 0, 442, 0, 0, 0)
        ' Rule 53898 needs Wood plus a PVC Capped Inside interior on assembly 79 or 124, so every
        ' window it matches has already matched 53894. It therefore trims the width that rule
        ' copied.
        Custom = (AssemblyID = 79) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood") ' WY52
        Custom = Custom AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV3_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside")
        If (Not Custom) Then
            Custom = (AssemblyID = 124) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood") ' WY52
            Custom = Custom AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV3_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside")
        End If
        If Custom Then
            sTemp = ".21875"

            ' Subtract step: RetVal "36" parses to 36, and minus 0.21875 gives 35.78125, written
            ' back through SingleToString. If RetVal does not parse and is empty, the m_sError
            ' template is filled with the rule id and "subtract from". A non-empty unparsable
            ' RetVal is left as it is.
            If FormatAsSingle(RetVal, sFrameHeight) Then
                If FormatAsSingle(sTemp, sNum2) Then
                    sFrameHeight -= sNum2
                    RetVal = SingleToString(sFrameHeight)
                Else
                    RetVal = sTemp
                End If
            Else
                If (RetVal.Length = 0) Then RetVal = String.Format(m_sError, "53898", "subtract from")
            End If

            ' Logged as a standard decrease of the literal constant, not as a helper call, because
            ' the value was computed inline above.
            AddHistoryLogEntryStandardValueRule(53898, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Decreasestandard, BomHistoryTargets.StandaloneValue, ".21875")
        End If


        ' Rules 53855, 53878 and 53886 serve assemblies 80 and 125, and each replaces RetVal with
        ' Frame Height less a deduction. The deduction is 3.75 for a Welded PVC transom, 2.6875
        ' for Wood with PVC Capped Inside, and 2.25 for Wood with Wood Inside. The answer pairs
        ' differ, so at most one of them applies.
        oRule.SetMainProperties(53855, 125, 442, 0, 0, 0)
        Custom = (AssemblyID = 80) ' 125
        If Custom Then
            Custom = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Welded PVC")
        End If
        If (Not Custom) Then
            Custom = (AssemblyID = 125) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Welded PVC")
        End If
        If Custom Then
            sTemp = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "3.75")
            RetVal = sTemp

            AddHistoryLogEntryVirtualFunctionRule(53855, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandaloneValue, BomHistoryTargets.StandaloneValue, "Decrease Dimension Value (Window)", "Frame Height", "3.75")
        End If
        'Winline Frame Jamb 871, Transom 874, Sill 877
        'New Winline Multi-Frame Jamb 38.9375-1384.9375, Sill 38.125-1383.125, Transom 36.9375-1381.9375
        oRule.SetMainProperties(53878, 0, 442, 0, 0, 0)
        ' Custom ends True only when the assembly, the transom answer and the interior answer all
        ' match. The 125 fallback repeats the same two lookups because the 80 test failed.
        Custom = (AssemblyID = 80) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood") ' WY52
        Custom = Custom AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV3_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside")
        If (Not Custom) Then
            Custom = (AssemblyID = 125) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood") ' WY52
            Custom = Custom AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV3_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside")
        End If
        If Custom Then
            sTemp = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "2.6875")
            RetVal = sTemp
            AddHistoryLogEntryVirtualFunctionRule(53878, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandaloneValue, BomHistoryTargets.StandaloneValue, "Decrease Dimension Value (Window)", "Frame Height", "2.6875")
        End If
        ' Winline Flush Horizontal Mull Transom 885, And Mullion 891
        oRule.SetMainProperties(53886, 0, 442, 0, 0, 0)
        Custom = (AssemblyID = 80) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood") ' WY52
        Custom = Custom AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV3_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "Wood Inside")
        If (Not Custom) Then
            Custom = (AssemblyID = 125) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood")
            Custom = Custom AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionnaireVariable, WNAIV.QV3_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "Wood Inside")
        End If
        If Custom Then
            ' For example, a Frame Height of 48 gives 45.75.
            sTemp = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "2.25")
            RetVal = sTemp
            AddHistoryLogEntryVirtualFunctionRule(53886, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandaloneValue, BomHistoryTargets.StandaloneValue, "Decrease Dimension Value (Window)", "Frame Height", "2.25")
        End If
        'End Case 442
        Return RetVal
    End Function
       ''' <summary>
       ''' Case 702 always starts from Panel Height, then shifts it by the cached AcI674Cas
       ''' condition: it subtracts 0.4375 when the condition is false and adds 0.8125 when it is
       ''' true. It then adds 0.4375 more for an Outswing swing orientation. With a panel of 30,
       ''' condition false and Outswing gives 30 - 0.4375 + 0.4375 = 30; condition true and not
       ''' Outswing gives 30.8125.
       ''' </summary>
       Private Function GetWindowInstructionValue_Case702(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sFrameHeight As Single, sNum2 As Single 'used to temp store numeric values
        Dim gaGrilleApp As AGrilleApp
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim theSourceWindow As AWindow
        Dim theSourceWrapping As MIREVELWrapping
        Dim RetVal As String = String.Empty
        theSourceWindow = SourceWindow
        theSourceWrapping = Nothing
        gaGrilleApp = Nothing
        theSourceWrapping = theSourceWindow.ParentWrapping
        gaGrilleApp = theSourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = theSourceWindow
        oRule.Wrapping = theSourceWrapping
        oRule.GrilleApp = gaGrilleApp
        Dim sTemp As String = String.Empty
        sFrameHeight = 0.0
        sNum2 = 0.0
        Dim bCustomFn As Boolean
        Dim theWindowInfo As WindowInfo_WNAIV702
        theWindowInfo = New WindowInfo_WNAIV702(theSourceWindow)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ''Start Case 702
        bCustomFn = True
        ' This block always runs, so RetVal is never empty before the adjustments unless the
        ' helper returns empty. oRule gets no main properties until rule 61357.
        If bCustomFn Then
            sTemp = GetWindowDimensionValue(oAttributes, "Panel Height")
            RetVal = sTemp
            AddHistoryLogEntryVirtualFunctionRule(61356, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandaloneValue, BomHistoryTargets.StandaloneValue, "Get Dimension Value (Window)", "Panel Height")
        End If
        ' New Winline Flush Mull Transom
        If theWindowInfo.CFNotSet_AcI674Cas Then
            ' The condition is evaluated at most once per WindowInfo: the NotSet flag is cleared
            ' after the first call and both following blocks read the stored result, so exactly
            ' one of the subtract and add steps runs.
            theWindowInfo.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
            theWindowInfo.CFNotSet_AcI674Cas = False
        End If
        bCustomFn = Not theWindowInfo.CF_AcI674Cas
        If bCustomFn Then
            sTemp = "0.4375"

            ' Same parse-and-subtract pattern as in case 442, with 74027 as the id in the error
            ' text.
            If FormatAsSingle(RetVal, sFrameHeight) Then
                If FormatAsSingle(sTemp, sNum2) Then
                    sFrameHeight -= sNum2
                    RetVal = SingleToString(sFrameHeight)
                Else
                    RetVal = sTemp
                End If
            Else
                If (RetVal.Length = 0) Then RetVal = String.Format(m_sError, "74027", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(74027, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Decreasestandard, BomHistoryTargets.StandaloneValue, "0.4375")
        End If

        ' The flag was already cleared by the check above, so this reads the stored result without
        ' calling CustomCondition again.
        If theWindowInfo.CFNotSet_AcI674Cas Then
            theWindowInfo.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
            theWindowInfo.CFNotSet_AcI674Cas = False
        End If
        bCustomFn = theWindowInfo.CF_AcI674Cas
        If bCustomFn Then
            sTemp = "0.8125"

            ' Adds instead of subtracting: 29.5625 + 0.8125 gives 30.375; failures use "add to" in
            ' the error text.
            If FormatAsSingle(RetVal, sFrameHeight) Then
                If FormatAsSingle(sTemp, sNum2) Then
                    sFrameHeight += sNum2
                    RetVal = SingleToString(sFrameHeight)
                Else
                    RetVal = sTemp
                End If
            Else
                If (RetVal.Length = 0) Then RetVal = String.Format(m_sError, "74025", "add to")
            End If

            AddHistoryLogEntryStandardValueRule(74025, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Addstandard, BomHistoryTargets.StandaloneValue, "0.8125")
        End If

        'Cut List 914 Winline Aluminum Uline, Mullion Horizontal (Mulling)
        'Winline Flush Horizontal Mullion Default Width is Other Wind Frame Width - WINONLY-1102
        oRule.SetMainProperties(61357, 0, 702, 0, 0, 0)
        ' The comparison is against the exact string "Outswing"; any other answer, empty included,
        ' skips the extra 0.4375.
        bCustomFn = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionnaireVariable, theWindowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing"  ' WINONLY-718 If and Then conditions
        If bCustomFn Then
            sTemp = "0.4375"

            If FormatAsSingle(RetVal, sFrameHeight) Then
                If FormatAsSingle(sTemp, sNum2) Then
                    sFrameHeight += sNum2
                    RetVal = SingleToString(sFrameHeight)
                Else
                    RetVal = sTemp
                End If
            Else
                If (RetVal.Length = 0) Then RetVal = String.Format(m_sError, "61357", "add to")
            End If

            AddHistoryLogEntryStandardValueRule(61357, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Addstandard, BomHistoryTargets.StandaloneValue, "0.4375")
        End If
        '
        'End Case 702
        Return RetVal
    End Function

    ''' <summary>
    ''' Case 717 splits on the Mulling Construction Method answer. The two tests are complements of
    ''' the same exact string, so one of the two helper chains supplies the value, and each is
    ''' logged under its own rule id set just before the lookup.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case717(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim gaGrilleApp As AGrilleApp
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim theSourceWindow As AWindow
        Dim theSourceWrapping As MIREVELWrapping
        Dim RetVal As String = String.Empty
        theSourceWindow = SourceWindow
        theSourceWrapping = Nothing
        gaGrilleApp = Nothing
        theSourceWrapping = theSourceWindow.ParentWrapping
        gaGrilleApp = theSourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = theSourceWindow
        oRule.Wrapping = theSourceWrapping
        oRule.GrilleApp = gaGrilleApp
        Dim bCustomFn As Boolean
        Dim theWindowInfo As WindowInfo_WNAIV717
        theWindowInfo = New WindowInfo_WNAIV717(theSourceWindow)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        '
        ' Use Case 717 for Winline Panorama - Begin
        oRule.SetMainProperties(62827, 0, 0, 0, 0, 0)
        ' RetVal is still empty here; the helper receives it as rc and its return value replaces
        ' RetVal.
        bCustomFn = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.QuestionnaireVariable, theWindowInfo.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.UnitType, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
        If bCustomFn Then
            RetVal = GetWindowInstructionValue_Case717_R62827(AssemblyID, InstructionID, RetVal, oRule, theWindowInfo, oAttributes)
        End If
        '
        ' Use Case 717 for Winline Panorama - Begin
        oRule.SetMainProperties(62829, 0, 0, 0, 0, 0)
        bCustomFn = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.QuestionnaireVariable, theWindowInfo.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.UnitType, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
        If bCustomFn Then
            RetVal = GetWindowInstructionValue_Case717_R62829(AssemblyID, InstructionID, RetVal, oRule, theWindowInfo, oAttributes)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Dispatches on the sidelite conditions with three outcomes. A left sidelite, with or without
    ''' a right one, goes to R62830. A right sidelite alone goes to R62836. No sidelite yields the
    ''' literal "F". The left side wins when both exist because the right-side branch requires no
    ''' left sidelite.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case717_R62827(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim temp As String = String.Empty
        '56 WI Mullion Horizontal (Inside)
        '56 WI Mullion Horizontal (Outside)
        If winProps.CFNotSet_HasLeftSidelite Then
            ' Each condition is evaluated once and cached on winProps with its NotSet flag
            ' cleared, so the repeated guards below only read the stored results.
            winProps.CF_HasLeftSidelite = CustomCondition("HasLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasLeftSidelite = False
        End If
        If winProps.CF_HasLeftSidelite Then

            rc = GetWindowInstructionValue_Case717_R62830(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If
        '
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite Then
            ' The first block already cleared this flag, so only the cached left-sidelite result
            ' is read here.
            If winProps.CFNotSet_HasLeftSidelite Then
                winProps.CF_HasLeftSidelite = CustomCondition("HasLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasLeftSidelite = False
            End If
            If Not winProps.CF_HasLeftSidelite Then

                rc = GetWindowInstructionValue_Case717_R62836(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

            End If
        End If
        '
        If winProps.CFNotSet_HasLeftSidelite Then
            winProps.CF_HasLeftSidelite = CustomCondition("HasLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasLeftSidelite = False
        End If
        If Not winProps.CF_HasLeftSidelite Then
            If winProps.CFNotSet_HasRightSidelite Then
                winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasRightSidelite = False
            End If
            If Not winProps.CF_HasRightSidelite Then
                '57 WI Mullion Horizontal (Outside)
                'Winline Panorama pulls back the width for the Horizontal Mullion when there is no sidelite (UO-3627)
                '60 WI Mullion Horizontal (Inside)
                temp = "F"
                ' No SetMainProperties call precedes this step; rule id 62841 appears only in the
                ' history entry, and "F" replaces whatever rc held.
                rc = temp

                AddHistoryLogEntryStandardValueRule(62841, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandaloneValue, BomHistoryTargets.StandaloneValue, "F")

            End If
        End If
        '
        Return rc

    End Function
    ''' <summary>
    ''' Handles the left-sidelite case: one of two helpers is chosen by the Direct Set Sidelite
    ''' Options answer, and rc is threaded through and returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case717_R62830(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        '56 WI Mullion Horizontal (Inside)
        oRule.SetMainProperties(62831, 0, 0, 0, 0, 0)
        ' OrElse stops at the first matching answer, so up to five lookups are made. The answers
        ' are compared exactly against the five listed strings.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionnaireVariable, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "1/2 Lite") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionnaireVariable, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "3/4 Lite") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionnaireVariable, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "53") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionnaireVariable, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "64") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionnaireVariable, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "Other")) Then
            'Winline Flush Horizontal Mullion Default Width is Other Wind Sidelite Width - WINONLY-846
            rc = GetWindowInstructionValue_Case717_R62831(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)


        End If
        '57 WI Mullion Horizontal (Outside)
        oRule.SetMainProperties(62833, 0, 0, 0, 0, 0)
        ' The same five-way test negated under rule 62833. As long as the answer reads the same
        ' under both rule settings, exactly one of R62831 and R62833 runs.
        If Not ((CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionnaireVariable, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "1/2 Lite") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionnaireVariable, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "3/4 Lite") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionnaireVariable, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "53") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionnaireVariable, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "64") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionnaireVariable, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "Other")) Then
            rc = GetWindowInstructionValue_Case717_R62833(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc

    End Function

End Class
