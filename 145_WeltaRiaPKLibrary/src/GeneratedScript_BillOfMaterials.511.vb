' Builds bill-of-materials part-number strings for window items, with one function per numbered
' case. Each case function binds a BOMRule to the window, its parent wrapping and its grille app,
' then takes answers from a WindowInfo_WNPCnn object built from the window. It reads those answers
' through CSRuleVariableValue or CustomCondition and then replaces, appends or prefixes fixed
' fragments. Every change is written to the history log together with the whole string built so
' far. The _R helpers take the partial string and return it extended, so the caller has to assign
' their result back. Order matters because a later Set_Item step discards everything built before
' it.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials : Inherits NonCS_BillOfMaterials
#Region "Generated Code"
    ''' <summary>
    ''' Appends a colour suffix to rc and returns the extended string; rc is ByVal, so the caller
    ''' only sees the suffix through the return value. The suffix is "BR" when the interior or the
    ''' paint answer is the commercial brown, and "BK" when either is the black. Rule 88291 appends
    ''' "W" only when none of the four comparisons matches, so "W" is never added alongside "BR" or
    ''' "BK". Example: interior "A-23 gentek black" and any other paint colour gives rc &amp; "BK".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case48_R85028(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC48) As String
        Dim returnValue As String = String.Empty
        Dim bCondition As Boolean
        ' SetMainProperties is called again before each condition, so CSRuleVariableValue reads
        ' the oRule settings for that step; the same number is then passed to the history entry.
        oRule.SetMainProperties(85020, 0, 0, 48, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_InteriorColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV16_ColorFinish_InteriorColorAnswer, RuleSections.WindowInfo, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.WindowInfo, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"
        If bCondition Then
            returnValue = "BR"
            rc = rc & returnValue
            AddHistoryLogEntryStandardValueRule(85020, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "BR")
        End If

        oRule.SetMainProperties(85021, 0, 0, 48, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_InteriorColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV16_ColorFinish_InteriorColorAnswer, RuleSections.WindowInfo, "Color / Finish", "Interior Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.WindowInfo, "Color / Finish", "Paint Color")) = "A-23 gentek black"
        If bCondition Then
            returnValue = "BK"
            rc = rc & returnValue
            AddHistoryLogEntryStandardValueRule(85021, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "BK")
        End If

        ' The "W" fallback repeats the brown and black tests in negated form instead of using an
        ' Else, so these values must stay in step with the two rules above.
        oRule.SetMainProperties(88291, 0, 0, 48, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.WindowInfo, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.WindowInfo, "Color / Finish", "Paint Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_InteriorColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV16_ColorFinish_InteriorColorAnswer, RuleSections.WindowInfo, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_InteriorColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV16_ColorFinish_InteriorColorAnswer, RuleSections.WindowInfo, "Color / Finish", "Interior Color")) <> "A-23 gentek black"
        If bCondition Then
            returnValue = "W"
            rc = rc & returnValue
            AddHistoryLogEntryStandardValueRule(88291, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "W")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Builds the case 49 part number in stages that run in a fixed order. A custom value is taken
    ''' first and may be replaced by "5". Then "2" or "0" is appended. A series-18 aluminium-mesh
    ''' window can have all of that replaced by "60" or "82". Finally "AH" is prefixed and "SCRMESH"
    ''' is appended, plus "A" for series 18 with aluminium mesh. Example: series 18, aluminium mesh,
    ''' AcI789C8 true gives "82" → "AH82SCRMESH" → "AH82SCRMESHA".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case49(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim returnValue As String = String.Empty
        Dim windowObj As AWindow = SourceWindow
        Dim wrappingObj As MIREVELWrapping = Nothing
        Dim gAppObj As AGrilleApp = Nothing
        wrappingObj = windowObj.ParentWrapping
        gAppObj = windowObj.Grilleapp

        ' The rule is bound to the window, wrapping and grille app before any condition runs, so
        ' every CSRuleVariableValue call in this function evaluates against this window.
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = windowObj
        oRule.Wrapping = wrappingObj
        oRule.GrilleApp = gAppObj

        Dim sValue As String = String.Empty
        Dim bCondition As Boolean
        Dim winProps As WindowInfo_WNPC49 = New WindowInfo_WNPC49(windowObj)
        ' oParam is shared by the custom value and by every custom condition below, so they all
        ' see the same window and assembly.
        Dim oParam As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        bCondition = True
        If bCondition Then
            ' Set_Item: the custom function's result is the starting value and may be replaced
            ' outright by the "5" rule below.
            sValue = CustomBOMValue("GETCURRENTAINST789", New NonCS_BillOfMaterials.CustomBOMValueParam(oParam))
            returnValue = sValue
            AddHistoryLogEntryCustomFunctionRule(72012, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "GETCURRENTAINST789")
        End If
        ' The CFNotSet flag works as a cache on winProps: CustomCondition runs only on the first
        ' request for each condition, and later checks reuse the stored CF_ value, so a condition
        ' gives the same answer throughout this call.
        If winProps.CFNotSet_AcI789C4 Then
            winProps.CF_AcI789C4 = CustomCondition("AcI789C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oParam))
            winProps.CFNotSet_AcI789C4 = False
        End If
        bCondition = winProps.CF_AcI789C4
        If bCondition Then
            sValue = "5"
            returnValue = sValue
            AddHistoryLogEntryStandardValueRule(72019, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "5")
        End If
        ' AcI789C8 is read here and again for the "0" rule with the opposite sense, so exactly one
        ' of "2" or "0" is appended.
        If winProps.CFNotSet_AcI789C8 Then
            winProps.CF_AcI789C8 = CustomCondition("AcI789C8", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oParam))
            winProps.CFNotSet_AcI789C8 = False
        End If
        bCondition = winProps.CF_AcI789C8
        If bCondition Then
            sValue = "2"
            returnValue &= sValue
            AddHistoryLogEntryStandardValueRule(72014, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "2")
        End If
        ' At this point the flag is already cleared by the block above, so this re-check only
        ' reuses the cached result.
        If winProps.CFNotSet_AcI789C8 Then
            winProps.CF_AcI789C8 = CustomCondition("AcI789C8", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oParam))
            winProps.CFNotSet_AcI789C8 = False
        End If
        bCondition = Not winProps.CF_AcI789C8
        If bCondition Then
            sValue = "0"
            returnValue &= sValue
            AddHistoryLogEntryStandardValueRule(72016, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "0")
        End If
        ' Rule 72017 needs series 18, "Aluminum Mesh", AcI789C8 false and AcI789C7 false. The
        ' nested Ifs check the custom conditions only after the cheaper tests pass. If it matches,
        ' "60" replaces the whole string built so far.
        oRule.SetMainProperties(72017, 0, 0, 49, 0, 0)
        bCondition = winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenMeshAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV2_Screen_ScreenMeshAnswer, RuleSections.WindowInfo, "Screen", "Screen Mesh")) = "Aluminum Mesh"
        If bCondition Then
            If winProps.CFNotSet_AcI789C8 Then
                winProps.CF_AcI789C8 = CustomCondition("AcI789C8", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oParam))
                winProps.CFNotSet_AcI789C8 = False
            End If
            bCondition = Not winProps.CF_AcI789C8
        End If
        If bCondition Then
            If winProps.CFNotSet_AcI789C7 Then
                winProps.CF_AcI789C7 = CustomCondition("AcI789C7", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oParam))
                winProps.CFNotSet_AcI789C7 = False
            End If
            bCondition = Not winProps.CF_AcI789C7
        End If
        If bCondition Then
            sValue = "60"
            returnValue = sValue
            AddHistoryLogEntryStandardValueRule(72017, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "60")
        End If
        ' Rule 72018 amounts to series 18 and "Aluminum Mesh" and (AcI789C8 or AcI789C7), so it
        ' fires exactly when 72017 did not fire for such a window. Its "82" also replaces the
        ' string.
        oRule.SetMainProperties(72018, 0, 0, 49, 0, 0)
        bCondition = winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenMeshAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV2_Screen_ScreenMeshAnswer, RuleSections.WindowInfo, "Screen", "Screen Mesh")) = "Aluminum Mesh"
        If bCondition Then
            If winProps.CFNotSet_AcI789C8 Then
                winProps.CF_AcI789C8 = CustomCondition("AcI789C8", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oParam))
                winProps.CFNotSet_AcI789C8 = False
            End If
            bCondition = winProps.CF_AcI789C8
        End If
        ' This runs when the first test failed for either reason: it was not series 18 with
        ' aluminium mesh, or AcI789C8 was false. The series and mesh test is repeated so that only
        ' AcI789C7 can make the rule match.
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenMeshAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV2_Screen_ScreenMeshAnswer, RuleSections.WindowInfo, "Screen", "Screen Mesh")) = "Aluminum Mesh"
            If bCondition Then
                If winProps.CFNotSet_AcI789C7 Then
                    winProps.CF_AcI789C7 = CustomCondition("AcI789C7", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oParam))
                    winProps.CFNotSet_AcI789C7 = False
                End If
                bCondition = winProps.CF_AcI789C7
            End If
        End If
        If bCondition Then
            sValue = "82"
            returnValue = sValue
            AddHistoryLogEntryStandardValueRule(72018, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "82")
        End If
        ' Runs every time, after every Set_Item step, so the "AH" prefix and the "SCRMESH" suffix
        ' are never lost. Example: not series 18, AcI789C4 true, AcI789C8 false gives "5" → "50" →
        ' "AH50" → "AH50SCRMESH".
        bCondition = True
        If bCondition Then
            sValue = "AH"
            ' Insert_Item marks the one step that puts a value in front of the existing string
            ' instead of after it.
            returnValue = sValue & returnValue
            AddHistoryLogEntryStandardValueRule(72011, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Insert_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "AH")

            sValue = "SCRMESH"
            returnValue &= sValue
            AddHistoryLogEntryStandardValueRule(72013, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "SCRMESH")
        End If
        ' The last step uses the same series and mesh test as 72017 and 72018, so every series-18
        ' aluminium-mesh result ends in "A".
        oRule.SetMainProperties(69780, 0, 0, 49, 0, 0)
        bCondition = winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenMeshAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV2_Screen_ScreenMeshAnswer, RuleSections.WindowInfo, "Screen", "Screen Mesh")) = "Aluminum Mesh"
        If bCondition Then
            sValue = "A"
            returnValue &= sValue
            AddHistoryLogEntryStandardValueRule(69780, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "A")
        End If
        ' When no custom condition matches and the window is not series 18, the result is the
        ' custom value followed by "0", wrapped in "AH" and "SCRMESH".
        Return returnValue
    End Function
    ''' <summary>
    ''' Always returns "ARSPLINE150"; the rule setup is done the same way as in the other cases, but
    ''' no condition here reads it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case50(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim returnValue As String = String.Empty
        Dim windowObj As AWindow = SourceWindow
        Dim wrappingObj As MIREVELWrapping = Nothing
        Dim gAppObj As AGrilleApp = Nothing
        wrappingObj = windowObj.ParentWrapping
        gAppObj = windowObj.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = windowObj
        oRule.Wrapping = wrappingObj
        oRule.GrilleApp = gAppObj

        Dim sValue As String = String.Empty
        Dim bCondition As Boolean
        bCondition = True
        If bCondition Then
            sValue = "ARSPLINE150"
            returnValue = sValue
            AddHistoryLogEntryStandardValueRule(8116, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "ARSPLINE150")
        End If
        Return returnValue
    End Function
    ''' <summary>
    ''' Sets the part number from the interior frame material. "Wood Inside" gives "HV___PRAMP3" and
    ''' "PVC Capped Inside" gives "HV___WDAMP4". The two comparisons test one answer against
    ''' different strings, so at most one of them fires. If neither matches, String.Empty is
    ''' returned.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case52(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim returnValue As String = String.Empty
        Dim windowObj As AWindow = SourceWindow
        Dim wrappingObj As MIREVELWrapping = Nothing
        Dim gAppObj As AGrilleApp = Nothing
        wrappingObj = windowObj.ParentWrapping
        gAppObj = windowObj.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = windowObj
        oRule.Wrapping = wrappingObj
        oRule.GrilleApp = gAppObj

        Dim sValue As String = String.Empty
        Dim bCondition As Boolean
        Dim winProps As WindowInfo_WNPC52 = New WindowInfo_WNPC52(windowObj)
        oRule.SetMainProperties(85484, 0, 0, 52, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.WindowInfo, "Frame", "Interior Frame Material")) = "Wood Inside"
        If bCondition Then
            sValue = "HV___PRAMP3"
            returnValue = sValue
            AddHistoryLogEntryStandardValueRule(85484, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "HV___PRAMP3")
        End If

        ' Both rules use Set_Item, so had both fired, the later rule's value would have replaced
        ' the earlier one.
        oRule.SetMainProperties(85483, 0, 0, 52, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.WindowInfo, "Frame", "Interior Frame Material")) = "PVC Capped Inside"
        If bCondition Then
            sValue = "HV___WDAMP4"
            returnValue = sValue
            AddHistoryLogEntryStandardValueRule(85483, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "HV___WDAMP4")
        End If

        Return returnValue
    End Function
    ''' <summary>
    ''' Builds the part number by appending only: "HV___V", then an optional colour letter, then
    ''' "APA-", then an optional post-shape letter. Example: "White (#141)", "Continuous-Structural"
    ''' and "Contour" give "HV___VWAPA-C".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case53(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim returnValue As String = String.Empty
        Dim windowObj As AWindow = SourceWindow
        Dim wrappingObj As MIREVELWrapping = Nothing
        Dim gAppObj As AGrilleApp = Nothing
        wrappingObj = windowObj.ParentWrapping
        gAppObj = windowObj.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = windowObj
        oRule.Wrapping = wrappingObj
        oRule.GrilleApp = gAppObj

        Dim sValue As String = String.Empty
        Dim bCondition As Boolean
        Dim winProps As WindowInfo_WNPC53 = New WindowInfo_WNPC53(windowObj)
        ' The base "HV___V" is set with no condition, so every result begins with it and later
        ' steps only append.
        bCondition = True

        If bCondition Then
            sValue = "HV___V"
            returnValue = sValue
            AddHistoryLogEntryStandardValueRule(51493, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "HV___V")
        End If
        oRule.SetMainProperties(51497, 0, 0, 53, 0, 0)
        ' "W" and "C" test the same frame-options colour answer against different strings, so at
        ' most one colour letter is added; any other colour adds none.
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.WindowInfo, "Color / Finish", "Frame Options Color")) = "White (#141)"
        If bCondition Then
            sValue = "W"
            returnValue &= sValue
            AddHistoryLogEntryStandardValueRule(51497, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "W")
        End If
        oRule.SetMainProperties(51498, 0, 0, 53, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.WindowInfo, "Color / Finish", "Frame Options Color")) = "Cream White (#137)"
        If bCondition Then
            sValue = "C"
            returnValue &= sValue
            AddHistoryLogEntryStandardValueRule(51498, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "C")
        End If
        ' "APA-" is always appended after the optional colour letter, so it separates the colour
        ' letter from the post-shape letter.
        bCondition = True
        If bCondition Then
            sValue = "APA-"
            returnValue &= sValue
            AddHistoryLogEntryStandardValueRule(51496, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "APA-")
        End If
        ' Both post-shape letters need "Continuous-Structural" mulling; for any other method, or
        ' any other post shape, nothing more is added after "APA-".
        oRule.SetMainProperties(76822, 0, 0, 53, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.WindowInfo, "Unit Type", "Mulling Construction Method")) = "Continuous-Structural" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AluminiumPostShapeAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV5_UnitType_AluminiumPostShapeAnswer, RuleSections.WindowInfo, "Unit Type", "Aluminium Post Shape")) = "Contour"
        If bCondition Then
            sValue = "C"
            returnValue &= sValue
            AddHistoryLogEntryStandardValueRule(76822, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "C")
        End If
        oRule.SetMainProperties(76823, 0, 0, 53, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.WindowInfo, "Unit Type", "Mulling Construction Method")) = "Continuous-Structural" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AluminiumPostShapeAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV5_UnitType_AluminiumPostShapeAnswer, RuleSections.WindowInfo, "Unit Type", "Aluminium Post Shape")) = "Contemporain"
        If bCondition Then
            sValue = "F"
            returnValue &= sValue
            AddHistoryLogEntryStandardValueRule(76823, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "F")
        End If
        Return returnValue
    End Function
    ''' <summary>
    ''' Always returns "ANYLONSTRAP2"; the condition is fixed True and the answer is logged as a
    ''' Set_Item.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case42(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim returnValue As String = String.Empty
        Dim windowObj As AWindow = SourceWindow
        Dim wrappingObj As MIREVELWrapping = Nothing
        Dim gAppObj As AGrilleApp = Nothing
        wrappingObj = windowObj.ParentWrapping
        gAppObj = windowObj.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = windowObj
        oRule.Wrapping = wrappingObj
        oRule.GrilleApp = gAppObj

        Dim sValue As String = String.Empty
        Dim bCondition As Boolean
        bCondition = True
        If bCondition Then
            sValue = "ANYLONSTRAP2"
            returnValue = sValue
            AddHistoryLogEntryStandardValueRule(14288, returnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "ANYLONSTRAP2")
        End If
        Return returnValue
    End Function
    ''' <summary>
    ''' Sends the build to one of two helpers based on iSeriesID. The two tests are complements, so
    ''' exactly one helper runs, and it receives the still-empty returnValue.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case43(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim returnValue As String = String.Empty
        Dim windowObj As AWindow = SourceWindow
        Dim wrappingObj As MIREVELWrapping = Nothing
        Dim gAppObj As AGrilleApp = Nothing
        wrappingObj = windowObj.ParentWrapping
        gAppObj = windowObj.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = windowObj
        oRule.Wrapping = wrappingObj
        oRule.GrilleApp = gAppObj

        Dim bCondition As Boolean
        Dim winProps As WindowInfo_WNPC43 = New WindowInfo_WNPC43(windowObj)
        ' Every series other than 18 takes the R82834 path.
        bCondition = winProps.iSeriesID <> 18
        If bCondition Then
            returnValue = GetWindowPartIDValue_Case43_R82834(AssemblyID, PartID, returnValue, oRule, winProps)
        End If

        ' Series 18 goes to R80210; its result replaces returnValue and is returned unchanged.
        bCondition = winProps.iSeriesID = 18
        If bCondition Then
            returnValue = GetWindowPartIDValue_Case43_R80210(AssemblyID, PartID, returnValue, oRule, winProps)
        End If
        Return returnValue
    End Function
    ''' <summary>
    ''' Returns "S---" followed by a code looked up from the base colour answer, followed by "SHS".
    ''' The incoming rc is ignored because the first step assigns rc instead of appending to it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case43_R82834(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC43) As String
        Dim sAttributeItem As String
        Dim sValue As String = String.Empty
        sAttributeItem = ""
        Dim bCondition As Boolean = True
        If bCondition Then
            sValue = "S---"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(51608, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "S---")
            ' SetMainProperties and SetLookupProperties both run before the answer is read, so
            ' CSRuleVariableValue evaluates with the lookup settings in place. The answer is read
            ' from the WrappingInfo section, not from WindowInfo.
            oRule.SetMainProperties(69503, 0, 0, 43, 0, 0)
            oRule.SetLookupProperties(401, 483, "Slider PVC Base Color Code 2")
            sAttributeItem = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.ManuallyEntered, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.WrappingInfo, "Base Color", "Base Color"))
            ' DirectCast requires this instance to be a VSAPKLibrary at run time, otherwise
            ' InvalidCastException is thrown. The base colour answer is the key, and "483" matches
            ' the second SetLookupProperties argument.
            sValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sAttributeItem, String.Empty, String.Empty, "483")
            rc = rc & sValue
            ' The lookup step is logged through AddHistoryLogEntryLookupTableRule with the lookup
            ' name instead of a literal value, because the appended text comes from the lookup
            ' result.
            AddHistoryLogEntryLookupTableRule(69503, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "Slider PVC Base Color Code 2")
            ' "SHS" is appended after the looked-up code whatever that lookup returns.
            sValue = "SHS"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(69506, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_Item, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "SHS")
        End If
        Return rc
    End Function
#End Region
End Class
