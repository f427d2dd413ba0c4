' Builds bill-of-materials part codes for a window by testing its option answers and custom
' conditions and joining fixed code fragments into one string. GetWindowPartIDValue_Case250 sets
' up a BOMRule, a WindowInfo_WNPC250 and lookup attributes from the source window, then hands them
' with the running code to rule methods that each take rc and return it extended. Every rule step
' calls oRule.SetMainProperties before reading any answer and logs each Set or Append it makes
' through the AddHistoryLogEntry methods. Custom conditions are computed lazily and cached on the
' winProps object through CFNotSet flags, so all rule methods sharing that object reuse one result
' per condition.
Imports ZALDETIA.DataServices.DataRequestFn
Imports ZALDETIA.DataServices
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Ignores the incoming rc and builds "HH___", then "VW" if none of the four colour answers is
    ''' brown or black, "BR" if any is brown, "BK" if any is black, and always "ACC" last. VW
    ''' excludes BR and BK, but BR and BK can both appear. For example, Paint Color brown with
    ''' Exterior Color black gives "HH___BRBKACC", and four other colours give "HH___VWACC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case249_R84763(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC249, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' Holds the fragment about to be appended, so the same literal feeds both the
        ' concatenation and the history entry.
        Dim tmpRC As String = String.Empty
        Dim isMatch As Boolean = False
        '09-FrameColor BreakForInventory = YES
        '| Return Value
        If True Then 'ElseifBreakResult is ALWAYS true
            ' Uses Set rather than Append, so any code the caller passed in is replaced, not
            ' extended.
            tmpRC = "HH___"
            rc = tmpRC
            ' Logged under rule 84762 while oRule still carries whatever main properties the
            ' caller last gave it.
            Me.AddHistoryLogEntryStandardValueRule(84762, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "HH___")
        End If
        ' Re-points the shared oRule to rule 84815 before the answer reads below, since each
        ' CSRuleVariableValue call receives oRule; the later rule blocks repeat this for their own
        ' ids.
        oRule.SetMainProperties(84815, 13, 0, 249, 0, 0)
        'Not Paint Color = "A-19 gentek commercial brown"
        isMatch = Not (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.windowProperty, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.eFrame, "Color / Finish", "Paint Color"))) = "A-19 gentek commercial brown")
        '   And Not Paint Color = "A-23 gentek black"
        If (Not isMatch) OrElse ((CStr(CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.windowProperty, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.eFrame, "Color / Finish", "Paint Color"))) = "A-23 gentek black")) Then
            ' From here the chain is an AND of "not equal" tests. Once isMatch is false it stays
            ' false, and otherwise it stays true only while the next answer differs from the named
            ' colour.
            isMatch = False
        Else
            isMatch = True
        End If
        '   And Not Exterior Color = "A-19 gentek commercial brown"
        If (Not isMatch) OrElse ((CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.windowProperty, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Color"))) = "A-19 gentek commercial brown")) Then
            isMatch = False
        Else
            isMatch = True
        End If
        '   And Not Exterior Color = "A-23 gentek black"
        If (Not isMatch) OrElse ((CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.windowProperty, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Color"))) = "A-23 gentek black")) Then
            isMatch = False
        Else
            isMatch = True
        End If
        '   And Not Exterior Frame Stopper Color = "A-19 gentek commercial brown"
        If (Not isMatch) OrElse ((CStr(CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.windowProperty, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Frame Stopper Color"))) = "A-19 gentek commercial brown")) Then
            isMatch = False
        Else
            isMatch = True
        End If
        '   And Not Exterior Frame Stopper Color = "A-23 gentek black"
        If (Not isMatch) OrElse ((CStr(CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.windowProperty, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Frame Stopper Color"))) = "A-23 gentek black")) Then
            isMatch = False
        Else
            isMatch = True
        End If
        '   And Not Exterior Frame Paint Colors = "A-19 gentek commercial brown"
        If (Not isMatch) OrElse ((CStr(CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.windowProperty, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Frame Paint Colors"))) = "A-19 gentek commercial brown")) Then
            isMatch = False
        Else
            isMatch = True
        End If
        '   And Not Exterior Frame Paint Colors = "A-23 gentek black"
        If (Not isMatch) OrElse ((CStr(CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.windowProperty, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Frame Paint Colors"))) = "A-23 gentek black")) Then
            isMatch = False
        Else
            isMatch = True
        End If
        ' Reached as true only when all eight inequality tests passed, meaning no colour answer is
        ' brown or black.
        If isMatch Then
            tmpRC = "VW"
            rc = rc & tmpRC
            Me.AddHistoryLogEntryStandardValueRule(84815, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "VW")
        End If
        ' Starts an OR chain: the first answer equal to brown sets isMatch, and the remaining
        ' reads are skipped.
        oRule.SetMainProperties(84816, 13, 0, 249, 0, 0)
        'Paint Color = "A-19 gentek commercial brown"
        isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.windowProperty, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.eFrame, "Color / Finish", "Paint Color"))) = "A-19 gentek commercial brown")
        ' Or Exterior Color = "A-19 gentek commercial brown"
        If (Not isMatch) Then
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.windowProperty, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Color"))) = "A-19 gentek commercial brown")
        End If
        '   Or Exterior Frame Stopper Color = "A-19 gentek commercial brown"
        If (Not isMatch) Then
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.windowProperty, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Frame Stopper Color"))) = "A-19 gentek commercial brown")
        End If
        '   Or Exterior Frame Paint Colors = "A-19 gentek commercial brown"
        If (Not isMatch) Then
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.windowProperty, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Frame Paint Colors"))) = "A-19 gentek commercial brown")
        End If
        ' Independent of the VW test above, but a brown match always means VW was not appended.
        If isMatch Then
            tmpRC = "BR"
            rc = rc & tmpRC
            Me.AddHistoryLogEntryStandardValueRule(84816, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "BR")
        End If
        ' Same four answers as the brown block, tested for black. Its result does not depend on
        ' BR, so both fragments can be appended.
        oRule.SetMainProperties(84817, 13, 0, 249, 0, 0)
        'Paint Color = "A-23 gentek black"
        isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.windowProperty, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.eFrame, "Color / Finish", "Paint Color"))) = "A-23 gentek black")
        ' Or Exterior Color = "A-23 gentek black"
        If (Not isMatch) Then
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.windowProperty, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Color"))) = "A-23 gentek black")
        End If
        '   Or Exterior Frame Stopper Color = "A-23 gentek black"
        If (Not isMatch) Then
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.windowProperty, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Frame Stopper Color"))) = "A-23 gentek black")
        End If
        '   Or Exterior Frame Paint Colors = "A-23 gentek black"
        If (Not isMatch) Then
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.windowProperty, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.eFrame, "Color / Finish", "Exterior Frame Paint Colors"))) = "A-23 gentek black")
        End If
        If isMatch Then
            tmpRC = "BK"
            rc = rc & tmpRC
            Me.AddHistoryLogEntryStandardValueRule(84817, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "BK")
        End If
        '| Return Value """ACC"""
        If True Then 'ElseifBreakResult is ALWAYS true
            ' Appended on every path as the final fragment and logged under rule 84764.
            tmpRC = "ACC"
            rc = rc & tmpRC
            Me.AddHistoryLogEntryStandardValueRule(84764, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "ACC")
        End If
        ' With four non-matching colours this returns "HH___VWACC"; with only Exterior Frame Paint
        ' Colors black it returns "HH___BKACC".
        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc with "HH___WCSTP", then may append "1", "2", "3" and "F" in that order, each
    ''' from its own condition. "2" and "3" need different moulding answers, so they exclude each
    ''' other. Any window that gets "1" also gets "F", because F's OR chain contains every test of
    ''' 1's chain in a weaker or equal form. Moulding "No Door Stopper" gives "HH___WCSTP1F".
    ''' Moulding "PVC Multipurpose moulding" with all custom conditions false and no magnetic
    ''' weatherstrip gives "HH___WCSTP2".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case249_R66280(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC249, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim tmpRC As String = String.Empty
        Dim isMatch As Boolean = False
        '33-FrameLINERS BreakForInventory = YES
        '| Return Value """HH___WCSTP"""
        If True Then 'ElseifBreakResult is ALWAYS true
            tmpRC = "HH___WCSTP"
            rc = tmpRC
            Me.AddHistoryLogEntryStandardValueRule(49804, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "HH___WCSTP")
        End If
        ' Rule 49827 is an OR chain: no moulding, no door stopper, any of three custom conditions,
        ' or a magnetic weatherstrip on a non-wood exterior frame.
        oRule.SetMainProperties(49827, 0, 0, 249, 0, 0)
        'PVC Multipurpose moulding = "No Multipurpose Moulding"
        isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.windowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.eFrame, "Frame", "PVC Multipurpose moulding"))) = "No Multipurpose Moulding")
        '   Or PVC Multipurpose moulding = "No Door Stopper"
        If (Not isMatch) Then
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.windowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.eFrame, "Frame", "PVC Multipurpose moulding"))) = "No Door Stopper")
        End If
        '   Or CF_A11I482Cas
        If (Not isMatch) Then
            ' Lazy cache: CustomCondition runs only the first time this condition is needed for
            ' this winProps. A false result is cached just like a true one, so it is never
            ' recomputed for the same window.
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                ' Clearing the flag after storing the value lets the later rule blocks in this
                ' method reuse it instead of calling CustomCondition again.
                winProps.CFNotSet_A11I482Cas = False
            End If
            isMatch = winProps.CF_A11I482Cas
        End If
        '   Or CF_A11I481Cas
        If (Not isMatch) Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            isMatch = winProps.CF_A11I481Cas
        End If
        '   Or CF_A11I483Cas
        If (Not isMatch) Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            isMatch = winProps.CF_A11I483Cas
        End If
        '   Or (Weatherstrip = "Magnetic Weatherstrip" And Exterior Frame Material <> "Wood")
        If (Not isMatch) Then
            ' With AndAlso, the exterior frame material is read only when the weatherstrip answer
            ' is "Magnetic Weatherstrip".
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_WeatherstripAnswer", RuleVariableTypes.windowProperty, winProps.QV9_Frame_WeatherstripAnswer, RuleSections.eFrame, "Frame", "Weatherstrip"))) = "Magnetic Weatherstrip" AndAlso (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.windowProperty, winProps.QV10_Frame_ExteriorFrameMaterialAnswer, RuleSections.eFrame, "Frame", "Exterior Frame Material"))) <> "Wood"))
        End If
        If isMatch Then
            tmpRC = "1"
            rc = rc & tmpRC
            Me.AddHistoryLogEntryStandardValueRule(49827, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "1")
        End If
        ' Rule 49862 is an AND chain: the moulding must equal "PVC Multipurpose moulding" and all
        ' three custom conditions must be false.
        oRule.SetMainProperties(49862, 0, 0, 249, 0, 0)
        'PVC Multipurpose moulding = "PVC Multipurpose moulding"
        isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.windowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.eFrame, "Frame", "PVC Multipurpose moulding"))) = "PVC Multipurpose moulding")       'AndAlso CF_A11I482Cas = 0
        ' A condition is evaluated only while isMatch is still true, so on a failed moulding test
        ' none of the three gets computed or cached here.
        If (isMatch) Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            ' Negated, so a true custom condition blocks the "2" fragment.
            isMatch = Not winProps.CF_A11I482Cas
        End If                                                 'AndAlso CF_A11I481Cas = 0
        If (isMatch) Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            isMatch = Not winProps.CF_A11I481Cas
        End If                                                 'AndAlso CF_A11I483Cas = 0
        If (isMatch) Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            isMatch = Not winProps.CF_A11I483Cas
        End If
        '| Append Value """2"""
        If isMatch Then
            tmpRC = "2"
            rc = rc & tmpRC
            Me.AddHistoryLogEntryStandardValueRule(49862, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "2")
        End If
        ' Same shape as rule 49862, but for the two-step installation moulding, and it appends "3"
        ' instead of "2".
        oRule.SetMainProperties(49871, 0, 0, 249, 0, 0)
        'PVC Multipurpose moulding = "Two Steps PVC Installation moulding with WS guard"
        isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.windowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.eFrame, "Frame", "PVC Multipurpose moulding"))) = "Two Steps PVC Installation moulding with WS guard")       'AndAlso CF_A11I482Cas = 0
        If (isMatch) Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            isMatch = Not winProps.CF_A11I482Cas
        End If                                                            'AndAlso CF_A11I481Cas = 0
        If (isMatch) Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            isMatch = Not winProps.CF_A11I481Cas
        End If                                                            'AndAlso CF_A11I483Cas = 0
        If (isMatch) Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            isMatch = Not winProps.CF_A11I483Cas
        End If
        '| Append Value """3"""
        If isMatch Then
            tmpRC = "3"
            rc = rc & tmpRC
            Me.AddHistoryLogEntryStandardValueRule(49871, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "3")
        End If
        ' Rule 62286 repeats rule 49827's OR chain but accepts a magnetic weatherstrip whatever
        ' the frame material. It also accepts the extra custom condition A11I520Cfd.
        oRule.SetMainProperties(62286, 0, 0, 249, 0, 0)
        'PVC Multipurpose moulding = "No Multipurpose Moulding"
        isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.windowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.eFrame, "Frame", "PVC Multipurpose moulding"))) = "No Multipurpose Moulding")
        '   Or PVC Multipurpose moulding = "No Door Stopper"
        If (Not isMatch) Then
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.windowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.eFrame, "Frame", "PVC Multipurpose moulding"))) = "No Door Stopper")
        End If
        '   Or CF_A11I482Cas
        If (Not isMatch) Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            isMatch = winProps.CF_A11I482Cas
        End If
        '   Or CF_A11I481Cas
        If (Not isMatch) Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            isMatch = winProps.CF_A11I481Cas
        End If
        '   Or CF_A11I483Cas
        If (Not isMatch) Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            isMatch = winProps.CF_A11I483Cas
        End If
        '   Or Weatherstrip = "Magnetic Weatherstrip"
        If (Not isMatch) Then
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_WeatherstripAnswer", RuleVariableTypes.windowProperty, winProps.QV9_Frame_WeatherstripAnswer, RuleSections.eFrame, "Frame", "Weatherstrip"))) = "Magnetic Weatherstrip")
        End If
        '   Or CFd_A11I520
        If (Not isMatch) Then
            ' This condition has its own CFNotSet/CF field pair, separate from the three A11I48x
            ' conditions cached above.
            If winProps.CFNotSet_A11I520Cfd Then
                winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cfd = False
            End If
            isMatch = winProps.CF_A11I520Cfd
        End If
        '| Append Value """F"""
        If isMatch Then
            tmpRC = "F"
            rc = rc & tmpRC
            Me.AddHistoryLogEntryStandardValueRule(62286, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "F")
        End If
        ' Returns the code with every fragment whose condition held, in rule order.
        Return rc
    End Function

    ''' <summary>
    ''' Entry for case 250. Builds the rule context from SourceWindow and runs up to two top-level
    ''' branches, threading myResultCode through both. The second branch tests the negation of the
    ''' first branch's leading custom condition, so at least one branch always runs. Both run when
    ''' that condition is false but the moulding answer is "Aluminum Capping Clip", and then the
    ''' second branch receives the first branch's result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case250(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim myResultCode As String = String.Empty
        Dim gwin As WeltaRia.AWindow = SourceWindow
        Dim gWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim myGrilleapp As WeltaRia.AGrilleApp = Nothing
        ' Reading members of gwin throws a NullReferenceException if SourceWindow is Nothing,
        ' before any rule is evaluated.
        gWrap = gwin.ParentWrapping
        myGrilleapp = gwin.Grilleapp
        ' Fresh rule object per call; it carries the window, wrapping and grille app into every
        ' CSRuleVariableValue call below.
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = gwin
        oRule.Wrapping = gWrap
        oRule.GrilleApp = myGrilleapp
        ' winProps holds the lazily cached custom-condition results shared by every rule method
        ' this call reaches.
        Dim winProps As WindowInfo_WNPC250 = New WindowInfo_WNPC250(gwin)
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Gives oRule the top-level rule id before the first answer read.
        oRule.SetMainProperties(84767, 0, 0, 0, 0, 0)
        Dim isMatch As Boolean = False
        'CF11_A13I511
        If winProps.CFNotSet_A13I511Cclp Then
            winProps.CF_A13I511Cclp = CustomCondition("A13I511Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A13I511Cclp = False
        End If
        isMatch = winProps.CF_A13I511Cclp
        ' Or PVC Multipurpose moulding = "Aluminum Capping Clip"
        If (Not isMatch) Then
            isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.windowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.eFrame, "Frame", "PVC Multipurpose moulding"))) = "Aluminum Capping Clip")
        End If
        If isMatch Then
            ' The running code goes in as rc and comes back possibly replaced or extended.
            myResultCode = GetWindowPartIDValue_Case250_R84767(AssemblyID, PartID, myResultCode, oRule, winProps, oAttributes)
        End If
        'CF_A13I511Cclp = 0
        If winProps.CFNotSet_A13I511Cclp Then
            winProps.CF_A13I511Cclp = CustomCondition("A13I511Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A13I511Cclp = False
        End If
        ' oRule is not re-pointed here, so it still carries whatever main properties the first
        ' branch last set, or 84767 if that branch did not run.
        isMatch = Not winProps.CF_A13I511Cclp
        If isMatch Then
            myResultCode = GetWindowPartIDValue_Case250_R66282(AssemblyID, PartID, myResultCode, oRule, winProps, oAttributes)
        End If
        ' Combined code from whichever branches ran.
        Return myResultCode
    End Function

    ''' <summary>
    ''' Splits on the moulding answer into two mutually exclusive sub-rules: anything other than
    ''' "Aluminum Capping Clip" goes to R84768, and exactly that answer goes to R84772.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case250_R84767(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC250, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' Set before the read so this test runs under rule 84768; the second test below switches
        ' to 84772 the same way.
        oRule.SetMainProperties(84768, 0, 0, 0, 0, 0)
        'Not PVC Multipurpose moulding = "Aluminum Capping Clip"
        Dim isMatch As Boolean = Not (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.windowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.eFrame, "Frame", "PVC Multipurpose moulding"))) = "Aluminum Capping Clip")
        If isMatch Then
            rc = GetWindowPartIDValue_Case250_R84768(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(84772, 0, 0, 0, 0, 0)
        'PVC Multipurpose moulding = "Aluminum Capping Clip"
        isMatch = (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.windowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.eFrame, "Frame", "PVC Multipurpose moulding"))) = "Aluminum Capping Clip")
        If isMatch Then
            ' The answer is read again here instead of reusing the first comparison's result.
            rc = GetWindowPartIDValue_Case250_R84772(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc with "HA___", appends the code that table 382 returns for the frame options
    ''' colour answer, then appends "VCLP". If the lookup returns "07", the result is "HA___07VCLP".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case250_R84768(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC250, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim tmpRC As String = String.Empty
        Dim lookupVal As String = ""
        Dim isMatch As Boolean = False
        '| Return Value """HA___"""
        If True Then 'ElseifBreakResult is ALWAYS true
            tmpRC = "HA___"
            rc = tmpRC
            Me.AddHistoryLogEntryStandardValueRule(84770, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "HA___")
        End If
        ' Main properties for rule 84769 must be in place before the lookup properties and the
        ' answer read that follow.
        oRule.SetMainProperties(84769, 0, 0, 250, 0, 0)
        ' The 382 given here is the same table value passed as the last argument to
        ' LookupAttribute below.
        oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
        ' Unlike the other colour reads in this document, this one is filed under
        ' RuleSections.eColorFinish.
        lookupVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.windowProperty, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.eColorFinish, "Color / Finish", "Frame Options Color"))
        ' DirectCast throws an InvalidCastException if this instance is not a
        ' WeltaRia.VSAPKLibrary. The lookup result is appended without any match test; in VB,
        ' concatenating Nothing with & leaves the other string unchanged.
        tmpRC = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(lookupVal, String.Empty, String.Empty, "382")
        rc = rc & tmpRC
        ' Logged through the lookup-table variant, which records the table's display name instead
        ' of the appended fragment.
        Me.AddHistoryLogEntryLookupTableRule(84769, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Frame PVC Color Code (EntranceDoor)")
        '| Append Value """VCLP"""
        If True Then 'ElseifBreakResult is ALWAYS true
            ' Appended on every path, after the looked-up colour code.
            tmpRC = "VCLP"
            rc = rc & tmpRC
            Me.AddHistoryLogEntryStandardValueRule(84766, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "VCLP")
        End If
        ' Returned to GetWindowPartIDValue_Case250_R84767, which may then pass it on to R84772.
        Return rc
    End Function
End Class
