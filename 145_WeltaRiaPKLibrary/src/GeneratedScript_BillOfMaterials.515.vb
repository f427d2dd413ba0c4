Option Strict Off
Option Explicit On

Imports WeltaRia.DataAccess
Imports Microsoft.VisualBasic.ControlChars
Imports WeltaRia.ProductHelper

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " GENERATED CODE: DO NOT EDIT OR DELETE THIS AREA!!! "

#Region " Generated section rev 18 "

#Region " Window Routine: WNPC46 "

    Private Function GetWindowPartIDValue_Case46_R85083(ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty

        Dim bProcessRuleset As Boolean

        oRule.SetMainProperties(85084, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.BaseValue, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.NotDefined, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.BaseValue, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.NotDefined, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")
        If bProcessRuleset Then
            sTemp = "BR"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(85084, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "BR")
        End If

        oRule.SetMainProperties(85085, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.BaseValue, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.NotDefined, "Color / Finish", "Paint Color")) = "A-23 gentek black")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.BaseValue, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.NotDefined, "Color / Finish", "Exterior Color")) = "A-23 gentek black")
        If bProcessRuleset Then
            sTemp = "BK"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(85085, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "BK")
        End If

        oRule.SetMainProperties(88307, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.BaseValue, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.NotDefined, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.BaseValue, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.NotDefined, "Color / Finish", "Paint Color")) <> "A-23 gentek black") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.BaseValue, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.NotDefined, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.BaseValue, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.NotDefined, "Color / Finish", "Exterior Color")) <> "A-23 gentek black")
        If bProcessRuleset Then
            sTemp = "VW"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(88307, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "VW")
        End If

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case46_R80256(ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty

        Dim bProcessRuleset As Boolean

        bProcessRuleset = True
        If bProcessRuleset Then
            sTemp = "LV__"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(68258, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.SetValue, BOMHistoryTargets.QuestionValue, "LV__")
        End If

        oRule.SetMainProperties(80508, 0, 0, 0, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer", RuleVariableTypes.BaseValue, winProps.QV17_Screen_SliderScreenColorAnswer, RuleSections.NotDefined, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color")
        If bProcessRuleset Then
            rc = GetWindowPartIDValue_Case46_R80508(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(80509, 0, 0, 0, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer", RuleVariableTypes.BaseValue, winProps.QV17_Screen_SliderScreenColorAnswer, RuleSections.NotDefined, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer", RuleVariableTypes.BaseValue, winProps.QV17_Screen_SliderScreenColorAnswer, RuleSections.NotDefined, "Screen", "Slider Screen Color ")) = "Unanswered")
        If bProcessRuleset Then
            rc = GetWindowPartIDValue_Case46_R80509(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        bProcessRuleset = True
        If bProcessRuleset Then
            sTemp = "PLVC"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(85781, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "PLVC")
        End If

        oRule.SetMainProperties(87038, 0, 0, 46, 0, 0)
        bProcessRuleset = (winProps.iBasePType = ProductTypes.NonCS_SlidingPatioDoor) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.BaseValue, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.NotDefined, "Screen", "Screen Side")) <> "Right")
        If bProcessRuleset = False Then bProcessRuleset = ((winProps.iBasePType = ProductTypes.NonCS_SlidingWindow) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.BaseValue, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.NotDefined, "Screen", "Screen Option")) = "One Sliding Screen")) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.BaseValue, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.NotDefined, "Screen", "Screen Side")) = "Left")
        If bProcessRuleset = False Then bProcessRuleset = (AssemblyID = 24) AndAlso ((winProps.iBasePType = ProductTypes.NonCS_SlidingWindow) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.BaseValue, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.NotDefined, "Screen", "Screen Option")) = "Two Sliding Screens"))
        If bProcessRuleset Then
            sTemp = "-"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(87038, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "-")
        End If

        oRule.SetMainProperties(87039, 0, 0, 46, 0, 0)
        bProcessRuleset = (winProps.iBasePType = ProductTypes.NonCS_SlidingPatioDoor) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.BaseValue, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.NotDefined, "Screen", "Screen Side")) = "Right")
        If bProcessRuleset = False Then bProcessRuleset = ((winProps.iBasePType = ProductTypes.NonCS_SlidingWindow) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.BaseValue, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.NotDefined, "Screen", "Screen Option")) = "One Sliding Screen")) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.BaseValue, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.NotDefined, "Screen", "Screen Side")) = "Right")
        If bProcessRuleset = False Then bProcessRuleset = (AssemblyID = 39) AndAlso ((winProps.iBasePType = ProductTypes.NonCS_SlidingWindow) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.BaseValue, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.NotDefined, "Screen", "Screen Option")) = "Two Sliding Screens"))
        If bProcessRuleset Then
            sTemp = "Q"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(87039, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "Q")
        End If

        bProcessRuleset = True
        If bProcessRuleset Then
            sTemp = "R"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(85785, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "R")
        End If

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case46_R80508(ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim bProcessRuleset As Boolean

        oRule.SetMainProperties(85095, 0, 0, 0, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.BaseValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.NotDefined, "Color / Finish", "Paint")) = "No")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.BaseValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.NotDefined, "Color / Finish", "Paint")) = "Interior")
        If bProcessRuleset Then
            rc = GetWindowPartIDValue_Case46_R85095(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(85096, 0, 0, 0, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.BaseValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.NotDefined, "Color / Finish", "Paint")) = "Exterior")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.BaseValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.NotDefined, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.BaseValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.NotDefined, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")
        If bProcessRuleset Then
            rc = GetWindowPartIDValue_Case46_R85096(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case46_R85095(ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty

        Dim bProcessRuleset As Boolean

        oRule.SetMainProperties(80507, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.BaseValue, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.NotDefined, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)")
        If bProcessRuleset Then
            sTemp = "B"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(80507, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "B")
        End If

        oRule.SetMainProperties(82854, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.BaseValue, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.NotDefined, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)")
        If bProcessRuleset Then
            sTemp = "K"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(82854, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "K")
        End If

        oRule.SetMainProperties(84402, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.BaseValue, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.NotDefined, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized")
        If bProcessRuleset Then
            sTemp = "A"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(84402, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "A")
        End If

        oRule.SetMainProperties(80506, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.BaseValue, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.NotDefined, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")
        If bProcessRuleset Then
            sTemp = "W"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(80506, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "W")
        End If

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case46_R85096(ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty

        Dim bProcessRuleset As Boolean

        oRule.SetMainProperties(85097, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.BaseValue, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.NotDefined, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.BaseValue, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.NotDefined, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")
        If bProcessRuleset Then
            sTemp = "B"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(85097, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "B")
        End If

        oRule.SetMainProperties(85098, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.BaseValue, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.NotDefined, "Color / Finish", "Paint Color")) = "A-23 gentek black")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.BaseValue, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.NotDefined, "Color / Finish", "Exterior Color")) = "A-23 gentek black")
        If bProcessRuleset Then
            sTemp = "K"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(85098, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "K")
        End If

        oRule.SetMainProperties(88309, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.BaseValue, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.NotDefined, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.BaseValue, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.NotDefined, "Color / Finish", "Paint Color")) <> "A-23 gentek black") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.BaseValue, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.NotDefined, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.BaseValue, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.NotDefined, "Color / Finish", "Exterior Color")) <> "A-23 gentek black")
        If bProcessRuleset Then
            sTemp = "W"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(88309, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "W")
        End If

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case46_R80509(ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim bProcessRuleset As Boolean

        oRule.SetMainProperties(85089, 0, 0, 0, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.BaseValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.NotDefined, "Color / Finish", "Paint")) = "No")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.BaseValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.NotDefined, "Color / Finish", "Paint")) = "Exterior")
        If bProcessRuleset Then
            rc = GetWindowPartIDValue_Case46_R85089(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(85090, 0, 0, 0, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.BaseValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.NotDefined, "Color / Finish", "Paint")) = "Interior")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.BaseValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.NotDefined, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")
        If bProcessRuleset = False Then bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.BaseValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.NotDefined, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")
        If bProcessRuleset Then
            rc = GetWindowPartIDValue_Case46_R85090(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case46_R85089(ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTemp As String = String.Empty

        Dim bProcessRuleset As Boolean

        oRule.SetMainProperties(80200, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.BaseValue, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.NotDefined, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)")
        If bProcessRuleset Then
            sTemp = "B"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(80200, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "B")
        End If

        oRule.SetMainProperties(82853, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.BaseValue, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.NotDefined, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)")
        If bProcessRuleset Then
            sTemp = "K"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(82853, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "K")
        End If

        oRule.SetMainProperties(85088, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.BaseValue, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.NotDefined, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized")
        If bProcessRuleset Then
            sTemp = "A"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(85088, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "A")
        End If

        oRule.SetMainProperties(80201, 0, 0, 46, 0, 0)
        bProcessRuleset = (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.BaseValue, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.NotDefined, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)")
        If bProcessRuleset Then
            sTemp = "W"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(80201, rc, AssemblyID, -1, PartID, -1, BOMHistoryActions.IsExtendedDefinitionComponent, BOMHistoryTargets.QuestionValue, "W")
        End If

        Return rc
    End Function

#End Region '  Window Routine: WNPC46 

#End Region ' Generated section Rev 18 

#End Region ' end generated code
End Class
