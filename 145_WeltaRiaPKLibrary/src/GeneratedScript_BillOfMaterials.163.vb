' Computes bill-of-materials instruction values for windows of assembly types 516 and 512 by
' running rule steps in a fixed order over a string result, rc. Each step tests rule-variable
' answers read through CSRuleVariableValue and named custom conditions, then assigns, appends to,
' or subtracts a literal from rc and logs the action through the AddHistoryLogEntry helpers.
' GetWindowInstructionValue_Case512 builds the shared BOMRule, WindowInfo_WNAIV512 and
' BOMLookupRoutineAttributes and passes them to its _R helpers, each of which hands rc back for
' the next step. Custom-condition results are cached on the winProps object through paired
' CFNotSet_/CF_ fields, so a condition computed in one helper is reused by later helpers that
' share that object.
Option Strict Off
Option Explicit On
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Case 516"
    ''' <summary>
    ''' Returns a width for case 516 by starting from the Unit assembly's Panel4Width instruction
    ''' value and subtracting up to four fixed allowances (0.9375, 1.125, 1.25, 0.125) in that
    ''' order, each only when its own condition holds. The allowances add up: with Panel4Width "40",
    ''' A11I522Cac true, A11I522Csl true and IsHingedOnLeftSL true, rc becomes 40 - 0.9375 - 1.125 =
    ''' 37.9375. The 1.25 step is skipped in that case because it needs both hinge conditions false.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case516_R57720(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV516, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTmp As String = String.Empty
        Dim vbTmp As Boolean
        ' fValue holds the running numeric result and fRuleValue the parsed allowance; every
        ' subtraction step below reuses both.
        Dim fValue As Single = 0
        Dim fRuleValue As Single = 0

        ' This block always runs, and it replaces whatever rc was passed in, so every later
        ' subtraction works from the other assembly's value.
        If True Then
            sTmp = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel4Width")
            rc = sTmp
            AddHistoryLogEntryVirtualFunctionRule(73857, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assigned, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Unit", "Panel4Width")
        End If


        ' Custom conditions are evaluated lazily: while the CFNotSet_ flag is true,
        ' CustomCondition is called and its result stored in CF_. Clearing the flag afterwards
        ' makes this method, and any later method sharing winProps, reuse the stored result
        ' instead of calling again.
        If winProps.CFNotSet_A11I522Cac Then
            ' Each call receives a new CustomCondition parameter object that wraps the same
            ' oAttributes.
            winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Cac = False
        End If
        vbTmp = winProps.CF_A11I522Cac
        If vbTmp Then
            'Value = 0.9375
            sTmp = "0.9375"
            ' Subtraction happens only when rc converts to a number. A non-empty, non-numeric rc
            ' is left unchanged, and an empty rc is replaced by error text built from m_sError.
            ' Example: rc "36" gives 36 - 0.9375 = 35.0625, which SingleToString turns back into
            ' text.
            If FormatAsSingle(rc, fValue) Then
                If FormatAsSingle(sTmp, fRuleValue) Then
                    'do the operation
                    fValue = fValue - fRuleValue
                    rc = SingleToString(fValue)
                Else
                    'we did not get a number for the rule value
                    rc = sTmp
                End If
            ElseIf rc.Length = 0 Then
                'we did not get a number for a rule basevalue
                rc = String.Format(m_sError, "73860", "subtract from")
            End If
            ' The history entry is written whether or not the subtraction happened, so it can also
            ' record an unchanged value or the error text.
            AddHistoryLogEntryStandardValueRule(73860, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Value, "0.9375")
        End If


        ' The chained tests below amount to: A11I522Csa, or A11I522Cf with A11I522Csl false, or
        ' A11I522Csl with IsHingedOnLeftSL, or A11I522Csl with IsHingedOnRightSL. Each later group
        ' runs only while vbTmp is still false, so once one alternative holds, the rest are
        ' skipped and their conditions may stay unevaluated.
        If winProps.CFNotSet_A11I522Csa Then
            winProps.CF_A11I522Csa = CustomCondition("A11I522Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Csa = False
        End If
        vbTmp = winProps.CF_A11I522Csa
        If Not vbTmp Then
            If winProps.CFNotSet_A11I522Cf Then
                winProps.CF_A11I522Cf = CustomCondition("A11I522Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cf = False
            End If
            vbTmp = winProps.CF_A11I522Cf
            If vbTmp Then
                If winProps.CFNotSet_A11I522Csl Then
                    winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Csl = False
                End If
                ' Here vbTmp takes the negation, so A11I522Cf counts only when A11I522Csl is
                ' false.
                vbTmp = Not winProps.CF_A11I522Csl
            End If
        End If
        If Not vbTmp Then
            ' A11I522Csl may already be cached from the group above; the flag check prevents a
            ' second evaluation.
            If winProps.CFNotSet_A11I522Csl Then
                winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = False
            End If
            vbTmp = winProps.CF_A11I522Csl
            If vbTmp Then
                If winProps.CFNotSet_IsHingedOnLeftSL Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnLeftSL = False
                End If
                vbTmp = winProps.CF_IsHingedOnLeftSL
            End If
        End If
        If Not vbTmp Then
            If winProps.CFNotSet_A11I522Csl Then
                winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = False
            End If
            vbTmp = winProps.CF_A11I522Csl
            If vbTmp Then
                If winProps.CFNotSet_IsHingedOnRightSL Then
                    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnRightSL = False
                End If
                vbTmp = winProps.CF_IsHingedOnRightSL
            End If
        End If
        ' The second allowance is taken from the same running rc, so a value already reduced by
        ' 0.9375 is reduced again.
        If vbTmp Then
            'Value = 1.125
            sTmp = "1.125"
            If FormatAsSingle(rc, fValue) Then
                If FormatAsSingle(sTmp, fRuleValue) Then
                    'do the operation
                    fValue = fValue - fRuleValue
                    rc = SingleToString(fValue)
                Else
                    'we did not get a number for the rule value
                    rc = sTmp
                End If
            ElseIf rc.Length = 0 Then
                'we did not get a number for a rule basevalue
                rc = String.Format(m_sError, "73861", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(73861, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Value, "1.125")
        End If


        ' The third allowance needs A11I522Csl true and both hinge conditions false. If Csl is
        ' false, vbTmp is false and the hinge checks are skipped; otherwise each hinge condition
        ' must be false for vbTmp to stay true. This step can still run after the 1.125 allowance
        ' when that one was taken through A11I522Csa.
        If winProps.CFNotSet_A11I522Csl Then
            winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Csl = False
        End If
        vbTmp = winProps.CF_A11I522Csl
        If vbTmp Then
            If winProps.CFNotSet_IsHingedOnLeftSL Then
                winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnLeftSL = False
            End If
            vbTmp = Not winProps.CF_IsHingedOnLeftSL
        End If
        If vbTmp Then
            If winProps.CFNotSet_IsHingedOnRightSL Then
                winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnRightSL = False
            End If
            vbTmp = Not winProps.CF_IsHingedOnRightSL
        End If
        If vbTmp Then
            'Value = 1.25
            sTmp = "1.25"
            If FormatAsSingle(rc, fValue) Then
                If FormatAsSingle(sTmp, fRuleValue) Then
                    'do the operation
                    fValue = fValue - fRuleValue
                    rc = SingleToString(fValue)
                Else
                    'we did not get a number for the rule value
                    rc = sTmp
                End If
            ElseIf rc.Length = 0 Then
                'we did not get a number for a rule basevalue
                rc = String.Format(m_sError, "73862", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(73862, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Value, "1.25")
        End If
        ' The shared oRule's main properties are reset to this rule before the mulling answer is
        ' read, because CSRuleVariableValue receives oRule.
        oRule.SetMainProperties(73863, 0, 516, 0, 0, 0)
        ' The answer must equal the literal exactly. Only then is A13I512Cclp consulted, and both
        ' must hold for the 0.125 allowance.
        vbTmp = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Unit_Type, "Unit Type", "Mulling Construction Method")) = "Double-Jamb Continuous"
        If vbTmp Then
            If winProps.CFNotSet_A13I512Cclp Then
                winProps.CF_A13I512Cclp = CustomCondition("A13I512Cclp", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A13I512Cclp = False
            End If
            vbTmp = winProps.CF_A13I512Cclp
        End If
        If vbTmp Then
            'Value = 0.125
            sTmp = "0.125"
            If FormatAsSingle(rc, fValue) Then
                If FormatAsSingle(sTmp, fRuleValue) Then
                    'do the operation
                    fValue = fValue - fRuleValue
                    rc = SingleToString(fValue)
                Else
                    'we did not get a number for the rule value
                    rc = sTmp
                End If
            ElseIf rc.Length = 0 Then
                'we did not get a number for a rule basevalue
                rc = String.Format(m_sError, "73863", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(73863, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Value, "0.125")
        End If

        ' If no condition held, this is the Panel4Width value unchanged.
        Return rc
    End Function

    ''' <summary>
    ''' Returns the window's Panel Width dimension less 1 for case 516; for example "30" becomes 29
    ''' before SingleToString formats it. The passed rc is replaced. An empty dimension yields the
    ''' m_sError text, and a non-numeric one is returned as is. The read and the subtraction are
    ''' logged as separate history entries.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case516_R57723(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV516, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTmp As String = String.Empty
        Dim vbTmp As Boolean
        Dim fValue As Single = 0
        Dim fRuleValue As Single = 0

        If True Then
            ' The value is read from this window's own dimension, not from another assembly's
            ' instruction as in R57720.
            sTmp = GetWindowDimensionValue(oAttributes, "Panel Width")
            rc = sTmp
            AddHistoryLogEntryVirtualFunctionRule(57721, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assigned, BomHistoryTargets.Value, "Get Dimension Value (Window)", "Panel Width")
            sTmp = "1"
            If FormatAsSingle(rc, fValue) Then
                If FormatAsSingle(sTmp, fRuleValue) Then
                    'do the operation
                    fValue = fValue - fRuleValue
                    rc = SingleToString(fValue)
                Else
                    'we did not get a number for the rule value
                    rc = sTmp
                End If
            ElseIf rc.Length = 0 Then
                'we did not get a number for a rule basevalue
                rc = String.Format(m_sError, "57722", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(57722, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Value, "1")
        End If
        Return rc
    End Function

#End Region

#Region "Case 512"
    ''' <summary>
    ''' Entry point for assembly 512. It builds the per-call rule context, then runs four steps in
    ''' order over rc, each able to replace or extend the value left by the one before. The lookup
    ''' table supplies the starting value, a later matching step can replace it with "CLP", and
    ''' steps three and four can append "-FX" or assign a "STP1-" code. Because step four can assign
    ''' after step three appended, the final value is that of the last step whose condition held.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case512(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sTmp As String = String.Empty

        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim Window As AWindow = SourceWindow
        Dim Wrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing
        ' Window must not be Nothing, because its members are read here without a check. Its
        ' wrapping and grille app are then attached to oRule.
        Wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp

        oRule = New BOMRule()
        oRule.Window = Window
        oRule.Wrapping = Wrapping
        oRule.GrilleApp = GrilleApp

        Dim rc As String = String.Empty
        Dim lookupvalue As String = ""
        Dim vbNextCase As Boolean

        ' Each call creates a new WindowInfo_WNAIV512 and passes it to every helper, so cached
        ' condition results are shared within one call but not carried between calls.
        Dim winProps As WindowInfo_WNAIV512 = New WindowInfo_WNAIV512(Window)


        ' oAttributes binds this window and assembly ID; it is passed to every custom condition
        ' and helper below.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        oRule.SetMainProperties(33264, 0, 512, 0, 0, 0)
        ' vbNextCase is forced true so the lookup step always runs.
        vbNextCase = True


        If vbNextCase Then

            oRule.SetLookupProperties(170, 202, "Frame Stopper Types")
            ' The moulding answer is the key for the lookup, and rc takes the result directly. An
            ' empty result therefore leaves rc empty for the later steps, and a later append then
            ' starts from an empty string.
            lookupvalue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding"))
            sTmp = DataAccess.LookupAttribute(lookupvalue, String.Empty, String.Empty, "202")
            rc = sTmp


            'If the Assembly ID = 512 Then
            'If Lookup Value "QV2_Frame_PVCMultipurposemouldingAnswer" = Lookup Value in Column 1 (170) of Lookup Table "Frame Stopper Types" Then
            'Value = Lookup Value in Column 2 (202) of Lookup Table "Frame Stopper Types"
            AddHistoryLogEntryLookupTableRule(33264, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assigned, BomHistoryTargets.Value, "Frame Stopper Types")


        End If

        ' From here on, each step stamps its own rule number on the shared oRule before reading
        ' answers.
        oRule.SetMainProperties(66152, 0, 512, 0, 0, 0)
        ' Both tests use plain string equality, so the answers must match exactly; the moulding
        ' answer is read only when the material is "PVC".
        vbNextCase = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Unit_Type, "Frame", "Exterior Frame Material")) = "PVC"
        If vbNextCase Then
            vbNextCase = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Unit_Type, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper"
        End If
        If vbNextCase Then


            'If the Assembly ID = 512 Then
            'If Rule Variable "QV3_Frame_ExteriorFrameMaterialAnswer" is equal to "PVC" Then
            'If Rule Variable "QV2_Frame_PVCMultipurposemouldingAnswer" is equal to "No Door Stopper" Then
            'Value = "CLP"
            sTmp = "CLP"
            ' Assigning replaces the lookup result rather than adding to it.
            rc = sTmp
            AddHistoryLogEntryStandardValueRule(66152, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assigned, BomHistoryTargets.Value, "CLP")


        End If

        ' The two moulding answers are alternatives, and the second is read only if the first did
        ' not match. Either one sends rc to R65958, which may append "-FX".
        oRule.SetMainProperties(65958, 0, 0, 0, 0, 0)
        vbNextCase = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Unit_Type, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
        If Not vbNextCase Then
            vbNextCase = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Unit_Type, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
        End If
        If vbNextCase Then


            'If Rule Variable "QV2_Frame_PVCMultipurposemouldingAnswer" is equal to "PVC Multipurpose moulding" Then
            'If Rule Variable "QV2_Frame_PVCMultipurposemouldingAnswer" is equal to "Two Steps PVC Installation moulding with WS guard" Then
            rc = GetWindowInstructionValue_Case512_R65958(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(65959, 0, 0, 0, 0, 0)
        ' There are three alternatives, each needing an exterior material other than "Wood" plus
        ' one of A11I481Cas, A11I482Cas or A11I483Cas. The material is re-read for each
        ' alternative, and a later Cas condition is evaluated only if the earlier alternatives
        ' failed.
        vbNextCase = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Unit_Type, "Frame", "Exterior Frame Material")) = "Wood")
        If vbNextCase Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            vbNextCase = winProps.CF_A11I481Cas
        End If
        If Not vbNextCase Then
            vbNextCase = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Unit_Type, "Frame", "Exterior Frame Material")) = "Wood")
            If vbNextCase Then
                If winProps.CFNotSet_A11I482Cas Then
                    winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I482Cas = False
                End If
                vbNextCase = winProps.CF_A11I482Cas
            End If
        End If
        If Not vbNextCase Then
            vbNextCase = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Unit_Type, "Frame", "Exterior Frame Material")) = "Wood")
            If vbNextCase Then
                If winProps.CFNotSet_A11I483Cas Then
                    winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I483Cas = False
                End If
                vbNextCase = winProps.CF_A11I483Cas
            End If
        End If
        ' The comment below lists these tests one after another, but as coded they are three
        ' alternatives; the helper runs if any one holds.
        If vbNextCase Then


            'If Rule Variable "QV3_Frame_ExteriorFrameMaterialAnswer" is not equal to "Wood" Then
            'If the Customization Function "CUSTOM_A11I481Cas" returns a value Then
            'If Rule Variable "QV3_Frame_ExteriorFrameMaterialAnswer" is not equal to "Wood" Then
            'If the Customization Function "CUSTOM_A11I482Cas" returns a value Then
            'If Rule Variable "QV3_Frame_ExteriorFrameMaterialAnswer" is not equal to "Wood" Then
            'If the Customization Function "CUSTOM_A11I483Cas" returns a value Then
            rc = GetWindowInstructionValue_Case512_R65959(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' Without any matching step, the lookup result is returned as is.
        Return rc
    End Function

    ''' <summary>
    ''' Appends "-FX" to rc when any of three alternatives holds. The first is a door call width
    ''' below 0 with a "Cut Slab" answer and both A11I522Cdr and A11I522Cfx. The second is
    ''' A11I522Csl with HasCustomRightSidelite, IsSideliteCutSlab and A11I522Cfx. The third is
    ''' A11I522Cfd alone. Otherwise rc is returned unchanged. Example: rc "ABC" becomes "ABC-FX",
    ''' and an empty rc becomes "-FX".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case512_R65958(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV512, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTmp As String = String.Empty

        oRule.SetMainProperties(65957, 0, 512, 0, 0, 0)
        ' Because of AndAlso, the slab answer is read only when DV4_DoorCallWidthValue is
        ' negative; a width of 0 or more fails this alternative at once.
        Dim vbNextCase = winProps.DV4_DoorCallWidthValue < 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Answer, winProps.QV6_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Unit_Type, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab"
        If vbNextCase Then
            If winProps.CFNotSet_A11I522Cdr Then
                winProps.CF_A11I522Cdr = CustomCondition("A11I522Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cdr = False
            End If
            vbNextCase = winProps.CF_A11I522Cdr
        End If
        If vbNextCase Then
            If winProps.CFNotSet_A11I522Cfx Then
                winProps.CF_A11I522Cfx = CustomCondition("A11I522Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cfx = False
            End If
            vbNextCase = winProps.CF_A11I522Cfx
        End If
        ' This is the second alternative. A11I522Cfx may already be cached from the first, and if
        ' so it is not recomputed.
        If Not vbNextCase Then
            If winProps.CFNotSet_A11I522Csl Then
                winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = False
            End If
            vbNextCase = winProps.CF_A11I522Csl
            If vbNextCase Then
                If winProps.CFNotSet_HasCustomRightSidelite Then
                    winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomRightSidelite = False
                End If
                vbNextCase = winProps.CF_HasCustomRightSidelite
            End If
            If vbNextCase Then
                If winProps.CFNotSet_IsSideliteCutSlab Then
                    winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSideliteCutSlab = False
                End If
                vbNextCase = winProps.CF_IsSideliteCutSlab
            End If
            If vbNextCase Then
                If winProps.CFNotSet_A11I522Cfx Then
                    winProps.CF_A11I522Cfx = CustomCondition("A11I522Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Cfx = False
                End If
                vbNextCase = winProps.CF_A11I522Cfx
            End If
        End If
        ' The last alternative depends only on A11I522Cfd.
        If Not vbNextCase Then
            If winProps.CFNotSet_A11I522Cfd Then
                winProps.CF_A11I522Cfd = CustomCondition("A11I522Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cfd = False
            End If
            vbNextCase = winProps.CF_A11I522Cfd
        End If

        If vbNextCase Then


            'If the Assembly ID = 512 Then
            'If Rule Variable "DV4_DoorCallWidthValue" is less than 0 in Measurement Set "English Measurements (Decimal)" Then
            'If Rule Variable "QV6_DoorPanel_CustomSlabMadeToOrderAnswer" is equal to "Cut Slab" Then
            'If the Customization Function "CUSTOM_A11I522Cdr" returns a value Then
            'If the Customization Function "CUSTOM_A11I522Cfx" returns a value Then
            'If the Customization Function "CUSTOM_A11I522Csl" returns a value Then
            'If the Customization Function "HasCustomRightSidelite" returns a value Then
            'If the Customization Function "IsSideliteCutSlab" returns a value Then
            'If the Customization Function "CUSTOM_A11I522Cfx" returns a value Then
            'If the Customization Function "CUSTOM_A11I522Cfd" returns a value Then
            sTmp = "-FX"
            ' This is string concatenation, so the suffix is added to whatever rc holds, including
            ' an empty value.
            rc = rc + sTmp
            AddHistoryLogEntryStandardValueRule(65957, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Value, "-FX")


        End If

        Return rc
    End Function

    ''' <summary>
    ''' Dispatches on the moulding answer. "No Door Stopper" or "No Multipurpose Moulding" lead to
    ''' R80752, while "PVC Multipurpose moulding" or "Two Steps PVC Installation moulding with WS
    ''' guard" lead to R80750. The two sets of literals are distinct, so one answer matches at most
    ''' one branch; any other answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case512_R65959(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV512, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Each dispatch resets oRule's main properties to its own rule number before reading the
        ' answer.
        oRule.SetMainProperties(80752, 0, 0, 0, 0, 0)
        Dim vbNextCase = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Unit_Type, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper"
        If Not vbNextCase Then
            vbNextCase = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Unit_Type, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding"
        End If
        If vbNextCase Then
            rc = GetWindowInstructionValue_Case512_R80752(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(80750, 0, 0, 0, 0, 0)
        vbNextCase = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Unit_Type, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
        If Not vbNextCase Then
            vbNextCase = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Unit_Type, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
        End If
        If vbNextCase Then
            rc = GetWindowInstructionValue_Case512_R80750(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc with "CLP" regardless of the value passed in, since vbNextCase is always true.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case512_R80752(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV512, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTmp As String = String.Empty


        Dim vbNextCase = True
        If vbNextCase Then


            'Value = "CLP"
            sTmp = "CLP"
            rc = sTmp
            AddHistoryLogEntryStandardValueRule(80751, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assigned, BomHistoryTargets.Value, "CLP")


        End If

        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "STP1-MO" unconditionally, then replaces it with "STP1-FX" when any R65958
    ''' alternative holds or the weatherstrip answer is "Magnetic Weatherstrip". The result is
    ''' therefore always one of these two codes, whatever rc was passed in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case512_R80750(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV512, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTmp As String = String.Empty


        Dim vbNextCase = True
        If vbNextCase Then


            'Value = "STP1-MO"
            sTmp = "STP1-MO"
            rc = sTmp
            AddHistoryLogEntryStandardValueRule(65954, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assigned, BomHistoryTargets.Value, "STP1-MO")


        End If

        ' These are the same three alternatives as in R65958. They share its cached custom
        ' conditions through winProps, so no condition already evaluated in this call is computed
        ' again.
        oRule.SetMainProperties(65955, 0, 512, 0, 0, 0)
        vbNextCase = winProps.DV4_DoorCallWidthValue < 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Answer, winProps.QV6_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Unit_Type, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab"
        If vbNextCase Then
            If winProps.CFNotSet_A11I522Cdr Then
                winProps.CF_A11I522Cdr = CustomCondition("A11I522Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cdr = False
            End If
            vbNextCase = winProps.CF_A11I522Cdr
        End If
        If vbNextCase Then
            If winProps.CFNotSet_A11I522Cfx Then
                winProps.CF_A11I522Cfx = CustomCondition("A11I522Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cfx = False
            End If
            vbNextCase = winProps.CF_A11I522Cfx
        End If
        If Not vbNextCase Then
            If winProps.CFNotSet_A11I522Csl Then
                winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = False
            End If
            vbNextCase = winProps.CF_A11I522Csl
            If vbNextCase Then
                If winProps.CFNotSet_HasCustomRightSidelite Then
                    winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomRightSidelite = False
                End If
                vbNextCase = winProps.CF_HasCustomRightSidelite
            End If
            If vbNextCase Then
                If winProps.CFNotSet_IsSideliteCutSlab Then
                    winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSideliteCutSlab = False
                End If
                vbNextCase = winProps.CF_IsSideliteCutSlab
            End If
            If vbNextCase Then
                If winProps.CFNotSet_A11I522Cfx Then
                    winProps.CF_A11I522Cfx = CustomCondition("A11I522Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Cfx = False
                End If
                vbNextCase = winProps.CF_A11I522Cfx
            End If
        End If
        If Not vbNextCase Then
            If winProps.CFNotSet_A11I522Cfd Then
                winProps.CF_A11I522Cfd = CustomCondition("A11I522Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cfd = False
            End If
            vbNextCase = winProps.CF_A11I522Cfd
        End If
        ' This fourth alternative is read only when none of the alternatives above held.
        If Not vbNextCase Then
            vbNextCase = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_WeatherstripAnswer", RuleVariableTypes.Answer, winProps.QV7_Frame_WeatherstripAnswer, RuleSections.Unit_Type, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip"
        End If
        If vbNextCase Then


            'If the Assembly ID = 512 Then
            'If Rule Variable "DV4_DoorCallWidthValue" is less than 0 in Measurement Set "English Measurements (Decimal)" Then
            'If Rule Variable "QV6_DoorPanel_CustomSlabMadeToOrderAnswer" is equal to "Cut Slab" Then
            'If the Customization Function "CUSTOM_A11I522Cdr" returns a value Then
            'If the Customization Function "CUSTOM_A11I522Cfx" returns a value Then
            'If the Customization Function "CUSTOM_A11I522Csl" returns a value Then
            'If the Customization Function "HasCustomRightSidelite" returns a value Then
            'If the Customization Function "IsSideliteCutSlab" returns a value Then
            'If the Customization Function "CUSTOM_A11I522Cfx" returns a value Then
            'If the Customization Function "CUSTOM_A11I522Cfd" returns a value Then
            'If Rule Variable "QV7_Frame_WeatherstripAnswer" is equal to "Magnetic Weatherstrip" Then
            sTmp = "STP1-FX"
            ' Assignment, not appending: the "STP1-MO" set above is replaced.
            rc = sTmp
            AddHistoryLogEntryStandardValueRule(65955, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assigned, BomHistoryTargets.Value, "STP1-FX")

        End If

        ' The value returned is always either "STP1-MO" or "STP1-FX".
        Return rc
    End Function
#End Region

End Class 'GeneratedScript_BillOfMaterials
