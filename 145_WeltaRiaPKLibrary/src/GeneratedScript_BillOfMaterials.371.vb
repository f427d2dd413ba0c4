' Works out bill-of-materials instruction values for a window assembly and returns each as a
' string. Each GetWindowInstructionValue_CaseNNN function binds a BOMRule to the window, its
' parent wrapping and grille app. It then tests rule conditions against answer values and custom
' conditions, and builds the result. The actions of the longer rules sit in _Rnnnnn helpers, which
' take the running result plus the shared rule, window-info and attributes objects and return the
' new string. Custom conditions are computed lazily: a CFNotSet_ flag records whether the matching
' CF_ value has been filled yet. Every action writes a history entry holding the value as it
' stands after that action.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Picks exactly one of two actions for case 497: the panel-width derivation (rule 80016) or a
    ''' copy of the existing head stopper 1 length (rule 80018). Rule 80016 applies when the
    ''' moulding answer is not "No Multipurpose Moulding" or A11I519Cfd is False. Rule 80018 applies
    ''' when the answer equals that text and A11I519Cfd is True. The two tests are logical
    ''' complements, so for a given answer and condition value one helper always supplies the
    ''' result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case497(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Assigning to the function name sets the starting result to empty; this value is what the
        ' first chosen helper receives as rc.
        GetWindowInstructionValue_Case497 = String.Empty
        Dim ParentWindow As WeltaRia.AWindow = SourceWindow
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

        ' ParentWindow is dereferenced with no Nothing check, so the caller must pass a real
        ' window.
        ParentWrapping = ParentWindow.ParentWrapping
        GrilleApp = ParentWindow.Grilleapp

        ' One BOMRule instance serves every rule in this function; SetMainProperties re-stamps it
        ' with each rule number before that rule's variables are read through it.
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = ParentWindow
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp

        Dim bRuleApplies As Boolean
        ' winProps supplies the answer values and the CF_/CFNotSet_ pairs that cache
        ' custom-condition results, so a condition tested by both rules here is evaluated at most
        ' once.
        Dim winProps As New WindowInfo_WNAIV497(ParentWindow)
        ' The attributes object pairs the source window with the assembly id and is handed to
        ' every CustomCondition and GetOtherAssemblyInstructionValue call.
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'CSRule Number:	80016
        'CSRule Desc:	Frame Head Stopper 1
        oRule.SetMainProperties(80016, 0, 0, 0, 0, 0)

        'Start of custom rule case 'Rule1_AssmblyNotEqualToAssembly_Self_Instruction_Value'
        '("Assembly", "Not Equal To","","", "", "None", 0, value, PrecedingOperator.None)
        'OrClause - Clause1_CSRuleVariable
        '("CSRule Variable", "equals","QV2_Frame_PVCMultipurposemouldingAnswer","No Multipurpose Moulding", "", "None", 0, value, PrecedingOperator.None)
        bRuleApplies = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.SingleValueList, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Attributes, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
        ' This is the second operand of the OR. A11I519Cfd is computed only when the answer equals
        ' "No Multipurpose Moulding", because otherwise the rule already applies.
        If bRuleApplies = False Then
            If winProps.CFNotSet_A11I519Cfd = True Then
                winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cfd = False
            End If
            ' Inside the OR branch the rule applies only when the custom condition is False.
            bRuleApplies = (winProps.CF_A11I519Cfd = False)
        End If
        If bRuleApplies = True Then
            ' The current result goes in as rc and the helper's return value replaces it entirely.
            GetWindowInstructionValue_Case497 = GetWindowInstructionValue_Case497_R80016(AssemblyID, InstructionID, GetWindowInstructionValue_Case497, oRule, winProps, oAttributes)
        End If

        'CSRule Number:	80018
        'CSRule Desc:	Custom: Window Panel
        oRule.SetMainProperties(80018, 0, 0, 0, 0, 0)

        'Start of custom rule case 'Rule1_AssmblyNotEqualToAssembly_Self_Instruction_Value'
        '("Assembly", "Not Equal To","","", "", "None", 0, value, PrecedingOperator.None)
        '("CSRule Variable", "equals","QV2_Frame_PVCMultipurposemouldingAnswer","No Multipurpose Moulding", "", "None", 0, value, PrecedingOperator.None)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.SingleValueList, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Attributes, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding" Then
            ' The flag check guards against a second evaluation; if the first rule already
            ' computed A11I519Cfd, the cached value is reused here.
            If winProps.CFNotSet_A11I519Cfd = True Then
                winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cfd = False
            End If
            ' A11I519Cfd True together with the "No Multipurpose Moulding" answer is exactly the
            ' case rule 80016 rejected, so only one of the two helpers ever runs.
            If winProps.CF_A11I519Cfd = True Then
                ' Whatever the earlier rule left is passed in, although the helper overwrites it
                ' with its own lookup.
                GetWindowInstructionValue_Case497 = GetWindowInstructionValue_Case497_R80018(AssemblyID, InstructionID, GetWindowInstructionValue_Case497, oRule, winProps, oAttributes)
            End If
        End If
        '=================  Default case   ====================
    End Function
    ''' <summary>
    ''' Starts from the Unit assembly's Panel1Width and applies up to three adjustments, each under
    ''' its own custom condition. For example, width 30 with all conditions met and both hinge
    ''' conditions False gives 30 + 0.125 = 30.125, then + 1.5 = 31.625, then - 0.125 = 31.5. Each
    ''' step works on the value left by the previous one and logs its own history entry.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case497_R80016(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV497, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Both Singles are shared by all three actions; each FormatAsSingle call overwrites them,
        ' so no stale value carries from one action to the next.
        Dim sSingleValue As Single = 0
        Dim sValueToChangeBy As Single = 0

        '(80009) R5.00 SP4
        ''Start of action case ""
        If True Then
            Dim sCurrentAssembly As String = String.Empty

            'windows function
            sCurrentAssembly = Me.GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel1Width")

            ' The incoming rc is discarded here; every later adjustment in this helper starts from
            ' the looked-up panel width.
            rc = sCurrentAssembly

            ' The lookup is logged as a virtual function rule with the assembly and instruction
            ' names, so the history shows where the base value came from.
            Me.AddHistoryLogEntryVirtualFunctionRule(79994, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Unit", "Panel1Width")
        End If
        ''End of rule
        '***Start of rule action '80016'
        '("Action Linefeed","",0,LookupTableRuleMessages.<Undefined>,0,0, True, None, Return")
        '("Add Number To Instruction Value", 		".125", "79995", "",  False, ChangeNumberSignToNegative)
        If winProps.CFNotSet_A11I519Cac = True Then
            ' The custom condition is computed at most once per winProps object and stored with
            ' its flag cleared, so later checks read the stored result.
            winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Cac = False
        End If
        If winProps.CF_A11I519Cac = True Then
            Dim ChangeAmount As String

            ChangeAmount = ".125"
            ' AndAlso parses the change amount only after rc parses. Both must succeed for the
            ' arithmetic path; for example "30" and ".125" give 30.125.
            If Me.FormatAsSingle(rc, sSingleValue) = True AndAlso Me.FormatAsSingle(ChangeAmount, sValueToChangeBy) = True Then
                sSingleValue = sSingleValue + sValueToChangeBy
                rc = SingleToString(sSingleValue)
            Else
                ' When parsing fails, an empty rc becomes the error text built from m_sError with
                ' the action id and verb. A non-empty but non-numeric rc is replaced by the change
                ' amount string itself.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "79995", "add to")
                Else
                    rc = ChangeAmount
                End If
            End If

            ' The history entry is written whether the arithmetic or the fallback branch ran, and
            ' it records the resulting rc.
            Me.AddHistoryLogEntryStandardValueRule(79995, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, ".125")
        End If
        ''End of rule
        '***Start of rule action '80016'
        '("Action Linefeed","",0,LookupTableRuleMessages.<Undefined>,0,0, True, None, Return")
        '("Add Number To Instruction Value", 		"1.5", "79997", "",  False, ChangeNumberSignToNegative)
        If winProps.CFNotSet_A11I519Csa = True Then
            winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Csa = False
        End If
        ' This addition stacks on any earlier adjustment; if the previous step produced 30.125,
        ' this one yields 31.625.
        If winProps.CF_A11I519Csa = True Then
            Dim ChangeAmount As String

            ChangeAmount = "1.5"
            If Me.FormatAsSingle(rc, sSingleValue) = True AndAlso Me.FormatAsSingle(ChangeAmount, sValueToChangeBy) = True Then
                sSingleValue = sSingleValue + sValueToChangeBy
                rc = SingleToString(sSingleValue)
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "79997", "add to")
                Else
                    rc = ChangeAmount
                End If
            End If

            Me.AddHistoryLogEntryStandardValueRule(79997, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "1.5")
        End If
        ''End of rule
        '***Start of rule action '80016'
        '("Action Linefeed","",0,LookupTableRuleMessages.<Undefined>,0,0, True, None, Return")
        '("Subtract Number From Instruction Value", 		".125", "79996", "",  False, ChangeNumberSignToNegative)
        If winProps.CFNotSet_A11I519Csl = True Then
            winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Csl = False
        End If
        ' The subtraction needs A11I519Csl True and both hinge conditions False. IsHingedOnRightSL
        ' is evaluated only once the left-hinge check has come out False.
        If winProps.CF_A11I519Csl = True Then
            If winProps.CFNotSet_IsHingedOnLeftSL = True Then
                winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnLeftSL = False
            End If
            If winProps.CF_IsHingedOnLeftSL = False Then
                If winProps.CFNotSet_IsHingedOnRightSL = True Then
                    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnRightSL = False
                End If
                If winProps.CF_IsHingedOnRightSL = False Then
                    Dim ChangeAmount As String

                    ChangeAmount = ".125"
                    If Me.FormatAsSingle(rc, sSingleValue) = True AndAlso Me.FormatAsSingle(ChangeAmount, sValueToChangeBy) = True Then
                        ' The same parse rule applies as for the additions, but the amount is
                        ' subtracted; 31.625 becomes 31.5.
                        sSingleValue = sSingleValue - sValueToChangeBy
                        rc = SingleToString(sSingleValue)
                    Else
                        If rc.Length = 0 Then
                            ' The error text uses the verb "subtract from" so the message matches
                            ' the failed operation.
                            rc = String.Format(m_sError, "79996", "subtract from")
                        Else
                            rc = ChangeAmount
                        End If
                    End If

                    Me.AddHistoryLogEntryStandardValueRule(79996, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, ".125")
                End If
            End If
        End If
        ''End of rule
        Return rc

    End Function
    ''' <summary>
    ''' Replaces rc with the current assembly's "Frame Head Stopper 1 Length" instruction value and
    ''' logs the lookup. No arithmetic follows, so the looked-up string is returned as is.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case497_R80018(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV497, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        '(80009) R5.00 SP4
        ''Start of action case ""
        If True Then
            Dim sCurrentAssembly As String = String.Empty

            'windows function
            sCurrentAssembly = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Head Stopper 1 Length")

            ' The value passed in as rc has no effect on the result; only the lookup counts.
            rc = sCurrentAssembly

            Me.AddHistoryLogEntryVirtualFunctionRule(80021, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Head Stopper 1 Length")
        End If
        ''End of rule
        Return rc

    End Function
    ''' <summary>
    ''' Returns the Unit assembly's Panel1Width plus 0.25, with no conditions; for example 36
    ''' becomes 36.25. The lookup and the addition are logged as two separate history entries.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case971(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case971 = String.Empty
        Dim ParentWindow As WeltaRia.AWindow = SourceWindow
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

        ParentWrapping = ParentWindow.ParentWrapping
        GrilleApp = ParentWindow.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = ParentWindow
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp

        Dim sSingleValue As Single = 0
        Dim sValueToChangeBy As Single = 0
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '(3.0) R5.00 SP4
        ''Start of action case ""
        If True Then
            Dim sCurrentAssembly As String = String.Empty
            sCurrentAssembly = Me.GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel1Width")
            ' The lookup result goes straight into the function's return slot, which the following
            ' arithmetic then reads and rewrites.
            GetWindowInstructionValue_Case971 = sCurrentAssembly

            ' This entry records the raw panel width before the 0.25 is added.
            Me.AddHistoryLogEntryVirtualFunctionRule(73864, GetWindowInstructionValue_Case971, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Unit", "Panel1Width")

            Dim ChangeAmount As String
            ChangeAmount = "0.25"
            ' The result is returned only after both strings parse as Single; otherwise the
            ' fallback below decides the value.
            If Me.FormatAsSingle(GetWindowInstructionValue_Case971, sSingleValue) = True AndAlso Me.FormatAsSingle(ChangeAmount, sValueToChangeBy) = True Then
                sSingleValue = sSingleValue + sValueToChangeBy
                GetWindowInstructionValue_Case971 = SingleToString(sSingleValue)
            Else
                ' An empty lookup yields the formatted error text; a non-empty unparseable one is
                ' replaced by "0.25".
                If GetWindowInstructionValue_Case971.Length = 0 Then
                    GetWindowInstructionValue_Case971 = String.Format(m_sError, "73865", "add to")
                Else
                    GetWindowInstructionValue_Case971 = ChangeAmount
                End If
            End If

            Me.AddHistoryLogEntryStandardValueRule(73865, GetWindowInstructionValue_Case971, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "0.25")
        End If
        ''End of rule
        '=================  Default case   ====================
    End Function
    ''' <summary>
    ''' Builds a weatherstrip instruction status string in four ordered steps, each able to
    ''' overwrite or extend the last. First, a lookup gives the base code. PVC Direct Set with
    ''' A11I519Cfx True replaces it with "COMP". A11I519Cfd True then replaces it with "FX". Rule
    ''' 43388 can append "-C", and rule 61168 can append "+P". For example, a window meeting the FX,
    ''' -C and +P conditions returns "FX-C+P".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case493(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case493 = String.Empty
        Dim ParentWindow As WeltaRia.AWindow = SourceWindow
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

        ParentWrapping = ParentWindow.ParentWrapping
        GrilleApp = ParentWindow.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = ParentWindow
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp

        ' sReturn copies the empty starting result; the append rules build on sReturn, so it must
        ' be kept in step with the function's result.
        Dim sReturn As String = GetWindowInstructionValue_Case493
        Dim VariableValue As String = ""

        Dim bRuleApplies As Boolean
        Dim winProps As New WindowInfo_WNAIV493(ParentWindow)
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'CSRule Number:	33025
        'CSRule Desc:	Get Window Instruction Status
        oRule.SetMainProperties(33025, 0, 493, 0, 0, 0)

        'Start of custom rule case 'Rule1_AssmblyIsNotSetToActive_Self'
        '("Assembly", "Not Set To Active",0,"", "", "None", 0, value, PrecedingOperator.None)
        'Column that holds the lookup if not in the same table being querried (tvc_frame,frame) or the same record (tvc_Frame,Frame,2)
        '(LookupBOMTableName, LookupKeyColumnName, LookupReturnColumnName) - 
        'These values are already set in the rule setup, like so:
        '(BOM04, Q_MaxChoice = 5, Q_VariableName = Frame Weatherstrip Code)
        '(BOM05, Q_VariableName = Material Code) 
        'This first func gives you the value of the key for which you want to look up
        oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")
        ' The weatherstrip answer is read in the DropDownLookup section; its value is the key for
        ' the attribute lookup that follows.
        VariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.SingleValueList, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.DropDownLookup, "Frame", "Weatherstrip"))
        ' The same 321 given to SetLookupProperties is passed here as the lookup's final argument.
        sReturn = DataAccess.LookupAttribute(VariableValue, "", "", "321")
        ' The looked-up value becomes the base result even when it is empty, and the append rules
        ' below then add to it.
        GetWindowInstructionValue_Case493 = sReturn
        'Add in history log entry
        Me.AddHistoryLogEntryLookupTableRule(33025, GetWindowInstructionValue_Case493, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Frame Weatherstrip Code")

        'CSRule Number:	79977
        'CSRule Desc:	Custom: Sill/Deadend Dimensions-2
        oRule.SetMainProperties(79977, 0, 493, 0, 0, 0)

        'Start of custom rule case 'Rule1_CSRuleVariable_Self-ParentRVS'
        '("CSRule Variable", "equals","QV4_UnitType_DirectSetSideliteOptionsAnswer","PVC Direct Set", "", "None", 0, value, PrecedingOperator.None)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.SingleValueList, winProps.QV4_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Attributes, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set" Then
            '("Custom Condition", "","","EQLBDApp2ReferencedBy509E1", "", "None", True, value, PrecedingOperator.And)
            If winProps.CFNotSet_A11I519Cfx = True Then
                winProps.CF_A11I519Cfx = CustomCondition("A11I519Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cfx = False
            End If
            ' "COMP" needs both the PVC Direct Set answer and A11I519Cfx True; it replaces the
            ' looked-up code outright.
            If winProps.CF_A11I519Cfx = True Then
                'Set the value to return for custom case action
                VariableValue = "COMP"
                sReturn = VariableValue
                GetWindowInstructionValue_Case493 = sReturn
                'Add in history log entry
                Me.AddHistoryLogEntryStandardValueRule(79977, GetWindowInstructionValue_Case493, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "COMP")
            End If
        End If

        'Start of custom rule case 'Rule1_CustomCondition_EQLBDApp2ReferencedBy509E1'
        '("Custom Condition", "","","EQLBDApp2ReferencedBy509E1", "", "None", True, value, PrecedingOperator.None)
        If winProps.CFNotSet_A11I519Cfd = True Then
            winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Cfd = False
        End If
        ' Rule 33023 is logged here even though the last SetMainProperties call named rule 79977.
        If winProps.CF_A11I519Cfd = True Then
            'Set the value to return for custom case action
            VariableValue = "FX"
            sReturn = VariableValue
            GetWindowInstructionValue_Case493 = sReturn
            'Add in history log entry
            Me.AddHistoryLogEntryStandardValueRule(33023, GetWindowInstructionValue_Case493, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "FX")
        End If

        'CSRule Number:	43388
        'CSRule Desc:	Direct Set Sill And Deadend
        oRule.SetMainProperties(43388, 0, 493, 0, 0, 0)

        'Start of custom rule case 'Rule1_CSRuleVariable_Self-ParentRVS'
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.SingleValueList, winProps.QV5_Frame_ExteriorFrameMaterialAnswer, RuleSections.Attributes, "Frame", "Exterior Frame Material")) = "Wood" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.SingleValueList, winProps.QV6_Frame_PVCMultipurposemouldingAnswer, RuleSections.Attributes, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" Then
            '("Custom Condition", "","","EQLBDApp2ReferencedBy509E1", "", "None", True, value, PrecedingOperator.And)
            If winProps.CFNotSet_A11I519Cfd = True Then
                ' If the FX rule already evaluated A11I519Cfd, the cached value is reused rather
                ' than recomputed.
                winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cfd = False
            End If
            ' The "-C" suffix needs Wood exterior material, the "No Door Stopper" answer and
            ' A11I519Cfd True. Under those conditions the FX rule has also fired, so the result
            ' becomes "FX-C".
            If winProps.CF_A11I519Cfd = True Then
                'Set the value to return for custom case action
                'windows sub
                sReturn = sReturn & "-C"
                ' The function result is refreshed from sReturn so that the history entry and the
                ' next append see the same string.
                GetWindowInstructionValue_Case493 = sReturn
                'Add in history log entry
                Me.AddHistoryLogEntryStandardValueRule(43388, GetWindowInstructionValue_Case493, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "-C")
            End If
        End If

        'CSRule Number:	61168
        'CSRule Desc:	Direct Set Sill And Deadend(1)
        oRule.SetMainProperties(61168, 0, 493, 0, 0, 0)

        'Start of custom rule case 'Rule1_CSRuleVariable_Self-ParentRVS'
        '("CSRule Variable", "equals","QV7_UnitType_SwingOrientationAnswer","Inswing", "", "None", 0, value, PrecedingOperator.None)
        bRuleApplies = CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_SwingOrientationAnswer", RuleVariableTypes.SingleValueList, winProps.QV7_UnitType_SwingOrientationAnswer, RuleSections.Attributes, "Unit Type", "Swing Orientation")) = "Inswing" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_PolyflexStripAnswer", RuleVariableTypes.SingleValueList, winProps.QV8_Frame_PolyflexStripAnswer, RuleSections.Attributes, "Frame", "Polyflex Strip")) = "Polyflex Strip"
        ' The first OR clause needs Inswing, a Polyflex Strip and A11I519Cf False; A11I519Cf is
        ' evaluated only if the two answers match.
        If bRuleApplies = True Then
            'OrClause - Clause1_CustomCondition_EQLBDApp2ReferencedBy509E1
            '("Custom Condition", "","","EQLBDApp2ReferencedBy509E1", "", "None", False, value, PrecedingOperator.And)
            If winProps.CFNotSet_A11I519Cf = True Then
                winProps.CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cf = False
            End If
            bRuleApplies = (winProps.CF_A11I519Cf = False)
        End If
        ' The second clause is tried only when the first fails. It needs Outswing, a Polyflex
        ' Strip and A11I519Cfd False.
        If bRuleApplies = False Then
            bRuleApplies = CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_SwingOrientationAnswer", RuleVariableTypes.SingleValueList, winProps.QV7_UnitType_SwingOrientationAnswer, RuleSections.Attributes, "Unit Type", "Swing Orientation")) = "Outswing" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_PolyflexStripAnswer", RuleVariableTypes.SingleValueList, winProps.QV8_Frame_PolyflexStripAnswer, RuleSections.Attributes, "Frame", "Polyflex Strip")) = "Polyflex Strip"
            If bRuleApplies = True Then
                'OrClause - Clause2_CustomCondition_EQLBDApp2ReferencedBy509E1
                '("Custom Condition", "","","EQLBDApp2ReferencedBy509E1", "", "None", False, value, PrecedingOperator.And)
                If winProps.CFNotSet_A11I519Cfd = True Then
                    winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I519Cfd = False
                End If
                ' A11I519Cfd False here means the FX and -C rules did not fire, so an Outswing
                ' match appends "+P" to the looked-up or COMP value instead.
                bRuleApplies = (winProps.CF_A11I519Cfd = False)
            End If
        End If
        ' The "+P" suffix goes on last, after any "-C", so the order of these rules fixes the
        ' order of the suffixes.
        If bRuleApplies = True Then
            'Set the value to return for custom case action
            'windows sub
            sReturn = sReturn & "+P"
            GetWindowInstructionValue_Case493 = sReturn
            'Add in history log entry
            Me.AddHistoryLogEntryStandardValueRule(61168, GetWindowInstructionValue_Case493, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "+P")
        End If
        '=================  Default case   ====================
    End Function
    ''' <summary>
    ''' Same structure as case 497 for head stopper 2, with A11I520 conditions and Panel2Width. Rule
    ''' 80023 applies when the moulding answer is not "No Multipurpose Moulding" or A11I520Cfd is
    ''' False. Rule 80025 applies in the complementary case, so exactly one helper supplies the
    ''' result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case498(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case498 = String.Empty
        Dim ParentWindow As WeltaRia.AWindow = SourceWindow
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

        ParentWrapping = ParentWindow.ParentWrapping
        GrilleApp = ParentWindow.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = ParentWindow
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp

        Dim bRuleApplies As Boolean
        Dim winProps As New WindowInfo_WNAIV498(ParentWindow)
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'CSRule Number:	80023
        'CSRule Desc:	Frame Head Stopper 2
        oRule.SetMainProperties(80023, 0, 0, 0, 0, 0)

        'Start of custom rule case 'Rule1_AssmblyNotEqualToAssembly_Self_Instruction_Value'
        '("Assembly", "Not Equal To","","", "", "None", 0, value, PrecedingOperator.None)
        'OrClause - Clause1_CSRuleVariable
        '("CSRule Variable", "equals","QV2_Frame_PVCMultipurposemouldingAnswer","No Multipurpose Moulding", "", "None", 0, value, PrecedingOperator.None)
        bRuleApplies = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.SingleValueList, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Attributes, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
        ' A11I520Cfd is computed only when the answer equals "No Multipurpose Moulding"; the rule
        ' then applies when it is False.
        If bRuleApplies = False Then
            If winProps.CFNotSet_A11I520Cfd = True Then
                winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cfd = False
            End If
            bRuleApplies = (winProps.CF_A11I520Cfd = False)
        End If
        If bRuleApplies = True Then
            ' The empty starting result is passed as rc, and the helper's return value becomes the
            ' function result.
            GetWindowInstructionValue_Case498 = GetWindowInstructionValue_Case498_R80023(AssemblyID, InstructionID, GetWindowInstructionValue_Case498, oRule, winProps, oAttributes)
        End If

        'CSRule Number:	80025
        'CSRule Desc:	Custom: Window Panel
        oRule.SetMainProperties(80025, 0, 0, 0, 0, 0)

        'Start of custom rule case 'Rule1_AssmblyNotEqualToAssembly_Self_Instruction_Value'
        '("Assembly", "Not Equal To","","", "", "None", 0, value, PrecedingOperator.None)
        '("CSRule Variable", "equals","QV2_Frame_PVCMultipurposemouldingAnswer","No Multipurpose Moulding", "", "None", 0, value, PrecedingOperator.None)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.SingleValueList, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Attributes, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding" Then
            ' If the first rule already filled A11I520Cfd, this check finds the flag cleared and
            ' reuses the stored result.
            If winProps.CFNotSet_A11I520Cfd = True Then
                winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cfd = False
            End If
            If winProps.CF_A11I520Cfd = True Then
                ' This is the complement of rule 80023's condition, so this call and that one
                ' never both run.
                GetWindowInstructionValue_Case498 = GetWindowInstructionValue_Case498_R80025(AssemblyID, InstructionID, GetWindowInstructionValue_Case498, oRule, winProps, oAttributes)
            End If
        End If
        '=================  Default case   ====================
    End Function
    ''' <summary>
    ''' Starts from the Unit assembly's Panel2Width and may add 0.125, add 1.5, then subtract 0.125,
    ''' each under its own A11I520 custom condition. For example, width 24 with every condition met
    ''' and neither hinge condition True gives 24.125, then 25.625, then 25.5.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case498_R80023(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV498, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sSingleValue As Single = 0
        Dim sValueToChangeBy As Single = 0

        '(80009) R5.00 SP4
        ''Start of action case ""
        If True Then
            Dim sCurrentAssembly As String = String.Empty

            'windows function
            sCurrentAssembly = Me.GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel2Width")

            ' The rc passed in is dropped; every following adjustment works from the looked-up
            ' Panel2Width.
            rc = sCurrentAssembly

            Me.AddHistoryLogEntryVirtualFunctionRule(80000, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Unit", "Panel2Width")
        End If
        ''End of rule
        '***Start of rule action '80023'
        '("Action Linefeed","",0,LookupTableRuleMessages.<Undefined>,0,0, True, None, Return")
        '("Add Number To Instruction Value", 		".125", "80001", "",  False, ChangeNumberSignToNegative)
        If winProps.CFNotSet_A11I520Cac = True Then
            winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cac = False
        End If
        ' Each adjustment reparses the current rc, so a value left non-numeric by an earlier
        ' fallback makes later steps fall back too.
        If winProps.CF_A11I520Cac = True Then
            Dim ChangeAmount As String

            ChangeAmount = ".125"
            If Me.FormatAsSingle(rc, sSingleValue) = True AndAlso Me.FormatAsSingle(ChangeAmount, sValueToChangeBy) = True Then
                sSingleValue = sSingleValue + sValueToChangeBy
                rc = SingleToString(sSingleValue)
            Else
                If rc.Length = 0 Then
                    ' An empty value yields the error template filled with this action's id and
                    ' verb; a non-empty unparseable value becomes ".125".
                    rc = String.Format(m_sError, "80001", "add to")
                Else
                    rc = ChangeAmount
                End If
            End If

            Me.AddHistoryLogEntryStandardValueRule(80001, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, ".125")
        End If
        ''End of rule
        '***Start of rule action '80023'
        '("Action Linefeed","",0,LookupTableRuleMessages.<Undefined>,0,0, True, None, Return")
        '("Add Number To Instruction Value", 		"1.5", "80002", "",  False, ChangeNumberSignToNegative)
        If winProps.CFNotSet_A11I520Csa = True Then
            winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Csa = False
        End If
        ' The 1.5 is added to whatever the previous step left; 24.125 becomes 25.625.
        If winProps.CF_A11I520Csa = True Then
            Dim ChangeAmount As String

            ChangeAmount = "1.5"
            If Me.FormatAsSingle(rc, sSingleValue) = True AndAlso Me.FormatAsSingle(ChangeAmount, sValueToChangeBy) = True Then
                sSingleValue = sSingleValue + sValueToChangeBy
                rc = SingleToString(sSingleValue)
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "80002", "add to")
                Else
                    rc = ChangeAmount
                End If
            End If

            Me.AddHistoryLogEntryStandardValueRule(80002, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "1.5")
        End If
        ''End of rule
        '***Start of rule action '80023'
        '("Action Linefeed","",0,LookupTableRuleMessages.<Undefined>,0,0, True, None, Return")
        '("Subtract Number From Instruction Value", 		".125", "80003", "",  False, ChangeNumberSignToNegative)
        If winProps.CFNotSet_A11I520Csl = True Then
            winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Csl = False
        End If
        If winProps.CF_A11I520Csl = True Then
            If winProps.CFNotSet_IsHingedOnLeftSL = True Then
                winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnLeftSL = False
            End If
            ' The hinge conditions are shared with the head stopper 1 logic by name but cached on
            ' this case's own winProps object.
            If winProps.CF_IsHingedOnLeftSL = False Then
                If winProps.CFNotSet_IsHingedOnRightSL = True Then
                    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnRightSL = False
                End If
                ' The subtraction runs only when neither hinge side is reported; 25.625 becomes
                ' 25.5.
                If winProps.CF_IsHingedOnRightSL = False Then
                    Dim ChangeAmount As String

                    ChangeAmount = ".125"
                    If Me.FormatAsSingle(rc, sSingleValue) = True AndAlso Me.FormatAsSingle(ChangeAmount, sValueToChangeBy) = True Then
                        sSingleValue = sSingleValue - sValueToChangeBy
                        rc = SingleToString(sSingleValue)
                    Else
                        If rc.Length = 0 Then
                            rc = String.Format(m_sError, "80003", "subtract from")
                        Else
                            rc = ChangeAmount
                        End If
                    End If

                    Me.AddHistoryLogEntryStandardValueRule(80003, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, ".125")
                End If
            End If
        End If
        ''End of rule
        Return rc

    End Function
    ''' <summary>
    ''' Returns the current assembly's "Frame Head Stopper 2 Length" instruction value unchanged and
    ''' logs the lookup; the incoming rc does not affect the result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case498_R80025(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV498, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        '(80009) R5.00 SP4
        ''Start of action case ""
        If True Then
            Dim sCurrentAssembly As String = String.Empty

            'windows function
            sCurrentAssembly = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Head Stopper 2 Length")

            rc = sCurrentAssembly

            Me.AddHistoryLogEntryVirtualFunctionRule(80024, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Head Stopper 2 Length")
        End If
        ''End of rule
        Return rc

    End Function
    ''' <summary>
    ''' Returns the Unit assembly's Panel2Width plus 0.25 with no conditions; for example 24 becomes
    ''' 24.25. If the lookup is empty, the result is the error text; if it is non-numeric, the
    ''' result is "0.25".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case972(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case972 = String.Empty
        Dim ParentWindow As WeltaRia.AWindow = SourceWindow
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

        ParentWrapping = ParentWindow.ParentWrapping
        GrilleApp = ParentWindow.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = ParentWindow
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp

        Dim sSingleValue As Single = 0
        Dim sValueToChangeBy As Single = 0
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '(3.0) R5.00 SP4
        ''Start of action case ""
        If True Then
            Dim sCurrentAssembly As String = String.Empty
            sCurrentAssembly = Me.GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel2Width")
            ' The raw width is stored first so it can be logged before the addition changes it.
            GetWindowInstructionValue_Case972 = sCurrentAssembly

            Me.AddHistoryLogEntryVirtualFunctionRule(73866, GetWindowInstructionValue_Case972, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Unit", "Panel2Width")

            Dim ChangeAmount As String
            ChangeAmount = "0.25"
            ' The parse-and-add step uses the same fallback rules as the other add actions: both
            ' strings must parse before the sum is written back through SingleToString.
            If Me.FormatAsSingle(GetWindowInstructionValue_Case972, sSingleValue) = True AndAlso Me.FormatAsSingle(ChangeAmount, sValueToChangeBy) = True Then
                sSingleValue = sSingleValue + sValueToChangeBy
                GetWindowInstructionValue_Case972 = SingleToString(sSingleValue)
            Else
                If GetWindowInstructionValue_Case972.Length = 0 Then
                    GetWindowInstructionValue_Case972 = String.Format(m_sError, "73867", "add to")
                Else
                    GetWindowInstructionValue_Case972 = ChangeAmount
                End If
            End If

            Me.AddHistoryLogEntryStandardValueRule(73867, GetWindowInstructionValue_Case972, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "0.25")
        End If
        ''End of rule
        '=================  Default case   ====================
    End Function
End Class
