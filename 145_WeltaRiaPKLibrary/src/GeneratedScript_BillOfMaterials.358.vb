' These rule-case functions compute the text of a window assembly's bill-of-materials instruction.
' Each one reads question answers through CSRuleVariableValue and named custom conditions through
' CustomCondition, then sets or appends either fixed text or a value looked up from a table. Every
' change is logged with a history entry marked Replaces or IsAppendedTo. The case-431 functions
' take the running value rc, a shared BOMRule and a WindowInfo_WNAIV431 from the caller, and
' return the updated value. The 408, 206 and 208 functions build their own rule context and start
' from an empty string. Within each function the rules run in a fixed order, so a later Replaces
' discards any text that earlier rules set or appended.
Imports ZALDETIA.DataLayer.VSA
Imports ZALDETIA.DataLayer.PK
Imports ZALDETIA.DataLayer.VSA.VSADL
Imports ZALDETIA.BOMGenerators
Imports WeltaRia
Imports ZALDETIA.ComponentIntegration

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Rule Cases"
    ''' <summary>
    ''' Appends "-FX" to rc when any of three alternatives holds. A: the door call width is
    ''' negative, the slab answer is "Cut Slab", and A11I520Cdr and A11I520Cfx are both true. B:
    ''' A11I520Csl, HasCustomRightSidelite, IsSideliteCutSlab and A11I520Cfx are all true. C:
    ''' A11I520Cfd is true. B is tried only when A fails, and C only when both fail. rc is passed
    ''' ByVal, so the caller must use the returned string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case431_R65971(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV431, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        '*** START: Generated Script Code for 431 / 65971
        Dim InstructionValue As String = String.Empty
        ' The rule ID set here and written to the history log is 65973, not the 65971 in the
        ' method name.
        oRule.SetMainProperties(65973, 0, 431, 0, 0, 0)
        ' Because AndAlso short-circuits, the slab question is read only when
        ' DV3_DoorCallWidthValue is below zero. A width of 0 or more fails alternative A straight
        ' away.
        Dim RuleCondition As Boolean = ((winProps.DV3_DoorCallWidthValue < 0) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Condition, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab"))
        If RuleCondition Then
            ' Each CFNotSet_ flag guards its CF_ value. CustomCondition runs at most once per
            ' winProps instance, and later checks of the same name reuse the stored Boolean. This
            ' holds across methods that share the same winProps.
            If winProps.CFNotSet_A11I520Cdr Then
                winProps.CF_A11I520Cdr = Me.CustomCondition("A11I520Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cdr = False
            End If
            RuleCondition = winProps.CF_A11I520Cdr
        End If
        If RuleCondition Then
            If winProps.CFNotSet_A11I520Cfx Then
                winProps.CF_A11I520Cfx = Me.CustomCondition("A11I520Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cfx = False
            End If
            RuleCondition = winProps.CF_A11I520Cfx
        End If
        ' Alternative B overwrites RuleCondition from scratch, so a partial match in A does not
        ' carry over. Each later term is evaluated only while the chain is still true.
        If Not RuleCondition Then
            If winProps.CFNotSet_A11I520Csl Then
                winProps.CF_A11I520Csl = Me.CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Csl = False
            End If
            RuleCondition = winProps.CF_A11I520Csl
            If RuleCondition Then
                ' HasCustomRightSidelite and IsSideliteCutSlab are shared by the 520, 521 and 522
                ' variants. After one variant computes them, the others reuse the cached result.
                If winProps.CFNotSet_HasCustomRightSidelite Then
                    winProps.CF_HasCustomRightSidelite = Me.CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomRightSidelite = False
                End If
                RuleCondition = winProps.CF_HasCustomRightSidelite
            End If
            If RuleCondition Then
                If winProps.CFNotSet_IsSideliteCutSlab Then
                    winProps.CF_IsSideliteCutSlab = Me.CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSideliteCutSlab = False
                End If
                RuleCondition = winProps.CF_IsSideliteCutSlab
            End If
            If RuleCondition Then
                ' If alternative A reached its second check, A11I520Cfx is already cached, so the
                ' guard skips a second CustomCondition call.
                If winProps.CFNotSet_A11I520Cfx Then
                    winProps.CF_A11I520Cfx = Me.CustomCondition("A11I520Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I520Cfx = False
                End If
                RuleCondition = winProps.CF_A11I520Cfx
            End If
        End If
        ' Alternative C is evaluated only when both A and B are false. A true A or B never
        ' triggers the A11I520Cfd evaluation.
        If Not RuleCondition Then
            If winProps.CFNotSet_A11I520Cfd Then
                winProps.CF_A11I520Cfd = Me.CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cfd = False
            End If
            RuleCondition = winProps.CF_A11I520Cfd
        End If
        ' Example: rc "ABC", width -1, answer "Cut Slab", Cdr true, Cfx false, Csl false, Cfd
        ' true. A and B fail, C passes, so rc becomes "ABC-FX". With Cfd false, rc stays "ABC".
        If RuleCondition Then
            InstructionValue = "-FX"
            rc = rc + InstructionValue
            Me.AddHistoryLogEntryStandardValueRule(65973, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsAppendedTo, BomHistoryTargets.Standard, "-FX")
        End If

        Return (rc)
        '*** END: Generated Script Code for 431 / 65971 
    End Function
    ''' <summary>
    ''' Same three-alternative logic as the 65971 case, using the A11I521-named conditions. It
    ''' shares HasCustomRightSidelite and IsSideliteCutSlab with the other variants.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case431_R65980(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV431, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        '*** START: Generated Script Code for 431 / 65980
        Dim InstructionValue As String = String.Empty
        ' Rule ID 65978 is used both here and in the history entry below.
        oRule.SetMainProperties(65978, 0, 431, 0, 0, 0)
        Dim RuleCondition As Boolean = ((winProps.DV3_DoorCallWidthValue < 0) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Condition, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab"))
        If RuleCondition Then
            If winProps.CFNotSet_A11I521Cdr Then
                winProps.CF_A11I521Cdr = Me.CustomCondition("A11I521Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cdr = False
            End If
            RuleCondition = winProps.CF_A11I521Cdr
        End If
        If RuleCondition Then
            If winProps.CFNotSet_A11I521Cfx Then
                winProps.CF_A11I521Cfx = Me.CustomCondition("A11I521Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfx = False
            End If
            RuleCondition = winProps.CF_A11I521Cfx
        End If
        If Not RuleCondition Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = Me.CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            RuleCondition = winProps.CF_A11I521Csl
            If RuleCondition Then
                ' When the same winProps was already passed to the 65971 case and that case
                ' reached this check, the cached value is reused here.
                If winProps.CFNotSet_HasCustomRightSidelite Then
                    winProps.CF_HasCustomRightSidelite = Me.CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomRightSidelite = False
                End If
                RuleCondition = winProps.CF_HasCustomRightSidelite
            End If
            If RuleCondition Then
                If winProps.CFNotSet_IsSideliteCutSlab Then
                    winProps.CF_IsSideliteCutSlab = Me.CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSideliteCutSlab = False
                End If
                RuleCondition = winProps.CF_IsSideliteCutSlab
            End If
            If RuleCondition Then
                If winProps.CFNotSet_A11I521Cfx Then
                    winProps.CF_A11I521Cfx = Me.CustomCondition("A11I521Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cfx = False
                End If
                RuleCondition = winProps.CF_A11I521Cfx
            End If
        End If
        If Not RuleCondition Then
            If winProps.CFNotSet_A11I521Cfd Then
                winProps.CF_A11I521Cfd = Me.CustomCondition("A11I521Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfd = False
            End If
            RuleCondition = winProps.CF_A11I521Cfd
        End If
        ' On success the suffix is appended to whatever rc held on entry. Calling this after
        ' another "-FX" rule on the same rc would give two suffixes.
        If RuleCondition Then
            InstructionValue = "-FX"
            rc = rc + InstructionValue
            Me.AddHistoryLogEntryStandardValueRule(65978, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsAppendedTo, BomHistoryTargets.Standard, "-FX")
        End If

        Return (rc)
        '*** END: Generated Script Code for 431 / 65980 
    End Function
    ''' <summary>
    ''' Same three-alternative logic again, using the A11I522-named conditions and rule ID 65984 for
    ''' both setup and logging.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case431_R65986(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV431, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        '*** START: Generated Script Code for 431 / 65986
        Dim InstructionValue As String = String.Empty
        oRule.SetMainProperties(65984, 0, 431, 0, 0, 0)
        Dim RuleCondition As Boolean = ((winProps.DV3_DoorCallWidthValue < 0) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Condition, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab"))
        If RuleCondition Then
            If winProps.CFNotSet_A11I522Cdr Then
                winProps.CF_A11I522Cdr = Me.CustomCondition("A11I522Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cdr = False
            End If
            RuleCondition = winProps.CF_A11I522Cdr
        End If
        If RuleCondition Then
            If winProps.CFNotSet_A11I522Cfx Then
                winProps.CF_A11I522Cfx = Me.CustomCondition("A11I522Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cfx = False
            End If
            RuleCondition = winProps.CF_A11I522Cfx
        End If
        If Not RuleCondition Then
            If winProps.CFNotSet_A11I522Csl Then
                winProps.CF_A11I522Csl = Me.CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = False
            End If
            RuleCondition = winProps.CF_A11I522Csl
            If RuleCondition Then
                ' HasCustomRightSidelite may already be cached from the 520 or 521 variants, so
                ' CustomCondition is not called again.
                If winProps.CFNotSet_HasCustomRightSidelite Then
                    winProps.CF_HasCustomRightSidelite = Me.CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomRightSidelite = False
                End If
                RuleCondition = winProps.CF_HasCustomRightSidelite
            End If
            If RuleCondition Then
                If winProps.CFNotSet_IsSideliteCutSlab Then
                    winProps.CF_IsSideliteCutSlab = Me.CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSideliteCutSlab = False
                End If
                RuleCondition = winProps.CF_IsSideliteCutSlab
            End If
            If RuleCondition Then
                If winProps.CFNotSet_A11I522Cfx Then
                    winProps.CF_A11I522Cfx = Me.CustomCondition("A11I522Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Cfx = False
                End If
                RuleCondition = winProps.CF_A11I522Cfx
            End If
        End If
        If Not RuleCondition Then
            If winProps.CFNotSet_A11I522Cfd Then
                winProps.CF_A11I522Cfd = Me.CustomCondition("A11I522Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cfd = False
            End If
            RuleCondition = winProps.CF_A11I522Cfd
        End If
        ' Example: rc "X" and only A11I522Cfd true gives "X-FX"; no alternative true returns "X"
        ' unchanged.
        If RuleCondition Then
            InstructionValue = "-FX"
            rc = rc + InstructionValue
            Me.AddHistoryLogEntryStandardValueRule(65984, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsAppendedTo, BomHistoryTargets.Standard, "-FX")
        End If

        Return (rc)
        '*** END: Generated Script Code for 431 / 65986 
    End Function
    ''' <summary>
    ''' Produces "CLP" as a full replacement in two ways. First, a PVC exterior frame whose
    ''' multipurpose moulding answer is "No Door Stopper". Second, any of the A11I481Cas, A11I482Cas
    ''' or A11I483Cas conditions being true, which is handled by the 65966 case.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case431_R65965(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV431, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        '*** START: Generated Script Code for 431 / 65965
        Dim InstructionValue As String = String.Empty
        ' The rule ID is 66153, and the same BOMRule is passed on unchanged to the 65966 case
        ' below.
        oRule.SetMainProperties(66153, 0, 431, 0, 0, 0)
        ' Both answers must match exactly: "PVC" and "No Door Stopper". The second answer is read
        ' only when the first matches.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) = "PVC") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper")) Then
            InstructionValue = "CLP"
            ' Replaces rc rather than appending, so any text the caller passed in is lost when
            ' this fires.
            rc = InstructionValue
            Me.AddHistoryLogEntryStandardValueRule(66153, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replaces, BomHistoryTargets.Standard, "CLP")
        End If
        ' The three Cas conditions are tried in order, and the chain stops at the first true one.
        ' For example, when 481 is true, 482 and 483 are never evaluated or cached.
        If winProps.CFNotSet_A11I481Cas Then
            winProps.CF_A11I481Cas = Me.CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I481Cas = False
        End If
        Dim RuleCondition As Boolean = winProps.CF_A11I481Cas
        If Not RuleCondition Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = Me.CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            RuleCondition = winProps.CF_A11I482Cas
        End If
        If Not RuleCondition Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = Me.CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            RuleCondition = winProps.CF_A11I483Cas
        End If
        ' Runs even if the PVC rule already set "CLP". Then rc is rewritten to the same value and
        ' a second history entry is logged.
        If RuleCondition Then
            rc = Me.GetWindowInstructionValue_Case431_R65966(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return (rc)
        '*** END: Generated Script Code for 431 / 65965 
    End Function
    ''' <summary>
    ''' Sets rc to "CLP" unconditionally. It is reached only through the 65965 case after one of its
    ''' Cas conditions passed. It does not call SetMainProperties, so oRule keeps whatever rule
    ''' properties the caller last set.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case431_R65966(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV431, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        '*** START: Generated Script Code for 431 / 65966
        Dim InstructionValue As String = String.Empty
        '!Rule # 65966, order # 1
        If (True) Then
            InstructionValue = "CLP"
            rc = InstructionValue
            ' The history entry records rule ID 80754.
            Me.AddHistoryLogEntryStandardValueRule(80754, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replaces, BomHistoryTargets.Standard, "CLP")
        End If
        Return (rc)
        '*** END: Generated Script Code for 431 / 65966 
    End Function
    ''' <summary>
    ''' Chooses between two mutually exclusive instruction texts for storm door preparation, based
    ''' on the frame and brickmould prep answers and the cached IsClientFrench condition. It returns
    ''' an empty string when neither prep answer is "Yes".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case408(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '*** START: Generated Script Code for 408 / 64342, 64341
        Dim InstructionValue As String = String.Empty
        ' SourceWindow is dereferenced with no Nothing check, so the caller must supply a window.
        Dim win As AWindow = SourceWindow
        Dim wrap As MIREVELWrapping = Nothing
        Dim gapp As AGrilleApp = Nothing
        wrap = win.ParentWrapping
        gapp = win.Grilleapp
        ' oRule carries the window, its parent wrapping and its grille application. Each rule
        ' below then sets its own main properties on this one shared object.
        Dim oRule As New BOMRule()
        oRule.Window = win
        oRule.Wrapping = wrap
        oRule.GrilleApp = gapp
        Dim InstructionValueParam As String = String.Empty
        Dim RuleCondition As Boolean
        ' winProps is created new for each call, so the IsClientFrench cache lasts only for this
        ' evaluation and is shared by the two rules below.
        Dim winProps As New WindowInfo_WNAIV408(win)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '!Rule # 64341, order # 1
        oRule.SetMainProperties(64341, 0, 408, 0, 0, 0)
        ' Rule 64341 is true when either prep answer is "Yes" and the client is not French. The
        ' brickmould answer is read only if the frame answer does not already make the rule true.
        RuleCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PrepFrameforStormDoorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Frame_PrepFrameforStormDoorAnswer, RuleSections.Condition, "Frame", "Prep Frame for Storm Door")) = "Yes")
        If RuleCondition Then
            If winProps.CFNotSet_IsClientFrench Then
                winProps.CF_IsClientFrench = Me.CustomCondition("IsClientFrench", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsClientFrench = False
            End If
            ' The custom condition is evaluated only after a "Yes" answer. When both prep answers
            ' are something else, CustomCondition is never called.
            RuleCondition = Not winProps.CF_IsClientFrench
        End If
        If Not RuleCondition Then
            RuleCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_PrepBrickmouldforStormDoorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_PrepBrickmouldforStormDoorAnswer, RuleSections.Condition, "Frame", "Prep Brickmould for Storm Door")) = "Yes")
            If RuleCondition Then
                If winProps.CFNotSet_IsClientFrench Then
                    winProps.CF_IsClientFrench = Me.CustomCondition("IsClientFrench", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsClientFrench = False
                End If
                RuleCondition = Not winProps.CF_IsClientFrench
            End If
        End If
        ' Example: frame prep "Yes", IsClientFrench false gives "STORM PREP". Rule 64342 below
        ' then evaluates false with the same cached flag and leaves this value in place.
        If RuleCondition Then
            InstructionValueParam = "STORM PREP"
            InstructionValue = InstructionValueParam
            Me.AddHistoryLogEntryStandardValueRule(64341, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replaces, BomHistoryTargets.Standard, "STORM PREP")
        End If

        '!Rule # 64342, order # 2
        oRule.SetMainProperties(64342, 0, 408, 0, 0, 0)
        ' Mirror of rule 64341 with the French test not negated. Because both rules read the same
        ' cached flag, at most one of the two texts is produced.
        RuleCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PrepFrameforStormDoorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Frame_PrepFrameforStormDoorAnswer, RuleSections.Condition, "Frame", "Prep Frame for Storm Door")) = "Yes")
        If RuleCondition Then
            If winProps.CFNotSet_IsClientFrench Then
                winProps.CF_IsClientFrench = Me.CustomCondition("IsClientFrench", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsClientFrench = False
            End If
            RuleCondition = winProps.CF_IsClientFrench
        End If
        If Not RuleCondition Then
            RuleCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_PrepBrickmouldforStormDoorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_PrepBrickmouldforStormDoorAnswer, RuleSections.Condition, "Frame", "Prep Brickmould for Storm Door")) = "Yes")
            If RuleCondition Then
                If winProps.CFNotSet_IsClientFrench Then
                    winProps.CF_IsClientFrench = Me.CustomCondition("IsClientFrench", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsClientFrench = False
                End If
                RuleCondition = winProps.CF_IsClientFrench
            End If
        End If
        ' Example: brickmould prep "Yes", frame prep "No", IsClientFrench true gives "PREP
        ' CONTRE-PORTE".
        If RuleCondition Then
            InstructionValueParam = "PREP CONTRE-PORTE"
            InstructionValue = InstructionValueParam
            Me.AddHistoryLogEntryStandardValueRule(64342, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replaces, BomHistoryTargets.Standard, "PREP CONTRE-PORTE")
        End If

        Return (InstructionValue)
        '*** END: Generated Script Code for 408 / 64342, 64341
    End Function
    ''' <summary>
    ''' Builds a hardware instruction from eight rules run in order, combining replacements,
    ''' appended separators and table lookups. A later Replaces rule wipes everything before it. In
    ''' particular, the hardware-type rules 60674 and 85280 override all the strike, hinge and
    ''' deadbolt text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case206(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '*** START: Generated Script Code for 206 / 25774, 56464, 44719, 44721, 44722, 60329, 60674, 85280
        Dim InstructionValue As String = String.Empty
        Dim win As AWindow = SourceWindow
        Dim wrap As MIREVELWrapping = Nothing
        Dim gapp As AGrilleApp = Nothing
        wrap = win.ParentWrapping
        gapp = win.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = win
        oRule.Wrapping = wrap
        oRule.GrilleApp = gapp
        Dim InstructionValueParam As String = String.Empty
        Dim TableValue As String = ""
        ' No oAttributes is created here; every rule in this case reads question answers or does
        ' table lookups.
        Dim winProps As New WindowInfo_WNAIV206(win)

        '!Rule # 25774, order # 1
        oRule.SetMainProperties(25774, 0, 206, 0, 0, 0)
        ' Rules 25774 and 56464 test different answers to the same question, so at most one of
        ' them sets the base value.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_PrepWoodFrameforSecurityPlateAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_PrepWoodFrameforSecurityPlateAnswer, RuleSections.Condition, "Hardware", "Prep Wood Frame for Security Plate")) = "Yes") Then
            InstructionValueParam = "STK"
            InstructionValue = InstructionValueParam
            Me.AddHistoryLogEntryStandardValueRule(25774, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replaces, BomHistoryTargets.Standard, "STK")
        End If

        '!Rule # 56464, order # 2
        oRule.SetMainProperties(56464, 0, 206, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_PrepWoodFrameforSecurityPlateAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_PrepWoodFrameforSecurityPlateAnswer, RuleSections.Condition, "Hardware", "Prep Wood Frame for Security Plate")) = "Strike and plate") Then
            InstructionValueParam = "STK W. PLT."
            InstructionValue = InstructionValueParam
            Me.AddHistoryLogEntryStandardValueRule(56464, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replaces, BomHistoryTargets.Standard, "STK W. PLT.")
        End If

        '!Rule # 44719, order # 3
        oRule.SetMainProperties(44719, 0, 206, 0, 0, 0)
        ' Runs after the security-plate rules, so "L40 STK" replaces "STK" or "STK W. PLT." when
        ' the Level 40 package is chosen.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_Level40SecurityPackageAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_Level40SecurityPackageAnswer, RuleSections.Condition, "Hardware", "Level 40 Security Package")) = "Level 40 Security Package") Then
            InstructionValueParam = "L40 STK"
            InstructionValue = InstructionValueParam
            Me.AddHistoryLogEntryStandardValueRule(44719, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replaces, BomHistoryTargets.Standard, "L40 STK")
        End If

        '!Rule # 44721, order # 4
        oRule.SetMainProperties(44721, 0, 206, 0, 0, 0)
        ' The separator is appended when either the Level 40 package or "Strike and plate" was
        ' chosen. Both cases also append the hinge color code from the nested rule 44722.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_Level40SecurityPackageAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_Level40SecurityPackageAnswer, RuleSections.Condition, "Hardware", "Level 40 Security Package")) = "Level 40 Security Package") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_PrepWoodFrameforSecurityPlateAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_PrepWoodFrameforSecurityPlateAnswer, RuleSections.Condition, "Hardware", "Prep Wood Frame for Security Plate")) = "Strike and plate")) Then
            InstructionValueParam = "-"
            InstructionValue = InstructionValue + InstructionValueParam
            Me.AddHistoryLogEntryStandardValueRule(44721, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsAppendedTo, BomHistoryTargets.Standard, "-")

            '!Rule # 44722, order # 5
            oRule.SetMainProperties(44722, 0, 206, 0, 0, 0)
            ' The lookup uses the hinge type answer as its key. The attribute ID passed as text to
            ' LookupAttribute matches the second argument given here.
            oRule.SetLookupProperties(345, 392, "Hardware Hinge Color Code")
            TableValue = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_HingeTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_Hardware_HingeTypeAnswer, RuleSections.Lookup, "Hardware", "Hinge Type"))
            InstructionValueParam = Me.DataAccess.LookupAttribute(TableValue, String.Empty, String.Empty, "392")
            InstructionValue = InstructionValue + InstructionValueParam
            ' The history entry names the lookup table, not a fixed value, because the appended
            ' text comes from data.
            Me.AddHistoryLogEntryLookupTableRule(44722, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsAppendedTo, BomHistoryTargets.Standard, "Hardware Hinge Color Code")

        End If

        '!Rule # 60329, order # 6
        oRule.SetMainProperties(60329, 0, 206, 0, 0, 0)
        ' Accepts exactly the two answers "Prepared for 2.25" and "Prepared for 2.75"; the same
        ' question is read in both comparisons.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV5_Hardware_FrameDeadboltPrepAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_Hardware_FrameDeadboltPrepAnswer, RuleSections.Condition, "Hardware", "Frame Deadbolt Prep")) = "Prepared for 2.25") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Hardware_FrameDeadboltPrepAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_Hardware_FrameDeadboltPrepAnswer, RuleSections.Condition, "Hardware", "Frame Deadbolt Prep")) = "Prepared for 2.75")) Then
            oRule.SetLookupProperties(381, 443, "Strike Deadbolt Prep")
            TableValue = Me.CSRuleVariableValue(oRule, New RuleVariable("QV5_Hardware_FrameDeadboltPrepAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_Hardware_FrameDeadboltPrepAnswer, RuleSections.Lookup, "Hardware", "Frame Deadbolt Prep"))
            InstructionValueParam = Me.DataAccess.LookupAttribute(TableValue, String.Empty, String.Empty, "443")
            ' Appended with no separator. If no earlier rule fired, the result is just the lookup
            ' value.
            InstructionValue = InstructionValue + InstructionValueParam
            Me.AddHistoryLogEntryLookupTableRule(60329, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsAppendedTo, BomHistoryTargets.Standard, "Strike Deadbolt Prep")
        End If

        '!Rule # 60674, order # 7
        oRule.SetMainProperties(60674, 0, 206, 0, 0, 0)
        ' Any of the three multipoint answers replaces the whole value with "MULTI", discarding
        ' the strike, hinge and deadbolt text.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_HardwareTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_HardwareTypeAnswer, RuleSections.Condition, "Hardware", "Hardware Type")) = "Multipoint Lock Installed") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_HardwareTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_HardwareTypeAnswer, RuleSections.Condition, "Hardware", "Hardware Type")) = "Multipoint Lock Installed (Active Only)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_HardwareTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_HardwareTypeAnswer, RuleSections.Condition, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active")) Then
            InstructionValueParam = "MULTI"
            InstructionValue = InstructionValueParam
            Me.AddHistoryLogEntryStandardValueRule(60674, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replaces, BomHistoryTargets.Standard, "MULTI")
        End If

        '!Rule # 85280, order # 8
        oRule.SetMainProperties(85280, 0, 206, 0, 0, 0)
        ' Being last, "P-BAR" is what survives whenever the hardware type is "Pull Bar". For
        ' example, "Strike and plate" with a "Prepared for 2.25" deadbolt first builds "STK W.
        ' PLT.-" plus the hinge code plus the deadbolt code, and then ends as "P-BAR".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_HardwareTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_Hardware_HardwareTypeAnswer, RuleSections.Condition, "Hardware", "Hardware Type")) = "Pull Bar") Then
            InstructionValueParam = "P-BAR"
            InstructionValue = InstructionValueParam
            Me.AddHistoryLogEntryStandardValueRule(85280, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replaces, BomHistoryTargets.Standard, "P-BAR")
        End If

        ' Returns an empty string when no rule matched.
        Return (InstructionValue)
        '*** END: Generated Script Code for 206 / 25774, 56464, 44719, 44721, 44722, 60329, 60674, 85280
    End Function
    ''' <summary>
    ''' Returns the "Bore Height" instruction value taken from the current assembly through
    ''' GetOtherAssemblyInstructionValue, appended to an empty string, and logs it as a virtual
    ''' function rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case208(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '*** START: Generated Script Code for 208 / 26312
        Dim InstructionValue As String = String.Empty
        Dim win As AWindow = SourceWindow
        Dim wrap As MIREVELWrapping = Nothing
        Dim gapp As AGrilleApp = Nothing
        wrap = win.ParentWrapping
        gapp = win.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = win
        oRule.Wrapping = wrap
        oRule.GrilleApp = gapp
        Dim InstructionValueParam As String = String.Empty
        ' oAttributes ties the lookup to this window and assembly;
        ' GetOtherAssemblyInstructionValue reads through it.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '!Rule # 26312, order # 1
        If (True) Then
            ' The rule is unconditional, and the starting value is empty, so the returned text is
            ' exactly what this call yields.
            InstructionValueParam = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Bore Height")
            InstructionValue = InstructionValue + InstructionValueParam
            ' The argument strings are logged in the same order they were passed to the function.
            Me.AddHistoryLogEntryVirtualFunctionRule(26312, InstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IsAppendedTo, BomHistoryTargets.Standard, "Get Other Assembly Instruction Value", (New String() {"Current Assembly", "Bore Height"}))
        End If
        Return (InstructionValue)
        '*** END: Generated Script Code for 208 / 26312
    End Function
#End Region

End Class
