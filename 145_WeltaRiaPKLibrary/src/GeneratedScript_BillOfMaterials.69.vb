' Decides, for each case number, whether one bill-of-materials assembly instruction is kept, by
' reading one window's product type, series and question answers. Every function wraps
' SourceWindow in its own WindowInfo_WNAIE object, starts the result at True and runs its rules in
' a fixed order. A rule that matches sets the result to False and calls the inherited
' AddHistoryLogEntryFilterRule with a rule number, the result as text, and the assembly and
' instruction IDs. Cases 236 and 661 differ: they force False first, then set True again when a
' question rule matches. Some cases fetch inherited CustomCondition results lazily through paired
' CF_ and CFNotSet_ members on the info object.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "CSAssemblyInstructionFiltering Method"


    ''' <summary>
    ''' The result is True only when the style answer picked by the ShortDescriptionIDList test is
    ''' "Executive Panel" or "Dynastie Moulding Pattern"; every other input returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case236(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim RuleResult As Boolean
        ' Every style answer below is read from this info object, never from SourceWindow
        ' directly.
        Dim SourceWindowInfo As New WindowInfo_WNAIE236(SourceAWindow)

        'get the default calculation value of the Instruction and add it to the history log
        RuleResult = True
        ' RuleResult was just set to the constant True, so this block runs on every call:
        ' ReturnValue always drops to False and rule 7594 is always logged, and only the question
        ' checks below can lift it back to True.
        If RuleResult Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(7594, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        ' Four alternatives are tried in order, each only while none has matched yet. Whether ID
        ' 21 is in the inherited ShortDescriptionIDList picks the answer that is read: without it
        ' the door slab style, with it the sidelite style. For any one list, only two of the four
        ' can ever be true.
        RuleResult = Not ShortDescriptionIDList.Contains(21) AndAlso SourceWindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel"
        If Not RuleResult Then
            RuleResult = ShortDescriptionIDList.Contains(21) AndAlso SourceWindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel"
        End If
        If Not RuleResult Then
            ' Example: the list lacks 21 and the door style is "Dynastie Moulding Pattern". The
            ' first test fails on the style and the second fails because the list lacks 21, so
            ' this third test decides and makes RuleResult True.
            RuleResult = Not ShortDescriptionIDList.Contains(21) AndAlso SourceWindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern"
        End If
        If Not RuleResult Then
            RuleResult = ShortDescriptionIDList.Contains(21) AndAlso SourceWindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern"
        End If
        ' This comes after the forced False, so a match overrides it. The entry is logged as
        ' QuestionValueActivity, not as the RuleValueActivity of the default entry.
        If RuleResult Then
            ReturnValue = True
            AddHistoryLogEntryFilterRule(7595, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.QuestionValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' The same forced-False-then-raise pattern as case 236, but the test is a numeric range on the
    ''' U-value of whichever panel matches the product type.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case661(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim RuleResult As Boolean
        Dim SourceWindowInfo As New WindowInfo_WNAIE661(SourceAWindow)

        'get the default calculation value of the Instruction and add it to the history log
        RuleResult = True
        ' Always runs, since RuleResult is the constant True: ReturnValue drops to False and rule
        ' 55874 is logged before any value is checked.
        If RuleResult Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(55874, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        ' Door branch: any product type other than Sidelite passes when the door U-value lies in
        ' the range (0, 9999]. Example: 1.8 passes, 9999.0 passes, and 10000.0 fails here; 0.0
        ' passes this line but fails the greater-than-zero test on the next.
        RuleResult = SourceWindowInfo.iPType <> WeltaRia.ProductTypes.Sidelite AndAlso SourceWindowInfo.QV2_DoorPanel_UvaluemetricFloatValue <= 9999.0F
        RuleResult = RuleResult AndAlso SourceWindowInfo.QV2_DoorPanel_UvaluemetricFloatValue > 0.0F
        ' The sidelite branch runs only when the door branch failed. Its type test is the opposite
        ' of the door one, so at most one branch can succeed. For a sidelite, the door U-value is
        ' never looked at.
        If Not RuleResult Then
            RuleResult = SourceWindowInfo.iPType = WeltaRia.ProductTypes.Sidelite AndAlso SourceWindowInfo.QV4_SidelitePanel_SideliteUvaluemetricFloatValue <= 9999.0F
            RuleResult = RuleResult AndAlso SourceWindowInfo.QV4_SidelitePanel_SideliteUvaluemetricFloatValue > 0.0F
        End If
        ' A value in range for the matching panel overrides the forced False, and this is logged
        ' as rule 55841.
        If RuleResult Then
            ReturnValue = True
            AddHistoryLogEntryFilterRule(55841, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.QuestionValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Starts at True and turns False only when the panel that matches the product type has a style
    ''' that is neither "Executive Panel" nor "Dynastie Moulding Pattern".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case596(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE596(SourceAWindow)

        ' Non-sidelite types test the door slab style. The outer test lets "Executive Panel"
        ' through and the nested If lets "Dynastie Moulding Pattern" through, so either style
        ' keeps True. Example: any other door style returns False and logs rule 48454.
        If SourceWindowInfo.iPType <> WeltaRia.ProductTypes.Sidelite AndAlso SourceWindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel" Then
            If SourceWindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" Then
                ReturnValue = False
                AddHistoryLogEntryFilterRule(48454, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
            End If
        End If

        ' Sidelites test their own style with the same two exceptions. The type tests here and
        ' above are opposite, so only one of the two blocks can ever run.
        If SourceWindowInfo.iPType = WeltaRia.ProductTypes.Sidelite AndAlso SourceWindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel" Then
            If SourceWindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" Then
                ReturnValue = False
                AddHistoryLogEntryFilterRule(48455, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
            End If
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Turns False for any product whose sPType contains "Sliding", and for any product of type
    ''' Window.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case517(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE517(SourceAWindow)

        ' IsNullOrEmpty guards IndexOf against a Nothing sPType. The match ignores case and may
        ' sit anywhere in the string, so "Patio sliding" matches.
        If (Not String.IsNullOrEmpty(SourceWindowInfo.sPType) AndAlso SourceWindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53167, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        ' This is independent of the sliding check. Both rules can match and both are logged, but
        ' the result is False either way.
        If SourceWindowInfo.iPType = WeltaRia.ProductTypes.Window Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53911, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Keeps True only when the sill extension has an answer other than "Unanswered" or "None" and
    ''' the swing orientation is "Outswing".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case665(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE665(SourceAWindow)

        ' The three alternatives are joined with OrElse, and any one of them excludes. Example: an
        ' answered extension with a swing of "Inswing" still returns False, through the third
        ' test.
        If SourceWindowInfo.QV2_Frame_SillExtensionAnswer = "Unanswered" OrElse SourceWindowInfo.QV2_Frame_SillExtensionAnswer = "None" OrElse SourceWindowInfo.QV4_UnitType_SwingOrientationAnswer <> "Outswing" Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(57202, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' The same conditions as case 665. Only the logged rule number differs (57203 instead of
    ''' 57202), so editing one case leaves the other unchanged.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case666(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE666(SourceAWindow)

        If SourceWindowInfo.QV2_Frame_SillExtensionAnswer = "Unanswered" OrElse SourceWindowInfo.QV2_Frame_SillExtensionAnswer = "None" OrElse SourceWindowInfo.QV4_UnitType_SwingOrientationAnswer <> "Outswing" Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(57203, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' The inverse of the sliding rule used elsewhere, and it reads sBasePType rather than sPType:
    ''' only a base type that contains "Sliding" keeps True.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case812(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE812(SourceAWindow)

        ' The whole test in parentheses is compared with False, so the rule matches when
        ' sBasePType is Nothing, is empty, or lacks "Sliding", in any case. Example: an empty base
        ' type returns False and logs rule 68754.
        If (Not String.IsNullOrEmpty(SourceWindowInfo.sBasePType) AndAlso SourceWindowInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) = False Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(68754, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Identical logic to case 812 on sBasePType, logging rule 68755.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case813(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE813(SourceAWindow)

        If (Not String.IsNullOrEmpty(SourceWindowInfo.sBasePType) AndAlso SourceWindowInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) = False Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(68755, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Identical logic to cases 812 and 813, logging rule 68756.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case811(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE811(SourceAWindow)

        If (Not String.IsNullOrEmpty(SourceWindowInfo.sBasePType) AndAlso SourceWindowInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) = False Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(68756, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Three independent exclusion rules: a sliding sPType, the Window product type, and series 20
    ''' or the FrenchDoor type.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case519(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE519(SourceAWindow)

        ' The null guard and the case-insensitive search are the same as in case 517; only the
        ' logged rule number differs.
        If (Not String.IsNullOrEmpty(SourceWindowInfo.sPType) AndAlso SourceWindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53176, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        If SourceWindowInfo.iPType = WeltaRia.ProductTypes.Window Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53908, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        ' These rules do not exclude each other, so one call can write up to three log entries
        ' while still returning False only once.
        If SourceWindowInfo.iSeriesID = 20 OrElse SourceWindowInfo.iPType = WeltaRia.ProductTypes.FrenchDoor Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(70667, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Excludes when all three custom conditions A11I517C2, C3 and C4 are False, and separately
    ''' when sPType contains "Sliding".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case520(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow

        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim RuleResult As Boolean
        Dim SourceWindowInfo As New WindowInfo_WNAIE520(SourceAWindow)

        ' Custom conditions are fetched lazily. CustomCondition runs only while the CFNotSet flag
        ' is still True, and the flag is then cleared, so later reads of CF_ on this same object
        ' reuse the stored result instead of calling again.
        If SourceWindowInfo.CFNotSet_A11I517C2 Then
            SourceWindowInfo.CF_A11I517C2 = CustomCondition("A11I517C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            SourceWindowInfo.CFNotSet_A11I517C2 = False
        End If
        ' RuleResult stays True only while every condition so far is False. Each later condition
        ' is fetched only inside If RuleResult, so a True C2 means C3 and C4 are never computed.
        RuleResult = Not SourceWindowInfo.CF_A11I517C2
        If RuleResult Then
            If SourceWindowInfo.CFNotSet_A11I517C3 Then
                SourceWindowInfo.CF_A11I517C3 = CustomCondition("A11I517C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                SourceWindowInfo.CFNotSet_A11I517C3 = False
            End If
            RuleResult = Not SourceWindowInfo.CF_A11I517C3
        End If
        ' Example: C2 False and C3 True leaves RuleResult False, so C4 is skipped and no 42605
        ' entry is written.
        If RuleResult Then
            If SourceWindowInfo.CFNotSet_A11I517C4 Then
                SourceWindowInfo.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                SourceWindowInfo.CFNotSet_A11I517C4 = False
            End If
            RuleResult = Not SourceWindowInfo.CF_A11I517C4
        End If
        ' All three conditions were False, so the instruction is excluded and rule 42605 is
        ' logged.
        If RuleResult Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(42605, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        ' The sliding check runs whatever the custom conditions returned, and it can exclude on
        ' its own.
        If (Not String.IsNullOrEmpty(SourceWindowInfo.sPType) AndAlso SourceWindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53177, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If


        Return ReturnValue

    End Function


    ''' <summary>
    ''' The same lazy, short-circuit chain as case 520, but it starts at C3 and leaves out C2.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case521(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim RuleResult As Boolean
        Dim SourceWindowInfo As New WindowInfo_WNAIE521(SourceAWindow)

        ' C3 is fetched first here, so a True C3 means C4 is never evaluated in this call.
        If SourceWindowInfo.CFNotSet_A11I517C3 Then
            SourceWindowInfo.CF_A11I517C3 = CustomCondition("A11I517C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            SourceWindowInfo.CFNotSet_A11I517C3 = False
        End If
        RuleResult = Not SourceWindowInfo.CF_A11I517C3
        If RuleResult Then
            If SourceWindowInfo.CFNotSet_A11I517C4 Then
                SourceWindowInfo.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                SourceWindowInfo.CFNotSet_A11I517C4 = False
            End If
            RuleResult = Not SourceWindowInfo.CF_A11I517C4
        End If
        ' Both C3 and C4 were False, so the instruction is excluded and rule 42607 is logged.
        If RuleResult Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(42607, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        ' An independent sliding check on sPType, logging rule 53178.
        If (Not String.IsNullOrEmpty(SourceWindowInfo.sPType) AndAlso SourceWindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53178, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Only custom condition C4 is consulted, followed by the usual sliding check.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case522(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim RuleResult As Boolean
        Dim SourceWindowInfo As New WindowInfo_WNAIE522(SourceAWindow)

        ' Lazy fetch: CustomCondition runs only if the flag shows C4 has not yet been stored on
        ' this info object.
        If SourceWindowInfo.CFNotSet_A11I517C4 Then
            SourceWindowInfo.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            SourceWindowInfo.CFNotSet_A11I517C4 = False
        End If
        ' A False C4 excludes and logs rule 42608; a True C4 leaves the result to the sliding
        ' check alone.
        RuleResult = Not SourceWindowInfo.CF_A11I517C4
        If RuleResult Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(42608, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        If (Not String.IsNullOrEmpty(SourceWindowInfo.sPType) AndAlso SourceWindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53179, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Four independent exclusion rules: a sliding sPType, the Window type, an assembly-specific
    ''' sidelite option, and series 20 or the FrenchDoor type.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case619(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE619(SourceAWindow)

        If (Not String.IsNullOrEmpty(SourceWindowInfo.sPType) AndAlso SourceWindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53174, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        If SourceWindowInfo.iPType = WeltaRia.ProductTypes.Window Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53907, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        ' This tests the AssemblyID parameter itself, so the rule applies only when called for
        ' assembly 52 with the answer "Full Lite". For any other assembly ID the answer is
        ' ignored.
        If AssemblyID = 52 AndAlso SourceWindowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(57594, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        ' The same series and FrenchDoor test as case 519, logging rule 70662.
        If SourceWindowInfo.iSeriesID = 20 OrElse SourceWindowInfo.iPType = WeltaRia.ProductTypes.FrenchDoor Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(70662, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Has a single rule: a case-insensitive "Sliding" anywhere in sPType excludes. A Nothing or
    ''' empty sPType keeps True.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case621(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE621(SourceAWindow)

        If (Not String.IsNullOrEmpty(SourceWindowInfo.sPType) AndAlso SourceWindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53175, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Like case 519, but the last rule tests only series 20 and leaves out the FrenchDoor type.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case456(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim SourceWindowInfo As New WindowInfo_WNAIE456(SourceAWindow)

        If (Not String.IsNullOrEmpty(SourceWindowInfo.sPType) AndAlso SourceWindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53183, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        If SourceWindowInfo.iPType = WeltaRia.ProductTypes.Window Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53910, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        ' Unlike cases 519 and 619, a FrenchDoor outside series 20 is not excluded here.
        If SourceWindowInfo.iSeriesID = 20 Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(70666, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' The same three-condition custom chain and sliding check as case 520, with different logged
    ''' rule numbers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case457(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim ReturnValue As Boolean 'Final result of this method

        Dim SourceAWindow As WeltaRia.AWindow


        'initialize ReturnValue to the default value defined in the BOM Assembly Instruction
        ReturnValue = True

        'initialize source window info object
        SourceAWindow = SourceWindow
        Dim RuleResult As Boolean
        Dim SourceWindowInfo As New WindowInfo_WNAIE457(SourceAWindow)

        ' The lazy fetch and the short-circuit order match case 520, and C2 is evaluated first.
        If SourceWindowInfo.CFNotSet_A11I517C2 Then
            SourceWindowInfo.CF_A11I517C2 = CustomCondition("A11I517C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            SourceWindowInfo.CFNotSet_A11I517C2 = False
        End If
        RuleResult = Not SourceWindowInfo.CF_A11I517C2
        If RuleResult Then
            If SourceWindowInfo.CFNotSet_A11I517C3 Then
                SourceWindowInfo.CF_A11I517C3 = CustomCondition("A11I517C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                SourceWindowInfo.CFNotSet_A11I517C3 = False
            End If
            RuleResult = Not SourceWindowInfo.CF_A11I517C3
        End If
        If RuleResult Then
            If SourceWindowInfo.CFNotSet_A11I517C4 Then
                SourceWindowInfo.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                SourceWindowInfo.CFNotSet_A11I517C4 = False
            End If
            RuleResult = Not SourceWindowInfo.CF_A11I517C4
        End If
        ' C2, C3 and C4 were all False, so the result becomes False and rule 27040 is logged.
        If RuleResult Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(27040, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        ' The sliding rule applies after the custom chain and can still turn the result False when
        ' the chain did not.
        If (Not String.IsNullOrEmpty(SourceWindowInfo.sPType) AndAlso SourceWindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(53184, CStr(ReturnValue), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleValueActivity, NonCS_BillOfMaterials.BomHistoryTargets.InstructionRuleResult)
        End If

        Return ReturnValue

    End Function


#End Region


End Class
