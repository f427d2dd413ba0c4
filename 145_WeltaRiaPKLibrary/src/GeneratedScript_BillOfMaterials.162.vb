' Computes string values for window bill-of-materials instructions by running ordered rule chains
' against a window's configuration. Each entry method builds a BOMRule context, a per-window
' property object (winProps) and lookup attributes. It then passes the running value rc, with
' those objects, into helper methods. Each helper tests question answers or custom conditions and,
' when they hold, sets rc, appends to it or does arithmetic on it, then returns it. Later rules
' act on what earlier ones left, so call order decides the result, and changes to rc are logged
' through AddHistoryLogEntry calls.
Imports WeltaRia
Imports WeltaRia.PKLibrary.PartsList

Partial Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Window Instruction Value Generated Methods "

    ''' <summary>
    ''' Starts from the window's Panel Width minus 1, ignoring the incoming rc. It then adds another
    ''' Panel Width plus 1.375 when either A11I549Csa with A11I550Cac or A11I549Cac with A11I550Csa
    ''' holds. Finally it subtracts 1 when those same pairs hold together with A11I550Cdr or
    ''' A11I549Cdr respectively. With Panel Width 30 the result is 29 when no condition holds,
    ''' 60.375 after the add step, and 59.375 if the last step also fires.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case515_R57719(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV515, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bRetVal As Boolean
        ' rcF and dTmpV are Single, so every sum and difference here carries Single precision
        ' before SingleToString turns it back into text.
        Dim rcF As Single
        Dim dTmpV As Single
        Dim strTest As String = String.Empty
        rcF = 0
        dTmpV = 0
        bRetVal = True
        If bRetVal Then
            strTest = GetWindowDimensionValue(oAttributes, "Panel Width")
            ' Overwrites the rc argument, so whatever the caller passed in has no effect on this
            ' method's result.
            rc = strTest
            Call AddHistoryLogEntryVirtualFunctionRule(57714, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueSet, BomHistoryTargets.aDimension, "Get Dimension Value (Window)", "Panel Width")
            strTest = "1"
            ' This arithmetic pattern recurs: rc and strTest are parsed with FormatAsSingle into
            ' rcF and dTmpV, and if both parse the result is written back through SingleToString.
            ' If only rc parses, rc is replaced by the raw operand text. If rc does not parse and
            ' is empty, it becomes the m_sError message. A non-empty, unparseable rc is left as it
            ' was.
            If FormatAsSingle(rc, rcF) Then
                If FormatAsSingle(strTest, dTmpV) Then
                    rcF -= dTmpV
                    rc = SingleToString(rcF)
                Else
                    rc = strTest
                End If
            ElseIf rc.Length = 0 Then
                ' Only an empty rc turns into an error message, formatted with the rule id and the
                ' words for the operation that could not be applied.
                rc = String.Format(m_sError, "57715", "subtract from")
            End If
            Call AddHistoryLogEntryStandardValueRule(57715, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueSubtractedFrom, BomHistoryTargets.aDimension, "1")
        End If
        ' Custom conditions are cached: CustomCondition runs only while the CFNotSet flag is still
        ' True, after which the stored CF value is reused here and by the later blocks of this
        ' method.
        If winProps.CFNotSet_A11I549Csa Then
            winProps.CF_A11I549Csa = CustomCondition("A11I549Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I549Csa = False
        End If
        ' bRetVal is reset from the cached condition, so the True left by the first block does not
        ' carry into this test.
        bRetVal = winProps.CF_A11I549Csa
        If bRetVal Then
            If winProps.CFNotSet_A11I550Cac Then
                winProps.CF_A11I550Cac = CustomCondition("A11I550Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I550Cac = False
            End If
            bRetVal = winProps.CF_A11I550Cac
        End If
        ' The second pair is tried only when the first pair failed, giving (A11I549Csa And
        ' A11I550Cac) Or (A11I549Cac And A11I550Csa).
        If Not bRetVal Then
            If winProps.CFNotSet_A11I549Cac Then
                winProps.CF_A11I549Cac = CustomCondition("A11I549Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I549Cac = False
            End If
            bRetVal = winProps.CF_A11I549Cac
            If bRetVal Then
                If winProps.CFNotSet_A11I550Csa Then
                    winProps.CF_A11I550Csa = CustomCondition("A11I550Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I550Csa = False
                End If
                bRetVal = winProps.CF_A11I550Csa
            End If
        End If
        If bRetVal Then
            ' Reads Panel Width afresh rather than reusing rc, because rc already has 1 subtracted
            ' from it.
            strTest = GetWindowDimensionValue(oAttributes, "Panel Width")
            If FormatAsSingle(rc, rcF) Then
                If FormatAsSingle(strTest, dTmpV) Then
                    rcF += dTmpV
                    rc = SingleToString(rcF)
                Else
                    rc = strTest
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "57716", "add to")
            End If
            ' Logged under 57716 only after the addition, so the history records the summed value
            ' rather than the raw Panel Width.
            Call AddHistoryLogEntryVirtualFunctionRule(57716, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueAdded, BomHistoryTargets.aDimension, "Get Dimension Value (Window)", "Panel Width")
            ' This addition builds on the sum just written back to rc; if rc holds error text from
            ' the step above, it is non-empty and unparseable, so it passes through unchanged.
            strTest = "1.375"
            If FormatAsSingle(rc, rcF) Then
                If FormatAsSingle(strTest, dTmpV) Then
                    rcF += dTmpV
                    rc = SingleToString(rcF)
                Else
                    rc = strTest
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "57717", "add to")
            End If
            Call AddHistoryLogEntryStandardValueRule(57717, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueAdded, BomHistoryTargets.aDimension, "1.375")
        End If
        ' These flags were already cleared by the first evaluation, so these checks reuse the
        ' cached results without calling CustomCondition again.
        If winProps.CFNotSet_A11I549Csa Then
            winProps.CF_A11I549Csa = CustomCondition("A11I549Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I549Csa = False
        End If
        bRetVal = winProps.CF_A11I549Csa
        If bRetVal Then
            If winProps.CFNotSet_A11I550Cac Then
                winProps.CF_A11I550Cac = CustomCondition("A11I550Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I550Cac = False
            End If
            bRetVal = winProps.CF_A11I550Cac
        End If
        ' Adds A11I550Cdr to the first pair, so this rule is a narrower case of the add rule above
        ' and can only fire when that rule also fired.
        If bRetVal Then
            If winProps.CFNotSet_A11I550Cdr Then
                winProps.CF_A11I550Cdr = CustomCondition("A11I550Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I550Cdr = False
            End If
            bRetVal = winProps.CF_A11I550Cdr
        End If
        ' When the first triple fails, the alternative is A11I549Cac And A11I549Cdr And
        ' A11I550Csa; the Cdr flag here belongs to 549, not 550 as in the first triple.
        If Not bRetVal Then
            If winProps.CFNotSet_A11I549Cac Then
                winProps.CF_A11I549Cac = CustomCondition("A11I549Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I549Cac = False
            End If
            bRetVal = winProps.CF_A11I549Cac
            If bRetVal Then
                If winProps.CFNotSet_A11I549Cdr Then
                    winProps.CF_A11I549Cdr = CustomCondition("A11I549Cdr", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I549Cdr = False
                End If
                bRetVal = winProps.CF_A11I549Cdr
            End If
            If bRetVal Then
                If winProps.CFNotSet_A11I550Csa Then
                    winProps.CF_A11I550Csa = CustomCondition("A11I550Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I550Csa = False
                End If
                bRetVal = winProps.CF_A11I550Csa
            End If
        End If
        ' When this fires, the net result is twice Panel Width minus 0.625 (−1, +1.375, −1), for
        ' example 59.375 for a width of 30.
        If bRetVal Then
            strTest = "1"
            If FormatAsSingle(rc, rcF) Then
                If FormatAsSingle(strTest, dTmpV) Then
                    rcF -= dTmpV
                    rc = SingleToString(rcF)
                Else
                    rc = strTest
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "57718", "subtract from")
            End If
            Call AddHistoryLogEntryStandardValueRule(57718, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueSubtractedFrom, BomHistoryTargets.aDimension, "1")
        End If
        ' Returns by assigning to the function name, which Visual Basic treats as the value
        ' returned at End Function.
        GetWindowInstructionValue_Case515_R57719 = rc
    End Function

    ''' <summary>
    ''' Resolves a frame stopper code for a window. A lookup-table value keyed on the PVC
    ''' Multipurpose moulding answer comes first, and rule 66151 overwrites it with CLP for PVC
    ''' frames answered No Door Stopper. Rule 65951 may then append -FX, and rule 65952 can finally
    ''' replace rc for non-Wood frames that meet one of three custom conditions.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case511(ByVal SourceWindow As AWindow, _
      ByVal AssemblyID As Integer, _
      ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        ' ParentWrapping and Grilleapp are stored on oRule with the window, so oRule carries all
        ' three into every CSRuleVariableValue call below.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strTest As String = String.Empty
        Dim strLookupValue As String = ""
        Dim bRetVal As Boolean
        ' winProps supplies the question answers and the cached custom-condition results that the
        ' rules below and the helpers read.
        Dim winProps As New WindowInfo_WNAIV511(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' oRule is reused for every rule in this method, so SetMainProperties is called again
        ' before each rule; here its first argument, 33255, is also the id the lookup step logs
        ' under.
        oRule.SetMainProperties(33255, 0, 511, 0, 0, 0)
        bRetVal = True
        If bRetVal Then
            ' The lookup id 202 set here is the same one passed as the last argument to
            ' LookupAttribute below.
            oRule.SetLookupProperties(170, 202, "Frame Stopper Types")
            strLookupValue = CSRuleVariableValue(oRule, _
              New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", _
              RuleVariableTypes.Attribute, _
              winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
              RuleSections.aTopLevelSection, _
              "Frame", _
              "PVC Multipurpose moulding"))
            ' The moulding answer is the lookup key, and rc takes the table result as returned,
            ' even when it is empty.
            strTest = DataAccess.LookupAttribute(strLookupValue, String.Empty, String.Empty, "202")
            rc = strTest
            AddHistoryLogEntryLookupTableRule(33255, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueSet, BomHistoryTargets.aDimension, "Frame Stopper Types")
        End If
        oRule.SetMainProperties(66151, 0, 511, 0, 0, 0)
        bRetVal = CSRuleVariableValue(oRule, _
          New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", _
          RuleVariableTypes.Attribute, _
          winProps.QV3_Frame_ExteriorFrameMaterialAnswer, _
          RuleSections.aChildSection, _
          "Frame", _
          "Exterior Frame Material")) = "PVC"
        ' AndAlso means the moulding answer is only read when the exterior material is PVC; the
        ' If/Else then collapses the combined test into bRetVal.
        If bRetVal AndAlso CSRuleVariableValue(oRule, _
          New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", _
          RuleVariableTypes.Attribute, _
          winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
          RuleSections.aChildSection, _
          "Frame", _
          "PVC Multipurpose moulding")) = "No Door Stopper" Then
            bRetVal = True
        Else
            bRetVal = False
        End If
        ' Replaces the lookup result from rule 33255 outright rather than modifying it.
        If bRetVal Then
            strTest = "CLP"
            rc = strTest
            AddHistoryLogEntryStandardValueRule(66151, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueSet, BomHistoryTargets.aDimension, "CLP")
        End If
        oRule.SetMainProperties(65951, 0, 0, 0, 0, 0)
        ' Rule 65951 fires for either of two moulding answers, neither of which is No Door
        ' Stopper. With a consistent answer, it therefore never runs after CLP was set above, and
        ' its helper appends to the lookup value.
        bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", _
                      RuleVariableTypes.Attribute, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
                      RuleSections.aChildSection, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", _
                          RuleVariableTypes.Attribute, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
                          RuleSections.aChildSection, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
        End If
        If bRetVal Then
            rc = GetWindowInstructionValue_Case511_R65951(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(65952, 0, 0, 0, 0, 0)
        ' False = (x = "Wood") is a negation: bRetVal is True when the exterior frame material is
        ' anything other than Wood, including an empty answer.
        bRetVal = False = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", _
                          RuleVariableTypes.Attribute, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, _
                          RuleSections.aChildSection, "Frame", "Exterior Frame Material")) = "Wood")
        If bRetVal Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            bRetVal = winProps.CF_A11I481Cas
        End If
        ' Each fallback re-reads the material answer and pairs it with the next condition, giving
        ' notWood And (A11I481Cas Or A11I482Cas Or A11I483Cas).
        If Not bRetVal Then
            bRetVal = False = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", _
                          RuleVariableTypes.Attribute, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, _
                          RuleSections.aChildSection, "Frame", "Exterior Frame Material")) = "Wood")
            If bRetVal Then
                If winProps.CFNotSet_A11I482Cas Then
                    winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I482Cas = False
                End If
                bRetVal = winProps.CF_A11I482Cas
            End If
        End If
        If Not bRetVal Then
            bRetVal = False = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", _
                          RuleVariableTypes.Attribute, winProps.QV3_Frame_ExteriorFrameMaterialAnswer, _
                          RuleSections.aChildSection, "Frame", "Exterior Frame Material")) = "Wood")
            If bRetVal Then
                If winProps.CFNotSet_A11I483Cas Then
                    winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I483Cas = False
                End If
                bRetVal = winProps.CF_A11I483Cas
            End If
        End If
        ' This helper runs last, so whatever it sets overrides the lookup, the CLP override and
        ' any -FX suffix from the rules above.
        If bRetVal Then
            rc = GetWindowInstructionValue_Case511_R65952(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends -FX to rc when any of three alternatives holds. The first is a negative door call
    ''' width with a Cut Slab custom slab answer, plus A11I521Cdr and A11I521Cfx. The second is
    ''' A11I521Csl with a custom right sidelite, a sidelite cut slab and A11I521Cfx. The third is
    ''' A11I521Cfd alone. An empty rc becomes just -FX.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case511_R65951(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV511, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bRetVal As Boolean
        Dim strTest As String = String.Empty
        oRule.SetMainProperties(65950, 0, 511, 0, 0, 0)
        ' AndAlso skips reading the custom slab answer unless DV4_DoorCallWidthValue is below
        ' zero.
        bRetVal = (winProps.DV4_DoorCallWidthValue < 0) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_CustomSlabMadeToOrderAnswer", _
                      RuleVariableTypes.Attribute, winProps.QV6_DoorPanel_CustomSlabMadeToOrderAnswer, _
                      RuleSections.aChildSection, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab")
        If bRetVal Then
            If winProps.CFNotSet_A11I521Cdr Then
                winProps.CF_A11I521Cdr = CustomCondition("A11I521Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cdr = False
            End If
            bRetVal = winProps.CF_A11I521Cdr
        End If
        If bRetVal Then
            If winProps.CFNotSet_A11I521Cfx Then
                winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfx = False
            End If
            bRetVal = winProps.CF_A11I521Cfx
        End If
        ' Reached when the first alternative failed at any of its steps, since bRetVal holds False
        ' from whichever test failed.
        If Not bRetVal Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bRetVal = winProps.CF_A11I521Csl
            If bRetVal Then
                If winProps.CFNotSet_HasCustomRightSidelite Then
                    winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomRightSidelite = False
                End If
                bRetVal = winProps.CF_HasCustomRightSidelite
            End If
            If bRetVal Then
                If winProps.CFNotSet_IsSideliteCutSlab Then
                    winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSideliteCutSlab = False
                End If
                bRetVal = winProps.CF_IsSideliteCutSlab
            End If
            If bRetVal Then
                ' A11I521Cfx may already be cached from the first alternative, in which case its
                ' stored value is reused instead of being evaluated again.
                If winProps.CFNotSet_A11I521Cfx Then
                    winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cfx = False
                End If
                bRetVal = winProps.CF_A11I521Cfx
            End If
        End If
        ' Last fallback: A11I521Cfd on its own is enough to append the suffix.
        If Not bRetVal Then
            If winProps.CFNotSet_A11I521Cfd Then
                winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfd = False
            End If
            bRetVal = winProps.CF_A11I521Cfd
        End If
        If bRetVal Then
            strTest = "-FX"
            ' Concatenation, not replacement, so the suffix is added to whatever the earlier rules
            ' left in rc.
            rc += strTest
            Call AddHistoryLogEntryStandardValueRule(65950, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueAppended, BomHistoryTargets.aDimension, "-FX")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Chooses between two replacements for rc by moulding answer. No Door Stopper or No
    ''' Multipurpose Moulding leads to CLP through R80749, while PVC Multipurpose moulding or the
    ''' two-step moulding answer leads to the STP1 codes through R80747. The answer sets do not
    ''' overlap, so with a consistent answer at most one branch changes rc, and any other answer
    ''' leaves rc as passed in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case511_R65952(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV511, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bRetVal As Boolean
        oRule.SetMainProperties(80749, 0, 0, 0, 0, 0)
        bRetVal = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", _
                      RuleVariableTypes.Attribute, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
                      RuleSections.aChildSection, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper")
        If Not bRetVal Then
            bRetVal = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", _
                          RuleVariableTypes.Attribute, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
                          RuleSections.aChildSection, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
        End If
        If bRetVal Then
            rc = GetWindowInstructionValue_Case511_R80749(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(80747, 0, 0, 0, 0, 0)
        bRetVal = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", _
                      RuleVariableTypes.Attribute, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
                      RuleSections.aChildSection, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding")
        If Not bRetVal Then
            bRetVal = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", _
                          RuleVariableTypes.Attribute, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
                          RuleSections.aChildSection, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard")
        End If
        If bRetVal Then
            rc = GetWindowInstructionValue_Case511_R80747(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Sets rc to CLP without further tests, discarding the incoming value; the caller's rule 80749
    ''' already did the checking, and the history entry is filed under 80748.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case511_R80749(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV511, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bRetVal As Boolean
        Dim strTest As String = String.Empty
        bRetVal = True
        If bRetVal Then
            strTest = "CLP"
            rc = strTest
            Call AddHistoryLogEntryStandardValueRule(80748, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueSet, BomHistoryTargets.aDimension, "CLP")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Sets rc to STP1-MO, then replaces it with STP1-FX when the same three alternatives as R65951
    ''' hold or the weatherstrip answer is Magnetic Weatherstrip. Unlike R65951, this is a
    ''' replacement rather than an appended suffix, so this method's result is always one of these
    ''' two codes.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case511_R80747(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV511, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bRetVal As Boolean
        Dim strTest As String = String.Empty
        bRetVal = True
        If bRetVal Then
            strTest = "STP1-MO"
            rc = strTest
            Call AddHistoryLogEntryStandardValueRule(65937, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueSet, BomHistoryTargets.aDimension, "STP1-MO")
        End If
        ' The rule number changes to 65938 before the second test, matching the id used when
        ' STP1-FX is logged.
        oRule.SetMainProperties(65938, 0, 511, 0, 0, 0)
        bRetVal = (winProps.DV4_DoorCallWidthValue < 0) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_CustomSlabMadeToOrderAnswer", _
                      RuleVariableTypes.Attribute, winProps.QV6_DoorPanel_CustomSlabMadeToOrderAnswer, _
                      RuleSections.aChildSection, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab")
        If bRetVal Then
            If winProps.CFNotSet_A11I521Cdr Then
                winProps.CF_A11I521Cdr = CustomCondition("A11I521Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cdr = False
            End If
            bRetVal = winProps.CF_A11I521Cdr
        End If
        If bRetVal Then
            If winProps.CFNotSet_A11I521Cfx Then
                winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfx = False
            End If
            bRetVal = winProps.CF_A11I521Cfx
        End If
        If Not bRetVal Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bRetVal = winProps.CF_A11I521Csl
            If bRetVal Then
                If winProps.CFNotSet_HasCustomRightSidelite Then
                    winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomRightSidelite = False
                End If
                bRetVal = winProps.CF_HasCustomRightSidelite
            End If
            If bRetVal Then
                If winProps.CFNotSet_IsSideliteCutSlab Then
                    winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSideliteCutSlab = False
                End If
                bRetVal = winProps.CF_IsSideliteCutSlab
            End If
            If bRetVal Then
                If winProps.CFNotSet_A11I521Cfx Then
                    winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cfx = False
                End If
                bRetVal = winProps.CF_A11I521Cfx
            End If
        End If
        If Not bRetVal Then
            If winProps.CFNotSet_A11I521Cfd Then
                winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfd = False
            End If
            bRetVal = winProps.CF_A11I521Cfd
        End If
        ' A fallback not present in R65951: a Magnetic Weatherstrip answer alone also selects
        ' STP1-FX.
        If Not bRetVal Then
            bRetVal = (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_WeatherstripAnswer", _
                              RuleVariableTypes.Attribute, winProps.QV7_Frame_WeatherstripAnswer, _
                              RuleSections.aChildSection, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        End If
        If bRetVal Then
            strTest = "STP1-FX"
            rc = strTest
            Call AddHistoryLogEntryStandardValueRule(65938, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueSet, BomHistoryTargets.aDimension, "STP1-FX")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Produces a dimension string by running one of two rule helpers, chosen by whether the
    ''' mulling construction method answer is Box to Box - Modular, then rounds the result in a
    ''' final multiply-by-1 step. The two tests use &lt;&gt; and = against the same text, so with a
    ''' consistent answer exactly one helper runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case516(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strTest As String = String.Empty
        Dim rcF As Single = 0
        Dim dTmpV As Single = 0
        Dim bRetVal As Boolean
        Dim winProps As New WindowInfo_WNAIV516(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        oRule.SetMainProperties(57720, 0, 0, 0, 0, 0)
        ' The inequality also holds for an empty or unexpected answer, so those cases go to
        ' R57720.
        bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", _
                      RuleVariableTypes.Attribute, winProps.QV2_UnitType_MullingConstructionMethodAnswer, _
                      RuleSections.aChildSection, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
        If bRetVal Then
            rc = GetWindowInstructionValue_Case516_R57720(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(57723, 0, 0, 0, 0, 0)
        bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", _
                      RuleVariableTypes.Attribute, winProps.QV2_UnitType_MullingConstructionMethodAnswer, _
                      RuleSections.aChildSection, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
        If bRetVal Then
            rc = GetWindowInstructionValue_Case516_R57723(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' The final step is unconditional and always runs on whatever the chosen helper returned.
        bRetVal = True
        If bRetVal Then
            strTest = "1"
            If FormatAsSingle(rc, rcF) Then
                If FormatAsSingle(strTest, dTmpV) Then
                    ' Multiplying by 1 leaves the number unchanged. The step's effect comes from
                    ' the Round call, with a 0.0625 step and RoundingDirections.Down, and from
                    ' rewriting rc through SingleToString.
                    rcF *= dTmpV
                    rcF = Round(rcF, 0.0625F, RoundingDirections.Down)
                    rc = SingleToString(rcF)
                Else
                    rc = strTest
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "62185", "multiply by")
            End If
            AddHistoryLogEntryStandardValueRule(62185, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.aValueMultipliedBy, BomHistoryTargets.aDimension, "1")
        End If
        Return rc
    End Function
#End Region


End Class
