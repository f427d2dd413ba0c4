' Builds a part-ID string for one window by testing configurator answers read through
' CSRuleVariableValue and passing the growing string through a tree of rule methods. The entry
' method tests the lock-type answer. The standard-lock branch then picks a series and branding
' branch, and that branch picks codes from the base color, paint and interior or paint color
' answers. Each rule method takes the current string as rc, returns the new value, and logs each
' change with AddHistoryLogEntryStandardValueRule as an Add (append) or ReplaceEntire. One BOMRule
' instance is shared down the tree and its id is reset with SetMainProperties before each
' condition, so a caller must set it again after a nested call returns.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.BOM.ConfiguredBOM
Imports WeltaRia.PKLibrary.BOM.NonConfiguredBOM
Imports WeltaRia.PKLibrary.BOM.CentralRuleEngine

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Starts from an empty string and tests the lock-type answer against four literals in a fixed
    ''' order, calling the matching rule method for each match. Each call receives the rc returned
    ''' by any earlier match, and its return value replaces rc, so a later branch can see, extend or
    ''' overwrite earlier output. If no literal matches, an empty string is returned.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWindowWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        ' The parent wrapping and the grille app come from the same window, so the rule carries
        ' all three related objects.
        oWindowWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWindowWrapping
        oRule.GrilleApp = oGrilleApp

        Dim bResult As Boolean

        ' winProps supplies the stored answers (the QV fields) and iSeriesID that every condition
        ' in this file reads; the same instance is passed to all nested rule methods.
        Dim winProps As New WindowInfo_WNPC495(oWindow)

        ' Built once here and only forwarded to the nested rule methods.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Rule 69583 is made current before its condition is read. The nested methods call
        ' SetMainProperties with their own ids, so each following top-level test sets its id first
        ' rather than relying on whatever is left on oRule.
        oRule.SetMainProperties(69583, 0, 0, 0, 0, 0)

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Quote, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate")

        If Not (bResult) Then
            ' Second alternative of rule 69583; the doubled quotes in the VB literal compare
            ' against text that contains D inside quotation marks. Both alternatives lead to the
            ' same branch.
            bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Quote, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate")
        End If

        ' The result of R69583 replaces rc, which at this point still holds its empty initial
        ' value.
        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R69583(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Rules 69596, 69607 and 80456 follow the same pattern with one lock-type literal each,
        ' and each receives the rc left by the branches before it.
        oRule.SetMainProperties(69596, 0, 0, 0, 0, 0)

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Quote, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate")

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R69596(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(69607, 0, 0, 0, 0, 0)

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Quote, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate")

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R69607(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(80456, 0, 0, 0, 0, 0)

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Quote, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle")

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R80456(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Example: lock type "Standard w/ Regular Backplate" runs only the rule 69583 branch,
        ' because the other three literals do not match, so its string is returned unchanged.
        Return rc
    End Function

    ''' <summary>
    ''' Handles the standard-lock case. Evaluates rules 82903, 82907 and the series-18 test in that
    ''' order, then always appends "HFB" and, for series 18, "--L". Because R82903 and R82907 each
    ''' begin with a ReplaceEntire, anything in rc before them is dropped, while the final appends
    ''' keep whatever came before them.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R69583(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim ItemCode As String = String.Empty

        oRule.SetMainProperties(82903, 0, 0, 0, 0, 0)

        Dim bResult As Boolean

        ' First part of rule 82903: series 5 with a branding answer that is neither "Omega" nor
        ' "Classic". AndAlso short-circuits, so the branding is read only when the series matches.
        bResult = winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Omega"
        bResult = bResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Classic"

        ' The same test is repeated for series 6 and then for series 21, each only when no earlier
        ' group matched.
        If Not bResult Then
            bResult = winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Omega"
            bResult = bResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Classic"
        End If

        If Not bResult Then
            bResult = winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Omega"
            bResult = bResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Classic"
        End If

        ' Series 23 or 24 qualify only with branding "Nuance". Example: series 23 with "Nuance"
        ' gives True. Series 23 with "Omega" gives False, and it also fails rule 82907 below,
        ' because series 23 is not listed there.
        bResult = bResult OrElse (winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Nuance")
        bResult = bResult OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Nuance")

        If bResult Then
            rc = GetWindowPartIDValue_Case495_R82903(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Rule 82907 covers series 5, 6 and 21 with branding "Omega" or "Classic". For those
        ' series this is the complement of the first three groups of rule 82903 when the branding
        ' answer reads the same in both tests.
        oRule.SetMainProperties(82907, 0, 0, 0, 0, 0)

        bResult = winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Omega"
        bResult = bResult OrElse (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Classic")

        bResult = bResult OrElse (winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Omega")
        bResult = bResult OrElse (winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Classic")
        bResult = bResult OrElse (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Omega")
        bResult = bResult OrElse (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Quote, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Classic")

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R82907(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Series 18 is not covered by either rule above. No SetMainProperties call precedes this
        ' test, so oRule still holds the id last set by the rule 82907 block or by R82907.
        bResult = (winProps.iSeriesID = 18)


        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R82408(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Unconditional: every path through this method appends "HFB" after the series branches,
        ' logged under rule 69581.
        bResult = True

        If (bResult) Then
            ItemCode = "HFB"
            ' Worked example: series 5, branding "Omega" and base color "White #141" make R82907
            ' return "O---VW". This line then makes "O---VWHFB", and no "--L" follows because the
            ' series is not 18.
            rc = rc & ItemCode
            AddHistoryLogEntryStandardValueRule(69581, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartId, _
             "HFB")
        End If

        ' The series-18 test is repeated here so that "--L" lands after "HFB", giving for example
        ' "...HFB--L".
        bResult = (winProps.iSeriesID = 18)

        If (bResult) Then
            ItemCode = "--L"
            rc = rc & ItemCode
            AddHistoryLogEntryStandardValueRule(69614, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartId, _
             "--L")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Builds the "S---" code for rule 82903. rc is overwritten with "S---" and logged as
    ''' ReplaceEntire, then suffixes are appended based on the base color and on the interior or
    ''' paint color. A base color that matches neither literal leaves only "S---" plus any suffix
    ''' added by the brown-color rule.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R82903(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim ItemCode As String = String.Empty

        Dim bResult As Boolean

        bResult = True

        If (bResult) Then
            ItemCode = "S---"
            ' This is an assignment, not an append: the incoming rc is discarded, which matches
            ' the ReplaceEntire action logged below.
            rc = ItemCode
            AddHistoryLogEntryStandardValueRule(82902, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ReplaceEntire, BomHistoryTargets.PartId, "S---")
        End If

        oRule.SetMainProperties(82940, 0, 0, 0, 0, 0)

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Quote, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Hardware, "Base Color", "Base Color")) = "White #141")

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R82940(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(82945, 0, 0, 0, 0, 0)

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Quote, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Hardware, "Base Color", "Base Color")) = "Cream White #137")

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R82945(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(82950, 0, 0, 0, 0, 0)

        ' Rule 82950 checks the interior color first and falls back to the paint color; either one
        ' equal to the brown literal appends "BK" through R82950. This test does not depend on the
        ' base color, so "BK" can appear twice, for example "S---BKBK" when R82941 has already
        ' added one.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Quote, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")

        If Not (bResult) Then
            bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Quote, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        End If

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R82950(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Example: base color "White #141", paint "Interior", mortise answer "Yes" and no brown
        ' color give "S---BK".
        Return rc
    End Function
    ''' <summary>
    ''' Picks suffixes for the white base color from the paint answers. Rule 82941 appends "BK" when
    ''' the paint answer is "Interior" or either "Yes (...)" value. Rule 82943 appends "VW" when the
    ''' paint answer is "No" or "Exterior", or when the mortise-handle answer is anything but "Yes".
    ''' The two tests can both pass: paint "Interior" with mortise answer "No" yields "BKVW".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R82940(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(82941, 0, 0, 0, 0, 0)

        Dim bResult As Boolean

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Quote, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior")
        bResult = bResult OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Quote, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")
        bResult = bResult OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Quote, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R82941(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(82943, 0, 0, 0, 0, 0)

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Quote, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "No")
        bResult = bResult OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Quote, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Exterior")
        ' Not applies to the whole comparison, so any mortise-handle value other than "Yes",
        ' including an empty one, satisfies this rule.
        bResult = bResult OrElse Not (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Quote, winProps.QV9_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Hardware, "Color / Finish", "Paint Mortise Handle")) = "Yes")

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R82943(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Appends "BK" to the incoming rc and logs it under rule 89213. Its own condition is always
    ''' true, so the caller's test alone decides whether "BK" is added.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R82941(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim ItemCode As String = String.Empty

        Dim bResult As Boolean

        bResult = True

        If (bResult) Then
            ItemCode = "BK"
            rc = rc & ItemCode
            AddHistoryLogEntryStandardValueRule(89213, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartId, "BK")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Appends "VW" to the incoming rc and logs it under rule 82942; the caller's test decides
    ''' whether this runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R82943(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim ItemCode As String = String.Empty

        Dim bResult As Boolean

        bResult = True

        If (bResult) Then
            ItemCode = "VW"
            rc = rc & ItemCode
            AddHistoryLogEntryStandardValueRule(82942, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartId, "VW")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Cream-white counterpart of R82940, with the same paint and mortise tests under rules 82946
    ''' and 82948. The second branch appends "VC" instead of "VW".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R82945(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(82946, 0, 0, 0, 0, 0)

        Dim bResult As Boolean

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Quote, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior")
        bResult = bResult OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Quote, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")
        bResult = bResult OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Quote, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R82946(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(82948, 0, 0, 0, 0, 0)

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Quote, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "No")
        bResult = bResult OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Quote, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Exterior")
        bResult = bResult OrElse Not (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Quote, winProps.QV9_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Hardware, "Color / Finish", "Paint Mortise Handle")) = "Yes")

        If (bResult) Then
            rc = GetWindowPartIDValue_Case495_R82948(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Appends "BK" under rule 89215; it differs from R82941 only in the logged rule id.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R82946(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim ItemCode As String = String.Empty

        Dim bResult As Boolean

        bResult = True

        If (bResult) Then
            ItemCode = "BK"
            rc = rc & ItemCode
            AddHistoryLogEntryStandardValueRule(89215, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartId, "BK")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Appends "VC" under rule 82947; the caller's paint and mortise test decides whether this
    ''' runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R82948(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim ItemCode As String = String.Empty

        Dim bResult As Boolean

        bResult = True

        If (bResult) Then
            ItemCode = "VC"
            rc = rc & ItemCode
            AddHistoryLogEntryStandardValueRule(82947, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartId, "VC")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Appends "BK" for the brown-color rule and logs it under id 89217.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R82950(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim ItemCode As String = String.Empty

        Dim bResult As Boolean

        bResult = True

        If (bResult) Then
            ItemCode = "BK"
            rc = rc & ItemCode
            AddHistoryLogEntryStandardValueRule(89217, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartId, "BK")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Builds the "O---" code for rule 82907. rc is replaced by "O---", then "VW" or "VC" is
    ''' appended straight from the base color, without the paint tests used on the "S---" path. A
    ''' base color that matches neither literal leaves "O---".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R82907(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim ItemCode As String = String.Empty

        Dim bResult As Boolean

        bResult = True

        If (bResult) Then
            ItemCode = "O---"
            rc = ItemCode
            AddHistoryLogEntryStandardValueRule(82906, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ReplaceEntire, BomHistoryTargets.PartId, "O---")
        End If


        ' Unlike the other SetMainProperties calls in this file, this one passes 495 as the fourth
        ' argument instead of 0. The history id logged below equals the rule id set here.
        oRule.SetMainProperties(82908, 0, 0, 495, 0, 0)

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Quote, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Hardware, "Base Color", "Base Color")) = "White #141")

        If (bResult) Then
            ItemCode = "VW"
            rc = rc & ItemCode
            AddHistoryLogEntryStandardValueRule(82908, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartId, "VW")
        End If

        oRule.SetMainProperties(82909, 0, 0, 495, 0, 0)

        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Quote, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Hardware, "Base Color", "Base Color")) = "Cream White #137")

        If (bResult) Then
            ItemCode = "VC"
            rc = rc & ItemCode
            AddHistoryLogEntryStandardValueRule(82909, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartId, "VC")
        End If

        ' Example: base color "Cream White #137" gives "O---VC", and the caller then appends
        ' "HFB".
        Return rc
    End Function
End Class
