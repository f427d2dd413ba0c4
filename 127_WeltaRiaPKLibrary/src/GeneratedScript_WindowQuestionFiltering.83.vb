' Applies the grille section's question rules to one grille app, on top of the filtering the base
' class does. The single override reads current answers through a GrilleAppInfo_GAF wrapper of the
' grille app and a WindowInfo_GAF wrapper of its window. It then runs a fixed sequence of rule
' blocks that show, hide or unlock whole questions, toggle single answers, or set a default. Some
' blocks hand off to GrilleAppQuestionFiltering_R helper methods, passing the same source and
' wrappers. Blocks run top to bottom and several touch the same Grille Color answers, so among the
' calls made here the last SetVisible on an answer decides its state. Each change can also be
' written to the QA script history under its rule number.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    <JitInPKCaching()> _
    Public Overrides Sub GrilleAppQuestionFiltering(ByVal SourceGA As AGrilleApp)
        ' The base filtering runs first, so every rule below is layered over its result and can
        ' override it. This call comes before the Nothing check, so the base method receives
        ' SourceGA even when it is Nothing.
        MyBase.GrilleAppQuestionFiltering(SourceGA)

        ' Guards the SourceGA.window read and the wrapper construction below. With no grille app,
        ' only the base filtering has any effect.
        If SourceGA Is Nothing Then Exit Sub

        Dim oSourceWindow As AWindow = SourceGA.window
        ' Every Q-prefixed member read through GAInfo is a question object that can be Nothing,
        ' which is why each block tests it before use. The QV-prefixed members are the current
        ' answers as text, compared against literal answer wording. If that wording changes, a
        ' rule silently stops firing.
        Dim GAInfo As New GrilleAppInfo_GAF(SourceGA)
        ' WinInfo supplies the window-level answers, series ID and product type used as
        ' conditions. It also supplies the oWindow passed to every history entry.
        Dim WinInfo As New WindowInfo_GAF(oSourceWindow)

        ' Inside the With, members written with a leading dot belong to GAInfo. Window-level
        ' values are always spelled out through WinInfo.
        With GAInfo

            '--------------------------------------------------------------------------------------------------------
            '--- QV1: R86576 - Unhide if Paint Grilles = Yes
            '--------------------------------------------------------------------------------------------------------
            If .QV1_ga_PaintGrillesAnswer = "Yes" Then
                ' Both clears Locked and sets Visible, so the configuration question can be
                ' answered and not just seen. Answer-level hides for series 1 and 18 further down
                ' still apply to it. Each history call is skipped when CanViewQAScriptHistory is
                ' off, but the visibility change happens either way.
                If Not .Q2_ga_Paintedgrillconfiguration Is Nothing Then
                    .Q2_ga_Paintedgrillconfiguration.Visible = True
                    .Q2_ga_Paintedgrillconfiguration.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(86576, "Grilles", "Painted grill configuration", "", SharedLibrary.QAHistoryActions.Unhide, , WinInfo.oWindow)
                End If
            End If

            '--------------------------------------------------------------------------------------------------------
            '--- QV2: If Paint Grilles = Yes AND If Painted Grill Configuration NOT Equal To - Painted Exterior And Interior Different Colors
            '--------------------------------------------------------------------------------------------------------
            If .QV1_ga_PaintGrillesAnswer = "Yes" AndAlso Not .QV2_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" Then
                '--- R6277: Unhide Painted Color
                If Not .Q3_ga_PaintedColor Is Nothing Then
                    ' Only Visible is set here, with no unlock. Example: Paint Grilles "Yes" with
                    ' configuration "Painted Interior and Exterior" shows Painted Color. "Painted
                    ' Exterior And Interior Different Colors" skips it, and the separate Interior
                    ' and Exterior Paint Color questions are shown further down instead.
                    .Q3_ga_PaintedColor.Visible = True
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(6277, "Grilles", "Painted Color", "", SharedLibrary.QAHistoryActions.Unhide, , WinInfo.oWindow)
                End If
            End If
            '----------------------------------------------------------------------------------------------------------
            '---QV3: IF selection is Other Torbeto Color, Color match or Reproduction of Color Match then unhide the Description question
            '----------------------------------------------------------------------------------------------------------
            If .QV1_ga_PaintGrillesAnswer = "Yes" AndAlso (.QV3_ga_PaintedColorAnswer = "Other Torbeto Color" OrElse .QV3_ga_PaintedColorAnswer = "Color match" OrElse .QV3_ga_PaintedColorAnswer = "Reproduction of Color Match") Then
                ' Needs Paint Grilles "Yes" and one of three exact Painted Color answers. Any
                ' other color leaves the description question as the base filtering left it,
                ' because nothing here hides it.
                If Not .Q4_ga_PaintedColorDescription Is Nothing Then
                    .Q4_ga_PaintedColorDescription.Visible = True
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(8433, "Grilles", "Painted Color Description", "", SharedLibrary.QAHistoryActions.Unhide, , WinInfo.oWindow)
                End If
            End If

            '----- QV5
            If .QV1_ga_PaintGrillesAnswer = "Yes" AndAlso (.QV5_ga_ExteriorPaintColorAnswer = "Reproduction of Color Match" OrElse .QV5_ga_ExteriorPaintColorAnswer = "Other Torbeto Color" OrElse .QV5_ga_ExteriorPaintColorAnswer = "Color match") Then
                ' Same pattern as the Painted Color description, but driven by the Exterior Paint
                ' Color answer. That answer belongs to the different-colors path shown further
                ' down.
                If Not .Q6_ga_ExteriorPaintColorDescription Is Nothing Then
                    .Q6_ga_ExteriorPaintColorDescription.Visible = True
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(76922, "Grilles", "Exterior Paint Color Description", "", SharedLibrary.QAHistoryActions.Unhide, , WinInfo.oWindow)

                End If
            End If
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            '----- QV4:  If Painted Grill Configuration = Painted Interior and Exterior OR If Painted Grill Configuration = Painted Exterior And Interior Different Colors,
            '---------    Hide Grille Color question
            '-----------------------------------------------------------------------------------------------------------------------------------------------------
            If .QV2_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior" OrElse .QV2_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" Then
                ' Hides the whole Grille Color question for the two fully painted configurations.
                ' Answer-level SetVisible calls later in this method still run against it while it
                ' is hidden, because they only test that the question object exists.
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Visible = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(9247, "Grilles", "Grille Color", "", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
            End If

            '----- QV6: If iGAI = 3, show White answer for Grille Color
            If .iGAI = 3 Then
                ' Only the White answer is made visible, and only when iGAI equals 3. No other
                ' Grille Color answer is unhidden here.
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(True, "White")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(12737, "Grilles", "Grille Color", "White", SharedLibrary.QAHistoryActions.Unhide, , WinInfo.oWindow)
                End If
            End If

            '------- QV7: Hide Brass & Pewter Grille Colors if Paint Grilles = Yes
            If .QV1_ga_PaintGrillesAnswer = "Yes" Then
                ' When grilles are painted, Brass and Pewter are removed from the Grille Color
                ' choices. The commodity door block hides them again on its own condition, so
                ' either condition is enough to hide them.
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "Brass")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(86578, "Grilles", "Grille Color", "Brass", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "Pewter")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(86579, "Grilles", "Grille Color", "Pewter", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
            End If

            '------- QV8: Hide kaki & Tan Grille Colors if iSeriesID = 1
            If WinInfo.iSeriesID = 1 Then
                ' The same kaki and Tan hides also happen unconditionally further down. After this
                ' method runs, those two answers are therefore hidden no matter what the series
                ' is.
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "kaki")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(13530, "Grilles", "Grille Color", "kaki", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "Tan")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(13532, "Grilles", "Grille Color", "Tan", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
            End If

            '------- QV9: R13785 - Remove "Unanswered" option from Grille Color - (iGAI = 3 OR iSeriesID = 1)
            If .iGAI = 3 OrElse WinInfo.iSeriesID = 1 Then
                ' Either condition is enough. For example, iGAI 3 with series 5, or iGAI 1 with
                ' series 1, both remove Unanswered. Only iGAI 1 with series 5 keeps it here,
                ' unless the commodity door rule removes it.
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "Unanswered")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(13785, "Grilles", "Grille Color", "Unanswered", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
            End If

            '------ QV10: R18601 - Show Clear Glass Type for Standard
            If WinInfo.QV9_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" OrElse WinInfo.QV10_DoorPanel_StandardGlazingTypeAnswer = "Clear" OrElse WinInfo.QV12_SidelitePanel_SideliteStandardGlazingTypeAnswer = "Clear" Then
                ' Any one of three window answers is enough to offer Clear as a glass type. The
                ' check reads both the door panel and the sidelite panel answers.
                If Not .Q13_ga_GlassType Is Nothing Then
                    .Q13_ga_GlassType.Answers.SetVisible(True, "Clear")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(18601, "Grilles", "Glass Type", "Clear", SharedLibrary.QAHistoryActions.Unhide, , WinInfo.oWindow)
                End If
            End If

            '------ QV11: R18604 - Show Low E Glass Type for Low E/Argon
            If WinInfo.QV9_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" OrElse WinInfo.QV14_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" OrElse WinInfo.QV15_SidelitePanel_SideliteEnergeticGlassAnswer = "Low E/Argon" Then
                ' Independent of the Clear rule, so both answers can end up visible. For example,
                ' a door panel glazing type "Clear" with a sidelite energetic glass of "Low
                ' E/Argon" shows Clear and Low E together.
                If Not .Q13_ga_GlassType Is Nothing Then
                    .Q13_ga_GlassType.Answers.SetVisible(True, "Low E")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(18604, "Grilles", "Glass Type", "Low E", SharedLibrary.QAHistoryActions.Unhide, , WinInfo.oWindow)
                End If
            End If

            '------ If Painted Grill Configuration selected: Painted Exterior And Interior Different Colors 
            If .QV2_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" Then
                ' The different-colors configuration gets separate interior and exterior color
                ' questions. This one is shown and unlocked here, and Exterior Paint Color is
                ' handled the same way further down.
                If Not .Q16_ga_InteriorPaintColor Is Nothing Then
                    .Q16_ga_InteriorPaintColor.Visible = True
                    .Q16_ga_InteriorPaintColor.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(19738, "Grilles", "Interior Paint Color", "", SharedLibrary.QAHistoryActions.Unhide, , WinInfo.oWindow)
                End If
            End If

            '------- Hide FOR Commodity Doors Only
            If WinInfo.QV18_UnitType_CommodityDoorAnswer = "Commodity Door" Then
                ' A commodity door loses Unanswered and the four metal or tinted Grille Color
                ' answers. It also loses the Yes answer of Paint Grilles, so painting cannot be
                ' chosen for it.
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "Unanswered")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(33630, "Grilles", "Grille Color", "Unanswered", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
                If Not .Q1_ga_PaintGrilles Is Nothing Then
                    .Q1_ga_PaintGrilles.Answers.SetVisible(False, "Yes")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(33636, "Grilles", "Paint Grilles", "Yes", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If

                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "kaki")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(33631, "Grilles", "Grille Color", "kaki", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "Tan")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(33634, "Grilles", "Grille Color", "Tan", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "Pewter")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(33633, "Grilles", "Grille Color", "Pewter", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "Brass")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(33629, "Grilles", "Grille Color", "Brass", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
            End If

            ' Sets the default answer, not the current answer, of Exterior Paint Color. This
            ' happens only for a complete unit whose grilles are not painted, and the history
            ' entry uses the Default action.
            If WinInfo.QV19_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso .QV1_ga_PaintGrillesAnswer = "No" Then
                If Not .Q5_ga_ExteriorPaintColor Is Nothing Then
                    .Q5_ga_ExteriorPaintColor.DefaultAnswer = "Unanswered"
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(56430, "Grilles", "Exterior Paint Color", "Unanswered", SharedLibrary.QAHistoryActions.Default, , WinInfo.oWindow)
                End If
            End If

            '--------------------------------------------------------------------------------------------------------
            '--- QV12: Hide Grille Color (Tan, kaki)
            '--------------------------------------------------------------------------------------------------------
            If True Then
                ' The If True means this block runs on every call, whatever the answers. So Tan
                ' and kaki are always hidden, and the history logs these two entries every time as
                ' well.
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "Tan")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(64816, "Grilles", "Grille Color", "Tan", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "kaki")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(64817, "Grilles", "Grille Color", "kaki", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
            End If

            '------ If Painted Grill Configuration selected: Painted Exterior And Interior Different Colors - Unhide Exterior Paint Color
            If .QV2_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" Then
                ' Mirrors the Interior Paint Color block above with the same condition. Both color
                ' questions become visible and editable together for the different-colors
                ' configuration.
                If Not .Q5_ga_ExteriorPaintColor Is Nothing Then
                    .Q5_ga_ExteriorPaintColor.Visible = True
                    .Q5_ga_ExteriorPaintColor.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(19737, "Grilles", "Exterior Paint Color", "", SharedLibrary.QAHistoryActions.Unhide, , WinInfo.oWindow)
                End If
            End If

            ' The R66835 rules run for any window whose product type is a door, or whose
            ' direct-set sidelite option is one of two exact answers. They use the same SourceGA
            ' and wrappers.
            If WinInfo.iPType = ProductTypes.Door OrElse WinInfo.QV20_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" OrElse WinInfo.QV20_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" Then
                GrilleAppQuestionFiltering_R66835(SourceGA, GAInfo, WinInfo)
            End If

            '--------------------------------------------------------------------------------------------------------
            '------- QV13 (Painted FW only) 
            '--------------------------------------------------------------------------------------------------------   
            If WinInfo.iSeriesID = 2 AndAlso WinInfo.QV23_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" OrElse WinInfo.iSeriesID = 19 AndAlso WinInfo.QV23_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" OrElse WinInfo.iSeriesID = 24 AndAlso WinInfo.QV23_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" OrElse WinInfo.iSeriesID = 23 AndAlso WinInfo.QV23_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" Then
                ' AndAlso binds tighter than OrElse, so the condition reads as four
                ' series-and-glazing pairs. It is true when the series is 2, 19, 24 or 23 and
                ' glazing is "Triple - Sealed Unit". Example: series 19 with triple glazing runs
                ' R90023, while series 19 with other glazing does not.
                GrilleAppQuestionFiltering_R90023(SourceGA, GAInfo, WinInfo)
            End If
            '--------------------------------------------------------------------------------------------------------
            '--- QV14: If iGAI = 7
            '--------------------------------------------------------------------------------------------------------
            If .iGAI = 7 Then GrilleAppQuestionFiltering_R90476(SourceGA, GAInfo, WinInfo)

            ' These three commodity program answers hide the Yes answer of Paint Grilles, in the
            ' same way the "Commodity Door" answer does earlier.
            If WinInfo.QV18_UnitType_CommodityDoorAnswer = "Economy" OrElse WinInfo.QV18_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON" OrElse WinInfo.QV18_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" Then
                If Not .Q1_ga_PaintGrilles Is Nothing Then
                    .Q1_ga_PaintGrilles.Answers.SetVisible(False, "Yes")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(75430, "Grilles", "Paint Grilles", "Yes", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
            End If

            If WinInfo.iSeriesID = 1 OrElse WinInfo.iSeriesID = 18 Then
                ' For series 1 and 18, the single-side painting options are hidden. That leaves
                ' the configurations that paint both sides.
                If Not .Q2_ga_Paintedgrillconfiguration Is Nothing Then
                    .Q2_ga_Paintedgrillconfiguration.Answers.SetVisible(False, "Painted Exterior Side Only")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(76077, "Grilles", "Painted grill configuration", "Painted Exterior Side Only", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
                If Not .Q2_ga_Paintedgrillconfiguration Is Nothing Then
                    .Q2_ga_Paintedgrillconfiguration.Answers.SetVisible(False, "Painted Interior Side Only")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(76078, "Grilles", "Painted grill configuration", "Painted Interior Side Only", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
            End If

            '--------------------------------------------------------------------------------------------------------
            '--- QV14: If Paint Grilles = Yes AND Painted Grill Configuration = Painted Interior and Exterior,
            '        Painted Interior Side Only OR Painted Exterior Side Only
            '--------------------------------------------------------------------------------------------------------
            If .QV1_ga_PaintGrillesAnswer = "Yes" AndAlso (.QV2_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior" OrElse .QV2_ga_PaintedgrillconfigurationAnswer = "Painted Interior Side Only" OrElse .QV2_ga_PaintedgrillconfigurationAnswer = "Painted Exterior Side Only") Then GrilleAppQuestionFiltering_R76924(SourceGA, GAInfo, WinInfo)

            '--- Paint Colors section
            If .QV1_ga_PaintGrillesAnswer = "Yes" AndAlso .QV2_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" Then
                ' Runs only on the different-colors path, and only when Paint Grilles is "Yes".
                ' R76940 is called before R76932, in that order, with the same arguments.
                GrilleAppQuestionFiltering_R76940(SourceGA, GAInfo, WinInfo)
                GrilleAppQuestionFiltering_R76932(SourceGA, GAInfo, WinInfo)
            End If

            '--------- QV15: Hide Grille Color (kaki, tan) - if Series 20
            If WinInfo.iSeriesID = 20 Then
                ' Series 20 hides kaki and Tan. The unconditional block above has already hidden
                ' both answers, so this adds only the extra history entries under its own rule
                ' numbers.
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "kaki")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82382, "Grilles", "Grille Color", "kaki", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
                If Not .Q7_ga_GrilleColor Is Nothing Then
                    .Q7_ga_GrilleColor.Answers.SetVisible(False, "Tan")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82383, "Grilles", "Grille Color", "Tan", SharedLibrary.QAHistoryActions.Hide, , WinInfo.oWindow)
                End If
            End If

        End With
    End Sub

End Class
