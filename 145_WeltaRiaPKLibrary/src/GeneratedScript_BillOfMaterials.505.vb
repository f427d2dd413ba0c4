' Builds bill-of-materials part-ID strings for windows of cases 109, 110 and 66 by running chains
' of rules against the window's configuration answers. The Case110 and Case66 entry methods bind
' one BOMRule to the window, its parent wrapping and grille app, wrap the window in a
' case-specific WindowInfo, and test answers through CSRuleVariableValue. Each matching branch
' hands the running rc to a rule helper and takes the returned string as the new rc, so branches
' later in a method see, and can replace, earlier results. A helper first replaces rc (eAssign),
' then appends segments (eAddition) from fixed letters or DataAccess.LookupAttribute, and logs
' each step. SetMainProperties and SetLookupProperties are called on the shared oRule before each
' evaluation or lookup that belongs to that rule.
Imports WeltaRia.EventItems

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "WNPC109"
    ''' <summary>
    ''' Discards the incoming rc and builds "AA___", then exactly one colour segment, then "V" and a
    ''' brickmould lookup. Worked example: a sliding base type with base colour "Cream White #137"
    ''' gives "AA___" &amp; "C" &amp; "V" &amp; the table-384 value; a non-sliding one gives "AA___"
    ''' &amp; the table-382 colour value &amp; "V" &amp; the table-384 value.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case109_R85415(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC109) As String
        Dim sRetVal As String = String.Empty
        Dim sLookupVal As String
        sLookupVal = ""
        If True Then 'always
            sRetVal = "AA___"
            ' rc is ByVal, so this only changes the local copy; callers get the new value solely
            ' through the Return.
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(85414, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAssign, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "AA___")
        End If
        ' The rule id is set on oRule before the test so that any CSRuleVariableValue call made
        ' inside the branch runs under rule 85416.
        oRule.SetMainProperties(85416, 0, 0, 109, 0, 0)
        ' True when sBasePType is null, empty, or lacks "sliding" (any case). The tests before the
        ' "C" and "W" segments require "sliding" instead, so this branch and those two never
        ' overlap.
        If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ' The lookup settings go onto oRule before the variable is read; the table key "382"
            ' passed to LookupAttribute below matches the second argument here.
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            ' This read uses the eCFQuestion section, while the branch tests elsewhere in this
            ' file read answers with eCFAnswer.
            sLookupVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.eBomAttribute, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.eCFQuestion, "Color / Finish", "Frame Options Color"))
            ' The returned string is appended as is, so if the lookup yields an empty string the
            ' colour segment simply adds nothing.
            sRetVal = DataAccess.LookupAttribute(sLookupVal, String.Empty, String.Empty, "382")
            rc &= sRetVal
            ' Logged after the append, so the entry records the cumulative rc, not only the new
            ' segment.
            AddHistoryLogEntryLookupTableRule(85416, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "Frame PVC Color Code (EntranceDoor)")
        End If
        oRule.SetMainProperties(85417, 0, 0, 109, 0, 0)
        ' Runs only for a sliding base type; the equality check against "Cream White #137" is
        ' exact and case-sensitive, so any other spelling falls to the "W" branch.
        If Not (String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.eBomAttribute, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.eCFAnswer, "Base Color", "Base Color")) = "Cream White #137" Then
            sRetVal = "C"
            rc &= sRetVal
            AddHistoryLogEntryStandardValueRule(85417, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "C")
        End If
        oRule.SetMainProperties(85418, 0, 0, 109, 0, 0)
        ' Same sliding test with the opposite colour comparison, so for a sliding type exactly one
        ' of "C" or "W" is appended.
        If Not (String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.eBomAttribute, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.eCFAnswer, "Base Color", "Base Color")) <> "Cream White #137" Then
            sRetVal = "W"
            rc &= sRetVal
            AddHistoryLogEntryStandardValueRule(85418, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "W")
        End If
        ' Unconditional tail: "V" is logged under rule id 85419, passed straight to the log, and
        ' then rule 85420 is set up for the brickmould lookup.
        If True Then 'always
            sRetVal = "V"
            rc &= sRetVal
            AddHistoryLogEntryStandardValueRule(85419, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "V")
            oRule.SetMainProperties(85420, 0, 0, 109, 0, 0)
            oRule.SetLookupProperties(337, 384, "Frame Brickmould Code")
            ' The brickmould answer becomes the key into table 384, so the final segment depends
            ' on which brickmould option was chosen.
            sLookupVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFQuestion, "Frame", "Brickmould or Nail Fin"))
            sRetVal = DataAccess.LookupAttribute(sLookupVal, String.Empty, String.Empty, "384")
            rc &= sRetVal
            AddHistoryLogEntryLookupTableRule(85420, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "Frame Brickmould Code")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Discards the incoming rc and returns "AA___WD" followed by the table-384 brickmould code.
    ''' For example, a lookup result of "X" yields "AA___WDX".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case109_R85422(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC109) As String
        Dim sRetVal As String = String.Empty
        Dim sLookupVal As String
        sLookupVal = ""
        If True Then 'always
            sRetVal = "AA___WD"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(85421, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAssign, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "AA___WD")
            ' Rule 85423 is set after the assignment was logged under 85421 and before the lookup,
            ' so the lookup and its log entry run under 85423.
            oRule.SetMainProperties(85423, 0, 0, 109, 0, 0)
            oRule.SetLookupProperties(337, 384, "Frame Brickmould Code")
            sLookupVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFQuestion, "Frame", "Brickmould or Nail Fin"))
            sRetVal = DataAccess.LookupAttribute(sLookupVal, String.Empty, String.Empty, "384")
            rc &= sRetVal
            AddHistoryLogEntryLookupTableRule(85423, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "Frame Brickmould Code")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the fixed part ID "RV68GVFIN-04" regardless of the incoming rc; no lookup or answer
    ''' is read.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case109_R85425(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC109) As String
        Dim sRetVal As String = String.Empty
        If True Then 'always
            sRetVal = "RV68GVFIN-04"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(90285, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAssign, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "RV68GVFIN-04")
        End If
        Return rc
    End Function

#End Region



#Region "WNPC110"
    ''' <summary>
    ''' Entry method for case 110. It starts from "UNDEFINED" and picks a helper by brickmould
    ''' answer: three PVC brickmould answers go to R85430, eight wood or capped-wood answers go to
    ''' R85437, and "Nail Fin Only" goes to R85440. The answer lists do not share any string, so at
    ''' most one helper runs. With no match the method returns "UNDEFINED". Example: "Wood
    ''' Brickmould, 1 1/2""" gives "AA___WD" plus the table-384 code.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case110(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oVSAWr As WeltaRia.MIREVELWrapping = Nothing
        Dim oGA As WeltaRia.AGrilleApp = Nothing
        oVSAWr = oWin.ParentWrapping
        oGA = oWin.Grilleapp
        ' One BOMRule is shared by every branch and helper in this call; each later
        ' SetMainProperties overwrites the previous rule context on it.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWin
        oRule.Wrapping = oVSAWr
        oRule.GrilleApp = oGA
        Dim sLookupVal As String = String.Empty
        ' Built once and passed to every helper, so all rules read the same snapshot of answers
        ' for this window.
        Dim windowInfo As WindowInfo_WNPC110 = New WindowInfo_WNPC110(oWin)
        If True Then 'always
            ' Placeholder result that survives only when none of the three brickmould groups below
            ' matches.
            sLookupVal = "UNDEFINED"
            rc = sLookupVal
            AddHistoryLogEntryStandardValueRule(85428, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAssign, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "UNDEFINED")
        End If
        ' Dispatch-level rules pass 0 in the fourth slot, whereas the helpers for this case pass
        ' 110.
        oRule.SetMainProperties(85430, 0, 0, 0, 0, 0)
        ' OrElse short-circuits, so CSRuleVariableValue is called again, with a fresh
        ' RuleVariable, only until one comparison matches. Each doubled quote inside a literal is
        ' a single inch mark.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4""" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then
            rc = GetWindowPartIDValue_Case110_R85430(AssemblyID, PartID, rc, oRule, windowInfo)
        End If
        oRule.SetMainProperties(85437, 0, 0, 0, 0, 0)
        ' All eight answers lead to the same helper, which adds "WD" after "AA___".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, 1 1/2""" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, Ext Sill 1 1/4""" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "2"" Wood Brickmould" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "Contour Wood Brickmould 2""" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2""" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""" Then
            rc = GetWindowPartIDValue_Case110_R85437(AssemblyID, PartID, rc, oRule, windowInfo)
        End If
        oRule.SetMainProperties(85440, 0, 0, 0, 0, 0)
        ' Answers outside all three groups, including an empty one, leave rc at "UNDEFINED".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFAnswer, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only" Then
            rc = GetWindowPartIDValue_Case110_R85440(AssemblyID, PartID, rc, oRule, windowInfo)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Case-110 counterpart of R85415, with the same structure and segments, logged under its own
    ''' rule ids.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case110_R85430(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC110) As String
        Dim sRetVal As String = String.Empty
        Dim sLookupVal As String
        sLookupVal = ""
        If True Then 'always
            sRetVal = "AA___"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(85429, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAssign, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "AA___")
        End If
        oRule.SetMainProperties(85431, 0, 0, 110, 0, 0)
        ' Non-sliding branch: appends the table-382 colour code. The two tests that follow cover
        ' the sliding types, so exactly one colour segment is added.
        If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            sLookupVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.eBomAttribute, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.eCFQuestion, "Color / Finish", "Frame Options Color"))
            sRetVal = DataAccess.LookupAttribute(sLookupVal, String.Empty, String.Empty, "382")
            rc &= sRetVal
            AddHistoryLogEntryLookupTableRule(85431, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "Frame PVC Color Code (EntranceDoor)")
        End If
        oRule.SetMainProperties(85432, 0, 0, 110, 0, 0)
        ' Sliding with "Cream White #137" appends "C"; the next branch appends "W" for every other
        ' sliding colour.
        If Not (String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.eBomAttribute, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.eCFAnswer, "Base Color", "Base Color")) = "Cream White #137" Then
            sRetVal = "C"
            rc &= sRetVal
            AddHistoryLogEntryStandardValueRule(85432, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "C")
        End If
        oRule.SetMainProperties(85433, 0, 0, 110, 0, 0)
        If Not (String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.eBomAttribute, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.eCFAnswer, "Base Color", "Base Color")) <> "Cream White #137" Then
            sRetVal = "W"
            rc &= sRetVal
            AddHistoryLogEntryStandardValueRule(85433, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "W")
        End If
        If True Then 'always
            sRetVal = "V"
            rc &= sRetVal
            ' "V" is logged under 85435 while oRule still carries rule 85433; rule 85434 is set
            ' only afterwards, for the brickmould lookup.
            AddHistoryLogEntryStandardValueRule(85435, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "V")
            oRule.SetMainProperties(85434, 0, 0, 110, 0, 0)
            oRule.SetLookupProperties(337, 384, "Frame Brickmould Code")
            sLookupVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFQuestion, "Frame", "Brickmould or Nail Fin"))
            ' The appended brickmould segment comes from table 384, keyed by the brickmould answer
            ' read in the eCFQuestion section.
            sRetVal = DataAccess.LookupAttribute(sLookupVal, String.Empty, String.Empty, "384")
            rc &= sRetVal
            AddHistoryLogEntryLookupTableRule(85434, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "Frame Brickmould Code")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Case-110 counterpart of R85422: it returns "AA___WD" plus the table-384 brickmould code,
    ''' ignoring the incoming rc.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case110_R85437(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC110) As String
        Dim sRetVal As String = String.Empty
        Dim sLookupVal As String
        sLookupVal = ""
        If True Then 'always
            sRetVal = "AA___WD"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(85436, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAssign, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "AA___WD")
            oRule.SetMainProperties(85438, 0, 0, 110, 0, 0)
            oRule.SetLookupProperties(337, 384, "Frame Brickmould Code")
            sLookupVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.eBomAttribute, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.eCFQuestion, "Frame", "Brickmould or Nail Fin"))
            sRetVal = DataAccess.LookupAttribute(sLookupVal, String.Empty, String.Empty, "384")
            rc &= sRetVal
            AddHistoryLogEntryLookupTableRule(85438, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAddition, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "Frame Brickmould Code")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the fixed "RV68GVFIN-04" for "Nail Fin Only", replacing the "UNDEFINED" placeholder.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case110_R85440(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC110) As String
        Dim sRetVal As String = String.Empty
        If True Then 'always
            sRetVal = "RV68GVFIN-04"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(90287, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAssign, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "RV68GVFIN-04")
        End If
        Return rc
    End Function

#End Region

#Region "WNPC66"
    ''' <summary>
    ''' Entry method for case 66. It starts from an empty string and chooses rules by iSeriesID,
    ''' sometimes narrowed by product branding or the "IsClientA9615" custom condition. The four
    ''' checks are not exclusive, so a later helper receives the earlier helper's result as rc. A
    ''' series matching none of them, such as 3, returns String.Empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case66(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oVSAWr As WeltaRia.MIREVELWrapping = Nothing
        Dim oGA As WeltaRia.AGrilleApp = Nothing
        oVSAWr = oWin.ParentWrapping
        oGA = oWin.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWin
        oRule.Wrapping = oVSAWr
        oRule.GrilleApp = oGA
        Dim windowInfo As WindowInfo_WNPC66 = New WindowInfo_WNPC66(oWin)
        ' The attributes object is built from the window and assembly, then feeds both the custom
        ' condition and every helper call.
        Dim attributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        oRule.SetMainProperties(66423, 0, 0, 0, 0, 0)
        ' Series 5, 6 and 21 qualify outright; series 23 and 24 qualify only when the branding
        ' answer is exactly "Nuance".
        If windowInfo.iSeriesID = 5 OrElse windowInfo.iSeriesID = 6 OrElse windowInfo.iSeriesID = 21 OrElse (windowInfo.iSeriesID = 23 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_UnitType_ProductBrandingAnswer, RuleSections.eCFAnswer, "Unit Type", "Product Branding")) = "Nuance")) OrElse (windowInfo.iSeriesID = 24 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_UnitType_ProductBrandingAnswer, RuleSections.eCFAnswer, "Unit Type", "Product Branding")) = "Nuance")) Then
            rc = GetWindowPartIDValue_Case66_R66423(AssemblyID, PartID, rc, oRule, windowInfo, attributes)
        End If
        oRule.SetMainProperties(69841, 0, 0, 0, 0, 0)
        Dim bCondition As Boolean
        ' The condition is built in stages so that each later clause is evaluated only if earlier
        ' ones failed, like OrElse, while allowing the custom condition to be computed lazily.
        bCondition = windowInfo.iSeriesID = 4 OrElse windowInfo.iSeriesID = 2 OrElse windowInfo.iSeriesID = 19
        If Not bCondition Then
            bCondition = windowInfo.iSeriesID = 5
            If bCondition Then
                ' The custom condition is cached on windowInfo behind the CFNotSet flag. Because
                ' iSeriesID can equal only one of 5 or 21, it runs at most once per call.
                If windowInfo.CFNotSet_IsClientA9615 Then
                    windowInfo.CF_IsClientA9615 = CustomCondition("IsClientA9615", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(attributes))
                    windowInfo.CFNotSet_IsClientA9615 = False
                End If
                bCondition = windowInfo.CF_IsClientA9615
            End If
        End If
        If Not bCondition Then
            ' Series 22 always qualifies; series 23 and 24 qualify only for branding other than
            ' "Nuance". This is the complement of their test above, so for those series exactly
            ' one of R66423 or R69841 runs.
            bCondition = windowInfo.iSeriesID = 22 OrElse (windowInfo.iSeriesID = 23 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_UnitType_ProductBrandingAnswer, RuleSections.eCFAnswer, "Unit Type", "Product Branding")) <> "Nuance")) OrElse (windowInfo.iSeriesID = 24 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.eBomAttribute, windowInfo.QV2_UnitType_ProductBrandingAnswer, RuleSections.eCFAnswer, "Unit Type", "Product Branding")) <> "Nuance"))
        End If
        If Not bCondition Then
            bCondition = windowInfo.iSeriesID = 21
            If bCondition Then
                If windowInfo.CFNotSet_IsClientA9615 Then
                    windowInfo.CF_IsClientA9615 = CustomCondition("IsClientA9615", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(attributes))
                    windowInfo.CFNotSet_IsClientA9615 = False
                End If
                bCondition = windowInfo.CF_IsClientA9615
            End If
        End If
        If bCondition Then
            ' For series 5 or 21 with the custom condition true, this runs after R66423 and
            ' receives "S---ZNHSCKPR" as rc.
            rc = GetWindowPartIDValue_Case66_R69841(AssemblyID, PartID, rc, oRule, windowInfo, attributes)
        End If
        ' Series 1 and 18 appear in none of the earlier tests, so for them only their own helper
        ' below sets rc.
        If windowInfo.iSeriesID = 1 Then
            rc = GetWindowPartIDValue_Case66_R67070(AssemblyID, PartID, rc, oRule, windowInfo, attributes)
        End If
        If windowInfo.iSeriesID = 18 Then
            rc = GetWindowPartIDValue_Case66_R82833(AssemblyID, PartID, rc, oRule, windowInfo, attributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Returns the fixed part ID "S---ZNHSCKPR"; the incoming rc, which is always empty when the
    ''' dispatcher calls this helper, is discarded.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case66_R66423(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC66, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sRetVal As String = String.Empty
        If True Then 'always
            sRetVal = "S---ZNHSCKPR"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(69921, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.eAssign, NonCS_BillOfMaterials.BomHistoryTargets.ePartID, "S---ZNHSCKPR")
        End If
        Return rc
    End Function
#End Region
End Class
