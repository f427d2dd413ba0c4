' Builds hardware part ID strings for a window's bill of materials, one private function per part
' case. Each case function sets up a BOMRule carrying the window, its parent wrapping and its
' grille app. It then builds a string in a fixed order: a base value is assigned, and further
' codes are appended either as fixed literals or as attributes looked up from the window's
' question answers. Every piece that is added is recorded with its rule number and the string
' built so far through the history log helpers. Case 16 hands part of the work to two helpers,
' which receive the string, extend it and return it along with the same rule object and window
' info.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "BOM Part Rules"

    ''' <summary>
    ''' Has no conditions, so it always returns the fixed base value "HTNUT" and logs it once under
    ''' rule 14233.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case33(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
        Dim CurrentVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing
        CurrentVSAWrapping = CurrentWindow.ParentWrapping()
        CurrentGrilleApp = CurrentWindow.Grilleapp()
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        oRule.Wrapping = CurrentVSAWrapping
        oRule.GrilleApp = CurrentGrilleApp

        Dim tempComputedValue As String = String.Empty
        Dim OkToAddHistoryLogEntry As Boolean

        ' The condition is hard-wired to True, so the branch always runs and the return value is
        ' never empty.
        OkToAddHistoryLogEntry = True 'No conditions found.
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "HTNUT"
            ' Plain assignment rather than &= because this is the first piece of the part ID.
            rc = tempComputedValue
            ' Logs the rule number, the current rc, AssemblyID and PartID, with -1 in the two
            ' remaining slots. AddPartID marks a base value, while later appended pieces use
            ' AddPartIDCode.
            Me.AddHistoryLogEntryStandardValueRule(14233, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.HardwareID, "HTNUT")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Returns "PEEP-" followed by whatever attribute the lookup yields for the peep site answer.
    ''' Both pieces are added unconditionally, so the result always starts with "PEEP-".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case35(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
        Dim CurrentVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing
        CurrentVSAWrapping = CurrentWindow.ParentWrapping()
        CurrentGrilleApp = CurrentWindow.Grilleapp()
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        ' The case-specific WindowInfo supplies the raw answer values that are wrapped in
        ' RuleVariable objects below.
        Dim WindowInfo As New WindowInfo_WNPC35(CurrentWindow)

        Dim rvValue As String = ""
        oRule.Wrapping = CurrentVSAWrapping
        oRule.GrilleApp = CurrentGrilleApp

        Dim tempComputedValue As String = String.Empty
        Dim OkToAddHistoryLogEntry As Boolean

        OkToAddHistoryLogEntry = True 'No conditions found.
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "PEEP-"
            rc = tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(50887, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.HardwareID, "PEEP-")
            ' oRule is stamped with rule 50888 and case 35, and then with lookup ids 346/393,
            ' before the answer is read. CSRuleVariableValue therefore receives this rule's
            ' context.
            oRule.SetMainProperties(50888, 0, 0, 35, 0, 0)
            oRule.SetLookupProperties(346, 393, "Hardware Peep Type Code")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_PeepSiteAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_Hardware_PeepSiteAnswer, RuleSections.Answer, "Hardware", "Peep Site"))
            ' The attribute id "393" is the same as the second lookup id set just above. The rule
            ' number, the lookup ids and this string have to stay in step when any of them is
            ' changed.
            tempComputedValue = Me.DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "393")
            ' Appends to the "PEEP-" prefix, so the logged value below is the full combined
            ' string, not just the looked-up code.
            rc &= tempComputedValue
            Me.AddHistoryLogEntryLookupTableRule(50888, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "Hardware Peep Type Code")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Has no conditions and always returns the fixed base value "AV61ASDRPROT", logged under rule
    ''' 14178.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case39(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
        Dim CurrentVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing
        CurrentVSAWrapping = CurrentWindow.ParentWrapping()
        CurrentGrilleApp = CurrentWindow.Grilleapp()
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        oRule.Wrapping = CurrentVSAWrapping
        oRule.GrilleApp = CurrentGrilleApp

        Dim tempComputedValue As String = String.Empty
        Dim OkToAddHistoryLogEntry As Boolean

        OkToAddHistoryLogEntry = True 'No conditions found.
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "AV61ASDRPROT"
            rc = tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(14178, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.HardwareID, "AV61ASDRPROT")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Starts with "H-24FLTSTK" and then appends up to several colour codes chosen by the Color /
    ''' Finish answers. Rule 84788 requires Paint = "Yes (Exterior and Interior Same)", while 84791
    ''' and 90027 require Paint = "No", so those cannot combine. Example: Paint "No", Frame Options
    ''' Color "White (#141)", and an exterior paint colour answer that matches neither tested text
    ''' gives "H-24FLTSTKPVCW141".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case40(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
        Dim CurrentVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing
        CurrentVSAWrapping = CurrentWindow.ParentWrapping()
        CurrentGrilleApp = CurrentWindow.Grilleapp()
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        Dim WindowInfo As New WindowInfo_WNPC40(CurrentWindow)

        Dim rvValue As String = ""
        oRule.Wrapping = CurrentVSAWrapping
        oRule.GrilleApp = CurrentGrilleApp

        Dim tempComputedValue As String = String.Empty
        Dim OkToAddHistoryLogEntry As Boolean

        OkToAddHistoryLogEntry = True 'No conditions found.
        ' Always true, so the base value is always present before any colour code.
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "H-24FLTSTK"
            rc = tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(49854, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.HardwareID, "H-24FLTSTK")
        End If
        ' oRule is shared by every rule in this function, so it is re-stamped with each rule's
        ' number before that rule's condition is read. Evaluating a condition without this step
        ' would pass the previous rule's context.
        oRule.SetMainProperties(84788, 0, 0, 40, 0, 0)
        ' The condition is an exact comparison with the answer's option text. Any other spelling
        ' of the answer leaves this code out.
        OkToAddHistoryLogEntry = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        If OkToAddHistoryLogEntry = True Then
            oRule.SetLookupProperties(442, 581, "Paint Color (Aluminum Flat Stock)")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, WindowInfo.QV3_ColorFinish_PaintColorAnswer, RuleSections.Answer, "Color / Finish", "Paint Color"))
            ' The attribute id "581" matches the second id given to SetLookupProperties for rule
            ' 84788.
            tempComputedValue = Me.DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "581")
            rc &= tempComputedValue
            Me.AddHistoryLogEntryLookupTableRule(84788, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "Paint Color (Aluminum Flat Stock)")
        End If
        oRule.SetMainProperties(84789, 0, 0, 40, 0, 0)
        ' Rules 84789 and 84790 test the same Exterior Paint Color answer against different texts,
        ' so at most one of their codes is appended. Either can still combine with rule 84788's
        ' code, because that rule depends on a different answer.
        OkToAddHistoryLogEntry = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color"
        If OkToAddHistoryLogEntry = True Then
            oRule.SetLookupProperties(443, 582, "Paint Exterior Color (Aluminum Flat Stock)")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, WindowInfo.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Answer, "Color / Finish", "Exterior Color"))
            tempComputedValue = Me.DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "582")
            rc &= tempComputedValue
            Me.AddHistoryLogEntryLookupTableRule(84789, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "Paint Exterior Color (Aluminum Flat Stock)")
        End If
        oRule.SetMainProperties(84790, 0, 0, 40, 0, 0)
        ' This is the "different colors" branch of the same answer. It uses the exterior frame
        ' paint colours answer and attribute "583" as its lookup source.
        OkToAddHistoryLogEntry = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
        If OkToAddHistoryLogEntry = True Then
            oRule.SetLookupProperties(444, 583, "Paint Exterior Frame Color Code (Alum. Flat Stock)")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Answer, WindowInfo.QV6_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.Answer, "Color / Finish", "Exterior Frame Paint Colors"))
            tempComputedValue = Me.DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "583")
            rc &= tempComputedValue
            Me.AddHistoryLogEntryLookupTableRule(84790, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "Paint Exterior Frame Color Code (Alum. Flat Stock)")
        End If
        oRule.SetMainProperties(84791, 0, 0, 40, 0, 0)
        ' Both parts must hold. AndAlso stops after the first test, so the Frame Options Color
        ' answer is only read when Paint is "No".
        OkToAddHistoryLogEntry = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)"
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "PVCW141"
            rc &= tempComputedValue
            ' The logged value is the whole accumulated string, for example "H-24FLTSTKPVCW141",
            ' not just the suffix.
            Me.AddHistoryLogEntryStandardValueRule(84791, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "PVCW141")
        End If
        oRule.SetMainProperties(90027, 0, 0, 40, 0, 0)
        ' The same two answers as rule 84791, tested in reverse order, but with a different colour
        ' text. The two rules therefore never both append.
        OkToAddHistoryLogEntry = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No"
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "W136"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(90027, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "W136")
        End If

        Return rc
    End Function

    Private Function GetWindowPartIDValue_Case41(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
        Dim CurrentVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing
        CurrentVSAWrapping = CurrentWindow.ParentWrapping()
        CurrentGrilleApp = CurrentWindow.Grilleapp()
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        oRule.Wrapping = CurrentVSAWrapping
        oRule.GrilleApp = CurrentGrilleApp

        Dim tempComputedValue As String = String.Empty
        Dim OkToAddHistoryLogEntry As Boolean

        OkToAddHistoryLogEntry = True 'No conditions found.
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "AASSDRHANDLE"
            rc = tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(14287, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.HardwareID, "AASSDRHANDLE")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' The base "HH___" is added only for assembly 14, so other assemblies start from an empty
    ''' string. After that come a swing-dependent thermal break code, an unconditional "-2", and
    ''' "LP" for a low profile sill. Example: assembly 14, Inswing, Black Thermal Break, Low Profile
    ''' Sill gives "HH___" + "BK" + "THB" + "-2" + "LP" = "HH___BKTHB-2LP". Assembly 14 with
    ''' Outswing and another sill type gives "HH___GVTHBOS-2".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case16(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
        Dim CurrentVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing
        CurrentVSAWrapping = CurrentWindow.ParentWrapping()
        CurrentGrilleApp = CurrentWindow.Grilleapp()
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        Dim WindowInfo As New WindowInfo_WNPC16(CurrentWindow)

        oRule.Wrapping = CurrentVSAWrapping
        oRule.GrilleApp = CurrentGrilleApp

        Dim tempComputedValue As String = String.Empty
        Dim OkToAddHistoryLogEntry As Boolean

        ' This is a comparison, not an assignment: the flag is True only when AssemblyID equals
        ' 14.
        OkToAddHistoryLogEntry = AssemblyID = 14
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "HH___"
            rc = tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(8326, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.HardwareID, "HH___")
        End If
        ' The swing rules are stamped with 0 in the fourth slot, where the other rules in this
        ' case pass 16.
        oRule.SetMainProperties(80269, 0, 0, 0, 0, 0)
        OkToAddHistoryLogEntry = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Inswing"

        ' rc is passed ByVal, so the helper's result has to be assigned back here, or its appended
        ' codes would be lost.
        If OkToAddHistoryLogEntry = True Then rc = GetWindowPartIDValue_Case16_R80269(AssemblyID, PartID, rc, oRule, WindowInfo)

        oRule.SetMainProperties(80270, 0, 0, 0, 0, 0)
        ' "Inswing" and "Outswing" are tested separately. Any other answer calls neither helper
        ' and adds no thermal break code.
        OkToAddHistoryLogEntry = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Outswing"
        If OkToAddHistoryLogEntry = True Then rc = GetWindowPartIDValue_Case16_R80270(AssemblyID, PartID, rc, oRule, WindowInfo)
        ' Always true, so "-2" follows the swing codes in every result. Moving this block would
        ' change where "-2" sits in the part ID.
        OkToAddHistoryLogEntry = True
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "-2"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(74731, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "-2")
        End If
        oRule.SetMainProperties(81355, 0, 0, 16, 0, 0)
        ' Checked last, so "LP" is always the final suffix when the sill type matches.
        OkToAddHistoryLogEntry = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WindowInfo.QV5_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) = "Low Profile Sill"
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "LP"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(81355, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "LP")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Handles the inswing branch of case 16 by appending to the rc it receives. It adds "BK" or
    ''' "WV" depending on the thermal break colour, then always "THB". A colour other than the two
    ''' tested ones gives just "THB".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case16_R80269(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As GeneratedScript_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC16) As String
        Dim tempComputedValue As String = String.Empty
        Dim OkToAddHistoryLogEntry As Boolean

        ' This re-stamps the shared oRule passed in by the caller. The caller sets rule 80270
        ' again before it reads its next condition.
        oRule.SetMainProperties(62328, 0, 0, 16, 0, 0)
        OkToAddHistoryLogEntry = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_ThermalBreakColorAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_ThermalBreakColorAnswer, RuleSections.Condition, "Frame", "Thermal Break Color")) = "Black Thermal Break"
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "BK"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(62328, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "BK")
        End If
        oRule.SetMainProperties(62329, 0, 0, 16, 0, 0)
        OkToAddHistoryLogEntry = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_ThermalBreakColorAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_ThermalBreakColorAnswer, RuleSections.Condition, "Frame", "Thermal Break Color")) = "Standard Grey"
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "WV"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(62329, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "WV")
        End If
        ' Always true, so "THB" closes this helper's output after any colour code.
        OkToAddHistoryLogEntry = True 'No conditions defined.
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "THB"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(32750, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "THB")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Handles the outswing branch of case 16. It always appends "GVTHBOS" to the incoming rc and
    ''' returns the result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case16_R80270(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As GeneratedScript_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC16) As String
        Dim tempComputedValue As String = String.Empty
        Dim OkToAddHistoryLogEntry As Boolean

        OkToAddHistoryLogEntry = True 'No conditions defined.
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "GVTHBOS"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(49845, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "GVTHBOS")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Builds the part ID in this order: "HV___", "PR", "L" or "R" by assembly, "WD", a frame
    ''' thickness code, an optional jamb depth code, and an optional "7". Example: assembly 15
    ''' starts as "HV___PRLWD" before the lookups. An assembly other than 15 or 16 gets neither side
    ''' letter.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case19(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
        Dim CurrentVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing
        CurrentVSAWrapping = CurrentWindow.ParentWrapping()
        CurrentGrilleApp = CurrentWindow.Grilleapp()
        Dim oRule As New BOMRule
        oRule.Window = CurrentWindow
        Dim WindowInfo As New WindowInfo_WNPC19(CurrentWindow)

        Dim rvValue As String = ""
        oRule.Wrapping = CurrentVSAWrapping
        oRule.GrilleApp = CurrentGrilleApp

        Dim tempComputedValue As String = String.Empty
        Dim OkToAddHistoryLogEntry As Boolean

        OkToAddHistoryLogEntry = True 'No conditions defined.
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "HV___"
            rc = tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(20983, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.HardwareID, "HV___")
        End If

        OkToAddHistoryLogEntry = True 'No conditions defined.
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "PR"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(20986, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "PR")
        End If

        ' Assembly 15 adds "L" and assembly 16 adds "R". The two tests are exclusive, so at most
        ' one letter is added.
        OkToAddHistoryLogEntry = AssemblyID = 15
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "L"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(49842, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "L")
        End If
        OkToAddHistoryLogEntry = AssemblyID = 16
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "R"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(49843, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "R")
        End If

        OkToAddHistoryLogEntry = True
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "WD"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(49844, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "WD")
        End If
        ' The frame thickness lookup has no condition, so its attribute is always appended after
        ' "WD".
        oRule.SetMainProperties(20987, 0, 0, 19, 0, 0)
        OkToAddHistoryLogEntry = True 'No conditions defined.
        If OkToAddHistoryLogEntry = True Then
            oRule.SetLookupProperties(254, 288, "Frame Thickness Code")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_FrameThicknessAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_Frame_FrameThicknessAnswer, RuleSections.Answer, "Frame", "Frame Thickness"))
            tempComputedValue = Me.DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "288")
            rc &= tempComputedValue
            Me.AddHistoryLogEntryLookupTableRule(20987, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "Frame Thickness Code")
        End If
        oRule.SetMainProperties(88200, 0, 0, 19, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as (height <= 82.625 and thickness 1
        ' 1/4") or (thickness 1 1/4" and jamb width 6 5/8") or (jamb width 7 1/4"). The last term
        ' alone is enough, so a 7 1/4" jamb passes at any height or thickness. Example: height 90,
        ' thickness 1 1/4", jamb 7 1/4" passes through the third term.
        OkToAddHistoryLogEntry = WindowInfo.DV3_FrameHeightValue <= 82.625 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_FrameThicknessAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_Frame_FrameThicknessAnswer, RuleSections.Condition, "Frame", "Frame Thickness")) = "1 1/4""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_FrameThicknessAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_Frame_FrameThicknessAnswer, RuleSections.Condition, "Frame", "Frame Thickness")) = "1 1/4""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "6 5/8"" (Standard Jamb Width - No Extension)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)"
        If OkToAddHistoryLogEntry = True Then
            oRule.SetLookupProperties(255, 289, "Frame Jamb Depth Code")
            rvValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_BaseJambDepthAnswer", RuleVariableTypes.Answer, WindowInfo.QV5_Frame_BaseJambDepthAnswer, RuleSections.Answer, "Frame", "Base Jamb Depth"))
            ' The attribute id "289" matches the second lookup id set for rule 88200. The base
            ' jamb depth answer supplies the value looked up.
            tempComputedValue = Me.DataAccess.LookupAttribute(rvValue, String.Empty, String.Empty, "289")
            rc &= tempComputedValue
            Me.AddHistoryLogEntryLookupTableRule(88200, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "Frame Jamb Depth Code")
        End If
        oRule.SetMainProperties(80268, 0, 0, 19, 0, 0)
        ' Grouped by precedence, this is true when the jamb width is not 7 1/4" and either the
        ' height is over 82.625 or the thickness is 1 1/2" or 1 5/8". Example: height 90,
        ' thickness 1 1/4", jamb 6 5/8" passes here and also passes rule 88200, so both the jamb
        ' depth code and "7" are appended. With the height at exactly 82.625 and the same answers,
        ' only rule 88200 passes.
        OkToAddHistoryLogEntry = WindowInfo.DV3_FrameHeightValue > 82.625 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) <> "7 1/4"" (Standard Jamb Width - No Extension)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_FrameThicknessAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_Frame_FrameThicknessAnswer, RuleSections.Condition, "Frame", "Frame Thickness")) = "1 1/2""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) <> "7 1/4"" (Standard Jamb Width - No Extension)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_FrameThicknessAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_Frame_FrameThicknessAnswer, RuleSections.Condition, "Frame", "Frame Thickness")) = "1 5/8""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) <> "7 1/4"" (Standard Jamb Width - No Extension)"
        If OkToAddHistoryLogEntry = True Then
            tempComputedValue = "7"
            rc &= tempComputedValue
            Me.AddHistoryLogEntryStandardValueRule(80268, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartIDCode, BomHistoryTargets.HardwareID, "7")
        End If

        Return rc
    End Function

#End Region

End Class
