' Applies window-level answer filtering for a product configurator. Each private routine receives
' the window being configured and its wrap, window and window-set info objects, reads answers and
' product or series ids from winProps, and then hides or shows answer choices or whole questions.
' Every change first checks that the question object is not Nothing, so a question this window
' lacks is skipped silently. After each change, if ParadigmPlusAppConfig.CanViewQAScriptHistory is
' set, a history entry is recorded through SharedLibrary.AddQAScriptHistory against
' winProps.oWindow. Several routines change the same Assembly question, so when more than one
' runs, the later call sets the final state of a shared answer.
Imports WeltaRia
Imports WeltaRia.PKLibrary.SharedLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Window Level Question Filtering"
    ' ****************************************************************************
    ' Window Level Question Filtering
    ' ****************************************************************************

    <WeltaRia.JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R75360(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        ' The condition is the literal True, so all seven hides run on every call for each
        ' question that exists on the window.
        If True _
        Then

            ' Each answer has its own null check and history call, so deleting one block leaves
            ' the others intact. The history entry repeats the exact answer text given to
            ' SetVisible, with action Deleted.
            If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
                winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Custom Height")

                ' Only the history write depends on this flag. The visibility change above has
                ' already happened whether or not the flag is set.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75320, "Hardware", "Bore Height", "Custom Height", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
                winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Standard Height Narrow 47 1/8")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75431, "Hardware", "Bore Height", "Standard Height Narrow 47 1/8", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q163_Hardware_HardwareType IsNot Nothing Then
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(False, "Multipoint Lock Installed")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75358, "Hardware", "Hardware Type", "Multipoint Lock Installed", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q163_Hardware_HardwareType IsNot Nothing Then
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(False, "No Lock Bore")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75359, "Hardware", "Hardware Type", "No Lock Bore", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q61_Hardware_BoreRequirements IsNot Nothing Then
                winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Custom")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75404, "Hardware", "Bore Requirements", "Custom", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q61_Hardware_BoreRequirements IsNot Nothing Then
                ' Doubled quotes are VB escapes for a single inch mark, so the label matched here
                ' reads Dead Bolt - 1 1/2" - 5 1/2" CC style, with literal inch characters.
                winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead Bolt - 1 1/2"" - 5 1/2"" CC")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75408, "Hardware", "Bore Requirements", "Dead Bolt - 1 1/2"" - 5 1/2"" CC", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q61_Hardware_BoreRequirements IsNot Nothing Then
                winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead Bolt - 2 1/8"" - 5 1/2"" CC")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75409, "Hardware", "Bore Requirements", "Dead Bolt - 2 1/8"" - 5 1/2"" CC", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

        End If

    End Sub
    ' Must be a Black Door Product and QV258_Garden_DoorModelAnswer = Eclipse, Select, Pro, Extra or Deluxe 
    ' and Q259_UnitType_Assembly cannot be "Knocked Down"
    <WeltaRia.JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R68310(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        ' AndAlso binds tighter than OrElse, so this reads as five pairs of (iPType =
        ' SlidingPatioDoors_BD and model = X) joined by OrElse. A window of another product type
        ' never qualifies, even with a listed model. Each model test is an exact string equality
        ' against the text written here.
        If winProps.iPType = ProductTypes.SlidingPatioDoors_BD AndAlso _
        winProps.QV258_Garden_DoorModelAnswer = "Eclispe" _
        OrElse winProps.iPType = ProductTypes.SlidingPatioDoors_BD AndAlso _
        winProps.QV258_Garden_DoorModelAnswer = "Select" _
        OrElse winProps.iPType = ProductTypes.SlidingPatioDoors_BD AndAlso _
        winProps.QV258_Garden_DoorModelAnswer = "Pro" _
        OrElse winProps.iPType = ProductTypes.SlidingPatioDoors_BD AndAlso _
        winProps.QV258_Garden_DoorModelAnswer = "Extra" _
        OrElse winProps.iPType = ProductTypes.SlidingPatioDoors_BD AndAlso _
        winProps.QV258_Garden_DoorModelAnswer = "Deluxe" _
        Then

            ' Both knocked-down variants are hidden here. The handle-installed knocked-down
            ' variant is handled separately by R73386 and R70172.
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(68311, "Unit Type", "Assembly", "Knocked Down", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down (Frame Assembled)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79891, "Unit Type", "Assembly", "Knocked Down (Frame Assembled)", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

        End If

        ' Unlike the model-gated block above, this applies to every window that has the Assembly
        ' question, so Assembled is hidden whatever the product. No routine in this file shows
        ' Assembled again.
        If True _
            AndAlso winProps.Q259_UnitType_Assembly IsNot Nothing Then
            winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Assembled")

            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(13134, "Unit Type", "Assembly", "Assembled", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Hides the handle-installed knocked-down answer and may then show it again. Because the show
    ''' block runs second, it takes effect whenever both conditions hold.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R73386(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        ' Any value other than exactly Yes hides the choice. The second block below is the only
        ' path here that restores it.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down (Frame Assembled, Handle Installed)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(73014, "Unit Type", "Assembly", "Knocked Down (Frame Assembled, Handle Installed)", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

        End If

        ' AndAlso binds tighter than OrElse. Series 2, 4, 19, 23 and 24 qualify only when iPType
        ' is not BowWindows_BD, while series 18 qualifies only when the internal-options answer is
        ' Yes. Example: series 18 with answer No is hidden above and fails every clause here, so
        ' it stays hidden. Series 2 on a non-bow product with answer No is hidden and then shown,
        ' so it ends visible.
        If winProps.iPType <> ProductTypes.BowWindows_BD AndAlso winProps.iSeriesID = 2 _
        OrElse winProps.iPType <> ProductTypes.BowWindows_BD AndAlso winProps.iSeriesID = 19 _
        OrElse winProps.iPType <> ProductTypes.BowWindows_BD AndAlso winProps.iSeriesID = 4 _
        OrElse winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" _
        OrElse winProps.iPType <> ProductTypes.BowWindows_BD AndAlso winProps.iSeriesID = 24 _
        OrElse winProps.iPType <> ProductTypes.BowWindows_BD AndAlso winProps.iSeriesID = 23 _
        Then

            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(True, "Knocked Down (Frame Assembled, Handle Installed)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(73387, "Unit Type", "Assembly", "Knocked Down (Frame Assembled, Handle Installed)", SharedLibrary.QAHistoryActions.Showed, "", winProps.oWindow)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Shows Knocked Down for Patios_RKs base products, then hides three Assembly choices for
    ''' component-style unit types.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R70172(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        ' Tests iBasePType rather than the iPType used by R68310 and R73386.
        If winProps.iBasePType = ProductTypes.Patios_RKs Then

            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(True, "Knocked Down")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(70173, "Unit Type", "Assembly", "Knocked Down", SharedLibrary.QAHistoryActions.Showed, "", winProps.oWindow)
                End If
            End If

        End If

        ' Each of these twelve unit-type answers is an exact string match. Knocked Down is not
        ' touched in this block, so a Patios_RKs window keeps the Knocked Down choice shown by the
        ' block above even when its unit type is listed here.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Interior Capping" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Exterior Capping" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Sill Extension" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Head" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Sill" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Right Jamb" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Left Jamb" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Jambs" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only" _
        OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Frame Extensions" _
        Then

            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Assembled")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(70170, "Unit Type", "Assembly", "Assembled", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down (Frame Assembled)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(70171, "Unit Type", "Assembly", "Knocked Down (Frame Assembled)", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down (Frame Assembled, Handle Installed)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72267, "Unit Type", "Assembly", "Knocked Down (Frame Assembled, Handle Installed)", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Shows and unlocks the exterior-row panel questions according to series, base product type
    ''' and panel-set answers. For series 18, and for series 1 with either of two panel-set answers,
    ''' it then passes control to R69319.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R69310(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        ' The three clauses combine series and answers. Example: series 1 with Interior Only fails
        ' the first clause (its series is 1), fails the second (the answer equals Interior Only)
        ' and fails the third (its series is not 18), so the left and right questions stay as they
        ' were. Series 5 passes the first clause. Series 18 passes only with the complete-door
        ' answer.
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 _
        OrElse winProps.iSeriesID = 1 AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer <> "Interior Only" _
        OrElse winProps.iSeriesID = 18 AndAlso winProps.QV265_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" _
        Then

            If winProps.Q267_RequiredPanels_LeftPanelExteriorRow IsNot Nothing Then
                ' Visible and Locked are set together, so the question is both displayed and
                ' editable. The history entry uses an empty answer text because the whole question
                ' changes, not one answer.
                winProps.Q267_RequiredPanels_LeftPanelExteriorRow.Visible = True
                winProps.Q267_RequiredPanels_LeftPanelExteriorRow.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(69308, "Required Panels", "Left Panel (Exterior Row)", "", SharedLibrary.QAHistoryActions.Showed, "", winProps.oWindow)
                End If
            End If

            If winProps.Q268_RequiredPanels_RightPanelExteriorRow IsNot Nothing Then
                winProps.Q268_RequiredPanels_RightPanelExteriorRow.Visible = True
                winProps.Q268_RequiredPanels_RightPanelExteriorRow.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(69317, "Required Panels", "Right Panel (Exterior Row)", "", SharedLibrary.QAHistoryActions.Showed, "", winProps.oWindow)
                End If
            End If

        End If

        ' The series rules match the block above, but every clause also requires
        ' SlidingPatioDoors_BD as the base type. A window with another base type never gets the
        ' center panel, whatever its series.
        If winProps.iSeriesID <> 1 AndAlso winProps.iBasePType = ProductTypes.SlidingPatioDoors_BD AndAlso winProps.iSeriesID <> 18 _
        OrElse winProps.iBasePType = ProductTypes.SlidingPatioDoors_BD AndAlso winProps.iSeriesID = 1 AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer <> "Interior Only" _
        OrElse winProps.iBasePType = ProductTypes.SlidingPatioDoors_BD AndAlso winProps.iSeriesID = 18 AndAlso winProps.QV265_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" _
        Then

            If winProps.Q269_RequiredPanels_CenterPanelExteriorRow IsNot Nothing Then
                winProps.Q269_RequiredPanels_CenterPanelExteriorRow.Visible = True
                winProps.Q269_RequiredPanels_CenterPanelExteriorRow.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(69316, "Required Panels", "Center Panel (Exterior Row)", "", SharedLibrary.QAHistoryActions.Showed, "", winProps.oWindow)
                End If
            End If

        End If

        ' The same series rules, restricted to Patios_RKs. That base type gets the center-left and
        ' center-right panels instead of a single center panel.
        If winProps.iSeriesID <> 1 AndAlso winProps.iBasePType = ProductTypes.Patios_RKs AndAlso winProps.iSeriesID <> 18 _
        OrElse winProps.iBasePType = ProductTypes.Patios_RKs AndAlso winProps.iSeriesID = 1 AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer <> "Interior Only" _
        OrElse winProps.iBasePType = ProductTypes.Patios_RKs AndAlso winProps.iSeriesID = 18 AndAlso winProps.QV265_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" _
        Then

            If winProps.Q270_RequiredPanels_CenterLeftPanelExteriorRow IsNot Nothing Then
                winProps.Q270_RequiredPanels_CenterLeftPanelExteriorRow.Visible = True
                winProps.Q270_RequiredPanels_CenterLeftPanelExteriorRow.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(69315, "Required Panels", "Center Left Panel (Exterior Row)", "", SharedLibrary.QAHistoryActions.Showed, "", winProps.oWindow)
                End If
            End If

            If winProps.Q271_RequiredPanels_CenterRightPanelExteriorRow IsNot Nothing Then
                winProps.Q271_RequiredPanels_CenterRightPanelExteriorRow.Visible = True
                winProps.Q271_RequiredPanels_CenterRightPanelExteriorRow.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(69314, "Required Panels", "Center Right Panel (Exterior Row)", "", SharedLibrary.QAHistoryActions.Showed, "", winProps.oWindow)
                End If
            End If

        End If

        ' Series 18 always delegates. Series 1 delegates only for Exterior and Interior or for
        ' Interior Only, so any other panel-set answer skips R69319. The call receives the same
        ' four arguments and runs after the panel questions above have been shown.
        If winProps.iSeriesID = 18 _
        OrElse winProps.iSeriesID = 1 AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer = "Exterior and Interior" _
        OrElse winProps.iSeriesID = 1 AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer = "Interior Only" _
        Then
            ' **** Start Of Hard Coding Block #69319 ****
            WindowQuestionFiltering_R69319(SourceWindow, wrapProps, winProps, wsProps)
        End If

    End Sub

#End Region

End Class
