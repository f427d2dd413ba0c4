' Decides, case by case, whether an assembly instruction stays in a window's bill of materials.
' Each case function builds a window-info object for the source window and tests answers, series
' IDs, product types and custom conditions against it. It returns True to keep the instruction and
' False to drop it, and each failed rule writes its own history entry with a rule number. Every
' function starts at True and only ever sets its result to False, so later rules and the _R
' helpers cannot bring back an instruction that an earlier rule dropped. Custom conditions are
' looked up lazily through CFNotSet/CF field pairs on the window-info object, so each one is
' evaluated at most once per object.
Imports WeltaRia.PKLibrary.PKProductInfoLibrary
Imports ZALDETIA.DataServices.PKMiscServices
Imports WeltaRia.PKLibrary.PKXLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the instruction only when custom condition ICAP328 holds for the source window.
    ''' Otherwise it logs rule 59251 and returns False. Cases 354 and 329 through 334 below have the
    ''' same shape and differ only in the window-info type and the logged rule number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case353(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        ' Starts as True, so an instruction that no rule rejects is kept.
        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        ' A new window-info object is created on each call. Its CFNotSet/CF pairs act as a
        ' per-object cache for custom-condition results.
        Dim winProps As New WindowInfo_WNAIE353(SrcWin)
        ' CustomCondition is called only while the NotSet flag is still raised. The flag is
        ' lowered only after the result is stored, so if CustomCondition throws, the flag stays
        ' raised and the condition is not treated as evaluated.
        If winProps.CFNotSet_ICAP328 Then
            winProps.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP328 = False
        End If
        ' A False condition rejects the instruction. The history entry records the rule number and
        ' CStr(False), which is the text "False".
        If (Not winProps.CF_ICAP328) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(59251, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Same ICAP328 gate as Case353. A failure here is logged as rule 59250.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case354(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE354(SrcWin)
        If winProps.CFNotSet_ICAP328 Then
            winProps.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP328 = False
        End If
        If (Not winProps.CF_ICAP328) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(59250, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Same ICAP328 gate. A failure is logged as rule 59249.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case329(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE329(SrcWin)
        If winProps.CFNotSet_ICAP328 Then
            winProps.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP328 = False
        End If
        If (Not winProps.CF_ICAP328) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(59249, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Same ICAP328 gate. A failure is logged as rule 59248.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case330(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE330(SrcWin)
        If winProps.CFNotSet_ICAP328 Then
            winProps.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP328 = False
        End If
        If (Not winProps.CF_ICAP328) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(59248, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Same ICAP328 gate. A failure is logged as rule 59247.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case331(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE331(SrcWin)
        If winProps.CFNotSet_ICAP328 Then
            winProps.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP328 = False
        End If
        If (Not winProps.CF_ICAP328) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(59247, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Same ICAP328 gate. A failure is logged as rule 59246.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case332(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE332(SrcWin)
        If winProps.CFNotSet_ICAP328 Then
            winProps.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP328 = False
        End If
        If (Not winProps.CF_ICAP328) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(59246, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Same ICAP328 gate. A failure is logged as rule 59245.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case333(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE333(SrcWin)
        If winProps.CFNotSet_ICAP328 Then
            winProps.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP328 = False
        End If
        If (Not winProps.CF_ICAP328) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(59245, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Same ICAP328 gate. A failure is logged as rule 59244.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case334(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE334(SrcWin)
        If winProps.CFNotSet_ICAP328 Then
            winProps.CF_ICAP328 = CustomCondition("ICAP328", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP328 = False
        End If
        If (Not winProps.CF_ICAP328) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(59244, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Runs four independent rules in a fixed order: hardware answers, the assembly/condition
    ''' chain, the R66019 helper for certain assemblies, and the product type. The rules do not stop
    ''' at the first failure, so one rejected instruction can produce up to four history entries.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case552(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim cond As Boolean
        Dim winProps As New WindowInfo_WNAIE552(SrcWin)
        ' Rejects only when both answers miss their expected text. Choosing the Level 40 package,
        ' or answering "Yes" to slab prep, is enough to keep the instruction past this rule.
        If ((winProps.QV2_Hardware_Level40SecurityPackageAnswer <> "Level 40 Security Package") _
               AndAlso (winProps.QV3_Hardware_PrepSlabforLatchPlateAnswer <> "Yes")) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(45437, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If

        ' The following "If Not cond" blocks form an ordered OR. cond becomes True when AssemblyID
        ' is 17, 30, 31 or 32 and either AcI621Cf or AcI621Csa holds. Example: for AssemblyID 30
        ' with Cf False and Csa True, both 17 blocks leave cond False, the first 30 block reads Cf
        ' as False, and the second reads Csa as True, so rule 45445 fires. For any other
        ' AssemblyID, no custom condition is evaluated.
        cond = (AssemblyID = 17)
        If cond Then
            ' AcI621Cf is cached on winProps. The later blocks that test it for other IDs would
            ' reuse the stored value rather than call CustomCondition again.
            If winProps.CFNotSet_AcI621Cf Then
                winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI621Cf = False
            End If
            cond = winProps.CF_AcI621Cf
        End If
        ' Reached only when the AssemblyID 17 plus AcI621Cf pair did not hold. It tries the same
        ' ID with the AcI621Csa condition.
        If Not cond Then
            cond = (AssemblyID = 17)
            If cond Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                cond = winProps.CF_AcI621Csa
            End If
        End If
        ' Each remaining block first resets cond to the ID comparison. A block for a non-matching
        ' ID therefore leaves cond False and passes control to the next block.
        If Not cond Then
            cond = (AssemblyID = 30)
            If cond Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                cond = winProps.CF_AcI621Cf
            End If
        End If
        If Not cond Then
            cond = (AssemblyID = 30)
            If cond Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                cond = winProps.CF_AcI621Csa
            End If
        End If
        If Not cond Then
            cond = (AssemblyID = 31)
            If cond Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                cond = winProps.CF_AcI621Cf
            End If
        End If
        If Not cond Then
            cond = (AssemblyID = 31)
            If cond Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                cond = winProps.CF_AcI621Csa
            End If
        End If
        If Not cond Then
            cond = (AssemblyID = 32)
            If cond Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                cond = winProps.CF_AcI621Cf
            End If
        End If
        If Not cond Then
            cond = (AssemblyID = 32)
            If cond Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                cond = winProps.CF_AcI621Csa
            End If
        End If
        ' Here a True cond means rejection, the opposite sense from the ICAP328 gates.
        If cond Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(45445, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If

        ' Assemblies 29, 48, 49, 164, 165 and 166 defer to R66019. The current ruleCheck is passed
        ' in, so an earlier rejection carries through unchanged.
        If ((AssemblyID = 29) OrElse _
            (AssemblyID = 48) OrElse _
            (AssemblyID = 49) OrElse _
            (AssemblyID = 164) OrElse _
            (AssemblyID = 165) OrElse _
            (AssemblyID = 166)) Then
            ruleCheck = CSAssemblyInstructionFiltering_Case552_R66019(SourceWindow, AssemblyID, InstructionID, ruleCheck, winProps)
        End If

        ' Tested last and regardless of earlier outcomes. A Tuffwalker window is always rejected
        ' and logs 57800, even if an earlier rule already rejected it.
        If (winProps.iPType = ProductTypes.Tuffwalker) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(57800, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Rejects unless AcI532Cstkw or AcI532Cwstk holds. It works like an OrElse across two cached
    ''' custom conditions and returns rc unchanged when either one is True.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case552_R66019(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE552) As Boolean
        If (winProps.CFNotSet_AcI532Cstkw) Then
            winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI532Cstkw = False
        End If
        ' AndAlso skips evaluating Cwstk once Cstkw is True. The test below also short-circuits on
        ' Cstkw, so CF_AcI532Cwstk is read only after it has been filled in here.
        If ((Not winProps.CF_AcI532Cstkw) AndAlso (winProps.CFNotSet_AcI532Cwstk)) Then
            winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI532Cwstk = False
        End If
        If ((Not winProps.CF_AcI532Cstkw) AndAlso (Not winProps.CF_AcI532Cwstk)) Then
            rc = False
            AddHistoryLogEntryFilterRule(57580, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Rejects windows in series 1 or 18 and logs 76772. Every other series is kept.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1013(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE1013(SrcWin)
        If ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18)) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76772, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck
    End Function

    ''' <summary>
    ''' Same series 1/18 rejection as Case1013, logged as 76773.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1027(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE1027(SrcWin)
        If ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18)) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76773, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck
    End Function

    ''' <summary>
    ''' Unlike its neighbours, this rule keeps only series 19 and 24. Example: series 18 is rejected
    ''' with 76776, and series 19 is kept.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1034(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE1034(SrcWin)
        If ((winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24)) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76776, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If

        Return ruleCheck

    End Function

    ''' <summary>
    ''' First rejects series 1, 18, 19 and 24. For PushPullBall base-type windows it then runs the
    ''' chain R76754, R76755, R76756, which narrows by series, by assembly answer and then by frame
    ''' width. Only the innermost helper can reject. Case1009 applies the reverse test to the same
    ''' gates.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1006(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE1006(SrcWin)
        If ((winProps.iSeriesID = 1) OrElse _
            (winProps.iSeriesID = 18) OrElse _
            (winProps.iSeriesID = 19) OrElse _
            (winProps.iSeriesID = 24)) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76760, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If

        ' Tests the base product type (iBasePType), not iPType. The chain runs even when the
        ' series rule has already rejected, so a rejected instruction may log twice.
        If (winProps.iBasePType = ProductTypes.PushPullBall) Then
            ruleCheck = CSAssemblyInstructionFiltering_Case1006_R76754(SourceWindow, AssemblyID, InstructionID, ruleCheck, winProps)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Gate on series 2, 4, 5, 6, 21, 22 or 23. Any other series returns rc untouched.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1006_R76754(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE1006) As Boolean
        If ((winProps.iSeriesID = 5) OrElse _
            (winProps.iSeriesID = 4) OrElse _
            (winProps.iSeriesID = 2) OrElse _
            (winProps.iSeriesID = 6) OrElse _
            (winProps.iSeriesID = 21) OrElse _
            (winProps.iSeriesID = 22) OrElse _
            (winProps.iSeriesID = 23)) Then
            rc = CSAssemblyInstructionFiltering_Case1006_R76755(SourceWindow, AssemblyID, InstructionID, rc, winProps)
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Gate on the three assembled or partly assembled answers. Any other answer, including an
    ''' empty one, returns rc untouched.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1006_R76755(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE1006) As Boolean
        If ((winProps.QV2_UnitType_AssemblyAnswer = "Assembled") _
               OrElse (winProps.QV2_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled)") _
               OrElse (winProps.QV2_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)")) Then
            rc = CSAssemblyInstructionFiltering_Case1006_R76756(SourceWindow, AssemblyID, InstructionID, rc, winProps)
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Rejects with 76753 when either frame-width range condition holds. The 7-8 range is evaluated
    ''' only when the 0-7 range is False, so at most two CustomCondition calls are made.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1006_R76756(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE1006) As Boolean
        If (winProps.CFNotSet_isCallFrameWidth07) Then
            winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_isCallFrameWidth07 = False
        End If
        If ((Not winProps.CF_isCallFrameWidth07) AndAlso (winProps.CFNotSet_isCallFrameWidth78)) Then
            winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_isCallFrameWidth78 = False
        End If
        If (winProps.CF_isCallFrameWidth07 OrElse winProps.CF_isCallFrameWidth78) Then
            rc = False
            AddHistoryLogEntryFilterRule(76753, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Rejects series 1, 18, 19 and 24 with 76785. It then rejects with 76752 exactly when the
    ''' Case1006 chain would not. Example: a PushPullBall window in series 4, "Assembled", with the
    ''' 0-7 width condition True is rejected by Case1006 and kept here. The same window in series 3
    ''' is rejected here at the series step, and Case1006 keeps it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1009(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim cond As Boolean
        Dim winProps As New WindowInfo_WNAIE1009(SrcWin)
        If ((winProps.iSeriesID = 1) OrElse _
            (winProps.iSeriesID = 18) OrElse _
            (winProps.iSeriesID = 19) OrElse _
            (winProps.iSeriesID = 24)) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76785, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        ' cond means "reject". Each following test runs only while cond is still False, so the
        ' checks are an ordered OR. The custom conditions are reached only when the product,
        ' series and answer gates all pass.
        cond = (winProps.iBasePType <> ProductTypes.PushPullBall)
        If Not cond Then
            cond = ((winProps.iSeriesID <> 4) AndAlso _
                (winProps.iSeriesID <> 5) AndAlso _
                (winProps.iSeriesID <> 2) AndAlso _
                (winProps.iSeriesID <> 6) AndAlso _
                (winProps.iSeriesID <> 21) AndAlso _
                (winProps.iSeriesID <> 22) AndAlso _
                (winProps.iSeriesID <> 23))
        End If
        If Not cond Then
            ' True when the answer is none of the three accepted values, so an empty or unexpected
            ' answer rejects.
            cond = ((winProps.QV2_UnitType_AssemblyAnswer <> "Knocked Down (Frame Assembled)") _
                AndAlso (winProps.QV2_UnitType_AssemblyAnswer <> "Assembled") _
                AndAlso (winProps.QV2_UnitType_AssemblyAnswer <> "Knocked Down (Frame Assembled, Handle Installed)"))
        End If
        If Not cond Then
            If (winProps.CFNotSet_isCallFrameWidth07) Then
                winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_isCallFrameWidth07 = False
            End If
            ' If the 0-7 width condition holds, cond becomes False and the instruction is kept
            ' without evaluating the 7-8 condition. Rejection needs both width conditions to be
            ' False.
            cond = Not winProps.CF_isCallFrameWidth07
            If cond Then
                If (winProps.CFNotSet_isCallFrameWidth78) Then
                    winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_isCallFrameWidth78 = False
                End If
                cond = Not winProps.CF_isCallFrameWidth78
            End If
        End If
        If cond Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76752, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck

    End Function

    ''' <summary>
    ''' Same series 1/18 rejection, logged as 76771.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1012(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE1012(SrcWin)
        If ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18)) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76771, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck
    End Function

    ''' <summary>
    ''' Same series 1/18 rejection, logged as 76770.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1033(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE1033(SrcWin)
        If ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18)) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76770, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck
    End Function

    ''' <summary>
    ''' Two independent rules that can both fire. Example: a series 1 window answering "Flat" logs
    ''' only 76769. A series 5 window with any door model other than "Flat" or "Embossed" logs only
    ''' 76663. A series 18 window with such a model logs both.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1016(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE1016(SrcWin)
        If ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18)) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76769, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        ' Keeps only the two listed door models. An empty answer counts as neither and rejects.
        If (winProps.QV2_Garden_DoorModelAnswer <> "Flat") AndAlso (winProps.QV2_Garden_DoorModelAnswer <> "Embossed") Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76663, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If

        Return ruleCheck

    End Function

    ''' <summary>
    ''' Same series 1/18 rejection, logged as 76768.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1020(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim SrcWin As WeltaRia.AWindow

        Dim ruleCheck As Boolean = True
        SrcWin = SourceWindow
        Dim winProps As New WindowInfo_WNAIE1020(SrcWin)
        If ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18)) Then
            ruleCheck = False
            AddHistoryLogEntryFilterRule(76768, CStr(ruleCheck), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Instruction)
        End If
        Return ruleCheck
    End Function
End Class
