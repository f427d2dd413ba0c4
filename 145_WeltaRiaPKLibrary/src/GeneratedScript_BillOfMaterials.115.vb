' Filtering rules for a bill-of-materials build. Each function looks at a window, an assembly id,
' a part id and, for instruction filters, an instruction id. It returns True to keep the item and
' False to exclude it. Every case function builds its own WindowInfo wrapper from the window and
' then reads answer strings, series ids, dimensions and custom conditions from it. Rules run in a
' fixed order on a running result that starts True, so the last rule that matches decides the
' outcome. Each match is logged through AddHistoryLogEntryFilterRule with its rule number, the
' result as text and an accept or reject action.
Imports ZALDETIA.Data.DataAccess
Imports WeltaRia
Imports ZALDETIA.Paradigm
Imports ZALDETIA.PartsUsageDataLayer.PartsUsageDataAccess
Imports ZALDETIA.PartsUsageDataLayer.PartsUsageHelper
Imports ZALDETIA.PartsUsageDataLayer
Imports ZALDETIA.Math.MathExpression

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "CSAssemblyPartFilteringFunction"
    ''' <summary>
    ''' Every rule here can only lower the result to False and none sets it back to True, so one
    ''' failing rule excludes the part. For example, a non-patio door whose sweep answer is "No
    ''' Sweep" is rejected by 54005 even if its unit type is "Complete Unit".
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case29(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim SourceWindowCase29 As AWindow = SourceWindow
        Dim winProps = New WindowInfo_WNPE29(SourceWindowCase29)
        ' The product type picks which answer is read: a patio door reads the sidelite sweep
        ' answer, and any other product reads the door panel sweep answer.
        If (winProps.iPType <> ProductTypes.PatioDoor AndAlso winProps.QV2_DoorPanel_SweepIncludedAnswer = "No Sweep") OrElse (winProps.iPType = ProductTypes.PatioDoor AndAlso winProps.QV4_SidelitePanel_SideliteSweepIncludedAnswer = "No Sweep") Then
            rc = False
            AddHistoryLogEntryFilterRule(54005, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPart)
        End If

        ' The part is rejected only when the answer matches none of the three allowed unit types,
        ' which includes an empty answer.
        If (winProps.QV6_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (winProps.QV6_UnitType_UnitTypeAnswer <> "Slab Only") AndAlso (winProps.QV6_UnitType_UnitTypeAnswer <> "Sweep") Then
            rc = False
            AddHistoryLogEntryFilterRule(54363, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPart)
        End If

        ' Only assembly 52 gets the extra sidelite rule. The current result is passed in, so the
        ' helper can keep it or lower it but never raise it.
        If (AssemblyID = 52) Then
            rc = CSAssemblyPartFiltering_Case29_R79857(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The helper reuses the caller's wrapper instead of building a new one. "53" and "64" are
    ''' compared as plain answer strings, in the same way as "1/2 Lite". If none of the five answers
    ''' matches, the incoming result is returned unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case29_R79857(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE29) As Boolean
        If winProps.QV7_UnitType_DirectSetSideliteOptionsAnswer = "1/2 Lite" OrElse winProps.QV7_UnitType_DirectSetSideliteOptionsAnswer = "3/4 Lite" OrElse (winProps.QV7_UnitType_DirectSetSideliteOptionsAnswer = "53") OrElse
            (winProps.QV7_UnitType_DirectSetSideliteOptionsAnswer = "64") OrElse (winProps.QV7_UnitType_DirectSetSideliteOptionsAnswer = "Other") Then
            rc = False
            AddHistoryLogEntryFilterRule(79856, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPart)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule 1126 always fires first, so a reject entry is logged on every call. Rule 1127 then
    ''' flips the result back to True only for "Complete Unit". Swapping the two blocks would let
    ''' the unconditional reject override the accept.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case32(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim SourceWindowCase32 As AWindow = SourceWindow
        Dim winProps = New WindowInfo_WNPE32(SourceWindowCase32)
        If (True) Then
            rc = False
            AddHistoryLogEntryFilterRule(1126, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPart)
        End If

        If (winProps.QV2_UnitType_UnitTypeAnswer = "Complete Unit") Then
            rc = True
            AddHistoryLogEntryFilterRule(1127, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterAccept, BomHistoryTargets.AssemblyPart)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The part is kept only when the ICAP28 custom condition holds for the window.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case33(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim SourceWindowCase33 As AWindow = SourceWindow
        Dim winProps = New WindowInfo_WNPE33(SourceWindowCase33)
        ' The custom condition is evaluated only while its not-set flag is true. The flag is then
        ' cleared, so any later check on the same wrapper reuses the stored result.
        If (winProps.CFNotSet_ICAP28) Then
            winProps.CF_ICAP28 = CustomCondition("ICAP28", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP28 = False
        End If
        If (winProps.CF_ICAP28 = False) Then
            rc = False
            AddHistoryLogEntryFilterRule(50719, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPart)
        End If
        Return rc
    End Function

#End Region

#Region "CSAssemblyPartInstructionFilteringFunction"
    ''' <summary>
    ''' A missing window returns True at once, keeping the item without any log entry. Instruction
    ''' ids not listed in the Select also fall through and return True. Each listed id has its own
    ''' case function that builds its own wrapper.
    ''' </summary>
    Public Overrides Function CSAssemblyPartInstructionFiltering(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        If SourceWindow Is Nothing Then Return rc
        Select Case InstructionID
            Case 244
                rc = CSAssemblyPartInstructionFiltering_Case244(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 753
                rc = CSAssemblyPartInstructionFiltering_Case753(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 267
                rc = CSAssemblyPartInstructionFiltering_Case267(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 975
                rc = CSAssemblyPartInstructionFiltering_Case975(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 417
                rc = CSAssemblyPartInstructionFiltering_Case417(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 1046
                rc = CSAssemblyPartInstructionFiltering_Case1046(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 1055
                rc = CSAssemblyPartInstructionFiltering_Case1055(SourceWindow, AssemblyID, PartID, InstructionID)
        End Select
        Return rc
    End Function

    ''' <summary>
    ''' Instruction 244 is rejected only when the fire-rated answer is exactly "No". Any other
    ''' answer keeps it, including an empty one.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case244(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim SourceWindowCase244 As AWindow = SourceWindow
        Dim winProps = New WindowInfo_WNPIE244(SourceWindowCase244)
        If (winProps.QV2_UnitType_FireRatedDoorAnswer = "No") Then
            rc = False
            AddHistoryLogEntryFilterRule(24371, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' No rule in this function sets the result back to True, so any match is final and later
    ''' matches only add log entries. For example, series 18 with part 550 and an "Aluminum"
    ''' extension is rejected by 70077 and again by 84289. The helper call in between affects only
    ''' parts 285–288.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case753(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim SourceWindowCase753 As AWindow = SourceWindow
        Dim winProps = New WindowInfo_WNPIE753(SourceWindowCase753)
        If (winProps.iSeriesID = 18) Then
            rc = False
            AddHistoryLogEntryFilterRule(70077, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' Both alternatives require series 1; together they reject parts 295 and 381 for that
        ' series.
        If ((PartID = 295) AndAlso (winProps.iSeriesID = 1)) OrElse ((PartID = 381) AndAlso (winProps.iSeriesID = 1)) Then
            rc = False
            AddHistoryLogEntryFilterRule(70974, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' Series 1 and series 18 both go through the part-number helper.
        If (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18) Then
            rc = CSAssemblyPartInstructionFiltering_Case753_R72094(SourceWindow, AssemblyID, PartID, InstructionID, rc, winProps)
        End If

        If (PartID = 550) AndAlso (winProps.iSeriesID = 18) AndAlso (winProps.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum") Then
            rc = False
            AddHistoryLogEntryFilterRule(84289, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Parts 285 through 288 are rejected without reading any window answers.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case753_R72094(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPIE753) As Boolean
        If (PartID = 285) OrElse (PartID = 286) OrElse (PartID = 287) OrElse (PartID = 288) Then
            rc = False
            AddHistoryLogEntryFilterRule(72093, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Each rule block tests a different part id: 40 or 128, then 215, then 29, then 214. Because
    ''' of this, at most one block can match a given call, and their order does not change the
    ''' result.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case267(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim SourceWindowCase267 As AWindow = SourceWindow
        Dim winProps = New WindowInfo_WNPIE267(SourceWindowCase267)
        ' For parts 40 and 128, the part is rejected when the colour answer tied to the chosen
        ' paint mode starts with "A-", compared case-insensitively under the invariant culture.
        ' The IsNullOrEmpty test comes first, so StartsWith is never called on a missing answer.
        ' For example, "Exterior painted all same color" with an exterior colour of "a-12" gives a
        ' reject.
        If ((PartID = 40) AndAlso (winProps.QV2_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (Not String.IsNullOrEmpty(winProps.QV3_ColorFinish_ExteriorFramePaintColorsAnswer)) AndAlso (winProps.QV3_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("A-", StringComparison.InvariantCultureIgnoreCase))) _
            OrElse ((PartID = 40) AndAlso (winProps.QV2_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso (Not String.IsNullOrEmpty(winProps.QV4_ColorFinish_ExteriorColorAnswer)) AndAlso (winProps.QV4_ColorFinish_ExteriorColorAnswer.StartsWith("A-", StringComparison.InvariantCultureIgnoreCase))) _
            OrElse ((PartID = 40) AndAlso (winProps.QV5_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (Not String.IsNullOrEmpty(winProps.QV6_ColorFinish_PaintColorAnswer)) AndAlso (winProps.QV6_ColorFinish_PaintColorAnswer.StartsWith("A-", StringComparison.InvariantCultureIgnoreCase))) _
            OrElse ((PartID = 128) AndAlso (winProps.QV2_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (Not String.IsNullOrEmpty(winProps.QV3_ColorFinish_ExteriorFramePaintColorsAnswer)) AndAlso (winProps.QV3_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("A-", StringComparison.InvariantCultureIgnoreCase))) _
            OrElse ((PartID = 128) AndAlso (winProps.QV2_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso (Not String.IsNullOrEmpty(winProps.QV4_ColorFinish_ExteriorColorAnswer)) AndAlso (winProps.QV4_ColorFinish_ExteriorColorAnswer.StartsWith("A-", StringComparison.InvariantCultureIgnoreCase))) _
            OrElse ((PartID = 128) AndAlso (winProps.QV5_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (Not String.IsNullOrEmpty(winProps.QV6_ColorFinish_PaintColorAnswer)) AndAlso (winProps.QV6_ColorFinish_PaintColorAnswer.StartsWith("A-", StringComparison.InvariantCultureIgnoreCase))) Then
            rc = False
            AddHistoryLogEntryFilterRule(53350, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' Part 215 is kept only for that exact glazing method; any other answer, including an
        ' empty one, rejects it.
        If (PartID = 215) AndAlso (winProps.QV8_DoorPanel_StandardGlazingMethodAnswer <> "Mini-Blinds, Raise/Lower and Tilt, Low E") Then
            rc = False
            AddHistoryLogEntryFilterRule(62468, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' The result is already True for part 29 because no earlier block touches it. The visible
        ' effect of this accept is therefore the 66630 log entry.
        If (PartID = 29) AndAlso (winProps.QV10_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso (winProps.QV11_UnitType_FiberglassDoorTextureAnswer <> "Smooth") AndAlso (winProps.QV13_Frame_SillTypeAnswer <> "Handicapped") Then
            rc = True
            AddHistoryLogEntryFilterRule(66630, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterAccept, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' The two alternatives differ only in the glazing method. Both require the standard
        ' complete line family and a glass size of exactly "22 x 36".
        If ((PartID = 214) AndAlso (winProps.QV14_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (winProps.QV8_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent") AndAlso (winProps.QV15_DoorPanel_GlassSizeAnswer = "22 x 36")) _
            OrElse ((PartID = 214) AndAlso (winProps.QV14_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (winProps.QV8_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent") AndAlso (winProps.QV15_DoorPanel_GlassSizeAnswer = "22 x 36")) Then
            rc = False
            AddHistoryLogEntryFilterRule(75458, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The frame-height rule applies only to series 2, 4, 5, 6, 21, 22 and 23; every other series
    ''' keeps the instruction.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case975(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim SourceWindowCase975 As AWindow = SourceWindow
        Dim winProps = New WindowInfo_WNPIE975(SourceWindowCase975)
        If (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 6) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) Then
            rc = CSAssemblyPartInstructionFiltering_Case975_R73966(SourceWindow, AssemblyID, PartID, InstructionID, rc, winProps)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The height test is strict. A frame height of 82.5 in "White #141" is rejected, while exactly
    ''' 83 is kept.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case975_R73966(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPIE975) As Boolean
        If (winProps.DV1_FrameHeightValue < 83.0F) AndAlso (winProps.QV3_BaseColor_BaseColorAnswer = "White #141") Then
            rc = False
            AddHistoryLogEntryFilterRule(73965, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' ruleMatched is rebuilt for each rule group, so the groups are evaluated independently, but
    ''' they all overwrite the same result in order. The accept from 65845 can undo the earlier
    ''' 59549 reject. The later rejects (68045, 68094, 70613, 87072) can then lower the result
    ''' again. The Prime LowE helper gets the final word.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case417(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim SourceWindowCase417 As AWindow = SourceWindow
        Dim ruleMatched As Boolean
        Dim winProps = New WindowInfo_WNPIE417(SourceWindowCase417)

        ' The cheap assembly and part test runs first, so the IsSlabInTrackPoint custom condition
        ' is evaluated only when that test passes. The flag check keeps it to one evaluation per
        ' call, even though up to four blocks may consult it.
        ruleMatched = (AssemblyID <> 52) AndAlso (PartID = 79)
        If ruleMatched Then
            If (winProps.CFNotSet_IsSlabInTrackPoint) Then
                winProps.CF_IsSlabInTrackPoint = CustomCondition("IsSlabInTrackPoint", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabInTrackPoint = False
            End If
            ruleMatched = winProps.CF_IsSlabInTrackPoint
        End If
        ' The second alternative is tried only when the first fails. Its result is assembly 52,
        ' with a sidelite that is not custom made and a slab in the track point.
        If Not ruleMatched Then
            ruleMatched = (AssemblyID = 52) AndAlso (winProps.QV2_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer <> "Custom Made Slab")
            If ruleMatched Then
                If (winProps.CFNotSet_IsSlabInTrackPoint) Then
                    winProps.CF_IsSlabInTrackPoint = CustomCondition("IsSlabInTrackPoint", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabInTrackPoint = False
                End If
                ruleMatched = winProps.CF_IsSlabInTrackPoint
            End If
        End If
        If ruleMatched Then
            rc = False
            AddHistoryLogEntryFilterRule(59549, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' The accept rule matches in three cases: a custom-made door slab not in the track point,
        ' a custom-made sidelite slab not in the track point, or AcI959Cpto being true. If the
        ' door slab is custom made but in the track point, ruleMatched ends up False, so the
        ' sidelite alternative is still checked.
        ruleMatched = (winProps.QV4_DoorPanel_CustomSlabMadeToOrderAnswer = "Custom Made Slab")
        If ruleMatched Then
            If (winProps.CFNotSet_IsSlabInTrackPoint) Then
                winProps.CF_IsSlabInTrackPoint = CustomCondition("IsSlabInTrackPoint", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabInTrackPoint = False
            End If
            ruleMatched = Not winProps.CF_IsSlabInTrackPoint
        End If
        If Not ruleMatched Then
            ruleMatched = (winProps.QV2_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Custom Made Slab")
            If ruleMatched Then
                If (winProps.CFNotSet_IsSlabInTrackPoint) Then
                    winProps.CF_IsSlabInTrackPoint = CustomCondition("IsSlabInTrackPoint", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabInTrackPoint = False
                End If
                ruleMatched = Not winProps.CF_IsSlabInTrackPoint
            End If
        End If
        ' AcI959Cpto is consulted only when both slab alternatives fail. It has its own cached
        ' flag, separate from IsSlabInTrackPoint.
        If Not ruleMatched Then
            If (winProps.CFNotSet_AcI959Cpto) Then
                winProps.CF_AcI959Cpto = CustomCondition("AcI959Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI959Cpto = False
            End If
            ruleMatched = winProps.CF_AcI959Cpto
        End If
        If ruleMatched Then
            rc = True
            AddHistoryLogEntryFilterRule(65845, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterAccept, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' Parts 76, 75 and 446 are rejected when AcI799Cpto is false. Since PartID holds a single
        ' value, at most one of the three alternatives can match. The condition is still evaluated
        ' at most once per call.
        ruleMatched = (PartID = 76)
        If ruleMatched Then
            If (winProps.CFNotSet_AcI799Cpto) Then
                winProps.CF_AcI799Cpto = CustomCondition("AcI799Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI799Cpto = False
            End If
            ruleMatched = Not winProps.CF_AcI799Cpto
        End If
        If Not ruleMatched Then
            ruleMatched = (PartID = 75)
            If ruleMatched Then
                If (winProps.CFNotSet_AcI799Cpto) Then
                    winProps.CF_AcI799Cpto = CustomCondition("AcI799Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI799Cpto = False
                End If
                ruleMatched = Not winProps.CF_AcI799Cpto
            End If
        End If
        If Not ruleMatched Then
            ruleMatched = (PartID = 446)
            If ruleMatched Then
                If (winProps.CFNotSet_AcI799Cpto) Then
                    winProps.CF_AcI799Cpto = CustomCondition("AcI799Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI799Cpto = False
                End If
                ruleMatched = Not winProps.CF_AcI799Cpto
            End If
        End If
        If ruleMatched Then
            rc = False
            AddHistoryLogEntryFilterRule(68045, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' Part 417 is rejected when AcI776Cpto is false; this follows the same lazy pattern with
        ' its own flag.
        ruleMatched = (PartID = 417)
        If ruleMatched Then
            If (winProps.CFNotSet_AcI776Cpto) Then
                winProps.CF_AcI776Cpto = CustomCondition("AcI776Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI776Cpto = False
            End If
            ruleMatched = Not winProps.CF_AcI776Cpto
        End If
        If ruleMatched Then
            rc = False
            AddHistoryLogEntryFilterRule(68094, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' Part 538 is rejected when AcI877Cpto is false.
        ruleMatched = (PartID = 538)
        If ruleMatched Then
            If (winProps.CFNotSet_AcI877Cpto) Then
                winProps.CF_AcI877Cpto = CustomCondition("AcI877Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI877Cpto = False
            End If
            ruleMatched = Not winProps.CF_AcI877Cpto
        End If
        If ruleMatched Then
            rc = False
            AddHistoryLogEntryFilterRule(70613, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' Part 567 is rejected when the search-results answer is null, empty or has no "PTO"
        ' anywhere in it, ignoring case. For example, "ABC-pto-1" keeps it. OrElse short-circuits,
        ' so IndexOf is never called on a null answer.
        If (PartID = 567) AndAlso (String.IsNullOrEmpty(winProps.QV6_Parts_SearchResultsAnswer) OrElse (winProps.QV6_Parts_SearchResultsAnswer.IndexOf("PTO", StringComparison.InvariantCultureIgnoreCase) < 0)) Then
            rc = False
            AddHistoryLogEntryFilterRule(87072, CStr(rc), AssemblyID, InstructionID, PartID, -1, BomHistoryActions.FilterReject, BomHistoryTargets.AssemblyPartInstruction)
        End If

        ' Only "Prime LowE" glass reaches the final helper. It receives the running result and the
        ' existing wrapper, including any custom conditions already evaluated.
        If (winProps.QV8_Glass_GlassTypeAnswer = "Prime LowE") Then
            rc = CSAssemblyPartInstructionFiltering_Case417_R90453(SourceWindow, AssemblyID, PartID, InstructionID, rc, winProps)
        End If
        Return rc
    End Function
#End Region
End Class
