' Hardware part-number rules for window BOM lines: each GetWindowPartIDValue_CaseNNN method takes
' a window with its assembly and part IDs and returns the part number string for one case. The
' cases work in three ways: a fixed literal applied unconditionally, a value chosen by comparing
' the window's series ID or a hardware answer (security bar, lock type, footlock) with literals,
' or a value fetched from a named custom BOM routine. Within a method the rules run top to bottom
' and each match overwrites strPartNum, so the last matching rule wins; Case521 instead appends a
' fixed suffix at the end. Each rule that applies writes a history entry with its rule number, the
' PartNum target and the value, and Case511 hands its default value to a helper that may replace
' it.
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessLayer
Imports ZALDETIA.Utilities

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region " Window Rules "

#Region " Hardware Windows Rules "

    ''' <summary>
    ''' Helper for case 544: receives the current part number in rc and returns it unchanged unless
    ''' the security bar answer names the white or black adjustable bar. Both checks compare the
    ''' same answer with different literals, so at most one can fire; e.g. "Adjustable Security Bar
    ''' Black" gives "ASECBAR1-BK" with a Replace history entry under rule 90615. Because rc is
    ''' ByVal, a caller only sees the new value through the return value.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case544_R90614(ByVal AssemblyID As Integer, _
                                                     ByVal PartID As Integer, _
                                                     ByVal rc As String, _
                                                     ByVal oRule As BOMRule, _
                                                     ByVal winProps As WindowInfo_WNPC544) As String
        ' strPartNum only stages the literal before it is copied into rc, and rc is what the
        ' method returns.
        Dim strPartNum As String = String.Empty

        ' The rule number 90613 is set before the answer is read, so the read runs under the same
        ' number that the history entry below records.
        oRule.SetMainProperties(90613, 0, 0, 544, 0, 0)
        ' The comparison is exact string equality, so any other answer text, including an empty
        ' one, leaves rc as it came in.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_SecurityBarAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_SecurityBarAnswer, RuleSections.Window, "Hardware", "Security Bar")) = "Adjustable Security Bar White" Then
            strPartNum = "ASECBAR1-VW"
            rc = strPartNum
            AddHistoryLogEntryStandardValueRule(90613, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "ASECBAR1-VW")
        End If

        ' The rule is set to 90615 before the second read; without this it would still carry 90613
        ' from the first check.
        oRule.SetMainProperties(90615, 0, 0, 544, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_SecurityBarAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_SecurityBarAnswer, RuleSections.Window, "Hardware", "Security Bar")) = "Adjustable Security Bar Black" Then
            strPartNum = "ASECBAR1-BK"
            rc = strPartNum
            AddHistoryLogEntryStandardValueRule(90615, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "ASECBAR1-BK")
        End If

        ' When neither bar answer matches, the caller's value comes back as it was passed in,
        ' whether that is a part number or an empty string.
        Return rc
    End Function
    ''' <summary>
    ''' Case 532: the part number comes entirely from the custom BOM routine "GETCURRENTAINST889",
    ''' which is called with lookup attributes built from the window and assembly. The routine's
    ''' result is returned as it is and logged as a custom-function Replace under rule 70572.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case532(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim BOMLookupInfo As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        ' Wrapping and grille app are read from the window itself, so a Nothing SourceWindow
        ' raises an exception here, before any lookup runs.
        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        ' The lookup attributes pair the source window with the assembly ID, and the custom
        ' routine receives them wrapped in a CustomBOMValueParam.
        BOMLookupInfo = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            strPartNum = CustomBOMValue("GETCURRENTAINST889", New CustomBOMValueParam(BOMLookupInfo))
            Dim rc As String = strPartNum
            ' The history entry records whatever the routine returned, so an empty result is
            ' logged as a Replace as well.
            AddHistoryLogEntryCustomFunctionRule(70572, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "GETCURRENTAINST889")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 533: same flow as case 532, but it uses routine "GETCURRENTAINST890" and logs under
    ''' rule 70573.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case533(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim BOMLookupInfo As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        BOMLookupInfo = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            strPartNum = CustomBOMValue("GETCURRENTAINST890", New CustomBOMValueParam(BOMLookupInfo))
            Dim rc As String = strPartNum
            AddHistoryLogEntryCustomFunctionRule(70573, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "GETCURRENTAINST890")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 535: routine "GETCURRENTAINST883" supplies the part number, and the history entry is
    ''' logged under rule 70567.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case535(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim BOMLookupInfo As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        BOMLookupInfo = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            strPartNum = CustomBOMValue("GETCURRENTAINST883", New CustomBOMValueParam(BOMLookupInfo))
            Dim rc As String = strPartNum
            AddHistoryLogEntryCustomFunctionRule(70567, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "GETCURRENTAINST883")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 537: routine "GETCURRENTAINST884" supplies the part number, logged under rule 70568.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case537(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim BOMLookupInfo As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        BOMLookupInfo = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            strPartNum = CustomBOMValue("GETCURRENTAINST884", New CustomBOMValueParam(BOMLookupInfo))
            Dim rc As String = strPartNum
            AddHistoryLogEntryCustomFunctionRule(70568, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "GETCURRENTAINST884")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 534: routine "GETCURRENTAINST888" supplies the part number, logged under rule 70575, so
    ''' the rule numbers do not follow the case numbers in order.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case534(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim BOMLookupInfo As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        BOMLookupInfo = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            strPartNum = CustomBOMValue("GETCURRENTAINST888", New CustomBOMValueParam(BOMLookupInfo))
            Dim rc As String = strPartNum
            AddHistoryLogEntryCustomFunctionRule(70575, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "GETCURRENTAINST888")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 539: routine "GETCURRENTAINST892" supplies the part number, logged under rule 70461.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case539(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim BOMLookupInfo As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        BOMLookupInfo = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            strPartNum = CustomBOMValue("GETCURRENTAINST892", New CustomBOMValueParam(BOMLookupInfo))
            Dim rc As String = strPartNum
            AddHistoryLogEntryCustomFunctionRule(70461, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "GETCURRENTAINST892")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 525: four ordered rules over the series ID and the lock type answer, with the last
    ''' match winning. The result is never empty: series 5 or 21 always gets at least "ASCREWSWA",
    ''' and every other series always gets at least "RSCREWRPA" from rule 69903.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case525(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        Dim conditional As Boolean
        ' props supplies both the series ID and the lock type answer that every rule below tests.
        Dim props As New WindowInfo_WNPC525(oWindow)

        ' This first rule reads only the series ID from props and never calls CSRuleVariableValue,
        ' which is why no rule number is set before it.
        conditional = (props.iSeriesID = 5)
        If Not conditional Then conditional = (props.iSeriesID = 21)
        If (conditional) Then
            strPartNum = "ASCREWSWA"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69902, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "ASCREWSWA")
        End If

        ' Rule 69903 applies to every series except 5 and 21, and to series 5 or 21 only when the
        ' lock is a mortise type.
        oRule.SetMainProperties(69903, 0, 0, 525, 0, 0)
        ' conditional starts True for any series other than 5 and 21 and becomes False only for
        ' those two; in that case the mortise tests below decide.
        conditional = Not (props.iSeriesID = 5)
        conditional = conditional AndAlso Not (props.iSeriesID = 21)
        ' The lock type is read only when conditional is still False. Example: series 5 with
        ' "Mortise Two Point" gets "ASCREWSWA" first, fails the One Point test, passes the Two
        ' Point test and ends with "RSCREWRPA".
        If Not conditional Then conditional = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, props.QV2_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise One Point")
        If Not conditional Then conditional = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, props.QV2_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise Two Point")
        If (conditional) Then
            strPartNum = "RSCREWRPA"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69903, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "RSCREWRPA")
        End If

        oRule.SetMainProperties(69922, 0, 0, 525, 0, 0)
        ' A Level 40 handle with either backplate overrides what the first two rules chose. For
        ' example, series 21 with a Level 40 handle moves from "ASCREWSWA" to "ASCREWKBP2".
        conditional = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, props.QV2_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate")
        ' The doubled quotes are VB's escape for a quote mark, so the answer matched is the text
        ' Level 40 Handle w/ "D" Backplate.
        If Not conditional Then conditional = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, props.QV2_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate")
        If (conditional) Then
            strPartNum = "ASCREWKBP2"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69922, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "ASCREWKBP2")
        End If

        '' 04/28/2014 PMCT-15  Requirement to add item for Lift And Slides. Name of the item to be B-L&SHANDLESCREW
        oRule.SetMainProperties(80466, 0, 0, 525, 0, 0)
        ' This rule is checked last, so a Lift & Slide handle overrides all earlier choices. For
        ' example, series 7 with this lock gets "RSCREWRPA" from rule 69903 and then
        ' "B-L&SHANDLESCREW".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, props.QV2_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then
            strPartNum = "B-L&SHANDLESCREW"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(80466, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "B-L&SHANDLESCREW")
        End If

        Return strPartNum
    End Function

    ''' <summary>
    ''' Case 526: the footlock answer picks one of two part numbers. Any other answer returns an
    ''' empty string and writes no history entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case526(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        Dim conditional As Boolean
        Dim props As New WindowInfo_WNPC526(oWindow)


        ' add footlock to window 3/31/2014 PMCT-34
        oRule.SetMainProperties(90609, 0, 0, 526, 0, 0)
        ' The rule number 90609 is set just before this read, and the history entry below logs
        ' under that same number.
        conditional = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_FootlockAnswer", RuleVariableTypes.Answer, props.QV2_Hardware_FootlockAnswer, RuleSections.Window, "Hardware", "Footlock")) = "Footlock")
        If (conditional) Then
            strPartNum = "A---VWKPRFL"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(90609, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "A---VWKPRFL")
        End If

        oRule.SetMainProperties(90611, 0, 0, 526, 0, 0)
        ' Matching is exact, so "Footlock Black" does not satisfy the first rule's "Footlock" test
        ' and vice versa; at most one of the two rules applies.
        conditional = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_FootlockAnswer", RuleVariableTypes.Answer, props.QV2_Hardware_FootlockAnswer, RuleSections.Window, "Hardware", "Footlock")) = "Footlock Black")
        If (conditional) Then
            strPartNum = "A---BKKPRFL"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(90611, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "A---BKKPRFL")
        End If

        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 527: "RSCREWRPA" is applied unconditionally and logged under rule 69916; no window
    ''' answer or series ID is consulted.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case527(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        If True Then
            strPartNum = "RSCREWRPA"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69916, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "RSCREWRPA")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 529: the fixed value "ACAULKINGMP" is always returned and logged under rule 69932.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case529(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        If True Then
            strPartNum = "ACAULKINGMP"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69932, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "ACAULKINGMP")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 528: the fixed value "ASCREWFLK2" is always returned and logged under rule 69931.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case528(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        If True Then
            strPartNum = "ASCREWFLK2"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69931, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "ASCREWFLK2")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 518: the fixed value "ASCREWADH" is always returned and logged under rule 69847.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case518(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        If True Then
            strPartNum = "ASCREWADH"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69847, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "ASCREWADH")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 520: always returns "ASCREWKBP2" under rule 69870. Cases 523 and 524 return the same
    ''' literal under their own rule numbers, so the history shows which case produced it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case520(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        If True Then
            strPartNum = "ASCREWKBP2"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69870, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "ASCREWKBP2")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 521: the part number is built in two steps. A hand prefix is chosen from the series ID,
    ''' and then a fixed suffix is appended.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case521(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        Dim conditional As Boolean
        Dim props As New WindowInfo_WNPC521(oWindow)


        ' The three series groups {5, 21}, {4, 22} and {6, 2, 19, 23, 24} do not overlap, so at
        ' most one prefix is set.
        conditional = (props.iSeriesID = 5)
        If Not conditional Then conditional = (props.iSeriesID = 21)
        If (conditional) Then
            strPartNum = "SH"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(85497, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "SH")
        End If

        conditional = (props.iSeriesID = 4)
        If Not conditional Then conditional = (props.iSeriesID = 22)
        If (conditional) Then
            strPartNum = "RH"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(85499, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "RH")
        End If

        conditional = (props.iSeriesID = 6)
        If Not conditional Then conditional = (props.iSeriesID = 2)
        If Not conditional Then conditional = (props.iSeriesID = 19)
        If Not conditional Then conditional = (props.iSeriesID = 23)
        If Not conditional Then conditional = (props.iSeriesID = 24)
        If (conditional) Then
            strPartNum = "BH"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(85500, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "BH")
        End If

        ' This step appends rather than replaces, and its history entry is logged as Add. Series
        ' 22 gives "RH" and then "RH__WCSBT"; a series outside all three groups ends as just
        ' "__WCSBT".
        If True Then
            strPartNum &= "__WCSBT"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(85501, rc, AssemblyID, , PartID, , BomHistoryActions.Add, BomHistoryTargets.PartNum, "__WCSBT")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 523: the fixed value "ASCREWKBP2" is always returned and logged under rule 69891.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case523(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        If True Then
            strPartNum = "ASCREWKBP2"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69891, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "ASCREWKBP2")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 522: the fixed value "RSCREWRPA" is always returned and logged under rule 69892.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case522(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        If True Then
            strPartNum = "RSCREWRPA"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69892, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "RSCREWRPA")
        End If
        Return strPartNum
    End Function
    ''' <summary>
    ''' Case 524: the fixed value "ASCREWKBP2" is always returned and logged under rule 69895.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case524(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        If True Then
            strPartNum = "ASCREWKBP2"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69895, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "ASCREWKBP2")
        End If
        Return strPartNum
    End Function
#End Region 'End hardware windows

    ''' <summary>
    ''' Case 511: a default wedge part number is always set first. For one group of series, a helper
    ''' may then replace it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case511(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindowApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        oWindowApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oWindowApp = oWindow.Grilleapp


        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oWindowApp

        Dim strPartNum As String = String.Empty
        Dim conditional As Boolean
        Dim props As New WindowInfo_WNPC511(oWindow)


        ' 4-18-2016 Add T60 wedge as the default setting for all window sizes INCA 1973
        If True Then
            ' The default is set and logged before the series test, so a window whose series does
            ' not reach the helper still returns "T600WHSCP".
            strPartNum = "T600WHSCP"
            Dim rc As String = strPartNum
            AddHistoryLogEntryStandardValueRule(69664, rc, AssemblyID, , PartID, , BomHistoryActions.Replace, BomHistoryTargets.PartNum, "T600WHSCP")
        End If


        ' add module to change thickness for wedge 4-18-2016 for INCA 1973
        conditional = (props.iSeriesID = 4)
        ' Together with the test for series 4 on the line above, this chain selects series 4, 2,
        ' 19, 6, 22, 23 and 24.
        If Not conditional Then conditional = (props.iSeriesID = 2)
        If Not conditional Then conditional = (props.iSeriesID = 19)
        If Not conditional Then conditional = (props.iSeriesID = 6)
        If Not conditional Then conditional = (props.iSeriesID = 22)
        If Not conditional Then conditional = (props.iSeriesID = 23)
        If Not conditional Then conditional = (props.iSeriesID = 24)
        If (conditional) Then
            ' The helper receives the default in strPartNum together with the rule and the window
            ' properties, and its return value replaces strPartNum. Series 19 therefore returns
            ' the helper's result, while series 5 keeps "T600WHSCP".
            strPartNum = GetWindowPartIDValue_Case511_R85253(AssemblyID, PartID, strPartNum, oRule, props)
        End If

        Return strPartNum
    End Function
#End Region

End Class
