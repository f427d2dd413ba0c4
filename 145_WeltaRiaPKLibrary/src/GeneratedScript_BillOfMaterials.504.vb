Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
Imports WeltaRia.VSAPKLibrary.VSACustomLogicWrapper
Imports VB = Microsoft.VisualBasic
Imports WeltaRia.Common.ErrorHandling
Imports WeltaRia.VSAPKLibrary.ErrorHandling
Imports WeltaRia.Customization.FramingLogic
Imports System.Math
Imports System.String

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WNPC: 95      R85443  "

    Private Function GetWindowPartIDValue_Case95_R85444(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC95) As String
        Dim oValue As String = String.Empty
        Dim CFListAnswer As String = ""
#Region " IF True THEN "
        If True Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "AA___"
            ' Replaces whatever rc the caller passed in. rc is passed ByVal, so the caller sees
            ' the built value only through the return value.
            rc = oValue
            ' The history entry is written after rc is updated, so each entry records the whole
            ' part ID built so far, not just the piece added.
            Call AddHistoryLogEntryStandardValueRule(85443, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_StandardValue, BomHistoryTargets.HT_PartID, "AA___")
        End If
#End Region

#Region "DERIVED R85445"
        ' Derive: CVELOOKUPMATH
        ' Rule: Base product type does not contain Sliding
        oRule.SetMainProperties(85445, 0, 0, 95, 0, 0)
        ' True when the base product type is Nothing, empty, or does not contain "sliding" in any
        ' letter case. R85446 and R85447 cover the sliding case, so exactly one of these three
        ' rules appends a code.
        If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            CFListAnswer = CSRuleVariableValue(oRule, (New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.Section1, "Color / Finish", "Frame Options Color")))
            ' Passes the same 382 given to SetLookupProperties above; change both together or the
            ' history names a different lookup than the one read.
            oValue = DataAccess.LookupAttribute(CFListAnswer, String.Empty, String.Empty, "382")
            rc = rc & oValue
            Call AddHistoryLogEntryLookupTableRule(85445, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "Frame PVC Color Code (EntranceDoor)")
        End If
#End Region

#Region "DERIVED R85446"
        ' Derive: CVEAPPEND
        ' Rule: Base product type contains Sliding and Base Color is Cream White #137
        oRule.SetMainProperties(85446, 0, 0, 95, 0, 0)
        ' AndAlso means the base colour answer is only read for sliding products. R85447 uses the
        ' same test with the colour comparison negated, so every other colour, including an empty
        ' answer, gets "W" instead of "C".
        If (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso CSRuleVariableValue(oRule, (New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Section0, "Base Color", "Base Color"))) = "Cream White #137" Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "C"
            rc = rc & oValue
            Call AddHistoryLogEntryStandardValueRule(85446, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "C")
        End If
#End Region

#Region "DERIVED R85447"
        ' Derive: CVEAPPEND
        ' Rule: Base product type contains Sliding and Base Color is not Cream White #137
        oRule.SetMainProperties(85447, 0, 0, 95, 0, 0)
        If (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso CSRuleVariableValue(oRule, (New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Section0, "Base Color", "Base Color"))) <> "Cream White #137" Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "W"
            rc = rc & oValue
            Call AddHistoryLogEntryStandardValueRule(85447, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "W")
        End If
#End Region

#Region "DERIVED R85449"
        ' Derive: CVEAPPEND
        If True Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "V"
            rc = rc & oValue
            Call AddHistoryLogEntryStandardValueRule(85449, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "V")

#Region "DERIVED R85448"
            ' Derive: CVELOOKUPMATH
            oRule.SetMainProperties(85448, 0, 0, 95, 0, 0)
            ' Runs for every product after "V", so the brickmould code is always the last part of
            ' this part ID.
            oRule.SetLookupProperties(337, 384, "Frame Brickmould Code")
            CFListAnswer = CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section1, "Frame", "Brickmould or Nail Fin")))
            oValue = DataAccess.LookupAttribute(CFListAnswer, String.Empty, String.Empty, "384")
            ' The lookup result is appended as returned; no separator is added between codes.
            rc = rc & oValue
            Call AddHistoryLogEntryLookupTableRule(85448, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "Frame Brickmould Code")
#End Region

        End If
#End Region

#Region "Return"
        ' Examples: a non-sliding product gives "AA___" + frame colour code + "V" + brickmould
        ' code. A sliding product in Cream White #137 gives "AA___CV" + brickmould code.
        Return rc
#End Region
    End Function

    Private Function GetWindowPartIDValue_Case95_R85451(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC95) As String
        Dim oValue As String = String.Empty
        Dim CFListAnswer As String = ""
#Region " IF True THEN "
        If True Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "AA___WD"
            ' Replaces the incoming rc. The result is always "AA___WD" followed by the brickmould
            ' code.
            rc = oValue
            Call AddHistoryLogEntryStandardValueRule(85450, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_StandardValue, BomHistoryTargets.HT_PartID, "AA___WD")

#Region "DERIVED R85452"  ' HIGHEST 
            ' BEGIN <- CVELOOKUPMATH
            ' ENDCHECK <- CVENIF
            ' Derive: CVELOOKUPMATH
            oRule.SetMainProperties(85452, 0, 0, 95, 0, 0)
            oRule.SetLookupProperties(337, 384, "Frame Brickmould Code")
            CFListAnswer = CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section1, "Frame", "Brickmould or Nail Fin")))
            ' Passes the same 384 given to SetLookupProperties above; change both together.
            oValue = DataAccess.LookupAttribute(CFListAnswer, String.Empty, String.Empty, "384")
            rc = rc & oValue
            Call AddHistoryLogEntryLookupTableRule(85452, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "Frame Brickmould Code")
#End Region

        End If
#End Region

#Region "Return"
        Return rc
#End Region
    End Function

    Private Function GetWindowPartIDValue_Case95_R85454(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC95) As String
        Dim oValue As String = String.Empty
#Region " IF True THEN "
        If True Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "RH61GPFIN-04"
            ' Fixed part ID. Neither the incoming rc nor winProps is read.
            rc = oValue
            Call AddHistoryLogEntryStandardValueRule(90289, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_StandardValue, BomHistoryTargets.HT_PartID, "RH61GPFIN-04")
        End If
#End Region

#Region "Return"
        Return rc
#End Region
    End Function

#End Region


#Region "WNPC: 98 "

    Private Function GetWindowPartIDValue_Case98(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oValue As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        Dim oRule As BOMRule

        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

        Dim CFListAnswer As String = String.Empty
        ' Begin WNPC: 98 
#Region "DERIVED R13538"  ' STANDARD
        ' BEGIN <- CVESIMPLEVALUE
        ' ENDCHECK <- CVENIF
        ' Derive: CVESIMPLEVALUE

#Region " IF "
        ' Always taken, so this WNPC always returns "ACAULKINGMPC" and reads no answer of the
        ' window.
        If True Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            CFListAnswer = "ACAULKINGMPC"
            oValue = CFListAnswer
            Call AddHistoryLogEntryStandardValueRule(13538, oValue, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_StandardValue, BomHistoryTargets.HT_PartID, "ACAULKINGMPC")
        End If
#End Region

#End Region
        Return oValue


    End Function

#End Region


#Region "WNPC: 100 "

    Private Function GetWindowPartIDValue_Case100(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oValue As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        Dim oRule As BOMRule

        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

        Dim sValue As String = String.Empty
        Dim CFListAnswer As String = ""
        '' Set WindowInfo for this window and WNPC
        Dim winProps As New WindowInfo_WNPC100(oWindow)
        ' Begin WNPC: 100 
#Region "DERIVED R50882"  ' HIGHEST
        ' BEGIN <- CVEAPPEND
        ' ENDCHECK <- CVENIF
        ' Derive: CVEAPPEND

#Region " IF True THEN "
        ' Fixed prefix. The finial and hinge rules below only append to it.
        If True Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            sValue = "FINIAL-"
            oValue = sValue
            Call AddHistoryLogEntryStandardValueRule(50882, oValue, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_StandardValue, BomHistoryTargets.HT_PartID, "FINIAL-")
        End If
#End Region

#End Region

#Region "DERIVED R50883"  ' HIGHEST
        ' BEGIN <- CVEAPPEND
        ' ENDCHECK <- CVENIF
        ' Derive: CVEAPPEND
        ' Rule: Finial Type (Ball-Bearing Hinges Only) is Ball Finials

#Region " IF Finial Type (Ball-Bearing Hinges Only) is Ball Finials THEN "
        oRule.SetMainProperties(50883, 0, 0, 100, 0, 0)
        ' The three finial rules compare one answer with three different texts, so at most one of
        ' "BT-", "PST-" or "PLT-" is appended, and any other answer adds none. SetMainProperties
        ' is called first so oRule carries this rule's id when the answer is read.
        If CSRuleVariableValue(oRule, (New RuleVariable("QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer, RuleSections.Section0, "Hardware", "Finial Type (Ball-Bearing Hinges Only)"))) = "Ball Finials" Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            sValue = "BT-"
            ' Appends to the "FINIAL-" prefix set by R50882, so this rule must stay after it.
            oValue = oValue & sValue
            Call AddHistoryLogEntryStandardValueRule(50883, oValue, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "BT-")
        End If
#End Region

#End Region

#Region "DERIVED R50884"  ' HIGHEST
        ' BEGIN <- CVEAPPEND
        ' ENDCHECK <- CVENIF
        ' Derive: CVEAPPEND
        ' Rule: Finial Type (Ball-Bearing Hinges Only) is Short Pagoda Finials

#Region " IF Finial Type (Ball-Bearing Hinges Only) is Short Pagoda Finials THEN "
        oRule.SetMainProperties(50884, 0, 0, 100, 0, 0)
        If CSRuleVariableValue(oRule, (New RuleVariable("QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer, RuleSections.Section0, "Hardware", "Finial Type (Ball-Bearing Hinges Only)"))) = "Short Pagoda Finials" Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            sValue = "PST-"
            oValue = oValue & sValue
            Call AddHistoryLogEntryStandardValueRule(50884, oValue, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "PST-")
        End If
#End Region

#End Region

#Region "DERIVED R50885"  ' HIGH
        ' BEGIN <- CVEAPPEND
        ' ENDCHECK <- CVENIF
        ' Derive: CVEAPPEND
        ' Rule: Finial Type (Ball-Bearing Hinges Only) is Long Pagoda Finials

#Region " IF Finial Type (Ball-Bearing Hinges Only) is Long Pagoda Finials THEN "
        oRule.SetMainProperties(50885, 0, 0, 100, 0, 0)
        If CSRuleVariableValue(oRule, (New RuleVariable("QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer, RuleSections.Section0, "Hardware", "Finial Type (Ball-Bearing Hinges Only)"))) = "Long Pagoda Finials" Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            sValue = "PLT-"
            oValue = oValue & sValue
            Call AddHistoryLogEntryStandardValueRule(50885, oValue, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "PLT-")
        End If
#End Region

#End Region

#Region "DERIVED R50886"  ' HIGH
        ' BEGIN <- CVELOOKUPMATH
        ' ENDCHECK <- CVENIF
        ' Derive: CVELOOKUPMATH

#Region " IF True THEN "
        oRule.SetMainProperties(50886, 0, 0, 100, 0, 0)
        If True Then
            ' Always runs, so the hinge colour code is the last part of the result.
            oRule.SetLookupProperties(345, 392, "Hardware Hinge Color Code")
            CFListAnswer = CSRuleVariableValue(oRule, (New RuleVariable("QV3_Hardware_HingeTypeAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV3_Hardware_HingeTypeAnswer, RuleSections.Section1, "Hardware", "Hinge Type")))
            sValue = DataAccess.LookupAttribute(CFListAnswer, String.Empty, String.Empty, "392")
            oValue = oValue & sValue
            Call AddHistoryLogEntryLookupTableRule(50886, oValue, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "Hardware Hinge Color Code")
        End If
#End Region

#End Region
        ' Examples: "Ball Finials" gives "FINIAL-BT-" + hinge colour code. An answer not matched
        ' above gives "FINIAL-" + hinge colour code.
        Return oValue


    End Function

#End Region


#Region "WNPC: 108 "

    Private Function GetWindowPartIDValue_Case108(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oValue As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        Dim oRule As BOMRule

        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

        '' Set WindowInfo for this window and WNPC
        Dim winProps As New WindowInfo_WNPC108(oWindow)
        '' Set BOMLookupRoutineAttributes 
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Begin WNPC: 108 
        If Not winProps.iPType = ProductTypes.Stinger Then
            ' This test and the next one are complementary on iPType, so exactly one builder runs.
            ' Both receive the empty oValue and replace it with "HA___" before appending.
            oValue = GetWindowPartIDValue_Case108_R57365(AssemblyID, PartID, oValue, oRule, winProps, oAttributes)
        End If
        If winProps.iPType = ProductTypes.Stinger Then
            oValue = GetWindowPartIDValue_Case108_R57369(AssemblyID, PartID, oValue, oRule, winProps, oAttributes)
        End If
        Return oValue

    End Function

    Private Function GetWindowPartIDValue_Case108_R57365(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC108, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim oValue As String = String.Empty
        Dim CFListAnswer As String = ""
#Region "DERIVED R8332"  ' HIGH 
        ' BEGIN <- CVESIMPLEVALUE
        ' ENDCHECK <- CVEIF
        ' Derive: CVESIMPLEVALUE

#Region " IF True THEN "
        If True Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "HA___"
            rc = oValue
            Call AddHistoryLogEntryStandardValueRule(8332, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_StandardValue, BomHistoryTargets.HT_PartID, "HA___")
        End If
#End Region
#End Region

#Region "DERIVED R50113"  ' HIGH 
        ' BEGIN <- CVELOOKUPMATH
        ' ENDCHECK <- CVEIF
        ' Derive: CVELOOKUPMATH
        ' Rule: Custom routine AcI493Cfx at custom location is not true

#Region " IF Custom routine AcI493Cfx at custom location is not true THEN "
        oRule.SetMainProperties(50113, 0, 0, 108, 0, 0)
        ' The custom routine runs at most once per winProps. The CFNotSet flag is cleared after
        ' the first call and the result is cached in CF_AcI493Cfx, so this guard and the identical
        ' one before R50114 share one answer. Keep both guards so either rule still works if the
        ' other is moved or removed.
        If winProps.CFNotSet_AcI493Cfx Then winProps.CF_AcI493Cfx = CustomCondition("AcI493Cfx", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI493Cfx = False
        ' R50113 and R50114 test the same cached result with opposite sense, so exactly one of
        ' them appends: either the weatherstrip colour code here, or the frame colour code
        ' followed by "CF" below.
        If Not winProps.CF_AcI493Cfx Then
            oRule.SetLookupProperties(397, 462, "Frame WeatherStrip Color Code NEW")
            CFListAnswer = CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_WeatherstripColorAnswer, RuleSections.Section1, "Frame", "Weatherstrip Color")))
            oValue = DataAccess.LookupAttribute(CFListAnswer, String.Empty, String.Empty, "462")
            rc = rc & oValue
            Call AddHistoryLogEntryLookupTableRule(50113, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "Frame WeatherStrip Color Code NEW")
        End If
#End Region
#End Region

#Region "DERIVED R50114"  ' HIGH 
        ' BEGIN <- CVELOOKUPMATH
        ' ENDCHECK <- CVEIF
        ' Derive: CVELOOKUPMATH
        ' Rule: Custom routine AcI493Cfx at custom location returns True

#Region " IF Custom routine AcI493Cfx at custom location returns True THEN "
        oRule.SetMainProperties(50114, 0, 0, 108, 0, 0)
        ' When R50113 has already run, the flag is False here and the cached result is reused
        ' without calling the routine again.
        If winProps.CFNotSet_AcI493Cfx Then winProps.CF_AcI493Cfx = CustomCondition("AcI493Cfx", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI493Cfx = False
        If winProps.CF_AcI493Cfx Then
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            CFListAnswer = CSRuleVariableValue(oRule, (New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.Section1, "Color / Finish", "Frame Options Color")))
            oValue = DataAccess.LookupAttribute(CFListAnswer, String.Empty, String.Empty, "382")
            rc = rc & oValue
            Call AddHistoryLogEntryLookupTableRule(50114, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "Frame PVC Color Code (EntranceDoor)")

#Region "DERIVED R50116"  ' HIGH
            ' BEGIN <- CVEAPPEND
            ' ENDCHECK <- CVEIF
            ' Derive: CVEAPPEND
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "CF"
            rc = rc & oValue
            Call AddHistoryLogEntryStandardValueRule(50116, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "CF")
#End Region

        End If
#End Region
#End Region

#Region "DERIVED R50118"  ' HIGH (Result = "C")
        ' BEGIN <- CVESIMPLEVALUE
        ' ENDCHECK <- CVEIF
        ' Derive: CVESIMPLEVALUE
        ' Rule: Custom routine AcI493Ccomp at custom location returns True

#Region " IF Custom routine AcI493Ccomp at custom location returns True THEN "
        ' Cached the same way as AcI493Cfx. This rule does not depend on the colour branch or on
        ' the "M" rule below, so both "C" and "M" can be appended, always in that order.
        If winProps.CFNotSet_AcI493Ccomp Then winProps.CF_AcI493Ccomp = CustomCondition("AcI493Ccomp", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI493Ccomp = False
        If winProps.CF_AcI493Ccomp Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "C"
            rc = rc & oValue
            Call AddHistoryLogEntryStandardValueRule(50118, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "C")
        End If
#End Region

#End Region

#Region "DERIVED R50117"  ' HIGH
        ' BEGIN <- CVESIMPLEVALUE
        ' ENDCHECK <- CVEIF
        ' Derive: CVESIMPLEVALUE
        ' Rule: Custom routine AcI493Cmag at custom location returns True

#Region " IF Custom routine AcI493Cmag at custom location returns True THEN "
        If winProps.CFNotSet_AcI493Cmag Then winProps.CF_AcI493Cmag = CustomCondition("AcI493Cmag", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI493Cmag = False
        If winProps.CF_AcI493Cmag Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "M"
            rc = rc & oValue
            Call AddHistoryLogEntryStandardValueRule(50117, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "M")
        End If
#End Region

#End Region

#Region "DERIVED R50119"  ' HIGHEST 
        ' BEGIN <- CVEAPPEND
        ' ENDCHECK <- CVEIF
        ' Derive: CVEAPPEND

#Region " IF True THEN "
        If True Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "WS"
            ' Always runs, so every non-Stinger part ID ends in "WS".
            rc = rc & oValue
            Call AddHistoryLogEntryStandardValueRule(50119, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "WS")
        End If
#End Region
#End Region

#Region "Return"
        ' Examples: with all three routines false the result is "HA___" + weatherstrip code +
        ' "WS". With all three true it is "HA___" + frame colour code + "CFCMWS".
        Return rc
#End Region
    End Function

    ''' <summary>
    ''' Stinger builder. No custom routine is consulted here, unlike the other builder.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case108_R57369(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC108, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim oValue As String = String.Empty
        Dim CFListAnswer As String = ""
#Region " IF True THEN "
        If True Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "HA___"
            rc = oValue
            Call AddHistoryLogEntryStandardValueRule(57366, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_StandardValue, BomHistoryTargets.HT_PartID, "HA___")

#Region "DERIVED R57367"  ' HIGH 
            ' BEGIN <- CVELOOKUPMATH
            ' ENDCHECK <- CVENIF
            ' Derive: CVELOOKUPMATH
            oRule.SetMainProperties(57367, 0, 0, 108, 0, 0)
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            CFListAnswer = CSRuleVariableValue(oRule, (New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.Section1, "Color / Finish", "Frame Options Color")))
            oValue = DataAccess.LookupAttribute(CFListAnswer, String.Empty, String.Empty, "382")
            rc = rc & oValue
            Call AddHistoryLogEntryLookupTableRule(57367, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "Frame PVC Color Code (EntranceDoor)")
#End Region

#Region "DERIVED 57368"  ' HIGH (Result in rc: "FWS")
            ' BEGIN <- CVEAPPEND
            ' ENDCHECK <- CVENIF
            ' Derive: CVEAPPEND
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            oValue = "FWS"
            rc = rc & oValue
            Call AddHistoryLogEntryStandardValueRule(57368, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_ValueAppended, BomHistoryTargets.HT_PartID, "FWS")
#End Region

        End If
#End Region

#Region "Return"
        ' Result: "HA___" + frame colour code + "FWS".
        Return rc
#End Region
    End Function

#End Region


#Region "WNPC: 109 "

    Private Function GetWindowPartIDValue_Case109(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oValue As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        Dim oRule As BOMRule

        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

        Dim CFListAnswer As String = String.Empty
        '' Set WindowInfo for this window and WNPC
        Dim winProps As New WindowInfo_WNPC109(oWindow)
        ' Begin WNPC: 109 
#Region "DERIVED R85426"  ' HIGH
        ' BEGIN <- CVESIMPLEVALUE
        ' ENDCHECK <- CVEIF
        ' Derive: CVESIMPLEVALUE

#Region " IF True THEN "
        If True Then
            ' SET THE RESULT OF THE DERIVATION IN THE PART ID VALUE 
            CFListAnswer = "UNDEFINED"
            ' Default part ID. It stays "UNDEFINED" unless one of the three brickmould branches
            ' below runs.
            oValue = CFListAnswer
            Call AddHistoryLogEntryStandardValueRule(85426, oValue, AssemblyID, -1, PartID, -1, BomHistoryActions.HA_StandardValue, BomHistoryTargets.HT_PartID, "UNDEFINED")
        End If
#End Region

#End Region

#Region "DERIVED R85415"  ' HIGH
        ' BEGIN <- CVESIMPLEVALUE
        ' ENDCHECK <- CVEIF
        ' Derive: CVESIMPLEVALUE
        ' Rule: Brickmould or Nail Fin is one of the PVC Brickmould answers with Ext Sill 1 1/4"

#Region " IF Brickmould or Nail Fin is a PVC Brickmould THEN "
        oRule.SetMainProperties(85415, 0, 0, 0, 0, 0)
        ' Each OrElse term builds a new RuleVariable and reads the answer again, stopping at the
        ' first match. The texts must match the answer text, with the inch mark written as a
        ' doubled quote.
        If CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "PVC Brickmould, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then
            oValue = GetWindowPartIDValue_Case109_R85415(AssemblyID, PartID, oValue, oRule, winProps)
        End If
#End Region

#End Region

#Region "DERIVED R85422"  ' HIGH 
        ' BEGIN <- CVESIMPLEVALUE
        ' ENDCHECK <- CVEIF
        ' Derive: CVESIMPLEVALUE
        ' Rule: Brickmould or Nail Fin is one of the Wood or PVC Capped Wood Brickmould answers

#Region " IF Brickmould or Nail Fin is a Wood Brickmould THEN "
        oRule.SetMainProperties(85422, 0, 0, 0, 0, 0)
        ' The eight wood answers here, the three PVC answers above and "Nail Fin Only" below do
        ' not overlap, so at most one branch runs, and it receives "UNDEFINED" as its incoming
        ' value.
        If CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "Wood Brickmould, 1 1/2""" OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "Wood Brickmould, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "2"" Wood Brickmould" OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "Contour Wood Brickmould 2""" OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "PVC Capped Wood Brickmould, 1 1/2""" OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "PVC Capped Wood Brickmould, Ext Sill 2""" OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "Contour PVC Capped Wood Brickmould 2""" Then
            oValue = GetWindowPartIDValue_Case109_R85422(AssemblyID, PartID, oValue, oRule, winProps)
        End If
#End Region

#End Region

#Region "DERIVED R85425"  ' HIGHEST
        ' BEGIN <- CVESIMPLEVALUE
        ' ENDCHECK <- CVEIF
        ' Derive: CVESIMPLEVALUE
        ' Rule: Brickmould or Nail Fin is Nail Fin Only

#Region " IF Brickmould or Nail Fin is Nail Fin Only THEN "
        oRule.SetMainProperties(85425, 0, 0, 0, 0, 0)
        ' Must stay after the PVC and wood branches; otherwise a change to their answer lists
        ' could let two branches run in a different order.
        If CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.VariableTypeDecipher, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Section0, "Frame", "Brickmould or Nail Fin"))) = "Nail Fin Only" Then
            oValue = GetWindowPartIDValue_Case109_R85425(AssemblyID, PartID, oValue, oRule, winProps)
        End If
#End Region

#End Region


        Return oValue

    End Function

#End Region

End Class
