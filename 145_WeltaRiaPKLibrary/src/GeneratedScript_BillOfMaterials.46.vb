' Decides, one method per case, whether an assembly instruction stays in a window's bill of
' materials. It returns True to keep the instruction and False to drop it. Each method applies one
' or more numbered rules. A rule that fires sets the result to False and records a history entry
' with its rule number, and nothing sets the result back to True. Custom conditions are evaluated
' lazily through CustomCondition and cached in CF_ fields guarded by CFNotSet_ flags. The Case16
' variants receive the running result and a shared WindowInfo_WNAIE16 from the caller, while the
' other methods build their own WindowInfo object for each call.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Applies three rules, 57750, 57751 and 57752, on top of the rc passed in and returns it. An
    ''' rc that is already False stays False, so the caller can chain several of these methods.
    ''' winProps is supplied by the caller, so condition results cached here are visible to other
    ''' rules and calls that use the same object.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case16_R57753(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, winProps As WindowInfo_WNAIE16) As Boolean
        ' Rule 57750 excludes assembly 15 unless condition A11I547Clt holds; no other assembly ID
        ' is affected by this rule.
        Dim exclude As Boolean = AssemblyID = 15
        If exclude Then
            ' Cache idiom used throughout: CustomCondition runs only while the CFNotSet_ flag is
            ' still set, and clearing the flag afterwards makes every later check on the same
            ' object reuse the stored CF_ value instead of evaluating again.
            If winProps.CFNotSet_A11I547Clt Then
                winProps.CF_A11I547Clt = CustomCondition("A11I547Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I547Clt = False
            End If
            exclude = Not winProps.CF_A11I547Clt
        End If
        If exclude Then
            ' rc is only ever lowered here, so a rule that does not fire leaves the incoming value
            ' untouched.
            rc = False
            AddHistoryLogEntryFilterRule(57750, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        ' Rule 57751 covers assembly 16 and picks its condition by product type: Camber uses
        ' A11I547Crt, CamberArched uses A11I548Crt, Lite uses A11I549Crt and LiteArched uses
        ' A11I550Crt. Example: assembly 16, type Lite, A11I549Crt False makes the Camber and
        ' CamberArched tests fail, then the Lite test evaluates A11I549Crt, excludes the
        ' instruction and logs 57751.
        exclude = AssemblyID = 16 AndAlso winProps.iPType = ProductTypes.Camber
        If exclude Then
            If winProps.CFNotSet_A11I547Crt Then
                winProps.CF_A11I547Crt = CustomCondition("A11I547Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I547Crt = False
            End If
            exclude = Not winProps.CF_A11I547Crt
        End If
        ' The guard stops a later branch from overwriting an exclusion already found. When an
        ' earlier product type matched but its condition held, the later branches still run, but
        ' their product-type tests fail and no further condition is evaluated.
        If Not exclude Then
            exclude = AssemblyID = 16 AndAlso winProps.iPType = ProductTypes.CamberArched
            If exclude Then
                If winProps.CFNotSet_A11I548Crt Then
                    winProps.CF_A11I548Crt = CustomCondition("A11I548Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I548Crt = False
                End If
                exclude = Not winProps.CF_A11I548Crt
            End If
        End If
        If Not exclude Then
            exclude = AssemblyID = 16 AndAlso winProps.iPType = ProductTypes.Lite
            If exclude Then
                If winProps.CFNotSet_A11I549Crt Then
                    winProps.CF_A11I549Crt = CustomCondition("A11I549Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I549Crt = False
                End If
                exclude = Not winProps.CF_A11I549Crt
            End If
        End If
        If Not exclude Then
            exclude = AssemblyID = 16 AndAlso winProps.iPType = ProductTypes.LiteArched
            If exclude Then
                If winProps.CFNotSet_A11I550Crt Then
                    winProps.CF_A11I550Crt = CustomCondition("A11I550Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I550Crt = False
                End If
                exclude = Not winProps.CF_A11I550Crt
            End If
        End If
        ' A call can log 57750 and 57751 only for different assembly IDs, because the two rules
        ' test 15 and 16 respectively.
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(57751, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        ' Rule 57752 handles FCPCamberSet. Assembly 15 uses A11I547Clt and assembly 16 uses
        ' A11I547Crt. For assembly 15 the value was already cached by rule 57750, so no new
        ' evaluation happens. If that value is False, both 57750 and 57752 are logged in the same
        ' call.
        exclude = AssemblyID = 15 AndAlso winProps.iPType = ProductTypes.FCPCamberSet
        If exclude Then
            If winProps.CFNotSet_A11I547Clt Then
                winProps.CF_A11I547Clt = CustomCondition("A11I547Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I547Clt = False
            End If
            exclude = Not winProps.CF_A11I547Clt
        End If
        If Not exclude Then
            exclude = AssemblyID = 16 AndAlso winProps.iPType = ProductTypes.FCPCamberSet
            If exclude Then
                If winProps.CFNotSet_A11I547Crt Then
                    winProps.CF_A11I547Crt = CustomCondition("A11I547Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I547Crt = False
                End If
                exclude = Not winProps.CF_A11I547Crt
            End If
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(57752, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        ' Returns False if any of the three rules fired, otherwise the rc the caller passed in.
        Return rc
    End Function
    ''' <summary>
    ''' Lowers the incoming rc under a single rule, logged as 57576, using the winProps cache shared
    ''' with the caller.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case16_R66010(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, winProps As WindowInfo_WNAIE16) As Boolean
        If winProps.CFNotSet_AcI532Chngw Then
            winProps.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI532Chngw = False
        End If
        ' Exclusion needs both AcI532Chngw and AcI532Cwhng to be False. The second condition is
        ' evaluated only when the first is False, so a True first result saves the second
        ' CustomCondition call.
        Dim exclude As Boolean = Not winProps.CF_AcI532Chngw
        If exclude Then
            If winProps.CFNotSet_AcI532Cwhng Then
                winProps.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI532Cwhng = False
            End If
            exclude = Not winProps.CF_AcI532Cwhng
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(57576, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Keeps the instruction only when the fire-rated-door answer read from a fresh
    ''' WindowInfo_WNAIE244 equals "Yes".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case244(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim w = New WindowInfo_WNAIE244(SourceWindow)
        ' Any other value excludes and logs rule 42961. In Visual Basic a Nothing string compares
        ' equal to an empty string, so an unanswered question also excludes.
        If w.QV2_UnitType_FireRatedDoorAnswer <> "Yes" Then
            rc = False
            AddHistoryLogEntryFilterRule(42961, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Rule 7351 excludes some assembly IDs when a paired condition is False. IDs 29 and 164 use
    ''' A11I481Cas, 48 and 165 use A11I482Cas, and 49 and 166 use A11I483Cas.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case203(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim w = New WindowInfo_WNAIE203(SourceWindow)
        ' Since AssemblyID holds one value, at most one branch reaches CustomCondition. Example:
        ' ID 165 with A11I482Cas False fails the 29, 48, 49 and 164 tests, then evaluates
        ' A11I482Cas and excludes.
        Dim exclude As Boolean = AssemblyID = 29
        If exclude Then
            If w.CFNotSet_A11I481Cas Then
                w.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I481Cas = False
            End If
            exclude = Not w.CF_A11I481Cas
        End If
        If Not exclude Then
            exclude = AssemblyID = 48
            If exclude Then
                If w.CFNotSet_A11I482Cas Then
                    w.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    w.CFNotSet_A11I482Cas = False
                End If
                exclude = Not w.CF_A11I482Cas
            End If
        End If
        If Not exclude Then
            exclude = AssemblyID = 49
            If exclude Then
                If w.CFNotSet_A11I483Cas Then
                    w.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    w.CFNotSet_A11I483Cas = False
                End If
                exclude = Not w.CF_A11I483Cas
            End If
        End If
        If Not exclude Then
            exclude = AssemblyID = 164
            If exclude Then
                If w.CFNotSet_A11I481Cas Then
                    w.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    w.CFNotSet_A11I481Cas = False
                End If
                exclude = Not w.CF_A11I481Cas
            End If
        End If
        If Not exclude Then
            exclude = AssemblyID = 165
            If exclude Then
                If w.CFNotSet_A11I482Cas Then
                    w.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    w.CFNotSet_A11I482Cas = False
                End If
                exclude = Not w.CF_A11I482Cas
            End If
        End If
        If Not exclude Then
            exclude = AssemblyID = 166
            If exclude Then
                If w.CFNotSet_A11I483Cas Then
                    w.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    w.CFNotSet_A11I483Cas = False
                End If
                exclude = Not w.CF_A11I483Cas
            End If
        End If
        ' Assembly IDs outside the six listed never enter a branch, so rc stays True for them.
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(7351, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Rule 43116 keeps the instruction only when ICAP263 is True, AcI45C1 is False, ICAP509 is
    ''' True and iPType is not 1; any other combination excludes it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case513(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim w = New WindowInfo_WNAIE513(SourceWindow)
        If w.CFNotSet_ICAP263 Then
            w.CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_ICAP263 = False
        End If
        ' The tests run in order and each runs only while nothing has excluded yet. Example:
        ' ICAP263 False excludes at once, and AcI45C1 and ICAP509 are never evaluated.
        Dim exclude As Boolean = Not w.CF_ICAP263
        If Not exclude Then
            If w.CFNotSet_AcI45C1 Then
                w.CF_AcI45C1 = CustomCondition("AcI45C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_AcI45C1 = False
            End If
            ' Unlike the other checks, this condition excludes when it is True.
            exclude = w.CF_AcI45C1
        End If
        If Not exclude Then
            If w.CFNotSet_ICAP509 Then
                w.CF_ICAP509 = CustomCondition("ICAP509", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_ICAP509 = False
            End If
            exclude = Not w.CF_ICAP509
        End If
        If Not exclude Then
            ' The product-type test is reached only after all three conditions have passed.
            exclude = w.iPType = 1
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(43116, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Rule 58434 excludes when AcI45C1 is True. When AcI45C1 is False, it excludes a non-type-1
    ''' window that has a wood exterior frame together with the "No Door Stopper" moulding answer.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case509(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim w = New WindowInfo_WNAIE509(SourceWindow)
        If w.CFNotSet_AcI45C1 Then
            w.CF_AcI45C1 = CustomCondition("AcI45C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_AcI45C1 = False
        End If
        Dim exclude As Boolean = w.CF_AcI45C1
        If Not exclude Then
            ' All three facts must hold. AndAlso means the moulding answer is read only when the
            ' first two are already True.
            exclude = w.iPType <> 1 AndAlso w.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood"
            exclude = exclude AndAlso w.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper"
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(58434, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Applies four independent rules: 33212, 43522, 58445 and 64512. Each is evaluated whatever
    ''' the earlier ones decided. Every rule that fires logs its own entry, so one call can record
    ''' several entries while still returning a single False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case514(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim w = New WindowInfo_WNAIE514(SourceWindow)
        If w.CFNotSet_A11I517C2 Then
            w.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_A11I517C2 = False
        End If
        ' Rule 33212 excludes only when A11I517C2, C3 and C4 are all False. A True result stops
        ' the chain before the remaining conditions are evaluated.
        Dim exclude As Boolean = Not w.CF_A11I517C2
        If exclude Then
            If w.CFNotSet_A11I517C3 Then
                w.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I517C3 = False
            End If
            exclude = Not w.CF_A11I517C3
        End If
        If exclude Then
            If w.CFNotSet_A11I517C4 Then
                w.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I517C4 = False
            End If
            exclude = Not w.CF_A11I517C4
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(33212, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        If w.CFNotSet_ICAP263 Then
            w.CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_ICAP263 = False
        End If
        ' Rule 43522 excludes when ICAP263 is False, or when it is True but ICAP510 is False.
        ' ICAP510 is evaluated only in the second case.
        exclude = Not w.CF_ICAP263
        If Not exclude Then
            If w.CFNotSet_ICAP510 Then
                w.CF_ICAP510 = CustomCondition("ICAP510", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_ICAP510 = False
            End If
            exclude = Not w.CF_ICAP510
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(43522, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        If w.CFNotSet_A11I519Cf Then
            w.CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_A11I519Cf = False
        End If
        ' Rule 58445 excludes when (A11I519Cf is False and A11I520Csa is True) or (A11I519Csa is
        ' True and A11I520Cf is False). Example: A11I519Cf True skips the first pair; A11I519Csa
        ' True with A11I520Cf False then excludes.
        exclude = Not w.CF_A11I519Cf
        If exclude Then
            If w.CFNotSet_A11I520Csa Then
                w.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I520Csa = False
            End If
            exclude = w.CF_A11I520Csa
        End If
        If Not exclude Then
            If w.CFNotSet_A11I519Csa Then
                w.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I519Csa = False
            End If
            exclude = w.CF_A11I519Csa
            If exclude Then
                If w.CFNotSet_A11I520Cf Then
                    w.CF_A11I520Cf = CustomCondition("A11I520Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    w.CFNotSet_A11I520Cf = False
                End If
                exclude = Not w.CF_A11I520Cf
            End If
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(58445, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        If w.CFNotSet_AcI45C1 Then
            w.CF_AcI45C1 = CustomCondition("AcI45C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_AcI45C1 = False
        End If
        ' Rule 64512 excludes whenever AcI45C1 is True, independent of the rules above.
        exclude = w.CF_AcI45C1
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(64512, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Follows the same rule sequence as Case514, but it logs different rule numbers, its second
    ''' rule tests ICAP263 alone, and it adds a final moulding and frame-material rule, 66128.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case510(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim w = New WindowInfo_WNAIE510(SourceWindow)
        If w.CFNotSet_A11I517C2 Then
            w.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_A11I517C2 = False
        End If
        ' Rule 33215 excludes when A11I517C2, C3 and C4 are all False, evaluated lazily in that
        ' order.
        Dim exclude As Boolean = Not w.CF_A11I517C2
        If exclude Then
            If w.CFNotSet_A11I517C3 Then
                w.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I517C3 = False
            End If
            exclude = Not w.CF_A11I517C3
        End If
        If exclude Then
            If w.CFNotSet_A11I517C4 Then
                w.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I517C4 = False
            End If
            exclude = Not w.CF_A11I517C4
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(33215, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        If w.CFNotSet_ICAP263 Then
            w.CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_ICAP263 = False
        End If
        ' Rule 58435 excludes whenever ICAP263 is False, with no further condition.
        exclude = Not w.CF_ICAP263
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(58435, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        If w.CFNotSet_A11I519Cf Then
            w.CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_A11I519Cf = False
        End If
        ' Rule 58444 uses the same two-pair test as rule 58445 in Case514: (not A11I519Cf and
        ' A11I520Csa) or (A11I519Csa and not A11I520Cf).
        exclude = Not w.CF_A11I519Cf
        If exclude Then
            If w.CFNotSet_A11I520Csa Then
                w.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I520Csa = False
            End If
            exclude = w.CF_A11I520Csa
        End If
        If Not exclude Then
            If w.CFNotSet_A11I519Csa Then
                w.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I519Csa = False
            End If
            exclude = w.CF_A11I519Csa
            If exclude Then
                If w.CFNotSet_A11I520Cf Then
                    w.CF_A11I520Cf = CustomCondition("A11I520Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    w.CFNotSet_A11I520Cf = False
                End If
                exclude = Not w.CF_A11I520Cf
            End If
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(58444, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        If w.CFNotSet_AcI45C1 Then
            w.CF_AcI45C1 = CustomCondition("AcI45C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_AcI45C1 = False
        End If
        ' Rule 64513 excludes whenever AcI45C1 is True.
        exclude = w.CF_AcI45C1
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(64513, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        ' Rule 66128 excludes whenever the moulding answer is "No Door Stopper" and the exterior
        ' frame is "Wood". Unlike Case509, there is no product-type test and AcI45C1 does not gate
        ' it. In this class, QV2 holds the moulding answer and QV3 holds the frame material.
        exclude = w.QV2_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper"
        exclude = exclude AndAlso w.QV3_Frame_ExteriorFrameMaterialAnswer = "Wood"
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(66128, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Applies four independent rules: 33221, 58436, 58443 and 64514. Each rule that fires lowers
    ''' rc and logs its own entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case515(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim w = New WindowInfo_WNAIE515(SourceWindow)
        If w.CFNotSet_A11I517C3 Then
            w.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_A11I517C3 = False
        End If
        ' Rule 33221 excludes when both A11I517C3 and A11I517C4 are False. Unlike Case514 and
        ' Case510, A11I517C2 plays no part.
        Dim exclude As Boolean = Not w.CF_A11I517C3
        If exclude Then
            If w.CFNotSet_A11I517C4 Then
                w.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I517C4 = False
            End If
            exclude = Not w.CF_A11I517C4
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(33221, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        If w.CFNotSet_ICAP263 Then
            w.CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_ICAP263 = False
        End If
        ' Rule 58436 excludes when ICAP263 is False, or when ICAP263 is True and ICAP511 is False.
        exclude = Not w.CF_ICAP263
        If Not exclude Then
            If w.CFNotSet_ICAP511 Then
                w.CF_ICAP511 = CustomCondition("ICAP511", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_ICAP511 = False
            End If
            exclude = Not w.CF_ICAP511
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(58436, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        If w.CFNotSet_A11I521Csa Then
            w.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_A11I521Csa = False
        End If
        ' Rule 58443 excludes when (A11I521Csa is True and A11I520Cf is False) or (A11I520Csa is
        ' True and A11I521Cf is False). Example: A11I521Csa False skips the first pair, then
        ' A11I520Csa True with A11I521Cf False excludes.
        exclude = w.CF_A11I521Csa
        If exclude Then
            If w.CFNotSet_A11I520Cf Then
                w.CF_A11I520Cf = CustomCondition("A11I520Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I520Cf = False
            End If
            exclude = Not w.CF_A11I520Cf
        End If
        If Not exclude Then
            If w.CFNotSet_A11I520Csa Then
                w.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                w.CFNotSet_A11I520Csa = False
            End If
            exclude = w.CF_A11I520Csa
            If exclude Then
                If w.CFNotSet_A11I521Cf Then
                    w.CF_A11I521Cf = CustomCondition("A11I521Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    w.CFNotSet_A11I521Cf = False
                End If
                exclude = Not w.CF_A11I521Cf
            End If
        End If
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(58443, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        If w.CFNotSet_AcI45C1 Then
            w.CF_AcI45C1 = CustomCondition("AcI45C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            w.CFNotSet_AcI45C1 = False
        End If
        ' Rule 64514 excludes whenever AcI45C1 is True. Its result is evaluated here for the first
        ' time in this call, since no earlier rule in this method uses it.
        exclude = w.CF_AcI45C1
        If exclude Then
            rc = False
            AddHistoryLogEntryFilterRule(64514, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return rc
    End Function
End Class
