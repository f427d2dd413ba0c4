Option Strict Off
Option Explicit On

Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports PKLibrary40
Imports PKLibrary3
Imports PKLibrary1

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Routine 6"

    ' Parse rule for variable QV4_UnitType_OperatingPanelExteriorViewAnswer
    ' "Unit Type","Operating Panel (Exterior View)"
    '"Is Left Operating Panel (Exterior View)"
    '------------------------------------------------------------------------------------------------------------
    ' Question Code: QV4_UnitType_OperatingPanelExteriorViewAnswer
    ' Section       : Unit Type
    ' Question      : Operating Panel (Exterior View)
    ' Type          : System.String
    ' Section Code  : UnitType
    ' BUI Version   :
    '------------------------------------------------------------------------------------------------------------

    Private Function GetWindowPartIDValue_Case285_R73674(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Appends the Routine 6 suffixes to rc in rule order, so the order of the blocks below
        ' is the order of the codes in the part ID. rc is passed ByVal, so a caller keeps the
        ' suffixes only by assigning the return value, as the nested call below does.
        ' Value_Case285_R73674 holds only the last suffix appended and is used just for the
        ' history log.
        Dim Value_Case285_R73674 As String = String.Empty
        Dim CFResult As Boolean = False

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (62390) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(62390, 0, 0, 285, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Left Operating Panel (Exterior View)"))

        If CFResult Then
            ' The custom condition is evaluated at most once per winProps. Once the NotSet
            ' flag is cleared, every later check in any routine of this class reuses the
            ' stored result, whatever oAttributes it was given. It is evaluated only after a
            ' panel side has matched, so for any other panel answer CustomCondition is never
            ' called here.
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                ' The flag is cleared only after the result is stored, so a later check never
                ' reads CF_AcI631Cmo before it has been set.
                winProps.CFNotSet_AcI631Cmo = False
            End If
            ' A left panel qualifies only when the custom condition is false. This is the
            ' mirror of the right-panel test below.
            CFResult = Not winProps.CF_AcI631Cmo
        End If

        ' This also runs when the panel is left but the custom condition holds. In that case
        ' the right-panel compare fails and no PSS is added. The net rule is PSS when the
        ' panel is left and the condition is false, or right and the condition is true.
        If Not CFResult Then
            'Check CF1
            CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
                = "Right Operating Panel (Exterior View)"))

            If CFResult Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                CFResult = winProps.CF_AcI631Cmo
            End If
        End If

        If CFResult Then
            ' Worked example: right panel, condition true, iSeriesID 21 and lock "Mortise One
            ' Point" gives rc & "PSS" & "MO" & "-H3". Left panel with the condition false
            ' gives rc & "PSS" & "FX". Right with the condition false, or left with it true,
            ' adds nothing.
            Value_Case285_R73674 = "PSS" : rc &= Value_Case285_R73674
            ' The log receives rc after the append, that is the part ID built so far, together
            ' with the single suffix just added. The rule ID passed here is the one set on
            ' oRule for this group.
            AddHistoryLogEntryStandardValueRule(62390, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R73674)
        End If

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (62391) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(62391, 0, 0, 285, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Right Operating Panel (Exterior View)"))

        If CFResult Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            ' This is the same test as the right-panel half of the PSS rule, so MO is added
            ' exactly when a right-panel PSS was.
            CFResult = winProps.CF_AcI631Cmo
        End If

        If CFResult Then
            Value_Case285_R73674 = "MO" : rc &= Value_Case285_R73674
            AddHistoryLogEntryStandardValueRule(62391, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R73674)
        End If

        'Check for ISeriesID of 21
        If winProps.iSeriesID = 21 Then
            'Parse secondary rule classifications
            rc = GetWindowPartIDValue_Case285_R89815(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (62392) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(62392, 0, 0, 285, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Left Operating Panel (Exterior View)"))

        ' The SetMainProperties call above is needed after the nested call, because oRule is
        ' shared with the lock-type routines and they set their own rule IDs on it.
        If CFResult Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            ' This is the same test as the left-panel half of the PSS rule, so FX is added
            ' exactly when PSS came from the left branch. -H3 needs a right panel, so FX never
            ' follows it.
            CFResult = Not winProps.CF_AcI631Cmo
        End If

        If CFResult Then
            Value_Case285_R73674 = "FX" : rc &= Value_Case285_R73674
            AddHistoryLogEntryStandardValueRule(62392, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R73674)
        End If

        Return rc
    End Function

    ' Parse rule for variable QV6_Hardware_LockTypeAnswer
    ' "Hardware","Lock Type"
    '------------------------------------------------------------------------------------------------------------
    ' Question Code: QV6_Hardware_LockTypeAnswer
    ' Section       : Hardware
    ' Question      : Lock Type
    ' Type          : System.String
    ' Section Code  : Hardware
    ' BUI Version   :
    '------------------------------------------------------------------------------------------------------------

    Private Function GetWindowPartIDValue_Case285_R89815(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Adds no suffix itself and only gates on the lock type. Any lock answer other than
        ' the two mortise types leaves rc unchanged. The panel side and the custom condition
        ' are checked in the routine it calls.
        Dim CFResult As Boolean = False

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (89848) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(89848, 0, 0, 0, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.BUI, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) _
            = "Mortise One Point"))

        ' CF1 is read only when CF0 failed, so the lock answer is compared at most twice.
        If Not CFResult Then
            'Check CF1
            CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.BUI, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) _
                = "Mortise Two Point"))
        End If

        If CFResult Then
            'Parse secondary rule classifications
            rc = GetWindowPartIDValue_Case285_R89848(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends -H3 only for a right panel with the custom condition true. It is reached only
    ''' through the series 21 mortise path of Routine 6, so -H3 lands after MO.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89848(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Value_Case285_R89848 As String = String.Empty
        Dim CFResult As Boolean = False

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (89814) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(89814, 0, 0, 285, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Right Operating Panel (Exterior View)"))

        If CFResult Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            CFResult = winProps.CF_AcI631Cmo
        End If

        If CFResult Then
            Value_Case285_R89848 = "-H3" : rc &= Value_Case285_R89848
            AddHistoryLogEntryStandardValueRule(89814, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R89848)
        End If

        Return rc
    End Function

#End Region

#Region "Routine 5"

    ' Parse rule for variable QV4_UnitType_OperatingPanelExteriorViewAnswer
    ' "Unit Type","Operating Panel (Exterior View)"
    '------------------------------------------------------------------------------------------------------------
    ' Question Code: QV4_UnitType_OperatingPanelExteriorViewAnswer
    ' Section       : Unit Type
    ' Question      : Operating Panel (Exterior View)
    ' Type          : System.String
    ' Section Code  : UnitType
    ' BUI Version   :
    '------------------------------------------------------------------------------------------------------------

    Private Function GetWindowPartIDValue_Case285_R73676(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Same pattern as Routine 6 without FX. It adds an assembly-specific PSF and opens the
        ' lock-type branch to series 21 and 22. Example: right panel, condition true,
        ' iSeriesID 22 and "Mortise Two Point" gives rc & "PSS" & "MO" & "-H3". Assembly 131
        ' with a left panel gives rc & "PSF".
        Dim Value_Case285_R73676 As String = String.Empty
        Dim CFResult As Boolean = False

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (73675) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(73675, 0, 0, 285, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Right Operating Panel (Exterior View)"))

        If CFResult Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            ' Here PSS needs a right panel and the condition true. There is no left-panel
            ' branch, unlike Routine 6.
            CFResult = winProps.CF_AcI631Cmo
        End If

        If CFResult Then
            Value_Case285_R73676 = "PSS" : rc &= Value_Case285_R73676
            AddHistoryLogEntryStandardValueRule(73675, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R73676)
        End If

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (68160) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(68160, 0, 0, 285, 0, 0)

        'Check CF0
        CFResult = (AssemblyID = 131) _
            AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Left Operating Panel (Exterior View)"))

        ' AndAlso means the panel answer is not read unless AssemblyID is 131. The custom
        ' condition plays no part, so PSF is added for a left panel in assembly 131 whether
        ' the condition is true or false.
        If CFResult Then
            Value_Case285_R73676 = "PSF" : rc &= Value_Case285_R73676
            AddHistoryLogEntryStandardValueRule(68160, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R73676)
        End If

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (73677) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(73677, 0, 0, 285, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Right Operating Panel (Exterior View)"))

        If CFResult Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            ' This is the same test as the PSS group above, so MO is added exactly when PSS
            ' from rule 73675 was.
            CFResult = winProps.CF_AcI631Cmo
        End If

        If CFResult Then
            Value_Case285_R73676 = "MO" : rc &= Value_Case285_R73676
            AddHistoryLogEntryStandardValueRule(73677, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R73676)
        End If

        'Check for ISeriesID of 21
        If winProps.iSeriesID = 21 _
            OrElse winProps.iSeriesID = 22 Then
            'Parse secondary rule classifications
            rc = GetWindowPartIDValue_Case285_R89813(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ' Parse rule for variable QV6_Hardware_LockTypeAnswer
    ' "Hardware","Lock Type"
    '------------------------------------------------------------------------------------------------------------
    ' Question Code: QV6_Hardware_LockTypeAnswer
    ' Section       : Hardware
    ' Question      : Lock Type
    ' Type          : System.String
    ' Section Code  : Hardware
    ' BUI Version   :
    '------------------------------------------------------------------------------------------------------------

    Private Function GetWindowPartIDValue_Case285_R89813(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Mirrors the Routine 6 lock-type gate with its own rule IDs 89849 and 89812. Only
        ' "Mortise One Point" and "Mortise Two Point" pass.
        Dim CFResult As Boolean = False

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (89849) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(89849, 0, 0, 0, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.BUI, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) _
            = "Mortise One Point"))

        If Not CFResult Then
            'Check CF1
            CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.BUI, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) _
                = "Mortise Two Point"))
        End If

        If CFResult Then
            'Parse secondary rule classifications
            rc = GetWindowPartIDValue_Case285_R89849(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends -H3 for a right panel with the custom condition true. The condition comes from
    ''' the cache on winProps if an earlier check already set it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89849(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Value_Case285_R89849 As String = String.Empty
        Dim CFResult As Boolean = False

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (89812) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(89812, 0, 0, 285, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Right Operating Panel (Exterior View)"))

        If CFResult Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            CFResult = winProps.CF_AcI631Cmo
        End If

        If CFResult Then
            Value_Case285_R89849 = "-H3" : rc &= Value_Case285_R89849
            AddHistoryLogEntryStandardValueRule(89812, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R89849)
        End If

        Return rc
    End Function

#End Region

#Region "Routine 4"

    ' Parse rule for variable QV7_Hardware_FootlockAnswer
    ' "Hardware","Footlock"
    '------------------------------------------------------------------------------------------------------------
    ' Question Code: QV7_Hardware_FootlockAnswer
    ' Section       : Hardware
    ' Question      : Footlock
    ' Type          : System.String
    ' Section Code  : Hardware
    ' BUI Version   :
    '------------------------------------------------------------------------------------------------------------

    Private Function GetWindowPartIDValue_Case285_R86677(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Both groups compare the same footlock answer, so at most one suffix is added. "None"
        ' adds "-", "Footlock" adds "K", and any other answer, including an empty one, adds
        ' nothing.
        Dim Value_Case285_R86677 As String = String.Empty
        Dim CFResult As Boolean = False

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (86673) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(86673, 0, 0, 285, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_FootlockAnswer", RuleVariableTypes.BUI, winProps.QV7_Hardware_FootlockAnswer, RuleSections.Hardware, "Hardware", "Footlock")) _
            = "None"))

        If CFResult Then
            Value_Case285_R86677 = "-" : rc &= Value_Case285_R86677
            AddHistoryLogEntryStandardValueRule(86673, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R86677)
        End If

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (86674) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(86674, 0, 0, 285, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_FootlockAnswer", RuleVariableTypes.BUI, winProps.QV7_Hardware_FootlockAnswer, RuleSections.Hardware, "Hardware", "Footlock")) _
            = "Footlock"))

        If CFResult Then
            Value_Case285_R86677 = "K" : rc &= Value_Case285_R86677
            AddHistoryLogEntryStandardValueRule(86674, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R86677)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Adds "-" only when AssemblyID is 130 and reads no question answer. It does not call
    ''' SetMainProperties, so oRule keeps whatever was last set on it. The log still receives
    ''' rule ID 86675 directly.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R86676(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim Value_Case285_R86676 As String = String.Empty
        Dim CFResult As Boolean = False

        'Check CF0
        CFResult = (AssemblyID = 130)

        If CFResult Then
            Value_Case285_R86676 = "-" : rc &= Value_Case285_R86676
            AddHistoryLogEntryStandardValueRule(86675, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, Value_Case285_R86676)
        End If

        Return rc
    End Function

#End Region

#Region "Routine 3"

    ' Parse rule for variable QV4_UnitType_OperatingPanelExteriorViewAnswer
    ' "Unit Type","Operating Panel (Exterior View)"
    '"Is Center Panel Operating Right or Left"
    '------------------------------------------------------------------------------------------------------------
    ' Question Code: QV4_UnitType_OperatingPanelExteriorViewAnswer
    ' Section       : Unit Type
    ' Question      : Operating Panel (Exterior View)
    ' Type          : System.String
    ' Section Code  : UnitType
    ' BUI Version   :
    '------------------------------------------------------------------------------------------------------------

    Private Function GetWindowPartIDValue_Case285_R73638(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Routes by the centre-panel answer. All three tests compare the same answer, so for a
        ' given answer exactly one nested routine runs. Any answer other than the two centre
        ' options, including an empty one, goes to R73679. "Center Panel Operating Left" goes
        ' to R73680 and "Center Panel Operating Right" to R73713.
        Dim CFResult As Boolean = False

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (73679) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(73679, 0, 0, 0, 0, 0)

        'Check CF0
        CFResult = (Not ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Center Panel Operating Right"))) _
            AndAlso (Not ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Center Panel Operating Left")))

        ' The assignment back to rc is what keeps the nested suffixes, since rc is passed
        ' ByVal.
        If CFResult Then
            'Parse secondary rule classifications
            rc = GetWindowPartIDValue_Case285_R73679(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (73680) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(73680, 0, 0, 0, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Center Panel Operating Left"))

        ' oRule is reset before each group because the same instance is handed to the nested
        ' routine in the group before.
        If CFResult Then
            'Parse secondary rule classifications
            rc = GetWindowPartIDValue_Case285_R73680(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'Set Main properties of Rule, Value, and Condition Groups
        ' We pass in 0 for ChangeSet ID to improve speed and performance (Rule ID (73713) and Value Rule Condition ID (0) uniquely identify a Rule Condition Group at this point.)
        oRule.SetMainProperties(73713, 0, 0, 0, 0, 0)

        'Check CF0
        CFResult = ((CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.BUI, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) _
            = "Center Panel Operating Right"))

        If CFResult Then
            'Parse secondary rule classifications
            rc = GetWindowPartIDValue_Case285_R73713(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

#End Region

End Class
