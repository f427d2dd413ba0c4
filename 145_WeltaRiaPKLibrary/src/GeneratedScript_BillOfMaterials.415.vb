' Picks a part code string for BOM case 504 from a window's answers about series, base color,
' exterior aluminum color, paint and exterior color. One rule context and one window info object
' are built at the start and reused by a fixed sequence of rule blocks. Each block points the
' shared context at its own rule number and tests a chain of alternative conditions. On a match it
' overwrites the running result and records a forced-value history entry, so a later match
' replaces an earlier one. The HSCBP block then always appends its suffix, and the final black
' block, when it matches, replaces everything with a complete code that is returned.
Imports System.Math
Imports WeltaRia.ADODB


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Windows BOM Rule Calculation Functions"


#Region "QV2 Rules"

#Region "QV2 R600WV ';R600WH';R600WV"
    ''' <summary>
    ''' Returns the code chosen by the last matching forced block, followed by the HSCBP suffix. For
    ''' example, a series 4 window with base color White #141 and no later forced match gives
    ''' "R600WVHSCBP". A window that matches no forced block gives "HSCBP". Any window that meets a
    ''' black condition gives "R600BKHSCBP" whatever the earlier blocks chose. AssemblyID and PartID
    ''' are used only in the history log entries.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case504(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Starts empty so that, when no forced block matches, the unconditional append further
        ' down produces exactly "HSCBP".
        Dim sReturnValue As String = String.Empty
        'Assign proper values to the window object variables
        Dim opn_Window As AWindow = SourceWindow
        ' The parent wrapping and grille app are read from the window only to fill the rule
        ' context below; the conditions in this function do not read them directly.
        Dim wpg_Owner As MIREVELWrapping = Nothing
        Dim oGrillApp As AGrilleApp = Nothing
        wpg_Owner = opn_Window.ParentWrapping
        oGrillApp = opn_Window.Grilleapp

        ' One rule context is shared by every block. Each block changes only its main properties,
        ' so the window, wrapping and grille app set here stay the same for every
        ' CSRuleVariableValue call.
        Dim BOMRule As New NonCS_BillOfMaterials.BOMRule
        BOMRule.Window = opn_Window
        BOMRule.Wrapping = wpg_Owner
        BOMRule.GrilleApp = oGrillApp

        ' Holds the code a block has just chosen before it is copied into sReturnValue or appended
        ' to it.
        Dim strOutput As String = String.Empty

        ' Reused flag. Each block resets it with a plain assignment, and the If Not chains then
        ' add alternatives, so a block matches when any one alternative holds.
        Dim blnCondition As Boolean
        ' Built once from the window and read by every condition, both for the series number and
        ' for the answer values passed into each RuleVariable.
        Dim WindowInfo_WNPC504 As New WindowInfo_WNPC504(opn_Window)
        'R600WV
        BOMRule.SetMainProperties(87615, 0, 0, 504, 0, 0)

        'Condition QV2    White #141
        blnCondition = WindowInfo_WNPC504.iSeriesID = 4 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV2_BaseColor_BaseColorAnswer, RuleSections.SectionNone, "Base Color", "Base Color")) = "White #141"
        ' Each alternative runs only while no earlier one has matched. AndAlso skips the answer
        ' lookup when the series number differs, so CSRuleVariableValue is called only for the
        ' alternative whose series matches.
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 2 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV2_BaseColor_BaseColorAnswer, RuleSections.SectionNone, "Base Color", "Base Color")) = "White #141"
        End If


        'Condition QV3    White #141
        If Not (blnCondition) Then
            ' Series 19 and series 24 read the exterior aluminum base color answer. Series 4, 2,
            ' 5, 22, 23 and 21 read the plain base color answer instead.
            blnCondition = WindowInfo_WNPC504.iSeriesID = 19 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "White #141"
        End If

    
        ' A second series 19 alternative. Clear Anodized also selects R600WV, so series 19 accepts
        ' two aluminum colors here.
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 19 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized"
        End If

        'Condition QV2    White #141
        If Not (blnCondition) Then
            ' Series 5, 22 and 23 use the same base color test as series 4 and 2, each as its own
            ' alternative in the chain.
            blnCondition = WindowInfo_WNPC504.iSeriesID = 5 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV2_BaseColor_BaseColorAnswer, RuleSections.SectionNone, "Base Color", "Base Color")) = "White #141"
        End If
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 22 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV2_BaseColor_BaseColorAnswer, RuleSections.SectionNone, "Base Color", "Base Color")) = "White #141"
        End If
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 23 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV2_BaseColor_BaseColorAnswer, RuleSections.SectionNone, "Base Color", "Base Color")) = "White #141"
        End If
       
        ' Series 24 accepts three aluminum colors for R600WV, tested one after another: White
        ' #141, White (K-1285) and Clear Anodized.
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 24 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "White #141"
        End If

        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 24 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)"
        End If
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 24 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized"
        End If
        ' Series 21 is the last alternative for white and reads the base color answer, not the
        ' aluminum one.
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 21 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV2_BaseColor_BaseColorAnswer, RuleSections.SectionNone, "Base Color", "Base Color")) = "White #141"
        End If

        ' On a match the white code replaces the empty start value. The brown, slate and T600WH
        ' blocks that follow can still overwrite it.
        If blnCondition Then
            strOutput = "R600WV"
            sReturnValue = strOutput
            ' The history entry uses rule number 87615, the same number the rule context was set
            ' to for this block, and records a forced value.
            AddHistoryLogEntryStandardValueRule(87615, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.ForceValue, BomHistoryTargets.VisibleInBOM, "R600WV")
        End If

        'R600BR
        BOMRule.SetMainProperties(69537, 0, 0, 504, 0, 0)

        'Condition QV3    Commercial Brown (A19);Commercial Brown (K-7390)
        blnCondition = CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)"
        ' The two aluminum brown alternatives carry no series test, so they apply to any series,
        ' unlike the white alternatives above.
        If Not (blnCondition) Then
            blnCondition = CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)"
        End If

        'Condition QV5    ;Exterior;Yes (Exterior and Interior Same);Yes (Exterior and Interior Different)
        If Not (blnCondition) Then
            ' Paint-based alternatives first exclude series 5 here and then series 21 on the next
            ' line. For those two series only the aluminum color alternatives can select R600BR.
            blnCondition = Not (WindowInfo_WNPC504.iSeriesID = 5)

            ' Both the paint answer and the exterior color answer must match. The three
            ' alternatives differ only in the paint answer and compare against the same exterior
            ' color text.
            blnCondition = blnCondition AndAlso WindowInfo_WNPC504.iSeriesID <> 21 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV5_ColorFinish_PaintAnswer, RuleSections.SectionNone, "Color / Finish", "Paint")) = "Exterior"

            'Condition QV5    ;A-19 Gentek Commercial Brown
            blnCondition = blnCondition AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.SectionNone, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        End If
        ' Second paint alternative, for paint painted the same on both sides; the series
        ' exclusions are repeated because blnCondition is reassigned from scratch.
        If Not (blnCondition) Then
            blnCondition = Not (WindowInfo_WNPC504.iSeriesID = 5)

            blnCondition = blnCondition AndAlso WindowInfo_WNPC504.iSeriesID <> 21 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV5_ColorFinish_PaintAnswer, RuleSections.SectionNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"

            'Condition QV5    ;A-19 Gentek Commercial Brown
            blnCondition = blnCondition AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.SectionNone, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        End If
        ' Third paint alternative, for different exterior and interior paint, with the same series
        ' exclusions and exterior color.
        If Not (blnCondition) Then
            blnCondition = Not (WindowInfo_WNPC504.iSeriesID = 5)

            blnCondition = blnCondition AndAlso WindowInfo_WNPC504.iSeriesID <> 21 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV5_ColorFinish_PaintAnswer, RuleSections.SectionNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"

            'Condition QV5    ;A-19 Gentek Commercial Brown
            blnCondition = blnCondition AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.SectionNone, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        End If

        ' A brown match overwrites any white code chosen above. For example, a series 4 window
        ' with base color White #141 and aluminum color Commercial Brown (A19) leaves this block
        ' with "R600BR".
        If blnCondition Then
            strOutput = "R600BR"
            sReturnValue = strOutput
            AddHistoryLogEntryStandardValueRule(69537, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.ForceValue, BomHistoryTargets.VisibleInBOM, "R600BR")
        End If

        'R600SL
        BOMRule.SetMainProperties(86965, 0, 0, 504, 0, 0)

        'Condition QV3    Slate (A33)
        blnCondition = CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)"
        ' Slate follows the brown pattern. Any series can match through aluminum color Slate
        ' (A33), or through the three paint answers with the slate exterior color when the series
        ' is neither 5 nor 21.
        If Not (blnCondition) Then
            blnCondition = Not (WindowInfo_WNPC504.iSeriesID = 5)

            blnCondition = blnCondition AndAlso WindowInfo_WNPC504.iSeriesID <> 21 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV5_ColorFinish_PaintAnswer, RuleSections.SectionNone, "Color / Finish", "Paint")) = "Exterior"

            'Condition QV5    ;a-33 slate
            blnCondition = blnCondition AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.SectionNone, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"
        End If
        If Not (blnCondition) Then
            blnCondition = Not (WindowInfo_WNPC504.iSeriesID = 5)

            blnCondition = blnCondition AndAlso WindowInfo_WNPC504.iSeriesID <> 21 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV5_ColorFinish_PaintAnswer, RuleSections.SectionNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"

            'Condition QV5    ;a-33 slate
            blnCondition = blnCondition AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.SectionNone, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"
        End If
        If Not (blnCondition) Then
            blnCondition = Not (WindowInfo_WNPC504.iSeriesID = 5)

            blnCondition = blnCondition AndAlso WindowInfo_WNPC504.iSeriesID <> 21 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV5_ColorFinish_PaintAnswer, RuleSections.SectionNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"

            'Condition QV5    ;a-33 slate
            blnCondition = blnCondition AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.SectionNone, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"
        End If

        ' Slate is evaluated after brown, so if both sets of conditions hold, the forced value
        ' ends up as "R600SL".
        If blnCondition Then
            strOutput = "R600SL"
            sReturnValue = strOutput
            AddHistoryLogEntryStandardValueRule(86965, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.ForceValue, BomHistoryTargets.VisibleInBOM, "R600SL")
        End If


        'T600WH 
        BOMRule.SetMainProperties(69539, 0, 0, 504, 0, 0)

        'Condition QV3    not Commercial Brown (A19)
        blnCondition = WindowInfo_WNPC504.iSeriesID = 1 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) <> "Commercial Brown (A19)"
        ' The first alternative needs series 1 and any aluminum color other than Commercial Brown
        ' (A19), including colors already matched above. A series 1 window with Slate (A33)
        ' therefore ends as "T600WH", because this block runs later. The second alternative
        ' accepts Cream White #137 on any series.
        If Not (blnCondition) Then
            blnCondition = CSRuleVariableValue(BOMRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV2_BaseColor_BaseColorAnswer, RuleSections.SectionNone, "Base Color", "Base Color")) = "Cream White #137"
        End If
        ' A T600WH match overwrites whatever code the white, brown or slate blocks forced.
        If blnCondition Then
            strOutput = "T600WH"
            sReturnValue = strOutput
            AddHistoryLogEntryStandardValueRule(69539, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.ForceValue, BomHistoryTargets.VisibleInBOM, "T600WH")
        End If

        'HSCBP 
        blnCondition = True
        ' The condition is set to True just before this test, so the suffix is added on every
        ' call.
        If blnCondition Then
            strOutput = "HSCBP"

            ' Appends rather than replaces. After R600WV the value becomes "R600WVHSCBP", and with
            ' no earlier match it becomes "HSCBP".
            sReturnValue &= strOutput
            ' Logged as an append under rule number 69538. SetMainProperties is not called for
            ' this block, so the rule context keeps the T600WH rule number until the next block
            ' resets it, and no rule variable is read in between.
            AddHistoryLogEntryStandardValueRule(69538, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.VisibleInBOM, "HSCBP")
        End If


        'R600BKHSCBP
        BOMRule.SetMainProperties(69536, 0, 0, 504, 0, 0)

        'Condition QV3    Black (A23)
        blnCondition = WindowInfo_WNPC504.iSeriesID = 4 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        ' The aluminum black alternatives are limited to listed series: 4, 2, 19 and 5 here, then
        ' 22, 23, 24 and 21 further down.
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 2 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        End If
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 19 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        End If
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 5 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        End If
      
        'Condition QV5    ;Exterior;Yes (Exterior and Interior Same);Yes (Exterior and Interior Different)
        If Not (blnCondition) Then
            ' The paint-based black alternatives exclude series 21 and then series 5. This is the
            ' same pair that brown and slate exclude, with the tests in the opposite order.
            blnCondition = Not (WindowInfo_WNPC504.iSeriesID = 21)

            ' As with brown and slate, the paint answer must be one of the three listed values,
            ' and the exterior color must match the black text as well.
            blnCondition = blnCondition AndAlso WindowInfo_WNPC504.iSeriesID <> 5 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV5_ColorFinish_PaintAnswer, RuleSections.SectionNone, "Color / Finish", "Paint")) = "Exterior"

            'Condition QV5    ;A-23 Gentek Black
            blnCondition = blnCondition AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.SectionNone, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        End If
        If Not (blnCondition) Then
            blnCondition = Not (WindowInfo_WNPC504.iSeriesID = 21)

            blnCondition = blnCondition AndAlso WindowInfo_WNPC504.iSeriesID <> 5 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV5_ColorFinish_PaintAnswer, RuleSections.SectionNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"

            'Condition QV5    ;A-23 Gentek Black
            blnCondition = blnCondition AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.SectionNone, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        End If
        If Not (blnCondition) Then
            blnCondition = Not (WindowInfo_WNPC504.iSeriesID = 21)

            blnCondition = blnCondition AndAlso WindowInfo_WNPC504.iSeriesID <> 5 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV5_ColorFinish_PaintAnswer, RuleSections.SectionNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"

            'Condition QV5    ;A-23 Gentek Black
            blnCondition = blnCondition AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.SectionNone, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        End If
        ' After the paint alternatives, the series-specific aluminum checks resume for series 22,
        ' 23 and 24.
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 22 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        End If
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 23 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        End If
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 24 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        End If
        ' Series 24 also accepts Black (K-90421) as its aluminum color, in addition to Black
        ' (A23).
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 24 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)"
        End If
        ' Series 21 is excluded from the paint alternatives but can still match black through its
        ' aluminum color here.
        If Not (blnCondition) Then
            blnCondition = WindowInfo_WNPC504.iSeriesID = 21 AndAlso CSRuleVariableValue(BOMRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.List, WindowInfo_WNPC504.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.SectionNone, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        End If

        ' The black code already contains the suffix, and it replaces the whole running value.
        ' Whatever the earlier blocks and the HSCBP append produced is discarded, so "R600WVHSCBP"
        ' becomes "R600BKHSCBP".
        If blnCondition Then
            strOutput = "R600BKHSCBP"
            sReturnValue = strOutput
            AddHistoryLogEntryStandardValueRule(69536, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.ForceValue, BomHistoryTargets.VisibleInBOM, "R600BKHSCBP")
        End If

        ' The return value is never empty. The HSCBP append always runs, and the black block can
        ' only replace its result with a longer code.
        Return sReturnValue
        'End R600BKHSCBP

    End Function


#End Region

#End Region
#End Region

End Class
