' Builds read-only pricing snapshots of a window, a grille application, a glass entry and a window
' set by copying answers and measurements out of the live configurator objects into public fields.
' Each nested info class keeps its source object in a field and runs a fixed sequence of Init
' methods from its constructor. Those methods look up questions by group and question name, fall
' back to the parent window for any the window itself lacks, and then copy each found question's
' current backend answer name into a matching string field. Dimensions are resolved by name, and
' their numeric Value or answer name is stored. Later pricing code can read plain strings and
' numbers instead of walking the question tree again.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    Partial Private Class WindowInfo_PB8

        ''' <summary>
        ''' Resolves every "Color / Finish" question in three passes. The first pass reads the
        ''' window's own group, the second fills gaps from the parent window, and the third copies
        ''' answers into the QV strings. The passes must stay in this order, because the answer copy
        ''' only sees questions that one of the first two passes found.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions7()

            ' Every Init method in these classes starts with this guard. With no window, every Q,
            ' QV and group field keeps its default of Nothing, and later code must treat Nothing
            ' as "question absent".
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' The code treats a Nothing group as "this window has no such group". In that case all
            ' questions in the block below stay Nothing, and the parent-window pass becomes their
            ' only source.
            Group65_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group65_ColorFinish IsNot Nothing Then
                ' Each question is fetched by its display name within the group. The code checks
                ' each field for Nothing afterwards, so a name the group does not contain leaves
                ' that field Nothing rather than stopping the method.
                Q66_ColorFinish_Paint = Group65_ColorFinish.Questions("Paint")
                Q67_ColorFinish_PaintColor = Group65_ColorFinish.Questions("Paint Color")
                Q68_ColorFinish_ScreenColor = Group65_ColorFinish.Questions("Screen Color")
                Q69_ColorFinish_ExteriorPaintColor = Group65_ColorFinish.Questions("Exterior Paint Color")
                Q70_ColorFinish_BrickmouldPaintColors = Group65_ColorFinish.Questions("Brickmould Paint Colors")
                Q71_ColorFinish_InteriorPaintColor = Group65_ColorFinish.Questions("Interior Paint Color")
                Q72_ColorFinish_ExteriorColor = Group65_ColorFinish.Questions("Exterior Color")
                Q73_ColorFinish_InteriorColor = Group65_ColorFinish.Questions("Interior Color")
                Q74_ColorFinish_ExteriorFramePaintColors = Group65_ColorFinish.Questions("Exterior Frame Paint Colors")
                Q76_ColorFinish_InteriorSlabColor = Group65_ColorFinish.Questions("Interior Slab Color")
                Q77_ColorFinish_InteriorGlassMouldingPaintColors = Group65_ColorFinish.Questions("Interior Glass Moulding Paint Colors")
                Q78_ColorFinish_ExteriorSlabStandardColor = Group65_ColorFinish.Questions("Exterior Slab Standard Color")
                Q79_ColorFinish_ExteriorGlassMouldingPaintColors = Group65_ColorFinish.Questions("Exterior Glass Moulding Paint Colors")
                Q80_ColorFinish_ExteriorFiberglassSlabPainting = Group65_ColorFinish.Questions("Exterior Fiberglass Slab Painting")
                Q81_ColorFinish_ExteriorGlassMouldingPainting = Group65_ColorFinish.Questions("Exterior Glass Moulding Painting")
                Q82_ColorFinish_InteriorFiberglassSlabPainting = Group65_ColorFinish.Questions("Interior Fiberglass Slab Painting")
                Q83_ColorFinish_InteriorGlassMouldingPainting = Group65_ColorFinish.Questions("Interior Glass Moulding Painting")
                Q85_ColorFinish_ExteriorPostColor = Group65_ColorFinish.Questions("Exterior Post Color")
                Q86_ColorFinish_InteriorPostColor = Group65_ColorFinish.Questions("Interior Post Color")
                Q87_ColorFinish_InteriorFramePaintColors = Group65_ColorFinish.Questions("Interior Frame Paint Colors")
                Q88_ColorFinish_ExteriorFrameStopperColor = Group65_ColorFinish.Questions("Exterior Frame Stopper Color")
                Q89_ColorFinish_Stain = Group65_ColorFinish.Questions("Stain")
                Q92_ColorFinish_Stainingmode = Group65_ColorFinish.Questions("Staining mode")
                Q93_ColorFinish_StainingKitQuantity = Group65_ColorFinish.Questions("Staining Kit Quantity")
                Q153_ColorFinish_ExteriorKickPanelColor = Group65_ColorFinish.Questions("Exterior Kick Panel Color")
                Q154_ColorFinish_InteriorKickPanelColor = Group65_ColorFinish.Questions("Interior Kick Panel Color")
            End If

            ' The parent is searched only for questions the window itself did not supply, so a
            ' window's own answer always wins. For example, if the window has "Paint" but no
            ' "Stain", Q66 comes from the window and Q89 from the parent. FindQuestion writes its
            ' finding back through the ByRef question field.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Scratch ByRef target that receives the group found on the parent. It is shared
                ' by every FindQuestion call and never read afterwards, so Group65_ColorFinish
                ' still reflects only the window's own group.
                Dim g As QuestionGroup = Nothing
                If Q66_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", g, Q66_ColorFinish_Paint)
                End If
                If Q67_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", g, Q67_ColorFinish_PaintColor)
                End If
                If Q68_ColorFinish_ScreenColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", g, Q68_ColorFinish_ScreenColor)
                End If
                If Q69_ColorFinish_ExteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", g, Q69_ColorFinish_ExteriorPaintColor)
                End If
                If Q70_ColorFinish_BrickmouldPaintColors Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Brickmould Paint Colors", g, Q70_ColorFinish_BrickmouldPaintColors)
                End If
                If Q71_ColorFinish_InteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", g, Q71_ColorFinish_InteriorPaintColor)
                End If
                If Q72_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", g, Q72_ColorFinish_ExteriorColor)
                End If
                If Q73_ColorFinish_InteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", g, Q73_ColorFinish_InteriorColor)
                End If
                If Q74_ColorFinish_ExteriorFramePaintColors Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", g, Q74_ColorFinish_ExteriorFramePaintColors)
                End If
                If Q76_ColorFinish_InteriorSlabColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Slab Color", g, Q76_ColorFinish_InteriorSlabColor)
                End If
                If Q77_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Paint Colors", g, Q77_ColorFinish_InteriorGlassMouldingPaintColors)
                End If
                If Q78_ColorFinish_ExteriorSlabStandardColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Slab Standard Color", g, Q78_ColorFinish_ExteriorSlabStandardColor)
                End If
                If Q79_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Paint Colors", g, Q79_ColorFinish_ExteriorGlassMouldingPaintColors)
                End If
                If Q80_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Fiberglass Slab Painting", g, Q80_ColorFinish_ExteriorFiberglassSlabPainting)
                End If
                If Q81_ColorFinish_ExteriorGlassMouldingPainting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Painting", g, Q81_ColorFinish_ExteriorGlassMouldingPainting)
                End If
                If Q82_ColorFinish_InteriorFiberglassSlabPainting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Fiberglass Slab Painting", g, Q82_ColorFinish_InteriorFiberglassSlabPainting)
                End If
                If Q83_ColorFinish_InteriorGlassMouldingPainting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Painting", g, Q83_ColorFinish_InteriorGlassMouldingPainting)
                End If
                If Q85_ColorFinish_ExteriorPostColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Post Color", g, Q85_ColorFinish_ExteriorPostColor)
                End If
                If Q86_ColorFinish_InteriorPostColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Post Color", g, Q86_ColorFinish_InteriorPostColor)
                End If
                If Q87_ColorFinish_InteriorFramePaintColors Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Frame Paint Colors", g, Q87_ColorFinish_InteriorFramePaintColors)
                End If
                If Q88_ColorFinish_ExteriorFrameStopperColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", g, Q88_ColorFinish_ExteriorFrameStopperColor)
                End If
                If Q89_ColorFinish_Stain Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain", g, Q89_ColorFinish_Stain)
                End If
                If Q92_ColorFinish_Stainingmode Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", g, Q92_ColorFinish_Stainingmode)
                End If
                If Q93_ColorFinish_StainingKitQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining Kit Quantity", g, Q93_ColorFinish_StainingKitQuantity)
                End If
                If Q153_ColorFinish_ExteriorKickPanelColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Kick Panel Color", g, Q153_ColorFinish_ExteriorKickPanelColor)
                End If
                If Q154_ColorFinish_InteriorKickPanelColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Kick Panel Color", g, Q154_ColorFinish_InteriorKickPanelColor)
                End If
            End If

            ' Copies each resolved question's backend answer name into its QV string. A question
            ' found in neither the window nor the parent leaves its QV field Nothing. Because the
            ' string is copied here at construction time, later answer changes on the question do
            ' not update the QV field.
            If Q66_ColorFinish_Paint IsNot Nothing Then
                QV66_ColorFinish_PaintAnswer = Q66_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q67_ColorFinish_PaintColor IsNot Nothing Then
                QV67_ColorFinish_PaintColorAnswer = Q67_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Q68_ColorFinish_ScreenColor IsNot Nothing Then
                QV68_ColorFinish_ScreenColorAnswer = Q68_ColorFinish_ScreenColor.CurrentAnswerBackendName
            End If
            If Q69_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                QV69_ColorFinish_ExteriorPaintColorAnswer = Q69_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            End If
            If Q70_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
                QV70_ColorFinish_BrickmouldPaintColorsAnswer = Q70_ColorFinish_BrickmouldPaintColors.CurrentAnswerBackendName
            End If
            If Q71_ColorFinish_InteriorPaintColor IsNot Nothing Then
                QV71_ColorFinish_InteriorPaintColorAnswer = Q71_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            End If
            If Q72_ColorFinish_ExteriorColor IsNot Nothing Then
                QV72_ColorFinish_ExteriorColorAnswer = Q72_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q73_ColorFinish_InteriorColor IsNot Nothing Then
                QV73_ColorFinish_InteriorColorAnswer = Q73_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            If Q74_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                QV74_ColorFinish_ExteriorFramePaintColorsAnswer = Q74_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
            End If
            If Q76_ColorFinish_InteriorSlabColor IsNot Nothing Then
                QV76_ColorFinish_InteriorSlabColorAnswer = Q76_ColorFinish_InteriorSlabColor.CurrentAnswerBackendName
            End If
            If Q77_ColorFinish_InteriorGlassMouldingPaintColors IsNot Nothing Then
                QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = Q77_ColorFinish_InteriorGlassMouldingPaintColors.CurrentAnswerBackendName
            End If
            If Q78_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
                QV78_ColorFinish_ExteriorSlabStandardColorAnswer = Q78_ColorFinish_ExteriorSlabStandardColor.CurrentAnswerBackendName
            End If
            If Q79_ColorFinish_ExteriorGlassMouldingPaintColors IsNot Nothing Then
                QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = Q79_ColorFinish_ExteriorGlassMouldingPaintColors.CurrentAnswerBackendName
            End If
            If Q80_ColorFinish_ExteriorFiberglassSlabPainting IsNot Nothing Then
                QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = Q80_ColorFinish_ExteriorFiberglassSlabPainting.CurrentAnswerBackendName
            End If
            If Q81_ColorFinish_ExteriorGlassMouldingPainting IsNot Nothing Then
                QV81_ColorFinish_ExteriorGlassMouldingPaintingAnswer = Q81_ColorFinish_ExteriorGlassMouldingPainting.CurrentAnswerBackendName
            End If
            If Q82_ColorFinish_InteriorFiberglassSlabPainting IsNot Nothing Then
                QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = Q82_ColorFinish_InteriorFiberglassSlabPainting.CurrentAnswerBackendName
            End If
            If Q83_ColorFinish_InteriorGlassMouldingPainting IsNot Nothing Then
                QV83_ColorFinish_InteriorGlassMouldingPaintingAnswer = Q83_ColorFinish_InteriorGlassMouldingPainting.CurrentAnswerBackendName
            End If
            If Q85_ColorFinish_ExteriorPostColor IsNot Nothing Then
                QV85_ColorFinish_ExteriorPostColorAnswer = Q85_ColorFinish_ExteriorPostColor.CurrentAnswerBackendName
            End If
            If Q86_ColorFinish_InteriorPostColor IsNot Nothing Then
                QV86_ColorFinish_InteriorPostColorAnswer = Q86_ColorFinish_InteriorPostColor.CurrentAnswerBackendName
            End If
            If Q87_ColorFinish_InteriorFramePaintColors IsNot Nothing Then
                QV87_ColorFinish_InteriorFramePaintColorsAnswer = Q87_ColorFinish_InteriorFramePaintColors.CurrentAnswerBackendName
            End If
            If Q88_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then
                QV88_ColorFinish_ExteriorFrameStopperColorAnswer = Q88_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
            End If
            If Q89_ColorFinish_Stain IsNot Nothing Then
                QV89_ColorFinish_StainAnswer = Q89_ColorFinish_Stain.CurrentAnswerBackendName
            End If
            If Q92_ColorFinish_Stainingmode IsNot Nothing Then
                QV92_ColorFinish_StainingmodeAnswer = Q92_ColorFinish_Stainingmode.CurrentAnswerBackendName
            End If
            If Q93_ColorFinish_StainingKitQuantity IsNot Nothing Then
                QV93_ColorFinish_StainingKitQuantityAnswer = Q93_ColorFinish_StainingKitQuantity.CurrentAnswerBackendName
            End If
            If Q153_ColorFinish_ExteriorKickPanelColor IsNot Nothing Then
                QV153_ColorFinish_ExteriorKickPanelColorAnswer = Q153_ColorFinish_ExteriorKickPanelColor.CurrentAnswerBackendName
            End If
            If Q154_ColorFinish_InteriorKickPanelColor IsNot Nothing Then
                QV154_ColorFinish_InteriorKickPanelColorAnswer = Q154_ColorFinish_InteriorKickPanelColor.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Reads the grille division type from the first glass entry instead of from a question
        ''' group. No parent-window fallback is attempted for this question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions8()

            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' Only the item at index 0 is used. When the list is empty, GPQA is not assigned here
            ' and keeps whatever value it already had, which may be Nothing.
            If oGlassList.Count > 0 Then
                GPQA = oGlassList.Item(0)
            End If
            ' The guard covers both an empty glass list and a first item that is Nothing. In
            ' either case Q150 and its answer string stay unset.
            If GPQA IsNot Nothing Then
                Q150_GPQA_GrilleDivisionType = GPQA.Questions("Grille Division Type")
            End If

            If Q150_GPQA_GrilleDivisionType IsNot Nothing Then
                QV150_GPQA_GrilleDivisionTypeAnswer = Q150_GPQA_GrilleDivisionType.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Resolves the "Parts" group's "Part Reason" question using the same
        ''' own-window-then-parent pattern as InitQuestions7, then copies its answer name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions9()

            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group159_Parts = oWindow.QuestionGroups("Parts")
            If Group159_Parts IsNot Nothing Then
                Q160_Parts_PartReason = Group159_Parts.Questions("Part Reason")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q160_Parts_PartReason Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Parts", "Part Reason", g, Q160_Parts_PartReason)
                End If
            End If

            If Q160_Parts_PartReason IsNot Nothing Then
                QV160_Parts_PartReasonAnswer = Q160_Parts_PartReason.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Fills dimension fields by name through FindDimension, which writes into the ByRef field.
        ''' Unlike the question lookups, there is no parent-window fallback here.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()

            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' A dimension that is found stores its Value in the DV field. A dimension that is not
            ' found leaves the D field Nothing and the DV field at its default.
            oWindow.FindDimension("Frame Height", D1_FrameHeightFree)
            If D1_FrameHeightFree IsNot Nothing Then
                DV1_FrameHeightValue = D1_FrameHeightFree.Value
            End If
            oWindow.FindDimension("Call Height", D5_CallHeightFree)
            If D5_CallHeightFree IsNot Nothing Then
                DV5_CallHeightValue = D5_CallHeightFree.Value
            End If
            oWindow.FindDimension("Call Width", D10_CallWidthFree)
            If D10_CallWidthFree IsNot Nothing Then
                DV10_CallWidthValue = D10_CallWidthFree.Value
            End If
            ' The name "Sidelite Call Width" is looked up into two separate fields. D11 yields an
            ' answer backend name, and D14 below yields a numeric Value. "Call Height" is likewise
            ' resolved into both D5 and D51.
            oWindow.FindDimension("Sidelite Call Width", D11_SideliteCallWidth)
            If D11_SideliteCallWidth IsNot Nothing Then
                DV11_SideliteCallWidthAnswer = D11_SideliteCallWidth.CurrentAnswerBackendName
            End If
            oWindow.FindDimension("Sidelite Call Width", D14_SideliteCallWidthFree)
            If D14_SideliteCallWidthFree IsNot Nothing Then
                DV14_SideliteCallWidthValue = D14_SideliteCallWidthFree.Value
            End If
            oWindow.FindDimension("Call Height", D51_CallHeight)
            If D51_CallHeight IsNot Nothing Then
                DV51_CallHeightAnswer = D51_CallHeight.CurrentAnswerBackendName
            End If
            oWindow.FindDimension("Panel Width", D114_PanelWidthFree)
            If D114_PanelWidthFree IsNot Nothing Then
                DV114_PanelWidthValue = D114_PanelWidthFree.Value
            End If
            oWindow.FindDimension("Panel Height", D115_PanelHeightFree)
            If D115_PanelHeightFree IsNot Nothing Then
                DV115_PanelHeightValue = D115_PanelHeightFree.Value
            End If
            oWindow.FindDimension("Frame Width", D131_FrameWidthFree)
            If D131_FrameWidthFree IsNot Nothing Then
                DV131_FrameWidthValue = D131_FrameWidthFree.Value
            End If
        End Sub

        ''' <summary>
        ''' Creates the window snapshot by running all initialisers in order.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)

            ' The field must be assigned before any Init call. The Init methods read Me.oWindow
            ' rather than the constructor parameter, and each exits early when that field is
            ' Nothing.
            Me.oWindow = oWindow

            ' Runs the field initialisers and each question block in turn, then the dimensions
            ' last. Each method writes only its own fields.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()
            InitQuestions7()
            InitQuestions8()
            InitQuestions9()
            InitDimensions()

        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of one grille application, holding its GAI index and the current answers of five
    ''' questions asked directly on that application.
    ''' </summary>
    Private Class GrilleAppInfo_PB8

        ''' <summary>
        ''' Copies the application's GAI index. It is skipped when no application was supplied,
        ''' leaving iGAI at 0.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()

            ' Guard against a Nothing application. Without it, the ga.GAI read below would fail.
            If ga Is Nothing Then
                Exit Sub
            End If

            iGAI = ga.GAI

        End Sub
        ''' <summary>
        ''' Reads questions straight from the grille application's own Questions collection. No
        ''' group is involved and no parent fallback exists, so each field holds either the
        ''' application's question or whatever the lookup returned.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If ga Is Nothing Then
                Exit Sub
            End If

            ' Lookups are by display name, and the results are checked for Nothing below rather
            ' than assumed present.
            Q99_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            Q100_ga_PaintGrilles = ga.Questions("Paint Grilles")
            Q101_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
            Q102_ga_GlassType = ga.Questions("Glass Type")
            Q107_ga_GrilleColor = ga.Questions("Grille Color")

            ' Each answer string is taken only when its question exists. Otherwise the QV field
            ' stays Nothing.
            If Q99_ga_SpacerBarIncluded IsNot Nothing Then
                QV99_ga_SpacerBarIncludedAnswer = Q99_ga_SpacerBarIncluded.CurrentAnswerBackendName
            End If
            If Q100_ga_PaintGrilles IsNot Nothing Then
                QV100_ga_PaintGrillesAnswer = Q100_ga_PaintGrilles.CurrentAnswerBackendName
            End If
            If Q101_ga_Paintedgrillconfiguration IsNot Nothing Then
                QV101_ga_PaintedgrillconfigurationAnswer = Q101_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
            End If
            If Q102_ga_GlassType IsNot Nothing Then
                QV102_ga_GlassTypeAnswer = Q102_ga_GlassType.CurrentAnswerBackendName
            End If
            If Q107_ga_GrilleColor IsNot Nothing Then
                QV107_ga_GrilleColorAnswer = Q107_ga_GrilleColor.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the application, then runs the field and question initialisers. Both depend on
        ''' Me.ga being set first.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)

            Me.ga = ga

            InitOtherFields()
            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Source object for this snapshot. It is public, and the Init methods read it rather than
        ''' the constructor argument.
        ''' </summary>
        Public ga As AGrilleApp
        ''' <summary>
        ''' GAI value copied from the application. It is 0 when the application is Nothing.
        ''' </summary>
        Public iGAI As Integer
        ''' <summary>
        ''' Each Q field holds the resolved question, and the QV field after it holds that
        ''' question's backend answer name as captured at construction time.
        ''' </summary>
        Public Q99_ga_SpacerBarIncluded As Question
        Public QV99_ga_SpacerBarIncludedAnswer As String
        Public Q100_ga_PaintGrilles As Question
        Public QV100_ga_PaintGrillesAnswer As String
        Public Q101_ga_Paintedgrillconfiguration As Question
        Public QV101_ga_PaintedgrillconfigurationAnswer As String
        Public Q102_ga_GlassType As Question
        Public QV102_ga_GlassTypeAnswer As String
        Public Q107_ga_GrilleColor As Question
        Public QV107_ga_GrilleColorAnswer As String
    End Class

    ''' <summary>
    ''' Snapshot of a window's glass-related data. It holds shape, product type and grille pattern
    ''' index, plus three questions resolved from the window or its parent.
    ''' </summary>
    Private Class GlassInfo_PB8

        ''' <summary>
        ''' Copies scalar window properties and the grille pattern index.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' Shape and product type are copied as they stand when this runs. With no window, they
            ' keep the field initialisers' value of 0.
            iShape = oWindow.Shape
            iPType = oWindow.ProductType

            ' The pattern may come from this window or its parent. When neither has one, iGPI
            ' stays at its default of 0.
            Dim gp As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent
            If gp IsNot Nothing Then iGPI = gp.GPI

        End Sub
        ''' <summary>
        ''' Resolves "Door Panel" / "Glass Size" using the window's own group first and then the
        ''' parent window, and captures its answer name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group103_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group103_DoorPanel IsNot Nothing Then
                Q104_DoorPanel_GlassSize = Group103_DoorPanel.Questions("Glass Size")
            End If

            ' The parent is consulted only when the window's own group did not yield the question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q104_DoorPanel_GlassSize Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", g, Q104_DoorPanel_GlassSize)
                End If
            End If

            If Q104_DoorPanel_GlassSize IsNot Nothing Then
                QV104_DoorPanel_GlassSizeAnswer = Q104_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Same own-window-then-parent pattern, applied to the "Sidelite Panel" group's glass size
        ''' question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()

            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group105_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group105_SidelitePanel IsNot Nothing Then
                Q106_SidelitePanel_SideliteGlassSize = Group105_SidelitePanel.Questions("Sidelite Glass Size")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q106_SidelitePanel_SideliteGlassSize Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", g, Q106_SidelitePanel_SideliteGlassSize)
                End If
            End If

            If Q106_SidelitePanel_SideliteGlassSize IsNot Nothing Then
                QV106_SidelitePanel_SideliteGlassSizeAnswer = Q106_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Same pattern, applied to the "Unit Type" group's "Commodity Door" question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()

            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group157_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group157_UnitType IsNot Nothing Then
                Q158_UnitType_CommodityDoor = Group157_UnitType.Questions("Commodity Door")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q158_UnitType_CommodityDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", g, Q158_UnitType_CommodityDoor)
                End If
            End If

            If Q158_UnitType_CommodityDoor IsNot Nothing Then
                QV158_UnitType_CommodityDoorAnswer = Q158_UnitType_CommodityDoor.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window first, because every Init method guards on the field. It then runs the
        ''' initialisers in sequence.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()

        End Sub

        ''' <summary>
        ''' Source window. It is public, and the Init methods read it instead of the constructor
        ''' argument.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' Explicit 0 defaults. These values remain when InitOtherFields exits early for a Nothing
        ''' window.
        ''' </summary>
        Public iShape As WindowTypes = 0
        Public iPType As ProductTypes = 0
        Public iGPI As Integer

        ''' <summary>
        ''' The CFNotSet_ flags start True, while their paired CF_ values start False. Nothing in
        ''' the methods here changes either field.
        ''' </summary>
        Public CFNotSet_IsClientIDM2525 As Boolean = True
        Public CF_IsClientIDM2525 As Boolean
        Public CFNotSet_IsTypicalGrillePattern As Boolean = True
        Public CF_IsTypicalGrillePattern As Boolean

        ''' <summary>
        ''' Each group field holds only the window's own group. When a question is found on the
        ''' parent instead, the parent's group goes into a local variable and this field stays
        ''' Nothing.
        ''' </summary>
        Public Group103_DoorPanel As QuestionGroup
        Public Q104_DoorPanel_GlassSize As Question
        Public QV104_DoorPanel_GlassSizeAnswer As String
        Public Group105_SidelitePanel As QuestionGroup
        Public Q106_SidelitePanel_SideliteGlassSize As Question
        Public QV106_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Group157_UnitType As QuestionGroup
        Public Q158_UnitType_CommodityDoor As Question
        Public QV158_UnitType_CommodityDoorAnswer As String
    End Class

    Partial Private Class WindowSetInfo_PB8

        ''' <summary>
        ''' Copies the window set's product type, unless no window set was supplied.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()

            ' With no window set, iWSPType keeps its default of 0.
            If windowSet Is Nothing Then
                Exit Sub
            End If

            iWSPType = windowSet.ProductType

        End Sub

        ''' <summary>
        ''' Source window set. It is read by InitOtherFields, so it must be assigned before that
        ''' method runs.
        ''' </summary>
        Public windowSet As AWindowset

        ''' <summary>
        ''' Product type captured from the window set at initialisation time. Later changes to the
        ''' set do not update it.
        ''' </summary>
        Public iWSPType As ProductTypes

    End Class

End Class
