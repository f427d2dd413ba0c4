' Builds bill-of-materials part ID strings for window case 285 by joining short text segments,
' each picked by the assembly number (130, 131 or 132) and by question answers such as base color,
' lock type and operating panel. Each segment is appended to rc in a fixed order. Each segment is
' then logged with AddHistoryLogEntry…Rule under its rule number, and oRule.SetMainProperties is
' called ahead of most rule blocks. GetWindowPartIDValue_Case285_R73679 hands off to R89817 and
' then R89857 for series 21 and 22. The custom condition AcI631Cmo is computed lazily and cached
' on the shared winProps object, so both main routines reuse one result.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WNP_C285_R73679"

    ''' <summary>
    ''' Returns the part ID for rule 73679. The order of the blocks below is the order of the
    ''' segments in the result. For assemblies 130 to 132, rc is restarted with a prefix. For any
    ''' other assembly, the caller's rc is kept, and only the color code is appended to it, because
    ''' every later segment needs assembly 130, 131 or 132.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R73679(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sCurrentPartID As String = String.Empty 'used in setting the history log entries
        Dim value1 As String = ""
        ' Holds the result of the three-step test for rule 86985. Each step runs only if the one
        ' before it left this False.
        Dim bCondition As Boolean

        ' These prefixes replace rc instead of appending to it, so any incoming value is dropped.
        ' An assembly can match only one of the two tests.
        If (AssemblyID = 131) Then
            sCurrentPartID = "SV__"
            rc = sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73637, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "SV__")
        End If

        If (AssemblyID = 132) OrElse (AssemblyID = 130) Then
            sCurrentPartID = "RV__"
            rc = sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73641, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "RV__")
        End If

        ' Set before each block so that oRule carries this rule's numbers when it is passed to
        ' CSRuleVariableValue below.
        oRule.SetMainProperties(73643, 0, 0, 285, 0, 0)

        ' The If (True) always runs, so the color code is appended for every assembly, including
        ' ones outside 130 to 132.
        If (True) Then
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The Base Color answer is the key into attribute table "450", the same number given
            ' to SetLookupProperties. DirectCast needs the running object to be a VSAPKLibrary, or
            ' it throws InvalidCastException.
            value1 = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.General, "Base Color", "Base Color")) : sCurrentPartID = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(value1, String.Empty, String.Empty, "450")
            rc &= sCurrentPartID
            ' Logged as a lookup-table entry whose last argument is the table description, not the
            ' appended code.
            AddHistoryLogEntryLookupTableRule(73643, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "Slider PVC Base Color Code")
        End If

        oRule.SetMainProperties(86985, 0, 0, 285, 0, 0)

        ' Traced for assembly 131: a non-mortise lock always ends True. For a mortise lock, step
        ' one fails, and step two is True only when AcI631Cmo is False. For a mortise lock with
        ' AcI631Cmo True, only the third step can still add "P", and it does so for "Left
        ' Operating Panel (Exterior View 3LITE)". Every other assembly leaves this False.
        bCondition = (AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Jamb, "Hardware", "Lock Type"))) <> "Mortise One Point") AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Jamb, "Hardware", "Lock Type"))) <> "Mortise Two Point")
        If (bCondition) Then
            ' In a single-line If, both statements after Then run only while the flag is set. This
            ' means CustomCondition is called at most once for this winProps, and every later
            ' check reads the cached CF_AcI631Cmo.
            If (winProps.CFNotSet_AcI631Cmo) Then winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI631Cmo = False
            bCondition = winProps.CF_AcI631Cmo
        End If
        ' Reached for 131 when the lock is mortise, or when the lock is not mortise and the cached
        ' condition was False. In the second case Not CF is True, so "P" is still added.
        If (Not bCondition) AndAlso (AssemblyID = 131) Then
            If (winProps.CFNotSet_AcI631Cmo) Then winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI631Cmo = False
            bCondition = Not winProps.CF_AcI631Cmo
        End If
        If (Not bCondition) Then
            bCondition = (AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) = "Left Operating Panel (Exterior View 3LITE)")
        End If
        If (bCondition) Then
            sCurrentPartID = "P" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(86985, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "P")
        End If

        oRule.SetMainProperties(86987, 0, 0, 285, 0, 0)

        ' Covers the one case that skips "P" for assembly 131: a Mortise One Point lock with
        ' AcI631Cmo True and a panel other than Left 3LITE. With rule 86988, exactly one of "P",
        ' "1" or "2" is added for assembly 131.
        If (AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) <> "Left Operating Panel (Exterior View 3LITE)") AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Jamb, "Hardware", "Lock Type"))) = "Mortise One Point") Then
            If (winProps.CFNotSet_AcI631Cmo) Then winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI631Cmo = False
            If (winProps.CF_AcI631Cmo) Then
                sCurrentPartID = "1" : rc &= sCurrentPartID
                AddHistoryLogEntryStandardValueRule(86987, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "1")
            End If
        End If

        oRule.SetMainProperties(86988, 0, 0, 285, 0, 0)

        ' This is the Mortise Two Point counterpart of rule 86987, and it appends "2".
        If (AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) <> "Left Operating Panel (Exterior View 3LITE)") AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Jamb, "Hardware", "Lock Type"))) = "Mortise Two Point") Then
            If (winProps.CFNotSet_AcI631Cmo) Then winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI631Cmo = False
            If (winProps.CF_AcI631Cmo) Then
                sCurrentPartID = "2" : rc &= sCurrentPartID
                AddHistoryLogEntryStandardValueRule(86988, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "2")
            End If
        End If

        oRule.SetMainProperties(74309, 0, 0, 285, 0, 0)

        '#MSR
        If (AssemblyID = 132) OrElse ((AssemblyID = 130) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) <> "Center Panel Operating Left") AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) <> "Center Panel Operating Right")) Then
            ' Appended for every 132 assembly. For assembly 130 it is appended unless the panel is
            ' "Center Panel Operating Left" or "Center Panel Operating Right".
            sCurrentPartID = "#MSR" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(74309, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "#MSR")
        End If

        'PSS
        If (AssemblyID = 131) Then
            ' Appended for every 131 assembly, with no question checked.
            sCurrentPartID = "PSS" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73656, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "PSS")
        End If

        oRule.SetMainProperties(73660, 0, 0, 285, 0, 0)

        'FX
        If ((AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) = "Left Operating Panel (Exterior View 3LITE)")) OrElse ((AssemblyID = 130) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) = "Center Panel Operating Left")) Then
            ' Appended for 131 with the Left 3LITE panel, or for 130 with "Center Panel Operating
            ' Left".
            sCurrentPartID = "FX" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73660, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "FX")
        End If

        oRule.SetMainProperties(73661, 0, 0, 285, 0, 0)

        'MO
        If ((AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) = "Right Operating Panel (Exterior View 3LITE)")) OrElse ((AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) = "Left & Right Operating Panels")) Then
            ' Appended for 131 with the Right 3LITE panel or "Left & Right Operating Panels".
            ' These are the same panel answers that later add "-H3".
            sCurrentPartID = "MO" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73661, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "MO")
        End If

        ' Placed after MO so that any "-H3" comes right after it. The returned string replaces rc,
        ' because the helper takes rc by value. Example: assembly 131, series 21, Mortise One
        ' Point, AcI631Cmo True and Right 3LITE panel gives SV__, then the color code, then
        ' "1PSSMO-H3".
        If (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) Then
            rc = GetWindowPartIDValue_Case285_R89817(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'F-
        If (AssemblyID = 132) Then
            ' For assembly 132, this can be the first point where AcI631Cmo is evaluated, because
            ' the earlier checks only reach it for 131.
            If (winProps.CFNotSet_AcI631Cmo) Then winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI631Cmo = False
            If (Not winProps.CF_AcI631Cmo) Then
                sCurrentPartID = "F-" : rc &= sCurrentPartID
                AddHistoryLogEntryStandardValueRule(73663, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "F-")
            End If
        End If
        'M-
        If (AssemblyID = 130) Then
            ' For assembly 130, the string ends with "M-" and then "L". For 132, it ends with an
            ' optional "F-" and then "R". For example, 130 with "Center Panel Operating Left"
            ' gives RV__, then the color code, then "FXM-L".
            sCurrentPartID = "M-" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(86768, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "M-")
        End If

        If (AssemblyID = 132) Then
            sCurrentPartID = "R" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73670, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "R")
        End If
        If (AssemblyID = 130) Then
            sCurrentPartID = "L" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73672, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "L")
        End If

        ' The result holds the prefix and every appended segment. sCurrentPartID only held the
        ' last segment for logging.
        Return rc

    End Function

    ''' <summary>
    ''' Goes on to the "-H3" rule only for a Mortise One Point or Mortise Two Point lock. Otherwise
    ''' rc comes back unchanged. SetMainProperties here passes 0 where the other blocks pass 285.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89817(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(89857, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Jamb, "Hardware", "Lock Type"))) = "Mortise One Point" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Jamb, "Hardware", "Lock Type"))) = "Mortise Two Point" Then
            rc = GetWindowPartIDValue_Case285_R89857(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends "-H3" only for assembly 131. For 130 and 132, rc is returned as it came in.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89857(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sCurrentPartID As String = String.Empty 'used in setting the history log entries

        oRule.SetMainProperties(89816, 0, 0, 285, 0, 0)

        ' VB gives AndAlso higher precedence than OrElse, so this reads as two assembly-131 panel
        ' tests joined by OrElse.
        If (AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) = "Right Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Jamb, "Unit Type", "Operating Panel (Exterior View)"))) = "Left & Right Operating Panels") Then
            sCurrentPartID = "-H3" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(89816, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "-H3")
        End If

        Return rc

    End Function

#End Region
#Region "WNP_C285_R73680"

    ''' <summary>
    ''' Returns the part ID for rule 73680. Its prefixes are the reverse of rule 73679: 130 gets
    ''' "SV__", and 131 or 132 get "RV__". It reads no panel answer. It shares the cached AcI631Cmo
    ''' result on winProps with rule 73679.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R73680(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sCurrentPartID As String = String.Empty 'used in setting the history log entries
        Dim value1 As String = ""

        If (AssemblyID = 130) Then
            sCurrentPartID = "SV__"
            rc = sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73678, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "SV__")
        End If

        If (AssemblyID = 132) OrElse (AssemblyID = 131) Then
            sCurrentPartID = "RV__"
            rc = sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73681, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "RV__")
        End If

        oRule.SetMainProperties(73682, 0, 0, 285, 0, 0)

        If (True) Then
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' This is the same base color lookup in table "450" as rule 73679, and the same
            ' DirectCast to VSAPKLibrary applies.
            value1 = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.General, "Base Color", "Base Color")) : sCurrentPartID = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(value1, String.Empty, String.Empty, "450")
            rc &= sCurrentPartID
            AddHistoryLogEntryLookupTableRule(73682, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "Slider PVC Base Color Code")
        End If

        '#MSR
        If (AssemblyID = 132) Then
            ' Appended for every 132 assembly, right after the color code.
            sCurrentPartID = "#MSR" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73645, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "#MSR")
        End If

        'P
        If (AssemblyID = 130) OrElse AssemblyID = 131 Then
            ' Appended for every 130 and 131 assembly. Unlike rule 73679, here "1" and "2" come
            ' after "P" and do not replace it.
            sCurrentPartID = "P" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73717, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "P")
        End If

        oRule.SetMainProperties(73719, 0, 0, 285, 0, 0)
        ' For 131, adds "1" only with a Mortise One Point lock and AcI631Cmo True. This first use
        ' may trigger the one-time CustomCondition call.
        If (AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Jamb, "Hardware", "Lock Type"))) = "Mortise One Point") Then
            If (winProps.CFNotSet_AcI631Cmo) Then winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI631Cmo = False
            If (winProps.CF_AcI631Cmo) Then
                sCurrentPartID = "1" : rc &= sCurrentPartID
                AddHistoryLogEntryStandardValueRule(73719, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "1")
            End If
        End If
        oRule.SetMainProperties(73721, 0, 0, 285, 0, 0)
        ' The Mortise Two Point counterpart, which appends "2". Only one of "1" and "2" can apply,
        ' because the lock answer has one value.
        If (AssemblyID = 131) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Jamb, "Hardware", "Lock Type"))) = "Mortise Two Point") Then
            If (winProps.CFNotSet_AcI631Cmo) Then winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI631Cmo = False
            If (winProps.CF_AcI631Cmo) Then
                sCurrentPartID = "2" : rc &= sCurrentPartID
                AddHistoryLogEntryStandardValueRule(73721, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "2")
            End If
        End If

        'PSS / PSF
        If (AssemblyID = 130) Then
            ' Assembly 130 gets "PSS" and assembly 131 gets "PSF", so each of these assemblies
            ' gets one of the two.
            sCurrentPartID = "PSS" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73723, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "PSS")
        End If

        If (AssemblyID = 131) Then
            sCurrentPartID = "PSF" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73658, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "PSF")
        End If

        'FX
        If (AssemblyID = 130) Then
            ' Appended for every 130 assembly, and it ends that assembly's string. Example: SV__,
            ' then the color code, then "PPSSFX".
            sCurrentPartID = "FX" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(73725, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "FX")
        End If

        'F-
        If (AssemblyID = 132) Then
            ' For 132, "F-" is added only when the cached condition is False.
            If (winProps.CFNotSet_AcI631Cmo) Then winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI631Cmo = False
            If (Not winProps.CF_AcI631Cmo) Then
                sCurrentPartID = "F-" : rc &= sCurrentPartID
                AddHistoryLogEntryStandardValueRule(73726, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "F-")
            End If
        End If

        'M- and L
        If (AssemblyID = 132) Then
            ' Both segments are added for 132, in this order. Example with AcI631Cmo False: RV__,
            ' then the color code, then "#MSRF-M-L".
            sCurrentPartID = "M-" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(86772, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "M-")

            sCurrentPartID = "L" : rc &= sCurrentPartID
            AddHistoryLogEntryStandardValueRule(87056, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardPartID, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "L")
        End If

        ' For 131 the result is RV__, then the color code, then "P", then an optional "1" or "2",
        ' then "PSF".
        Return rc

    End Function

#End Region

End Class
