' Builds bill-of-materials part-number strings for a window by running a fixed sequence of rule
' checks, each of which either sets or appends a text fragment. Each top-level
' GetWindowPartIDValue_CaseNNN method binds the window, its parent wrapping and its grille into a
' BOMRule, then tests answers read through CSRuleVariableValue and window properties. Case499
' hands its growing string down a tree of _R helper methods, each taking the current string and
' returning the extended one. Every fragment that is applied is also recorded with
' AddHistoryLogEntryStandardValueRule or AddHistoryLogEntryCustomFunctionRule. Because later steps
' append to or overwrite earlier ones, the order of the checks determines the final part number.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the part number for case 508, taken entirely from the custom lookup keyed
    ''' "GETCURRENTAINST846" and evaluated against this window and assembly. It starts from
    ''' String.Empty, so the result is exactly what CustomBOMValue returns.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case508(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim iWindow As WeltaRia.AWindow
        Dim iWinWrapping As WeltaRia.MIREVELWrapping
        Dim iWinGrille As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        iWindow = SourceWindow
        iWinWrapping = Nothing
        iWinGrille = Nothing
        ' SourceWindow is dereferenced here without a check, so a Nothing window raises
        ' NullReferenceException before any rule runs. The other case methods in this file repeat
        ' this preamble and share the same precondition.
        iWinWrapping = iWindow.ParentWrapping
        iWinGrille = iWindow.Grilleapp
        ' The BOMRule carries the window, wrapping and grille so that later CSRuleVariableValue
        ' calls can evaluate questions in this window's context.
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = iWindow
        oRule.Wrapping = iWinWrapping
        oRule.GrilleApp = iWinGrille
        Dim tempStr As String = String.Empty
        ' The attribute object wraps the window and assembly id; it is the only input the custom
        ' lookup receives.
        Dim AttributeObj As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            tempStr = CustomBOMValue("GETCURRENTAINST846", New NonCS_BillOfMaterials.CustomBOMValueParam(AttributeObj))
            rc = tempStr
            ' Logged with action Added because rc was assigned rather than appended. The lookup
            ' key is repeated as the logged value label.
            AddHistoryLogEntryCustomFunctionRule(69989, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumber, "GETCURRENTAINST846")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the fixed part number "AKEYBARREL" for case 509; no window answer affects the
    ''' result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case509(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim iWindow As WeltaRia.AWindow
        Dim iWinWrapping As WeltaRia.MIREVELWrapping
        Dim iWinGrille As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        iWindow = SourceWindow
        iWinWrapping = Nothing
        iWinGrille = Nothing
        iWinWrapping = iWindow.ParentWrapping
        iWinGrille = iWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = iWindow
        oRule.Wrapping = iWinWrapping
        oRule.GrilleApp = iWinGrille
        Dim tempStr As String = String.Empty
        If True Then
            tempStr = "AKEYBARREL"
            rc = tempStr
            ' Logged as a standard-value rule with action Added, since the constant replaces the
            ' empty starting value.
            AddHistoryLogEntryStandardValueRule(69650, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumber, "AKEYBARREL")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Assembles the case 510 part number in a fixed order: "A", an optional lock-type fragment, an
    ''' optional base-colour fragment, then "MECH". For example, a lock type of "Mortise Two Point"
    ''' with base colour "White #141" gives "A" then "A2PT" then "A2PTVW" then "A2PTVWMECH". When
    ''' neither answer matches, the result is "AMECH".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case510(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim iWindow As WeltaRia.AWindow
        Dim iWinWrapping As WeltaRia.MIREVELWrapping
        Dim iWinGrille As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        iWindow = SourceWindow
        iWinWrapping = Nothing
        iWinGrille = Nothing
        iWinWrapping = iWindow.ParentWrapping
        iWinGrille = iWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = iWindow
        oRule.Wrapping = iWinWrapping
        oRule.GrilleApp = iWinGrille
        Dim tempStr As String = String.Empty
        ' WinProps supplies the raw question answers that each RuleVariable below wraps before
        ' CSRuleVariableValue evaluates it.
        Dim WinProps As New WindowInfo_WNPC510(iWindow)
        If True Then
            tempStr = "A"
            rc = tempStr
            ' The first fragment is assigned and logged as Added. Every later fragment is appended
            ' with += and logged as Changed, so each history entry holds the part number as it
            ' stands after that step.
            AddHistoryLogEntryStandardValueRule(69651, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumber, "A")
        End If
        ' SetMainProperties is called before each conditional test using the same number that the
        ' matching history entry logs, so oRule describes the rule being evaluated when
        ' CSRuleVariableValue runs.
        oRule.SetMainProperties(69652, 0, 0, 510, 0, 0)
        ' The comparisons are exact string equality against the evaluated answer, so any other
        ' lock type, including an unanswered one, adds no lock fragment.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, WinProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point" Then
            tempStr = "1PT"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(69652, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "1PT")
        End If
        oRule.SetMainProperties(69653, 0, 0, 510, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, WinProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point" Then
            tempStr = "2PT"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(69653, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "2PT")
        End If
        oRule.SetMainProperties(69654, 0, 0, 510, 0, 0)
        ' "White #141" maps to "VW" and "Cream White #137" maps to "MC". Any other base colour
        ' leaves this position empty, and "MECH" then follows the lock fragment directly.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, WinProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141" Then
            tempStr = "VW"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(69654, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "VW")
        End If
        oRule.SetMainProperties(69655, 0, 0, 510, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, WinProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137" Then
            tempStr = "MC"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(69655, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "MC")
        End If
        ' Runs unconditionally, so every case 510 part number ends in "MECH".
        If True Then
            tempStr = "MECH"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(69656, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "MECH")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Computes the case 499 part number through three top-level branches, each passing the current
    ''' rc into a helper and keeping the helper's return value. Helpers take rc ByVal and return a
    ''' new string, so dropping the assignment would discard their work.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case499(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim iWindow As WeltaRia.AWindow
        Dim iWinWrapping As WeltaRia.MIREVELWrapping
        Dim iWinGrille As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        iWindow = SourceWindow
        iWinWrapping = Nothing
        iWinGrille = Nothing
        iWinWrapping = iWindow.ParentWrapping
        iWinGrille = iWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = iWindow
        oRule.Wrapping = iWinWrapping
        oRule.GrilleApp = iWinGrille
        Dim WinProps As New WindowInfo_WNPC499(iWindow)
        Dim AttributeObj As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Series ids 18 and 1 skip the custom-lookup prefix. Every other series starts with the
        ' "GETCURRENTAINST847" value appended to the empty string.
        If Not (WinProps.iSeriesID = 18) AndAlso Not (WinProps.iSeriesID = 1) Then
            rc = GetWindowPartIDValue_Case499_R87095(AssemblyID, PartID, rc, oRule, WinProps, AttributeObj)
        End If
        ' This branch is checked after the prefix step. Its helper assigns "T600" to rc instead of
        ' appending, so for a "Level 40 Handle w/ Regular Backplate" lock any prefix added above
        ' is replaced.
        oRule.SetMainProperties(87097, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, WinProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate" Then
            rc = GetWindowPartIDValue_Case499_R87097(AssemblyID, PartID, rc, oRule, WinProps, AttributeObj)
        End If
        oRule.SetMainProperties(87132, 0, 0, 0, 0, 0)
        ' Both alternatives require series 18, so the branch applies only to series 18 with either
        ' of the two "Standard" backplate lock answers. The doubled quotes in the second string
        ' are VB escaping for a literal "D".
        If (WinProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, WinProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate") OrElse (WinProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Question, WinProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate") Then
            rc = GetWindowPartIDValue_Case499_R87132(AssemblyID, PartID, rc, oRule, WinProps, AttributeObj)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends the custom lookup value for "GETCURRENTAINST847" to whatever rc the caller passed
    ''' and logs the result as Changed. oRule and winProps are not used here.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case499_R87095(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        If True Then
            tempStr = CustomBOMValue("GETCURRENTAINST847", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc += tempStr
            AddHistoryLogEntryCustomFunctionRule(87093, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "GETCURRENTAINST847")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Builds the Level 40 handle part number. It resets rc to "T600", appends a colour letter
    ''' chosen by the paint answer, adds panel-specific letters for 2-, 3- or 4-panel patio doors,
    ''' appends "HBP" unconditionally, and finally branches on the keyed option.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case499_R87097(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        If True Then
            tempStr = "T600"
            ' Plain assignment, logged as Added: whatever the caller accumulated before this point
            ' is discarded.
            rc = tempStr
            AddHistoryLogEntryStandardValueRule(87096, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumber, "T600")
        End If
        oRule.SetMainProperties(89188, 0, 0, 0, 0, 0)
        ' Unpainted or interior-only paint answers ("No", "Unanswered", "Interior") go to R89188.
        ' The three exterior-painted answers are tested next and go to R89210. An answer outside
        ' all six lists adds no colour letter.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Unanswered" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" Then
            rc = GetWindowPartIDValue_Case499_R89188(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(89210, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            rc = GetWindowPartIDValue_Case499_R89210(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Each product-type test compares iBasePType with a different enum member and routes to
        ' the helper for that panel count. Other product types add nothing at this step.
        If winProps.iBasePType = WeltaRia.ProductTypes.PatioDoor2Panel Then
            rc = GetWindowPartIDValue_Case499_R89192(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.iBasePType = WeltaRia.ProductTypes.PatioDoor3Panel Then
            rc = GetWindowPartIDValue_Case499_R89199(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.iBasePType = WeltaRia.ProductTypes.PatioDoor4Panel Then
            rc = GetWindowPartIDValue_Case499_R89206(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' "HBP" is appended after the colour and panel letters whatever the answers, so it always
        ' follows them in the final string.
        If True Then
            tempStr = "HBP"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(87101, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "HBP")
        End If
        ' Keyed-option handling runs last, so whatever R87103 adds comes after "HBP".
        oRule.SetMainProperties(87103, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.None, "Hardware", "Keyed Option")) = "With Keylock" Then
            rc = GetWindowPartIDValue_Case499_R87103(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends a single colour letter from the exterior aluminum base colour: "W" for any of the
    ''' three white answers and "B" for either commercial brown. Any other colour appends nothing.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case499_R89188(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        oRule.SetMainProperties(89190, 0, 0, 499, 0, 0)
        ' Example: with a paint answer of "No" and an exterior colour of "White (K-1285)", rc
        ' moves from "T600" to "T600W", and the history entry records 89190.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" Then
            tempStr = "W"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(89190, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "W")
        End If
        oRule.SetMainProperties(89209, 0, 0, 499, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            tempStr = "B"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(89209, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "B")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Applies the same colour-to-letter mapping as R89188 but under rule numbers 89211 and 89212.
    ''' The history therefore shows which paint branch produced the letter, even though the
    ''' resulting string is identical.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case499_R89210(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        oRule.SetMainProperties(89211, 0, 0, 499, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" Then
            tempStr = "W"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(89211, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "W")
        End If
        oRule.SetMainProperties(89212, 0, 0, 499, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV6_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            tempStr = "B"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(89212, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "B")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Selects the 2-panel helper by assembly id: 130 or 169 use the screen-on-right check, and 131
    ''' or 170 use the screen-on-left check. Any other assembly id returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case499_R89192(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        If AssemblyID = 130 OrElse AssemblyID = 169 Then
            rc = GetWindowPartIDValue_Case499_R89193(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        If AssemblyID = 131 OrElse AssemblyID = 170 Then
            rc = GetWindowPartIDValue_Case499_R89196(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "R" only when the unit has a keylock and the screen is on the right. Example: "With
    ''' Keylock" with screen "Right" turns "T600W" into "T600WR", and the "V" test below is then
    ''' false on both sides.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case499_R89193(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        oRule.SetMainProperties(89194, 0, 0, 499, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.None, "Hardware", "Keyed Option")) = "With Keylock" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV9_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Right" Then
            tempStr = "R"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(89194, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "R")
        End If
        oRule.SetMainProperties(89195, 0, 0, 499, 0, 0)
        ' "V" is appended for "No Key Lock", or whenever the screen is not on the right. A keyed
        ' option that matches neither text while the screen is "Right" therefore adds no letter at
        ' all.
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.None, "Hardware", "Keyed Option")) = "No Key Lock" OrElse Not (CSRuleVariableValue(oRule, New RuleVariable("QV9_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV9_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Right") Then
            tempStr = "V"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(89195, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "V")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Mirror of R89193 for assemblies 131 and 170, with the screen-side test reversed to "Left".
    ''' With a keylock and a left screen it appends "R"; with no key lock, or any other side, it
    ''' appends "V".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case499_R89196(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        oRule.SetMainProperties(89197, 0, 0, 499, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.None, "Hardware", "Keyed Option")) = "With Keylock" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV9_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Left" Then
            tempStr = "R"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(89197, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "R")
        End If
        oRule.SetMainProperties(89198, 0, 0, 499, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_KeyedOptionAnswer, RuleSections.None, "Hardware", "Keyed Option")) = "No Key Lock" OrElse Not (CSRuleVariableValue(oRule, New RuleVariable("QV9_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV9_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Left") Then
            tempStr = "V"
            rc += tempStr
            AddHistoryLogEntryStandardValueRule(89198, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.PartNumber, "V")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Routes 3-panel doors by the exterior-view operating-panel answer. "Left &amp; Right
    ''' Operating Panels" goes to R89200, either center-panel answer goes to R89203, and any other
    ''' answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case499_R89199(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(89200, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV11_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" Then
            rc = GetWindowPartIDValue_Case499_R89200(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(89203, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV11_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV11_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV11_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            rc = GetWindowPartIDValue_Case499_R89203(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

End Class
