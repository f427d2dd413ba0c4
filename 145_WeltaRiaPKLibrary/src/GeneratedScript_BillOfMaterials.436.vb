' Builds part-number strings for window assemblies in cases 403, 404 and 405 by testing series IDs
' and configuration answers, then joining fixed code fragments into a result string. The 404 and
' 405 entry methods each wrap the source window in a BOMRule and a window-properties object; case
' 404 also creates lookup attributes. They pass these, together with the growing result string,
' down into rule methods that either replace that string or append to it. Each fragment is logged
' through AddHistoryLogEntry… with its rule number and whether it replaced (AddOnly) or appended
' (AppendAfter) the string. Assembly-name custom conditions are evaluated on first need and cached
' on winProps through paired CF_/CFNotSet_ members. When no series test matches, an entry method
' returns String.Empty.
Imports ZALDETIA.DataDictionary
Imports ZALDETIA.DataDictionary.TranslatedText
Imports WeltaRia.BillOfMaterialTypes

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Part Macros "
    ''' <summary>
    ''' Builds the case-403 code from a fixed prefix, an optional color letter, "VWH", and a series
    ''' suffix; for series other than 19 and 24 it also adds a dash and a custom value. Example:
    ''' base color "Cream White #137" with series 5 goes "BH__" → "BH__C" → "BH__CVWH" →
    ''' "BH__CVWHS", and R68858 then appends "-" plus the custom value. "White #141" with series 19
    ''' gives "BH__WVWHH-3".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case403_R68850(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC403, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim myValue As String = String.Empty
        Dim branch As Boolean

        branch = True
        If branch Then
            myValue = "BH__"
            ' This is a plain assignment, logged as AddOnly, so whatever rc the caller passed in
            ' is discarded and the result always starts with "BH__".
            rc = myValue
            AddHistoryLogEntryStandardValueRule(68849, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddOnly, BomHistoryTargets.SystemPart, "BH__")
        End If

        ' oRule's main properties are set to this rule number, with case 403, before the base
        ' color answer is read for the rule. Rule 68849 above reads no answer and sets none.
        oRule.SetMainProperties(68851, 0, 0, 403, 0, 0)
        ' The color tests are exact string matches against one answer. A base color other than
        ' these two adds no letter, so the code runs straight from "BH__" to "VWH", and at most
        ' one of "C" or "W" is ever added.
        branch = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.ComboBox, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BlankSection, "Base Color", "Base Color")) = "Cream White #137")
        If branch Then
            myValue = "C"
            rc = rc & myValue
            AddHistoryLogEntryStandardValueRule(68851, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendAfter, BomHistoryTargets.SystemPart, "C")
        End If

        oRule.SetMainProperties(68852, 0, 0, 403, 0, 0)
        branch = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.ComboBox, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BlankSection, "Base Color", "Base Color")) = "White #141")
        If branch Then
            myValue = "W"
            rc = rc & myValue
            AddHistoryLogEntryStandardValueRule(68852, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendAfter, BomHistoryTargets.SystemPart, "W")
        End If

        ' Always true, so "VWH" follows the color letter (or "BH__" directly) for every window in
        ' this case.
        branch = True
        If branch Then
            myValue = "VWH"
            rc = rc & myValue
            AddHistoryLogEntryStandardValueRule(68853, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendAfter, BomHistoryTargets.SystemPart, "VWH")
        End If

        ' The two steps reduce to "series is neither 19 nor 24". branch starts true only when the
        ' series isn't 19, and the OrElse then clears it for 24. For example, series 19 → False,
        ' 24 → False, 7 → True.
        branch = (winProps.iSeriesID <> 19)
        If Not branch OrElse winProps.iSeriesID = 24 Then
            branch = False
        Else
            branch = True
        End If
        If branch Then
            myValue = "S"
            rc = rc & myValue
            AddHistoryLogEntryStandardValueRule(68854, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendAfter, BomHistoryTargets.SystemPart, "S")
        End If

        ' This is the exact complement of the test above, so for any series ID exactly one of "S"
        ' or "H-3" is appended.
        branch = (winProps.iSeriesID = 19)
        If Not branch Then
            branch = (winProps.iSeriesID = 24)
        End If
        If branch Then
            myValue = "H"
            rc = rc & myValue
            AddHistoryLogEntryStandardValueRule(68855, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendAfter, BomHistoryTargets.SystemPart, "H")
            ' "-3" is appended right after "H" but logged under its own rule number 84352, so the
            ' history shows two separate entries.
            myValue = "-3"
            rc = rc & myValue
            AddHistoryLogEntryStandardValueRule(84352, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendAfter, BomHistoryTargets.SystemPart, "-3")
        End If

        ' This repeats the "S" test, so every window that received "S" also gets the R68858
        ' suffix, while series 19 and 24 end at "H-3".
        branch = (winProps.iSeriesID <> 19)
        If Not branch OrElse winProps.iSeriesID = 24 Then
            branch = False
        Else
            branch = True
        End If
        If branch Then
            rc = GetWindowPartIDValue_Case403_R68858(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends "-" and then the value of the custom BOM function GETCURRENTAINST804 for these
    ''' lookup attributes. The two fragments are logged separately, the second as a custom-function
    ''' rule. It is reached only from R68850 for series other than 19 and 24.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case403_R68858(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC403, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim myValue As String = String.Empty
        Dim branch As Boolean

        branch = True
        If branch Then
            myValue = "-"
            rc = rc & myValue
            AddHistoryLogEntryStandardValueRule(68856, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendAfter, BomHistoryTargets.SystemPart, "-")
            ' The custom function's return is concatenated as is; if it is an empty string the
            ' code simply ends with "-".
            myValue = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc = rc & myValue
            AddHistoryLogEntryCustomFunctionRule(68857, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendAfter, BomHistoryTargets.SystemPart, "GETCURRENTAINST804")
        End If

        Return rc
    End Function
#End Region

#Region " Part Macros "
    ''' <summary>
    ''' Entry for case 404: only series 1 and 18 produce a value, and every other series returns
    ''' String.Empty. The BOMRule, winProps and oAttributes created here are handed to each rule
    ''' method below, so all of them read the same window context.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case404(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim SourceGrilleapp As WeltaRia.AGrilleApp = Nothing

        ' SourceWindow is dereferenced here before any test, so it must not be Nothing.
        SourceWrapping = SourceWindow.ParentWrapping
        SourceGrilleapp = SourceWindow.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = SourceWindow
        oRule.Wrapping = SourceWrapping
        oRule.GrilleApp = SourceGrilleapp
        Dim winProps As New WindowInfo_WNPC404(SourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim branch As Boolean

        ' Series 1 or 18: the OrElse-style fallback makes this a simple "either ID" test.
        branch = (winProps.iSeriesID = 1)
        If Not branch Then
            branch = (winProps.iSeriesID = 18)
        End If
        If branch Then
            rc = GetWindowPartIDValue_Case404_R68238(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Starts the value with "A" and may append a glazing-vinyl suffix via R74267. It may then
    ''' replace the whole value with a "T---…GLZSI" code via R70647 (series 18) or R70645 (series
    ''' 1). Example: series 1, glazing method "Double - Sealed Unit", interior row present, exterior
    ''' row absent, vinyl color "White". Rule 74267 passes through its interior path, giving
    ''' "A---WHGLZTH". Both paths of rule 70645 exclude "Double - Sealed Unit", so the result stays
    ''' "A---WHGLZTH".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case404_R68238(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC404, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim myValue As String = String.Empty
        Dim branch As Boolean

        branch = True
        If branch Then
            myValue = "A"
            ' Assigned, not appended, so any rc passed in by the entry method is dropped.
            rc = myValue
            AddHistoryLogEntryStandardValueRule(87069, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddOnly, BomHistoryTargets.SystemPart, "A")
        End If

        ' Rule 74267 holds when the glazing method is neither "Single Exterior & Interior" nor
        ' "Interior Set Only, Single" and the assembly name has an exterior row. It also holds
        ' when the method is none of "Thermo Exterior Single Interior", "Exterior Set Only,
        ' Single" or "Single Exterior & Interior" and the name has an interior row.
        oRule.SetMainProperties(74267, 0, 0, 0, 0, 0)
        branch = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) <> "Single Exterior & Interior")
        ' Each "If Not branch OrElse answer = X" step keeps branch true only if it was already
        ' true and the answer isn't X, so a chain of these is an AND of "not equal" tests. OrElse
        ' skips the answer lookup once branch is false.
        If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Interior Set Only, Single" Then
            branch = False
        Else
            branch = True
        End If
        If branch Then
            ' The custom condition is called only when the CFNotSet flag is still set. Clearing
            ' the flag after storing the result lets every later check in this method reuse the
            ' cached value instead of calling CustomCondition again.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            branch = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' The exterior path failed, whether on glazing method or on the custom condition, so the
        ' interior path is tried next.
        If Not branch Then
            branch = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) <> "Thermo Exterior Single Interior")
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Exterior Set Only, Single" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Single Exterior & Interior" Then
                branch = False
            Else
                branch = True
            End If
            If branch Then
                ' Only reached when the glazing tests pass, so the interior-row condition is never
                ' computed for excluded methods.
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                branch = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If branch Then
            ' R74267 appends, so the "A" set above stays at the front.
            rc = GetWindowPartIDValue_Case404_R74267(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Rule 70647 applies only to series 18. It holds with an interior row when the method is
        ' no sealed unit (Laminated, Double, Triple), not "Interior Set Only, Thermo" and not
        ' "Thermo Exterior & Interior". It also holds with an exterior row when the method is no
        ' sealed unit, not either Thermo option and not "Interior Set Only, Single".
        oRule.SetMainProperties(70647, 0, 0, 0, 0, 0)
        ' Testing the series first means a series-1 window gets branch = False without the glazing
        ' answer being read.
        If Not (winProps.iSeriesID = 18) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Laminated - Sealed Unit" Then
            branch = False
        Else
            branch = True
        End If
        If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Double - Sealed Unit" Then
            branch = False
        Else
            branch = True
        End If
        If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Triple - Sealed Unit" Then
            branch = False
        Else
            branch = True
        End If
        If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Interior Set Only, Thermo" Then
            branch = False
        Else
            branch = True
        End If
        If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" Then
            branch = False
        Else
            branch = True
        End If
        If branch Then
            ' If rule 74267's block already evaluated the interior-row condition, the cached value
            ' is used here and CustomCondition is not called again.
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            branch = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        ' For a series other than 18 the fallback fails on its first test too, so neither custom
        ' condition is evaluated for series 1 in this block.
        If Not branch Then
            If Not (winProps.iSeriesID = 18) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Triple - Sealed Unit" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Laminated - Sealed Unit" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Double - Sealed Unit" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Interior Set Only, Single" Then
                branch = False
            Else
                branch = True
            End If
            If branch Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                branch = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If branch Then
            ' R70647 assigns rather than appends, so when it matches, the "A" prefix and any
            ' suffix from rule 74267 are discarded.
            rc = GetWindowPartIDValue_Case404_R70647(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Rule 70645 repeats rule 70647's tests for series 1, with the interior-path list in a
        ' different order. Since a window's series cannot be both 1 and 18, at most one of the two
        ' replacements runs.
        oRule.SetMainProperties(70645, 0, 0, 0, 0, 0)
        If Not (winProps.iSeriesID = 1) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Laminated - Sealed Unit" Then
            branch = False
        Else
            branch = True
        End If
        If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Double - Sealed Unit" Then
            branch = False
        Else
            branch = True
        End If
        If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Triple - Sealed Unit" Then
            branch = False
        Else
            branch = True
        End If
        If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Interior Set Only, Thermo" Then
            branch = False
        Else
            branch = True
        End If
        If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" Then
            branch = False
        Else
            branch = True
        End If
        If branch Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            branch = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If Not branch Then
            ' As in rule 70647's block, a non-matching series fails here before any glazing answer
            ' or custom condition is read.
            If Not (winProps.iSeriesID = 1) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Laminated - Sealed Unit" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Triple - Sealed Unit" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Double - Sealed Unit" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Thermo Exterior & Interior" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" Then
                branch = False
            Else
                branch = True
            End If
            If Not branch OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.BlankSection, "Glass", "Glazing Method")) = "Interior Set Only, Single" Then
                branch = False
            Else
                branch = True
            End If
            If branch Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                branch = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If branch Then
            ' If this matches, the value becomes one of the R70645 codes and nothing from the "A"
            ' path survives.
            rc = GetWindowPartIDValue_Case404_R70645(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends the glazing-vinyl code to "A": "---BKGLZTH" when the answer equals "Black", and
    ''' "---WHGLZTH" for any other answer, including an empty one. The two tests are complements, so
    ''' one fragment is added per call.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case404_R74267(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC404, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim myValue As String = String.Empty
        Dim branch As Boolean

        ' Each color test gets its own rule number on oRule, with case 404, before the answer is
        ' read.
        oRule.SetMainProperties(66994, 0, 0, 404, 0, 0)
        branch = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.ComboBox, winProps.QV4_ColorFinish_GlazingVinylColorAnswer, RuleSections.BlankSection, "Color / Finish", "Glazing Vinyl Color")) <> "Black")
        If branch Then
            myValue = "---WHGLZTH"
            rc = rc & myValue
            AddHistoryLogEntryStandardValueRule(66994, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendAfter, BomHistoryTargets.SystemPart, "---WHGLZTH")
        End If

        oRule.SetMainProperties(74268, 0, 0, 404, 0, 0)
        branch = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.ComboBox, winProps.QV4_ColorFinish_GlazingVinylColorAnswer, RuleSections.BlankSection, "Color / Finish", "Glazing Vinyl Color")) = "Black")
        If branch Then
            myValue = "---BKGLZTH"
            rc = rc & myValue
            AddHistoryLogEntryStandardValueRule(74268, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendAfter, BomHistoryTargets.SystemPart, "---BKGLZTH")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' For series 18, replaces rc entirely with "T---WHGLZSI" or "T---BKGLZSI" depending on whether
    ''' the vinyl color answer is "Black". Both are logged as AddOnly, under rules 70646 and 74265.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case404_R70647(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC404, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim myValue As String = String.Empty
        Dim branch As Boolean

        oRule.SetMainProperties(70646, 0, 0, 404, 0, 0)
        branch = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.ComboBox, winProps.QV4_ColorFinish_GlazingVinylColorAnswer, RuleSections.BlankSection, "Color / Finish", "Glazing Vinyl Color")) <> "Black")
        If branch Then
            myValue = "T---WHGLZSI"
            ' Assignment, so the incoming "A…" value is thrown away rather than extended.
            rc = myValue
            AddHistoryLogEntryStandardValueRule(70646, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddOnly, BomHistoryTargets.SystemPart, "T---WHGLZSI")
        End If

        oRule.SetMainProperties(74265, 0, 0, 404, 0, 0)
        branch = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.ComboBox, winProps.QV4_ColorFinish_GlazingVinylColorAnswer, RuleSections.BlankSection, "Color / Finish", "Glazing Vinyl Color")) = "Black")
        If branch Then
            myValue = "T---BKGLZSI"
            ' The two tests are complements, so this assignment and the one above never both take
            ' effect for the same answer.
            rc = myValue
            AddHistoryLogEntryStandardValueRule(74265, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddOnly, BomHistoryTargets.SystemPart, "T---BKGLZSI")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Produces the same two codes as R70647, but for series 1 and logged under rule numbers 66995
    ''' and 74266. The history therefore shows which series path chose the code.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case404_R70645(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC404, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim myValue As String = String.Empty
        Dim branch As Boolean

        oRule.SetMainProperties(66995, 0, 0, 404, 0, 0)
        branch = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.ComboBox, winProps.QV4_ColorFinish_GlazingVinylColorAnswer, RuleSections.BlankSection, "Color / Finish", "Glazing Vinyl Color")) <> "Black")
        If branch Then
            myValue = "T---WHGLZSI"
            ' As in R70647, the value is replaced, not appended to.
            rc = myValue
            AddHistoryLogEntryStandardValueRule(66995, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddOnly, BomHistoryTargets.SystemPart, "T---WHGLZSI")
        End If

        oRule.SetMainProperties(74266, 0, 0, 404, 0, 0)
        branch = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.ComboBox, winProps.QV4_ColorFinish_GlazingVinylColorAnswer, RuleSections.BlankSection, "Color / Finish", "Glazing Vinyl Color")) = "Black")
        If branch Then
            myValue = "T---BKGLZSI"
            rc = myValue
            AddHistoryLogEntryStandardValueRule(74266, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddOnly, BomHistoryTargets.SystemPart, "T---BKGLZSI")
        End If

        Return rc
    End Function
#End Region

#Region " Part Macros "
    ''' <summary>
    ''' Entry for case 405: builds the same BOMRule and window-properties context as case 404 but
    ''' creates no lookup attributes. Series 1 goes to R67066, and every other series returns
    ''' String.Empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case405(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim SourceGrilleapp As WeltaRia.AGrilleApp = Nothing

        SourceWrapping = SourceWindow.ParentWrapping
        SourceGrilleapp = SourceWindow.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = SourceWindow
        oRule.Wrapping = SourceWrapping
        oRule.GrilleApp = SourceGrilleapp
        Dim winProps As New WindowInfo_WNPC405(SourceWindow)

        Dim branch As Boolean

        ' Only series 1 produces a value in this case.
        branch = (winProps.iSeriesID = 1)
        If branch Then
            rc = GetWindowPartIDValue_Case405_R67066(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc
    End Function
#End Region
End Class
