' Applies second-pass grille filtering rules to one window. It reads the question answers, product
' type and series held in the window-info object, plus the grille application index in the
' grille-app info object, and hides the grille type and grille pattern choices that those answers
' rule out. Each rule is a separate If block, and the blocks run in source order. Several rules
' can fire for the same window, and their hides add up, because no block turns an entry back on.
' Two rules pass the same three arguments on to other rule subs of this partial class, and one
' requests a grille reset through CustomAction. When QA script history viewing is enabled, each
' hide is also recorded with a rule number, the category, the removed value and the window.
Imports WeltaRia.CommonLibrary.Mathematics.MathConstants
Imports WeltaRia.CommonLibrary.Mathematics.MathFunctions
Imports WeltaRia.CommonLibrary.Mathematics.MathUtility
Imports WeltaRia.CommonLibrary.Mathematics.Matrix
Imports WeltaRia.CommonLibrary.UtilityFunctions.RegistryConstants
Imports WeltaRia.CommonLibrary.Utility
Imports WeltaRia.DataAccess
Imports WeltaRia.Interface
Imports WeltaRia.Interface.DataLayer
Imports WeltaRia.Interface.Enumerations
Imports Microsoft.Win32
Imports System.Math
Imports PKLib_Oracle
Imports WeltaRia.DataLayer
Imports WeltaRia.NBLSRules
Imports WeltaRia.Interface.Utility.Common
Imports WeltaRia.Interface.Enumerations.Utility.Common
Imports WeltaRia.DataLayer.Oracle10G
Imports WindowProperties = WeltaRia.DataLayer.Common.WindowProperties

Imports MullionPositionResults = WeltaRia.Interface.Common.MullionPositionResults
Imports WeltaRia.Interface.Shape2D
Imports WindowSill = WeltaRia.Interface.WindowSill

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Pass 2 Filtering Rules"

    ''' <summary>
    ''' Evaluates every rule in turn with no early exit. The conditions read only winProps answers
    ''' and gaProps.iGAI, never the current visibility of any entry, so a hide made by an earlier
    ''' block never stops a later block from firing.
    ''' </summary>
    <JitInPKCaching()> Private Sub GrilleAppAndPatternFiltering_R56214(ByVal SourceWindow As AWindow, ByVal gaProps As GrilleAppInfo_GAPF, ByVal winProps As WindowInfo_GAPF)

        ' Only the product type decides this rule: Garden and GrillPatioDoor products lose grille
        ' pattern 10 whatever their answers are.
        If winProps.iPType = ProductTypes.Garden OrElse winProps.iPType = ProductTypes.GrillPatioDoor Then

            ' The null check guards only the visibility change. When CanViewQAScriptHistory is
            ' set, the history entry below is still written and is passed winProps.oWindow as it
            ' is, even if that is Nothing; the same pattern repeats in every rule.
            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrillePatterns.SetVisible(False, 10)
            End If
            ' Records rule 53068 with the category, the question, the removed value and the
            ' action. The numeric 10 given to SetVisible is repeated as the string "10" in both
            ' value slots.
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(53068, "Grilles", "Grille Pattern", "10", QAHistoryActions.RemovedApplication, "10", winProps.oWindow)
            End If


        End If

        ' Cambered Top and Round Top door models lose pattern 5 here. Later blocks also drop
        ' patterns 1, 20 and 100 and grille type 0 for the same two models.
        If winProps.QV2_Garden_DoorModelAnswer = "Cambered Top" OrElse winProps.QV2_Garden_DoorModelAnswer = "Round Top" Then

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrillePatterns.SetVisible(False, 5)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(12823, "Grilles", "Grille Pattern", "5", QAHistoryActions.RemovedApplication, "5", winProps.oWindow)
            End If


        End If

        ' Any one of the three glass answers being V-Groove, Low-E/Argon is enough to hide every
        ' grille application.
        If winProps.QV4_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" OrElse winProps.QV5_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" _
        OrElse winProps.QV6_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" Then

            If winProps.oWindow IsNot Nothing Then
                ' Hides by index from 0 to Count - 1, so an empty collection runs zero times. The
                ' history then logs "All Grille Answers" with "-1" in place of a single value.
                For I As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
                    winProps.oWindow.AllGrilleApps.Item(I).Visible = False
                Next I
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(13265, "Grilles", "Grille Type", "All Grille Answers", QAHistoryActions.RemovedApplication, "-1", winProps.oWindow)
            End If


        End If

        ' Triple sealed units are handed to R86563 with the same three arguments. This call comes
        ' before every rule below, and the same glazing answer is tested again in the
        ' ForceGrillReset rule.
        If winProps.QV7_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" Then

            Call GrilleAppAndPatternFiltering_R86563(SourceWindow, gaProps, winProps)


        End If

        ' Internal blinds glass or any of the five listed door models hides all grille
        ' applications. The later rule logged as 66653 tests the same answers and hides all grille
        ' patterns as well.
        If winProps.QV4_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" OrElse winProps.QV2_Garden_DoorModelAnswer = "Eclispe" _
        OrElse winProps.QV2_Garden_DoorModelAnswer = "Select" OrElse winProps.QV2_Garden_DoorModelAnswer = "Pro" OrElse winProps.QV2_Garden_DoorModelAnswer = "Extra" _
        OrElse winProps.QV2_Garden_DoorModelAnswer = "Deluxe" Then

            If winProps.oWindow IsNot Nothing Then
                For I As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
                    winProps.oWindow.AllGrilleApps.Item(I).Visible = False
                Next I
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(13579, "Grilles", "Grille Type", "All Grille Answers", QAHistoryActions.RemovedApplication, "-1", winProps.oWindow)
            End If


        End If

        ' Internal blinds glass is grouped with the two curved-top models here. A window with
        ' internal blinds therefore loses grille type 0 even when its door model has neither
        ' curved top.
        If winProps.QV2_Garden_DoorModelAnswer = "Cambered Top" OrElse winProps.QV2_Garden_DoorModelAnswer = "Round Top" OrElse winProps.QV4_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" Then

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrilleApps.SetVisible(False, 0)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(13635, "Grilles", "Grille Type", "0", QAHistoryActions.RemovedApplication, "0", winProps.oWindow)
            End If


        End If

        ' Three pattern hides share one condition, and each is logged separately as 13638, 13642
        ' and 13773.
        If winProps.QV2_Garden_DoorModelAnswer = "Cambered Top" OrElse winProps.QV2_Garden_DoorModelAnswer = "Round Top" Then

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrillePatterns.SetVisible(False, 1)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(13638, "Grilles", "Grille Pattern", "1", QAHistoryActions.RemovedApplication, "1", winProps.oWindow)
            End If

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrillePatterns.SetVisible(False, 20)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(13642, "Grilles", "Grille Pattern", "20", QAHistoryActions.RemovedApplication, "20", winProps.oWindow)
            End If

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrillePatterns.SetVisible(False, 100)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(13773, "Grilles", "Grille Pattern", "100", QAHistoryActions.RemovedApplication, "100", winProps.oWindow)
            End If


        End If

        ' The Eclispe model, or any of the three single-glazing answers, hides every grille
        ' application without checking the series. The series 1 and 18 rules below repeat this for
        ' those series and also clear the patterns.
        If winProps.QV2_Garden_DoorModelAnswer = "Eclispe" OrElse winProps.QV7_Glass_GlazingMethodAnswer = "Single Exterior & Interior" _
        OrElse winProps.QV7_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" OrElse winProps.QV7_Glass_GlazingMethodAnswer = "Interior Set Only, Single" Then

            If winProps.oWindow IsNot Nothing Then
                For I As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
                    winProps.oWindow.AllGrilleApps.Item(I).Visible = False
                Next I
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(13802, "Grilles", "Grille Type", "All Grille Answers", QAHistoryActions.RemovedApplication, "-1", winProps.oWindow)
            End If


        End If

        If winProps.QV4_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" OrElse winProps.QV2_Garden_DoorModelAnswer = "Select" _
        OrElse winProps.QV2_Garden_DoorModelAnswer = "Deluxe" OrElse winProps.QV2_Garden_DoorModelAnswer = "Extra" OrElse winProps.QV2_Garden_DoorModelAnswer = "Pro" _
        OrElse winProps.QV2_Garden_DoorModelAnswer = "Eclispe" Then

            If winProps.oWindow IsNot Nothing Then
                For I As Integer = 0 To winProps.oWindow.AllGrillePatterns.Count - 1
                    winProps.oWindow.AllGrillePatterns.Item(I).Visible = False
                Next I
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(66653, "Grilles", "Grille Pattern", "All Grille Answers", QAHistoryActions.RemovedApplication, "-1", winProps.oWindow)
            End If


        End If

        ' Every OrElse branch repeats iSeriesID = 1, so the condition amounts to series 1 combined
        ' with one of the three single-glazing answers. Both grille applications and grille
        ' patterns are cleared, each with its own history entry.
        If winProps.iSeriesID = 1 AndAlso winProps.QV7_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" _
        OrElse winProps.iSeriesID = 1 AndAlso winProps.QV7_Glass_GlazingMethodAnswer = "Single Exterior & Interior" _
        OrElse winProps.iSeriesID = 1 AndAlso winProps.QV7_Glass_GlazingMethodAnswer = "Interior Set Only, Single" Then

            If winProps.oWindow IsNot Nothing Then
                For I As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
                    winProps.oWindow.AllGrilleApps.Item(I).Visible = False
                Next I
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(68127, "Grilles", "Grille Type", "All Grille Answers", QAHistoryActions.RemovedApplication, "-1", winProps.oWindow)
            End If

            If winProps.oWindow IsNot Nothing Then
                For I As Integer = 0 To winProps.oWindow.AllGrillePatterns.Count - 1
                    winProps.oWindow.AllGrillePatterns.Item(I).Visible = False
                Next I
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(68129, "Grilles", "Grille Pattern", "All Grille Answers", QAHistoryActions.RemovedApplication, "-1", winProps.oWindow)
            End If


        End If

        ' Has the same shape as the series 1 rule but applies to series 18, with its own history
        ' numbers 68128 and 68130.
        If winProps.iSeriesID = 18 AndAlso winProps.QV7_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" _
        OrElse winProps.iSeriesID = 18 AndAlso winProps.QV7_Glass_GlazingMethodAnswer = "Single Exterior & Interior" _
        OrElse winProps.iSeriesID = 18 AndAlso winProps.QV7_Glass_GlazingMethodAnswer = "Interior Set Only, Single" Then

            If winProps.oWindow IsNot Nothing Then
                For I As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
                    winProps.oWindow.AllGrilleApps.Item(I).Visible = False
                Next I
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(68128, "Grilles", "Grille Type", "All Grille Answers", QAHistoryActions.RemovedApplication, "-1", winProps.oWindow)
            End If

            If winProps.oWindow IsNot Nothing Then
                For I As Integer = 0 To winProps.oWindow.AllGrillePatterns.Count - 1
                    winProps.oWindow.AllGrillePatterns.Item(I).Visible = False
                Next I
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(68130, "Grilles", "Grille Pattern", "All Grille Answers", QAHistoryActions.RemovedApplication, "-1", winProps.oWindow)
            End If


        End If

        ' AndAlso binds tighter than OrElse, so series 18 matches on its own, while series 4 needs
        ' a Cambered Top or Round Top model. Grille type 6 is hidden in either case.
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 4 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Cambered Top" _
        OrElse winProps.iSeriesID = 4 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Round Top" Then

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrilleApps.SetVisible(False, 6)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(59891, "Grilles", "Grille Type", "6", QAHistoryActions.RemovedApplication, "6", winProps.oWindow)
            End If


        End If

        ' Series 4 with a curved-top model also loses grille type 3. Unlike the rule above, series
        ' 18 alone does not match here.
        If winProps.iSeriesID = 4 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Cambered Top" _
        OrElse winProps.iSeriesID = 4 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Round Top" Then

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrilleApps.SetVisible(False, 3)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(73093, "Grilles", "Grille Type", "3", QAHistoryActions.RemovedApplication, "3", winProps.oWindow)
            End If


        End If

        ' Grille type 7 is hidden for every series 1 and series 18 window and for series 4
        ' curved-top models. For example, a series 1 window with a Pre 2016 vintage ends up losing
        ' types 7, 3, 2 and 4.
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 4 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Cambered Top" _
        OrElse winProps.iSeriesID = 4 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Round Top" _
        OrElse winProps.iSeriesID = 1 Then

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrilleApps.SetVisible(False, 7)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(59892, "Grilles", "Grille Type", "7", QAHistoryActions.RemovedApplication, "7", winProps.oWindow)
            End If


        End If

        ' Because AndAlso binds first, the opening clause is triple sealed glazing with iGAI not
        ' equal to 0, 10, 7 or 6. For example, a triple sealed unit with iGAI 7 fails that clause
        ' and triggers only if a series clause matches, such as series 6 with the Pro model, or
        ' series 19 or 24 with double sealed glazing and internal blinds.
        If winProps.QV7_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso gaProps.iGAI <> 0 AndAlso gaProps.iGAI <> 10 AndAlso gaProps.iGAI <> 7 _
        AndAlso gaProps.iGAI <> 6 OrElse winProps.iSeriesID = 2 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Eclispe" OrElse winProps.iSeriesID = 6 _
        AndAlso winProps.QV2_Garden_DoorModelAnswer = "Select" OrElse winProps.iSeriesID = 6 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Pro" OrElse winProps.iSeriesID = 6 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Extra" _
        OrElse winProps.iSeriesID = 6 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Deluxe" OrElse winProps.iSeriesID = 19 AndAlso winProps.QV7_Glass_GlazingMethodAnswer = "Double - Sealed Unit" AndAlso winProps.QV4_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" OrElse winProps.iSeriesID = 23 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Eclispe" _
        OrElse winProps.iSeriesID = 24 AndAlso winProps.QV7_Glass_GlazingMethodAnswer = "Double - Sealed Unit" AndAlso winProps.QV4_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" Then

            ' Unlike the other rules, this one hides nothing itself and writes no history. It
            ' passes SourceWindow, not winProps.oWindow, wrapped in a
            ' CustomGrilleFilterActionParam, to CustomAction under the name ForceGrillReset, with
            ' no null check.
            Call CustomAction("ForceGrillReset", New CustomGrilleFilterActionParam(SourceWindow))


        End If

        ' Series 1 windows whose DMA glass vintage answer is Pre 2016 lose grille types 3, 2 and
        ' 4, and each hide is logged separately.
        If winProps.iSeriesID = 1 AndAlso winProps.QV8_Glass_DMAGlassVintageAnswer = "Pre 2016" Then

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrilleApps.SetVisible(False, 3)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(74318, "Grilles", "Grille Type", "3", QAHistoryActions.RemovedApplication, "3", winProps.oWindow)
            End If

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrilleApps.SetVisible(False, 2)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(74319, "Grilles", "Grille Type", "2", QAHistoryActions.RemovedApplication, "2", winProps.oWindow)
            End If

            If winProps.oWindow IsNot Nothing Then
                winProps.oWindow.AllGrilleApps.SetVisible(False, 4)
            End If
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Call AddQAScriptHistory(74320, "Grilles", "Grille Type", "4", QAHistoryActions.RemovedApplication, "4", winProps.oWindow)
            End If


        End If

        ' Any of the listed unit types (frame parts, cappings, extensions, jambs or screen only)
        ' sends the window to R70166 with the same arguments. Because this is the last block, the
        ' call runs after every hide above.
        If winProps.QV10_UnitType_UnitTypeAnswer = "Brickmould" OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Frame Only" _
        OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Interior Capping" OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Exterior Capping" OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Sill Extension" _
        OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Head" OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Sill" OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Right Jamb" _
        OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Left Jamb" OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Jambs" OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Screen Only" OrElse winProps.QV10_UnitType_UnitTypeAnswer = "Frame Extensions" Then

            Call GrilleAppAndPatternFiltering_R70166(SourceWindow, gaProps, winProps)


        End If

    End Sub

#End Region

End Class
