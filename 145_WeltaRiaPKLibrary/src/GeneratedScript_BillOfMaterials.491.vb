' Builds part ID strings for window case 243 from rule conditions on the window's answers
' (`winProps`), its product type, its frame height and the assembly number. Each function starts
' from a fixed prefix that replaces the incoming `rc`, then appends short texts or lookup codes.
' Each append writes a history log entry carrying the rule number and the running `rc`.
' `oRule.SetMainProperties` is called before a rule's conditions are evaluated, so the
' `CSRuleVariableValue` calls that follow are tied to that rule. The third function caches one
' custom condition result inside `winProps` and may pass `rc` on to
' `GetWindowPartIDValue_Case243_R62300` or `_R62305`.
Option Strict Off
Imports WeltaRia.newCore.DataAccessInterface
Imports ElementSpecs = WeltaRia.newCore.DataAccessInterface.ElementSpecsData
Imports WeltaRia.newCore.DataAccessInterface.TechTableData
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window PartIDs"
    ''' <summary>
    ''' Produces "HA___", then either the frame color lookup code or "W", then "C" or "V", then
    ''' "CLP". For example, an entrance door with "Aluminum Capped Outside" and a frame height of
    ''' 82.625 gives "HA___WCCLP". A non-entrance door with a height of 80 gives "HA___", then the
    ''' lookup result, then "VCLP".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case243_R84737(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                                          ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC243, _
                                          ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim txt As String = String.Empty
        Dim value As String = ""

        ' Short Text  = HA___
        If True Then
            txt = "HA___"
            ' Assigning rather than appending throws away whatever `rc` the caller passed in. That
            ' is why this history entry uses `SetValue`, while every later step uses `AddValue`.
            rc = txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(84742, rc, AssemblyID, -1, PartID, -1, _
                                                BomHistoryActions.SetValue, BomHistoryTargets.PartIdValue, "HA___")
        End If

        ' R84741 = ProductType <> "EntranceDoor" or (ProductType = "EntranceDoor" and not "Aluminum Capped Outside")
        oRule.SetMainProperties(84741, 0, 0, 243, 0, 0)
        ' This condition is the exact complement of the "W" condition below, as long as both reads
        ' of the exterior frame material answer return the same value. So a part gets the color
        ' lookup or "W", never both.
        If (winProps.iPType <> ProductTypes.EntranceDoor OrElse _
            (winProps.iPType = ProductTypes.EntranceDoor AndAlso _
             CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Input, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) <> "Aluminum Capped Outside")) Then
            ' Retrieve the "Frame PVC Color Code (EntranceDoor)" Lookup value
            ' Lookup Column = Frame PVC Color Code (EntranceDoor)
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            ' Lookup Value = QV5_ColorFinish_FrameOptionsColorAnswer
            value = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Input, winProps.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Lookup, "Color / Finish", "Frame Options Color"))
            ' The frame options color answer is the lookup key. The column "382" matches the
            ' column passed to `SetLookupProperties` just above.
            txt = DataAccess.LookupAttribute(value, String.Empty, String.Empty, "382")
            ' The lookup result is appended as returned, so its length directly sets the length of
            ' the final part ID.
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryLookupTableRule(84741, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "Frame PVC Color Code (EntranceDoor)")
        End If

        ' Short Text W
        oRule.SetMainProperties(84740, 0, 0, 243, 0, 0)
        If (winProps.iPType = ProductTypes.EntranceDoor AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Input, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) = "Aluminum Capped Outside") Then
            ' This applies only when the product is an entrance door and its exterior frame
            ' material is "Aluminum Capped Outside".
            txt = "W"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(84740, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "W")
        End If

        ' Short Text C
        If (winProps.DV6_FrameHeightValue = 82.625F) Then
            ' This is an exact `Single` equality test. 82.625 is 82 plus 5/8, which binary
            ' floating point can hold exactly, so a height stored as exactly that value matches.
            ' Any other value, even 82.62, falls to the "V" branch instead.
            txt = "C"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(83424, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "C")
        End If

        ' Short Text V
        If (winProps.DV6_FrameHeightValue <> 82.625F) Then
            ' "V" is the complement of "C" above, so exactly one of the two letters is appended
            ' for every frame height.
            txt = "V"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(84738, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "V")
        End If

        ' Short Text = CLP
        If True Then
            ' "CLP" is always appended last, whatever the earlier conditions decided.
            txt = "CLP"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(84735, rc, AssemblyID, -1, PartID, -1, _
                                                BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "CLP")
        End If

        ' The string returned is the newly built ID, not the `rc` the caller passed in.
        Return rc
    End Function
    ''' <summary>
    ''' Produces "HV___", then color suffixes based on four color answers (paint, exterior, frame
    ''' stopper and frame paint colors), then "ACC". "VW" appears only when none of the four is
    ''' brown or black. "BR" appears when any one is brown, and "BK" when any one is black. One
    ''' answer brown and another black gives "HV___BRBKACC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case243_R84744(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                                          ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC243, _
                                          ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim txt As String = String.Empty

        ' Short Text  = HV___
        If True Then
            txt = "HV___"
            ' This resets `rc` to the prefix, which matches the `SetValue` history action.
            rc = txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(84743, rc, AssemblyID, -1, PartID, -1, _
                                                BomHistoryActions.SetValue, BomHistoryTargets.PartIdValue, "HV___")
        End If

        ' Short Text VW
        oRule.SetMainProperties(84806, 0, 0, 243, 0, 0)
        ' This is a chain of eight `AndAlso` inequality tests. It stops at the first answer that
        ' equals brown or black, so later answers are not read once the outcome is decided. This
        ' condition is the negation of the `BR` and `BK` conditions combined, so "VW" never
        ' appears together with either of them.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Input, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Input, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) <> "A-23 gentek black" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Input, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Input, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.Input, winProps.QV9_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Stopper Color")) <> "A-19 gentek commercial brown" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.Input, winProps.QV9_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Stopper Color")) <> "A-23 gentek black" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Input, winProps.QV10_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) <> "A-19 gentek commercial brown" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Input, winProps.QV10_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) <> "A-23 gentek black") = True Then
            txt = "VW"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(84806, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "VW")
        End If

        ' Short Text BR
        oRule.SetMainProperties(84807, 0, 0, 243, 0, 0)
        ' An `OrElse` chain over the same four answers; the first answer equal to "A-19 gentek
        ' commercial brown" ends the evaluation. The trailing `= True` does not change the result.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Input, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Input, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Input, winProps.QV10_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) = "A-19 gentek commercial brown") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.Input, winProps.QV9_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Stopper Color")) = "A-19 gentek commercial brown")) = True Then
            ' This is independent of the "BK" step, so mixed brown and black answers produce both
            ' suffixes, with "BR" first.
            txt = "BR"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(84807, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "BR")
        End If

        ' Short Text BK
        oRule.SetMainProperties(84808, 0, 0, 243, 0, 0)
        ' Mirrors the brown check above, but for "A-23 gentek black". It runs after "BR", so the
        ' suffix order is always BR then BK.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Input, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Input, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-23 gentek black") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Input, winProps.QV10_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Paint Colors")) = "A-23 gentek black") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.Input, winProps.QV9_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Frame Stopper Color")) = "A-23 gentek black")) = True Then
            txt = "BK"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(84808, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "BK")
        End If

        ' Short Text = ACC
        If True Then
            ' "ACC" always ends this ID.
            txt = "ACC"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(84745, rc, AssemblyID, -1, PartID, -1, _
                                                BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "ACC")
        End If

        ' Returns the assembled ID.
        Return rc
    End Function
    ''' <summary>
    ''' Builds "HV___", then the frame color lookup code, then "PSTP". It then appends moulding
    ''' digits, "F" or "-", "L" or "R" by assembly number, and finally may hand `rc` to a
    ''' moulding-specific function. The custom condition "AcI431Cf" is evaluated at most once per
    ''' `winProps`. This relies on the `CFNotSet_AcI431Cf` flag, which this function and any other
    ''' caller sharing that `winProps` can read and clear.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case243_R66294(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                                          ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC243, _
                                          ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim txt As String = String.Empty
        Dim value As String = ""

        ' Short Text  = HV___
        If True Then
            txt = "HV___"
            ' This discards the caller's `rc`, as in the other two functions.
            rc = txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(32807, rc, AssemblyID, -1, PartID, -1, _
                                                BomHistoryActions.SetValue, BomHistoryTargets.PartIdValue, "HV___")
            ' Short Text  = {Color - Frame With Frame Stop}
            oRule.SetMainProperties(74220, 0, 0, 243, 0, 0)
            ' Retrieve the "Frame PVC Color Code (EntranceDoor)" Lookup value
            ' Lookup Column = Frame PVC Color Code (EntranceDoor)
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            ' Lookup Value = QV5_ColorFinish_FrameOptionsColorAnswer
            value = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Input, winProps.QV5_ColorFinish_FrameOptionsColorAnswer, RuleSections.Lookup, "Color / Finish", "Frame Options Color"))
            ' Same lookup as in `GetWindowPartIDValue_Case243_R84737` (column "382", keyed by the
            ' frame options color answer), but here it runs unconditionally.
            txt = DataAccess.LookupAttribute(value, String.Empty, String.Empty, "382")
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryLookupTableRule(74220, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "Frame PVC Color Code (EntranceDoor)")
        End If

        ' Short Text P
        If True Then
            ' "P" and "STP" are always appended as a pair. Each piece gets its own history entry,
            ' carrying the running `rc` after that piece.
            txt = "P"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(50926, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "P")
            ' Short Text = STP
            txt = "STP"
            ' After this line `rc` is "HV___", the lookup code, then "PSTP".
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(50161, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "STP")
        End If

        ' Short Text  = STD2
        ' R32810 = "No Multipurpose Moulding" or "No Door Stopper" or "Magnetic Weatherstrip" and Exterior Frame Material <> "Wood" 
        oRule.SetMainProperties(32810, 0, 0, 243, 0, 0)
        ' The grouping is explicit: either of the two QV2 answers alone qualifies, while magnetic
        ' weatherstrip qualifies only with a non-wood exterior frame. The magnetic clause is
        ' independent of QV2, so "1" can combine with "2" or "3". For example, "PVC Multipurpose
        ' moulding" with "Magnetic Weatherstrip" and a vinyl exterior appends "12".
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Input, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding") OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Input, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper") OrElse _
            ((CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_WeatherstripAnswer", RuleVariableTypes.Input, winProps.QV11_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip") AndAlso _
             (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Input, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) <> "Wood"))) Then
            txt = "1"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(32810, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "1")
        End If

        ' Short Text 2
        ' R32812 = PVC Multipurpose moulding
        oRule.SetMainProperties(32812, 0, 0, 243, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Input, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding") Then
            ' "2" and "3" test different values of the same QV2 answer, so at most one of them is
            ' appended.
            txt = "2"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(32812, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "2")
        End If

        ' Short Text  = STD3
        'R32814 = "Two Steps PVC Installation moulding with WS guard"
        oRule.SetMainProperties(32814, 0, 0, 243, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Input, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard") Then
            ' This digit is appended when QV2 is "Two Steps PVC Installation moulding with WS
            ' guard".
            txt = "3"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(32814, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "3")
        End If

        ' Short Text = F
        ' R55346 = AssemblyID = 16 and [call AcI431Cf]
        ' or AssemblyID = 15 and [call AcI431Cf]
        ' or ProductType = "EntranceDoor" or QV2_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" or QV2_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding" or QV11_Frame_WeatherstripAnswer = "Magnetic Weatherstrip"
        oRule.SetMainProperties(55346, 15, 0, 243, 0, 0)
        ' Assemblies 16 and 15 match only when the custom condition is true. An `AssemblyID`
        ' cannot equal both values, so at most one of the two branches reaches the condition.
        Dim isMatch As Boolean = (AssemblyID = 16)
        If isMatch Then
            ' The flag makes `CustomCondition` run only on first need. The stored result is reused
            ' by the 15 branch and by R62298 below.
            If winProps.CFNotSet_AcI431Cf Then
                winProps.CF_AcI431Cf = CustomCondition("AcI431Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI431Cf = False
            End If
            isMatch = winProps.CF_AcI431Cf
        End If
        ' Reached when the assembly is neither 15 nor 16, or when the custom condition came back
        ' false for either of them.
        If Not isMatch Then
            isMatch = (AssemblyID = 15)
            If isMatch Then
                If winProps.CFNotSet_AcI431Cf Then
                    winProps.CF_AcI431Cf = CustomCondition("AcI431Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI431Cf = False
                End If
                isMatch = winProps.CF_AcI431Cf
            End If
        End If
        If Not isMatch Then
            ' This fallback matches entrance doors, the two "no moulding/stopper" answers, or
            ' magnetic weatherstrip, whatever the assembly number is.
            isMatch = (winProps.iPType = ProductTypes.EntranceDoor OrElse _
                       CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Input, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" OrElse _
                       CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Input, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding" OrElse _
                       CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_WeatherstripAnswer", RuleVariableTypes.Input, winProps.QV11_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        End If
        ' "F" is appended when any path above set `isMatch`.
        If isMatch = True Then
            txt = "F"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(55346, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "F")
        End If

        ' Short Text -
        ' R62298 = ProductType <> "EntranceDoor" and QV11_Frame_WeatherstripAnswer <> "Magnetic Weatherstrip" and QV2_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper" and QV2_Frame_PVCMultipurposemouldingAnswer <> "No Multipurpose Moulding" and [call AcI431Cf] = false
        oRule.SetMainProperties(62298, 15, 0, 243, 0, 0)
        ' These four tests are the exact negation of the fallback group used for "F".
        isMatch = (winProps.iPType <> ProductTypes.EntranceDoor AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_WeatherstripAnswer", RuleVariableTypes.Input, winProps.QV11_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) <> "Magnetic Weatherstrip" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Input, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) <> "No Door Stopper" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Input, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) <> "No Multipurpose Moulding")
        ' Unlike the "F" rule, this consults the custom condition for every assembly number. It
        ' evaluates the condition here if nothing earlier did, and otherwise reuses the cached
        ' result.
        If isMatch Then
            If winProps.CFNotSet_AcI431Cf Then
                winProps.CF_AcI431Cf = CustomCondition("AcI431Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI431Cf = False
            End If
            ' The cached result is inverted because "-" requires the custom condition to be false.
            ' For assembly 15 or 16, this makes "-" appear exactly when "F" did not. For other
            ' assemblies both can be absent. For example, assembly 20, not an entrance door, QV2
            ' "PVC Multipurpose moulding", no magnetic weatherstrip, and the custom condition true
            ' appends neither.
            isMatch = Not winProps.CF_AcI431Cf
        End If
        If isMatch = True Then
            txt = "-"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(62298, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "-")
        End If

        ' Short Text = L
        ' R50179 = AssemblyID = 15
        If (AssemblyID = 15) Then
            ' "L" marks assembly 15, and "R" below marks assembly 16. Other assemblies get neither
            ' letter.
            txt = "L"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(50179, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "L")
        End If

        ' Short Text = R
        ' R50180 = AssemblyID = 16
        If (AssemblyID = 16) Then
            ' The letter "R" is appended only for assembly 16.
            txt = "R"
            rc = rc & txt
            ' Add the history log entry for this value
            AddHistoryLogEntryStandardValueRule(50180, rc, AssemblyID, -1, PartID, -1, _
                                        BomHistoryActions.AddValue, BomHistoryTargets.PartIdValue, "R")
        End If

        ' R62300 = QV2_Frame_PVCMultipurposemouldingAnswer = "PVC Multipurpose moulding"
        ' R62305 = QV2_Frame_PVCMultipurposemouldingAnswer = "Two Steps PVC Installation moulding with WS guard"

        ' Short Text = STDZ
        ' IF R62300
        oRule.SetMainProperties(62300, 0, 0, 0, 0, 0)
        ' The QV2 answer is read again under rule 62300. When it is "PVC Multipurpose moulding",
        ' the delegate receives the current `rc` and its return value replaces `rc`.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Input, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding") Then
            rc = GetWindowPartIDValue_Case243_R62300(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Short Text = TSZP
        ' IF R62305
        oRule.SetMainProperties(62305, 0, 0, 0, 0, 0)
        ' The two delegate calls test different values of the same answer, so at most one of them
        ' runs.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Input, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard") Then
            rc = GetWindowPartIDValue_Case243_R62305(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' The result is the prefix and each suffix appended above, in the order the rules ran,
        ' followed by whatever the delegate added.
        Return rc
    End Function
#End Region

End Class
