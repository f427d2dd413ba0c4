' Builds the part ID string for a case-472 window part by walking a tree of rule methods, each
' taking the string built so far and returning it with a piece appended or with the whole value
' replaced. GetWindowPartIDValue_Case472 picks one of two branches by series ID, and each branch
' calls further rule methods depending on series, custom conditions and the hardware lock type
' answer. All rule methods share one BOMRule and one WindowInfo_WNPC472, whose CF_/CFNotSet_ flag
' pairs hold the result of each named CustomCondition once computed so later methods reuse it.
' Each change to the string is recorded through AddHistoryLogEntryStandardValueRule with a rule
' number, the new value and the piece involved.
Imports System.Convert
Imports System.Math
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GetWindowPartIDValue Methods"

    ''' <summary>
    ''' Entry point for case 472; returns the part ID built by whichever series branch applies, or
    ''' an empty string when the series ID is in neither list.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472(ByVal SourceWindow As AWindow, _
    ByVal AssemblyID As Integer, _
    ByVal PartID As Integer) As String
        ' Stays empty for a series outside both lists, e.g. series 1 returns "" because neither
        ' branch below runs.
        Dim rc As String = String.Empty
        Dim oRule As BOMRule
        Dim wWindow As AWindow = SourceWindow
        Dim wWrapFrame As MIREVELWrapping = Nothing
        Dim gaGL As AGrilleApp = Nothing
        wWrapFrame = wWindow.ParentWrapping
        gaGL = wWindow.Grilleapp
        ' The same BOMRule instance is handed to every rule method below, which reset its main
        ' properties before each lookup, so it carries the window context through the whole tree.
        oRule = New BOMRule
        With oRule
            .Window = wWindow
            .Wrapping = wWrapFrame
            .GrilleApp = gaGL

        End With
        ' Built once per call and passed by reference to every rule method, so condition flags set
        ' deep in one method are seen by all later ones.
        Dim winProps As New WindowInfo_WNPC472(wWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The two series lists share no value, so at most one branch runs and each branch starts
        ' from the still-empty rc.
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then rc = GetWindowPartIDValue_Case472_R68940(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then rc = GetWindowPartIDValue_Case472_R69011(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        Return rc
    End Function

    ''' <summary>
    ''' Branch for series 2, 19, 6, 23 and 24. Example for series 2, both custom conditions false,
    ''' lock "Mortise One Point": "BV__" then "PU" then "HBU", then R80484 adds "1", "PT-H" and "2",
    ''' giving "BV__PUHBU1PT-H2".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R68940(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcVal As String = String.Empty
        ' If True marks an unconditional rule; assigning rather than appending replaces rc, which
        ' the history logs as Concatenation, while later appends log as Append.
        If True Then
            rcVal = "BV__"
            rc = rcVal
            AddHistoryLogEntryStandardValueRule(68932, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenation, BomHistoryTargets.Part, "BV__")
        End If
        ' These two tests are exact complements, so exactly one of R89897 or R89898 adds its
        ' piece; series 23 and 24 take R89898 here.
        If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then rc = GetWindowPartIDValue_Case472_R89897(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then rc = GetWindowPartIDValue_Case472_R89898(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        ' Runs after the PU/RF piece, so "HBU" always follows it in the result.
        If True Then
            rcVal = "HBU"
            rc &= rcVal
            AddHistoryLogEntryStandardValueRule(68935, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "HBU")
        End If
        ' Evaluates the custom condition only while its NotSet flag is still true, then stores the
        ' result on winProps for reuse.
        If winProps.CFNotSet_AcI820Cms Then
            winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI820Cms = False
        End If
        ' R80484 is reached only when both AcI820Cms and AcI821Cfx are false.
        If Not winProps.CF_AcI820Cms Then
            If winProps.CFNotSet_AcI821Cfx Then
                winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI821Cfx = False
            End If
            If Not winProps.CF_AcI821Cfx Then rc = GetWindowPartIDValue_Case472_R80484(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function'GetWindowPartIDValue_Case472_R68940

    ''' <summary>
    ''' Appends exactly one piece: "PU" when both AcI820Cms and AcI821Cfx are false, otherwise "RF"
    ''' (AcI821Cfx true, or AcI820Cms true with AcI821Cfx false).
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R89897(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcVal As String = String.Empty
        If winProps.CFNotSet_AcI820Cms Then
            winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI820Cms = False
        End If
        If Not winProps.CF_AcI820Cms Then
            If winProps.CFNotSet_AcI821Cfx Then
                winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI821Cfx = False
            End If
            If Not winProps.CF_AcI821Cfx Then
                rcVal = "PU"
                rc &= rcVal
                AddHistoryLogEntryStandardValueRule(89894, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "PU")
            End If
        End If
        ' Guard repeated before each use; once the flag was cleared above, it reuses the stored
        ' result and does not call CustomCondition again.
        If winProps.CFNotSet_AcI821Cfx Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        If winProps.CF_AcI821Cfx Then
            rcVal = "RF"
            rc &= rcVal
            AddHistoryLogEntryStandardValueRule(89895, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "RF")
        Else
            ' Reached only when AcI821Cfx is false, so the inner check at the next lines reduces
            ' to AcI820Cms alone.
            If winProps.CFNotSet_AcI820Cms Then
                winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI820Cms = False
            End If
            If winProps.CF_AcI820Cms Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                If Not winProps.CF_AcI821Cfx Then
                    rcVal = "RF"
                    rc &= rcVal
                    AddHistoryLogEntryStandardValueRule(89895, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "RF")
                End If
            End If
        End If
        Return rc
    End Function'GetWindowPartIDValue_Case472_R89897

    ''' <summary>
    ''' Unconditionally appends "RF"; used for series 21 to 24 in place of R89897.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R89898(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcVal As String = String.Empty
        If True Then
            rcVal = "RF"
            rc &= rcVal
            AddHistoryLogEntryStandardValueRule(89892, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "RF")
        End If
        Return rc
    End Function'GetWindowPartIDValue_Case472_R89898

    ''' <summary>
    ''' Chooses between the mortise hardware suffix from R89880 and the "MO" suffix, both keyed on
    ''' the lock type answer.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R80484(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcVal As String = String.Empty
        ' The first argument matches the rule number of the history entry produced under it; the
        ' main properties are reset before each group of lookups.
        oRule.SetMainProperties(89880, 0, 0, 0, 0, 0)
        ' OrElse stops at the first matching answer, so CSRuleVariableValue is called between one
        ' and four times here.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Prep for Mortise Handle" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Prep for Mortise Handle 2 Pt" Then rc = GetWindowPartIDValue_Case472_R89880(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        oRule.SetMainProperties(80486, 0, 0, 472, 0, 0)
        ' Compares the same answer against the same four values with not-equals, so "MO" is
        ' appended only when the answer matched none of them.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) <> "Mortise One Point" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) <> "Mortise Two Point" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) <> "Prep for Mortise Handle" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) <> "Prep for Mortise Handle 2 Pt" Then
            rcVal = "MO"
            rc &= rcVal
            AddHistoryLogEntryStandardValueRule(80486, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "MO")
        End If
        Return rc
    End Function'GetWindowPartIDValue_Case472_R80484

    ''' <summary>
    ''' Appends the mortise hardware suffix. Example for series 23 with "Mortise Two Point" and
    ''' DV3_CallHeightValue 81: "2", "PT-H", "3", "-23" are appended in that order, giving
    ''' "...2PT-H3-23".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R89880(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcVal As String = String.Empty
        oRule.SetMainProperties(89876, 0, 0, 472, 0, 0)
        ' One-point answers add "1" and two-point answers add "2" below; any other answer adds
        ' neither digit.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Prep for Mortise Handle" Then
            rcVal = "1"
            rc &= rcVal
            AddHistoryLogEntryStandardValueRule(89876, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "1")
        End If
        oRule.SetMainProperties(89877, 0, 0, 472, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Prep for Mortise Handle 2 Pt" Then
            rcVal = "2"
            rc &= rcVal
            AddHistoryLogEntryStandardValueRule(89877, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "2")
        End If
        If True Then
            rcVal = "PT-H"
            rc &= rcVal
            AddHistoryLogEntryStandardValueRule(89879, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "PT-H")
        End If
        ' This and the next test are complements, so exactly one of "2" or "3" is appended after
        ' "PT-H".
        If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then
            rcVal = "2"
            rc &= rcVal
            AddHistoryLogEntryStandardValueRule(89881, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "2")
        End If
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            rcVal = "3"
            rc &= rcVal
            AddHistoryLogEntryStandardValueRule(89882, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "3")
        End If
        ' Equivalent to a series ID from 21 to 24 with DV3_CallHeightValue exactly 81; any other
        ' height, e.g. 80, leaves no "-23" suffix.
        If (winProps.iSeriesID = 21 AndAlso winProps.DV3_CallHeightValue = 81) OrElse (winProps.iSeriesID = 22 AndAlso winProps.DV3_CallHeightValue = 81) OrElse (winProps.iSeriesID = 23 AndAlso winProps.DV3_CallHeightValue = 81) OrElse (winProps.iSeriesID = 24 AndAlso winProps.DV3_CallHeightValue = 81) Then
            rcVal = "-23"
            rc &= rcVal
            AddHistoryLogEntryStandardValueRule(89899, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "-23")
        End If
        Return rc
    End Function'GetWindowPartIDValue_Case472_R89880

    ''' <summary>
    ''' Branch for series 5, 4, 21 and 22. AcI820Cms selects R69012 when true or R69014 when false,
    ''' and a final StockPartEndsWith285|PSF check can replace everything with "RV__RFPFI".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R69011(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcVal As String = String.Empty
        If winProps.CFNotSet_AcI820Cms Then
            winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI820Cms = False
        End If
        If Not winProps.CF_AcI820Cms Then rc = GetWindowPartIDValue_Case472_R69014(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        ' AcI820Cms was already stored two steps earlier, so this guard does not evaluate it again
        ' and the two calls around it are mutually exclusive.
        If winProps.CFNotSet_AcI820Cms Then
            winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI820Cms = False
        End If
        If winProps.CF_AcI820Cms Then rc = GetWindowPartIDValue_Case472_R69012(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        If winProps.CFNotSet_StockPartEndsWith285PSF Then
            winProps.CF_StockPartEndsWith285PSF = CustomCondition("StockPartEndsWith285|PSF", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_StockPartEndsWith285PSF = False
        End If
        ' Assigns rather than appends, so when this condition holds any value set by R69014 or
        ' R69012 is discarded.
        If winProps.CF_StockPartEndsWith285PSF Then
            rcVal = "RV__RFPFI"
            rc = rcVal
            AddHistoryLogEntryStandardValueRule(69025, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenation, BomHistoryTargets.Part, "RV__RFPFI")
        End If
        Return rc
    End Function'GetWindowPartIDValue_Case472_R69011

    ''' <summary>
    ''' Sets "A---WFSDS-PVC" when AcI821Cfx or StockPartEndsWith285|PPSSFX holds, and otherwise
    ''' hands over to R69016; the two outcomes never both apply.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R69014(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcVal As String = String.Empty
        If winProps.CFNotSet_AcI821Cfx Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        If winProps.CF_AcI821Cfx Then
            rcVal = "A---WFSDS-PVC"
            rc = rcVal
            AddHistoryLogEntryStandardValueRule(90225, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenation, BomHistoryTargets.Part, "A---WFSDS-PVC")
        Else
            ' StockPartEndsWith285|PPSSFX is evaluated only when AcI821Cfx is false, so with
            ' AcI821Cfx true its flag may still be unset on return.
            If winProps.CFNotSet_StockPartEndsWith285PPSSFX Then
                winProps.CF_StockPartEndsWith285PPSSFX = CustomCondition("StockPartEndsWith285|PPSSFX", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_StockPartEndsWith285PPSSFX = False
            End If
            If winProps.CF_StockPartEndsWith285PPSSFX Then
                rcVal = "A---WFSDS-PVC"
                rc = rcVal
                AddHistoryLogEntryStandardValueRule(90225, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenation, BomHistoryTargets.Part, "A---WFSDS-PVC")
            End If
        End If
        If winProps.CFNotSet_AcI821Cfx Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        ' True only when both conditions are false, i.e. when neither assignment above ran.
        If Not winProps.CF_AcI821Cfx Then
            If winProps.CFNotSet_StockPartEndsWith285PPSSFX Then
                winProps.CF_StockPartEndsWith285PPSSFX = CustomCondition("StockPartEndsWith285|PPSSFX", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_StockPartEndsWith285PPSSFX = False
            End If
            If Not winProps.CF_StockPartEndsWith285PPSSFX Then rc = GetWindowPartIDValue_Case472_R69016(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function'GetWindowPartIDValue_Case472_R69014

    ''' <summary>
    ''' Sets the part ID from the lock type answer, with a final override for assembly 131 with the
    ''' left 3LITE operating panel.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R69016(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcVal As String = String.Empty
        oRule.SetMainProperties(69013, 0, 0, 472, 0, 0)
        ' Any answer other than the two mortise point types replaces rc with "RV__RFPMU"; the two
        ' mortise answers instead go to R89886 below.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) <> "Mortise One Point" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) <> "Mortise Two Point" Then
            rcVal = "RV__RFPMU"
            rc = rcVal
            AddHistoryLogEntryStandardValueRule(69013, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenation, BomHistoryTargets.Part, "RV__RFPMU")
        End If
        oRule.SetMainProperties(89886, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point" Then rc = GetWindowPartIDValue_Case472_R89886(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        oRule.SetMainProperties(79860, 0, 0, 472, 0, 0)
        ' Both parenthesised groups need assembly 131 and the left 3LITE panel answer and differ
        ' only in one-point versus two-point lock, so for that assembly the "RV__RFPMU" value
        ' overwrites whatever R89886 just set. Example: assembly 131, left 3LITE panel, "Mortise
        ' Two Point" gives "RV__RFPMU"; assembly 130 with the same answers keeps the R89886
        ' result.
        If (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.PropertyValue, winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point") OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.PropertyValue, winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point") Then
            rcVal = "RV__RFPMU"
            rc = rcVal
            AddHistoryLogEntryStandardValueRule(79860, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenation, BomHistoryTargets.Part, "RV__RFPMU")
        End If
        Return rc
    End Function'GetWindowPartIDValue_Case472_R69016

    ''' <summary>
    ''' Splits by series: series outside 21 to 24 (here 5 or 4) go to R89888, and series 21 to 24
    ''' (here 21 or 22) go to GetWindowPartIDValue_Case472_R89891.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R89886(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then rc = GetWindowPartIDValue_Case472_R89888(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then rc = GetWindowPartIDValue_Case472_R89891(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        Return rc
    End Function'GetWindowPartIDValue_Case472_R89886

    ''' <summary>
    ''' Replaces rc with a full part ID chosen by lock type, "AV__PUPMU1PT-H2" for one point or
    ''' "AV__PUPMU2PT-H2" for two point; any other answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R89888(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcVal As String = String.Empty
        oRule.SetMainProperties(89883, 0, 0, 472, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point" Then
            rcVal = "AV__PUPMU1PT-H2"
            rc = rcVal
            AddHistoryLogEntryStandardValueRule(89883, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenation, BomHistoryTargets.Part, "AV__PUPMU1PT-H2")
        End If
        oRule.SetMainProperties(89884, 0, 0, 472, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point" Then
            rcVal = "AV__PUPMU2PT-H2"
            rc = rcVal
            AddHistoryLogEntryStandardValueRule(89884, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenation, BomHistoryTargets.Part, "AV__PUPMU2PT-H2")
        End If
        Return rc
    End Function'GetWindowPartIDValue_Case472_R89888

#End Region

End Class 'GeneratedScript_BillOfMaterials
