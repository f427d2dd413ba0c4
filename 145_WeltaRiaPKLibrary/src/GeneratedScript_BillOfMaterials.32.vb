' Decides, per assembly case, whether an assembly stays in a window's bill of materials. Each
' CSAssemblyFiltering_CaseNN function receives the source window and an assembly ID. It wraps the
' window, and in some cases the window's grille app, in a case-specific info object. It then runs
' a fixed list of rules against that object's answers, product type, shape or grille type. Every
' rule is tested on its own: a match sets Included to False and records a history entry under the
' rule's filter ID, and later rules still run, so one assembly can log several exclusions. Custom
' conditions are computed through CustomCondition only when a rule first needs them, and their
' results are kept on the info object behind a CFNotSet flag.
Imports WeltaRia.DALInterface
Imports System.Reflection
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "CS Script"

    ''' <summary>
    ''' Returns False if either of two rules matches. The first rule fires only when custom
    ''' conditions C1 to C4 are all false. The second depends on the product type and the two
    ''' Executive Panel style answers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case91(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Included As Boolean = True
        ' iTargetWindow refers to the same object as SourceWindow. The wrapper is built from one
        ' and CustomCondition receives the other, so both see the same window.
        Dim iTargetWindow As AWindow
        iTargetWindow = SourceWindow
        Dim bCondition As Boolean
        ' Each CFNotSet/CF property pair on this wrapper holds a lazily computed custom-condition
        ' result. A condition is requested only while its NotSet flag is True, and clearing the
        ' flag afterward stops it being recomputed through this wrapper.
        Dim iTargetWindowInfo As New WindowInfo_WNAE91(iTargetWindow)

        ' bCondition starts as "C1 is false", and each later block runs only while it is still
        ' True. The chain therefore ends True only when C1, C2, C3 and C4 are all false. Once one
        ' condition is true, the rest are never evaluated. For example, C1 false and C2 true
        ' leaves bCondition False and skips C3 and C4.
        If iTargetWindowInfo.CFNotSet_A11I596C1 Then
            iTargetWindowInfo.CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            iTargetWindowInfo.CFNotSet_A11I596C1 = False
        End If
        bCondition = Not iTargetWindowInfo.CF_A11I596C1
        If bCondition Then
            ' Reached only when C1 was false; C2 decides whether the chain continues.
            If iTargetWindowInfo.CFNotSet_A11I596C2 Then
                iTargetWindowInfo.CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                iTargetWindowInfo.CFNotSet_A11I596C2 = False
            End If
            bCondition = Not iTargetWindowInfo.CF_A11I596C2
        End If
        If bCondition Then
            ' Reached only when both C1 and C2 were false.
            If iTargetWindowInfo.CFNotSet_A11I596C3 Then
                iTargetWindowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                iTargetWindowInfo.CFNotSet_A11I596C3 = False
            End If
            bCondition = Not iTargetWindowInfo.CF_A11I596C3
        End If
        If bCondition Then
            ' The last link: if C4 is also false, the chain ends True.
            If iTargetWindowInfo.CFNotSet_A11I596C4 Then
                iTargetWindowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                iTargetWindowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not iTargetWindowInfo.CF_A11I596C4
        End If
        ' At this point True means none of the four custom conditions held.
        If bCondition Then
            Included = False
            '@FilterID:48575
            AddHistoryLogEntryFilterRule(48575, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' Together with the next step, this excludes the assembly in two cases: the product is not
        ' SpiralSteel and the slab is not Executive Panel, or the product is SpiralSteel and the
        ' sidelite style is not Executive Panel. Traced: non-SpiralSteel with slab "Executive
        ' Panel" gives Not(True) = False, then False AndAlso ... = False, so the assembly is kept.
        ' SpiralSteel with sidelite "Executive Panel" gives False, then True AndAlso False =
        ' False, so it is kept.
        bCondition = Not ((iTargetWindowInfo.iPType = ProductTypes.SpiralSteel) OrElse iTargetWindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")
        ' Only a SpiralSteel product or an Executive Panel slab reaches this re-test. The slab
        ' answer is not read again, so a SpiralSteel window is judged by its sidelite style alone.
        If Not bCondition Then
            bCondition = (iTargetWindowInfo.iPType = ProductTypes.SpiralSteel) AndAlso iTargetWindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel"
        End If
        If bCondition Then
            Included = False
            '@FilterID:57262
            AddHistoryLogEntryFilterRule(57262, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' True unless at least one of the two rules above matched.
        Return Included
    End Function

    ''' <summary>
    ''' Same structure as Case91, except the first chain starts at C2. C1 is never consulted here,
    ''' and the exclusion fires when C2, C3 and C4 are all false.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case96(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Included As Boolean = True
        Dim iTargetWindow As AWindow
        iTargetWindow = SourceWindow
        Dim bCondition As Boolean
        Dim iTargetWindowInfo As New WindowInfo_WNAE96(iTargetWindow)

        ' Each later condition is computed only while every earlier one in the chain was false.
        If iTargetWindowInfo.CFNotSet_A11I596C2 Then
            iTargetWindowInfo.CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            iTargetWindowInfo.CFNotSet_A11I596C2 = False
        End If
        bCondition = Not iTargetWindowInfo.CF_A11I596C2
        If bCondition Then
            If iTargetWindowInfo.CFNotSet_A11I596C3 Then
                iTargetWindowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                iTargetWindowInfo.CFNotSet_A11I596C3 = False
            End If
            bCondition = Not iTargetWindowInfo.CF_A11I596C3
        End If
        If bCondition Then
            If iTargetWindowInfo.CFNotSet_A11I596C4 Then
                iTargetWindowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                iTargetWindowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not iTargetWindowInfo.CF_A11I596C4
        End If
        ' True here means C2, C3 and C4 were all false.
        If bCondition Then
            Included = False
            '@FilterID:48578
            AddHistoryLogEntryFilterRule(48578, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' Same two-step product type and Executive Panel test as in Case91, logged under this
        ' case's own filter ID.
        bCondition = Not ((iTargetWindowInfo.iPType = ProductTypes.SpiralSteel) OrElse iTargetWindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")
        If Not bCondition Then
            bCondition = (iTargetWindowInfo.iPType = ProductTypes.SpiralSteel) AndAlso iTargetWindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel"
        End If
        If bCondition Then
            Included = False
            '@FilterID:57263
            AddHistoryLogEntryFilterRule(57263, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' False if either rule matched.
        Return Included
    End Function

    ''' <summary>
    ''' Excludes by grille application type. For grille types other than ThreeHoriz and FourHoriz,
    ''' it also excludes by one custom condition on the window.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case63(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Included As Boolean = True
        Dim iTargetWindow As AWindow
        iTargetWindow = SourceWindow
        ' The grille app is read from the window and wrapped separately. The rules below read only
        ' its iGAI value plus the window wrapper's custom condition.
        Dim iGrilleApp As AGrilleApp = Nothing
        iGrilleApp = iTargetWindow.Grilleapp
        Dim iTargetGrilleApp As New GrilleAppInfo_WNAE63(iGrilleApp)
        Dim iTargetWindowInfo As New WindowInfo_WNAE63(iTargetWindow)

        ' THoriz and TwoHoriz grilles are excluded without consulting any custom condition.
        If iTargetGrilleApp.iGAI = GrillAppTypes.THoriz OrElse iTargetGrilleApp.iGAI = GrillAppTypes.TwoHoriz Then
            Included = False
            '@FilterID:7356
            '@WindowID:(iGAi == GrillAppTypes.THoriz) OR (iGAi == GrillAppTypes.TwoHoriz)
            AddHistoryLogEntryFilterRule(7356, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' The custom condition is computed only inside this branch, so ThreeHoriz and FourHoriz
        ' grilles never cause a CustomCondition call. This block does not check the previous
        ' rule's outcome, so an assembly already excluded above may be logged a second time here.
        If Not (iTargetGrilleApp.iGAI = GrillAppTypes.ThreeHoriz) AndAlso iTargetGrilleApp.iGAI <> GrillAppTypes.FourHoriz Then
            If iTargetWindowInfo.CFNotSet_A61I873Cpto Then
                iTargetWindowInfo.CF_A61I873Cpto = CustomCondition("A61I873Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                iTargetWindowInfo.CFNotSet_A61I873Cpto = False
            End If
            ' A true result excludes; a false one leaves Included as it was.
            If iTargetWindowInfo.CF_A61I873Cpto Then
                Included = False
                '@FilterID:70594
                '@WindowID:((iGAi <> GrillAppTypes.ThreeHoriz) AND (iGAi <> GrillAppTypes.FourHoriz)) AND (penta.[AddedForWindow] IN (SELECT [UniqueID] FROM [Window] WHERE AWindow.([AddedForWindow].GetRoot()).CF['A61I873Cpto']))
                AddHistoryLogEntryFilterRule(70594, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If
        End If

        Return Included
    End Function

    ''' <summary>
    ''' Runs eight independent exclusion rules on door panel answers, sidelite answers, unit type
    ''' and product type. Any single match makes the function return False, and every match is
    ''' logged.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case66(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Included As Boolean = True
        Dim iTargetWindow As AWindow
        iTargetWindow = SourceWindow
        Dim iTargetWindowInfo As New WindowInfo_WNAE66(iTargetWindow)

        ' Matches either of two exact glazing-method answers, or a case-insensitive prefix on one
        ' of four glass-name answers. Each StartsWith is guarded by String.IsNullOrEmpty because
        ' calling it on Nothing would throw. VB's = comparison on the glazing answer instead
        ' treats Nothing like an empty string and simply yields False. For example, a sidelite
        ' specialty glass name of "venting clear" matches "Venting" despite the case difference.
        If (iTargetWindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent") OrElse iTargetWindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" OrElse (Not String.IsNullOrEmpty(iTargetWindowInfo.QV3_DoorPanel_NovatechGlassNameAnswer) AndAlso iTargetWindowInfo.QV3_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q470", StringComparison.InvariantCultureIgnoreCase)) OrElse (Not String.IsNullOrEmpty(iTargetWindowInfo.QV3_DoorPanel_NovatechGlassNameAnswer) AndAlso iTargetWindowInfo.QV3_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q550", StringComparison.InvariantCultureIgnoreCase)) OrElse (Not String.IsNullOrEmpty(iTargetWindowInfo.QV3_DoorPanel_NovatechGlassNameAnswer) AndAlso iTargetWindowInfo.QV3_DoorPanel_NovatechGlassNameAnswer.StartsWith("Elevation", StringComparison.InvariantCultureIgnoreCase)) OrElse (Not String.IsNullOrEmpty(iTargetWindowInfo.QV4_DoorPanel_SpecialtyGlassNameAnswer) AndAlso iTargetWindowInfo.QV4_DoorPanel_SpecialtyGlassNameAnswer.StartsWith("Venting", StringComparison.InvariantCultureIgnoreCase)) OrElse (Not String.IsNullOrEmpty(iTargetWindowInfo.QV6_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso iTargetWindowInfo.QV6_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q470", StringComparison.InvariantCultureIgnoreCase)) OrElse (Not String.IsNullOrEmpty(iTargetWindowInfo.QV6_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso iTargetWindowInfo.QV6_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q550", StringComparison.InvariantCultureIgnoreCase)) OrElse (Not String.IsNullOrEmpty(iTargetWindowInfo.QV6_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso iTargetWindowInfo.QV6_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Elevation", StringComparison.InvariantCultureIgnoreCase)) OrElse (Not String.IsNullOrEmpty(iTargetWindowInfo.QV7_SidelitePanel_SideliteSpecialtyGlassNameAnswer) AndAlso iTargetWindowInfo.QV7_SidelitePanel_SideliteSpecialtyGlassNameAnswer.StartsWith("Venting", StringComparison.InvariantCultureIgnoreCase)) Then
            Included = False
            '@FilterID:49101
            '@WindowID:(((((((((QV2_DoorPanel_StandardGlazingMethodAnswer=='Clear Vent') OR (QV2_DoorPanel_StandardGlazingMethodAnswer=='Low E/Argon Vent')) OR (QV3_DoorPanel_NovatechGlassNameAnswer.StartsWith('Q470'))) OR (QV3_DoorPanel_NovatechGlassNameAnswer.StartsWith('Q550'))) OR (QV3_DoorPanel_NovatechGlassNameAnswer.StartsWith('Elevation'))) OR (QV4_DoorPanel_SpecialtyGlassNameAnswer.StartsWith('Venting'))) OR (QV6_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith('Q470'))) OR (QV6_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith('Q550'))) OR (QV6_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith('Elevation'))) OR (QV7_SidelitePanel_SideliteSpecialtyGlassNameAnswer.StartsWith('Venting'))
            AddHistoryLogEntryFilterRule(49101, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' "Unanswered" is tested as an ordinary answer string, so an unanswered sidelite glass
        ' family is excluded along with "No Glass".
        If iTargetWindowInfo.QV8_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse iTargetWindowInfo.QV8_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then
            Included = False
            '@FilterID:7723
            '@WindowID:(QV8_SidelitePanel_SideliteGlassFamilyAnswer=='No Glass') OR (QV8_SidelitePanel_SideliteGlassFamilyAnswer=='Unanswered')
            AddHistoryLogEntryFilterRule(7723, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        If iTargetWindowInfo.QV8_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" Then
            Included = False
            '@FilterID:7724
            '@WindowID:QV8_SidelitePanel_SideliteGlassFamilyAnswer=='Bore No Glass'
            AddHistoryLogEntryFilterRule(7724, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' AndAlso binds tighter than OrElse, so this reads (Clear Vent AndAlso Standard Complete
        ' Line) OrElse Full Width Glass. A "Full Width Glass" sidelite size excludes by itself,
        ' whatever the glazing method. Clear Vent alone does not trigger this rule; it also needs
        ' the Standard Complete Line family.
        If iTargetWindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" AndAlso iTargetWindowInfo.QV8_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" OrElse iTargetWindowInfo.QV9_SidelitePanel_SideliteGlassSizeAnswer = "Full Width Glass" Then
            Included = False
            '@FilterID:14511
            '@WindowID:((QV2_DoorPanel_StandardGlazingMethodAnswer=='Clear Vent') AND (QV8_SidelitePanel_SideliteGlassFamilyAnswer=='Standard Complete Line')) OR (QV9_SidelitePanel_SideliteGlassSizeAnswer=='Full Width Glass')
            AddHistoryLogEntryFilterRule(14511, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' Any answer other than "Steel Sidelite" is excluded, including an empty or unset answer.
        If Not (iTargetWindowInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite") Then
            Included = False
            '@FilterID:51821
            '@WindowID:QV11_UnitType_DirectSetSideliteOptionsAnswer<>'Steel Sidelite'
            AddHistoryLogEntryFilterRule(51821, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' Every branch requires SpiralSteel, so other product types never match this rule. The
        ' doubled quote inside the last literal is VB's escape for one double-quote character, so
        ' the compared text contains 3/4 followed by a single inch mark.
        If (iTargetWindowInfo.iPType = ProductTypes.SpiralSteel) AndAlso iTargetWindowInfo.QV12_SidelitePanel_SideliteGlassMouldingAnswer = "No Glass Moulding" OrElse (iTargetWindowInfo.iPType = ProductTypes.SpiralSteel) AndAlso iTargetWindowInfo.QV12_SidelitePanel_SideliteGlassMouldingAnswer = "Unanswered" OrElse (iTargetWindowInfo.iPType = ProductTypes.SpiralSteel) AndAlso iTargetWindowInfo.QV12_SidelitePanel_SideliteGlassMouldingAnswer = "Craftsman Flushmount (for 3/4"" Glass)" Then
            Included = False
            '@FilterID:54360
            '@WindowID:(SpiralSteel AND QV12_SidelitePanel_SideliteGlassMouldingAnswer=='No Glass Moulding') OR (SpiralSteel AND QV12_SidelitePanel_SideliteGlassMouldingAnswer=='Unanswered') OR (SpiralSteel AND QV12_SidelitePanel_SideliteGlassMouldingAnswer=='Craftsman Flushmount (for 3/4" Glass)')
            AddHistoryLogEntryFilterRule(54360, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' Only this exact answer excludes; other answers to the panel-needed question leave the
        ' assembly alone.
        If iTargetWindowInfo.QV13_SidelitePanel_SidelitePanelNeededAnswer = "Panel Not Needed" Then
            Included = False
            '@FilterID:74054
            '@WindowID:QV13_SidelitePanel_SidelitePanelNeededAnswer=='Panel Not Needed'
            AddHistoryLogEntryFilterRule(74054, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' Works as an allow list: the assembly survives only for the five listed unit types. For
        ' example, "Frame Only" passes every inequality test and is excluded.
        If Not (iTargetWindowInfo.QV14_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso iTargetWindowInfo.QV14_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso iTargetWindowInfo.QV14_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso iTargetWindowInfo.QV14_UnitType_UnitTypeAnswer <> "Glass Moulding Only" AndAlso iTargetWindowInfo.QV14_UnitType_UnitTypeAnswer <> "Panel Only" Then
            Included = False
            '@FilterID:74198
            AddHistoryLogEntryFilterRule(74198, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' True only if none of the eight rules matched.
        Return Included
    End Function

    ''' <summary>
    ''' Same grille rules as Case63, with its own custom condition name and filter IDs.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case72(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Included As Boolean = True
        Dim iTargetWindow As AWindow
        iTargetWindow = SourceWindow
        Dim iGrilleApp As AGrilleApp = Nothing
        iGrilleApp = iTargetWindow.Grilleapp
        Dim iTargetGrilleApp As New GrilleAppInfo_WNAE72(iGrilleApp)
        Dim iTargetWindowInfo As New WindowInfo_WNAE72(iTargetWindow)

        ' THoriz and TwoHoriz grilles are excluded outright.
        If iTargetGrilleApp.iGAI = GrillAppTypes.THoriz OrElse iTargetGrilleApp.iGAI = GrillAppTypes.TwoHoriz Then
            Included = False
            '@FilterID:8512
            '@WindowID:(iGAi == GrillAppTypes.THoriz) OR (iGAi == GrillAppTypes.TwoHoriz)
            AddHistoryLogEntryFilterRule(8512, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' The custom condition is evaluated only for grille types other than ThreeHoriz and
        ' FourHoriz. An assembly excluded by the rule above can still be logged again here.
        If Not (iTargetGrilleApp.iGAI = GrillAppTypes.ThreeHoriz) AndAlso iTargetGrilleApp.iGAI <> GrillAppTypes.FourHoriz Then
            If iTargetWindowInfo.CFNotSet_A73I873Cpto Then
                iTargetWindowInfo.CF_A73I873Cpto = CustomCondition("A73I873Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                iTargetWindowInfo.CFNotSet_A73I873Cpto = False
            End If
            If iTargetWindowInfo.CF_A73I873Cpto Then
                Included = False
                '@FilterID:70596
                '@WindowID:((iGAi <> GrillAppTypes.ThreeHoriz) AND (iGAi <> GrillAppTypes.FourHoriz)) AND (penta.[AddedForWindow] IN (SELECT [UniqueID] FROM [Window] WHERE AWindow.([AddedForWindow].GetRoot()).CF['A73I873Cpto']))
                AddHistoryLogEntryFilterRule(70596, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If
        End If

        ' False if either grille rule matched.
        Return Included
    End Function

    ''' <summary>
    ''' A single allow-list rule: only the Complete Unit, Slab Only and Glass Only unit types keep
    ''' the assembly. Any other value is excluded, including Nothing, which VB compares as an empty
    ''' string.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case73(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Included As Boolean = True
        Dim iTargetWindow As AWindow
        iTargetWindow = SourceWindow
        Dim iTargetWindowInfo As New WindowInfo_WNAE73(iTargetWindow)

        If Not (iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Glass Only" Then
            Included = False
            '@FilterID:54382
            AddHistoryLogEntryFilterRule(54382, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' False only when the unit type falls outside the three allowed values.
        Return Included
    End Function

    ''' <summary>
    ''' Requires a rectangular window and one of six unit types. The two rules are independent, so a
    ''' non-rectangular window with a disallowed unit type logs both.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case79(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Included As Boolean = True
        Dim iTargetWindow As AWindow
        iTargetWindow = SourceWindow
        Dim iTargetWindowInfo As New WindowInfo_WNAE79(iTargetWindow)

        ' Any shape other than WindowTypes.Rectangular is excluded.
        If iTargetWindowInfo.iShape <> WindowTypes.Rectangular Then
            Included = False
            '@FilterID:53017
            '@WindowID:iShape<>1
            AddHistoryLogEntryFilterRule(53017, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' Allow list of six unit types covering complete units and frame-related parts. For
        ' example, "Slab Only" is excluded here even though Case73 keeps it.
        If Not (iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Interior Capping" AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Exterior Capping" AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Frame Extensions" AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Brickmould" Then
            Included = False
            '@FilterID:73477
            AddHistoryLogEntryFilterRule(73477, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        Return Included
    End Function

    ''' <summary>
    ''' Same two rules as Case79, with identical allowed unit types, under different filter IDs.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case80(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Included As Boolean = True
        Dim iTargetWindow As AWindow
        iTargetWindow = SourceWindow
        Dim iTargetWindowInfo As New WindowInfo_WNAE80(iTargetWindow)

        ' Non-rectangular shapes are excluded regardless of unit type.
        If iTargetWindowInfo.iShape <> WindowTypes.Rectangular Then
            Included = False
            '@FilterID:53019
            '@WindowID:iShape<>1
            AddHistoryLogEntryFilterRule(53019, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' Any unit type outside the six listed values is excluded.
        If Not (iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Interior Capping" AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Exterior Capping" AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Frame Extensions" AndAlso iTargetWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Brickmould" Then
            Included = False
            '@FilterID:73479
            AddHistoryLogEntryFilterRule(73479, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        Return Included
    End Function

    ''' <summary>
    ''' Same grille-type and custom-condition rules as Case63, using its own condition name.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case46(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Included As Boolean = True
        Dim iTargetWindow As AWindow
        iTargetWindow = SourceWindow
        Dim iGrilleApp As AGrilleApp = Nothing
        iGrilleApp = iTargetWindow.Grilleapp
        Dim iTargetGrilleApp As New GrilleAppInfo_WNAE46(iGrilleApp)
        Dim iTargetWindowInfo As New WindowInfo_WNAE46(iTargetWindow)

        ' THoriz and TwoHoriz grilles are excluded here too.
        If iTargetGrilleApp.iGAI = GrillAppTypes.THoriz OrElse iTargetGrilleApp.iGAI = GrillAppTypes.TwoHoriz Then
            Included = False
            '@FilterID:1086
            '@WindowID:(iGAi == GrillAppTypes.THoriz) OR (iGAi == GrillAppTypes.TwoHoriz)
            AddHistoryLogEntryFilterRule(1086, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' ThreeHoriz and FourHoriz grilles skip this block, so their custom condition is never
        ' requested.
        If Not (iTargetGrilleApp.iGAI = GrillAppTypes.ThreeHoriz) AndAlso iTargetGrilleApp.iGAI <> GrillAppTypes.FourHoriz Then
            If iTargetWindowInfo.CFNotSet_A37I873Cpto Then
                iTargetWindowInfo.CF_A37I873Cpto = CustomCondition("A37I873Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                iTargetWindowInfo.CFNotSet_A37I873Cpto = False
            End If
            If iTargetWindowInfo.CF_A37I873Cpto Then
                Included = False
                '@FilterID:70592
                '@WindowID:((iGAi <> GrillAppTypes.ThreeHoriz) AND (iGAi <> GrillAppTypes.FourHoriz)) AND (penta.[AddedForWindow] IN (SELECT [UniqueID] FROM [Window] WHERE AWindow.([AddedForWindow].GetRoot()).CF['A37I873Cpto']))
                AddHistoryLogEntryFilterRule(70592, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If
        End If

        Return Included
    End Function

    ''' <summary>
    ''' Same grille rules as Case63 and Case46, with a distinct condition name and filter IDs.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case47(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Included As Boolean = True
        Dim iTargetWindow As AWindow
        iTargetWindow = SourceWindow
        Dim iGrilleApp As AGrilleApp = Nothing
        iGrilleApp = iTargetWindow.Grilleapp
        Dim iTargetGrilleApp As New GrilleAppInfo_WNAE47(iGrilleApp)
        Dim iTargetWindowInfo As New WindowInfo_WNAE47(iTargetWindow)

        If iTargetGrilleApp.iGAI = GrillAppTypes.THoriz OrElse iTargetGrilleApp.iGAI = GrillAppTypes.TwoHoriz Then
            Included = False
            '@FilterID:12589
            '@WindowID:(iGAi == GrillAppTypes.THoriz) OR (iGAi == GrillAppTypes.TwoHoriz)
            AddHistoryLogEntryFilterRule(12589, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If

        ' The custom condition is consulted only for grille types other than ThreeHoriz and
        ' FourHoriz.
        If Not (iTargetGrilleApp.iGAI = GrillAppTypes.ThreeHoriz) AndAlso iTargetGrilleApp.iGAI <> GrillAppTypes.FourHoriz Then
            If iTargetWindowInfo.CFNotSet_A38I873Cpto Then
                iTargetWindowInfo.CF_A38I873Cpto = CustomCondition("A38I873Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                iTargetWindowInfo.CFNotSet_A38I873Cpto = False
            End If
            If iTargetWindowInfo.CF_A38I873Cpto Then
                Included = False
                '@FilterID:70593
                '@WindowID:((iGAi <> GrillAppTypes.ThreeHoriz) AND (iGAi <> GrillAppTypes.FourHoriz)) AND (penta.[AddedForWindow] IN (SELECT [UniqueID] FROM [Window] WHERE AWindow.([AddedForWindow].GetRoot()).CF['A38I873Cpto']))
                AddHistoryLogEntryFilterRule(70593, Included, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If
        End If

        ' False if either grille rule matched.
        Return Included
    End Function

#End Region
End Class
