' Decides, case by case, whether an assembly instruction stays in a window's bill of materials.
' Each case function builds or receives a WindowInfo wrapper over the source window and starts
' from a keep/drop verdict. It then applies its rules in order, and each rule that fires
' overwrites the verdict and logs a history entry with its rule id and whether it excluded or
' included. Because later rules overwrite earlier ones, an inclusion placed after an exclusion
' wins. Custom conditions are evaluated only when reached and are cached on the wrapper through
' CF_/CFNotSet_ field pairs, so helpers given the same wrapper reuse results instead of calling
' CustomCondition again.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "CS Treatment of Assembly Instruction"

    ''' <summary>
    ''' Sub-rule helper that receives the caller's running verdict and wrapper. It forces the
    ''' verdict to False and logs rule 79848 when the exterior frame material answer is "Wood";
    ''' otherwise it returns rc unchanged, so it can only exclude, never include.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case427_R79849(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE427) As Boolean
        If (winProps.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood") Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(79848, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Four independent exclusion checks with no inclusion rule, so True comes back only when every
    ''' check passes: nonzero extension depth, width not "None", jamb width exactly "Other (Jamb
    ''' Extension Included)", and series 13 or 14. Each failing check logs its own entry. For
    ''' example, series 12 with all other answers passing returns False with the single entry 67699.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case258(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        With New WindowInfo_WNAIE258(SourceWindow)
            ' An exact comparison with zero, so any nonzero depth, including a negative one,
            ' passes this check.
            If (.QV2_Frame_CustomExteriorJambExtensionDepthFloatValue = 0) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(43456, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            If (.QV3_Frame_CustomExteriorJambExtensionWidthAnswer = "None") Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(53218, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            If (.QV4_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(73362, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            ' The AndAlso of two inequalities is true for every series except 13 and 14, so only
            ' those two series survive.
            If (.iSeriesID <> 14 AndAlso .iSeriesID <> 13) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67699, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return rc
    End Function

    ''' <summary>
    ''' Mirrors Case258 check for check. It differs only in the wrapper type it reads from and the
    ''' rule ids it logs, so editing one of the two leaves the other unchanged.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case538(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        With New WindowInfo_WNAIE538(SourceWindow)
            If (.QV2_Frame_CustomExteriorJambExtensionDepthFloatValue = 0) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(44537, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            If (.QV3_Frame_CustomExteriorJambExtensionWidthAnswer = "None") Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(53219, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            If (.QV4_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(74642, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            If (.iSeriesID <> 14 AndAlso .iSeriesID <> 13) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67701, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return rc
    End Function

    ''' <summary>
    ''' One exclusion rule followed by two inclusion rules. The inclusions run later, so they can
    ''' restore a verdict the first rule dropped. Example: a Wood exterior frame with "No Door
    ''' Stopper" is excluded (60269), but if the screen option is "One Screen" the verdict flips
    ''' back to True and 58988 is logged as well, leaving both entries in the history.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case263(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        With New WindowInfo_WNAIE263(SourceWindow)
            ' The second branch needs both the transom and the exterior frame to be Wood. A Wood
            ' exterior alone excludes only together with the "No Door Stopper" moulding answer.
            If (.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood" AndAlso .QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper") OrElse (.QV4_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso .QV2_Frame_ExteriorFrameMaterialAnswer = "Wood") Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(60269, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            ' Any listed screen option, the SWBay base product type, or a PVC or aluminum-capped
            ' exterior frame forces inclusion, whatever the exclusion above decided.
            If (.QV6_Screen_ScreenOptionAnswer = "One Screen") OrElse .QV6_Screen_ScreenOptionAnswer = "Two Screens" OrElse .QV6_Screen_ScreenOptionAnswer = "Two Sliding Screens" OrElse .QV6_Screen_ScreenOptionAnswer = "One Sliding Screen" OrElse .iBasePType = WeltaRia.ProductTypes.SWBay OrElse (.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC" OrElse .QV2_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside") Then
                rc = True
                Me.AddHistoryLogEntryFilterRule(58988, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterIncluded, BomHistoryTargets.AssemblyInstruction)
            End If
            ' AndAlso binds tighter than OrElse, so this reads as: Full Lite, or (door call width
            ' <= 0 and a cut door slab), or (sidelite call width <= 0 and a cut sidelite slab).
            ' Example: door call width 0 with door slab "Cut Slab" includes the instruction
            ' regardless of the sidelite answers.
            If (.QV8_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite") OrElse .DV9_DoorCallWidthValue <= 0 AndAlso .QV11_DoorPanel_CustomSlabMadeToOrderAnswer = "Cut Slab" OrElse .DV12_SideliteCallWidthValue <= 0 AndAlso .QV14_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Cut Slab" Then
                rc = True
                Me.AddHistoryLogEntryFilterRule(62451, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterIncluded, BomHistoryTargets.AssemblyInstruction)
            End If

        End With
        Return rc
    End Function

    ''' <summary>
    ''' Two exclusion rules and then an assembly-specific inclusion. The custom condition is
    ''' consulted only for the modular mulling method, so other mulling answers never call
    ''' CustomCondition here.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case265(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        With New WindowInfo_WNAIE265(SourceWindow)
            If (.iBasePType = WeltaRia.ProductTypes.CSMNT AndAlso .iPConf = WeltaRia.ProductConfigurations.Single) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(50544, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            ' cond first holds the plain answer test and is replaced by the custom condition's
            ' result only when that test passed. This gives an AndAlso that evaluates the costly
            ' part last.
            Dim cond As Boolean = (.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")
            If cond Then
                ' Lazy cache: the NotSet flag guards the first evaluation, and clearing it makes
                ' later reads on the same wrapper reuse the stored result. The wrapper here is
                ' created for this call, so the cache lasts only for this evaluation.
                If .CFNotSet_A11I706C1 Then
                    .CF_A11I706C1 = CustomCondition("A11I706C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I706C1 = False
                End If
                cond = .CF_A11I706C1
            End If
            If cond Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(57748, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            ' Runs last, so assembly 138 is always kept and overrides both exclusions above. The
            ' log then shows the exclusion entries followed by 60326.
            If (AssemblyID = 138) Then
                rc = True
                Me.AddHistoryLogEntryFilterRule(60326, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterIncluded, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return rc
    End Function

    ''' <summary>
    ''' One exclusion on sill type, then an inclusion driven entirely by custom condition A14I527C1.
    ''' That condition is evaluated on every call because nothing gates it, and when it holds it
    ''' restores True even for the excluded sill types.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case22(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        With New WindowInfo_WNAIE22(SourceWindow)
            ' The doubled quote inside the literal is a single quote character in the compared
            ' value, so the answer must read Granite (7 1/4" only) exactly.
            If (.QV2_Frame_SillTypeAnswer = "Handicapped" OrElse .QV2_Frame_SillTypeAnswer = "Granite (7 1/4"" only)") Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(51487, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            If .CFNotSet_A14I527C1 Then
                .CF_A14I527C1 = CustomCondition("A14I527C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A14I527C1 = False
            End If
            If (.CF_A14I527C1) Then
                rc = True
                Me.AddHistoryLogEntryFilterRule(57816, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterIncluded, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return rc
    End Function

    ''' <summary>
    ''' The wrapper is kept in a named variable rather than an anonymous With target so the same
    ''' instance, with its custom-condition cache, can be passed to each sub-rule helper. Each
    ''' helper takes the verdict so far and returns the updated one.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case16(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNAIE16(SourceWindow)
        With winProps
            If (.QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer = "None" OrElse .QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer = "Unanswered") Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(7436, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
            End If
            ' The two mulling tests are exact complements, so exactly one of R57749 and R57753
            ' runs for any window. The assembly-list helper runs afterwards and can overwrite
            ' whatever they returned.
            If (.QV4_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular") Then rc = CSAssemblyInstructionFiltering_Case16_R57749(SourceWindow, AssemblyID, InstructionID, rc, winProps)
            If (.QV4_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then rc = CSAssemblyInstructionFiltering_Case16_R57753(SourceWindow, AssemblyID, InstructionID, rc, winProps)
            If (AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166) Then rc = CSAssemblyInstructionFiltering_Case16_R66010(SourceWindow, AssemblyID, InstructionID, rc, winProps)
        End With
        Return rc
    End Function

    ''' <summary>
    ''' Three exclusion rules (11107, 11108, 56417) over assemblies 15 and 16. It only ever sets the
    ''' verdict to False and otherwise returns the caller's rc untouched. Each rule is an OR of
    ''' alternatives written as "If Not cond Then try the next one", so alternatives are tried in
    ''' order and stop at the first true one, leaving later custom conditions unevaluated.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case16_R57749(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE16) As Boolean
        ' Rule 11107: assembly 15 is excluded when A11I519Clt is false. For any other assembly
        ' cond stays False and no custom condition is called.
        Dim cond As Boolean = (AssemblyID = 15)
        If cond Then
            If winProps.CFNotSet_A11I519Clt Then
                winProps.CF_A11I519Clt = CustomCondition("A11I519Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I519Clt = False
            End If
            cond = Not winProps.CF_A11I519Clt
        End If
        If cond Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(11107, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
        End If

        ' Rule 11108 is, for assembly 16 only, an OR of four pairs: A11I517Cn true and the
        ' matching A11I51xCrt false, for n = 1 to 4. Example: C1 false moves on to C2; if C2 is
        ' true and A11I520Crt is false, cond becomes True and the C3 and C4 pairs are skipped.
        cond = (AssemblyID = 16)
        If cond Then
            If winProps.CFNotSet_A11I517C1 Then
                winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I517C1 = False
            End If
            cond = winProps.CF_A11I517C1
        End If
        If cond Then
            If winProps.CFNotSet_A11I519Crt Then
                winProps.CF_A11I519Crt = CustomCondition("A11I519Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I519Crt = False
            End If
            cond = Not winProps.CF_A11I519Crt
        End If
        ' Reached only when the previous pair failed. Rechecking AssemblyID keeps every assembly
        ' other than 16 from reaching the custom conditions in this and the later pairs.
        If Not cond Then
            cond = (AssemblyID = 16)
            If cond Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                cond = winProps.CF_A11I517C2
            End If
            If cond Then
                If winProps.CFNotSet_A11I520Crt Then
                    winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I520Crt = False
                End If
                cond = Not winProps.CF_A11I520Crt
            End If
        End If
        If Not cond Then
            cond = (AssemblyID = 16)
            If cond Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                cond = winProps.CF_A11I517C3
            End If
            If cond Then
                If winProps.CFNotSet_A11I521Crt Then
                    winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I521Crt = False
                End If
                cond = Not winProps.CF_A11I521Crt
            End If
        End If
        If Not cond Then
            cond = (AssemblyID = 16)
            If cond Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                cond = winProps.CF_A11I517C4
            End If
            If cond Then
                If winProps.CFNotSet_A11I522Crt Then
                    winProps.CF_A11I522Crt = CustomCondition("A11I522Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I522Crt = False
                End If
                cond = Not winProps.CF_A11I522Crt
            End If
        End If
        ' Logs 11108 once, however many pairs could have matched, because evaluation stops at the
        ' first success.
        If cond Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(11108, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
        End If

        ' Rule 56417 ORs six alternatives over assembly, swing orientation, configuration and
        ' hinge side. Assembly 15 needs A11I519Csl true, 16 Double needs it false, and 16 Triple
        ' does not consult it. Outswing alternatives test the right hinge for assembly 15 but the
        ' left hinge for assembly 16, and Inswing the opposite.
        cond = (AssemblyID = 15 AndAlso winProps.QV5_UnitType_SwingOrientationAnswer = "Inswing")
        If cond Then
            If winProps.CFNotSet_A11I519Csl Then
                winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I519Csl = False
            End If
            cond = winProps.CF_A11I519Csl
        End If
        If cond Then
            ' The hinge-side conditions and A11I519Csl are cached on the shared wrapper, so later
            ' alternatives, and helpers the caller runs afterwards, reuse the first computed
            ' value.
            If winProps.CFNotSet_IsHingedOnLeftSL Then
                winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_IsHingedOnLeftSL = False
            End If
            cond = Not winProps.CF_IsHingedOnLeftSL
        End If
        If Not cond Then
            ' Any swing answer other than exactly "Inswing" or "Outswing" makes every alternative
            ' false, so rule 56417 cannot fire for it.
            cond = (AssemblyID = 15 AndAlso winProps.QV5_UnitType_SwingOrientationAnswer = "Outswing")
            If cond Then
                If winProps.CFNotSet_A11I519Csl Then
                    winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I519Csl = False
                End If
                cond = winProps.CF_A11I519Csl
            End If
            If cond Then
                If winProps.CFNotSet_IsHingedOnRightSL Then
                    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_IsHingedOnRightSL = False
                End If
                cond = Not winProps.CF_IsHingedOnRightSL
            End If
        End If
        If Not cond Then
            ' Unlike assembly 15, the Double alternatives require A11I519Csl to be false before
            ' the hinge side is checked.
            cond = (AssemblyID = 16 AndAlso winProps.iPConf = WeltaRia.ProductConfigurations.Double AndAlso winProps.QV5_UnitType_SwingOrientationAnswer = "Outswing")
            If cond Then
                If winProps.CFNotSet_A11I519Csl Then
                    winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I519Csl = False
                End If
                cond = Not winProps.CF_A11I519Csl
            End If
            If cond Then
                If winProps.CFNotSet_IsHingedOnLeftSL Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_IsHingedOnLeftSL = False
                End If
                cond = Not winProps.CF_IsHingedOnLeftSL
            End If
        End If
        If Not cond Then
            cond = (AssemblyID = 16 AndAlso winProps.iPConf = WeltaRia.ProductConfigurations.Double AndAlso winProps.QV5_UnitType_SwingOrientationAnswer = "Inswing")
            If cond Then
                If winProps.CFNotSet_A11I519Csl Then
                    winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I519Csl = False
                End If
                cond = Not winProps.CF_A11I519Csl
            End If
            If cond Then
                If winProps.CFNotSet_IsHingedOnRightSL Then
                    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_IsHingedOnRightSL = False
                End If
                cond = Not winProps.CF_IsHingedOnRightSL
            End If
        End If
        If Not cond Then
            ' Triple configurations skip A11I519Csl entirely and go straight to the hinge-side
            ' condition.
            cond = (AssemblyID = 16 AndAlso winProps.iPConf = WeltaRia.ProductConfigurations.Triple AndAlso winProps.QV5_UnitType_SwingOrientationAnswer = "Outswing")
            If cond Then
                If winProps.CFNotSet_IsHingedOnLeftSL Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_IsHingedOnLeftSL = False
                End If
                cond = Not winProps.CF_IsHingedOnLeftSL
            End If
        End If
        If Not cond Then
            cond = (AssemblyID = 16 AndAlso winProps.iPConf = WeltaRia.ProductConfigurations.Triple AndAlso winProps.QV5_UnitType_SwingOrientationAnswer = "Inswing")
            If cond Then
                If winProps.CFNotSet_IsHingedOnRightSL Then
                    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_IsHingedOnRightSL = False
                End If
                cond = Not winProps.CF_IsHingedOnRightSL
            End If
        End If
        If cond Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(56417, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterExcluded, BomHistoryTargets.AssemblyInstruction)
        End If
        ' When no rule fires the caller's verdict passes through unchanged, including an earlier
        ' 7436 exclusion from Case16.
        Return rc
    End Function

#End Region

End Class
