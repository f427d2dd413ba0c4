' Decides, for a given window and assembly/instruction pair, whether an assembly instruction stays
' in the bill of materials, with one private function per filtering case. Each case wraps the
' source window in its own WindowInfo_WNAIE type, starts its flag at True and runs its rules in
' order. Every rule that fires sets the flag False and calls AddHistoryLogEntryFilterRule with its
' rule number, the flag, the two IDs and FilterFailure. Custom conditions are computed through
' CustomCondition on first use and cached on the WindowInfo object behind a matching CFNotSet_
' flag. Cases 206 and 208 hand that same object to a helper, and case 472 alone can set its flag
' back to True, passing FilterReinstate.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns False when any of four independent rules fires: a wood exterior frame with "No Door
    ''' Stopper", a custom door with a welded PVC transom, ICAP263 evaluating False, or AcI45C1
    ''' evaluating True. There is no early return, so a window that fails several rules reports each
    ''' rule number in turn, always with the flag already False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case431(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer) As Boolean
      Dim FL_Window As AWindow
      Dim FL_CombinedDoor As Boolean = True
      FL_Window = SourceWindow
      With New WindowInfo_WNAIE431(FL_Window)

        If (.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood" AndAlso .QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper") Then
            FL_CombinedDoor = False
            AddHistoryLogEntryFilterRule(53800, FL_CombinedDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        If (.iPType = ProductTypes.Custom_Door AndAlso .QV4_Frame_TransomFrameMaterialAnswer = "Welded PVC") Then
            FL_CombinedDoor = False
            AddHistoryLogEntryFilterRule(53834, FL_CombinedDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        ' Runs before the test below so CF_ICAP263 holds a computed answer; once the CFNotSet flag
        ' is cleared, later reads on this object reuse the stored value.
        If (.CFNotSet_ICAP263) Then
            .CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP263 = False
        End If
        ' This rule fails on a False condition, while the AcI45C1 rule below fails on a True one.
        If Not (.CF_ICAP263) Then
            FL_CombinedDoor = False
            AddHistoryLogEntryFilterRule(62055, FL_CombinedDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        If (.CFNotSet_AcI45C1) Then
            .CF_AcI45C1 = CustomCondition("AcI45C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_AcI45C1 = False
        End If
        If (.CF_AcI45C1) Then
            FL_CombinedDoor = False
            AddHistoryLogEntryFilterRule(64521, FL_CombinedDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        Return FL_CombinedDoor
    End With
            
    End Function

    ''' <summary>
    ''' Keeps the instruction unless neither prep question is answered exactly "Yes"; one "Yes" from
    ''' either the frame or the brickmould question is enough to pass, and any other answer counts
    ''' as not prepped.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case408(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer) As Boolean
      Dim FL_Window As AWindow
      Dim FL_StormDoor As Boolean = True
      FL_Window = SourceWindow
      With New WindowInfo_WNAIE408(FL_Window)

        If (.QV2_Frame_PrepFrameforStormDoorAnswer <> "Yes" AndAlso .QV3_Frame_PrepBrickmouldforStormDoorAnswer <> "Yes") Then
            FL_StormDoor = False
            AddHistoryLogEntryFilterRule(20796, FL_StormDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        Return FL_StormDoor
    End With
            
    End Function

    ''' <summary>
    ''' Runs five rules in order: an assembly-specific condition chain (25796), a hardware and
    ''' security test (7304), a "No Lock Bore" test (44776), a check delegated to the R66023 helper
    ''' for six assemblies, and a security-door test (57802). No rule here sets the flag back to
    ''' True, so the result is True only when none of them fires.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case206(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer) As Boolean
      Dim FL_Window As AWindow
      Dim FL_MPDoor As Boolean = True
      FL_Window = SourceWindow
      Dim ruleMatches As Boolean
      ' Kept in a named variable as well as the With block so the same object, with its cached
      ' conditions, can be passed to the helper below.
      Dim winProps As New WindowInfo_WNAIE206(FL_Window)
      With winProps

        ' The chain finds whether any one pattern matches: assembly 15 matches when A11I519Crt is
        ' False, and assembly 16 matches when some A11I517Cn is True and its partner (A11I519Clt,
        ' A11I520Clt, A11I521Clt or A11I522Clt, for n from 1 to 4) is False.
        ruleMatches = (AssemblyID = 15)
        If ruleMatches Then
            If (.CFNotSet_A11I519Crt) Then
                .CF_A11I519Crt = CustomCondition("A11I519Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I519Crt = False
            End If
            ruleMatches = Not (.CF_A11I519Crt)
        End If
        ' Each later block runs only while nothing has matched and resets ruleMatches from the
        ' assembly test, so for any ID other than 15 or 16 every block yields False. For example,
        ' assembly 16 with A11I517C1 False, A11I517C2 True and A11I520Clt False skips the first
        ' pair, matches the second, and never evaluates the last two.
        If Not ruleMatches Then
            ruleMatches = (AssemblyID = 16)
            If ruleMatches Then
                If (.CFNotSet_A11I517C1) Then
                    .CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C1 = False
                End If
                ruleMatches = .CF_A11I517C1
            End If
            ' Because of this nesting, a partner condition is computed only when its paired
            ' A11I517 condition is True; otherwise its CFNotSet flag stays set.
            If ruleMatches Then
                If (.CFNotSet_A11I519Clt) Then
                    .CF_A11I519Clt = CustomCondition("A11I519Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Clt = False
                End If
                ruleMatches = Not (.CF_A11I519Clt)
            End If
        End If
        If Not ruleMatches Then
            ruleMatches = (AssemblyID = 16)
            If ruleMatches Then
                If (.CFNotSet_A11I517C2) Then
                    .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C2 = False
                End If
                ruleMatches = .CF_A11I517C2
            End If
            If ruleMatches Then
                If (.CFNotSet_A11I520Clt) Then
                    .CF_A11I520Clt = CustomCondition("A11I520Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I520Clt = False
                End If
                ruleMatches = Not (.CF_A11I520Clt)
            End If
        End If
        If Not ruleMatches Then
            ruleMatches = (AssemblyID = 16)
            If ruleMatches Then
                If (.CFNotSet_A11I517C3) Then
                    .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C3 = False
                End If
                ruleMatches = .CF_A11I517C3
            End If
            If ruleMatches Then
                If (.CFNotSet_A11I521Clt) Then
                    .CF_A11I521Clt = CustomCondition("A11I521Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Clt = False
                End If
                ruleMatches = Not (.CF_A11I521Clt)
            End If
        End If
        If Not ruleMatches Then
            ruleMatches = (AssemblyID = 16)
            If ruleMatches Then
                If (.CFNotSet_A11I517C4) Then
                    .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C4 = False
                End If
                ruleMatches = .CF_A11I517C4
            End If
            If ruleMatches Then
                If (.CFNotSet_A11I522Clt) Then
                    .CF_A11I522Clt = CustomCondition("A11I522Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I522Clt = False
                End If
                ruleMatches = Not (.CF_A11I522Clt)
            End If
        End If
        ' Any matched pattern clears the flag under rule 25796.
        If ruleMatches Then
            FL_MPDoor = False
            AddHistoryLogEntryFilterRule(25796, FL_MPDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        ' Fails only when all six inequalities hold: the hardware type is none of the three
        ' multipoint answers, there is no Level 40 package, and the wood frame prep is neither
        ' "Yes" nor "Strike and plate". Any one of those answers passes this rule; a "No Lock
        ' Bore" window with prep "Yes" passes here and is caught by the next rule.
        If (.QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed (Active Only)" AndAlso .QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed" AndAlso .QV2_Hardware_HardwareTypeAnswer <> "MP Active / Dummy Handleset Semi-Active" AndAlso _
                .QV3_Hardware_Level40SecurityPackageAnswer <> "Level 40 Security Package" AndAlso .QV4_Hardware_PrepWoodFrameforSecurityPlateAnswer <> "Yes" AndAlso .QV4_Hardware_PrepWoodFrameforSecurityPlateAnswer <> "Strike and plate") Then
            FL_MPDoor = False
            AddHistoryLogEntryFilterRule(7304, FL_MPDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        If (.QV2_Hardware_HardwareTypeAnswer = "No Lock Bore") Then
            FL_MPDoor = False
            AddHistoryLogEntryFilterRule(44776, FL_MPDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        ' Only these six assembly IDs get the helper's check; the current flag goes in and the
        ' helper's return replaces it, so it can lower the flag but never raise it.
        If (AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166) Then
                
          FL_MPDoor = CSAssemblyInstructionFiltering_Case206_R66023(SourceWindow, AssemblyID, InstructionID, FL_MPDoor, winProps)
                
        End If
        ' Checked last, so a security door returns False whatever the earlier rules decided, and
        ' the rule is reported even when the flag was already False.
        If (.iPType = ProductTypes.Security_Door) Then
            FL_MPDoor = False
            AddHistoryLogEntryFilterRule(57802, FL_MPDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        Return FL_MPDoor
    End With
            
    End Function

    ''' <summary>
    ''' Receives the caller's flag as rc and returns it unchanged unless AcI532Cstkw and AcI532Cwstk
    ''' are both False, in which case it returns False under rule 57583. AcI532Cwstk is computed
    ''' only when AcI532Cstkw is False, and both are cached on the caller's winProps so values
    ''' already evaluated there are not recomputed.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case206_R66023(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer, ByVal rc as Boolean, ByVal winProps as WindowInfo_WNAIE206) As Boolean
      If (winProps.CFNotSet_AcI532Cstkw) Then
          winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_AcI532Cstkw = False
      End If
      If Not (winProps.CF_AcI532Cstkw) Then
          If (winProps.CFNotSet_AcI532Cwstk) Then
              winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomWindowBOMExclusionConditionParam(SourceWindow))
              winProps.CFNotSet_AcI532Cwstk = False
          End If
          If Not (winProps.CF_AcI532Cwstk) Then
              rc = False
              AddHistoryLogEntryFilterRule(57583, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
          End If
      End If
            
      Return rc
    End Function

    ''' <summary>
    ''' Mirrors case 206 over WindowInfo_WNAIE208 with different question numbers: the security test
    ''' (9259) runs first and ignores hardware type, the pattern chain reports 26023, and the
    ''' hardware rule (44780) is reversed, failing when the hardware type is one of five listed
    ''' answers rather than none of three.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case208(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer) As Boolean
      Dim FL_Window As AWindow
      Dim FL_MPDoor As Boolean = True
      FL_Window = SourceWindow
      Dim ruleMatches As Boolean
      Dim winProps As New WindowInfo_WNAIE208(FL_Window)
      With winProps

        ' Fails unless the Level 40 package is chosen or the wood frame prep is "Yes" or "Strike
        ' and plate"; for example, no package with prep "Yes" passes.
        If (.QV2_Hardware_Level40SecurityPackageAnswer <> "Level 40 Security Package" AndAlso .QV3_Hardware_PrepWoodFrameforSecurityPlateAnswer <> "Yes" AndAlso _
                .QV3_Hardware_PrepWoodFrameforSecurityPlateAnswer <> "Strike and plate") Then
            FL_MPDoor = False
            AddHistoryLogEntryFilterRule(9259, FL_MPDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        ' Same pattern chain as case 206: assembly 15 matches when A11I519Crt is False, assembly
        ' 16 when a True A11I517Cn has a False partner; other IDs never match.
        ruleMatches = (AssemblyID = 15)
        If ruleMatches Then
            If (.CFNotSet_A11I519Crt) Then
                .CF_A11I519Crt = CustomCondition("A11I519Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I519Crt = False
            End If
            ruleMatches = Not (.CF_A11I519Crt)
        End If
        If Not ruleMatches Then
            ruleMatches = (AssemblyID = 16)
            If ruleMatches Then
                If (.CFNotSet_A11I517C1) Then
                    .CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C1 = False
                End If
                ruleMatches = .CF_A11I517C1
            End If
            If ruleMatches Then
                If (.CFNotSet_A11I519Clt) Then
                    .CF_A11I519Clt = CustomCondition("A11I519Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Clt = False
                End If
                ruleMatches = Not (.CF_A11I519Clt)
            End If
        End If
        If Not ruleMatches Then
            ruleMatches = (AssemblyID = 16)
            If ruleMatches Then
                If (.CFNotSet_A11I517C2) Then
                    .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C2 = False
                End If
                ruleMatches = .CF_A11I517C2
            End If
            If ruleMatches Then
                If (.CFNotSet_A11I520Clt) Then
                    .CF_A11I520Clt = CustomCondition("A11I520Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I520Clt = False
                End If
                ruleMatches = Not (.CF_A11I520Clt)
            End If
        End If
        If Not ruleMatches Then
            ruleMatches = (AssemblyID = 16)
            If ruleMatches Then
                If (.CFNotSet_A11I517C3) Then
                    .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C3 = False
                End If
                ruleMatches = .CF_A11I517C3
            End If
            If ruleMatches Then
                If (.CFNotSet_A11I521Clt) Then
                    .CF_A11I521Clt = CustomCondition("A11I521Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Clt = False
                End If
                ruleMatches = Not (.CF_A11I521Clt)
            End If
        End If
        If Not ruleMatches Then
            ruleMatches = (AssemblyID = 16)
            If ruleMatches Then
                If (.CFNotSet_A11I517C4) Then
                    .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C4 = False
                End If
                ruleMatches = .CF_A11I517C4
            End If
            If ruleMatches Then
                If (.CFNotSet_A11I522Clt) Then
                    .CF_A11I522Clt = CustomCondition("A11I522Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I522Clt = False
                End If
                ruleMatches = Not (.CF_A11I522Clt)
            End If
        End If
        If ruleMatches Then
            FL_MPDoor = False
            AddHistoryLogEntryFilterRule(26023, FL_MPDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        ' Any of the three multipoint answers, "No Lock Bore" or "Pull Bar" clears the flag; every
        ' other hardware answer passes this rule.
        If (.QV4_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" OrElse .QV4_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active" OrElse .QV4_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" OrElse .QV4_Hardware_HardwareTypeAnswer = _
                "No Lock Bore" OrElse .QV4_Hardware_HardwareTypeAnswer = "Pull Bar") Then
            FL_MPDoor = False
            AddHistoryLogEntryFilterRule(44780, FL_MPDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        ' Same six assembly IDs as case 206; the helper can only keep or lower the flag.
        If (AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166) Then
                
          FL_MPDoor = CSAssemblyInstructionFiltering_Case208_R66024(SourceWindow, AssemblyID, InstructionID, FL_MPDoor, winProps)
                
        End If
        ' Last rule, so a security door always comes back False from this case.
        If (.iPType = ProductTypes.Security_Door) Then
            FL_MPDoor = False
            AddHistoryLogEntryFilterRule(57803, FL_MPDoor, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        Return FL_MPDoor
    End With
            
    End Function

    ''' <summary>
    ''' Same logic as the case 206 helper, typed for WindowInfo_WNAIE208 and reporting rule 57584:
    ''' rc is returned as passed unless AcI532Cstkw and AcI532Cwstk are both False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case208_R66024(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer, ByVal rc as Boolean, ByVal winProps as WindowInfo_WNAIE208) As Boolean
      If (winProps.CFNotSet_AcI532Cstkw) Then
          winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_AcI532Cstkw = False
      End If
      If Not (winProps.CF_AcI532Cstkw) Then
          If (winProps.CFNotSet_AcI532Cwstk) Then
              winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomWindowBOMExclusionConditionParam(SourceWindow))
              winProps.CFNotSet_AcI532Cwstk = False
          End If
          If Not (winProps.CF_AcI532Cwstk) Then
              rc = False
              AddHistoryLogEntryFilterRule(57584, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
          End If
      End If
            
      Return rc
    End Function

    ''' <summary>
    ''' The instruction starts excluded, since rule 55805 fires on every call; the result is True
    ''' only if the glass rule reinstates it and the direct-set sidelite rule does not clear it
    ''' again.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case472(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer) As Boolean
      Dim FL_Window As AWindow
      Dim FL_Hinge As Boolean = True
      FL_Window = SourceWindow
      With New WindowInfo_WNAIE472(FL_Window)

        If (True) Then
            FL_Hinge = False
            AddHistoryLogEntryFilterRule(55805, FL_Hinge, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        ' Which glass question counts depends on product type: a non-security door uses the door
        ' panel glass family, a security door the sidelite glass family. It reinstates when that
        ' answer is none of the four listed no-glass or "Unanswered" values, so a security door
        ' with real sidelite glass reinstates even if its door panel answer is "No Glass".
        If (Not (.iPType = ProductTypes.Security_Door) AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer <> "No Glass" AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer <> "Unanswered" AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer <> "Bore No Glass" AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer _
        <> "Cut Out - No Glass, With Glass Moulding") OrElse (.iPType = ProductTypes.Security_Door AndAlso .QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Unanswered" AndAlso .QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass" AndAlso .QV4_SidelitePanel_SideliteGlassFamilyAnswer _
        <> "Cut Out - No Glass, With Glass Moulding" AndAlso .QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Bore No Glass") Then
            FL_Hinge = True
            AddHistoryLogEntryFilterRule(55813, FL_Hinge, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterReinstate, BomHistoryTargets.Instruction)
        End If
        ' Runs after the reinstatement, so for assembly 52 a "Full Lite" direct-set sidelite
        ' option overrides a reinstated flag; for any other assembly this rule never fires.
        If (AssemblyID = 52 AndAlso .QV6_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite") Then
            FL_Hinge = False
            AddHistoryLogEntryFilterRule(57597, FL_Hinge, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        ' Possible results: False from 55805 alone, True after 55813, or False again after 57597.
        Return FL_Hinge
    End With
            
    End Function

    ''' <summary>
    ''' Excluded when either the door panel or the sidelite sweep answer is exactly "No Sweep"; one
    ''' such answer is enough. Cases 581, 583 and 580 apply the same test through their own
    ''' WindowInfo types and differ only in the rule number reported.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case582(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer) As Boolean
      Dim FL_Window As AWindow
      Dim FL_Hinge As Boolean = True
      FL_Window = SourceWindow
      With New WindowInfo_WNAIE582(FL_Window)

        If (.QV2_DoorPanel_SweepIncludedAnswer = "No Sweep" OrElse .QV4_SidelitePanel_SideliteSweepIncludedAnswer = "No Sweep") Then
            FL_Hinge = False
            AddHistoryLogEntryFilterRule(57349, FL_Hinge, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        Return FL_Hinge
    End With
            
    End Function

    ''' <summary>
    ''' Same sweep test as case 582, reported as rule 57350.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case581(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer) As Boolean
      Dim FL_Window As AWindow
      Dim FL_Hinge As Boolean = True
      FL_Window = SourceWindow
      With New WindowInfo_WNAIE581(FL_Window)

        If (.QV2_DoorPanel_SweepIncludedAnswer = "No Sweep" OrElse .QV4_SidelitePanel_SideliteSweepIncludedAnswer = "No Sweep") Then
            FL_Hinge = False
            AddHistoryLogEntryFilterRule(57350, FL_Hinge, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        Return FL_Hinge
    End With
            
    End Function

    ''' <summary>
    ''' Same sweep test, reported as rule 57351.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case583(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer) As Boolean
      Dim FL_Window As AWindow
      Dim FL_Hinge As Boolean = True
      FL_Window = SourceWindow
      With New WindowInfo_WNAIE583(FL_Window)

        If (.QV2_DoorPanel_SweepIncludedAnswer = "No Sweep" OrElse .QV4_SidelitePanel_SideliteSweepIncludedAnswer = "No Sweep") Then
            FL_Hinge = False
            AddHistoryLogEntryFilterRule(57351, FL_Hinge, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        Return FL_Hinge
    End With
            
    End Function

    ''' <summary>
    ''' Same sweep test, reported as rule 57352; it returns True only when neither sweep answer is
    ''' "No Sweep".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case580(ByVal SourceWindow As AWindow, ByVal AssemblyID as Integer, ByVal InstructionID as Integer) As Boolean
      Dim FL_Window As AWindow
      Dim FL_Hinge As Boolean = True
      FL_Window = SourceWindow
      With New WindowInfo_WNAIE580(FL_Window)

        If (.QV2_DoorPanel_SweepIncludedAnswer = "No Sweep" OrElse .QV4_SidelitePanel_SideliteSweepIncludedAnswer = "No Sweep") Then
            FL_Hinge = False
            AddHistoryLogEntryFilterRule(57352, FL_Hinge, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterFailure, BomHistoryTargets.Instruction)
        End If
        Return FL_Hinge
    End With
            
    End Function

 End Class
