' Builds bill-of-materials part-ID strings for several window assembly cases by joining fixed
' codes with codes chosen from the window's answers, such as base color, paint, frame height and
' custom jamb width. Each case method wraps the source window, its parent wrapping and grille
' application in a BOMRule and reads answers through a per-case WindowInfo object. It tests those
' answers with CSRuleVariableValue, calling SetMainProperties first to point the rule at a rule
' number. Each fragment written here is logged together with the value built so far: a fragment
' that starts the value is logged as an added part, and one appended to it as a modified part. The
' order of the blocks fixes the order of the codes in the result.
Option Strict Off
Option Explicit On

Imports PKDatabaseAccessLibrary
Imports WeltaRia.DBInterface
Imports WeltaRia.CrossInterface
Imports WeltaRia.BrowserInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds the case-578 part ID under rule 89374 and returns it. The incoming rc is replaced by
    ''' "A___" before anything is appended, so the value the caller passed is discarded. After that
    ''' come, in order, a color code (WV or CV), then IC, then at most one jamb size. Example:
    ''' series 24, Base Color "Cream White #137", Jamb Width "Other (Jamb Extension Included)",
    ''' extension "Custom", overall width 11 gives "A___" + "WV" + "IC" + "9.25" = "A___WVIC9.25".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case578_R89374(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC578) As String
        'Purpose for "A": A series sash, 5" tall
        'Purpose for "A___": Tilt Latch Generator
        Dim PartValue As String = String.Empty
        ' One flag gates every block in turn; each block sets it afresh before testing it.
        Dim booleanWriteValue As Boolean
        booleanWriteValue = True
        If booleanWriteValue Then
            PartValue = "A___"
            ' Assignment rather than append makes this the start of the value, which is why the
            ' entry is logged as AddedPart (rule 89373).
            rc = PartValue
            AddHistoryLogEntryStandardValueRule(89373, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "A___")
        End If

        ' Called before the tests so the CSRuleVariableValue calls that follow receive oRule set
        ' to rule 89375.
        oRule.SetMainProperties(89375, 0, 0, 578, 0, 0)
        Dim ConditionA As Integer
        ' AndAlso short-circuits, so the color answer is only read when the series is 21. Series
        ' 22 and 23 get the same test below, and series 24 passes with any color. Example: series
        ' 23 with "White #141" fails this test and the next one, passes the third, and appends WV.
        If winProps.iSeriesID = 21 AndAlso _
    CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.QuestionTab, "Base Color", "Base Color")) = "White #141" Then
            ConditionA = 1
        Else
            ConditionA = 0
        End If
        booleanWriteValue = ConditionA <> 0
        ' The chain of If Not blocks works as an OR: each later test runs only when every earlier
        ' one has failed.
        If Not booleanWriteValue Then
            Dim ConditionB As Integer
            If winProps.iSeriesID = 22 AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.QuestionTab, "Base Color", "Base Color")) = "White #141" Then
                ConditionB = 1
            Else
                ConditionB = 0
            End If
            booleanWriteValue = ConditionB <> 0
        End If
        If Not booleanWriteValue Then
            Dim ConditionC As Integer
            If winProps.iSeriesID = 23 AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.QuestionTab, "Base Color", "Base Color")) = "White #141" Then
                ConditionC = 1
            Else
                ConditionC = 0
            End If
            booleanWriteValue = ConditionC <> 0
        End If
        If Not booleanWriteValue Then
            ' Series 24 needs no color, so a series-24 window gets WV even with "Cream White
            ' #137". It can never get CV, because the CV rule stops at series 23.
            booleanWriteValue = (winProps.iSeriesID = 24)
        End If
        If booleanWriteValue Then
            PartValue = "WV"
            ' From here on fragments are appended with &=. Each log entry receives the cumulative
            ' rc, for example "A___WV", not just the fragment.
            rc &= PartValue
            AddHistoryLogEntryStandardValueRule(89375, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "WV")
        End If

        ' Same three-way OR as rule 89375, but for "Cream White #137" and with no series-24
        ' branch. One answer cannot equal both color strings, so WV and CV are never both appended
        ' for series 21 to 23.
        oRule.SetMainProperties(89376, 0, 0, 578, 0, 0)
        Dim ConditionD As Integer
        If winProps.iSeriesID = 21 AndAlso _
    CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.QuestionTab, "Base Color", "Base Color")) = "Cream White #137" Then
            ConditionD = 1
        Else
            ConditionD = 0
        End If
        booleanWriteValue = ConditionD <> 0
        If Not booleanWriteValue Then
            Dim ConditionB As Integer
            If winProps.iSeriesID = 22 AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.QuestionTab, "Base Color", "Base Color")) = "Cream White #137" Then
                ConditionB = 1
            Else
                ConditionB = 0
            End If
            booleanWriteValue = ConditionB <> 0
        End If
        If Not booleanWriteValue Then
            Dim ConditionC As Integer
            If winProps.iSeriesID = 23 AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.QuestionTab, "Base Color", "Base Color")) = "Cream White #137" Then
                ConditionC = 1
            Else
                ConditionC = 0
            End If
            booleanWriteValue = ConditionC <> 0
        End If
        If booleanWriteValue Then
            PartValue = "CV"
            rc &= PartValue
            AddHistoryLogEntryStandardValueRule(89376, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "CV")
        End If

        ' IC is appended for every window, after any color code and before any jamb size.
        booleanWriteValue = True
        If booleanWriteValue Then
            PartValue = "IC"
            rc &= PartValue
            AddHistoryLogEntryStandardValueRule(89377, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "IC")
        End If

        ' The three jamb rules share two gates: Jamb Width "Other (Jamb Extension Included)" and
        ' extension width "Custom". They then test the ranges (9.75, 10.5], (10.5, 11.5] and
        ' (11.5, 12], which do not overlap, so at most one of 8.25, 9.25 or 9.75 is appended. A
        ' width of 9.75 or less, or above 12, adds no size.
        oRule.SetMainProperties(89378, 0, 0, 578, 0, 0)
        booleanWriteValue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_JambWidthAnswer, RuleSections.QuestionTab, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        If booleanWriteValue Then
            booleanWriteValue = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.QuestionTab, "Frame", "Other Jamb Extension Width")) = "Custom")
        End If
        If booleanWriteValue Then
            ' The float answer travels as a string: CStr formats it for the RuleVariable and CDbl
            ' parses the returned value back. A non-numeric return would throw
            ' InvalidCastException here.
            booleanWriteValue = (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.QuestionTab, "Frame", "Custom Jamb Overall Width"))) > 9.75)
        End If
        If booleanWriteValue Then
            ' The upper bound is inclusive: a width of exactly 10.5 gets 8.25, not 9.25.
            booleanWriteValue = (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.QuestionTab, "Frame", "Custom Jamb Overall Width"))) <= 10.5)
        End If
        If booleanWriteValue Then
            PartValue = "8.25"
            rc &= PartValue
            AddHistoryLogEntryStandardValueRule(89378, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "8.25")
        End If
        oRule.SetMainProperties(89379, 0, 0, 578, 0, 0)
        booleanWriteValue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_JambWidthAnswer, RuleSections.QuestionTab, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        If booleanWriteValue Then
            booleanWriteValue = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.QuestionTab, "Frame", "Other Jamb Extension Width")) = "Custom")
        End If
        If booleanWriteValue Then
            ' Example: 11.5 is above 10.5 and at most 11.5, so it appends 9.25; 11.6 falls through
            ' to the next rule and gets 9.75.
            booleanWriteValue = (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.QuestionTab, "Frame", "Custom Jamb Overall Width"))) > 10.5)
        End If
        If booleanWriteValue Then
            booleanWriteValue = (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.QuestionTab, "Frame", "Custom Jamb Overall Width"))) <= 11.5)
        End If
        If booleanWriteValue Then
            PartValue = "9.25"
            rc &= PartValue
            AddHistoryLogEntryStandardValueRule(89379, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "9.25")
        End If
        oRule.SetMainProperties(89380, 0, 0, 578, 0, 0)
        booleanWriteValue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_JambWidthAnswer, RuleSections.QuestionTab, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        If booleanWriteValue Then
            booleanWriteValue = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.QuestionTab, "Frame", "Other Jamb Extension Width")) = "Custom")
        End If
        If booleanWriteValue Then
            booleanWriteValue = (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.QuestionTab, "Frame", "Custom Jamb Overall Width"))) > 11.5)
        End If
        If booleanWriteValue Then
            ' 12 is the top of the last range; a width of 12.25 passes both gates but appends
            ' nothing.
            booleanWriteValue = (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.QuestionTab, "Frame", "Custom Jamb Overall Width"))) <= 12)
        End If
        If booleanWriteValue Then
            PartValue = "9.75"
            rc &= PartValue
            AddHistoryLogEntryStandardValueRule(89380, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "9.75")
        End If
        ' rc is passed ByVal, so the caller sees the built string only through this return value.
        Return rc
    End Function
    ''' <summary>
    ''' Builds the case-583 part ID as "L---", then a color code looked up from the exterior
    ''' aluminum base color, then "KPR-L". For a lookup result of "X1", the value is "L---X1KPR-L".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case583(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Purpose for "L---": Left slider for 40-Series units
        'Purpose for "KPR-L": Spring-loaded friction plate (keeper)
        Dim PM_Parent_Wrapping As MIREVELWrapping
        Dim UnitWindow As AWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim PartValue As String = String.Empty
        Dim oGrilleApp As AGrilleApp
        UnitWindow = SourceWindow
        PM_Parent_Wrapping = Nothing
        oGrilleApp = Nothing
        PM_Parent_Wrapping = UnitWindow.ParentWrapping
        oGrilleApp = UnitWindow.Grilleapp
        ' The rule carries the window, its parent wrapping and its grille application, all taken
        ' from the same source window; the Nothing assignments above are overwritten before use.
        oRule = New NonCS_BillOfMaterials.BOMRule With {.Window = UnitWindow, .Wrapping = PM_Parent_Wrapping, .GrilleApp = oGrilleApp}
        Dim Result As String = String.Empty

        Dim LookupValue As String = ""
        ' Supplies the answers read below, built from the same window as the rule.
        Dim wInfo As New WindowInfo_WNPC583(UnitWindow)

        ' The gate is constant True, so all three fragments are written for every window.
        Dim booleanWriteValue As Boolean = True
        If booleanWriteValue Then
            PartValue = "L---"
            Result = PartValue
            AddHistoryLogEntryStandardValueRule(83640, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "L---")
            ' The lookup step sets lookup properties on top of the main ones, and its answer is
            ' read with RuleSections.LookupTab instead of QuestionTab.
            oRule.SetMainProperties(85557, 0, 0, 583, 0, 0)
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            LookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wInfo.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.LookupTab, "Base Color", "Exterior Aluminum Base Color"))
            ' DirectCast requires the running instance to be a VSAPKLibrary and throws
            ' InvalidCastException otherwise. LookupAttribute maps the color answer through
            ' attribute "451", and its result is appended unchecked, so an empty result leaves
            ' "L---" followed directly by the keeper code.
            PartValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(LookupValue, String.Empty, String.Empty, "451")
            Result &= PartValue
            ' Logged with the lookup-table variant, which takes the lookup name in place of a
            ' literal value.
            AddHistoryLogEntryLookupTableRule(85557, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "Slider Aluminum Exterior Color Code")

            PartValue = "KPR-L"
            Result &= PartValue
            AddHistoryLogEntryStandardValueRule(83642, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "KPR-L")
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Mirrors case 583 with its own rule numbers (83645, 85559, 83647). It ends with the
    ''' right-hand keeper "KPR-R", while the leading "L---" stays the same.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case584(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Purpose for "L---": Left slider for 40-Series units
        'Purpose for "KPR-R": Spring-loaded friction plate (keeper)
        Dim PM_Parent_Wrapping As MIREVELWrapping
        Dim UnitWindow As AWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim PartValue As String = String.Empty
        Dim oGrilleApp As AGrilleApp
        UnitWindow = SourceWindow
        PM_Parent_Wrapping = Nothing
        oGrilleApp = Nothing
        PM_Parent_Wrapping = UnitWindow.ParentWrapping
        oGrilleApp = UnitWindow.Grilleapp
        ' Same rule setup as case 583: window, parent wrapping and grille application from the
        ' source window.
        oRule = New NonCS_BillOfMaterials.BOMRule With {.Window = UnitWindow, .Wrapping = PM_Parent_Wrapping, .GrilleApp = oGrilleApp}
        Dim Result As String = String.Empty

        Dim LookupValue As String = ""
        Dim wInfo As New WindowInfo_WNPC584(UnitWindow)

        Dim booleanWriteValue As Boolean = True
        If booleanWriteValue Then
            PartValue = "L---"
            Result = PartValue
            AddHistoryLogEntryStandardValueRule(83645, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "L---")
            oRule.SetMainProperties(85559, 0, 0, 584, 0, 0)
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            LookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, wInfo.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.LookupTab, "Base Color", "Exterior Aluminum Base Color"))
            ' Same cast and attribute-"451" lookup as case 583, keyed on the exterior aluminum
            ' base color.
            PartValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(LookupValue, String.Empty, String.Empty, "451")
            Result &= PartValue
            AddHistoryLogEntryLookupTableRule(85559, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "Slider Aluminum Exterior Color Code")

            ' This fragment is the only content that differs from case 583, giving "L---" + lookup
            ' code + "KPR-R".
            PartValue = "KPR-R"
            Result &= PartValue
            AddHistoryLogEntryStandardValueRule(83647, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "KPR-R")
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Builds "A---", then "WV" for base color "White #141" or "CR" for "Cream White #137", then
    ''' "TTB". Both color tests compare the same answer with different strings, so at most one color
    ''' code is added. White gives "A---WVTTB", and any other color outside the two gives "A---TTB".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case571(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Purpose for "A---": Exterior aluminum cladding channel 5"
        'Purpose for "TTB": Exterior Aluminum Top/Bottom Beads
        Dim PM_Parent_Wrapping As MIREVELWrapping
        Dim UnitWindow As AWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim PartValue As String = String.Empty
        Dim oGrilleApp As AGrilleApp
        UnitWindow = SourceWindow
        PM_Parent_Wrapping = Nothing
        oGrilleApp = Nothing
        PM_Parent_Wrapping = UnitWindow.ParentWrapping
        oGrilleApp = UnitWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule With {.Window = UnitWindow, .Wrapping = PM_Parent_Wrapping, .GrilleApp = oGrilleApp}
        Dim Result As String = String.Empty

        ' Supplies the base color answer for both color rules below.
        Dim wInfo As New WindowInfo_WNPC571(UnitWindow)

        Dim booleanWriteValue As Boolean = True
        If booleanWriteValue Then
            PartValue = "A---"
            Result = PartValue
            AddHistoryLogEntryStandardValueRule(80320, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "A---")
        End If

        ' Unlike case 578, there is no series test here; the color alone decides.
        oRule.SetMainProperties(80321, 0, 0, 571, 0, 0)
        booleanWriteValue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, wInfo.QV2_BaseColor_BaseColorAnswer, RuleSections.QuestionTab, "Base Color", "Base Color")) = "White #141")
        If booleanWriteValue Then
            PartValue = "WV"
            Result &= PartValue
            AddHistoryLogEntryStandardValueRule(80321, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "WV")
        End If

        oRule.SetMainProperties(80323, 0, 0, 571, 0, 0)
        booleanWriteValue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, wInfo.QV2_BaseColor_BaseColorAnswer, RuleSections.QuestionTab, "Base Color", "Base Color")) = "Cream White #137")
        If booleanWriteValue Then
            PartValue = "CR"
            Result &= PartValue
            AddHistoryLogEntryStandardValueRule(80323, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "CR")
        End If

        ' TTB comes after the color code for every window, so its rule-80322 entry is logged after
        ' rule 80323's entry.
        booleanWriteValue = True
        If booleanWriteValue Then
            PartValue = "TTB"
            Result &= PartValue
            AddHistoryLogEntryStandardValueRule(80322, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "TTB")
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Picks one of two vent frame codes by frame height, with 81.1875 as the dividing point:
    ''' 81.1875 or less gives "BV61L&amp;SMECH", and anything greater gives "BV80L&amp;SMECH". Both
    ''' branches assign rather than append, and both log as an added part.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case572(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Purpose for "BV61L&SMECH": Bottom Vent frame, no block, lift & slide.
        'Purpose for "BV80L&SMECH": Bottom Vent frame, no block, lift & slide
        Dim PM_Parent_Wrapping As MIREVELWrapping
        Dim UnitWindow As AWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim PartValue As String = String.Empty
        Dim oGrilleApp As AGrilleApp
        UnitWindow = SourceWindow
        PM_Parent_Wrapping = Nothing
        oGrilleApp = Nothing
        PM_Parent_Wrapping = UnitWindow.ParentWrapping
        oGrilleApp = UnitWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule With {.Window = UnitWindow, .Wrapping = PM_Parent_Wrapping, .GrilleApp = oGrilleApp}
        Dim Result As String = String.Empty

        Dim wInfo As New WindowInfo_WNPC572(UnitWindow)

        ' Example: a height of exactly 81.1875 passes this test and writes BV61L&SMECH.
        Dim booleanWriteValue As Boolean = (wInfo.DV1_FrameHeightValue <= 81.1875)
        If booleanWriteValue Then
            PartValue = "BV61L&SMECH"
            Result = PartValue
            AddHistoryLogEntryStandardValueRule(80349, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "BV61L&SMECH")
        End If

        ' For ordinary numbers this is the exact complement of the first test, so one of the two
        ' codes is written. Example: 81.25 fails the first test and passes this one.
        booleanWriteValue = (wInfo.DV1_FrameHeightValue > 81.1875)
        If booleanWriteValue Then
            PartValue = "BV80L&SMECH"
            Result = PartValue
            AddHistoryLogEntryStandardValueRule(80461, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "BV80L&SMECH")
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Returns the fixed code "B-L&amp;SCONROD" for every window, logged once as an added part
    ''' under rule 80472; no answers are read.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case573(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Purpose for "B-L&SCONROD": Bottom plate & non-mechanical sash control rod 
        Dim PM_Parent_Wrapping As MIREVELWrapping
        Dim UnitWindow As AWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim PartValue As String = String.Empty
        Dim oGrilleApp As AGrilleApp
        UnitWindow = SourceWindow
        PM_Parent_Wrapping = Nothing
        oGrilleApp = Nothing
        PM_Parent_Wrapping = UnitWindow.ParentWrapping
        oGrilleApp = UnitWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule With {.Window = UnitWindow, .Wrapping = PM_Parent_Wrapping, .GrilleApp = oGrilleApp}
        Dim Result As String = String.Empty


        Dim booleanWriteValue As Boolean = True
        If booleanWriteValue Then
            PartValue = "B-L&SCONROD"
            Result = PartValue
            AddHistoryLogEntryStandardValueRule(80472, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "B-L&SCONROD")
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Starts with "B-L&amp;S", passes the value to one of two rule helpers chosen by the Paint
    ''' answer, then appends "HBPSHIM". A Paint answer of "No" or "Interior" selects the 86314
    ''' helper, and every other answer selects the 86319 helper. Each helper's return value replaces
    ''' Result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case576(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Purpose for "B-L&S": Bottom plate & sash
        'Purpose for "HBPSHIM": Wood Header/Bottom Block Shim
        Dim PM_Parent_Wrapping As MIREVELWrapping
        Dim UnitWindow As AWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim PartValue As String = String.Empty
        Dim oGrilleApp As AGrilleApp
        UnitWindow = SourceWindow
        PM_Parent_Wrapping = Nothing
        oGrilleApp = Nothing
        PM_Parent_Wrapping = UnitWindow.ParentWrapping
        oGrilleApp = UnitWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule With {.Window = UnitWindow, .Wrapping = PM_Parent_Wrapping, .GrilleApp = oGrilleApp}
        Dim Result As String = String.Empty

        Dim wInfo As New WindowInfo_WNPC576(UnitWindow)

        Dim booleanWriteValue As Boolean = True
        If booleanWriteValue Then
            PartValue = "B-L&S"
            Result = PartValue
            AddHistoryLogEntryStandardValueRule(86308, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "B-L&S")
        End If

        oRule.SetMainProperties(86314, 0, 0, 0, 0, 0)
        ' ORs the two Paint answers: the "Interior" comparison runs only when the answer is not
        ' "No".
        booleanWriteValue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wInfo.QV2_ColorFinish_PaintAnswer, RuleSections.QuestionTab, "Color / Finish", "Paint")) = "No")
        If Not booleanWriteValue Then
            booleanWriteValue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wInfo.QV2_ColorFinish_PaintAnswer, RuleSections.QuestionTab, "Color / Finish", "Paint")) = "Interior")
        End If
        If booleanWriteValue Then
            ' The helper receives the value built so far along with oRule and wInfo, and its
            ' returned string becomes the new Result.
            Result = GetWindowPartIDValue_Case576_R86314(AssemblyID, PartID, Result, oRule, wInfo)
        End If

        oRule.SetMainProperties(86319, 0, 0, 0, 0, 0)
        ' This gate is the negation of the one above (neither "No" nor "Interior"), so exactly one
        ' helper runs for any Paint answer. In VB, Not binds more loosely than =, so the
        ' unparenthesized Not on the next test still negates the whole comparison.
        booleanWriteValue = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wInfo.QV2_ColorFinish_PaintAnswer, RuleSections.QuestionTab, "Color / Finish", "Paint")) = "No")
        If booleanWriteValue Then
            booleanWriteValue = Not CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, wInfo.QV2_ColorFinish_PaintAnswer, RuleSections.QuestionTab, "Color / Finish", "Paint")) = "Interior"
        End If
        If booleanWriteValue Then
            Result = GetWindowPartIDValue_Case576_R86319(AssemblyID, PartID, Result, oRule, wInfo)
        End If

        ' HBPSHIM is appended after the helper's output, so it ends the result, as in "B-L&S" +
        ' helper output + "HBPSHIM".
        booleanWriteValue = True
        If booleanWriteValue Then
            PartValue = "HBPSHIM"
            Result &= PartValue
            AddHistoryLogEntryStandardValueRule(86312, Result, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ModifiedPart, NonCS_BillOfMaterials.BomHistoryTargets.ValueAddedColumn, "HBPSHIM")
        End If
        ' Returns the value as rebuilt by the chosen helper plus the shim code.
        Return Result

    End Function


End Class
