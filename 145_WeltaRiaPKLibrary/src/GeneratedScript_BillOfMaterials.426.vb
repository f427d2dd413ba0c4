' Builds bill-of-materials part-number strings for a window, with one private function per case
' number. Each function starts from an empty result and concatenates fixed codes, or codes read
' from lookup tables, whenever rule conditions on the window's answers hold. Every piece of text
' added also goes into the history log with its rule number and the result so far: leading
' prefixes are logged as inserted at the front, later pieces as appended at the end. A BOMRule
' bound to the window, its parent wrapping and its grille app is reset with SetMainProperties
' before each condition, so each evaluation carries the same rule number that its log entry
' records. Case 448 passes its partial string and rule object to two helper functions and keeps
' the strings they return.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Result is a prefix chosen by series, then optional sill-finish codes, then a fixed "FSC".
    ''' For example, series 19 with a sill finish of "Clear Annodized" gives "BH__", then "BH__AC",
    ''' then "BH__ACFSC". Series 5 with any other finish gives "RH__FSC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case459(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oAW = SourceWindow
        Dim oAWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oAGrilleApp As WeltaRia.AGrilleApp = Nothing
        oAWrap = oAW.ParentWrapping
        oAGrilleApp = oAW.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oAW
        oRule.Wrapping = oAWrap
        oRule.GrilleApp = oAGrilleApp
        Dim curPosition As String = String.Empty
        ' Window properties are read once here, and every series and answer check below uses this
        ' snapshot.
        Dim winProps As New WindowInfo_WNPC459(oAW)
        ' The prefix checks are independent If blocks rather than an ElseIf chain, so more than
        ' one can fire for a series. Each firing block replaces rc with "=" instead of appending
        ' to it.
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 2 Then
            curPosition = "BH__"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(86162, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "BH__")
        End If
        ' This is the complement of the previous test, so exactly one of these first two blocks
        ' runs for any series ID. rc therefore always holds a prefix before the finish codes are
        ' appended.
        If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 2 Then
            curPosition = "RH__"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(86160, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "RH__")
        End If
        ' Series 21 and 22 have already passed the previous block. This one sets the same "RH__"
        ' again and adds a second history entry under a different rule number, so the string does
        ' not change.
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
            curPosition = "RH__"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(89095, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "RH__")
        End If
        ' Series 23 and 24 first received "RH__" from the earlier complement block. This
        ' assignment replaces it with "BH__", so the final prefix is "BH__" but the log holds both
        ' entries.
        If winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            curPosition = "BH__"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(89161, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "BH__")
        End If
        ' The first argument is the rule number also logged inside this block, and 459 is this
        ' function's case number. If either is changed, the call and the matching history entry
        ' must be changed together.
        oRule.SetMainProperties(68641, 0, 0, 459, 0, 0)
        ' The answer is compared by exact string equality, so any difference in spelling or case
        ' fails to match and no finish code is added.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillFinishAnswer, RuleSections.Condition, "Frame", "Sill Finish")) = "Clear Annodized" Then
            curPosition = "AC"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(68641, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "AC")
        End If
        ' The rule context is reset before the second finish check so that this evaluation is
        ' attributed to rule 69857 and not to the previous rule.
        oRule.SetMainProperties(69857, 0, 0, 459, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillFinishAnswer, RuleSections.Condition, "Frame", "Sill Finish")) = "Champagne Anodized" Then
            curPosition = "CC"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(69857, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "CC")
        End If
        ' This block has no condition, so the suffix is appended on every call after whatever
        ' finish code was added.
        If True Then
            curPosition = "FSC"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(68642, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "FSC")
        End If
        ' The caller receives the full concatenated code; the history entries written along the
        ' way are its only other output.
        Return rc
    End Function

    ''' <summary>
    ''' Follows the same steps as case 459: the same prefix choice by series and the same
    ''' sill-finish checks. Only the rule numbers differ, and the fixed suffix is "MSC" instead of
    ''' "FSC". For example, series 2 with "Champagne Anodized" gives "BH__CCMSC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case458(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oAW = SourceWindow
        Dim oAWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oAGrilleApp As WeltaRia.AGrilleApp = Nothing
        oAWrap = oAW.ParentWrapping
        oAGrilleApp = oAW.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oAW
        oRule.Wrapping = oAWrap
        oRule.GrilleApp = oAGrilleApp
        Dim curPosition As String = String.Empty
        Dim winProps As New WindowInfo_WNPC458(oAW)
        ' As in case 459, these four prefix blocks are not exclusive. Series 23 and 24 end with
        ' "BH__" after first being set to "RH__".
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 2 Then
            curPosition = "BH__"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(86163, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "BH__")
        End If
        If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 2 Then
            curPosition = "RH__"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(86164, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "RH__")
        End If
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
            curPosition = "RH__"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(89096, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "RH__")
        End If
        If winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            curPosition = "BH__"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(89162, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "BH__")
        End If
        ' The case number 458 here must match this function. Copying a block from case 459 without
        ' changing it would attribute the evaluation to the wrong case.
        oRule.SetMainProperties(69858, 0, 0, 458, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillFinishAnswer, RuleSections.Condition, "Frame", "Sill Finish")) = "Clear Annodized" Then
            curPosition = "AC"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(69858, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "AC")
        End If
        oRule.SetMainProperties(69859, 0, 0, 458, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillFinishAnswer, RuleSections.Condition, "Frame", "Sill Finish")) = "Champagne Anodized" Then
            curPosition = "CC"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(69859, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "CC")
        End If
        ' Unconditional suffix: every result from this function ends in "MSC".
        If True Then
            curPosition = "MSC"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(68645, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "MSC")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the constant "ACAULKINGMUL" and logs it under rule 68671. No window answer changes
    ''' the result, although the rule object is still bound to the window.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case460(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oAW = SourceWindow
        Dim oAWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oAGrilleApp As WeltaRia.AGrilleApp = Nothing
        oAWrap = oAW.ParentWrapping
        oAGrilleApp = oAW.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oAW
        oRule.Wrapping = oAWrap
        oRule.GrilleApp = oAGrilleApp
        Dim curPosition As String = String.Empty
        If True Then
            curPosition = "ACAULKINGMUL"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(68671, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "ACAULKINGMUL")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Result is "DH__", then a base-colour code read from lookup table 450, then "GVFP-2". For
    ''' example, if the lookup returns "X", the steps give "DH__", "DH__X" and "DH__XGVFP-2".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case461(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oAW = SourceWindow
        Dim oAWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oAGrilleApp As WeltaRia.AGrilleApp = Nothing
        oAWrap = oAW.ParentWrapping
        oAGrilleApp = oAW.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oAW
        oRule.Wrapping = oAWrap
        oRule.GrilleApp = oAGrilleApp
        Dim curPosition As String = String.Empty
        Dim lookupAnswer As String = ""
        Dim winProps As New WindowInfo_WNPC461(oAW)
        ' All three pieces sit in one unconditional block. Their order fixes the layout of the
        ' code: prefix, colour, suffix.
        If True Then
            curPosition = "DH__"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(68698, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "DH__")
            ' The main properties are set before the lookup properties, so the lookup evaluation
            ' runs under rule 68699. The append below is logged under that same rule number.
            oRule.SetMainProperties(68699, 0, 0, 461, 0, 0)
            ' Table 450 in this call and the string "450" passed to LookupAttribute below refer to
            ' the same table and must stay in step.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The window's base-colour answer, evaluated in the Lookup section, becomes the key
            ' for the table lookup on the next line.
            lookupAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
            ' The cast requires this instance to also be a VSAPKLibrary. If it is not, DirectCast
            ' throws InvalidCastException and no part number is produced. Whatever string the
            ' lookup returns is appended unchanged.
            curPosition = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(lookupAnswer, String.Empty, String.Empty, "450")
            rc &= curPosition
            ' This entry is logged as a lookup-table rule named after the table, not as a fixed
            ' value, because the appended text comes from the table.
            Me.AddHistoryLogEntryLookupTableRule(68699, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "Slider PVC Base Color Code")
            curPosition = "GVFP-2"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(68700, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "GVFP-2")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the constant "BV__WVWIH" under rule 68579, whatever the window's answers are.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case451(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oAW = SourceWindow
        Dim oAWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oAGrilleApp As WeltaRia.AGrilleApp = Nothing
        oAWrap = oAW.ParentWrapping
        oAGrilleApp = oAW.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oAW
        oRule.Wrapping = oAWrap
        oRule.GrilleApp = oAGrilleApp
        Dim curPosition As String = String.Empty
        If True Then
            curPosition = "BV__WVWIH"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(68579, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "BV__WVWIH")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Builds "BV__", then a colour part, then "ESH", then optional series suffixes from the two
    ''' helpers. For example, series 24 with paint "Exterior" and exterior colour "A-23 gentek
    ''' black" gives "BV__BKESH". A base colour of "White (K-1285)" adds "-2", and a call height of
    ''' 81 adds "-23", giving "BV__BKESH-2-23".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case448(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oAW = SourceWindow
        Dim oAWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oAGrilleApp As WeltaRia.AGrilleApp = Nothing
        oAWrap = oAW.ParentWrapping
        oAGrilleApp = oAW.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oAW
        oRule.Wrapping = oAWrap
        oRule.GrilleApp = oAGrilleApp
        Dim curPosition As String = String.Empty
        Dim lookupAnswer As String = ""
        Dim winProps As New WindowInfo_WNPC448(oAW)
        If True Then
            curPosition = "BV__"
            rc = curPosition
            Me.AddHistoryLogEntryStandardValueRule(68580, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertTextAtFront, BomHistoryTargets.PartBom, "BV__")
        End If
        oRule.SetMainProperties(87310, 0, 0, 448, 0, 0)
        ' When paint is not "Exterior", the colour part comes from lookup table 501, keyed by the
        ' exterior aluminium base colour. None of the colour checks below can then pass, because
        ' each of them requires "Exterior".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) <> "Exterior" Then
            oRule.SetLookupProperties(413, 501, "Slider Wide Sash Aluminum Color Codes")
            lookupAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Lookup, "Base Color", "Exterior Aluminum Base Color"))
            curPosition = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(lookupAnswer, String.Empty, String.Empty, "501")
            rc &= curPosition
            Me.AddHistoryLogEntryLookupTableRule(87310, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "Slider Wide Sash Aluminum Color Codes")
        End If
        oRule.SetMainProperties(89774, 0, 0, 448, 0, 0)
        ' The three excluded colours each have their own block below. This block covers every
        ' other exterior colour outside series 24.
        If winProps.iSeriesID <> 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate" Then
            curPosition = "VW"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(89774, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "VW")
        End If
        oRule.SetMainProperties(89775, 0, 0, 448, 0, 0)
        ' This block has the same colour test as the previous one but applies only to series 24,
        ' which receives "WH" instead of "VW". At most one of the two blocks fires for a given
        ' series.
        If winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate" Then
            curPosition = "WH"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(89775, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "WH")
        End If
        oRule.SetMainProperties(87312, 0, 0, 448, 0, 0)
        ' The next three blocks give fixed codes to the three colours excluded above. Together
        ' with the VW and WH blocks, an exterior-painted window gets exactly one of the five
        ' colour codes.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
            curPosition = "BR"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(87312, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "BR")
        End If
        oRule.SetMainProperties(87313, 0, 0, 448, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
            curPosition = "BK"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(87313, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "BK")
        End If
        oRule.SetMainProperties(87314, 0, 0, 448, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-33 gentek slate" Then
            curPosition = "SL"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(87314, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "SL")
        End If
        ' The "ESH" suffix is appended unconditionally, after the colour part and before any
        ' series-specific suffix.
        If True Then
            curPosition = "ESH"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(68582, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "ESH")
        End If
        ' Series 24 is checked here and again in the next condition, so it can receive both "-2"
        ' and "-23", in that order.
        If winProps.iSeriesID = 24 Then
            ' The helper receives rc by value and returns the extended string. Assigning the
            ' return value back is what keeps the appended suffix.
            rc = GetWindowPartIDValue_Case448_R89755(AssemblyID, PartID, rc, oRule, winProps)
        End If
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            rc = GetWindowPartIDValue_Case448_R89763(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "-2" when the exterior aluminium base colour equals one of three listed answers;
    ''' otherwise it returns rc unchanged. It reuses the caller's rule object and overwrites its
    ''' main properties with rule 89754.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case448_R89755(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC448) As String
        Dim curPosition As String = String.Empty
        oRule.SetMainProperties(89754, 0, 0, 448, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Condition, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Condition, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Condition, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" Then
            curPosition = "-2"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(89754, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "-2")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "-23" when the call height equals 81; otherwise it returns rc unchanged. The test is
    ''' exact equality with 81, so a value such as 80.9 does not match. This helper does not call
    ''' SetMainProperties, so the caller's rule object keeps whatever rule number was set last.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case448_R89763(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC448) As String
        Dim curPosition As String = String.Empty
        If winProps.DV6_CallHeightValue = 81F Then
            curPosition = "-23"
            rc &= curPosition
            Me.AddHistoryLogEntryStandardValueRule(89762, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendTextAtEnd, BomHistoryTargets.PartBom, "-23")
        End If
        Return rc
    End Function

End Class
