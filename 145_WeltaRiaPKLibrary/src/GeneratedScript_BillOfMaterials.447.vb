' Builds a window part ID string for lookup case 285 by passing a running string rc through a
' fixed sequence of rule blocks. Each block either appends a short code, replaces rc with a
' prefix, or hands rc to a helper method and continues with the helper's result. The choices
' depend on AssemblyID, winProps.iSeriesID, the operating panel side and lock type answers, and
' two custom conditions whose results are cached on winProps behind CFNotSet_ flags. Once a flag
' is cleared, every later block and helper shares the cached result. Most blocks first call
' oRule.SetMainProperties with the rule number that their checks and history entry belong to, and
' each change to rc is logged with the new rc value. Block order matters, because later appends
' and replacements build on whatever earlier blocks left in rc.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Lookup Cases "
    ''' <summary>
    ''' Top-level routine for this case. rc is ByVal, so the caller sees the built string only
    ''' through the return value. Example: a Right panel with AcI631Cmo False and a series other
    ''' than 4, 5, 21 or 22 skips every helper and returns the incoming rc with "F" and then "R"
    ''' appended.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R73636(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
    ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, _
    ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sNewSubstring As String = String.Empty

        ' Series 5 or 21 with AcI1038CRen False sends rc through R73652. The custom condition is
        ' evaluated only after a series has matched, so other series never trigger the call here.
        Dim bCondition As Boolean = winProps.iSeriesID = 5
        If bCondition Then
            ' Lazy cache: CFNotSet_AcI1038CRen stays True until CustomCondition has run once. From
            ' then on, the stored CF_AcI1038CRen is reused here and in every later block and
            ' helper, so all of them see the same result.
            If winProps.CFNotSet_AcI1038CRen Then
                winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bCondition = Not winProps.CF_AcI1038CRen
        End If
        ' Also reached when the series is 5 but AcI1038CRen is True. The series 21 test then
        ' fails, so bCondition stays False and R73652 is skipped.
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 21
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If
        If bCondition Then


            ' R73652 discards the incoming rc and starts again from "SV__", so anything rc held
            ' before is lost on this path.
            rc = Me.GetWindowPartIDValue_Case285_R73652(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' For series 5 and 21 this test is the complement of the one above: those series qualify
        ' here only when AcI1038CRen is True, so exactly one of R73652 and R73654 runs for them.
        ' Series 4 and 22 qualify without the custom condition, and any other series runs neither
        ' helper.
        bCondition = winProps.iSeriesID = 4
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 5
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 22
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 21
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If bCondition Then


            ' R73654 may replace rc with "SV__" or "RV__", or keep it as it is, and then it always
            ' appends the base color code.
            rc = Me.GetWindowPartIDValue_Case285_R73654(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Each appending rule sets its own rule number on oRule first. This stops the
        ' SetMainProperties calls made inside a helper from carrying into the checks and history
        ' entry that follow.
        oRule.SetMainProperties(62406, 0, 0, 285, 0, 0)

        ' Appends "P" in two cases: a Left panel with AcI631Cmo False, or a Right panel with
        ' AcI631Cmo True and a lock type that is neither Mortise One Point nor Mortise Two Point.
        ' A Right panel with the flag True and a mortise lock falls to the "1" and "2" rules below
        ' instead.
        bCondition = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"
        If bCondition Then
            ' Same lazy cache pattern for AcI631Cmo. The result is shared with every panel rule
            ' below and with the helpers.
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = Not winProps.CF_AcI631Cmo
        End If
        ' A Left panel whose AcI631Cmo is True also lands here, but the Right panel comparison
        ' fails, so it gets no "P".
        If Not bCondition Then
            bCondition = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
            ' The lock type answer is read twice through CSRuleVariableValue. AndAlso skips each
            ' read once an earlier test is False.
            bCondition = bCondition AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.variables, "Hardware", "Lock Type")) <> "Mortise Two Point"
            bCondition = bCondition AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.variables, "Hardware", "Lock Type")) <> "Mortise One Point"
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If bCondition Then


            sNewSubstring = "P"
            rc &= sNewSubstring
            ' The history entry gets the rule number, rc after the append, and the appended text.
            ' The action is OTHER because rc was extended rather than replaced.
            Me.AddHistoryLogEntryStandardValueRule(62406, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "P")
        End If
        oRule.SetMainProperties(62407, 0, 0, 285, 0, 0)

        ' Assembly 131, a Right panel, a Mortise One Point lock and AcI631Cmo True together append
        ' "1". AndAlso stops at the AssemblyID test, so for any other assembly no answer is read
        ' and the custom condition is not evaluated here.
        bCondition = AssemblyID = 131 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
        bCondition = bCondition AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.variables, "Hardware", "Lock Type")) = "Mortise One Point"
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If bCondition Then


            sNewSubstring = "1"
            rc &= sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(62407, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "1")
        End If
        oRule.SetMainProperties(62408, 0, 0, 285, 0, 0)

        ' Same as the rule above but for a Mortise Two Point lock, and it appends "2". The lock
        ' answer cannot equal both values, so at most one of "1" and "2" is added.
        bCondition = AssemblyID = 131 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
        bCondition = bCondition AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.variables, "Hardware", "Lock Type")) = "Mortise Two Point"
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If bCondition Then


            sNewSubstring = "2"
            rc &= sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(62408, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "2")
        End If

        ' Repeats the series test that chose R73652, now sending the rc built so far to R73674.
        ' Because the cached AcI1038CRen value is reused, this test agrees with the earlier one.
        bCondition = winProps.iSeriesID = 5
        If bCondition Then
            If winProps.CFNotSet_AcI1038CRen Then
                winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bCondition = Not winProps.CF_AcI1038CRen
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 21
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If
        If bCondition Then


            rc = Me.GetWindowPartIDValue_Case285_R73674(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Repeats the series test that chose R73654, now sending rc to R73676. As before, series 5
        ' and 21 go to exactly one of R73674 and R73676.
        bCondition = winProps.iSeriesID = 4
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 5
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 22
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 21
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If bCondition Then


            rc = Me.GetWindowPartIDValue_Case285_R73676(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' A Right panel with AcI631Cmo False appends "F".
        oRule.SetMainProperties(86671, 0, 0, 285, 0, 0)

        bCondition = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = Not winProps.CF_AcI631Cmo
        End If
        If bCondition Then


            sNewSubstring = "F"
            rc &= sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(86671, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "F")
        End If
        ' A Left panel with AcI631Cmo True appends "M". This mirrors the "F" rule, so for any one
        ' panel side and flag value at most one of "F" and "M" is added. A Left panel with the
        ' flag False and a Right panel with it True get neither.
        oRule.SetMainProperties(62394, 0, 0, 285, 0, 0)

        bCondition = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If bCondition Then


            sNewSubstring = "M"
            rc &= sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(62394, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "M")
        End If

        ' A narrower form of the R73674 test that sends rc to R86677. Only assembly 130 qualifies,
        ' and only with series 5 or 21 and AcI1038CRen False. Series 4 and 22 never match here.
        bCondition = AssemblyID = 130 AndAlso winProps.iSeriesID = 5
        If bCondition Then
            If winProps.CFNotSet_AcI1038CRen Then
                winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bCondition = Not winProps.CF_AcI1038CRen
        End If
        If Not bCondition Then
            bCondition = AssemblyID = 130 AndAlso winProps.iSeriesID = 21
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If
        If bCondition Then


            rc = Me.GetWindowPartIDValue_Case285_R86677(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' The same series test used for R73654 and R73676, with no AssemblyID restriction, sends
        ' rc to R86676.
        bCondition = winProps.iSeriesID = 4
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 5
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 22
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 21
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If bCondition Then


            rc = Me.GetWindowPartIDValue_Case285_R86676(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' A Left panel with AcI631Cmo True appends "L", using the same test as the "M" rule.
        oRule.SetMainProperties(86678, 0, 0, 285, 0, 0)

        bCondition = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If bCondition Then


            sNewSubstring = "L"
            rc &= sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(86678, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "L")
        End If
        ' A Right panel with AcI631Cmo False appends "R", using the same test as the "F" rule.
        oRule.SetMainProperties(62398, 0, 0, 285, 0, 0)

        bCondition = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = Not winProps.CF_AcI631Cmo
        End If
        If bCondition Then


            sNewSubstring = "R"
            rc &= sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(62398, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "R")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Starts a fresh rc with "SV__", then appends the lookup code for the Base Color answer. It
    ''' adds "#MSS" when the panel side and AcI631Cmo agree, meaning a Left panel with the flag True
    ''' or a Right panel with it False. Example: if the lookup returns code C and the panel is Left
    ''' with AcI631Cmo True, the result is "SV__" followed by C and "#MSS".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R73652(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
    ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, _
    ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sNewSubstring As String = String.Empty
        Dim sVarValue As String = ""

        ' If True always runs. The incoming rc is overwritten, not appended to, and this is logged
        ' with the ADD action, whereas appends use OTHER.
        If True Then


            sNewSubstring = "SV__"
            rc = sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(62340, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_ADD, BomHistoryTargets.CustId, "SV__")
            oRule.SetMainProperties(62342, 0, 0, 285, 0, 0)

            ' SetLookupProperties gives oRule the lookup numbers and table label before the answer
            ' is read. LookupAttribute then receives the Base Color answer, two empty strings and
            ' "450", the same number passed to SetLookupProperties, and its result is appended as
            ' returned. The DirectCast requires Me to be a VSAPKLibrary at run time; otherwise it
            ' throws InvalidCastException.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            sVarValue = Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.modelattributes, "Base Color", "Base Color"))
            ' get attribute values
            sNewSubstring = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sVarValue, String.Empty, String.Empty, "450")
            rc &= sNewSubstring
            Me.AddHistoryLogEntryLookupTableRule(62342, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "Slider PVC Base Color Code")
        End If
        oRule.SetMainProperties(62389, 0, 0, 285, 0, 0)

        ' A Left panel with AcI631Cmo True, or a Right panel with it False, adds "#MSS". A Left
        ' panel with the flag False fails the first test and then the Right comparison, so it gets
        ' nothing.
        Dim bCondition As Boolean = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If Not bCondition Then
            bCondition = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = Not winProps.CF_AcI631Cmo
            End If
        End If
        If bCondition Then
            sNewSubstring = "#MSS"
            rc &= sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(62389, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "#MSS")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Chooses a prefix. "SV__" goes to assembly 131 with a Right panel in an accepted series, and
    ''' "RV__" goes to any Left panel or to assembly 130 with a Right panel. Otherwise the incoming
    ''' rc is kept. The base color code is then always appended, and assembly 130 also gets "#MSR".
    ''' Example: assembly 130 with a Right panel gives "RV__" followed by the code and "#MSR".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R73654(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
    ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, _
    ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sNewSubstring As String = String.Empty
        Dim sVarValue As String = ""
        oRule.SetMainProperties(73653, 0, 0, 285, 0, 0)

        ' Every alternative needs assembly 131 and a Right panel. The series parts mirror the
        ' caller's test (4 and 22 without the custom condition, 5 and 21 only with AcI1038CRen
        ' True). When this helper is reached from the case method, that series test has already
        ' passed, so assembly 131 with a Right panel is enough.
        Dim bCondition As Boolean = AssemblyID = 131 AndAlso winProps.iSeriesID = 4 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
        If Not bCondition Then
            bCondition = AssemblyID = 131 AndAlso winProps.iSeriesID = 5 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If Not bCondition Then
            bCondition = AssemblyID = 131 AndAlso winProps.iSeriesID = 22 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
        End If
        If Not bCondition Then
            bCondition = AssemblyID = 131 AndAlso winProps.iSeriesID = 21 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If bCondition Then


            sNewSubstring = "SV__"
            rc = sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(73653, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_ADD, BomHistoryTargets.CustId, "SV__")
        End If
        oRule.SetMainProperties(67893, 0, 0, 285, 0, 0)

        ' Any Left panel, or assembly 130 with a Right panel, sets "RV__". This cannot overlap the
        ' "SV__" rule, which needs assembly 131 and a Right panel, so at most one prefix is
        ' written. A Right panel on any other assembly keeps the incoming rc as its prefix.
        bCondition = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"
        If Not bCondition Then
            bCondition = AssemblyID = 130 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.variables, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
        End If
        If bCondition Then


            sNewSubstring = "RV__"
            rc = sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(67893, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_ADD, BomHistoryTargets.CustId, "RV__")
        End If
        oRule.SetMainProperties(73655, 0, 0, 285, 0, 0)

        ' Always runs: the same base color lookup as in R73652 is appended after whichever prefix
        ' was chosen.
        If True Then


            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            sVarValue = Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.modelattributes, "Base Color", "Base Color"))
            ' get attribute values
            sNewSubstring = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sVarValue, String.Empty, String.Empty, "450")
            rc &= sNewSubstring
            Me.AddHistoryLogEntryLookupTableRule(73655, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "Slider PVC Base Color Code")
        End If
        ' Only assembly 130 gets "#MSR", and it is logged under rule number 64575.
        If AssemblyID = 130 Then
            sNewSubstring = "#MSR"
            rc &= sNewSubstring
            Me.AddHistoryLogEntryStandardValueRule(64575, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.NewRuleValue_OTHER, BomHistoryTargets.CustId, "#MSR")
        End If
        Return rc
    End Function

#End Region

End Class
