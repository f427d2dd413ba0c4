' Works out one bill-of-materials instruction value for a window by checking three rules in a
' fixed order against two panel answers: the door executive panel answer and the sidelite
' executive panel answer. Each rule matches when either answer equals one of its codes. A match
' either fetches another instruction value from the current assembly or calls a helper that
' receives the running result and returns a new one. The rules share one BOMRule, whose main
' properties are reset before each rule. They also share one window-info object and one attributes
' object, and each match is written to the history log. A later matching rule replaces the result
' of an earlier one.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Returns an empty string when no rule matches. The rules are not exclusive across the two
    ''' answers. For example, door "NP2" with sidelite "NS4" first sets rc from rule 58970, and then
    ''' rule 58974 replaces it with its own calculation.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case282(ByVal SourceWindow As AWindow, _
                                                      ByVal AssemblyID As Integer, _
                                                      ByVal InstructionID As Integer) _
                                                      As String
                                                      
        'User Defined Variables
        Dim rc As String = String.Empty
        ' The attributes object and the rule object are built once here and then passed by
        ' reference to every rule below and to the helpers.
        Dim foAttributes As BOMLookupRoutineAttributes
        Dim foRule As BOMRule
        Dim foWindow As AWindow
        Dim foVSAWrapping As MIREVELWrapping
        Dim foApp As AGrilleApp
      
        foWindow = SourceWindow
        foVSAWrapping = Nothing
        foApp = Nothing
             
        ' The wrapping and the app are both taken from the window, so a window without a parent
        ' wrapping passes Nothing on to the rule.
        foVSAWrapping = foWindow.ParentWrapping
        foApp = foWindow.Grilleapp
             
        'Initialize Rule Object
             
        foRule = New BOMRule
        ' The rule is given the window, its wrapping and the app before any condition is evaluated
        ' or any helper is called with it.
        foRule.Window = foWindow
        foRule.Wrapping = foVSAWrapping
        foRule.GrilleApp = foApp
             
        'Initialize Local Variables
        Dim str As String = String.Empty
        Dim fbConditionMet As Boolean
      
        ' Built once from the window and read by every condition below; it is also handed to the
        ' rule helpers, so all three rules see the same answers.
        Dim oWinProps As New WindowInfo_WNAIV282(foWindow)
      
        'Initialize attributes object
        foAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
             
        ' Rule 58970 is the only rule here that passes 282 as the third property; the later rules
        ' pass 0 in that position.
        foRule.SetMainProperties(58970, 0, 282, 0, 0, 0)
        ' This chain acts as one OR. Each line runs only while no earlier line has matched, so the
        ' first match stops all further CSRuleVariableValue calls. For example, a door answer of
        ' "NP4" fails "NP2" and "NP2-1", matches here on the third test, and the remaining lines
        ' of this rule are skipped.
        fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP2"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP2-1"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP4"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP4-1"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP6"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP6-1"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP10"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP13"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP12-1"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP16"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP18"
        ' The sidelite answer is tested against the same eleven codes as the door answer and only
        ' after all door codes have failed. A match on either panel alone is enough.
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP2"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP2-1"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP4"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP4-1"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP6"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP6-1"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP10"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP13"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP12-1"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP16"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP18"
        ' On a match, rc is set straight from the current assembly's "KVAL.6.126.10" instruction
        ' with no arithmetic. When there is no match, rc keeps its empty start value.
        If fbConditionMet Then
            str = GetOtherAssemblyInstructionValue(foAttributes, "Current Assembly", "KVAL.6.126.10")
            rc = str
            ' The log entry records rule 58970, the value obtained and the two lookup arguments,
            ' so the trace can be matched to the call above.
            AddHistoryLogEntryVirtualFunctionRule(58970, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reference_Resource, BomHistoryTargets.Instructions_Table, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "KVAL.6.126.10"})
        End If
        
        ' Rule 58974 resets the rule properties and assigns fbConditionMet afresh, so the result
        ' of rule 58970 has no effect on this test.
        foRule.SetMainProperties(58974, 0, 0, 0, 0, 0)
        ' Within the door answer, this rule's codes do not overlap with those of rule 58970, so
        ' one door answer can trigger at most one of the two.
        fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP7"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP11"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP12"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP14"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP15"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP17"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP81"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP7"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP11"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP12"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP14"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP15"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP17"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP81"
        ' The last four sidelite codes (NS4, NS6, NS7, NS8) are checked only for the sidelite
        ' panel; none of them appears in the door list of this rule.
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NS4"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NS6"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NS7"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NS8"
        If fbConditionMet Then
            ' The current rc goes in and the helper's return value replaces it. The helper shown
            ' below overwrites its rc parameter before reading it, so a value set earlier by rule
            ' 58970 does not carry into its result.
            rc = GetWindowInstructionValue_Case282_R58974(AssemblyID, InstructionID, rc, foRule, oWinProps, foAttributes)
        End If
        
        ' Rule 58984 resets the rule again, so a match here is judged only on its own codes.
        foRule.SetMainProperties(58984, 0, 0, 0, 0, 0)
        fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP19"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP20"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Standard, "Door Panel", "Executive Panel")) = "NP82"
        ' The sidelite list starts with two NS codes and then repeats the three door codes of this
        ' rule.
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NS9"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NS89"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP19"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP20"
        If Not (fbConditionMet) Then fbConditionMet = CSRuleVariableValue(foRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.PanelVariable, oWinProps.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Standard, "Sidelite Panel", "Sidelite Executive Panel")) = "NP82"
        If fbConditionMet Then
            ' As with rule 58974, the running rc is passed in and the helper's return value
            ' becomes the new result.
            rc = GetWindowInstructionValue_Case282_R58984(AssemblyID, InstructionID, rc, foRule, oWinProps, foAttributes)
        End If
             
        ' The value from the last rule that matched is returned, or an empty string if none
        ' matched.
        Return rc
    End Function
    ''' <summary>
    ''' Computes slab height minus 8.875 minus "Noble Panel #2 Cut Out Height" for the current
    ''' assembly, logging each step under rules 58971 to 58973. For example, a slab height of "80"
    ''' gives 80 - 8.875 = 71.125, and a cut-out height of "20" then gives 51.125.
    ''' ExecutivePanelHeight and SidelitePanelHeight serve as the left and right operands of each
    ''' subtraction.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case282_R58974(ByVal AssemblyID As Integer, _
                                           ByVal InstructionID As Integer, _
                                           ByVal rc As String, _
                                           ByVal oRule As BOMRule, _
                                           ByVal winProps As WindowInfo_WNAIV282, _
                                           ByVal oAttributes As BOMLookupRoutineAttributes) _
                                           As String
                                           
        'Initializing Local Variables
        Dim ExecutivePanelHeight As Single
        ' This value is also reused as the right operand of the second subtraction, where it holds
        ' the cut-out height.
        Dim SidelitePanelHeight As Single
        
        Dim fbConditionMet As Boolean
             
        Dim str As String = String.Empty
        
        ' Both operands start at zero before FormatAsSingle is called on them.
        ExecutivePanelHeight = 0.0#
        SidelitePanelHeight = 0.0#
        
        ' The condition is fixed to True, so the steps below run on every call.
        fbConditionMet = True
        If fbConditionMet Then
            ' rc is overwritten here, so the rc value passed in by the caller is never used.
            str = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slab Height")
            rc = str
            AddHistoryLogEntryVirtualFunctionRule(58971, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reference_Resource, BomHistoryTargets.Instructions_Table, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slab Height"})
            ' This constant is the amount subtracted first; it is parsed the same way as any
            ' fetched value.
            str = "8.875"
            ' Subtraction happens only when both texts are accepted by FormatAsSingle, and it then
            ' uses the parsed operands.
            If FormatAsSingle(rc, ExecutivePanelHeight) Then
                If FormatAsSingle(str, SidelitePanelHeight) Then
                    ExecutivePanelHeight = ExecutivePanelHeight - SidelitePanelHeight
                    rc = SingleToString(ExecutivePanelHeight)
                Else
                    ' If the right operand is rejected, its text becomes the result. For this
                    ' constant, that happens only if FormatAsSingle rejects "8.875".
                    rc = str
                End If
            Else
                ' A non-numeric slab height that is not empty is kept unchanged as the result.
                ' Only an empty one is replaced by the m_sError text, which is filled with this
                ' step's rule number and "subtract from".
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "58972", "subtract from")
                End If
            End If
            ' The log is written whether or not the subtraction succeeded, so the trace shows any
            ' error text too.
            AddHistoryLogEntryStandardValueRule(58972, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Instructions_Table, "8.875")
            ' The cut-out height is fetched only after the first step and is subtracted from that
            ' step's result.
            str = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #2 Cut Out Height")
            ' rc is parsed again because it now holds the first step's output. If that output was
            ' error text or unparsed slab text, it is not empty, so the failure branch leaves it
            ' unchanged.
            If FormatAsSingle(rc, ExecutivePanelHeight) Then
                If FormatAsSingle(str, SidelitePanelHeight) Then
                    ExecutivePanelHeight = ExecutivePanelHeight - SidelitePanelHeight
                    rc = SingleToString(ExecutivePanelHeight)
                Else
                    ' If the cut-out height is not numeric, its raw text, which may be empty,
                    ' becomes the result and the first difference is lost.
                    rc = str
                End If
            Else
                If rc.Length = 0 Then
                    ' This error text is used only when the first step left rc empty, which can
                    ' happen when the slab height is accepted but 8.875 is not and the result is
                    ' empty.
                    rc = String.Format(m_sError, "58973", "subtract from")
                End If
            End If
            ' Logs rule 58973 together with the lookup arguments for the cut-out height.
            AddHistoryLogEntryVirtualFunctionRule(58973, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Instructions_Table, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #2 Cut Out Height"})
        End If
             
        ' Returns either the formatted final difference, a raw operand text or an error message,
        ' depending on which parse failed first.
        Return rc
    End Function
    
End Class
