' Decides, for two filtering cases, whether an assembly instruction is kept or dropped for a
' window, and records each decision made along the way. Each case method builds a window-info
' object from the source window and then runs a fixed sequence of rule blocks. A block that
' matches sets the running Boolean result to False (Do_Not_Install) or True (Install) and logs its
' rule number through AddHistoryLogEntryFilterRule. Named custom conditions are evaluated on
' demand through CustomCondition and stored in CF_ / CFNotSet_ pairs on the window-info object, so
' later blocks reuse the stored value. Block order matters because a later block overwrites an
' earlier one, and Case222 passes some assemblies on to a helper that can only exclude.
Imports WeltaRia.Interface
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Common.DataAccess

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Returns the value of ruleCanBeChecked after every block has run. The result starts as True,
  ''' and each matching block overwrites it and logs its rule number. The returned value is
  ''' therefore whatever the last matching block set, not an AND of all the rules.
  ''' </summary>
  Private Function CSAssemblyInstructionFiltering_Case223(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    ' Custom Scripting for Case 223
    Dim ruleCanBeChecked As Boolean = True
    ' Reused as the accumulator for each rule chain. Each chain starts by assigning it afresh from
    ' an AssemblyID test, so one chain's result does not carry into the next chain's opening test.
    Dim conditionMet As Boolean
    ' Built once per call. Its CF_ / CFNotSet_ members hold custom-condition results for the rest
    ' of this call, so a condition tested in several blocks is computed once and then reused.
    Dim winPropsWNAIE223 As New WindowInfo_WNAIE223(SourceWindow)
    ' The five hardware-answer tests are separate Ifs, not ElseIf, but they compare one answer
    ' against five distinct strings, so at most one of them can match. Each excludes with its own
    ' rule number. An answer such as "Bored Active Only" matches none of them and leaves the
    ' result True here.
    If winPropsWNAIE223.QV2_Hardware_HardwareTypeAnswer = "Unanswered" Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(7203, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If
    If winPropsWNAIE223.QV2_Hardware_HardwareTypeAnswer = "No Lock Bore" Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(57777, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If
    If winPropsWNAIE223.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(7207, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If
    If winPropsWNAIE223.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(7215, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    If winPropsWNAIE223.QV2_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active" Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(44057, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    ' First chain: it excludes (rule 57541) when AssemblyID is 17, 30, 31 or 32 and custom
    ' condition AcI621Cac is False. Each later link runs only while conditionMet is still False.
    ' Because AssemblyID can equal only one of these values, at most one link evaluates the
    ' condition.
    conditionMet = (AssemblyID = 17)
    If conditionMet Then
      ' On-demand evaluation. CustomCondition is called, with a freshly built parameter wrapping
      ' the window, only while the CFNotSet flag is still set. Clearing the flag right after
      ' storing the result makes every later AcI621Cac test in this method read CF_AcI621Cac
      ' instead of calling again.
      If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
        winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winPropsWNAIE223.CFNotSet_AcI621Cac = False
      End If
      conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
    End If

    If Not conditionMet Then
      ' Reached only when the 17 link left conditionMet False. That happens either because
      ' AssemblyID is not 17, or because it is 17 and AcI621Cac is True; in the second case this
      ' and the later AssemblyID tests fail.
      conditionMet = (AssemblyID = 30)
      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
          winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 31)
      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
          winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 32)
      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
          winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
      End If
    End If

    ' Sets the result to False but does not return. The Install block below can still set it back
    ' to True.
    If conditionMet Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(57541, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    ' Second chain: for assemblies 17, 30, 31 and 32, a per-assembly condition (A11I670C1, C2, C3
    ' or C4 in that order) must be True and AcI621Cac must be False. Each AND is built in two
    ' steps by overwriting conditionMet.
    conditionMet = (AssemblyID = 17)
    If conditionMet Then
      If (winPropsWNAIE223.CFNotSet_A11I670C1) Then
        winPropsWNAIE223.CF_A11I670C1 = Me.CustomCondition("A11I670C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winPropsWNAIE223.CFNotSet_A11I670C1 = False
      End If
      conditionMet = winPropsWNAIE223.CF_A11I670C1
    End If

    ' Sits outside the AssemblyID = 17 test, yet it can only be entered when AssemblyID is 17 and
    ' A11I670C1 is True. For any other assembly, the assignment above has already left
    ' conditionMet False.
    If conditionMet Then
      If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
        winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winPropsWNAIE223.CFNotSet_AcI621Cac = False
      End If
      conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
    End If

    ' For assembly 30 the pair is A11I670C2 and then Not AcI621Cac. The inner AcI621Cac test is
    ' nested inside this link, so it runs only on this link's own result.
    If Not conditionMet Then
      conditionMet = (AssemblyID = 30)
      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_A11I670C2) Then
          winPropsWNAIE223.CF_A11I670C2 = Me.CustomCondition("A11I670C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_A11I670C2 = False
        End If
        conditionMet = winPropsWNAIE223.CF_A11I670C2
      End If

      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
          winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 31)
      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_A11I670C3) Then
          winPropsWNAIE223.CF_A11I670C3 = Me.CustomCondition("A11I670C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_A11I670C3 = False
        End If
        conditionMet = winPropsWNAIE223.CF_A11I670C3
      End If

      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
          winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 32)
      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_A11I670C4) Then
          winPropsWNAIE223.CF_A11I670C4 = Me.CustomCondition("A11I670C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_A11I670C4 = False
        End If
        conditionMet = winPropsWNAIE223.CF_A11I670C4
      End If

      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
          winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
      End If
    End If

    ' Sets the result back to True, so it overrides earlier exclusions, including the
    ' hardware-answer rules and rule 57541. Whenever this block matches, the first chain also
    ' matched (same assemblies, same Not AcI621Cac), so 57541 is logged and then reversed here.
    ' Two Install entries, 57542 and 57543, are logged for the same decision.
    If conditionMet Then
      ruleCanBeChecked = True
      AddHistoryLogEntryFilterRule(57542, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Install_in_instruction, BomHistoryTargets.Instruction_Entry)
      ruleCanBeChecked = True
      AddHistoryLogEntryFilterRule(57543, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    ' Third chain: the same assembly set and the same AcI621Cac = False test as the first chain,
    ' plus the "Bored Active Only" answer. AndAlso skips the string comparison when AssemblyID
    ' does not match. It runs after the Install block, so a match here (rule 57544) wins over it.
    conditionMet = (AssemblyID = 17 AndAlso winPropsWNAIE223.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
    If conditionMet Then
      If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
        winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winPropsWNAIE223.CFNotSet_AcI621Cac = False
      End If
      conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 30 AndAlso winPropsWNAIE223.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
          winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 31 AndAlso winPropsWNAIE223.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
          winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 32 AndAlso winPropsWNAIE223.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
      If conditionMet Then
        If (winPropsWNAIE223.CFNotSet_AcI621Cac) Then
          winPropsWNAIE223.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE223.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE223.CF_AcI621Cac
      End If
    End If

    If conditionMet Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(57544, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    ' Runs last, so a CloseCloudCam product type always ends with False (rule 57796), whatever the
    ' earlier blocks set.
    If (winPropsWNAIE223.iPType = ProductTypes.CloseCloudCam) Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(57796, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    ' Worked example: AssemblyID 30, answer "Bored Active Only", AcI621Cac False, A11I670C2 True.
    ' No hardware test matches, so the result stays True. The first chain gives False (57541), the
    ' second gives True (57542, 57543), and the third gives False (57544). The product type is not
    ' CloseCloudCam, so the method returns False.
    Return (ruleCanBeChecked)
  End Function ' CSAssemblyInstructionFiltering_Case223

  ''' <summary>
  ''' Same running-result scheme as Case223, with its own rule numbers. It adds a chain for
  ''' assemblies 15 and 16, logs a single Install entry, and hands six assembly IDs to the R66007
  ''' helper before the final product-type check.
  ''' </summary>
  Private Function CSAssemblyInstructionFiltering_Case222(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    ' Custom Scripting for Case 222
    Dim ruleCanBeChecked As Boolean = True
    Dim conditionMet As Boolean
    ' A separate window-info type with its own condition store. The same object is passed to the
    ' R66007 helper, which reads and sets its CF_ / CFNotSet_ members.
    Dim winPropsWNAIE222 As New WindowInfo_WNAIE222(SourceWindow)
    If winPropsWNAIE222.QV2_Hardware_HardwareTypeAnswer = "Unanswered" Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(57776, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If
    If winPropsWNAIE222.QV2_Hardware_HardwareTypeAnswer = "No Lock Bore" Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(7205, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If
    If winPropsWNAIE222.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(7208, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If
    If winPropsWNAIE222.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(7216, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If
    If winPropsWNAIE222.QV2_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active" Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(55477, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    ' Assembly 15 is excluded (rule 25953) when A11I519Crt is False. Assembly 16 is tested against
    ' four pairs in turn: A11I517C1 to C4 must be True while the matching A11I519Clt, A11I520Clt,
    ' A11I521Clt or A11I522Clt is False.
    conditionMet = (AssemblyID = 15)
    If conditionMet Then
      If (winPropsWNAIE222.CFNotSet_A11I519Crt) Then
        winPropsWNAIE222.CF_A11I519Crt = Me.CustomCondition("A11I519Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winPropsWNAIE222.CFNotSet_A11I519Crt = False
      End If
      conditionMet = Not winPropsWNAIE222.CF_A11I519Crt
    End If

    ' Unlike the 17/30/31/32 chains, all four of these links test AssemblyID 16. So for assembly
    ' 16 a failed pair falls through to the next pair instead of ending the chain. Example:
    ' A11I517C1 False, A11I517C2 True and A11I520Clt False; the first link fails at C1, the second
    ' sets conditionMet True, and rule 25953 applies.
    If Not conditionMet Then
      conditionMet = (AssemblyID = 16)
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I517C1) Then
          winPropsWNAIE222.CF_A11I517C1 = Me.CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I517C1 = False
        End If
        conditionMet = winPropsWNAIE222.CF_A11I517C1
      End If

      ' Runs only on this link's result. For assembly 15, or any assembly other than 16,
      ' conditionMet is already False here, so neither condition is evaluated.
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I519Clt) Then
          winPropsWNAIE222.CF_A11I519Clt = Me.CustomCondition("A11I519Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I519Clt = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_A11I519Clt
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 16)
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I517C2) Then
          winPropsWNAIE222.CF_A11I517C2 = Me.CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I517C2 = False
        End If
        conditionMet = winPropsWNAIE222.CF_A11I517C2
      End If

      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I520Clt) Then
          winPropsWNAIE222.CF_A11I520Clt = Me.CustomCondition("A11I520Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I520Clt = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_A11I520Clt
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 16)
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I517C3) Then
          winPropsWNAIE222.CF_A11I517C3 = Me.CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I517C3 = False
        End If
        conditionMet = winPropsWNAIE222.CF_A11I517C3
      End If

      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I521Clt) Then
          winPropsWNAIE222.CF_A11I521Clt = Me.CustomCondition("A11I521Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I521Clt = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_A11I521Clt
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 16)
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I517C4) Then
          winPropsWNAIE222.CF_A11I517C4 = Me.CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I517C4 = False
        End If
        conditionMet = winPropsWNAIE222.CF_A11I517C4
      End If

      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I522Clt) Then
          winPropsWNAIE222.CF_A11I522Clt = Me.CustomCondition("A11I522Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I522Clt = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_A11I522Clt
      End If
    End If

    ' A match here can still be overridden by the Install block further down for assemblies
    ' covered there; it is never overridden for 15 or 16, which that block does not test.
    If conditionMet Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(25953, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    ' The same AcI621Cac exclusion chain as in Case223, logged as rule 57313.
    conditionMet = (AssemblyID = 17)
    If conditionMet Then
      If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
        winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winPropsWNAIE222.CFNotSet_AcI621Cac = False
      End If
      conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 30)
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
          winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 31)
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
          winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 32)
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
          winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
      End If
    End If

    If conditionMet Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(57313, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    ' The same Install chain as in Case223 (A11I670C1 to C4 with AcI621Cac False). Because rule
    ' 57313 fires under the same AcI621Cac = False test for these assemblies, a match here always
    ' reverses it.
    conditionMet = (AssemblyID = 17)
    If conditionMet Then
      If (winPropsWNAIE222.CFNotSet_A11I670C1) Then
        winPropsWNAIE222.CF_A11I670C1 = Me.CustomCondition("A11I670C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winPropsWNAIE222.CFNotSet_A11I670C1 = False
      End If
      conditionMet = winPropsWNAIE222.CF_A11I670C1
    End If

    If conditionMet Then
      If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
        winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winPropsWNAIE222.CFNotSet_AcI621Cac = False
      End If
      conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 30)
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I670C2) Then
          winPropsWNAIE222.CF_A11I670C2 = Me.CustomCondition("A11I670C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I670C2 = False
        End If
        conditionMet = winPropsWNAIE222.CF_A11I670C2
      End If

      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
          winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 31)
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I670C3) Then
          winPropsWNAIE222.CF_A11I670C3 = Me.CustomCondition("A11I670C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I670C3 = False
        End If
        conditionMet = winPropsWNAIE222.CF_A11I670C3
      End If

      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
          winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 32)
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_A11I670C4) Then
          winPropsWNAIE222.CF_A11I670C4 = Me.CustomCondition("A11I670C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_A11I670C4 = False
        End If
        conditionMet = winPropsWNAIE222.CF_A11I670C4
      End If

      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
          winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
      End If
    End If

    ' Only one Install entry (57312) is logged here, where Case223 logs two.
    If conditionMet Then
      ruleCanBeChecked = True
      AddHistoryLogEntryFilterRule(57312, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    ' "Bored Active Only" exclusion for assemblies 17, 30, 31 and 32 (rule 47362). It comes after
    ' the Install block, so it overrides that block for this answer.
    conditionMet = (AssemblyID = 17 AndAlso winPropsWNAIE222.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
    If conditionMet Then
      If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
        winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winPropsWNAIE222.CFNotSet_AcI621Cac = False
      End If
      conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 30 AndAlso winPropsWNAIE222.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
          winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 31 AndAlso winPropsWNAIE222.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
          winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
      End If
    End If

    If Not conditionMet Then
      conditionMet = (AssemblyID = 32 AndAlso winPropsWNAIE222.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
      If conditionMet Then
        If (winPropsWNAIE222.CFNotSet_AcI621Cac) Then
          winPropsWNAIE222.CF_AcI621Cac = Me.CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winPropsWNAIE222.CFNotSet_AcI621Cac = False
        End If
        conditionMet = Not winPropsWNAIE222.CF_AcI621Cac
      End If
    End If

    If conditionMet Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(47362, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    ' The helper runs only for these six assembly IDs and receives the result so far. It returns
    ' that value unchanged or False, so it can exclude but never re-enable.
    If AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
      ruleCanBeChecked = CSAssemblyInstructionFiltering_Case222_R66007(SourceWindow, AssemblyID, InstructionID, ruleCanBeChecked, winPropsWNAIE222)
    End If

    ' Placed after the helper call, so a CloseCloudCam product type excludes (rule 57797)
    ' regardless of what the helper returned.
    If (winPropsWNAIE222.iPType = ProductTypes.CloseCloudCam) Then
      ruleCanBeChecked = False
      AddHistoryLogEntryFilterRule(57797, ruleCanBeChecked, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
    End If

    Return (ruleCanBeChecked)
  End Function ' CSAssemblyInstructionFiltering_Case222

  ''' <summary>
  ''' Returns rc, the caller's running result, unchanged unless both AcI532Cstkw and AcI532Cwstk are
  ''' False; in that case it returns False and logs rule 57577. Example: Cstkw False and Cwstk False
  ''' gives False; Cstkw True returns rc as given, and Cwstk is never evaluated.
  ''' </summary>
  Private Function CSAssemblyInstructionFiltering_Case222_R66007(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE222) As Boolean
    ' Same on-demand pattern as in the case methods, applied to the window-info object the caller
    ' passed in, whose flags the caller may already have set.
    If (winProps.CFNotSet_AcI532Cstkw) Then
      winProps.CF_AcI532Cstkw = Me.CustomCondition("AcI532Cstkw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
      winProps.CFNotSet_AcI532Cstkw = False
    End If
    If Not winProps.CF_AcI532Cstkw Then
      ' Checked only when AcI532Cstkw is False, so its CFNotSet flag can stay set after this call
      ' when AcI532Cstkw is True.
      If (winProps.CFNotSet_AcI532Cwstk) Then
        winProps.CF_AcI532Cwstk = Me.CustomCondition("AcI532Cwstk", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winProps.CFNotSet_AcI532Cwstk = False
      End If
      If Not winProps.CF_AcI532Cwstk Then
        ' The log entry is given rc after it is set to False, matching how the case methods pass
        ' their updated result.
        rc = False
        AddHistoryLogEntryFilterRule(57577, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Do_Not_Install_in_instruction, BomHistoryTargets.Instruction_Entry)
      End If
    End If
    Return (rc)
  End Function ' CSAssemblyInstructionFiltering_Case222_R66007

End Class
