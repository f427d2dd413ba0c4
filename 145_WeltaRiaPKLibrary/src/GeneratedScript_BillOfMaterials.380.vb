' Builds catalog bill-of-materials part strings for a window, one private function per rule
' number, each returning the finished string. Each function wraps the window, its parent wrapping
' and its grille app in a BOMRule, reads answers through a WindowInfo_WNPCnnn snapshot where it
' needs them, and builds the result from literal segments, rule-variable comparisons and one
' attribute lookup. After each segment is added, the string built so far is written to the BOM
' history log. Functions with a series gate return an empty string when the gate fails. Where a
' gate is used, a _Rnnnnn helper builds the segments.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Rule: WNPC585   Cat BOM   Aluminum Interior Color for Slider"

    ''' <summary>
    ''' Returns the literal prefix "L---", then the looked-up interior aluminum color code, then
    ''' "KPR-L". It has no series gate, so it returns a non-empty string for any window.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case585(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim app As WeltaRia.AGrilleApp = Nothing
        wrap = w.ParentWrapping
        app = w.Grilleapp
        ' oRule gives CSRuleVariableValue its context: the window, its wrapping and its grille
        ' app. Its main and lookup properties are set again before each evaluation that reads a
        ' variable.
        Dim oRule As New BOMRule
        oRule.Window = w
        oRule.Wrapping = wrap
        oRule.GrilleApp = app

        Dim s As String = String.Empty
        Dim sKey As String
        sKey = ""
        Dim bResult As Boolean

        ' Snapshot of the window's answers. The interior aluminum base color answer is taken from
        ' it and passed into the RuleVariable below.
        Dim selection As New WindowInfo_WNPC585(w)

        ' Always true, so this block always runs and rc is always built.
        bResult = True
        If (bResult) Then
            s = "L---"
            rc = s


            ' The first segment is logged with the Override action. Each log call receives rc as
            ' it stands after the step, so the log shows the string growing one segment at a time.
            AddHistoryLogEntryStandardValueRule(83648, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.CatalogBOM, "L---")

            ' The first argument matches the ID used by the lookup-table log entry below, and 585
            ' matches this rule's case number. Both are set before CSRuleVariableValue reads the
            ' variable.
            oRule.SetMainProperties(85561, 0, 0, 585, 0, 0)
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
            ' sKey holds whatever CSRuleVariableValue resolves for the interior aluminum base
            ' color answer. It becomes the key for the attribute lookup that follows.
            sKey = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionVariable, selection.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color"))

            ' Looks up sKey in the table identified as "452", the same identifier passed to
            ' SetLookupProperties. An empty result, or Nothing (which VB's & treats as empty),
            ' leaves rc as "L---" with the suffix added directly after it.
            s = DataAccess.LookupAttribute(sKey, String.Empty, String.Empty, "452")

            rc = rc & s

            ' Logged after the lookup, so the entry shows prefix plus color code. For example, if
            ' the lookup returns "X1", the entry records "L---X1".
            AddHistoryLogEntryLookupTableRule(85561, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "Slider Aluminum Interior Color Code")


            ' The fixed suffix goes last. With a lookup result of "X1", the function returns
            ' "L---X1KPR-L".
            s = "KPR-L"
            rc = rc & s

            AddHistoryLogEntryStandardValueRule(83650, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "KPR-L")

        End If

        Return rc
    End Function

#End Region

#Region "Rule: WNPC586   Cat BOM   Aluminum Interior Color for Slider"

    ''' <summary>
    ''' Same steps as case 585, with its own rule and history IDs (85563, 83651, 83653). Only the
    ''' final suffix differs: "KPR-R" instead of "KPR-L".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case586(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim app As WeltaRia.AGrilleApp = Nothing
        wrap = w.ParentWrapping
        app = w.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = w
        oRule.Wrapping = wrap
        oRule.GrilleApp = app

        Dim s As String = String.Empty
        Dim sKey As String
        sKey = ""
        Dim bResult As Boolean

        ' Snapshot of the window's answers for rule 586; the interior aluminum base color answer
        ' is read from it.
        Dim selection As New WindowInfo_WNPC586(w)

        bResult = True
        If (bResult) Then
            s = "L---"
            rc = s


            AddHistoryLogEntryStandardValueRule(83651, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.CatalogBOM, "L---")

            oRule.SetMainProperties(85563, 0, 0, 586, 0, 0)
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
            sKey = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionVariable, selection.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color"))

            s = DataAccess.LookupAttribute(sKey, String.Empty, String.Empty, "452")

            rc = rc & s

            AddHistoryLogEntryLookupTableRule(85563, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "Slider Aluminum Interior Color Code")


            ' The only literal that differs from case 585. With lookup "X1", the result is
            ' "L---X1KPR-R".
            s = "KPR-R"
            rc = rc & s

            AddHistoryLogEntryStandardValueRule(83653, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "KPR-R")

        End If

        Return rc
    End Function

#End Region

#Region "Rule: WNPC590   Cat BOM   Horizontal Slider 18/20    Covering Shipped Loose for Exterior Aluminum"

    ''' <summary>
    ''' Returns an empty string unless the window's series ID is 18. Otherwise the R83670 helper
    ''' builds the exterior aluminum covering string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case590(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim app As WeltaRia.AGrilleApp = Nothing
        wrap = w.ParentWrapping
        app = w.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = w
        oRule.Wrapping = wrap
        oRule.GrilleApp = app

        Dim winfo As New WindowInfo_WNPC590(w)

        Dim bResult As Boolean
        ' Only series 18 passes. Any other series, including 20 despite the region title, returns
        ' an empty string.
        bResult = (winfo.iSeriesID = 18)

        If (bResult) Then
            rc = GetWindowPartIDValue_Case590_R83670(AssemblyID, PartID, rc, oRule, winfo)
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Builds "T---", then "W" or "G" depending on the exterior aluminum base color, then "FBST".
    ''' The incoming rc is replaced by the first segment, so its value is not used.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case590_R83670(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC590) As String
        Dim s As String = String.Empty
        Dim bResult As Boolean

        bResult = True
        If (bResult) Then
            s = "T---"
            ' Assigning rather than appending starts the result fresh with "T---".
            rc = s


            AddHistoryLogEntryStandardValueRule(83669, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.CatalogBOM, "T---")

        End If

        oRule.SetMainProperties(83671, 0, 0, 590, 0, 0)
        ' Exact string comparison against "White (K-1285)". The SetMainProperties call just before
        ' sets the context ID 83671, which matches the history entry for the "W" segment.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")

        If (bResult) Then
            s = "W"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(83671, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "W")

        End If

        oRule.SetMainProperties(83672, 0, 0, 590, 0, 0)
        ' The exact negation of the previous test, so exactly one of "W" or "G" is appended. An
        ' empty or unexpected answer falls here and gets "G".
        bResult = (Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)"))

        If (bResult) Then
            s = "G"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(83672, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "G")

        End If


        bResult = True
        If (bResult) Then
            ' Always appended last. A white exterior gives "T---WFBST"; any other answer gives
            ' "T---GFBST".
            s = "FBST"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(83673, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "FBST")

        End If


        Return rc
    End Function

#End Region

#Region "Rule: WNPC589   Cat BOM   Horizontal Slider 18/20    Covering Shipped Loose for Interior Aluminum"

    ''' <summary>
    ''' Mirrors case 590, but tests the interior aluminum base color. It is gated to series ID 18
    ''' and returns an empty string for every other series.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case589(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim app As WeltaRia.AGrilleApp = Nothing
        wrap = w.ParentWrapping
        app = w.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = w
        oRule.Wrapping = wrap
        oRule.GrilleApp = app

        Dim winfo As New WindowInfo_WNPC589(w)

        Dim bResult As Boolean
        ' Same series-18 gate as case 590. On failure, rc stays empty and is returned.
        bResult = (winfo.iSeriesID = 18)

        If (bResult) Then
            rc = GetWindowPartIDValue_Case589_R83675(AssemblyID, PartID, rc, oRule, winfo)
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Same three-step build as the R83670 helper: "T---", then "W" or "G", then "FBST". The color
    ''' comes from the interior aluminum base color answer and is logged under IDs 83674 to 83678.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case589_R83675(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC589) As String
        Dim s As String = String.Empty
        Dim bResult As Boolean

        bResult = True
        If (bResult) Then
            s = "T---"
            rc = s


            AddHistoryLogEntryStandardValueRule(83674, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.CatalogBOM, "T---")

        End If

        oRule.SetMainProperties(83676, 0, 0, 589, 0, 0)
        ' Compares against "White (K-1285)". A match appends "W", giving "T---WFBST" overall.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)")

        If (bResult) Then
            s = "W"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(83676, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "W")

        End If

        oRule.SetMainProperties(83677, 0, 0, 589, 0, 0)
        ' Complement of the previous test, so a non-white or empty answer appends "G", giving
        ' "T---GFBST".
        bResult = (Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)"))

        If (bResult) Then
            s = "G"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(83677, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "G")

        End If


        bResult = True
        If (bResult) Then
            s = "FBST"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(83678, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "FBST")

        End If


        Return rc
    End Function

#End Region

#Region "Rule: WNPC591   Cat BOM   Horizontal Slider 18/20    Glass Type"

    ''' <summary>
    ''' For series ID 18, returns a single fixed part string from the R83689 helper. For any other
    ''' series, returns an empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case591(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim app As WeltaRia.AGrilleApp = Nothing
        wrap = w.ParentWrapping
        app = w.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = w
        oRule.Wrapping = wrap
        oRule.GrilleApp = app

        Dim winfo As New WindowInfo_WNPC591(w)

        Dim bResult As Boolean
        bResult = (winfo.iSeriesID = 18)

        If (bResult) Then
            rc = GetWindowPartIDValue_Case591_R83689(AssemblyID, PartID, rc, oRule, winfo)
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Returns the literal "AHF8417270GR" and makes one history entry. It reads no answers, so the
    ''' winProps and oRule arguments do not affect the result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case591_R83689(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC591) As String
        Dim s As String = String.Empty
        Dim bResult As Boolean

        bResult = True
        If (bResult) Then
            s = "AHF8417270GR"
            rc = s


            AddHistoryLogEntryStandardValueRule(88219, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.CatalogBOM, "AHF8417270GR")

        End If


        Return rc
    End Function

#End Region

#Region "Rule: WNPC592   Cat BOM   Longsill Screen (Mock Up)   Part Number"

    ''' <summary>
    ''' Returns the fixed value "AV__RFMSI" for any window and logs it once as an Override. No
    ''' answers are read.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case592(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim app As WeltaRia.AGrilleApp = Nothing
        wrap = w.ParentWrapping
        app = w.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = w
        oRule.Wrapping = wrap
        oRule.GrilleApp = app

        Dim s As String = String.Empty
        Dim bResult As Boolean

        bResult = True
        If (bResult) Then
            s = "AV__RFMSI"
            rc = s


            AddHistoryLogEntryStandardValueRule(90141, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.CatalogBOM, "AV__RFMSI")
        End If

        Return rc
    End Function

#End Region

#Region "Rule: WNPC574   Cat BOM   Longsill Screen (Mock Up)   Description"

    ''' <summary>
    ''' Returns the fixed value "B-L&amp;SANHBP" for any window and records one Override history
    ''' entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case574(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim app As WeltaRia.AGrilleApp = Nothing
        wrap = w.ParentWrapping
        app = w.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = w
        oRule.Wrapping = wrap
        oRule.GrilleApp = app

        Dim s As String = String.Empty
        Dim bResult As Boolean

        bResult = True
        If (bResult) Then
            s = "B-L&SANHBP"
            rc = s


            AddHistoryLogEntryStandardValueRule(88400, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.CatalogBOM, "B-L&SANHBP")
        End If

        Return rc
    End Function

#End Region

#Region "Rule: WNPC577   Cat BOM   Longsill Screen (Mock Up)   Build Sheet"

    ''' <summary>
    ''' Returns the fixed value "A4X8PLYWD3/4" for any window and records one Override history
    ''' entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case577(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim app As WeltaRia.AGrilleApp = Nothing
        wrap = w.ParentWrapping
        app = w.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = w
        oRule.Wrapping = wrap
        oRule.GrilleApp = app

        Dim s As String = String.Empty
        Dim bResult As Boolean

        bResult = True
        If (bResult) Then
            s = "A4X8PLYWD3/4"
            rc = s


            AddHistoryLogEntryStandardValueRule(82487, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.CatalogBOM, "A4X8PLYWD3/4")
        End If

        Return rc
    End Function

#End Region

#Region "Rule: WNPC579   Cat BOM   Longsill Screen (Mock Up)   Color"

    ''' <summary>
    ''' Builds a color string from "A___", a base-color segment, "IC" and an optional jamb-width
    ''' segment. Series 21 through 24 and the custom jamb overall width decide which segments
    ''' appear.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case579(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim app As WeltaRia.AGrilleApp = Nothing
        wrap = w.ParentWrapping
        app = w.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = w
        oRule.Wrapping = wrap
        oRule.GrilleApp = app

        Dim s As String = String.Empty
        Dim bResult As Boolean

        ' Snapshot supplying the series ID, the base color answer and the three frame jamb answers
        ' used by the tests below.
        Dim winfo As New WindowInfo_WNPC579(w)

        ' True only when the series ID is none of 21, 22, 23 or 24. Only in that case is the
        ' R89360 helper called.
        bResult = ((winfo.iSeriesID <> 21) AndAlso (winfo.iSeriesID <> 22) AndAlso (winfo.iSeriesID <> 23) AndAlso (winfo.iSeriesID <> 24))

        If (bResult) Then
            rc = GetWindowPartIDValue_Case579_R89360(AssemblyID, PartID, rc, oRule, winfo)
        End If

        bResult = True
        If (bResult) Then
            s = "A___"
            ' Assigned rather than appended, so from here rc holds "A___" as the start of the
            ' string that follows.
            rc = s


            AddHistoryLogEntryStandardValueRule(89359, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.CatalogBOM, "A___")
        End If

        oRule.SetMainProperties(89362, 0, 0, 579, 0, 0)
        ' "WV" is appended for series 21, 22 or 23 when the base color is "White #141", and for
        ' series 24 whatever the color. AndAlso and OrElse short-circuit, so the color is read
        ' only for series 21 to 23.
        bResult = (((winfo.iSeriesID = 21) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionVariable, winfo.QV6_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141")) OrElse ((winfo.iSeriesID = 22) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionVariable, winfo.QV6_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141")) OrElse ((winfo.iSeriesID = 23) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionVariable, winfo.QV6_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141")) OrElse (winfo.iSeriesID = 24))

        If (bResult) Then
            s = "WV"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(89362, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "WV")
        End If

        oRule.SetMainProperties(89363, 0, 0, 579, 0, 0)
        ' "CV" is appended only for series 21 to 23 with "Cream White #137". Series 24 and all
        ' other series never get "CV". Because "White #141" and "Cream White #137" differ, "WV"
        ' and "CV" are never both appended.
        bResult = (((winfo.iSeriesID = 21) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionVariable, winfo.QV6_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137")) OrElse ((winfo.iSeriesID = 22) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionVariable, winfo.QV6_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137")) OrElse ((winfo.iSeriesID = 23) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionVariable, winfo.QV6_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137")))

        If (bResult) Then
            s = "CV"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(89363, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "CV")
        End If


        bResult = True
        If (bResult) Then
            ' Always appended, so even a series outside 21 to 24 yields at least "A___IC".
            s = "IC"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(89364, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "IC")
        End If

        oRule.SetMainProperties(89365, 0, 0, 579, 0, 0)
        ' Appends "8.25" when the jamb width is "Other (Jamb Extension Included)", the extension
        ' width is "Custom", and the custom overall width is above 9.75 and at most 10.5. CDbl
        ' runs only after both text tests pass, because AndAlso stops at the first false test. A
        ' non-numeric width string at that point makes CDbl throw.
        bResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winfo.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionVariable, winfo.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QuestionVariable, CStr(winfo.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.None, "Frame", "Custom Jamb Overall Width"))) > 9.75) AndAlso ((CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QuestionVariable, CStr(winfo.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.None, "Frame", "Custom Jamb Overall Width")))) <= 10.5))

        If (bResult) Then
            s = "8.25"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(89365, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "8.25")
        End If

        oRule.SetMainProperties(89366, 0, 0, 579, 0, 0)
        ' Same text tests; the width range is above 10.5 and at most 11.5, which appends "9.25".
        ' The half-open ranges do not overlap, so exactly 10.5 matches only the previous band.
        bResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winfo.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionVariable, winfo.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QuestionVariable, CStr(winfo.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.None, "Frame", "Custom Jamb Overall Width"))) > 10.5) AndAlso ((CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QuestionVariable, CStr(winfo.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.None, "Frame", "Custom Jamb Overall Width")))) <= 11.5))

        If (bResult) Then
            s = "9.25"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(89366, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "9.25")
        End If

        oRule.SetMainProperties(89367, 0, 0, 579, 0, 0)
        ' Last band: above 11.5 and at most 12.0 appends "9.75". Widths of 9.75 or less, or above
        ' 12.0, match no band and add no jamb segment.
        bResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, winfo.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QuestionVariable, winfo.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QuestionVariable, CStr(winfo.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.None, "Frame", "Custom Jamb Overall Width"))) > 11.5) AndAlso ((CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QuestionVariable, CStr(winfo.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.None, "Frame", "Custom Jamb Overall Width")))) <= 12.0))

        If (bResult) Then
            s = "9.75"
            rc = rc & s


            AddHistoryLogEntryStandardValueRule(89367, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.CatalogBOM, "9.75")
        End If

        ' Example: series 21, "White #141" and a custom width of 11.0 pass the "WV" test and the
        ' 10.5 to 11.5 band. Traced from the "A___" assignment, that gives "A___WVIC9.25". Series
        ' 24 with no custom jamb gives "A___WVIC".
        Return rc
    End Function

#End Region

End Class
