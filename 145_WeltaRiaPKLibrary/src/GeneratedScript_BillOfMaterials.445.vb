' Builds bill-of-materials part-number strings for window parts 283, 205, 317 and 288 by testing a
' window's question answers and custom conditions, then joining fixed text fragments and looked-up
' codes. The part functions that take an AWindow put it, its parent wrapping and its grille app
' into a BOMRule and wrap it in a part-specific window-info object. They then either return a
' value directly or pass the running string through rule helpers, each of which takes the string
' and returns it. Before each rule's test, SetMainProperties stamps the BOMRule with that rule's
' ID. Every appended fragment is logged with the rule ID and the string built so far, and custom
' condition results are cached on the window-info object behind a CFNotSet flag so repeated checks
' reuse the first result.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds the frame part number for part 283 from wood jamb settings. With a jamb width of 5
    ''' 3/8" it gives "A___WDJT-5.5". For a SYTETEC group client with an All PVC Sill it gives
    ''' "A___WDJT-5.5-CEDAR". If no width rule matches, the result keeps its trailing dash:
    ''' "A___WDJT-".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case283_R88448 _
(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC283, _
ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Handles Rule ID 88448 
        'Window Part ID: 283
        'Category ID: 2 - FRAME
        'Group ID: 9 - Grille Retainers
        'Sort Order: 3090
        'Possible Sort Order Conflict with Part ID(s): 284

        'Logic to build parts for wood 3 piece jambs

        Dim strColor As String = String.Empty
        Dim bCondition As Boolean

        'IF
        bCondition = True
        'THEN
        If bCondition Then
            ' The base prefix replaces whatever rc held on entry, so the incoming value never
            ' reaches the result; the width and sill fragments below are all appended to this
            ' prefix.
            strColor = "A___WDJT-"
            rc = strColor
            ' The log entry records the running part number after each fragment, so the history
            ' shows the string growing step by step; every append below follows the same pattern.
            AddHistoryLogEntryStandardValueRule(88447, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Rule, BOMHistoryTargets.BOMPart, "A___WDJT-")
        End If

        ' The BOMRule is restamped with the next rule ID before its question is read, so the
        ' CSRuleVariableValue call for the 5 3/8" test is tied to rule 88449 rather than to the
        ' previous rule.
        oRule.SetMainProperties(88449, 0, 0, 283, 0, 0)

        'IF
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "5 3/8"""
        'THEN
        If bCondition Then
            ' The width tests are separate If blocks, not ElseIf, but for one set of jamb answers
            ' they compare against different strings, so at most one width fragment is appended;
            ' e.g. a Jamb Width of 6 5/8" gives "A___WDJT-6.625".
            strColor = "5.5"
            rc = rc & strColor
            AddHistoryLogEntryStandardValueRule(88449, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "5.5")
        End If


        oRule.SetMainProperties(88450, 0, 0, 283, 0, 0)

        'IF
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8"""
        'THEN
        If bCondition Then
            strColor = "6.625"
            rc = rc & strColor
            AddHistoryLogEntryStandardValueRule(88450, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "6.625")
        End If


        ' Three alternatives map to "7.25": the standard 7 1/4" width, Other with an 8 1/4"
        ' extension, or Other with a Custom extension whose overall width exceeds 9.75. AndAlso
        ' and OrElse short-circuit, so CDbl only runs when Jamb Width is Other and the extension
        ' is Custom. A custom width of 10 gives "A___WDJT-7.25"; exactly 9.75 fails the strict
        ' comparison, and no other width rule accepts a Custom extension, so no width fragment is
        ' added.
        oRule.SetMainProperties(89082, 0, 0, 283, 0, 0)

        'IF
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)") OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso _
        CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, CStr(winProps.QV6_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) > 9.75)
        'THEN
        If bCondition Then
            strColor = "7.25"
            rc = rc & strColor
            AddHistoryLogEntryStandardValueRule(89082, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "7.25")
        End If


        ' Unlike the 5 3/8" and 6 5/8" tests, this rule and the next require Jamb Width to be
        ' Other together with a specific extension answer; the extension answer alone does not
        ' match.
        oRule.SetMainProperties(89083, 0, 0, 283, 0, 0)

        'IF
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)"
        'THEN
        If bCondition Then
            strColor = "9.25"
            rc = rc & strColor
            AddHistoryLogEntryStandardValueRule(89083, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "9.25")
        End If

        oRule.SetMainProperties(89084, 0, 0, 283, 0, 0)

        'IF
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)"
        'THEN
        If bCondition Then
            strColor = "9.75"
            rc = rc & strColor
            AddHistoryLogEntryStandardValueRule(89084, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "9.75")
        End If

        ' The SYTETEC group check runs through CustomCondition only while the flag shows it unset;
        ' clearing the flag afterwards makes later reads of winProps use the stored result instead
        ' of evaluating again.
        If winProps.CFNotSet_IsGroupClientSYTETEC = True Then
            winProps.CF_IsGroupClientSYTETEC = Me.CustomCondition("IsGroupClientSYTETEC", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsGroupClientSYTETEC = False
        End If
        bCondition = winProps.CF_IsGroupClientSYTETEC

        If bCondition Then

            ' For SYTETEC group clients the helper may add the sill suffix to the width-built
            ' string, so the suffix always follows any width fragment, as in "A___WDJT-5.5-CEDAR".
            rc = getWindowPartIDValue_Case283_R90026(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        ' When no width rule matches and the client is not SYTETEC, the result is just the prefix
        ' with its trailing dash.
        Return rc

    End Function

    ''' <summary>
    ''' Appends "-CEDAR" only when the sill type is All PVC Sill. Otherwise it returns rc unchanged.
    ''' The caller only reaches it for SYTETEC group clients.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case283_R90026 _
(ByVal AssemblyID As Integer, _
ByVal PartID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNPC283, _
ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Hooked up to the rule: "SillTypeAnswer is All PVC Sill and if GroupClient is a member of the set { SYTETEC}"

        Dim sColor As String = String.Empty
        Dim bCondition As Boolean


        ' Rule 90031 is stamped before the sill answer is read, so this question is attributed to
        ' it.
        oRule.SetMainProperties(90031, 0, 0, 283, 0, 0)

        'IF
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "All PVC Sill"

        'THEN
        If bCondition Then

            ' The suffix carries its own leading dash because the width fragments end without one;
            ' with no width match it follows the prefix dash directly, giving "A___WDJT--CEDAR".
            sColor = "-CEDAR"
            rc = rc & sColor
            AddHistoryLogEntryStandardValueRule(90031, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "-CEDAR")

        End If

        ' Any sill answer other than All PVC Sill leaves rc exactly as the caller passed it.
        Return rc

    End Function

    ''' <summary>
    ''' Returns the plywood part number for part 205 when the assembly and frame answers match one
    ''' of four combinations, otherwise an empty string. Each later test runs only while the earlier
    ''' ones failed, which acts as an ElseIf ladder. Assemblies 79, 80 and 125 need Welded PVC
    ''' transom frame material together with a Jamb Width of Other, while assembly 124 needs only
    ''' Welded PVC. E.g. assembly 124 with Welded PVC and a 5 3/8" jamb returns "A4X8PLYWD3/4";
    ''' assembly 79 with the same answers returns "".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case205(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Handles Rule ID 82572 
        'Window Part ID: 205
        'Category ID: 2 - FRAME
        'Group ID: 5 - Screen
        'Sort Order: 5920
        'Possible Sort Order Conflict with Part ID(s): N/A

        Dim rc As String = String.Empty
        Dim oWindow As AWindow = Nothing
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrillApp As AGrilleApp = Nothing
        Dim oRule As New BOMRule
        ' The BOMRule carries the window, its parent wrapping and its grille app so the
        ' CSRuleVariableValue evaluations below have the window context; the same setup opens each
        ' part function here that takes an AWindow.
        oWindow = SourceWindow
        oWrapping = oWindow.ParentWrapping
        oGrillApp = oWindow.Grilleapp

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrillApp

        Dim sModelNumber As String = String.Empty
        Dim bCondition As Boolean

        Dim oWinInfo As New WindowInfo_WNPC205(oWindow)

        ' Only rule 82572 is stamped, so all four alternative tests are recorded against the same
        ' rule.
        oRule.SetMainProperties(82572, 0, 0, 205, 0, 0)

        'IF
        bCondition = (AssemblyID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", _
            RuleVariableTypes.Question, oWinInfo.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = _
            "Welded PVC") AndAlso _
            (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", _
            RuleVariableTypes.Question, oWinInfo.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = _
            "Other (Jamb Extension Included)")

        ' The AssemblyID comparison comes first in each test, so with short-circuiting the
        ' question answers are read only for the assembly that test is about.
        If Not bCondition Then
            bCondition = AssemblyID = 124 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", _
        RuleVariableTypes.Question, oWinInfo.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = _
        "Welded PVC"
        End If
        If Not bCondition Then
            'ELSE IF
            bCondition = (AssemblyID = 80 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", _
                RuleVariableTypes.Question, oWinInfo.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = _
                "Welded PVC") AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", _
                RuleVariableTypes.Question, oWinInfo.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = _
                "Other (Jamb Extension Included)")
        End If
        If Not bCondition Then
            'ELSE IF
            bCondition = AssemblyID = 125 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", _
                RuleVariableTypes.Question, oWinInfo.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = _
                "Welded PVC" AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", _
                RuleVariableTypes.Question, oWinInfo.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = _
                "Other (Jamb Extension Included)")
        End If
        'THEN
        If bCondition Then
            ' The same string is returned whichever alternative matched; when none did, rc keeps
            ' its String.Empty initial value.
            sModelNumber = "A4X8PLYWD3/4"
            rc = sModelNumber
            AddHistoryLogEntryStandardValueRule(82572, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Rule, BOMHistoryTargets.BOMPart, "A4X8PLYWD3/4")
        End If

        'Return String
        Return rc
    End Function

    ''' <summary>
    ''' Returns "A---MPTAA-2" for every window and assembly, because its only condition is a
    ''' constant True; the BOMRule is still given the window context, but no question is read.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case317(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Handles Rule ID 70095 
        'Window Part ID: 317 - Insect Screen Pin Tacked Retainer
        'Category ID: 2 - FRAME
        'Group ID: 5 - Screen
        'Sort Order: 6070
        'Possible Sort Order Conflict with Part ID(s): N/A
        'Spec Narrative: These are the components to build the hardware needed for the Insect Screen. These parts need to be applied to all units that come with a screen.

        Dim rc As String = String.Empty
        Dim oWindow As AWindow = Nothing
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrillApp As AGrilleApp = Nothing
        Dim oRule As New BOMRule
        oWindow = SourceWindow
        oWrapping = oWindow.ParentWrapping
        oGrillApp = oWindow.Grilleapp

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrillApp

        Dim sModelNumber As String = String.Empty
        Dim bCondition As Boolean

        'IF
        bCondition = True
        'THEN
        If bCondition Then
            sModelNumber = "A---MPTAA-2"
            rc = sModelNumber
            AddHistoryLogEntryStandardValueRule(70095, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Rule, BOMHistoryTargets.BOMPart, "A---MPTAA-2")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Chooses the track part number for part 288 by series ID, running four independent If blocks
    ''' in order, each of which may replace sModelNumber with a helper's result. The series sets are
    ''' disjoint. Series 5 and 21 are split by the custom condition AcI1038CRen: true sends them to
    ''' R62307 and false to R62308, while series 4 and 22 reach R62307 without it. A series outside
    ''' all listed IDs, say 3, leaves the result as String.Empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case288(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Handles Rule ID 62307 
        'Window Part ID: 288 - PVC Interior Track RH
        'Category ID: 2 - FRAME
        'Group ID: 14 - TRACK
        'Sort Order: 4080
        'Possible Sort Order Conflict with Part ID(s): N/A
        'Builds parts for Sliders Non Mullion Track.

        'Handles Rule ID 62308 
        'Window Part ID: 288 - PVC Interior Track RH
        'Category ID: 2 - FRAME
        'Group ID: 14 - TRACK
        'Sort Order: 4080
        'Possible Sort Order Conflict with Part ID(s): N/A
        'Builds parts for Sliders Mullion Track.

        'Handles Rule ID 62309 
        'Window Part ID: 288 - PVC Interior Track RH
        'Category ID: 2 - FRAME
        'Group ID: 14 - TRACK
        'Sort Order: 4080
        'Possible Sort Order Conflict with Part ID(s): N/A

        'Handles Rule ID 62311 
        'Window Part ID: 288 - PVC Interior Track RH
        'Category ID: 2 - FRAME
        'Group ID: 14 - TRACK
        'Sort Order: 4080
        'Possible Sort Order Conflict with Part ID(s): N/A

        Dim oWindow As AWindow = Nothing
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrillApp As AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As New BOMRule
        oWindow = SourceWindow
        oWrapping = oWindow.ParentWrapping
        oGrillApp = oWindow.Grilleapp

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrillApp

        Dim sModelNumber As String = String.Empty
        Dim bCondition As Boolean

        Dim oWinInfo As New WindowInfo_WNPC288(oWindow)
        ' The attributes are built from the window and assembly before any test, because each
        ' CustomCondition call here and in the helpers receives them inside a
        ' CustomBOMValueConditionParam.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'IF
        bCondition = oWinInfo.iSeriesID = 4 OrElse oWinInfo.iSeriesID = 22
        If Not bCondition Then
            bCondition = oWinInfo.iSeriesID = 5
            If bCondition Then
                ' AcI1038CRen is evaluated only for series 5 or 21; the first check that needs it
                ' stores the result and clears the flag, and the later checks for this oWinInfo
                ' reuse the stored value.
                If oWinInfo.CFNotSet_AcI1038CRen Then
                    oWinInfo.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    oWinInfo.CFNotSet_AcI1038CRen = False
                End If
                bCondition = oWinInfo.CF_AcI1038CRen
            End If
        End If
        If Not bCondition Then
            bCondition = oWinInfo.iSeriesID = 21
            If bCondition Then
                If oWinInfo.CFNotSet_AcI1038CRen Then
                    oWinInfo.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    oWinInfo.CFNotSet_AcI1038CRen = False
                End If
                bCondition = oWinInfo.CF_AcI1038CRen
            End If
        End If

        'THEN
        If bCondition Then
            ' sModelNumber is still empty here, and the helper replaces it with its own prefix
            ' rather than appending to it.
            sModelNumber = getWindowPartIDValue_Case288_R62307(AssemblyID, PartID, sModelNumber, oRule, oWinInfo, oAttributes)
        End If

        'AND ELSE IF
        bCondition = oWinInfo.iSeriesID = 5
        If bCondition Then
            If oWinInfo.CFNotSet_AcI1038CRen Then
                oWinInfo.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                oWinInfo.CFNotSet_AcI1038CRen = False
            End If
            ' Negating the cached value makes this branch the exact complement of the first block
            ' for series 5 and 21, so such a window gets either the RH or the SH track, never
            ' both; e.g. series 21 with AcI1038CRen false yields "SH__", the color code, "P" and
            ' "TSS".
            bCondition = Not oWinInfo.CF_AcI1038CRen
        End If
        ' For series 5 with AcI1038CRen true, bCondition is False here and the series 21 test
        ' below also stays False, so R62308 is skipped.
        If Not bCondition Then
            bCondition = oWinInfo.iSeriesID = 21
            If bCondition Then
                If oWinInfo.CFNotSet_AcI1038CRen Then
                    oWinInfo.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    oWinInfo.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not oWinInfo.CF_AcI1038CRen
            End If
        End If

        'THEN
        If bCondition Then
            sModelNumber = getWindowPartIDValue_Case288_R62308(AssemblyID, PartID, sModelNumber, oRule, oWinInfo, oAttributes)
        End If

        'AND ELSE IF
        bCondition = oWinInfo.iSeriesID = 1 OrElse _
        oWinInfo.iSeriesID = 18

        'THEN
        If bCondition Then
            ' Series 1 and 18 go to the R62309 helper with the still-empty string.
            sModelNumber = getWindowPartIDValue_Case288_R62309(AssemblyID, PartID, sModelNumber, oRule, oWinInfo, oAttributes)
        End If

        'AND ELSE IF
        bCondition = oWinInfo.iSeriesID = 2 OrElse _
        oWinInfo.iSeriesID = 19 OrElse _
        oWinInfo.iSeriesID = 6 OrElse _
        oWinInfo.iSeriesID = 23 OrElse _
        oWinInfo.iSeriesID = 24
        'THEN
        If bCondition Then
            ' OrElse skips the remaining comparisons after a match; because the four series sets
            ' do not overlap, only one helper can run for a given series ID.
            sModelNumber = getWindowPartIDValue_Case288_R62311(AssemblyID, PartID, sModelNumber, oRule, oWinInfo, oAttributes)
        End If

        ' Empty when the series ID matched none of the four blocks.
        Return sModelNumber
    End Function

    ''' <summary>
    ''' Builds the RH track part number from "RH__", the Slider PVC Base Color Code looked up from
    ''' the base color answer, "P", "TSD", and then exactly one of "MO" or "FX". With a looked-up
    ''' code C, a non-picture-frame window whose AcI631Cmo condition holds gives "RH__CPTSDMO", and
    ''' one where it fails gives "RH__CPTSDFX".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case288_R62307 _
        (ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPC288, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sModelNumber As String = String.Empty
        Dim strColor As String = ""
        Dim bCondition As Boolean


        'IF
        bCondition = True

        'THEN
        If bCondition Then
            ' The incoming rc is overwritten by the prefix, so the caller's value is discarded.
            sModelNumber = "RH__"
            rc = sModelNumber
            AddHistoryLogEntryStandardValueRule(60445, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Rule, BOMHistoryTargets.BOMPart, "RH__")
            oRule.SetMainProperties(62315, 0, 0, 288, 0, 0)
            ' The lookup properties describe the table used for the base color lookup; the key
            ' "450" passed to LookupAttribute matches the second argument set here.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            strColor = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
            ' The base color answer is the lookup input, and the returned code is appended
            ' directly after "RH__".
            sModelNumber = DataAccess.LookupAttribute(strColor, String.Empty, String.Empty, "450")
            rc = rc & sModelNumber
            ' This entry is logged as a lookup-table rule under its description, unlike the
            ' standard-value entries around it, which log the literal fragment.
            AddHistoryLogEntryLookupTableRule(62315, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "Slider PVC Base Color Code")
            sModelNumber = "P"
            rc = rc & sModelNumber
            AddHistoryLogEntryStandardValueRule(62318, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "P")
            sModelNumber = "TSD"
            rc = rc & sModelNumber
            AddHistoryLogEntryStandardValueRule(60451, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "TSD")
        End If

        ' Rule 67642 decides the "MO" suffix and rule 62326 below decides "FX"; their conditions
        ' are complements, so exactly one suffix is appended. For non-picture-frame products
        ' AcI631Cmo picks between them; for picture frames the operating panel answer and assembly
        ' 132 decide.
        oRule.SetMainProperties(67642, 0, 0, 288, 0, 0)


        'IF
        bCondition = winProps.iPType <> ProductTypes.PictureFrame
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            ' The cached AcI631Cmo result is reused by the FX test below, so both tests see the
            ' same value.
            bCondition = winProps.CF_AcI631Cmo
        End If

        ' A picture frame whose operating panel is anything other than center left or center right
        ' gets "MO".
        If Not bCondition Then
            'ELSE IF
            bCondition = winProps.iPType = ProductTypes.PictureFrame AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right"
        End If

        ' A center-panel picture frame gets "MO" only in assembly 132; in any other assembly it
        ' falls to the FX rule. E.g. assembly 132 with Center Panel Operating Right ends in "MO",
        ' while the same answers in assembly 100 end in "FX".
        If Not bCondition Then
            'ELSE IF
            bCondition = AssemblyID = 132 AndAlso winProps.iPType = ProductTypes.PictureFrame AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")


        End If


        'THEN
        If bCondition Then
            sModelNumber = "MO"
            rc = rc & sModelNumber
            AddHistoryLogEntryStandardValueRule(67642, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "MO")
        End If


        oRule.SetMainProperties(62326, 0, 0, 288, 0, 0)


        'IF
        bCondition = winProps.iPType <> ProductTypes.PictureFrame
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            ' Negated so that non-picture-frame windows get "FX" exactly when they did not get
            ' "MO".
            bCondition = Not winProps.CF_AcI631Cmo
        End If

        ' Mirrors the third MO alternative with AssemblyID <> 132; picture frames with other panel
        ' answers fail here because they already received "MO".
        If Not bCondition Then
            'ELSE IF
            bCondition = AssemblyID <> 132 AndAlso winProps.iPType = ProductTypes.PictureFrame AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")


        End If

        'THEN
        If bCondition Then
            sModelNumber = "FX"
            rc = rc & sModelNumber
            AddHistoryLogEntryStandardValueRule(62326, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "FX")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Builds the SH track part number from "SH__", the same base color lookup as R62307, "P" and
    ''' "TSS", with no MO or FX suffix; with a looked-up code C it returns "SH__CPTSS".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case288_R62308 _
        (ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPC288, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sModelNumber As String = String.Empty
        Dim strColor As String = ""
        Dim bCondition As Boolean


        'IF
        bCondition = True
        'THEN
        If bCondition Then
            ' As in R62307, the prefix replaces the incoming rc.
            sModelNumber = "SH__"
            rc = sModelNumber
            AddHistoryLogEntryStandardValueRule(60453, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Rule, BOMHistoryTargets.BOMPart, "SH__")
            oRule.SetMainProperties(62316, 0, 0, 288, 0, 0)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            strColor = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
            sModelNumber = DataAccess.LookupAttribute(strColor, String.Empty, String.Empty, "450")
            rc = rc & sModelNumber
            AddHistoryLogEntryLookupTableRule(62316, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "Slider PVC Base Color Code")
            sModelNumber = "P"
            rc = rc & sModelNumber
            AddHistoryLogEntryStandardValueRule(62319, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "P")
            sModelNumber = "TSS"
            rc = rc & sModelNumber
            AddHistoryLogEntryStandardValueRule(60457, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.Question, BOMHistoryTargets.BOMPart, "TSS")
        End If


        ' The result always starts with "SH__", since the unconditional block always sets the
        ' prefix.
        Return rc
    End Function

End Class
