' Builds a bill-of-materials value string for one window by appending text segments in a fixed
' order. It first puts the window, its parent wrapping and its grille app on a BOMRule. Then,
' inside a WindowInfo_WNAIV889 view of the window, it reads the paint color, exterior color and
' aluminum base color answers through CSRuleVariableValue. Each segment that applies is appended
' to the running value, and a history entry is logged with that segment's rule number and the
' value built so far. The order of the blocks is the order of the segments in the result.
Imports ZALDETIA.Interface.VSAInterface
Imports ZALDETIA.DataModel
Imports WeltaRia.VSACAD
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "MGCP"
#Region "Window Related Functions"
    ''' <summary>
    ''' Returns the assembled value. AssemblyID and InstructionID are only passed through to the
    ''' history log entries and do not change the text produced.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case889(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' The result starts empty and only grows by concatenation, so every rule below adds to the
        ' end and never replaces earlier text.
        Dim TargetValue As String = String.Empty
        Dim BOMWindow As AWindow = SourceWindow
        Dim BOMWrapping As MIREVELWrapping = Nothing
        Dim BOMgrilleapp As AGrilleApp = Nothing
        ' Reading ParentWrapping and Grilleapp straight off the window means a Nothing
        ' SourceWindow raises a NullReferenceException here, before any rule runs.
        BOMWrapping = BOMWindow.ParentWrapping
        BOMgrilleapp = BOMWindow.Grilleapp
        'Sets BOMRule object 
        Dim BOMRuleA As New BOMRule
        ' All variable reads below go through BOMRuleA, so it must carry the window, wrapping and
        ' grille app before the first CSRuleVariableValue call.
        BOMRuleA.Window = BOMWindow
        BOMRuleA.Wrapping = BOMWrapping
        BOMRuleA.GrilleApp = BOMgrilleapp
        'Begin MGCP Generated Code
        Dim RuleValue As String = String.Empty
        ' Holds the base color answer only long enough to pass it as the key to the lookup in the
        ' neutral-color rule.
        Dim TempBaseColor As String = ""

        ' Inside this block, the leading-dot members such as
        ' .QV2_BaseColor_ExteriorAluminumBaseColorAnswer come from this WindowInfo_WNAIV889
        ' instance built over the same window.
        With New WindowInfo_WNAIV889(BOMWindow)
            ' An unconditional rule: every result begins with A---.
            If True Then
                RuleValue = "A---"
                TargetValue = TargetValue & RuleValue
                ' The logged value is the whole string so far, not just the segment, so each
                ' history entry shows the result as it stood after that rule.
                AddHistoryLogEntryStandardValueRule(70496, TargetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Calculated, BomHistoryTargets.Value, "A---")
            End If
            ' Sets rule number 70498 on BOMRuleA before its conditions read variables through it.
            ' Each later block does the same with its own number.
            BOMRuleA.SetMainProperties(70498, 0, 889, 0, 0, 0)

            ' The condition is true only when none of the three color answers equals any of the
            ' listed brown, black or slate values. Slate (A33) is tested twice, which does not
            ' change the outcome.
            If Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserProperty, .QV4_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserProperty, .QV4_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserProperty, .QV4_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-33 gentek slate" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.UserProperty, .QV5_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.UserProperty, .QV5_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.UserProperty, .QV5_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-33 gentek slate" Then
                ' The 450 here matches the table argument passed to LookupAttribute two lines
                ' down.
                BOMRuleA.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
                ' This read uses RuleSections.Answer, while the color tests use RuleSections.None.
                TempBaseColor = CSRuleVariableValue(BOMRuleA, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.UserProperty, .QV6_BaseColor_BaseColorAnswer, RuleSections.Answer, "Base Color", "Base Color"))
                ' DirectCast throws InvalidCastException if this instance is not a VSAPKLibrary.
                ' Whatever the lookup returns is appended unchanged, including an empty result.
                RuleValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(TempBaseColor, String.Empty, String.Empty, "450")
                TargetValue = TargetValue & RuleValue
                AddHistoryLogEntryLookupTableRule(70498, TargetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueLookupTable, BomHistoryTargets.Value, "Slider PVC Base Color Code")

            End If
            ' The test below covers the same set of excluded colors as the lookup rule, without
            ' the repeated Slate entry. So the lookup segment and V are both appended, or neither
            ' is.
            BOMRuleA.SetMainProperties(84350, 0, 889, 0, 0, 0)

            If Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserProperty, .QV4_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserProperty, .QV4_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserProperty, .QV4_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-33 gentek slate" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.UserProperty, .QV5_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.UserProperty, .QV5_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black" AndAlso Not CSRuleVariableValue(BOMRuleA, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.UserProperty, .QV5_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-33 gentek slate" Then
                ' In the neutral case the result is A---, then the looked-up base color code, then
                ' V, and finally TAC--L from the last rule.
                RuleValue = "V"
                TargetValue = TargetValue & RuleValue
                AddHistoryLogEntryStandardValueRule(84350, TargetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueLookupTable, BomHistoryTargets.Value, "V")

            End If
            BOMRuleA.SetMainProperties(70499, 0, 889, 0, 0, 0)

            ' Black matches on paint color, on exterior color, or on either black aluminum base
            ' color. Any one of them is enough to append BK.
            If CSRuleVariableValue(BOMRuleA, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserProperty, .QV4_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(BOMRuleA, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.UserProperty, .QV5_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)" OrElse CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" Then
                RuleValue = "BK"
                TargetValue = TargetValue & RuleValue
                AddHistoryLogEntryStandardValueRule(70499, TargetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueLookupTable, BomHistoryTargets.Value, "BK")

            End If
            ' The brown, black and slate rules are checked one after another, not as an Else
            ' chain. A window whose paint answer is black and whose exterior answer is slate gets
            ' BKSL.
            BOMRuleA.SetMainProperties(70500, 0, 889, 0, 0, 0)

            ' Example: paint color A-19 gentek commercial brown, with no black or slate answer,
            ' fails the neutral test and matches only here. The result is A---BRTAC--L.
            If CSRuleVariableValue(BOMRuleA, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserProperty, .QV4_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(BOMRuleA, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.UserProperty, .QV5_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
                RuleValue = "BR"
                TargetValue = TargetValue & RuleValue
                AddHistoryLogEntryStandardValueRule(70500, TargetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueLookupTable, BomHistoryTargets.Value, "BR")

            End If
            ' Unlike black and brown, slate is checked against a single aluminum base color value,
            ' Slate (A33).
            BOMRuleA.SetMainProperties(86335, 0, 889, 0, 0, 0)

            ' Any color that passes one of these three tests also fails the neutral test above,
            ' because all of these values are in its exclusion list. So BK, BR or SL never appears
            ' with V.
            If CSRuleVariableValue(BOMRuleA, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserProperty, .QV4_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-33 gentek slate" OrElse CSRuleVariableValue(BOMRuleA, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.UserProperty, .QV5_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-33 gentek slate" OrElse CSRuleVariableValue(BOMRuleA, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserProperty, .QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" Then
                RuleValue = "SL"
                TargetValue = TargetValue & RuleValue
                AddHistoryLogEntryStandardValueRule(86335, TargetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueLookupTable, BomHistoryTargets.Value, "SL")

            End If
            ' The closing segment is appended whatever the colors are, so every result ends with
            ' TAC--L.
            If True Then
                RuleValue = "TAC--L"
                TargetValue = TargetValue & RuleValue
                ' No SetMainProperties call comes before this rule, so BOMRuleA still holds the
                ' number set for the slate rule when this entry is logged under 70501.
                AddHistoryLogEntryStandardValueRule(70501, TargetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueLookupTable, BomHistoryTargets.Value, "TAC--L")
            End If
        End With

        ' The returned string is at least A---TAC--L. It grows with the lookup text and V, or with
        ' one or more of BK, BR and SL.
        Return TargetValue
    End Function
#End Region
#End Region
End Class
