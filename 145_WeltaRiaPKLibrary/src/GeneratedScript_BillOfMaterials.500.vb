' Builds window part ID codes for product cases 193 and 198. Each case runs a fixed sequence of
' rules that test answers held in a per-window properties object. When a rule's conditions pass,
' it either replaces the running code or appends a fragment to it. The running code is passed
' through each helper as rc and returned, so call order shapes the final string, and a later Set
' rule discards everything built before it. Most rules first point the shared BOMRule at their
' rule number with SetMainProperties, and every change to rc is recorded with an
' AddHistoryLogEntry call carrying a rule number.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    ''' <summary>
    ''' Passes only when neither the paint color answer nor the exterior color answer equals either
    ''' of the two listed colors, so all four tests must fail. On success rc is replaced rather than
    ''' extended, so earlier text is dropped and the result is exactly "RV__". Otherwise rc comes
    ''' back unchanged. The same four tests gate the "VW" suffix in R85067.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R85807(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim PartIDValue As String = String.Empty
        ' The number given here, 85808, is the same one written to the history entry below.
        oRule.SetMainProperties(85808, 0, 0, 193, 0, 0)

        ' Each following test joins with AndAlso, so once one answer matches a listed color, the
        ' remaining answers are not read.
        Dim bPassesConditions As Boolean = Not (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Name, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        bPassesConditions = bPassesConditions AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Name, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Paint Color")) = "A-23 gentek black")
        bPassesConditions = bPassesConditions AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Name, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")
        bPassesConditions = bPassesConditions AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Name, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Exterior Color")) = "A-23 gentek black")

        If bPassesConditions = True Then
            PartIDValue = "RV__"
            rc = PartIDValue
            AddHistoryLogEntryStandardValueRule(85808, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetPartIDValue, _
             BomHistoryTargets.pt_PartIDValue, "RV__")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Always passes and appends a code taken from the "Slider Aluminum Exterior Color Code"
    ''' lookup. The lookup key is the exterior aluminum base color answer, and the value comes from
    ''' attribute column "451". Whatever LookupAttribute returns is appended directly to rc.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R85066(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim PartIDValue As String = String.Empty
        Dim sLookupTable As String = ""
        oRule.SetMainProperties(70034, 0, 0, 193, 0, 0)

        Dim bPassesConditions As Boolean = True

        If bPassesConditions = True Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            sLookupTable = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Name, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ematerialSection, "Base Color", "Exterior Aluminum Base Color"))
            PartIDValue = Me.DataAccess.LookupAttribute(sLookupTable, String.Empty, String.Empty, "451")
            rc = rc & PartIDValue
            AddHistoryLogEntryLookupTableRule(70034, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
                        BomHistoryTargets.pt_PartIDValue, "Slider Aluminum Exterior Color Code")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Applies three color rules in turn, each appending to rc: "BR" when the exterior or paint
    ''' answer is the brown color, "BK" when either is the black color, and "VW" when neither answer
    ''' is either color. BR and BK are tested separately, so exterior brown with paint black passes
    ''' both and rc gains "BRBK". VW can only pass when neither of the others did.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R85067(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim PartIDValue As String = String.Empty
        oRule.SetMainProperties(85068, 0, 0, 193, 0, 0)

        ' An OrElse is built by hand here: the paint answer is read only when the exterior answer
        ' did not match.
        Dim bPassesConditions As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Name, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        If bPassesConditions = False Then
            bPassesConditions = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Name, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"
        End If

        If bPassesConditions = True Then
            PartIDValue = "BR"
            rc = rc & PartIDValue
            AddHistoryLogEntryStandardValueRule(85068, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
             BomHistoryTargets.pt_PartIDValue, "BR")
        End If

        ' Rule 85117 overwrites bPassesConditions, so its result replaces that of rule 85068
        ' instead of combining with it.
        oRule.SetMainProperties(85117, 0, 0, 193, 0, 0)
        bPassesConditions = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Name, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        If bPassesConditions = False Then
            bPassesConditions = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Name, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Paint Color")) = "A-23 gentek black"
        End If

        If bPassesConditions = True Then
            PartIDValue = "BK"
            rc = rc & PartIDValue
            AddHistoryLogEntryStandardValueRule(85117, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
             BomHistoryTargets.pt_PartIDValue, "BK")
        End If

        oRule.SetMainProperties(88303, 0, 0, 193, 0, 0)
        ' Passes only when all four color tests fail, which is the complement of the BR and BK
        ' rules taken together.
        bPassesConditions = Not (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Name, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        bPassesConditions = bPassesConditions AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Name, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Paint Color")) = "A-23 gentek black")
        bPassesConditions = bPassesConditions AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Name, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")
        bPassesConditions = bPassesConditions AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Name, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.eoptionSection, "Color / Finish", "Exterior Color")) = "A-23 gentek black")

        If bPassesConditions = True Then
            PartIDValue = "VW"
            rc = rc & PartIDValue
            AddHistoryLogEntryStandardValueRule(88303, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
             BomHistoryTargets.pt_PartIDValue, "VW")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Builds the case 198 code from scratch. rc starts as "HA___", then gets either a frame color
    ''' lookup or "W", an optional "W" for wood transoms, then "VIC" plus a custom value. R82550 may
    ''' replace the whole string at the end. Example: assembly 79, custom condition true, wood
    ''' transom on a transom product gives "HA___" → "HA___W" → "HA___WW" → "HA___WWVIC" plus the
    ''' custom value. A single transom material answer cannot be both Wood and Welded PVC, so R82550
    ''' does not run in that case.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case198(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow          'set the window in the rule class so we can use the LookUp function(s)
        oRule.Wrapping = oWrapping      'set the layer in the rule class so we can use the LookUp function(s)
        oRule.GrilleApp = oGrilleApp    'set the layergrille in the rule class so we can use the LookUp function(s)
        Dim PartIDValue As String = String.Empty
        Dim sLayer As String = "" 'layer that drives this rule
        Dim winProps As WindowInfo_WNPC198

        'build the WindowInfo Class

        winProps = New WindowInfo_WNPC198(oWindow)

        ' Built once here and shared by the custom condition and the custom value call below.
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Unconditional rule 50281 starts the code with a Set action, since rc is still empty at
        ' this point.
        Dim bPassesConditions As Boolean = True
        If bPassesConditions = True Then
            PartIDValue = "HA___"
            rc = PartIDValue
            AddHistoryLogEntryStandardValueRule(50281, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetPartIDValue, _
                 BomHistoryTargets.pt_PartIDValue, "HA___")
        End If

        ' The rule is pointed at 50282 before the frame color lookup; rule 50281 above runs
        ' without any SetMainProperties call.
        oRule.SetMainProperties(50282, 0, 0, 198, 0, 0)

        ' Both statements after Then belong to the single-line If. The custom condition is
        ' evaluated only while the CFNotSet flag is set, and its result is cached in CF_AcI717Cs
        ' with the flag cleared. The identical line before rule 64312 therefore reuses the stored
        ' value instead of calling CustomCondition again.
        If winProps.CFNotSet_AcI717Cs Then winProps.CF_AcI717Cs = CustomCondition("AcI717Cs", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI717Cs = False

        ' Rules 50282 and 64312 test the cached value and its negation, so exactly one of them
        ' appends: the frame color lookup when it is false, "W" when it is true.
        bPassesConditions = Not (winProps.CF_AcI717Cs)

        If bPassesConditions = True Then

            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            ' The frame options color answer is the lookup key; column "382" of the "Frame PVC
            ' Color Code (EntranceDoor)" table supplies the appended text.
            sLayer = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Name, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.ematerialSection, "Color / Finish", "Frame Options Color"))

            PartIDValue = Me.DataAccess.LookupAttribute(sLayer, String.Empty, String.Empty, "382")

            rc = rc & PartIDValue
            AddHistoryLogEntryLookupTableRule(50282, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
                 BomHistoryTargets.pt_PartIDValue, "Frame PVC Color Code (EntranceDoor)")
        End If

        ' The flag was cleared by the earlier check, so this line does not evaluate the condition
        ' a second time.
        If winProps.CFNotSet_AcI717Cs Then winProps.CF_AcI717Cs = CustomCondition("AcI717Cs", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI717Cs = False

        bPassesConditions = winProps.CF_AcI717Cs

        If bPassesConditions = True Then
            PartIDValue = "W"
            rc = rc & PartIDValue
            AddHistoryLogEntryStandardValueRule(64312, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
                 BomHistoryTargets.pt_PartIDValue, "W")
        End If

        ' A hand-built OrElse that passes when AssemblyID is 79, 124, 80 or 125. Only then is
        ' R80121 consulted, and it may append a further "W".
        bPassesConditions = AssemblyID = 79
        If bPassesConditions = False Then
            bPassesConditions = AssemblyID = 124
        End If
        If bPassesConditions = False Then
            bPassesConditions = AssemblyID = 80
        End If
        If bPassesConditions = False Then
            bPassesConditions = AssemblyID = 125
        End If
        If bPassesConditions = True Then
            ' The helper receives the current rc and its return value replaces it, so its appends
            ' keep the earlier text.
            rc = GetWindowPartIDValue_Case198_R80121(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Unconditional: appends "VIC" and then the text returned by the GETCURRENTAINST717 custom
        ' value. Each append is logged under its own rule number, 62903 and then 62891.
        bPassesConditions = True
        If bPassesConditions = True Then
            PartIDValue = "VIC"
            rc = rc & PartIDValue
            AddHistoryLogEntryStandardValueRule(62903, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
                 BomHistoryTargets.pt_PartIDValue, "VIC")
            PartIDValue = CustomBOMValue("GETCURRENTAINST717", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = rc & PartIDValue
            AddHistoryLogEntryCustomFunctionRule(62891, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
                 BomHistoryTargets.pt_PartIDValue, "GETCURRENTAINST717")
        End If
        ' Unlike the other calls, this one passes 0 rather than 198 in the fourth position. No
        ' further SetMainProperties call is made until after R82550's first rule.
        oRule.SetMainProperties(82550, 0, 0, 0, 0, 0)

        ' Same assembly set as above, but each branch also requires the transom frame material to
        ' be "Welded PVC". Because AndAlso short-circuits, the answer is read only for a matching
        ' assembly.
        bPassesConditions = AssemblyID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Name, winProps.QV6_Frame_TransomFrameMaterialAnswer, RuleSections.eoptionSection, "Frame", "Transom Frame Material")) = "Welded PVC"
        If bPassesConditions = False Then
            bPassesConditions = AssemblyID = 124 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Name, winProps.QV6_Frame_TransomFrameMaterialAnswer, RuleSections.eoptionSection, "Frame", "Transom Frame Material")) = "Welded PVC"
        End If
        If bPassesConditions = False Then
            bPassesConditions = AssemblyID = 80 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Name, winProps.QV6_Frame_TransomFrameMaterialAnswer, RuleSections.eoptionSection, "Frame", "Transom Frame Material")) = "Welded PVC"
        End If
        If bPassesConditions = False Then
            bPassesConditions = AssemblyID = 125 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Name, winProps.QV6_Frame_TransomFrameMaterialAnswer, RuleSections.eoptionSection, "Frame", "Transom Frame Material")) = "Welded PVC"
        End If
        If bPassesConditions = True Then
            ' R82550 begins with a Set rule, so everything built so far is discarded when it runs,
            ' including "VIC" and the custom value.
            rc = GetWindowPartIDValue_Case198_R82550(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "W" only for a transom product type whose operation answer is "Transom" and whose
    ''' transom frame material is "Wood". The product type check comes first, so for other products
    ''' no rule variables are read.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case198_R80121(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC198, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim PartIDValue As String = String.Empty
        oRule.SetMainProperties(80120, 0, 0, 198, 0, 0)

        Dim bPassesConditions As Boolean = (winProps.iPType = WeltaRia.ProductTypes._Transoms AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperationVentingAnswer", RuleVariableTypes.Name, winProps.QV4_UnitType_OperationVentingAnswer, RuleSections.eoptionSection, "Unit Type", "Operation / Venting")) = "Transom")
        bPassesConditions = bPassesConditions AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Name, winProps.QV6_Frame_TransomFrameMaterialAnswer, RuleSections.eoptionSection, "Frame", "Transom Frame Material")) = "Wood"
        If bPassesConditions = True Then
            PartIDValue = "W"
            rc = rc & PartIDValue
            AddHistoryLogEntryStandardValueRule(80120, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
             BomHistoryTargets.pt_PartIDValue, "W")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc with "AA___WVIC". When the jamb width answer is "Other (Jamb Extension
    ''' Included)", it then appends a code chosen by the custom overall width: up to 8.9375 gives
    ''' "9", above that up to 9.9375 gives "10", above that up to 11.9375 gives "11", and anything
    ''' larger gives "13". The bands meet at their bounds, so at most one code is added. For
    ''' example, 10.5 yields "AA___WVIC11" and exactly 8.9375 yields "AA___WVIC9".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case198_R82550(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC198, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim PartIDValue As String = String.Empty

        Dim bPassesConditions As Boolean = True
        If bPassesConditions = True Then
            PartIDValue = "AA___WVIC"
            rc = PartIDValue
            AddHistoryLogEntryStandardValueRule(82548, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetPartIDValue, _
                 BomHistoryTargets.pt_PartIDValue, "AA___WVIC")
        End If
        oRule.SetMainProperties(82551, 0, 0, 198, 0, 0)

        bPassesConditions = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_JambWidthAnswer", RuleVariableTypes.Name, winProps.QV7_Frame_JambWidthAnswer, RuleSections.eoptionSection, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)"
        ' The width is passed in as text through CStr, and the returned value is compared with a
        ' Double literal, relying on the implicit conversion that Option Strict Off permits.
        bPassesConditions = bPassesConditions AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Name, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), RuleSections.eoptionSection, "Frame", "Custom Jamb Overall Width")) <= 8.9375
        If bPassesConditions = True Then
            PartIDValue = "9"
            rc = rc & PartIDValue
            AddHistoryLogEntryStandardValueRule(82551, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
                 BomHistoryTargets.pt_PartIDValue, "9")
        End If
        oRule.SetMainProperties(82552, 0, 0, 198, 0, 0)

        bPassesConditions = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_JambWidthAnswer", RuleVariableTypes.Name, winProps.QV7_Frame_JambWidthAnswer, RuleSections.eoptionSection, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)"
        ' The lower bound is exclusive and the upper inclusive, so a width sitting exactly on a
        ' boundary falls into the lower band.
        bPassesConditions = bPassesConditions AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Name, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), RuleSections.eoptionSection, "Frame", "Custom Jamb Overall Width")) > 8.9375
        bPassesConditions = bPassesConditions AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Name, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), RuleSections.eoptionSection, "Frame", "Custom Jamb Overall Width")) <= 9.9375
        If bPassesConditions = True Then
            PartIDValue = "10"
            rc = rc & PartIDValue
            AddHistoryLogEntryStandardValueRule(82552, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
                 BomHistoryTargets.pt_PartIDValue, "10")
        End If
        oRule.SetMainProperties(82553, 0, 0, 198, 0, 0)

        bPassesConditions = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_JambWidthAnswer", RuleVariableTypes.Name, winProps.QV7_Frame_JambWidthAnswer, RuleSections.eoptionSection, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)"
        bPassesConditions = bPassesConditions AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Name, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), RuleSections.eoptionSection, "Frame", "Custom Jamb Overall Width")) > 9.9375
        bPassesConditions = bPassesConditions AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Name, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), RuleSections.eoptionSection, "Frame", "Custom Jamb Overall Width")) <= 11.9375
        If bPassesConditions = True Then
            PartIDValue = "11"
            rc = rc & PartIDValue
            AddHistoryLogEntryStandardValueRule(82553, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
                 BomHistoryTargets.pt_PartIDValue, "11")
        End If
        oRule.SetMainProperties(82554, 0, 0, 198, 0, 0)

        bPassesConditions = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_JambWidthAnswer", RuleVariableTypes.Name, winProps.QV7_Frame_JambWidthAnswer, RuleSections.eoptionSection, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)"
        ' This band has no upper bound: any width above 11.9375 gets "13", and no band produces
        ' "12".
        bPassesConditions = bPassesConditions AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Name, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), RuleSections.eoptionSection, "Frame", "Custom Jamb Overall Width")) > 11.9375
        If bPassesConditions = True Then
            PartIDValue = "13"
            rc = rc & PartIDValue
            AddHistoryLogEntryStandardValueRule(82554, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartIDValue, _
                 BomHistoryTargets.pt_PartIDValue, "13")
        End If
        Return rc
    End Function
End Class
