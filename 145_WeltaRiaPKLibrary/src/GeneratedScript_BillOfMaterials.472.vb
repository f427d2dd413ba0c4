' Builds window part-ID strings for case 286 by appending short suffix codes to an accumulated
' string rc. The codes are chosen from the lock-type and operating-panel question answers, the
' series ID, the assembly ID and one custom condition. Every function takes rc by value, appends
' zero or more suffixes and returns the new string, so each caller must reassign rc from the
' result. Dispatch functions only test an answer and pass rc on to a deeper rule function.
' Appending rules set oRule.SetMainProperties to their rule number before reading answers, and
' each append is followed by a history entry carrying a rule number, the updated rc and the
' suffix. The custom condition AcI631Cmo is evaluated only while winProps.CFNotSet_AcI631Cmo is
' True; that flag is then cleared, so later checks reuse CF_AcI631Cmo.
Imports ZALDETIA.Interface.DataAccessInterface.ClassLibrary
Imports ZALDETIA.Interface.DataAccessInterface
Imports ZALDETIA.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " GeneratedScript populate methods for Case 286 Rule 68443 "
    ''' <summary>
    ''' Appends one of "1", "2" or "P" and then one of "WP" or "LP", chosen by the lock-type answer
    ''' and the AcI631Cmo condition. Example: "Mortise One Point" with the condition True appends
    ''' "1" then "WP". "Lift &amp; Slide Handle" with it True gives "P" then "LP", and with it False
    ''' gives "P" then "WP".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68443(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' sReturn holds only the latest suffix; rc carries the accumulated result.
        Dim sReturn As String = String.Empty
        Dim bCondition As Boolean

        ' Each block first sets oRule to its own rule number, 86133 here, which is also the number
        ' logged below, and then reads the answer through CSRuleVariableValue with that oRule. The
        ' 286 in the fourth position matches the case number.
        oRule.SetMainProperties(86133, 0, 0, 286, 0, 0)
        ' The custom condition is consulted only when the lock type matches, so for other lock
        ' types CustomCondition is not called in this block.
        bCondition = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point")
        If bCondition Then
            ' Lazy cache: CustomCondition runs only while the not-set flag is True, and clearing
            ' the flag makes the later checks in this class reuse CF_AcI631Cmo for the same
            ' winProps.
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If bCondition Then
            sReturn = "1"
            ' rc is a ByVal copy, so the append reaches the caller only through the Return at the
            ' end. The history entry receives rc after the append, together with the suffix alone.
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86133, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "1")
        End If
        oRule.SetMainProperties(86134, 0, 0, 286, 0, 0)
        bCondition = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point")
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If bCondition Then
            sReturn = "2"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86134, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "2")
        End If
        oRule.SetMainProperties(86135, 0, 0, 286, 0, 0)
        ' The test is inverted: bCondition starts True when the lock is neither mortise type, and
        ' only for a mortise lock is it replaced by Not CF_AcI631Cmo. So "P" is appended exactly
        ' when "1" and "2" were not. For example, Mortise Two Point with the condition False
        ' appends "P", and with it True appends "2" and no "P".
        bCondition = (Not (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point")) AndAlso _
        (Not (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point"))
        If Not bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = Not winProps.CF_AcI631Cmo
        End If
        If bCondition Then
            sReturn = "P"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86135, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "P")
        End If
        oRule.SetMainProperties(86357, 0, 0, 286, 0, 0)
        ' Same inverted pattern for the handle pair: "WP" is appended unless the lock is Lift &
        ' Slide Handle with the condition True, which is exactly the case where rule 86358 appends
        ' "LP".
        bCondition = Not (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Lift & Slide Handle")
        If Not bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = Not winProps.CF_AcI631Cmo
        End If
        If bCondition Then
            sReturn = "WP"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86357, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "WP")
        End If
        oRule.SetMainProperties(86358, 0, 0, 286, 0, 0)
        bCondition = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Lift & Slide Handle")
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If bCondition Then
            sReturn = "LP"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86358, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "LP")
        End If

        ' Given the same answer on each lookup, rc comes back with two suffixes added, because
        ' each pair of rules above is complementary.
        Return rc

    End Function

#End Region
#Region " GeneratedScript populate methods for Case 286 Rule 68444 "
    ''' <summary>
    ''' Appends "#WM" or "PWP" from the series ID and the operating-panel answer. AndAlso binds
    ''' tighter than OrElse in VB, so each AndAlso pair below is one alternative.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68444(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sReturn As String = String.Empty

        oRule.SetMainProperties(68437, 0, 0, 286, 0, 0)
        ' Reads as: a series other than 19 and 24, or series 19 with the right panel, or series 24
        ' with the right or left panel. Example: series 24 with the left panel appends "#WM".
        ' Series 19 with the left panel fails here and gets "PWP" from the next rule instead.
        ' Series 19 or 24 with any other panel answer gets neither suffix.
        If (winProps.iSeriesID <> 19) AndAlso _
        (winProps.iSeriesID <> 24) OrElse _
        (winProps.iSeriesID = 19) AndAlso _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse _
        (winProps.iSeriesID = 24) AndAlso _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse _
        (winProps.iSeriesID = 24) AndAlso _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") Then
            sReturn = "#WM"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(68437, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "#WM")
        End If
        oRule.SetMainProperties(68763, 0, 0, 286, 0, 0)
        If (winProps.iSeriesID = 19) AndAlso _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") Then
            sReturn = "PWP"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(68763, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "PWP")
        End If

        Return rc

    End Function

#End Region
#Region " GeneratedScript populate methods for Case 286 Rule 89862 "
    ''' <summary>
    ''' Dispatches to rule 89863 only for the two mortise lock types. oRule is set to 89863 with
    ''' zeros in the other positions, and R89863 reads no question answers, so it does not set oRule
    ''' again.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89862(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        oRule.SetMainProperties(89863, 0, 0, 0, 0, 0)
        If (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point") OrElse _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point") Then
            rc = GetWindowPartIDValue_Case286_R89863(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

#End Region
#Region " GeneratedScript populate methods for Case 286 Rule 89863 "
    ''' <summary>
    ''' Appends "-H3" only for assembly 130 when the cached AcI631Cmo condition is True. The history
    ''' entry uses rule number 89861 rather than the 89863 passed to SetMainProperties by the
    ''' caller.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89863(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn As String = String.Empty
        Dim bCondition As Boolean

        ' The assembly test comes first, so CustomCondition is not evaluated for other assemblies.
        bCondition = (AssemblyID = 130)
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If bCondition Then
            sReturn = "-H3"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(89861, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "-H3")
        End If

        Return rc

    End Function

#End Region
#Region " GeneratedScript populate methods for Case 286 Rule 68440 "
    ''' <summary>
    ''' Routes to one of three deeper rules by the operating-panel answer. Any answer other than the
    ''' two center-panel values goes to R68478, "Center Panel Operating Left" goes to R86407 and
    ''' "Center Panel Operating Right" goes to R86409. The three tests split the answer into
    ''' disjoint cases.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68440(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Dispatch rules pass zero in the fourth SetMainProperties position, unlike the appending
        ' rules, which pass 286.
        oRule.SetMainProperties(68478, 0, 0, 0, 0, 0)
        If (Not (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")) AndAlso _
        (Not (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")) Then
            ' rc must be reassigned from each call because the callee receives it by value.
            rc = GetWindowPartIDValue_Case286_R68478(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(86407, 0, 0, 0, 0, 0)
        If (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") Then
            rc = GetWindowPartIDValue_Case286_R86407(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(86409, 0, 0, 0, 0, 0)
        If (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
            rc = GetWindowPartIDValue_Case286_R86409(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

#End Region
#Region " GeneratedScript populate methods for Case 286 Rule 68478 "
    ''' <summary>
    ''' Chooses among three panel layouts: both operating panels go to R68484, and the left and
    ''' right 3LITE answers go to R68488 and R68487. Any other answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68478(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        oRule.SetMainProperties(68484, 0, 0, 0, 0, 0)
        If (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") Then
            rc = GetWindowPartIDValue_Case286_R68484(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(68488, 0, 0, 0, 0, 0)
        If (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") Then
            rc = GetWindowPartIDValue_Case286_R68488(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(68487, 0, 0, 0, 0, 0)
        If (Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") Then
            rc = GetWindowPartIDValue_Case286_R68487(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

#End Region
#Region " GeneratedScript populate methods for Case 286 Rule 68484 "
    ''' <summary>
    ''' Builds the suffix for the left-and-right panel layout in a fixed order: a lock code (P, 1 or
    ''' 2), a handle code (WP or LP), "#WM", S or H by series, M or F by the custom condition, the
    ''' GETCURRENTAINST804 custom value, "L", the "-H3" check through R89868 and finally "-L/S". The
    ''' order of the blocks is the order of the characters in rc, so moving a block changes the part
    ''' ID.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68484(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn As String = String.Empty
        Dim bCondition As Boolean

        oRule.SetMainProperties(86465, 0, 0, 286, 0, 0)
        ' For assembly 130 exactly one of "P", "1" or "2" is appended, chosen by lock type, with
        ' no custom condition involved, unlike R68443. For assembly 132 only series 19 gives "P",
        ' and assembly 131 gets none of the three.
        If (AssemblyID = 130) AndAlso _
        (Not (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point")) AndAlso _
        (Not (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point")) OrElse _
        (AssemblyID = 132) AndAlso _
        (winProps.iSeriesID = 19) Then
            sReturn = "P"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86465, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "P")
        End If
        oRule.SetMainProperties(86466, 0, 0, 286, 0, 0)
        If (AssemblyID = 130) AndAlso _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point") Then
            sReturn = "1"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86466, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "1")
        End If
        oRule.SetMainProperties(86467, 0, 0, 286, 0, 0)
        If (AssemblyID = 130) AndAlso _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point") Then
            sReturn = "2"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86467, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "2")
        End If
        oRule.SetMainProperties(86468, 0, 0, 286, 0, 0)
        ' "WP" covers assembly 130 unless the lock is Lift & Slide Handle, where rule 86469
        ' appends "LP" instead. It also covers assembly 132 on series 19.
        If (AssemblyID = 130) AndAlso _
        (Not (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Lift & Slide Handle")) OrElse _
        (AssemblyID = 132) AndAlso _
        (winProps.iSeriesID = 19) Then
            sReturn = "WP"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86468, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "WP")
        End If
        oRule.SetMainProperties(86469, 0, 0, 286, 0, 0)
        If (AssemblyID = 130) AndAlso _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then
            sReturn = "LP"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86469, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "LP")
        End If
        ' Reads as assembly 131, or assembly 132 on every series except 19. No SetMainProperties
        ' call precedes this block because it reads no question answer, and 86478 is passed only
        ' to the history entry.
        If (AssemblyID = 131) OrElse _
        (AssemblyID = 132) AndAlso _
        (winProps.iSeriesID <> 19) OrElse _
        (AssemblyID = 132) AndAlso _
        (winProps.iSeriesID = 24) Then
            sReturn = "#WM"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86478, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "#WM")
        End If
        ' S and H are complementary: "S" for any series other than 19 and 24, and "H" for those
        ' two.
        If (winProps.iSeriesID <> 19) AndAlso _
        (winProps.iSeriesID <> 24) Then
            sReturn = "S"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86491, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "S")
        End If
        If (winProps.iSeriesID = 19) OrElse _
        (winProps.iSeriesID = 24) Then
            sReturn = "H"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86492, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "H")
        End If
        ' This is the first use of the lazy cache in this function. The identical check in the
        ' next block finds the flag already cleared and just rereads CF_AcI631Cmo, so exactly one
        ' of "M" or "F" is appended.
        If winProps.CFNotSet_AcI631Cmo Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        bCondition = winProps.CF_AcI631Cmo
        If bCondition Then
            sReturn = "M"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(68483, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "M")
        End If
        If winProps.CFNotSet_AcI631Cmo Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        bCondition = Not winProps.CF_AcI631Cmo
        If bCondition Then
            sReturn = "F"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(68482, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "F")
        End If
        ' Always runs: CustomBOMValue supplies a computed piece of the part ID, and the history
        ' entry records the function name instead of the returned text.
        If (True) Then
            sReturn = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc = rc & sReturn
            AddHistoryLogEntryCustomFunctionRule(86481, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "GETCURRENTAINST804")
        End If
        oRule.SetMainProperties(86483, 0, 0, 286, 0, 0)
        ' Assemblies 131 and 132 always get "L", and OrElse short-circuits, so the lock answer is
        ' read only for assembly 130. Assembly 130 gets "L" only with the Lift & Slide Handle lock
        ' or on series 19 or 24.
        If (AssemblyID = 132 OrElse AssemblyID = 131) OrElse _
        (AssemblyID = 130) AndAlso _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Lift & Slide Handle") OrElse _
        (AssemblyID = 130) AndAlso _
        (winProps.iSeriesID = 19) OrElse _
        (AssemblyID = 130) AndAlso _
        (winProps.iSeriesID = 24) Then
            sReturn = "L"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86483, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "L")
        End If
        ' Series 23 and 24 go through R89868, which can add "-H3" for a mortise lock on assembly
        ' 130.
        If (winProps.iSeriesID = 23) OrElse _
        (winProps.iSeriesID = 24) Then
            rc = GetWindowPartIDValue_Case286_R89868(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(86532, 0, 0, 286, 0, 0)
        ' "-L/S" is the last suffix, appended only for assembly 131 with the Lift & Slide Handle
        ' lock.
        If (AssemblyID = 131) AndAlso _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then
            sReturn = "-L/S"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(86532, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "-L/S")
        End If

        ' Example: assembly 130 on series 19, with Mortise One Point and the condition True,
        ' appends "1", "WP", "H", "M", the custom value and "L". Series 19 skips R89868, and
        ' assembly 130 gets neither "#WM" nor "-L/S".
        Return rc

    End Function

#End Region
#Region " GeneratedScript populate methods for Case 286 Rule 89868 "
    ''' <summary>
    ''' Mirrors R89862: for either mortise lock type it passes rc to R89869; otherwise rc comes back
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89868(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        oRule.SetMainProperties(89869, 0, 0, 0, 0, 0)
        If (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point") OrElse _
        (Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point") Then
            rc = GetWindowPartIDValue_Case286_R89869(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

#End Region
#Region " GeneratedScript populate methods for Case 286 Rule 89869 "
    ''' <summary>
    ''' Same test as R89863: assembly 130 with AcI631Cmo True gives "-H3", but here the entry is
    ''' logged under rule 89867.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89869(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn As String = String.Empty
        Dim bCondition As Boolean
        ' The assembly check comes before the cached condition, so CustomCondition is skipped for
        ' other assemblies.
        bCondition = (AssemblyID = 130)
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If bCondition Then
            sReturn = "-H3"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(89867, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartAppended, BomHistoryTargets.PartID, "-H3")
        End If
        Return rc
    End Function

#End Region

End Class
