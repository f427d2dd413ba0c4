' Builds a window hardware part-number string from the window's configuration answers through a
' tree of rule functions. The Case501 entry point builds one BOMRule and one WindowInfo_WNPC501
' from the source window, then branches on the lock-type answer. Each rule function takes the
' string built so far as rc, then either replaces it (Assign) or appends a code to it (Append),
' and returns the result. The order of the calls therefore decides the final text. Every change is
' logged through AddHistoryLogEntryStandardValueRule with its rule number, the new string and the
' literal used, and the single oRule object is re-stamped with SetMainProperties before each
' condition it evaluates.
Imports ZALDETIA.DataServices
Imports ZALDETIA.Database


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Replaces rc with a lock-colour-specific code when the lock colour answer matches one of two
    ''' values, and otherwise returns rc unchanged. Because rc is passed ByVal, the caller sees the
    ''' change only through the return value.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R80456(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC495, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Holds only the literal being assigned; it is not what the function returns.
        Dim returnValue As String = String.Empty

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(90256, 0, 0, 495, 0, 0)
        ' The two lock-colour tests compare the same answer against different strings, so at most
        ' one of them can match and the second never overwrites the first.
        If CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Tool, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Lift and Slide Brushed Chrome" Then
            returnValue = "B-L&SANHBP"
            ' This is an Assign, not an Append: any text the caller built up before this point is
            ' discarded. For example, "Lift and Slide Black" turns any incoming rc into
            ' "B-L&SBKHBP".
            rc = returnValue
            ' Logs the rule number, the new rc, the assembly and part, and the Assign action, so
            ' the history shows how the part ID was replaced.
            Me.AddHistoryLogEntryStandardValueRule(90256, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.PartID, "B-L&SANHBP")
        End If

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(90257, 0, 0, 495, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Tool, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Lift and Slide Black" Then
            returnValue = "B-L&SBKHBP"
            rc = returnValue
            Me.AddHistoryLogEntryStandardValueRule(90257, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.PartID, "B-L&SBKHBP")
        End If

        ' If neither colour matched, the caller's rc comes back untouched.
        Return rc

    End Function

    ''' <summary>
    ''' Entry point for the hardware part ID. It prepares the shared rule context and the answer
    ''' snapshot for the window, then runs the lock-type branches in a fixed order. Each matching
    ''' branch receives the string built so far and returns its new version. An empty string comes
    ''' back when no lock type matches.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501(ByVal SourceWindow As AWindow, _
            ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

        ' Starts empty and is threaded through every branch below as both the input and the
        ' output, so each branch builds on the previous one's result.
        Dim returnValue As String = String.Empty
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        ' One BOMRule carries the window, its parent wrapping and its grille app. The same
        ' instance is handed to every nested rule function, which re-stamps it as it goes.
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrille
        ' Snapshot of the window's answers and series ID. Every nested condition reads from this
        ' object.
        Dim winProps As New WindowInfo_WNPC501(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '--------------------------------------------------------------------------------

        oRule.SetMainProperties(69584, 0, 0, 0, 0, 0)
        ' OrElse short-circuits, so the second CSRuleVariableValue call runs only when the first
        ' comparison fails. Each call builds its own RuleVariable.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Tool, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Tool, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate" Then
            ' The lock-type answers tested in these four blocks are distinct strings, so for one
            ' window at most one branch runs.
            returnValue = GetWindowPartIDValue_Case501_R69584(AssemblyID, PartID, returnValue, oRule, winProps, oAttributes)
        End If

        '--------------------------------------------------------------------------------

        oRule.SetMainProperties(69597, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Tool, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate" Then
            returnValue = GetWindowPartIDValue_Case501_R69597(AssemblyID, PartID, returnValue, oRule, winProps, oAttributes)
        End If

        '--------------------------------------------------------------------------------

        oRule.SetMainProperties(69608, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Tool, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate" Then
            returnValue = GetWindowPartIDValue_Case501_R69608(AssemblyID, PartID, returnValue, oRule, winProps, oAttributes)
        End If

        '--------------------------------------------------------------------------------

        oRule.SetMainProperties(80458, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Tool, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            returnValue = GetWindowPartIDValue_Case501_R80458(AssemblyID, PartID, returnValue, oRule, winProps, oAttributes)
        End If

        ' The value here is whatever the single matching branch returned, or String.Empty if no
        ' lock type matched.
        Return returnValue

    End Function

    ''' <summary>
    ''' Builds the part ID for the standard-lock branch in four steps. First it picks a prefix
    ''' branch by series ID and product branding. Then it always appends "HFB". Finally, for series
    ''' 18 only, it appends "--R".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R69584(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC501, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Holds only the literal of the current step. The accumulated string lives in rc.
        Dim returnValue As String = String.Empty

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82952, 0, 0, 0, 0, 0)
        ' Series 5, 6 and 21 take this branch when the branding is neither "Omega" nor "Classic",
        ' and series 23 and 24 take it only when the branding is "Nuance". This branch and the
        ' next one are disjoint: the next one needs series 5, 6 or 21 together with "Omega" or
        ' "Classic".
        If (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Omega" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Classic") OrElse _
            (winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Omega" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Classic") OrElse _
            (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Omega" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) <> "Classic") OrElse _
            (winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Nuance") OrElse _
            (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Nuance") Then
            ' R82952 overwrites rc with "S---" before appending its colour codes, so any incoming
            ' text is dropped.
            rc = GetWindowPartIDValue_Case501_R82952(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82970, 0, 0, 0, 0, 0)
        ' Series 5, 6 or 21 with "Omega" or "Classic" branding. Unlike the branch above, R82970
        ' appends to rc rather than replacing it.
        If (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Omega") OrElse _
            (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Classic") OrElse _
            (winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Omega") OrElse _
            (winProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Classic") OrElse _
            (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Omega") OrElse _
            (winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Tool, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Hardware, "Unit Type", "Product Branding")) = "Classic") Then
            ' Worked example: series 5, "Omega" branding and base colour "White #141" give rc "" →
            ' "O---" → "O---VW" here. The unconditional step below then makes it "O---VWHFB".
            rc = GetWindowPartIDValue_Case501_R82970(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        '--------------------------------------------------------------------------------

        If winProps.iSeriesID = 18 Then
            ' No SetMainProperties call comes before this test. Series 18 never satisfies the
            ' 82970 condition, so R82970 is never entered, and oRule still carries the 82970
            ' numbers set just above.
            rc = GetWindowPartIDValue_Case501_R82420(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        '--------------------------------------------------------------------------------

        If True Then
            ' Runs for every window that reaches this function. Its history entry carries its own
            ' rule number, 69582, which is separate from the numbers stamped on oRule.
            returnValue = "HFB"
            rc = rc & returnValue
            Me.AddHistoryLogEntryStandardValueRule(69582, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartID, "HFB")
        End If

        '--------------------------------------------------------------------------------

        If winProps.iSeriesID = 18 Then
            ' Appended after "HFB", so for series 18 the string ends in "HFB--R", after whatever
            ' R82420 produced.
            returnValue = "--R"
            rc = rc & returnValue
            Me.AddHistoryLogEntryStandardValueRule(69612, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartID, "--R")
        End If

        ' Callers must use this return value; the ByVal rc of the caller is not modified.
        Return rc

    End Function

    ''' <summary>
    ''' Starts the "S---" form of the part ID and then appends colour codes based on base colour,
    ''' paint choice and interior or paint colour.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R82952(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC501, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim returnValue As String = String.Empty

        '--------------------------------------------------------------------------------
        If True Then
            ' An unconditional Assign: whatever rc held on entry is replaced by "S---" before any
            ' colour codes are added.
            returnValue = "S---"
            rc = returnValue
            Me.AddHistoryLogEntryStandardValueRule(82969, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.PartID, "S---")
        End If

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82954, 0, 0, 0, 0, 0)
        ' The two base-colour tests match different strings, so at most one of R82954 and R82959
        ' runs.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Tool, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Hardware, "Base Color", "Base Color")) = "White #141" Then
            rc = GetWindowPartIDValue_Case501_R82954(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82959, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Tool, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Hardware, "Base Color", "Base Color")) = "Cream White #137" Then
            rc = GetWindowPartIDValue_Case501_R82959(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82964, 0, 0, 0, 0, 0)
        ' Evaluated independently of the base-colour blocks, so its "BK" can follow their codes.
        ' For example, "White #141" with paint "No" and interior colour "A-19 gentek commercial
        ' brown" gives "S---VWBK".
        If CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Tool, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Tool, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" Then
            rc = GetWindowPartIDValue_Case501_R82964(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Worked example: series 23 with "Nuance" branding, base colour "Cream White #137" and
        ' paint "Exterior" returns "S---VC". The caller then appends "HFB".
        Return rc

    End Function

    ''' <summary>
    ''' Appends the suffix for a "White #141" base. The paint answer selects "BK", the
    ''' mortise-handle answer can add "VW", and both are appended in that order.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R82954(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC501, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82955, 0, 0, 0, 0, 0)
        ' Any painted-interior answer appends "BK" through R82955.
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Tool, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Tool, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Tool, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            rc = GetWindowPartIDValue_Case501_R82955(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82957, 0, 0, 0, 0, 0)
        ' The third test reads a different answer, so this block is not exclusive with the one
        ' above. Paint "Interior" with a mortise-handle answer other than "Yes" appends "BK" and
        ' then "VW", giving "BKVW".
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Tool, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "No" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Tool, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Exterior" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Tool, winProps.QV9_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Hardware, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
            rc = GetWindowPartIDValue_Case501_R82957(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Returns rc with zero, one or both suffixes added, depending on the two answers.
        Return rc

    End Function

    ''' <summary>
    ''' Unconditionally appends "BK" and logs it with rule number 89223.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R82955(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC501, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim returnValue As String = String.Empty

        '--------------------------------------------------------------------------------
        If True Then
            ' Appended, so the incoming "S---" prefix is kept, for example "S---BK".
            returnValue = "BK"
            rc = rc & returnValue
            Me.AddHistoryLogEntryStandardValueRule(89223, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartID, "BK")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Unconditionally appends "VW" and logs it with rule number 82956.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R82957(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC501, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim returnValue As String = String.Empty

        '--------------------------------------------------------------------------------
        If True Then
            ' For example, "S---" becomes "S---VW", or "S---BK" becomes "S---BKVW" when the branch
            ' above also ran.
            returnValue = "VW"
            rc = rc & returnValue
            Me.AddHistoryLogEntryStandardValueRule(82956, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartID, "VW")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Same structure as R82954 but for a "Cream White #137" base. The painted-interior case
    ''' appends "BK", and the unpainted or non-"Yes" mortise-handle case appends "VC" instead of
    ''' "VW".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R82959(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC501, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82960, 0, 0, 0, 0, 0)
        ' Uses the same three paint answers as the white-base branch, so painted-interior results
        ' match across both base colours.
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Tool, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Tool, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Tool, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            rc = GetWindowPartIDValue_Case501_R82960(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82962, 0, 0, 0, 0, 0)
        ' As with the white-base branch, paint "Interior" combined with a mortise-handle answer
        ' other than "Yes" satisfies both tests, producing "BKVC".
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Tool, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "No" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Tool, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Exterior" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Tool, winProps.QV9_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Hardware, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
            rc = GetWindowPartIDValue_Case501_R82962(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Unconditionally appends "BK" for the cream base and logs it with rule number 89221.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R82960(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC501, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim returnValue As String = String.Empty

        '--------------------------------------------------------------------------------
        If True Then
            returnValue = "BK"
            rc = rc & returnValue
            Me.AddHistoryLogEntryStandardValueRule(89221, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartID, "BK")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Unconditionally appends "VC" and logs it with rule number 82961.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R82962(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC501, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim returnValue As String = String.Empty

        '--------------------------------------------------------------------------------
        If True Then
            ' For example, "S---" becomes "S---VC" when paint is "No".
            returnValue = "VC"
            rc = rc & returnValue
            Me.AddHistoryLogEntryStandardValueRule(82961, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartID, "VC")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Unconditionally appends "BK" for the brown interior or paint colour and logs it with rule
    ''' number 89219.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R82964(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC501, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim returnValue As String = String.Empty

        '--------------------------------------------------------------------------------
        If True Then
            ' Appended after any base-colour codes, so the result can contain "BK" twice. For
            ' example, painted interior on "White #141" plus the brown colour gives "S---BKBK".
            returnValue = "BK"
            rc = rc & returnValue
            Me.AddHistoryLogEntryStandardValueRule(89219, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartID, "BK")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Builds the "O---" form: it appends "O---" to rc and then adds "VW" or "VC" depending on the
    ''' base colour. Unlike R82952, it never replaces the incoming text.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R82970(ByVal AssemblyID As Int32, ByVal PartID As Int32, _
            ByVal rc As String, ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNPC501, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim returnValue As String = String.Empty

        '--------------------------------------------------------------------------------
        If True Then
            ' An Append, so when rc arrives empty the result is just "O---".
            returnValue = "O---"
            rc = rc & returnValue
            Me.AddHistoryLogEntryStandardValueRule(82967, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartID, "O---")
        End If

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82968, 0, 0, 501, 0, 0)
        ' Here the fourth SetMainProperties argument is 501, where the other calls in this case
        ' pass 0. The rule number stamped on oRule is the same one written to the history log.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Tool, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Hardware, "Base Color", "Base Color")) = "White #141" Then
            returnValue = "VW"
            rc = rc & returnValue
            Me.AddHistoryLogEntryStandardValueRule(82968, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartID, "VW")
        End If

        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(82971, 0, 0, 501, 0, 0)
        ' Exclusive with the "White #141" test above, so at most one colour code follows "O---".
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Tool, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Hardware, "Base Color", "Base Color")) = "Cream White #137" Then
            returnValue = "VC"
            rc = rc & returnValue
            Me.AddHistoryLogEntryStandardValueRule(82971, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartID, "VC")
        End If

        ' With a base colour other than the two tested, the result is "O---" alone. The caller
        ' then appends "HFB".
        Return rc

    End Function

End Class
