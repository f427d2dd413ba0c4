' Builds the part-instruction string for a window under two instruction cases, 890 and 888, by
' joining fixed code fragments and lookup-table codes. Which fragments are used depends on the
' window's answers to color and unit-type questions and on its series ID and base product type.
' Each method wraps the window, its parent wrapping and its grille app in one BOMRule. It reads
' answers through CSRuleVariableValue, and after each fragment it logs a history entry with the
' rule ID, the running string and whether the step overwrote or appended. Case 888 hands its
' series-24 step to a helper that takes the running string and the shared BOMRule and window-info
' object, and returns the extended string.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    
    #Region "Part Instruction Functions"
    
    ''' <summary>
    ''' Starts from "A---". When no recognised base, paint or exterior color is chosen, it appends a
    ''' base color lookup code and then "V". It then appends one suffix for each matched color
    ''' family and ends with "TAC--R". Example: Paint Color "A-23 gentek black" with no other
    ''' matches skips the lookup, adds "BK", and gives "A---BKTAC--R".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case890(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rcWindowInstruction As String = String.Empty
        Dim vsaWin As WeltaRia.AWindow = SourceWindow
        Dim vsaWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim vsaGrille As WeltaRia.AGrilleApp = Nothing
        ' SourceWindow must not be Nothing, because its properties are read directly with no
        ' check.
        vsaWrap = vsaWin.ParentWrapping
        vsaGrille = vsaWin.Grilleapp

        ' The same rule object is passed to every CSRuleVariableValue call below, so each answer
        ' is read in the context of this window, wrapping and grille app.
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = vsaWin
        oRule.Wrapping = vsaWrap
        oRule.GrilleApp = vsaGrille

        Dim sResult As String = String.Empty
        ' Built once from the window; its answer properties supply the value of every RuleVariable
        ' built in this method.
        Dim ilistValues As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV890 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV890(vsaWin)

' Control falls straight through the labels, so the steps run in source order and each later step
' sees the string built by the earlier ones.
bomCase_wne_CASE_18884:
        sResult = "A---"
        ' Assignment rather than append, so "A---" is always the first fragment; the history entry
        ' below records it as Overwrite.
        rcWindowInstruction = sResult
        AddHistoryLogEntryStandardValueRule(70502, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Overwrite, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "A---")
        ' Sets the rule ID for the next step before its condition is evaluated; the lookup step
        ' below logs under the same ID 70503.
        oRule.SetMainProperties(70503, 0, 890, 0, 0, 0)
bomCase_wne_CASE_18886:
        ' True only when none of the eleven listed values matches across the base, paint and
        ' exterior color answers. Each test builds a new RuleVariable and reads the answer again.
        ' AndAlso stops at the first match, so with Base Color "Slate (A33)" the fifth test fails,
        ' the block is skipped, and "SL" is added later instead.
        If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)") _
        AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)") _
        AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)") _
        AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)") _
        AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)") _
        AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Funct, ilistValues.QV4_ColorFinish_PaintColorAnswer, RuleSections.Unknown, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") _
        AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Funct, ilistValues.QV4_ColorFinish_PaintColorAnswer, RuleSections.Unknown, "Color / Finish", "Paint Color")) = "A-23 gentek black") _
        AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Funct, ilistValues.QV4_ColorFinish_PaintColorAnswer, RuleSections.Unknown, "Color / Finish", "Paint Color")) = "A-33 gentek slate") _
        AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Funct, ilistValues.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Unknown, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") _
        AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Funct, ilistValues.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Unknown, "Color / Finish", "Exterior Color")) = "A-23 gentek black") _
        AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Funct, ilistValues.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Unknown, "Color / Finish", "Exterior Color")) = "A-33 gentek slate") Then
            ' If Not Base Color has value of: Commercial Brown (A19)
            ' AND Not Base Color has value of: Commercial Brown (K-7390)
            ' AND Not Base Color has value of: Black (A23)
            ' AND Not Base Color has value of: Black (K-90421)
            ' AND Not Base Color has value of: Slate (A33)
            ' AND Not Paint Color has value of: A-19 gentek commercial brown
            ' AND Not Paint Color has value of: A-23 gentek black
            ' AND Not Paint Color has value of: A-33 gentek slate
            ' AND Not Exterior Color has value of: A-19 gentek commercial brown
            ' AND Not Exterior Color has value of: A-23 gentek black
            ' AND Not Exterior Color has value of: A-33 gentek slate then 
bomCase_wne_CASE_18885:
            ' The lookup properties are set on the rule before reading; table 450 is the same ID
            ' passed to LookupAttribute on the next line but one.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' This reads the QV6 base color answer, not the QV2 exterior aluminum answer tested
            ' above, and it uses RuleSections.Expression because the value feeds a lookup.
            Dim sTableValue As String = CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV6_BaseColor_BaseColorAnswer, RuleSections.Expression, "Base Color", "Base Color"))
            sResult = Me.DataAccess.LookupAttribute(sTableValue, String.Empty, String.Empty, "450")
            ' Appended after "A---", so the looked-up code becomes the second fragment.
            rcWindowInstruction += sResult
            AddHistoryLogEntryLookupTableRule(70503, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "Slider PVC Base Color Code")
            ' Switches the rule ID so the "V" step below is logged under its own ID, 84351.
            oRule.SetMainProperties(84351, 0, 890, 0, 0, 0)
bomCase_wne_CASE_18889:
            ' "V" sits inside the same branch, so it appears only together with the lookup code.
            sResult = "V"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(84351, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "V")
        End If
        ' Set after End If, so the black test runs under ID 70504 whichever way the first branch
        ' went.
        oRule.SetMainProperties(70504, 0, 890, 0, 0, 0)
bomCase_wne_CASE_18893:
        ' The black, brown and slate tests are independent If blocks, not an ElseIf chain. With
        ' Paint Color black and Exterior Color brown, both "BK" and "BR" are added, giving
        ' "A---BKBRTAC--R".
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Funct, ilistValues.QV4_ColorFinish_PaintColorAnswer, RuleSections.Unknown, "Color / Finish", "Paint Color")) = "A-23 gentek black" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Funct, ilistValues.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Unknown, "Color / Finish", "Exterior Color")) = "A-23 gentek black" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" Then
            ' If question: Paint Color has value of: A-23 gentek black
            ' OrElse Exterior Color has value of: A-23 gentek black
            ' OrElse Base Color has value of: Black (A23)
            ' OrElse Base Color has value of: Black (K-90421) then 
bomCase_wne_CASE_18891:
            sResult = "BK"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(70504, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "BK")
        End If
        oRule.SetMainProperties(70505, 0, 890, 0, 0, 0)
bomCase_wne_CASE_18895:
        ' Brown matches on either the A19 or the K-7390 base color, or on the A-19 paint or
        ' exterior value.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Funct, ilistValues.QV4_ColorFinish_PaintColorAnswer, RuleSections.Unknown, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Funct, ilistValues.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Unknown, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            ' If question: Paint Color has value of: A-19 gentek commercial brown
            ' OrElse Exterior Color has value of: A-19 gentek commercial brown
            ' OrElse Base Color has value of: Commercial Brown (A19)
            ' OrElse Base Color has value of: Commercial Brown (K-7390) then 
bomCase_wne_CASE_18892:
            sResult = "BR"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(70505, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "BR")
        End If
        ' Rule ID for the slate test; slate is matched on three values only.
        oRule.SetMainProperties(86336, 0, 890, 0, 0, 0)
bomCase_wne_CASE_19761:
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Funct, ilistValues.QV4_ColorFinish_PaintColorAnswer, RuleSections.Unknown, "Color / Finish", "Paint Color")) = "A-33 gentek slate" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Funct, ilistValues.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Unknown, "Color / Finish", "Exterior Color")) = "A-33 gentek slate" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" Then
            ' If question: Paint Color has value of: A-33 gentek slate
            ' OrElse Exterior Color has value of: A-33 gentek slate
            ' OrElse Base Color has value of: Slate (A33) then 
bomCase_wne_CASE_19762:
            sResult = "SL"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(86336, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "SL")
        End If
bomCase_wne_CASE_18894:
        ' Appended unconditionally as the last fragment, so every result of this method ends with
        ' "TAC--R".
        sResult = "TAC--R"
        rcWindowInstruction += sResult
        AddHistoryLogEntryStandardValueRule(70506, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "TAC--R")
ErrHandler:
        ' The result is never empty, since it starts as "A---" and only grows.
        Return rcWindowInstruction
    End Function
    
    ''' <summary>
    ''' The prefix comes from the series ID: "R" for 4 or 22, "B" for 2, 19, 23 or 24, none
    ''' otherwise. Then come "H__", a color code or "W", "P" or "C", "TTC" or "TCH", an optional
    ''' "-2", and opening-layout suffixes. Example: series 4, not U_Channel, no center panel and not
    ''' a party slide gives "R" + "H__" + &lt;PVC base color code&gt; + "C" + "TTC".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case888(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rcWindowInstruction As String = String.Empty
        Dim vsaWin As WeltaRia.AWindow = SourceWindow
        Dim vsaWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim vsaGrille As WeltaRia.AGrilleApp = Nothing
        vsaWrap = vsaWin.ParentWrapping
        vsaGrille = vsaWin.Grilleapp

        Dim oRule As BOMRule = New BOMRule
        oRule.Window = vsaWin
        oRule.Wrapping = vsaWrap
        oRule.GrilleApp = vsaGrille

        Dim sResult As String = String.Empty
        Dim ilistValues As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV888 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV888(vsaWin)

bomCase_wne_CASE_14844:
        ' The two prefix tests use disjoint series IDs and both assign, so at most one prefix is
        ' set. A series such as 7 gets none, and its string starts with "H__".
        If ilistValues.iSeriesID = 4 _
        OrElse ilistValues.iSeriesID = 22 Then
            ' If Series ID does Equal 4 _
            ' OrElse Series ID does Equal 22 then 
bomCase_wne_CASE_18634:
            sResult = "R"
            rcWindowInstruction = sResult
            AddHistoryLogEntryStandardValueRule(85635, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Overwrite, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "R")
        End If
bomCase_wne_CASE_14845:
        If ilistValues.iSeriesID = 2 _
        OrElse ilistValues.iSeriesID = 19 _
        OrElse ilistValues.iSeriesID = 23 _
        OrElse ilistValues.iSeriesID = 24 Then
            ' If Series ID does Equal 2 _
            ' OrElse Series ID does Equal 19 _
            ' OrElse Series ID does Equal 23 _
            ' OrElse Series ID does Equal 24 then 
bomCase_wne_CASE_18633:
            sResult = "B"
            rcWindowInstruction = sResult
            AddHistoryLogEntryStandardValueRule(85634, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Overwrite, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "B")
        End If
bomCase_wne_CASE_18635:
        ' Appended unconditionally, so "H__" follows the prefix, or begins the string when there
        ' is no prefix.
        sResult = "H__"
        rcWindowInstruction += sResult
        AddHistoryLogEntryStandardValueRule(70532, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "H__")
        ' Rule ID for the PVC base color lookup; the history entry inside the branch uses the same
        ' 70533.
        oRule.SetMainProperties(70533, 0, 888, 0, 0, 0)
bomCase_wne_CASE_50755:
        ' The same four series that later get "TTC". Series 19 and 24 take the aluminum color path
        ' below instead.
        If ilistValues.iSeriesID = 4 _
        OrElse ilistValues.iSeriesID = 2 _
        OrElse ilistValues.iSeriesID = 22 _
        OrElse ilistValues.iSeriesID = 23 Then
            ' If Series ID does Equal 4 _
            ' OrElse Series ID does Equal 2 _
            ' OrElse Series ID does Equal 22 _
            ' OrElse Series ID does Equal 23 then 
bomCase_wne_CASE_50754:
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' Unlike case 890, the lookup key here is the QV2 base color answer. Table 450 matches
            ' the LookupAttribute argument.
            Dim sTableValue As String = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV2_BaseColor_BaseColorAnswer, RuleSections.Expression, "Base Color", "Base Color"))
            sResult = Me.DataAccess.LookupAttribute(sTableValue, String.Empty, String.Empty, "450")
            rcWindowInstruction += sResult
            AddHistoryLogEntryLookupTableRule(70533, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "Slider PVC Base Color Code")
        End If
        oRule.SetMainProperties(86174, 0, 888, 0, 0, 0)
bomCase_wne_CASE_18640:
        ' This test and the one at the "W" step are complements for series 19 and 24. Paint other
        ' than "Exterior" gives the aluminum lookup code, and "Exterior" gives "W", so exactly one
        ' fires for those series and neither fires for other series.
        If (ilistValues.iSeriesID = 19 AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Funct, ilistValues.QV4_ColorFinish_PaintAnswer, RuleSections.Unknown, "Color / Finish", "Paint")) = "Exterior")) _
        OrElse (ilistValues.iSeriesID = 24 AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Funct, ilistValues.QV4_ColorFinish_PaintAnswer, RuleSections.Unknown, "Color / Finish", "Paint")) = "Exterior")) Then
            ' If ( Series ID does Equal 19 _
            ' AND Not Paint has value of: Exterior) _
            ' OrElse ( Series ID does Equal 24 _
            ' AND Not Paint has value of: Exterior) then 
bomCase_wne_CASE_18639:
            ' Table 487 is keyed by the QV5 exterior aluminum base color answer and is passed to
            ' LookupAttribute as "487".
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            Dim sTableValue As String = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, ilistValues.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Expression, "Base Color", "Exterior Aluminum Base Color"))
            sResult = Me.DataAccess.LookupAttribute(sTableValue, String.Empty, String.Empty, "487")
            rcWindowInstruction += sResult
            AddHistoryLogEntryLookupTableRule(86174, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "Slider Aluminum Exterior Color Code Simplified")
        End If
        ' Rule ID for the "W" step, matched by its history entry.
        oRule.SetMainProperties(87994, 0, 888, 0, 0, 0)
bomCase_wne_CASE_19575:
        If (ilistValues.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Funct, ilistValues.QV4_ColorFinish_PaintAnswer, RuleSections.Unknown, "Color / Finish", "Paint")) = "Exterior") _
        OrElse (ilistValues.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Funct, ilistValues.QV4_ColorFinish_PaintAnswer, RuleSections.Unknown, "Color / Finish", "Paint")) = "Exterior") Then
            ' If ( Series ID does Equal 19 _
            ' AND Paint has value of: Exterior) _
            ' OrElse ( Series ID does Equal 24 _
            ' AND Paint has value of: Exterior) then 
bomCase_wne_CASE_18636:
            sResult = "W"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(87994, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "W")
        End If
bomCase_wne_CASE_29895:
        ' The "P" and "C" tests are exact opposites on the base product type, so exactly one of
        ' the two letters is always appended.
        If ilistValues.iBasePType = WeltaRia.ProductTypes.U_Channel Then
            ' If Base Product Type is U_Channel then 
bomCase_wne_CASE_29896:
            sResult = "P"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(88254, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "P")
        End If
bomCase_wne_CASE_29897:
        If Not (ilistValues.iBasePType = WeltaRia.ProductTypes.U_Channel) Then
            ' If Not Base Product Type is U_Channel then 
bomCase_wne_CASE_29898:
            sResult = "C"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(88255, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "C")
        End If
bomCase_wne_CASE_19573:
        ' Series 2 and 23 take the "B" prefix like 19 and 24, but they get "TTC" here, not "TCH".
        If ilistValues.iSeriesID = 4 _
        OrElse ilistValues.iSeriesID = 2 _
        OrElse ilistValues.iSeriesID = 22 _
        OrElse ilistValues.iSeriesID = 23 Then
            ' If Series ID does Equal 4 _
            ' OrElse Series ID does Equal 2 _
            ' OrElse Series ID does Equal 22 _
            ' OrElse Series ID does Equal 23 then 
bomCase_wne_CASE_18637:
            sResult = "TTC"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(86180, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "TTC")
        End If
bomCase_wne_CASE_18638:
        ' Only series 19 and 24 get "TCH"; a series outside all the listed sets gets neither "TTC"
        ' nor "TCH".
        If ilistValues.iSeriesID = 19 _
        OrElse ilistValues.iSeriesID = 24 Then
            ' If Series ID does Equal 19 _
            ' OrElse Series ID does Equal 24 then 
bomCase_wne_CASE_18641:
            sResult = "TCH"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(86182, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "TCH")
        End If
bomCase_wne_CASE_41040:
        ' Series 24 alone can also get "-2" from the helper, which receives the string so far.
        If ilistValues.iSeriesID = 24 Then
            ' If Series ID does Equal 24 then 
bomCase_wne_CASE_89791:
            ' The result must be assigned back, because the helper takes the string ByVal and
            ' returns a new extended string.
            rcWindowInstruction = GetWindowInstructionValue_Case888_R89791(AssemblyID, InstructionID, rcWindowInstruction, oRule, ilistValues)
        End If
        ' Reset after the helper call, because the helper leaves the shared rule set to 89790.
        oRule.SetMainProperties(86257, 0, 888, 0, 0, 0)
bomCase_wne_CASE_18642:
        ' Either center-panel answer gives "-OXO". Example: series 24 with "Exterior" paint,
        ' U_Channel and "Center Panel Operating Left" gives "BH__WPTCH-OXO", plus "-2" before
        ' "-OXO" when the helper's color test matches.
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Funct, ilistValues.QV7_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unknown, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Funct, ilistValues.QV7_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unknown, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            ' If question: Operating Panel (Exterior View) has value of: 
            '  Center Panel Operating Left
            ' OrElse Operating Panel (Exterior View) has value of: 
            '  Center Panel Operating Right then 
bomCase_wne_CASE_18644:
            sResult = "-OXO"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(86257, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "-OXO")
        End If
bomCase_wne_CASE_32819:
        ' Independent of the center-panel test, so "-OXO" and "-OXXO" can both be appended.
        If ilistValues.iBasePType = WeltaRia.ProductTypes.TBD_Party_Slide Then
            ' If Base Product Type is TBD_Party_Slide then 
bomCase_wne_CASE_18643:
            sResult = "-OXXO"
            rcWindowInstruction += sResult
            AddHistoryLogEntryStandardValueRule(70539, rcWindowInstruction, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "-OXXO")
        End If
ErrHandler:
        ' Never empty, since "H__" is always appended.
        Return rcWindowInstruction
    End Function
    
    ''' <summary>
    ''' Appends "-2" to the passed string when the QV5 exterior aluminum base color is one of three
    ''' K-coded values; otherwise it returns the string unchanged. Example: rc "BH__WPTCH" with
    ''' "White (K-1285)" returns "BH__WPTCH-2". It changes the caller's BOMRule through
    ''' SetMainProperties, and the caller resets it afterwards.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case888_R89791(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV888) As String
        Dim sResult As String = String.Empty
        oRule.SetMainProperties(89790, 0, 888, 0, 0, 0)
tblCase_qtable_CASE_89790:
        ' OrElse stops at the first matching color; each test builds a new RuleVariable from the
        ' same winProps answer.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Funct, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" Then
            ' If question: Base Color has value of: Black (K-90421)
            ' OrElse Base Color has value of: Commercial Brown (K-7390)
            ' OrElse Base Color has value of: White (K-1285) then 
bomCase_wne_CASE_89790:
bomCase_wne_CASE_89792:
            sResult = "-2"
            ' Only rc is extended here; the caller sees the change only through the return value.
            rc += sResult
            AddHistoryLogEntryStandardValueRule(89790, rc, AssemblyID, InstructionID, -1, -1, GeneratedScript_BillOfMaterials.BomHistoryActions.Append, GeneratedScript_BillOfMaterials.BomHistoryTargets.Value, "-2")
        End If
        ' Returned whether or not "-2" was added, so the caller can always assign the result back.
        Return rc
    End Function
    
    #End Region
End Class
