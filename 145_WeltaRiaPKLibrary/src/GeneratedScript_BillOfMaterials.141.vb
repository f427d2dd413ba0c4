' Computes answer values for several window instructions on a bill of materials, one private
' function per instruction. Each function binds a BOMRule to the window, its parent wrapping and
' its grille app, then tests its rules in a fixed order. Each rule that matches overwrites the
' running result rc, so the last matching rule decides the value. Each rule that fires also writes
' a history entry carrying its rule number, so the instruction number given to SetMainProperties
' and the rule number in the log call must be changed together.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Unlike the other functions here, this one takes the caller's current rc as a starting value
    ''' and returns it unchanged when no rule matches. oRule and winProps are supplied by the
    ''' caller, so SetMainProperties and SetLookupProperties change the caller's rule object. Rules
    ''' run base color, then aluminum exterior lookup, then paint lookups, then wood brickmould. For
    ''' example, base color "White #141" with paint "Exterior" first gives "W141" and then the paint
    ''' lookup result, and a wood brickmould answer would then replace both with "PR".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case262_R69323(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV262) As String
        '//----------------------------------------------------------------------------------
        '// wrapping Answer for CAT Instruction - 262.
        '//
        '// Get Actual Frame Exterior Color Finish Based on the Answer of Base Color
        '//
        '// LookupCode:   Color Code
        '//----------------------------------------------------------------------------------
        Dim sValue As String = String.Empty
        ' Holds the answer text passed into LookupAttribute. It is reused by every lookup rule
        ' below, so each rule must assign it before its own lookup.
        Dim sLookupRetValue As String = ""

        'Rule 69321

        Dim bCondition_QV15_BaseColor_BaseColorAnswer As Boolean
        ' SetMainProperties is called before each CSRuleVariableValue so the variable is read
        ' under the right rule number; evaluating without it would attribute the read to the
        ' previous rule.
        oRule.SetMainProperties(69321, 0, 262, 0, 0, 0)
        ' Matching is exact string equality on the answer text, so any change in spelling or
        ' spacing of the option makes the rule silently stop matching.
        bCondition_QV15_BaseColor_BaseColorAnswer = (CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV15_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137")

        If bCondition_QV15_BaseColor_BaseColorAnswer Then
            sValue = "W137"

            ' Because rc is ByVal, assigning it here only changes the local copy that is returned
            ' at the end.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69321, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "W137")
        End If

        'Rule 69320
        oRule.SetMainProperties(69320, 0, 262, 0, 0, 0)
        bCondition_QV15_BaseColor_BaseColorAnswer = (CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV15_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141")

        If bCondition_QV15_BaseColor_BaseColorAnswer Then
            sValue = "W141"

            rc = sValue
            AddHistoryLogEntryStandardValueRule(69320, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "W141")
        End If

        'Rule 72363
        Dim bCondition_Case72363 As Boolean
        oRule.SetMainProperties(72363, 0, 262, 0, 0, 0)

        ' OrElse short-circuits, so the answer is only read when the series matches; a series
        ' other than 19 skips the read and leaves the flag False for the next series test.
        If winProps.iSeriesID <> 19 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV16_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Unanswered" Then
            bCondition_Case72363 = False
        Else
            bCondition_Case72363 = True
        End If

        'Check for other window types...
        If Not bCondition_Case72363 Then
            ' Each further series test runs only while no earlier series has matched, so together
            ' the tests accept series 19, 1, 18 or 24, with the answer anything other than
            ' "Unanswered".
            If winProps.iSeriesID <> 1 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV16_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Unanswered" Then
                bCondition_Case72363 = False
            Else
                bCondition_Case72363 = True
            End If
        End If

        'Check for other window types...
        If Not bCondition_Case72363 Then
            If winProps.iSeriesID <> 18 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV16_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Unanswered" Then
                bCondition_Case72363 = False
            Else
                bCondition_Case72363 = True
            End If
        End If


        If Not bCondition_Case72363 Then
            If winProps.iSeriesID <> 24 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV16_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Unanswered" Then
                bCondition_Case72363 = False
            Else
                bCondition_Case72363 = True
            End If
        End If

        ' A single SetMainProperties call for 72363 covers all four series tests above, so all of
        ' them are attributed to that rule.
        If bCondition_Case72363 Then

            ' The second number, 534, is the same code passed as the last argument of
            ' LookupAttribute below; the two must be kept in step.
            oRule.SetLookupProperties(437, 534,
                       "Frame Aluminum Exterior Color Code")

            ' Read again with RuleSections.Lookup rather than None, so the same answer is taken in
            ' its lookup role before being translated.
            sLookupRetValue = CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV16_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Lookup, "Base Color", "Exterior Aluminum Base Color"))
            ' DirectCast throws InvalidCastException if this instance is not a VSAPKLibrary. The
            ' lookup result replaces rc whatever it holds, including an empty string.
            sValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sLookupRetValue, String.Empty, String.Empty, "534")

            rc = sValue
            AddHistoryLogEntryLookupTableRule(72363, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "Frame Aluminum Exterior Color Code")
        End If

        'Rule 69327
        Dim bCondition_QV8_ColorFinish_ExteriorColorAnswer As Boolean
        Dim bCondition_Case69327 As Boolean
        oRule.SetMainProperties(69327, 0, 262, 0, 0, 0)
        ' The flag name mentions the exterior color answer, but the test reads the paint answer;
        ' the exterior color answer is only read in the lookup below.
        bCondition_QV8_ColorFinish_ExteriorColorAnswer = (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior")
        bCondition_Case69327 = bCondition_QV8_ColorFinish_ExteriorColorAnswer
        ' The rule fires for either the "Exterior" or the "Yes (Exterior and Interior Different)"
        ' paint answer. Both cases translate the exterior color through lookup code 166.
        bCondition_Case69327 = bCondition_Case69327 OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")


        If bCondition_Case69327 Then
            oRule.SetLookupProperties(141, 166,
                       "Paint Exterior Color")

            sLookupRetValue = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Exterior Color"))
            sValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sLookupRetValue, String.Empty, String.Empty, "166")

            rc = sValue
            AddHistoryLogEntryLookupTableRule(69327, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "Paint Exterior Color")
        End If

        'Rule 69328
        Dim bCondition_Case69328 As Boolean
        oRule.SetMainProperties(69328, 0, 262, 0, 0, 0)
        ' "Yes (Exterior and Interior Same)" uses the single paint color answer and lookup code 88
        ' instead. It cannot match together with rule 69327, since both test the same paint answer
        ' against different strings.
        bCondition_Case69328 = (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")

        If bCondition_Case69328 Then
            oRule.SetLookupProperties(68, 88,
                       "Paint Color")

            sLookupRetValue = CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Lookup, "Color / Finish", "Paint Color"))
            sValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sLookupRetValue, String.Empty, String.Empty, "88")

            rc = sValue
            AddHistoryLogEntryLookupTableRule(69328, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "Paint Color")
        End If

        'Rule 69329
        Dim bCondition_Case69329 As Boolean
        oRule.SetMainProperties(69329, 0, 262, 0, 0, 0)
        ' The three brickmould strings contain doubled quotes, which VB reads as one literal inch
        ' mark in the compared text.
        bCondition_Case69329 = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV13_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, 1 1/2""")
        bCondition_Case69329 = bCondition_Case69329 OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV13_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, Ext Sill 1 1/4""")
        bCondition_Case69329 = bCondition_Case69329 OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV13_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "2"" Wood Brickmould")
        ' Evaluated last, so a wood brickmould answer gives "PR" even when a color or lookup rule
        ' already set rc.
        If bCondition_Case69329 Then
            sValue = "PR"

            rc = sValue
            AddHistoryLogEntryStandardValueRule(69329, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "PR")
        End If


        ' Returns the caller's value, or the last matching rule's value.
        Return rc
    End Function

    ''' <summary>
    ''' Chooses a sill angle. Rules 28277 and 28278 test two answers of the same question, so at
    ''' most one of them matches; the handicapped sill type and then a sliding base type can each
    ''' override the earlier result. If none match, the result is String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case479(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        ' Reading ParentWrapping and Grilleapp dereferences SourceWindow, so a Nothing window
        ' fails here with NullReferenceException.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        'Create the InstructionInfo Object
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        'declare general variables
        Dim sValue As String = String.Empty
        Dim bCondition_Case479 As Boolean

        'Create the winProps Object (new structure for multi-select values)
        Dim winProps As New WindowInfo_WNAIV479(oWindow)

        '/--------------------------------------------------------------------------------
        '// Get Sill Angle Based on the answer of base (Rules 28277, 28278, 60099)
        '//
        '// Note: Uses "Instruction_ID 479". This determines which Instruction to use when
        '// creating the key for the "Answer History" engraving logic.
        '//
        '//-------------------------------------------------------------------------------


        'Rules 28277, 28278, 60099

        'Rule 28277
        oRule.SetMainProperties(28277, 0, 479, 0, 0, 0)
        ' The flag is reused later for rule 69331, so its value here only matters for the rule
        ' 28277 block.
        bCondition_Case479 = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillExtendedtositbrickmouldAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_SillExtendedtositbrickmouldAnswer, RuleSections.None, "Frame", "Sill Extended to sit brickmould")) = "Sill extended to sit brickmould")

        If bCondition_Case479 Then
            sValue = "6 deg."

            rc = sValue
            AddHistoryLogEntryStandardValueRule(28277, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "6 deg.")
        End If

        'Rule 28278
        Dim bCondition_Case28278 As Boolean
        oRule.SetMainProperties(28278, 0, 479, 0, 0, 0)
        ' "Brickmould flush with the ground" gives "90 deg", the same text that rule 60099
        ' produces.
        bCondition_Case28278 = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillExtendedtositbrickmouldAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_SillExtendedtositbrickmouldAnswer, RuleSections.None, "Frame", "Sill Extended to sit brickmould")) = "Brickmould flush with the ground")

        If bCondition_Case28278 Then
            sValue = "90 deg"

            rc = sValue
            AddHistoryLogEntryStandardValueRule(28278, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "90 deg")
        End If

        'Rule 60099
        Dim bCondition_Case60099 As Boolean
        oRule.SetMainProperties(60099, 0, 479, 0, 0, 0)
        ' Tests a different question, so it can override the 6 degree result of rule 28277; for
        ' example, an extended sill with a "Handicapped" sill type ends at "90 deg".
        bCondition_Case60099 = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Handicapped")

        If bCondition_Case60099 Then
            sValue = "90 deg"

            rc = sValue
            AddHistoryLogEntryStandardValueRule(60099, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "90 deg")
        End If

        'Rule 69331

        bCondition_Case479 = (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)

        ' The condition above tests sBasePType directly rather than through CSRuleVariableValue,
        ' with no SetMainProperties call for 69331. It is a case-insensitive substring test, so
        ' "Horizontal Sliding" matches, while Nothing or an empty string gives False.
        If bCondition_Case479 Then
            sValue = "8 deg"

            rc = sValue
            AddHistoryLogEntryStandardValueRule(69331, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "8 deg")
        End If

        ' Rule 69331 is last, so a sliding base type always ends at "8 deg" whatever the sill
        ' answers were.
        Return rc
    End Function

    ''' <summary>
    ''' Produces a brickmould height. It starts from the cut height question and, for nail-fin-only
    ''' windows, replaces that with the overall frame height less 0.0625.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case476(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        'Create the InstructionInfo Object
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        'declare general variables
        Dim sValue As String = String.Empty
        Dim fMainValue As Single = 0
        Dim fSubtractValue As Single = 0
        Dim bCondition_Case79836 As Boolean

        'Create the BOMLookupRoutineAttributes Object
        Dim sTempRetValue As String = String.Empty
        Dim oLookupAttributes As BOMLookupRoutineAttributes = Nothing

        'Create the winProps Object (new structure for multi-select values)
        Dim winProps As New WindowInfo_WNAIV476(oWindow)

        'Rules 79836, 79837

        'Rule 79836
        oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim strBrickmouldHeight As String
        ' The condition is a constant True, so the cut height is always the starting value. It is
        ' logged under rule 65842, not 79836.
        bCondition_Case79836 = True
        If bCondition_Case79836 Then
            ' The value is returned as text, and rc may hold any string the helper returns,
            ' including an empty one.
            sTempRetValue = GetWindowQuestionCurrentFloatValue(oLookupAttributes, "Frame", "Brickmould Height (Cut)")

            strBrickmouldHeight = sTempRetValue

            rc = strBrickmouldHeight
            AddHistoryLogEntryVirtualFunctionRule(65842, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "Get Question Float Value (Window)", "Frame", "Brickmould Height (Cut)")
        End If

        ' Rule 79836 and the nested 79837 block both depend on this answer; any other answer keeps
        ' the cut height from the block above.
        oRule.SetMainProperties(79836, 0, 476, 0, 0, 0)
        bCondition_Case79836 = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only")

        If bCondition_Case79836 Then
            ' Takes the height from the windowset rather than the single window.
            sTempRetValue = GetWindowsetDimensionValue(oLookupAttributes, "Overall Frame Height")

            sValue = sTempRetValue

            rc = sValue
            AddHistoryLogEntryVirtualFunctionRule(79836, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "Get Dimension Value (Windowset)", "Overall Frame Height")

            'Rule 79837
            oRule.SetMainProperties(79837, 0, 476, 0, 0, 0)
            ' Rule 79837 sits inside the 79836 block, so the subtraction applies only to the frame
            ' height, never to the cut height.
            sTempRetValue = ""
            sValue = "0.0625"
            ' Worked case: an overall frame height of "48" parses to 48, minus 0.0625 gives
            ' 47.9375, which SingleToString turns back into rc.
            If FormatAsSingle(rc, fMainValue) Then
                If FormatAsSingle(sValue, fSubtractValue) Then
                    fMainValue = fMainValue - fSubtractValue
                    rc = SingleToString(fMainValue)
                Else
                    ' If the constant does not parse, rc becomes the constant text itself and the
                    ' height is dropped.
                    rc = sValue
                End If
            Else
                ' A height that is empty becomes the m_sError message built from "79837" and
                ' "subtract from". A height that is non-empty but does not parse is left
                ' unchanged.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "79837", "subtract from")
                End If
            End If

            ' Logged with the Subtract action and the constant, so the history records the
            ' adjustment rather than the final value.
            AddHistoryLogEntryStandardValueRule(79837, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.BOMCustAnswer, "0.0625")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Always returns "BM. PREP" under rule 56280; oRule is set up but not read.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case663(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        'Create the InstructionInfo Object
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        'declare general variables
        Dim sValue As String = String.Empty
        Dim bCondition_Case663 As Boolean

        'Rule 56280
        bCondition_Case663 = True
        ' The condition is a constant True, so this block runs on every call.
        If bCondition_Case663 Then
            sValue = "BM. PREP"

            rc = sValue
            AddHistoryLogEntryStandardValueRule(56280, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "BM. PREP")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Returns the toplite shape from a custom routine, or "Rectangle" when the custom test says no
    ''' toplite is present.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case687(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        'Create the InstructionInfo Object
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        'declare general variables
        Dim sValue As String = String.Empty
        Dim bCondition_Case687 As Boolean

        'Create the BOMLookupRoutineAttributes Object
        Dim sTempRetValue As String = String.Empty
        Dim oLookupAttributes As BOMLookupRoutineAttributes = Nothing

        'Create the winProps Object (new structure for multi-select values)
        Dim winProps As New WindowInfo_WNAIV687(oWindow)

        '/----------------------------------------------------------------------------------
        '// MER- wrapping Answer for CAT Instruction - 687
        '//
        '// Get toplite shape based on window addressability
        '//
        '// LookupCode:   Shape Code
        '//----------------------------------------------------------------------------------

        '  Rule 59269 - Custom
        Dim bCondition_CF_IsToplitePresent As Boolean

        ' One attribute object feeds both the shape routine and the presence test.
        oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        bCondition_Case687 = True
        If bCondition_Case687 Then
            ' Runs unconditionally, so its result is always computed and logged even when the
            ' block below replaces it with "Rectangle".
            sTempRetValue = CustomBOMValue("GetTopliteShape", New CustomBOMValueParam(oLookupAttributes))
            sValue = sTempRetValue

            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(59269, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "GetTopliteShape")
        End If

        ' The presence test is cached on winProps. CFNotSet_IsToplitePresent is cleared after the
        ' first evaluation, so later reads through the same winProps reuse CF_IsToplitePresent
        ' without calling CustomCondition again.
        If winProps.CFNotSet_IsToplitePresent Then
            bCondition_CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomBOMValueConditionParam(oLookupAttributes))
            winProps.CF_IsToplitePresent = bCondition_CF_IsToplitePresent
            winProps.CFNotSet_IsToplitePresent = False
        End If
        ' If no toplite is present, this overrides the custom shape result.
        bCondition_Case687 = Not winProps.CF_IsToplitePresent

        If bCondition_Case687 Then
            sValue = "Rectangle"

            rc = sValue
            ' Transcription target set to "Set" to generate TD in all cases
            AddHistoryLogEntryStandardValueRule(59282, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "Rectangle")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Returns "STANDARD" by default, or "CUSTOM" when the brickmould size answer is "Custom
    ''' Brickmould Size".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1000(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        'Create the InstructionInfo Object
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        'declare general variables
        Dim sValue As String = String.Empty
        Dim bCondition_Case1000 As Boolean

        'Create the winProps Object (new structure for multi-select values)
        Dim winProps As New WindowInfo_WNAIV1000(oWindow)

        'Rule 76000
        bCondition_Case1000 = True
        ' The constant True makes "STANDARD" the fallback that rule 76001 may overwrite.
        If bCondition_Case1000 Then
            sValue = "STANDARD"

            rc = sValue
            AddHistoryLogEntryStandardValueRule(76000, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "STANDARD")
        End If

        'Rule 76001
        oRule.SetMainProperties(76001, 0, 1000, 0, 0, 0)
        ' This is the only rule that reads an answer, so any other answer, including an unanswered
        ' one, keeps "STANDARD".
        bCondition_Case1000 = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldSizeAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_BrickmouldSizeAnswer, RuleSections.None, "Frame", "Brickmould Size")) = "Custom Brickmould Size")

        If bCondition_Case1000 Then
            sValue = "CUSTOM"

            rc = sValue
            AddHistoryLogEntryStandardValueRule(76001, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "CUSTOM")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' The width counterpart of the height function above. It starts from the cut width question
    ''' and, for nail-fin-only windows, uses the windowset overall frame width, with no 0.0625
    ''' subtraction.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case475(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        'Create the InstructionInfo Object
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        'declare general variables
        Dim sValue As String = String.Empty
        Dim bCondition_Case475 As Boolean

        'Create the BOMLookupRoutineAttributes Object
        Dim sTempRetValue As String = String.Empty
        Dim oLookupAttributes As BOMLookupRoutineAttributes = Nothing

        'Create the winProps Object (new structure for multi-select values)
        Dim winProps As New WindowInfo_WNAIV475(oWindow)
        oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Rules 59330

        'Rule 59330
        Dim bCondition_Case59330 As Boolean
        Dim strBrickmouldWidth As String
        ' The cut width is always taken first and logged under rule 28217, not 59330.
        bCondition_Case59330 = True
        If bCondition_Case59330 Then
            sTempRetValue = GetWindowQuestionCurrentFloatValue(oLookupAttributes, "Frame", "Brickmould Width (Cut)")

            strBrickmouldWidth = sTempRetValue

            rc = strBrickmouldWidth
            AddHistoryLogEntryVirtualFunctionRule(28217, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "Get Question Float Value (Window)", "Frame", "Brickmould Width (Cut)")
        End If

        ' The rule is tested after the unconditional block, so a match replaces the cut width.
        oRule.SetMainProperties(59330, 0, 475, 0, 0, 0)
        bCondition_Case59330 = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only")

        If bCondition_Case59330 Then
            ' Replaces the cut width outright; a windowset value that is empty also reaches rc.
            sTempRetValue = GetWindowsetDimensionValue(oLookupAttributes, "Overall Frame Width")

            sValue = sTempRetValue

            rc = sValue
            AddHistoryLogEntryVirtualFunctionRule(59330, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "Get Dimension Value (Windowset)", "Overall Frame Width")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Always returns the window's "Call Height" dimension, logged under rule 61288.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case700(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        'Create the InstructionInfo Object
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        'declare general variables
        Dim sValue As String = String.Empty
        Dim bCondition_Case700 As Boolean

        'Create the BOMLookupRoutineAttributes Object
        Dim sTempRetValue As String = String.Empty
        Dim oLookupAttributes As BOMLookupRoutineAttributes = Nothing
        oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Rule 61288
        bCondition_Case700 = True
        If bCondition_Case700 Then
            ' Reads the single window's dimension, not the windowset's, unlike the frame size
            ' rules above.
            sTempRetValue = GetWindowDimensionValue(oLookupAttributes, "Call Height")
            sValue = sTempRetValue

            rc = sValue
            AddHistoryLogEntryVirtualFunctionRule(61288, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOMCustAnswer, "Get Dimension Value (Window)", "Call Height")
        End If


        Return rc
    End Function
End Class
