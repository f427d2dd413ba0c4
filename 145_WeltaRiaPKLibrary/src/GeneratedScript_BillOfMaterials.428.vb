' Builds part-ID strings for window bill-of-materials entries, with one private method per case
' number, from the answers recorded on a window. Each case method seeds a value, then runs its
' rules in a fixed order, appending literal codes, table lookups or custom-function results, so
' the order of the blocks is the order of the text in the result. After every change it writes a
' history entry carrying the rule ID, the running value and the applied text, using Add when the
' value is replaced and UpdateAppend or Prepend when it is extended. Case 446 routes instead to
' helper methods that take the running value by value and return the new one, while custom
' conditions are evaluated at most once and cached on the shared WindowInfo object.
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Windows "
    ''' <summary>
    ''' Builds the part ID for case 452 in four parts: the prefix "BV__"; then either a color code
    ''' looked up from the base-color answer, or one color suffix chosen by series and exterior
    ''' color; then "VTHFX"; then "-2" for series 24. Example: series 24 with Paint "Exterior" and
    ''' Exterior Color "A-23 gentek black" skips the lookup, VW and WH blocks, appends "BK", and
    ''' returns "BV__BKVTHFX-2". With Paint not "Exterior" and series 5, it returns "BV__" plus the
    ''' lookup result plus "VTHFX".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case452(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' A single BOMRule carrying the window, wrapping and grille app is shared by every rule
        ' below and passed to each CSRuleVariableValue call. Each rule re-stamps its own IDs on it
        ' before asking.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        Dim v2 As String = String.Empty
        Dim rc As String = String.Empty
        ' winProps supplies the series ID and the raw question answers that each RuleVariable
        ' wraps for evaluation.
        Dim winProps As New WindowInfo_WNPC452(oWindow)

        ' The seed always runs and uses = rather than &=, so it starts the string. Its history
        ' entry is logged as Add, while every later step is UpdateAppend.
        If True Then
            rc = "BV__"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(68630, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "BV__")
        End If
        ' SetMainProperties is called before each conditional rule so the rule carries that rule's
        ' ID while it is evaluated. The same ID is the first argument of the matching history
        ' entry, so the two must change together.
        oRule.SetMainProperties(87334, 0, 0, 452, 0, 0)
        If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior") Then
            ' Runs only when Paint is not "Exterior". The lookup properties are set on the rule
            ' before the base-color answer is read, and that answer is then the key passed to
            ' LookupAttribute with table key "501"; the result is appended as returned.
            oRule.SetLookupProperties(413, 501, "Slider Wide Sash Aluminum Color Codes")
            v2 = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            rc = Me.DataAccess.LookupAttribute(v2, String.Empty, String.Empty, "501")
            ReturnValue &= rc
            AddHistoryLogEntryLookupTableRule(87334, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "Slider Wide Sash Aluminum Color Codes")
        End If
        oRule.SetMainProperties(89777, 0, 0, 452, 0, 0)
        ' The condition reads as: the series is not 24 and Paint is "Exterior". The three nested
        ' checks then exclude the brown, black and slate colors, so "VW" is the fallback suffix
        ' for any other exterior color outside series 24.
        If Not ((winProps.iSeriesID = 24) OrElse Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior")) Then
            If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
                If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
                    If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-33 gentek slate") Then
                        rc = "VW"
                        ReturnValue &= rc
                        AddHistoryLogEntryStandardValueRule(89777, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "VW")
                    End If
                End If
            End If
        End If
        ' This mirrors the previous rule for series 24, giving "WH" as its fallback suffix.
        ' Together with the three rules that follow, an exterior-painted window gets exactly one
        ' of VW, WH, BR, BK or SL, provided the answers compare the same way on each call.
        oRule.SetMainProperties(89778, 0, 0, 452, 0, 0)
        If (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior") Then
            If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
                If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
                    If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-33 gentek slate") Then
                        rc = "WH"
                        ReturnValue &= rc
                        AddHistoryLogEntryStandardValueRule(89778, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "WH")
                    End If
                End If
            End If
        End If
        ' These three rules map the named exterior colors to BR, BK and SL for any series. They
        ' cover exactly the cases that the VW and WH rules exclude.
        oRule.SetMainProperties(87337, 0, 0, 452, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior") Then
            If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
                rc = "BR"
                ReturnValue &= rc
                AddHistoryLogEntryStandardValueRule(87337, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "BR")
            End If
        End If
        oRule.SetMainProperties(87338, 0, 0, 452, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior") Then
            If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
                rc = "BK"
                ReturnValue &= rc
                AddHistoryLogEntryStandardValueRule(87338, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "BK")
            End If
        End If
        oRule.SetMainProperties(87339, 0, 0, 452, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior") Then
            If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-33 gentek slate") Then
                rc = "SL"
                ReturnValue &= rc
                AddHistoryLogEntryStandardValueRule(87339, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "SL")
            End If
        End If
        ' Always appended after any color code and logged under its own rule ID. This step and the
        ' next call no SetMainProperties because they read no rule variables.
        If True Then
            rc = "VTHFX"
            ReturnValue &= rc
            AddHistoryLogEntryStandardValueRule(68632, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "VTHFX")
        End If
        ' "-2" is the last segment, so for series 24 the result always ends in "-2".
        If (winProps.iSeriesID = 24) Then
            rc = "-2"
            ReturnValue &= rc
            AddHistoryLogEntryStandardValueRule(89065, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "-2")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Case 444 has no conditions: it always returns "ASTAPLE5/8" and logs a single Add entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case444(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty

        If True Then
            rc = "ASTAPLE5/8"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(67844, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "ASTAPLE5/8")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Case 445 yields "T---PRCSB" only for series 1. For any other series, no history entry is
    ''' logged and an empty string is returned.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case445(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim winProps As New WindowInfo_WNPC445(oWindow)

        If (winProps.iSeriesID = 1) Then
            rc = "T---PRCSB"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(67847, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "T---PRCSB")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Case 446 picks one of two custom-function branches by whether the base product type contains
    ''' "Sliding", ignoring case. The result comes wholly from the chosen helper.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case446(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        Dim winProps As New WindowInfo_WNPC446(oWindow)
        ' The lookup attributes built from the window and assembly are what the custom functions
        ' and custom conditions in the helpers receive.
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' True only when sBasePType is non-empty and contains "Sliding" in any letter case, e.g.
        ' "Double Sliding". The null check comes first, so IndexOf is never called on Nothing.
        If Not (String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0) Then
            ReturnValue = GetWindowPartIDValue_Case446_R70397(AssemblyID, PartID, ReturnValue, oRule, winProps, oAttributes)
        End If
        ' This is the exact complement of the test above, so exactly one helper runs. A missing or
        ' empty type, or one without "Sliding", goes to R70399. Each helper replaces the empty
        ' ReturnValue rather than appending to it.
        If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ReturnValue = GetWindowPartIDValue_Case446_R70399(AssemblyID, PartID, ReturnValue, oRule, winProps, oAttributes)
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Sliding branch: starts from a custom-function value, may prefix "PTO" for Prime LowE glass
    ''' with triple sealed glazing, and may finally replace everything with "PTO_GLASS". rc arrives
    ''' ByVal, so the caller sees changes only through the return value.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case446_R70397(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC446, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty
        If True Then
            ' The custom function's result replaces rc outright, discarding the incoming value. It
            ' is logged as an Add of a custom-function rule.
            sValue = CustomBOMValue("GETCURRENTAINST800", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(68019, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "GETCURRENTAINST800")
        End If
        oRule.SetMainProperties(90452, 0, 0, 0, 0, 0)
        ''                Glass Type = Prime LowE
        ''                AND Glazing Method = Triple - Sealed Unit
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Glass, "Glass", "Glass Type")) = "Prime LowE") Then
            If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV3_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Triple - Sealed Unit") Then
                rc = GetWindowPartIDValue_Case446_R90452(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
            End If
        End If
        ' The CFNotSet flag marks that this custom condition has not yet been computed for this
        ' winProps. Computing it once and clearing the flag lets later calls on the same object
        ' reuse the cached answer.
        If winProps.CFNotSet_AcI799Cpto Then
            winProps.CF_AcI799Cpto = CustomCondition("AcI799Cpto", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI799Cpto = False
        End If
        ' When the condition holds, "PTO_GLASS" replaces rc completely, including any "PTO" prefix
        ' added above. Example: a custom value "X" with the prefix becomes "PTOX", then
        ' "PTO_GLASS" if AcI799Cpto is true.
        If winProps.CF_AcI799Cpto Then
            sValue = "PTO_GLASS"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(68044, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "PTO_GLASS")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Prepends "PTO" to the running value only when the "ISINSTEND800|-366" condition holds and
    ''' the "IsInstLength800&gt;13" condition does not; otherwise rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case446_R90452(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC446, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty
        ' This uses the same cache-once pattern as R70397: the flag is cleared after the first
        ' evaluation, so repeated calls with the same winProps do not run CustomCondition again.
        If winProps.CFNotSet_ISINSTEND800366 Then
            winProps.CF_ISINSTEND800366 = CustomCondition("ISINSTEND800|-366", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_ISINSTEND800366 = False
        End If
        If winProps.CF_ISINSTEND800366 Then
            ' The second condition is evaluated and cached only when the first is true. Otherwise
            ' its flag stays set and its value is never computed.
            If winProps.CFNotSet_IsInstLength80013 Then
                winProps.CF_IsInstLength80013 = CustomCondition("IsInstLength800>13", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength80013 = False
            End If
            If Not winProps.CF_IsInstLength80013 Then
                sValue = "PTO"
                ' The text is prefixed, not appended, so the history action is Prepend; e.g. rc
                ' "X" becomes "PTOX".
                rc = sValue & rc
                AddHistoryLogEntryStandardValueRule(90451, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Prepend, BomHistoryTargets.Part, "PTO")
            End If
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Non-sliding branch: the result is just the "GETCURRENTAINST876" custom-function value, which
    ''' replaces the incoming rc; no conditions apply.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case446_R70399(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC446, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty
        If True Then
            sValue = CustomBOMValue("GETCURRENTAINST876", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(70398, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "GETCURRENTAINST876")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Has the same structure as case 452, with the prefix "BH__", its own rule IDs and the
    ''' terminal code "ESH-CUT". Instead of appending "-2", series 24 hands the running value to
    ''' R89753, whose return becomes the result. Example: series 3 with Paint "Exterior" and
    ''' Exterior Color "A-33 gentek slate" skips the lookup, VW and WH, appends "SL", and yields
    ''' "BH__SLESH-CUT".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case447(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        Dim v2 As String = String.Empty
        Dim rc As String = String.Empty
        Dim winProps As New WindowInfo_WNPC447(oWindow)

        If True Then
            rc = "BH__"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(68567, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "BH__")
        End If
        oRule.SetMainProperties(87315, 0, 0, 447, 0, 0)
        If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior") Then
            ' Uses the same lookup properties and table key "501" as case 452, so both cases take
            ' their non-exterior color codes from the same table.
            oRule.SetLookupProperties(413, 501, "Slider Wide Sash Aluminum Color Codes")
            v2 = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            rc = Me.DataAccess.LookupAttribute(v2, String.Empty, String.Empty, "501")
            ReturnValue &= rc
            AddHistoryLogEntryLookupTableRule(87315, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "Slider Wide Sash Aluminum Color Codes")
        End If
        oRule.SetMainProperties(89771, 0, 0, 447, 0, 0)
        ' As in case 452, this is true only for a series other than 24 with Paint "Exterior". "VW"
        ' is then appended unless the exterior color is one of the three named ones.
        If Not ((winProps.iSeriesID = 24) OrElse Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior")) Then
            If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
                If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
                    If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-33 gentek slate") Then
                        rc = "VW"
                        ReturnValue &= rc
                        AddHistoryLogEntryStandardValueRule(89771, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "VW")
                    End If
                End If
            End If
        End If
        oRule.SetMainProperties(89772, 0, 0, 447, 0, 0)
        If (winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior") Then
            If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
                If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
                    If Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-33 gentek slate") Then
                        rc = "WH"
                        ReturnValue &= rc
                        AddHistoryLogEntryStandardValueRule(89772, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "WH")
                    End If
                End If
            End If
        End If
        oRule.SetMainProperties(87317, 0, 0, 447, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior") Then
            If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
                rc = "BR"
                ReturnValue &= rc
                AddHistoryLogEntryStandardValueRule(87317, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "BR")
            End If
        End If
        oRule.SetMainProperties(87318, 0, 0, 447, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior") Then
            If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
                rc = "BK"
                ReturnValue &= rc
                AddHistoryLogEntryStandardValueRule(87318, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "BK")
            End If
        End If
        oRule.SetMainProperties(87319, 0, 0, 447, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Color_Finish, "Color / Finish", "Paint")) = "Exterior") Then
            If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_Finish, "Color / Finish", "Exterior Color")) = "A-33 gentek slate") Then
                rc = "SL"
                ReturnValue &= rc
                AddHistoryLogEntryStandardValueRule(87319, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "SL")
            End If
        End If
        ' Always appended after the prefix and any color segment, so every case-447 value contains
        ' "ESH-CUT" in that position.
        If True Then
            rc = "ESH-CUT"
            ReturnValue &= rc
            AddHistoryLogEntryStandardValueRule(68569, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateAppend, BomHistoryTargets.Part, "ESH-CUT")
        End If
        ' Series 24 is the only case in which the running value leaves this method for further
        ' processing. The helper receives it together with the shared rule and winProps, and its
        ' return replaces ReturnValue.
        If winProps.iSeriesID = 24 Then
            ReturnValue = GetWindowPartIDValue_Case447_R89753(AssemblyID, PartID, ReturnValue, oRule, winProps)
        End If
        Return ReturnValue
    End Function
#End Region

End Class
