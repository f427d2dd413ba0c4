Imports WeltaRia.AppEnums
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "CSS Definitions"

  ''' <summary>
  ''' Starts from include and runs each rule in order. Every matching rule overwrites someCondition
  ''' and logs its rule number, so the last rule that matches decides the result.
  ''' </summary>
  Private Function CSAssemblyInstructionFiltering_Case545(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE545(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    ' Excludes only when neither the Level 40 Security Package nor the security plate strike was
    ' chosen.
    _C = (WindowProps.QV2_Hardware_Level40SecurityPackageAnswer <> "Level 40 Security Package")
    _C = _C AndAlso (WindowProps.QV3_Hardware_StrikeOptionAnswer <> "Security plate")

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(44689, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    ' Any one of the four hardware answers excludes. Once one matches, the remaining comparisons
    ' are skipped.
    _C = (WindowProps.QV4_Hardware_HardwareTypeAnswer = "No Lock Bore")
    If Not _C Then _C = (WindowProps.QV4_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed")
    If Not _C Then _C = (WindowProps.QV4_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)")
    If Not _C Then _C = (WindowProps.QV4_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(44768, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    ' Each of the four branches is true when AssemblyID is 16, its C condition is true and its
    ' matching Clt condition is false. For any other assembly every branch fails without calling
    ' CustomCondition.
    _C = AssemblyID = 16
    If _C Then
      ' Each custom condition is fetched once and cached on WindowProps through its CFNotSet flag.
      ' The flag must be cleared right after the value is stored, or the next rule that reads it
      ' calls CustomCondition again.
      If WindowProps.CFNotSet_A11I517C1 Then
        WindowProps.CF_A11I517C1 = CustomCondition("A11I517C1", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
        WindowProps.CFNotSet_A11I517C1 = False
      End If
      _C = WindowProps.CF_A11I517C1
    End If
    If _C Then
      If WindowProps.CFNotSet_A11I519Clt Then
        WindowProps.CF_A11I519Clt = CustomCondition("A11I519Clt", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
        WindowProps.CFNotSet_A11I519Clt = False
      End If
      _C = Not WindowProps.CF_A11I519Clt
    End If

    'OrPos0
    If Not _C Then
      _C = AssemblyID = 16
      If _C Then
        If WindowProps.CFNotSet_A11I517C2 Then
          WindowProps.CF_A11I517C2 = CustomCondition("A11I517C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
          WindowProps.CFNotSet_A11I517C2 = False
        End If
        _C = WindowProps.CF_A11I517C2
      End If
      If _C Then
        If WindowProps.CFNotSet_A11I520Clt Then
          WindowProps.CF_A11I520Clt = CustomCondition("A11I520Clt", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
          WindowProps.CFNotSet_A11I520Clt = False
        End If
        _C = Not WindowProps.CF_A11I520Clt
      End If
    End If

    'OrPos1
    If Not _C Then
      _C = AssemblyID = 16
      If _C Then
        If WindowProps.CFNotSet_A11I517C3 Then
          WindowProps.CF_A11I517C3 = CustomCondition("A11I517C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
          WindowProps.CFNotSet_A11I517C3 = False
        End If
        _C = WindowProps.CF_A11I517C3
      End If
      If _C Then
        If WindowProps.CFNotSet_A11I521Clt Then
          WindowProps.CF_A11I521Clt = CustomCondition("A11I521Clt", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
          WindowProps.CFNotSet_A11I521Clt = False
        End If
        _C = Not WindowProps.CF_A11I521Clt
      End If
    End If

    'OrPos2
    If Not _C Then
      _C = AssemblyID = 16
      If _C Then
        If WindowProps.CFNotSet_A11I517C4 Then
          WindowProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
          WindowProps.CFNotSet_A11I517C4 = False
        End If
        _C = WindowProps.CF_A11I517C4
      End If
      If _C Then
        If WindowProps.CFNotSet_A11I522Clt Then
          WindowProps.CF_A11I522Clt = CustomCondition("A11I522Clt", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
          WindowProps.CFNotSet_A11I522Clt = False
        End If
        _C = Not WindowProps.CF_A11I522Clt
      End If
    End If

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(44697, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If
    ' Assembly 15 is excluded unless A11I519Crt holds.
    _C = AssemblyID = 15
    'and test it with any CF's/CTable
    If _C Then
      If WindowProps.CFNotSet_A11I519Crt Then
        WindowProps.CF_A11I519Crt = CustomCondition("A11I519Crt", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
        WindowProps.CFNotSet_A11I519Crt = False
      End If
      _C = Not WindowProps.CF_A11I519Crt
    End If

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(44716, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    ' Chr(34) inserts the inch mark, so the answer compared is 1 hole 2 1/8" - No deadbolt. The
    ' text must match exactly.
    _C = (WindowProps.QV5_Hardware_BoreRequirementsAnswer = "1 hole 2 1/8" & Chr(34) & " - No deadbolt")
    If Not _C Then _C = (WindowProps.QV6_Hardware_DeadboltdiameterAnswer = "None")

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(44800, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    ' Only assemblies 29, 48, 49, 164, 165 and 166 go through rule R66022.
    _C = AssemblyID = 29
    If Not _C Then
      _C = AssemblyID = 48
    End If
    If Not _C Then
      _C = AssemblyID = 49
    End If
    If Not _C Then
      _C = AssemblyID = 164
    End If
    If Not _C Then
      _C = AssemblyID = 165
    End If
    If Not _C Then
      _C = AssemblyID = 166
    End If

    If (_C) Then
      ' The helper gets the current decision and can only turn it to False. When the helper's own
      ' conditions fail, an earlier exclusion is kept.
      someCondition = CSAssemblyInstructionFiltering_Case545_R66022(SourceWindow, AssemblyID, InstructionID, someCondition, WindowProps)
    End If
    ' Type 39 is the last check, so it excludes even when every earlier rule left the instruction
    ' in.
    _C = WindowProps.iPType = 39
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(57806, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If


    Return someCondition
  End Function
  ''' <summary>
  ''' Excludes only when both AcI532Cstkw and AcI532Cwstk are false; otherwise rc is returned as it
  ''' was passed in. The second condition is fetched only when the first is false.
  ''' </summary>
  Private Function CSAssemblyInstructionFiltering_Case545_R66022(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE545) As Boolean
    If winProps.CFNotSet_AcI532Cstkw Then
      winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
      winProps.CFNotSet_AcI532Cstkw = False
    End If
    Dim _C As Boolean = Not winProps.CF_AcI532Cstkw
    If _C Then
      If winProps.CFNotSet_AcI532Cwstk Then
        winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
        winProps.CFNotSet_AcI532Cwstk = False
      End If
      _C = Not winProps.CF_AcI532Cwstk
    End If
    If (_C) Then
      rc = False
      AddHistoryLogEntryFilterRule(57582, rc, AssemblyID, InstructionID, -1, -1, _
        BomHistoryActions.Excluded, BomHistoryTargets.Instruction)
    End If
    Return rc
  End Function
  Private Function CSAssemblyInstructionFiltering_Case620(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE620(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    ' Excluded unless all three hold: type 39, PVC Direct Set, and Direct Set Sidelite venting.
    _C = (WindowProps.iPType <> 39)
    If Not _C Then _C = (WindowProps.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set")
    If Not _C Then _C = (WindowProps.QV3_UnitType_OperationVentingAnswer <> "Direct Set Sidelite")

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(49709, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case660(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE660(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    ' This exclusion always fires, so the instruction stays off unless the U-value rule below
    ' turns it back on. That rule has to stay after this one.
    _C = True

    'then we take the resultant bool value and test it
    If (_C) Then
      someCondition = False
      AddHistoryLogEntryFilterRule(55878, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    ' AndAlso binds tighter than OrElse, so this reads as (type not 39 and door panel U-value in
    ' (0, 9999]) or (type 39 and sidelite U-value in (0, 9999]). For example, type 5 with a door
    ' U-value of 1.8 is included again, while type 39 with a sidelite U-value of 0 stays excluded.
    _C = (WindowProps.iPType <> 39) _
       AndAlso (WindowProps.QV2_DoorPanel_UvaluemetricFloatValue <= 9999) _
       AndAlso (WindowProps.QV2_DoorPanel_UvaluemetricFloatValue > 0) _
       OrElse (WindowProps.iPType = 39) _
       AndAlso (WindowProps.QV4_SidelitePanel_SideliteUvaluemetricFloatValue <= 9999) _
       AndAlso (WindowProps.QV4_SidelitePanel_SideliteUvaluemetricFloatValue > 0)

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = True
      AddHistoryLogEntryFilterRule(55837, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Included, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If


    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case1122(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE1122(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    ' Type 39 is always excluded. Type 1 is excluded only when it is not the main unit, and the
    ' custom condition is fetched only for type 1.
    _C = (WindowProps.iPType = 39)

    'OrPos0
    If Not _C Then
      _C = (WindowProps.iPType = 1)
      If _C Then
        If WindowProps.CFNotSet_IsThisWindowTheMainUnit Then
          WindowProps.CF_IsThisWindowTheMainUnit = CustomCondition("IsThisWindowTheMainUnit", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
          WindowProps.CFNotSet_IsThisWindowTheMainUnit = False
        End If
        _C = Not WindowProps.CF_IsThisWindowTheMainUnit
      End If
    End If

    If (_C) Then
      someCondition = False
      AddHistoryLogEntryFilterRule(88093, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case1128(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE1128(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    ' Series 1 and 18 are excluded.
    _C = (WindowProps.iSeriesID = 1)

    'OrPos0
    If Not _C Then
      _C = (WindowProps.iSeriesID = 18)
    End If

    If (_C) Then
      someCondition = False
      AddHistoryLogEntryFilterRule(89126, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case420(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE420(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    _C = (WindowProps.iPType = 1)
    If _C Then
      ' Both branches read the same cached IsMultiWide, so it is fetched at most once per
      ' WindowProps. Types other than 1 and 39 are never excluded here.
      If WindowProps.CFNotSet_IsMultiWide Then
        WindowProps.CF_IsMultiWide = CustomCondition("IsMultiWide", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
        WindowProps.CFNotSet_IsMultiWide = False
      End If
      _C = WindowProps.CF_IsMultiWide
    End If

    'OrPos0
    If Not _C Then
      _C = (WindowProps.iPType = 39)
      If _C Then
        If WindowProps.CFNotSet_IsMultiWide Then
          WindowProps.CF_IsMultiWide = CustomCondition("IsMultiWide", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
          WindowProps.CFNotSet_IsMultiWide = False
        End If
        _C = WindowProps.CF_IsMultiWide
      End If
    End If

    If (_C) Then
      someCondition = False
      AddHistoryLogEntryFilterRule(21327, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case589(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE589(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    ' Every type other than 39 is excluded.
    _C = (WindowProps.iPType <> 39)

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(47700, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If


    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case484(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE484(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    ' Answers are compared as exact text, and Unanswered is matched as a literal answer. Each
    ' OrPos branch needs both its frame answer and a horn length of Unanswered.
    _C = (WindowProps.QV2_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground")

    'OrPos0
    If Not _C Then
      _C = (WindowProps.QV3_Frame_BrickmouldorNailFinAnswer = "None")
      _C = _C AndAlso (WindowProps.QV4_Frame_SillHornLengthAnswer = "Unanswered")
    End If

    'OrPos1
    If Not _C Then
      _C = (WindowProps.QV3_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only")
      _C = _C AndAlso (WindowProps.QV4_Frame_SillHornLengthAnswer = "Unanswered")
    End If

    'OrPos2
    If Not _C Then
      _C = (WindowProps.QV3_Frame_BrickmouldorNailFinAnswer = "Unanswered")
      _C = _C AndAlso (WindowProps.QV4_Frame_SillHornLengthAnswer = "Unanswered")
    End If

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(43779, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    If WindowProps.CFNotSet_A14I527C1 Then
      WindowProps.CF_A14I527C1 = CustomCondition("A14I527C1", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
      WindowProps.CFNotSet_A14I527C1 = False
    End If
    _C = Not WindowProps.CF_A14I527C1


    'then we take the resultant bool value and test it
    If _C Then
      ' This include overrides the exclusion from rule 43779 whenever A14I527C1 is false, so the
      ' order of these two rules decides the result. The Box to Box check after it can still
      ' exclude again.
      someCondition = True
      AddHistoryLogEntryFilterRule(50346, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Included, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    ' Box to Box - Modular excludes even when the rule above included the instruction.
    _C = (WindowProps.QV6_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(57815, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If


    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case530(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE530(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    'then we get the calculated field bool value defined in the CF_ID 
    If WindowProps.CFNotSet_A14I527C1 Then
      WindowProps.CF_A14I527C1 = CustomCondition("A14I527C1", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
      WindowProps.CFNotSet_A14I527C1 = False
    End If
    _C = WindowProps.CF_A14I527C1
    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(43761, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    ' A14I527C1 is already cached by the block above, so the stored value is read here. C4 is
    ' fetched only when C1 is false. When C1 is true, both rule 43761 and rule 49759 log an
    ' exclusion.
    If WindowProps.CFNotSet_A14I527C1 Then
      WindowProps.CF_A14I527C1 = CustomCondition("A14I527C1", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
      WindowProps.CFNotSet_A14I527C1 = False
    End If
    _C = WindowProps.CF_A14I527C1
    'and test it with any CF's/CTable
    If Not _C Then
      If WindowProps.CFNotSet_A14I527C4 Then
        WindowProps.CF_A14I527C4 = CustomCondition("A14I527C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
        WindowProps.CFNotSet_A14I527C4 = False
      End If
      _C = WindowProps.CF_A14I527C4
    End If

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(49759, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If


    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case529(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE529(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    'then we get the calculated field bool value defined in the CF_ID 
    If WindowProps.CFNotSet_A14I527C1 Then
      WindowProps.CF_A14I527C1 = CustomCondition("A14I527C1", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
      WindowProps.CFNotSet_A14I527C1 = False
    End If
    ' Excludes whenever A14I527C1 holds; otherwise the instruction stays included.
    _C = WindowProps.CF_A14I527C1
    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(43763, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If


    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case551(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE551(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    ' AndAlso skips reading the sidelite answer for any assembly other than 52.
    _C = (AssemblyID = 52) AndAlso _
     (WindowProps.QV2_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite")

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(57588, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case584(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE584(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    _C = (AssemblyID = 52) AndAlso _
    (WindowProps.QV2_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite")

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(57599, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case195(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE195(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    _C = (AssemblyID = 52) AndAlso _
      (WindowProps.QV2_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite")

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(57589, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case554(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE554(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    _C = (AssemblyID = 52) AndAlso _
      (WindowProps.QV2_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite")

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(57591, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If
    ' Null or empty is checked first, so IndexOf is never called on Nothing. The match is a
    ' case-insensitive substring, so any type name containing Sliding counts.
    _C = Not String.IsNullOrEmpty(WindowProps.sPType) AndAlso WindowProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0

    'OrPos0
    If Not _C Then
      _C = Not String.IsNullOrEmpty(WindowProps.sBasePType) AndAlso WindowProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
    End If

    'OrPos1
    If Not _C Then
      ' The custom condition is fetched only when neither type name contains Sliding.
      If WindowProps.CFNotSet_IsThisASliderDoor Then
        WindowProps.CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
        WindowProps.CFNotSet_IsThisASliderDoor = False
      End If
      _C = WindowProps.CF_IsThisASliderDoor
    End If

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(66233, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    ' Series 20 excludes regardless of the Sliding result above.
    _C = WindowProps.iSeriesID = 20

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(70664, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    Return someCondition
  End Function
  Private Function CSAssemblyInstructionFiltering_Case33(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
    Dim someCondition As Boolean = True

    'get the window Properties objects
    Dim w As AWindow = SourceWindow
    Dim WindowProps As New WindowInfo_WNAIE33(w)

    'set up the condition checks
    'these are generated based on the Element conditions defined in the CS rules
    Dim _C As Boolean
    _C = (AssemblyID = 52) AndAlso _
      (WindowProps.QV2_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite")

    'then we take the resultant bool value and test it
    If _C Then
      someCondition = False
      AddHistoryLogEntryFilterRule(57590, someCondition, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Excluded, NonCS_BillOfMaterials.BomHistoryTargets.Instruction)
    End If

    Return someCondition
  End Function

#End Region

End Class
