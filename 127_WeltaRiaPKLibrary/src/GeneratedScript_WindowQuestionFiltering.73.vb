' Filters a window's Color / Finish questions based on earlier answers. It reads string answers
' cached on the window info object and then hides whole questions, hides single answer choices, or
' makes a question visible and unlocked. Each change first checks that the target question object
' exists, so a question this window lacks is skipped without error. When the app config allows QA
' script history, each change is also recorded through SharedLibrary.AddQAScriptHistory. Blocks
' run top to bottom, so a later block can override an earlier one on the same question, and the
' order of blocks is part of the behavior.
Imports ZALDETIA.Utilities
Imports ZALDETIA.Language.Unmanaged
Imports ZALDETIA.Language

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Generated Functions (Inherits PKLibrary > (Script) > NonCS_WindowQuestionFiltering)"

    ''' <summary>
    ''' Every condition and every change here goes through winProps. Question state is changed in
    ''' place and nothing is returned. There are no early exits, so every block is evaluated on
    ''' every call. A block whose condition is false leaves its question as it was; nothing here
    ''' re-shows a choice or question hidden on a previous pass.
    ''' </summary>
    <JitInPKCaching()> Private Sub WindowQuestionFiltering_S29(SourceWindow As WeltaRia.AWindow, wrapProps As WrapInfo_WNF, winProps As WindowInfo_WNF, wsProps As WindowSetInfo_WNF)
        ' Inside the With block, QV-prefixed members are answer strings compared by value.
        ' Q-prefixed members are question objects that can be Nothing when the question does not
        ' apply to this window.
        With winProps
            ' AndAlso binds tighter than OrElse. This therefore reads as: stain exterior only, OR
            ' stain both sides, OR (exterior painted different colors AND exterior slab painting
            ' "Paint"), OR exterior slab painting "Stained". For example, stain "No" with exterior
            ' slab painting "Stained" still enters through the last term, whatever the paint color
            ' answer is.
            If .QV402_ColorFinish_StainAnswer = "Stain Exterior Only" OrElse .QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior)" OrElse .QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso .QV408_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" OrElse .QV408_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Stained" Then
                ' Guard against a missing question; without it the SetVisible call below would
                ' fail on windows that lack this question.
                If .Q407_ColorFinish_ExteriorGlassMouldingPainting IsNot Nothing Then
                    ' Only the "No Paint" choice is hidden; the question itself and its other
                    ' choices keep their current visibility.
                    .Q407_ColorFinish_ExteriorGlassMouldingPainting.Answers.SetVisible(False, "No Paint")
                    ' History recording depends on this flag, but the visibility change above has
                    ' already happened whether or not the flag is set.
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        ' Arguments are a numeric identifier, section caption, question caption,
                        ' affected choice, kind of change, an empty string and the window object.
                        SharedLibrary.AddQAScriptHistory(65017, "Color / Finish", "Exterior Glass Moulding Painting", "No Paint", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If

            ' Grouped by precedence as (exterior painted different colors AND exterior slab
            ' painting "Paint") OR exterior slab painting "No Paint". With different colors and
            ' "Paint", this block and the one above both fire, so Q407 loses both "No Paint" and
            ' "Stained".
            If .QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso .QV408_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" OrElse .QV408_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint" Then
                If .Q407_ColorFinish_ExteriorGlassMouldingPainting IsNot Nothing Then
                    ' Hides the "Stained" choice, the counterpart of the "No Paint" hide in the
                    ' previous block.
                    .Q407_ColorFinish_ExteriorGlassMouldingPainting.Answers.SetVisible(False, "Stained")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(65013, "Color / Finish", "Exterior Glass Moulding Painting", "Stained", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If

            ' Requires a fiberglass slab and a paint answer other than "No", the literal
            ' "Unanswered" or "Exterior". The Nothing check is the last operand, and the earlier
            ' comparisons never touch Q409, so short-circuiting keeps the member accesses below
            ' from running on a missing question.
            If .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV325_ColorFinish_PaintAnswer <> "No" AndAlso .QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso .QV325_ColorFinish_PaintAnswer <> "Exterior" AndAlso .Q409_ColorFinish_InteriorFiberglassSlabPainting IsNot Nothing Then
                ' Visible and Locked are set together so the question is both shown and editable.
                ' The history call below logs this as HistoryLocked rather than HistoryVisibility.
                .Q409_ColorFinish_InteriorFiberglassSlabPainting.Visible = True
                .Q409_ColorFinish_InteriorFiberglassSlabPainting.Locked = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61540, "Color / Finish", "Interior Fiberglass Slab Painting", "", SharedLibrary.QAHistoryActions.HistoryLocked, "", .oWindow)
                End If
            End If

            ' This block and the next are complements on the stain answer. When the stain covers
            ' the interior ("Stain Interior Only" or both), "No Paint" is hidden; otherwise
            ' "Stained" is hidden. So whenever Q409 exists, exactly one of the two is hidden on
            ' each pass. Example: "Stain Exterior Only" fails here, passes the next test, and
            ' hides "Stained".
            If .QV402_ColorFinish_StainAnswer = "Stain Interior Only" OrElse .QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior)" Then
                If .Q409_ColorFinish_InteriorFiberglassSlabPainting IsNot Nothing Then
                    .Q409_ColorFinish_InteriorFiberglassSlabPainting.Answers.SetVisible(False, "No Paint")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(65010, "Color / Finish", "Interior Fiberglass Slab Painting", "No Paint", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If


            ' The negated form of the previous test, with the Nothing check folded into the
            ' condition instead of a nested If.
            If .QV402_ColorFinish_StainAnswer <> "Stain Interior Only" AndAlso .QV402_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)" AndAlso .Q409_ColorFinish_InteriorFiberglassSlabPainting IsNot Nothing Then
                .Q409_ColorFinish_InteriorFiberglassSlabPainting.Answers.SetVisible(False, "Stained")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65011, "Color / Finish", "Interior Fiberglass Slab Painting", "Stained", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                End If
            End If


            ' Two full AndAlso chains joined by OrElse, and both require interior painted
            ' different colors on a fiberglass slab. The first needs a paint answer not among
            ' No/Unanswered/Exterior. The second needs Factory Staining and a stain answer that is
            ' neither "No" nor "Stain Exterior Only".
            If .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" _
                AndAlso .QV325_ColorFinish_PaintAnswer <> "No" _
                AndAlso .QV325_ColorFinish_PaintAnswer <> "Unanswered" _
                AndAlso .QV325_ColorFinish_PaintAnswer <> "Exterior" _
                AndAlso .QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" _
                OrElse .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso .QV402_ColorFinish_StainAnswer <> "No" AndAlso .QV402_ColorFinish_StainAnswer <> "Stain Exterior Only" AndAlso .QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" Then
                If .Q410_ColorFinish_InteriorGlassMouldingPainting IsNot Nothing Then
                    ' Shown and unlocked together, logged as HistoryLocked in the same way as Q409
                    ' above.
                    .Q410_ColorFinish_InteriorGlassMouldingPainting.Visible = True
                    .Q410_ColorFinish_InteriorGlassMouldingPainting.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(61705, "Color / Finish", "Interior Glass Moulding Painting", "", SharedLibrary.QAHistoryActions.HistoryLocked, "", .oWindow)
                    End If
                End If
            End If


            ' Runs after the block that shows Q410. A fiberglass unit with no door glass, or with
            ' a steel sidelite and no sidelite glass, therefore ends with Q410 hidden even if the
            ' previous block just made it visible. Swapping the two blocks would change the
            ' result. Locked is not touched here.
            If .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse (.QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV35_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso .QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") Then
                If .Q410_ColorFinish_InteriorGlassMouldingPainting IsNot Nothing Then
                    .Q410_ColorFinish_InteriorGlassMouldingPainting.Visible = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(61996, "Color / Finish", "Interior Glass Moulding Painting", "", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If


            ' Interior mirror of the exterior check near the top, grouped as: interior-only stain,
            ' OR both, OR (interior painted different colors AND interior slab painting "Paint"),
            ' OR interior slab painting "Stained".
            If .QV402_ColorFinish_StainAnswer = "Stain Interior Only" OrElse .QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior)" OrElse .QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso .QV411_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint" OrElse .QV411_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Stained" Then
                If .Q410_ColorFinish_InteriorGlassMouldingPainting IsNot Nothing Then
                    ' Removes "No Paint" from the interior moulding question; other choices are
                    ' untouched.
                    .Q410_ColorFinish_InteriorGlassMouldingPainting.Answers.SetVisible(False, "No Paint")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(65019, "Color / Finish", "Interior Glass Moulding Painting", "No Paint", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If

            ' Interior mirror of the exterior "Stained" check. With different colors and "Paint",
            ' this block and the previous one both fire, leaving Q410 without "No Paint" and
            ' "Stained".
            If .QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso .QV411_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint" OrElse .QV411_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint" Then
                If .Q410_ColorFinish_InteriorGlassMouldingPainting IsNot Nothing Then
                    .Q410_ColorFinish_InteriorGlassMouldingPainting.Answers.SetVisible(False, "Stained")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(65020, "Color / Finish", "Interior Glass Moulding Painting", "Stained", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If

            ' Four alternatives. The first three need fiberglass with Factory Staining and a stain
            ' answer of exterior-only, both, or "Yes (Interior and Exterior different)". The
            ' fourth needs only fiberglass with exterior slab painting "No Paint". The parentheses
            ' wrap single comparisons and do not change the grouping. Example: fiberglass, a
            ' non-factory staining mode and "No Paint" pass through the fourth term and hide Q386.
            If .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso .QV402_ColorFinish_StainAnswer = "Stain Exterior Only" OrElse .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso (.QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") OrElse .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso .QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior different)" OrElse .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV408_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint" Then
                If .Q386_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
                    ' The whole question is hidden, not just a choice, and is logged as
                    ' HistoryVisibility with an empty choice argument.
                    .Q386_ColorFinish_ExteriorSlabStandardColor.Visible = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(60657, "Color / Finish", "Exterior Slab Standard Color", "", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If


            ' Interior counterpart of the previous block. Factory Staining with interior-only,
            ' both, or both-different staining, or interior slab painting "No Paint", hides Q389
            ' on a fiberglass unit.
            If .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso .QV402_ColorFinish_StainAnswer = "Stain Interior Only" OrElse .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso (.QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") OrElse (.QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso .QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior different)") OrElse (.QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV411_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint") Then
                If .Q389_ColorFinish_InteriorSlabColor IsNot Nothing Then
                    .Q389_ColorFinish_InteriorSlabColor.Visible = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(60658, "Color / Finish", "Interior Slab Color", "", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If

            ' On fiberglass units with exterior painted different colors, the moulding color list
            ' is hidden for any moulding painting answer except "Paint", including answers not yet
            ' given.
            If .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso .QV412_ColorFinish_ExteriorGlassMouldingPaintingAnswer <> "Paint" Then
                If .Q250_ColorFinish_ExteriorGlassMouldingPaintColors IsNot Nothing Then
                    .Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(60668, "Color / Finish", "Exterior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If

            ' Interior counterpart, keyed on the interior moulding painting answer and hiding
            ' Q391.
            If .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso .QV413_ColorFinish_InteriorGlassMouldingPaintingAnswer <> "Paint" Then
                If .Q391_ColorFinish_InteriorGlassMouldingPaintColors IsNot Nothing Then
                    .Q391_ColorFinish_InteriorGlassMouldingPaintColors.Visible = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(60669, "Color / Finish", "Interior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If

            ' Under fiberglass and Factory Staining, a stain covering the interior removes "Paint"
            ' from Q409. The earlier block on the same stain values removes "No Paint", so both
            ' choices end hidden for these answers.
            If .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso (.QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") OrElse .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso (.QV402_ColorFinish_StainAnswer = "Stain Interior Only") Then
                If .Q409_ColorFinish_InteriorFiberglassSlabPainting IsNot Nothing Then
                    ' Hides the "Paint" choice, which no earlier block on this question touches.
                    .Q409_ColorFinish_InteriorFiberglassSlabPainting.Answers.SetVisible(False, "Paint")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(61542, "Color / Finish", "Interior Fiberglass Slab Painting", "Paint", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If

            ' Exterior counterpart, acting on the exterior fiberglass slab painting question Q406.
            ' Staining exterior only or both sides removes its "Paint" choice.
            If .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso (.QV402_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") OrElse .QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV190_ColorFinish_StainingmodeAnswer = "Factory Staining" AndAlso (.QV402_ColorFinish_StainAnswer = "Stain Exterior Only") Then
                If .Q406_ColorFinish_ExteriorFiberglassSlabPainting IsNot Nothing Then
                    .Q406_ColorFinish_ExteriorFiberglassSlabPainting.Answers.SetVisible(False, "Paint")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(61543, "Color / Finish", "Exterior Fiberglass Slab Painting", "Paint", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If

            ' The form is A OrElse (B AndAlso Not A), which is equivalent to A OrElse B. It holds
            ' when the exterior frame material is "Aluminum Capped Outside" or when the
            ' internal-only options answer is not "Yes". Example: aluminum capped with "Yes"
            ' passes through A; any other frame with "Yes" fails, and nothing in this branch runs.
            If .QV68_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" OrElse .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso .QV68_Frame_ExteriorFrameMaterialAnswer <> "Aluminum Capped Outside" Then

                ' This branch hides the same eight choices, ST-01D through ST-08D, on Paint Color,
                ' Exterior Frame Paint Colors and Exterior Color, in that order.
                If .Q331_ColorFinish_PaintColor IsNot Nothing Then
                    .Q331_ColorFinish_PaintColor.Answers.SetVisible(False, "ST-01D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73106, "Color / Finish", "Paint Color", "ST-01D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If

                ' Each choice has its own guard and history call, so adding or removing a choice
                ' means copying or deleting a whole guarded block.
                If .Q331_ColorFinish_PaintColor IsNot Nothing Then
                    .Q331_ColorFinish_PaintColor.Answers.SetVisible(False, "ST-02D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73105, "Color / Finish", "Paint Color", "ST-02D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If

                If .Q331_ColorFinish_PaintColor IsNot Nothing Then
                    .Q331_ColorFinish_PaintColor.Answers.SetVisible(False, "ST-03D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73104, "Color / Finish", "Paint Color", "ST-03D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If

                If .Q331_ColorFinish_PaintColor IsNot Nothing Then
                    .Q331_ColorFinish_PaintColor.Answers.SetVisible(False, "ST-04D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73103, "Color / Finish", "Paint Color", "ST-04D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If

                If .Q331_ColorFinish_PaintColor IsNot Nothing Then
                    .Q331_ColorFinish_PaintColor.Answers.SetVisible(False, "ST-05D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73102, "Color / Finish", "Paint Color", "ST-05D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If

                If .Q331_ColorFinish_PaintColor IsNot Nothing Then
                    .Q331_ColorFinish_PaintColor.Answers.SetVisible(False, "ST-06D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(76951, "Color / Finish", "Paint Color", "ST-06D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If

                If .Q331_ColorFinish_PaintColor IsNot Nothing Then
                    .Q331_ColorFinish_PaintColor.Answers.SetVisible(False, "ST-07D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(76952, "Color / Finish", "Paint Color", "ST-07D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If

                If .Q331_ColorFinish_PaintColor IsNot Nothing Then
                    .Q331_ColorFinish_PaintColor.Answers.SetVisible(False, "ST-08D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(76953, "Color / Finish", "Paint Color", "ST-08D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If

                ' Same eight choices on Exterior Frame Paint Colors; each passes its own numeric
                ' identifier to the history call.
                If .Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                    .Q376_ColorFinish_ExteriorFramePaintColors.Answers.SetVisible(False, "ST-01D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73118, "Color / Finish", "Exterior Frame Paint Colors", "ST-01D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If

                If .Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                    .Q376_ColorFinish_ExteriorFramePaintColors.Answers.SetVisible(False, "ST-02D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73117, "Color / Finish", "Exterior Frame Paint Colors", "ST-02D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                    .Q376_ColorFinish_ExteriorFramePaintColors.Answers.SetVisible(False, "ST-03D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73115, "Color / Finish", "Exterior Frame Paint Colors", "ST-03D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                    .Q376_ColorFinish_ExteriorFramePaintColors.Answers.SetVisible(False, "ST-04D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73113, "Color / Finish", "Exterior Frame Paint Colors", "ST-04D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                    .Q376_ColorFinish_ExteriorFramePaintColors.Answers.SetVisible(False, "ST-05D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73116, "Color / Finish", "Exterior Frame Paint Colors", "ST-05D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                    .Q376_ColorFinish_ExteriorFramePaintColors.Answers.SetVisible(False, "ST-06D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(76954, "Color / Finish", "Exterior Frame Paint Colors", "ST-06D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                    .Q376_ColorFinish_ExteriorFramePaintColors.Answers.SetVisible(False, "ST-07D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(76955, "Color / Finish", "Exterior Frame Paint Colors", "ST-07D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                    .Q376_ColorFinish_ExteriorFramePaintColors.Answers.SetVisible(False, "ST-08D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(76956, "Color / Finish", "Exterior Frame Paint Colors", "ST-08D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                ' Same eight choices on Exterior Color, still inside the frame-material branch.
                If .Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                    .Q329_ColorFinish_ExteriorColor.Answers.SetVisible(False, "ST-01D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73108, "Color / Finish", "Exterior Color", "ST-01D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                    .Q329_ColorFinish_ExteriorColor.Answers.SetVisible(False, "ST-02D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73110, "Color / Finish", "Exterior Color", "ST-02D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                    .Q329_ColorFinish_ExteriorColor.Answers.SetVisible(False, "ST-03D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73100, "Color / Finish", "Exterior Color", "ST-03D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                    .Q329_ColorFinish_ExteriorColor.Answers.SetVisible(False, "ST-04D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73111, "Color / Finish", "Exterior Color", "ST-04D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                    .Q329_ColorFinish_ExteriorColor.Answers.SetVisible(False, "ST-05D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(73109, "Color / Finish", "Exterior Color", "ST-05D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                    .Q329_ColorFinish_ExteriorColor.Answers.SetVisible(False, "ST-06D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(76957, "Color / Finish", "Exterior Color", "ST-06D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                If .Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                    .Q329_ColorFinish_ExteriorColor.Answers.SetVisible(False, "ST-07D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(76958, "Color / Finish", "Exterior Color", "ST-07D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If


                ' Last of the eight hides for Exterior Color; the frame-material branch closes
                ' after this block.
                If .Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                    .Q329_ColorFinish_ExteriorColor.Answers.SetVisible(False, "ST-08D")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(76959, "Color / Finish", "Exterior Color", "ST-08D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                    End If
                End If
            End If

            ' Lies outside the frame-material branch, so it depends only on the internal-only
            ' answer and hides just ST-01D on Interior Color. Example: with internal-only "Yes"
            ' and an aluminum capped frame, the three questions above still lose all eight choices
            ' while Interior Color keeps ST-01D.
            If .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso .Q330_ColorFinish_InteriorColor IsNot Nothing Then
                .Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-01D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84518, "Color / Finish", "Interior Color", "ST-01D", SharedLibrary.QAHistoryActions.HistoryVisibility, "", .oWindow)
                End If
            End If
        End With
    End Sub

#End Region

End Class
