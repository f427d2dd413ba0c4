' Builds part ID strings for window case 285 by appending short codes to an incoming string, one
' rule block at a time. Each block tests winProps answers (operating panel, lock type), the
' assembly number, the series number, or a custom condition named "AcI631Cmo". When a block
' passes, it appends its code and writes a history entry holding the rule number, the string so
' far and the code. The custom condition is computed lazily: a CFNotSet flag on winProps is
' checked, the result is stored in CF_AcI631Cmo, and the flag is cleared before the stored value
' is read. Dispatcher methods choose a helper from the operating panel or lock type answer and
' pass the string along. Because rc is passed by value, every caller must take the returned
' string, and the order of the blocks sets the order of the codes.
Imports System.Data.Odbc
Imports System.Math
Imports WeltaRia.BOMFunctions

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " Window Part Value Rules "

#Region " Case R68465 "

    ''' <summary>
    ''' Appends "#WM" or "PWP" depending on the series and the operating panel answer. Series 19
    ''' with "Right Operating Panel (Exterior View)" gives only "PWP". Series 19 Left, series 24
    ''' Left or Right, and any series other than 19 and 24 give only "#WM". Series 24 with any other
    ''' answer leaves rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R68465(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285,
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rcValue As String = String.Empty

        ''QV4 = Left
        ''QV6 = Right

        oRule.SetMainProperties(68463, 0, 0, 285, 0, 0)

        'RULE 1
        If ((Not winProps.iSeriesID = 19 AndAlso Not winProps.iSeriesID = 24) OrElse (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAlias, _
            (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.QuestionAlias, (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.QuestionAlias, (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")) Then
            ' The condition reads as three groups: any series other than 19 and 24 passes
            ' outright, series 19 needs the Left answer, and series 24 accepts Left or Right.
            rcValue = "#WM"
            rc = rc & rcValue
            ' The history entry receives rc after the append, so the log records the whole
            ' accumulated string, not just "#WM".
            Call AddHistoryLogEntryStandardValueRule(68463, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "#WM")
        End If

        'RULE 4
        oRule.SetMainProperties(68764, 0, 0, 285, 0, 0)

        'RULE 138
        If (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAlias, _
            (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") Then
            ' Only series 19 with the Right answer reaches this block, and that combination fails
            ' the first rule, so one call never appends both "#WM" and "PWP".
            rcValue = "PWP"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(68764, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "PWP")

        End If

        ' rc is ByVal, so the reassignments above reach the caller only through this return value.
        Return rc

    End Function
#End Region

#Region " Case R68466 "

    ''' <summary>
    ''' Appends lock codes gated by the lock type answer and the custom condition. "Mortise One
    ''' Point" gives "1WP" when the condition is true and "PWP" when false. "Mortise Two Point"
    ''' gives "2WP" or "PWP". "Lift &amp; Slide Handle" gives "PLP" when true and "PWP" when false.
    ''' Any other lock type gives "PWP" without the condition ever being evaluated.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R68466(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285,
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rcValue As String = String.Empty
        ' bApplyRule is reassigned at the start of every rule, so no result carries over from one
        ' rule to the next.
        Dim bApplyRule As Boolean

        ''QV6 = Hardware
        ''QV1083 = Case 1083

        oRule.SetMainProperties(86362, 0, 0, 285, 0, 0)

        'RULE 139
        bApplyRule = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                     (winProps.QV6_Hardware_LockTypeAnswer), RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point")
        ' The custom condition is read only after the answer test passes, and the CFNotSet flag
        ' stops CustomCondition from running again once CF_AcI631Cmo holds a value.
        If bApplyRule Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                ' Clearing the flag right after storing the result makes later checks reuse the
                ' stored value; without it, CustomCondition would run again on every rule.
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bApplyRule = winProps.CF_AcI631Cmo
        End If
        If bApplyRule Then
            rcValue = "1"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86362, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "1")
        End If

        'RULE 2
        oRule.SetMainProperties(86363, 0, 0, 285, 0, 0)

        'RULE 140
        bApplyRule = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                (winProps.QV6_Hardware_LockTypeAnswer), RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point")
        If bApplyRule Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bApplyRule = winProps.CF_AcI631Cmo
        End If
        If bApplyRule Then
            rcValue = "2"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86363, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "2")
        End If

        'RULE 3
        oRule.SetMainProperties(86364, 0, 0, 285, 0, 0)

        'RULE 141
        bApplyRule = ((Not (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                (winProps.QV6_Hardware_LockTypeAnswer), RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point"))) AndAlso ((Not (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                (winProps.QV6_Hardware_LockTypeAnswer), RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point")))
        ' Inverted gate: when the lock is neither mortise type the rule passes outright. When it
        ' is one of them, "P" is appended only if the condition is false, so "P" never appears
        ' together with "1" or "2".
        If Not bApplyRule Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bApplyRule = Not winProps.CF_AcI631Cmo
        End If
        If bApplyRule Then
            rcValue = "P"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86364, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "P")
        End If

        'RULE 4
        oRule.SetMainProperties(86360, 0, 0, 285, 0, 0)

        'RULE 142
        bApplyRule = ((Not (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                    (winProps.QV6_Hardware_LockTypeAnswer), RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle")))
        ' Same inversion as the rule above: any lock other than "Lift & Slide Handle" gets "WP",
        ' and a lift and slide lock gets "WP" only when the condition is false. This keeps "WP"
        ' and "LP" from both being appended.
        If Not bApplyRule Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bApplyRule = Not winProps.CF_AcI631Cmo
        End If
        If bApplyRule Then
            rcValue = "WP"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86360, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "WP")
        End If

        'RULE 5
        oRule.SetMainProperties(86365, 0, 0, 285, 0, 0)

        'RULE 143
        bApplyRule = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                (winProps.QV6_Hardware_LockTypeAnswer), RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle")
        ' "LP" needs both the lift and slide answer and a true condition, the exact complement of
        ' the lift and slide case of the previous rule.
        If bApplyRule Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bApplyRule = winProps.CF_AcI631Cmo
        End If
        If bApplyRule Then
            rcValue = "LP"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86365, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "LP")
        End If

        Return rc

    End Function
#End Region

#Region " Case R89823 "

    ''' <summary>
    ''' Calls the -H3 helper only for the two mortise lock types; any other lock type returns rc
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89823(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
           ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285,
           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ''QV6 = Hardware
        ''QV1152 = Hinge Side
        ''QV1134 = Head Rail
        ''QV4 = Left Exterior View
        ''QV6 = Right Exterior View
        ''QV1083 = Case 1083

        'RULE ?
        oRule.SetMainProperties(89850, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, (winProps.QV6_Hardware_LockTypeAnswer), RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                                (winProps.QV6_Hardware_LockTypeAnswer), RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" Then
            ' The helper's result replaces rc, so anything it appends follows the codes already in
            ' the string.
            rc = GetWindowPartIDValue_Case285_R89850(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "-H3" only for assembly 131 with the custom condition true; for other assemblies the
    ''' condition is never computed here. The history entry uses rule number 89822, not the 89850
    ''' the caller set on oRule.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89850(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
           ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285,
           ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcValue As String = String.Empty

        ''QV6 = Hardware
        ''QV1152 = Hinge Side
        ''QV1134 = Head Rail
        ''QV4 = Left Exterior View
        ''QV6 = Right Exterior View
        ''QV1083 = Case 1083

        'RULE 0
        Dim bApplyRule As Boolean = (AssemblyID = 131)
        If bApplyRule Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bApplyRule = winProps.CF_AcI631Cmo
        End If
        If bApplyRule Then
            rcValue = "-H3"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(89822, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "-H3")

        End If
        Return rc
    End Function
#End Region

#Region " Case R68507 "

    ''' <summary>
    ''' Dispatches on the operating panel answer. The first test excludes exactly the two center
    ''' panel values matched by the next two, so for a given answer only one of the three helpers
    ''' runs. Each helper receives the string built so far, and its result replaces rc.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R68497(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
           ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285,
           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ''QV4 = Left Exterior View
        ''QV6 = Right Exterior View

        'RULE 0
        oRule.SetMainProperties(68502, 0, 0, 0, 0, 0)
        If ((Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left"))) AndAlso _
                (Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")) Then
            rc = GetWindowPartIDValue_Case285_R68502(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'RULE 50 Add Exterior Glazing Bead (Center Panel Operating LEFT)
        oRule.SetMainProperties(86432, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") Then
            rc = GetWindowPartIDValue_Case285_R86432(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'RULE 51 Add Exterior Glazing Bead (Center Panel Operating RIGHT)
        oRule.SetMainProperties(86433, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
            rc = GetWindowPartIDValue_Case285_R86433(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Routes to one of three helpers by the operating panel answer: "Left &amp; Right Operating
    ''' Panels", or the left or right 3LITE answer. Any other answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R68502(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285,
            ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ''QV12 = Case 
        ''QV6 = Hardware
        ''QV1083 = Case 1083
        ''QV4 = Left Exterior View

        'RULE 1
        oRule.SetMainProperties(68507, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" Then
            ' The three tested values are distinct, so at most one helper here extends rc for a
            ' given answer.
            rc = GetWindowPartIDValue_Case285_R68507(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'RULE 2
        oRule.SetMainProperties(68509, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" Then
            rc = GetWindowPartIDValue_Case285_R68509(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'RULE 4
        oRule.SetMainProperties(68508, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" Then
            rc = GetWindowPartIDValue_Case285_R68508(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Builds the longest code sequence in a fixed order: P, 1, 2, WP, LP, #WM, S or H, M or F, the
    ''' GETCURRENTAINST804 value, R, the spacer helper's -H3, then -L/S. Example: assembly 131,
    ''' series 19, "Mortise One Point", condition true gives "1", "WP", "H", "M", the custom value,
    ''' then "R". Example: assembly 130, series 23, "Lift &amp; Slide Handle", condition false gives
    ''' "#WM", "S", "F", the custom value, "R", then "-L/S".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R68507(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285,
            ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcValue As String = String.Empty

        ''QV6 = Hardware
        ''QV1083 = Case 1083
        ''QV1152 = Hinge Jamb
        ''QV4 = Operating Panel (Exterior View)

        'RULE 0
        oRule.SetMainProperties(86499, 0, 0, 285, 0, 0)
        ' Assembly 131 with a non-mortise lock, or assembly 132 in series 19, gets "P"; assemblies
        ' other than 131 and 132 never do.
        If (AssemblyID = 131 AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point")) OrElse (AssemblyID = 132 AndAlso winProps.iSeriesID = 19) Then
            rcValue = "P"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86499, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "P")

        End If

        'RULE 1
        oRule.SetMainProperties(86500, 0, 0, 285, 0, 0)
        ' "1" and "2" are assembly 131 only, and they exclude the assembly 131 branch of "P" above
        ' because that branch requires a non-mortise lock.
        If (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point") Then
            rcValue = "1"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86500, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "1")

        End If

        'RULE 2
        oRule.SetMainProperties(86501, 0, 0, 285, 0, 0)
        If (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point") Then
            rcValue = "2"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86501, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "2")

        End If

        'RULE 3
        oRule.SetMainProperties(86502, 0, 0, 285, 0, 0)
        ' "WP" and "LP" split assembly 131 on the lift and slide answer; assembly 132 in series 19
        ' also gets "WP", matching its "P" above.
        If (AssemblyID = 131 AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle")) OrElse (AssemblyID = 132 AndAlso winProps.iSeriesID = 19) Then
            rcValue = "WP"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86502, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "WP")

        End If

        'RULE 9
        oRule.SetMainProperties(86508, 0, 0, 285, 0, 0)
        If (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then
            rcValue = "LP"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86508, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "LP")

        End If

        ' Series 24 already satisfies the second clause, so this test reduces to assembly 130, or
        ' assembly 132 in any series but 19.
        If (AssemblyID = 130 OrElse (AssemblyID = 132 AndAlso Not winProps.iSeriesID = 19) OrElse (AssemblyID = 132 AndAlso winProps.iSeriesID = 24)) Then
            rcValue = "#WM"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86503, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "#WM")

        End If

        'RULE 6
        If (Not winProps.iSeriesID = 19) AndAlso (Not winProps.iSeriesID = 24) Then
            ' "S" and "H" split on series (19 or 24 against all others), so exactly one of them is
            ' appended on every call.
            rcValue = "S"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86504, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "S")

        End If

        'RULE 34
        If (winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24) Then
            rcValue = "H"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86505, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "H")

        End If

        'RULE 5
        If winProps.CFNotSet_AcI631Cmo Then
            ' Unlike the gated rules elsewhere, this check is unconditional, so the custom
            ' condition is known from here on. The second check below finds the flag cleared and
            ' reuses the stored value, so exactly one of "M" and "F" is appended.
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        If winProps.CF_AcI631Cmo Then
            rcValue = "M"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(68506, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "M")

        End If
        If winProps.CFNotSet_AcI631Cmo Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        If Not winProps.CF_AcI631Cmo Then
            rcValue = "F"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(68505, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "F")

        End If

        'RULE 21 For CM, CRN and FD
        If (1 = 1) Then
            ' The constant-true test always appends whatever CustomBOMValue returns for
            ' GETCURRENTAINST804. It is logged through the custom function history entry rather
            ' than the standard value one.
            rcValue = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc = rc & rcValue
            Call AddHistoryLogEntryCustomFunctionRule(68513, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "GETCURRENTAINST804")

        End If

        'COMMON Rules

        'RULE 0
        oRule.SetMainProperties(86507, 0, 0, 285, 0, 0)
        ' "R" is appended for assemblies 130 and 132 every time, and for 131 only with the lift
        ' and slide lock or in series 19 or 24.
        If (AssemblyID = 130 OrElse AssemblyID = 132 OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle") OrElse (AssemblyID = 131 AndAlso winProps.iSeriesID = 19) OrElse (AssemblyID = 131 AndAlso winProps.iSeriesID = 24)) Then
            rcValue = "R"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86507, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "R")

        End If

        ''Rule 17 for Case 1134
        ''Add Spacer Assembly

        If (winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24) Then
            ' Only series 23 and 24 reach the spacer helper. Its "-H3" needs assembly 131, while
            ' "-L/S" below needs assembly 130, so one call never appends both.
            rc = GetWindowPartIDValue_Case285_R89825(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        'RULE 1 Add Notches in Parting Rail (Closed Lift & Slide)
        oRule.SetMainProperties(86531, 0, 0, 285, 0, 0)
        ' "-L/S" requires assembly 130 together with the lift and slide lock.
        If (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then
            rcValue = "-L/S"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(86531, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "-L/S")

        End If

        Return rc

    End Function

#End Region

#Region " Case R89825 "
    ''QV6 = Hardware
    ''QV1152 = Hinge Side
    ''QV1134 = Head Rail
    ''QV4 = Left Exterior View
    ''QV6 = Right Exterior View
    ''QV1083 = Case 1083

    Private Function GetWindowPartIDValue_Case285_R89825(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
                ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285,
                ByVal oAttributes As BOMLookupRoutineAttributes) As String


        'RULE ?
        oRule.SetMainProperties(89851, 0, 0, 0, 0, 0)
        ' Same gate as the R89823 dispatcher: only the two mortise lock types reach the -H3
        ' helper, and any other answer leaves rc unchanged.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, (winProps.QV6_Hardware_LockTypeAnswer), RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAlias, _
                              (winProps.QV6_Hardware_LockTypeAnswer), RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" Then
            rc = GetWindowPartIDValue_Case285_R89851(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same logic as R89850: assembly 131 with the custom condition true appends "-H3", and the
    ''' condition is computed only for that assembly. The history entry uses rule number 89824
    ''' instead.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89851(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcValue As String = String.Empty
        ''QV6 = Hardware
        ''QV1152 = Hinge Side
        ''QV1134 = Head Rail
        ''QV4 = Left Exterior View
        ''QV6 = Right Exterior View
        ''QV1083 = Case 1083

        'RULE 0
        Dim bApplyRule As Boolean = (AssemblyID = 131)
        If bApplyRule Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bApplyRule = winProps.CF_AcI631Cmo
        End If
        If bApplyRule Then
            rcValue = "-H3"
            rc = rc & rcValue
            Call AddHistoryLogEntryStandardValueRule(89824, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Builder, BomHistoryTargets.Part, "-H3")

        End If
        Return rc
    End Function

#End Region
#End Region


End Class
