' Filters the sill depth and sill horn length answers of a window's frame question group, and
' routes named custom filter actions to helper routines. Each sill filter works out an actual sill
' depth as jamb depth minus interior extension, then compares every sill answer's depth, net of
' any extension parsed from its backend name, against that depth and the base jamb depth. Most
' sill filters only hide answers, so they rely on earlier filtering to have set the starting
' visibility. The overridden hooks run base filtering first or last in a fixed order, and
' CustomAction dispatches on an action name, mostly after null and slider-door checks.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Imports WeltaRia.PKLibrary.CSSharedFunctions
Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    ''' <summary>
    ''' Hides inswing sill depth answers that fail any of several ordered tests. Example: jamb depth
    ''' 6.5 and interior extension 1.5 give an actual sill depth of 5, and base depth is 5. An
    ''' answer "w/ 2" Extended" at 7 nets 5, which passes the first two tests and is 2 over, not
    ''' under 0.5. It is still hidden if the overall frame width is over 148. Any exception ends the
    ''' method through the empty Catch, and changes already made stay in place.
    ''' </summary>
    Private Sub FilterSillSize_Standard_Inswing_NoBM(ByVal oW As Window, ByVal oFrameQG As QuestionGroup, ByVal ActualJambDepth As Single, ByVal baseJambDepth As Single, ByVal oInteriorExtension As Single)
        Try
            Dim SillDepthQ As Question = oFrameQG.Questions(qFRAME__SILL_DEPTH)
            ' This is the depth a sill must match to sit flush with the jamb. The other tests and
            ' the horn check below measure against it.
            Dim ActualSillDepth As Single = ActualJambDepth - oInteriorExtension
            Dim JambBase As Single = baseJambDepth
            Dim IsOverall100MM As Boolean = False
            ' The flag stays False when the window has no parent windowset or the windowset lacks
            ' an "Overall Frame Width" dimension. Only a value above 148 sets it.
            If Not oW.ParentWindowset Is Nothing Then
                If Not oW.ParentWindowset.Dimensions("Overall Frame Width") Is Nothing Then
                    If oW.ParentWindowset.Dimensions("Overall Frame Width").Value > 148 Then IsOverall100MM = True
                End If
            End If

            ' Answers are only ever hidden here and never shown. An answer that passes every test
            ' keeps whatever visibility it already had.
            For Each xA As Answer In SillDepthQ.Answers
                ' The Unanswered placeholder is matched case-insensitively and is never hidden by
                ' this loop.
                If xA.BackendName.ToUpper <> "UNANSWERED" Then
                    Dim SillSize As Single = xA.FloatValue
                    Dim jambadd As Single = 0 'without jamb thicknss you will not be able do the math.
                    Dim ibackendname As String = xA.BackendName
                    If ibackendname.Contains("w/ ") AndAlso ibackendname.Contains(" Extended") Then
                        ' The extension is the text between "w/ " and " Extended". For a name
                        ' ending "w/ 1-1/2" Extended" this gives 1-1/2" with its inch mark, which
                        ' is removed before frac2dec. A name that holds "w/ " but not " Extended"
                        ' is taken as having no extension.
                        Dim inxtns = ibackendname.Substring(ibackendname.IndexOf("w/ ") + "w/ ".Length, ibackendname.IndexOf(" Extended") - (ibackendname.IndexOf("w/ ") + "w/ ".Length))
                        jambadd = CType(frac2dec(inxtns.Replace("""", "")), Single)
                    End If
                    ' From here SillSize is the net depth without the extension. The third test
                    ' below still uses the gross FloatValue.
                    SillSize -= jambadd
                    If SillSize < JambBase Then
                        xA.Visible = False
                    ElseIf SillSize <> JambBase AndAlso baseJambDepth <> ActualSillDepth Then
                        xA.Visible = False
                    ElseIf xA.FloatValue > ActualSillDepth AndAlso xA.FloatValue - ActualSillDepth < 0.5 Then
                        xA.Visible = False
                    ElseIf IsOverall100MM And jambadd = 2 Or IsOverall100MM And jambadd = 4 Then
                        xA.Visible = False
                    ElseIf oW.ProductType = ProductTypes.EldoradoStacker AndAlso GetDimensionAnswerFloatValue(oW, qDIMENSION__PANEL_WIDTH) >= 35.75 AndAlso GetAnswerFloatValue(oW, qgFRAME, qFRAME__JAMB_THICKNESS) > 1.25 AndAlso SillSize <> ActualSillDepth Then
                        xA.Visible = False
                    End If
                End If
            Next

            ' The horn question is looked up by its display name, not by a constant like the sill
            ' depth question.
            Dim SillHornLengthQ As Question = oFrameQG.Questions("Sill Horn Length")
            ' A sill no deeper than the actual sill depth hides the horn question, and nothing
            ' here shows it again. With no current sill answer this check is skipped.
            If SillDepthQ.CurrentAnswer IsNot Nothing AndAlso SillDepthQ.CurrentAnswer.FloatValue <= ActualSillDepth Then
                SillHornLengthQ.Visible = False
            End If

            ' This repeats the stacker panel width and jamb thickness condition, adding a
            ' jamb-versus-sill depth check, and hides the horn question. The jamb thickness answer
            ' is read directly, and any exception ends the method through the Catch.
            If oW.ProductType = ProductTypes.EldoradoStacker AndAlso GetDimensionAnswerFloatValue(oW, qDIMENSION__PANEL_WIDTH) >= 35.75 AndAlso IsJambDepthLessThanSillDepth(oW) AndAlso oFrameQG.Questions(qFRAME__JAMB_THICKNESS).CurrentAnswer.FloatValue > 1.25 Then
                SillHornLengthQ.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Butt sill outswing sets visibility both ways, unlike the other sill filters. Unanswered is
    ''' shown, any extended answer is hidden, and only answers whose depth exactly equals the actual
    ''' jamb depth are shown. No interior extension is subtracted here. There is no Try, so
    ''' exceptions reach the caller.
    ''' </summary>
    Private Sub FilterSillSize_ButtSill_Outswing(ByVal oFrameQG As QuestionGroup, ByVal ActualJambDepth As Single, ByVal baseJambDepth As Single)
        Dim SillDepthQ As Question = oFrameQG.Questions(qFRAME__SILL_DEPTH)
        For Each xA As Answer In SillDepthQ.Answers
            If xA.BackendName.ToUpper <> "UNANSWERED" Then
                ' Any name holding "w/ " is hidden, whether or not it also holds " Extended".
                If xA.BackendName.Contains("w/ ") Then
                    xA.Visible = False
                ElseIf xA.FloatValue <> ActualJambDepth Then
                    xA.Visible = False
                Else
                    xA.Visible = True
                End If
            Else
                xA.Visible = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Outswing applies the same first three tests as the inswing filter, without the wide-frame
    ''' and stacker rules. It parses extensions the same way and compares the net depth in its own
    ''' variable.
    ''' </summary>
    Private Sub FilterSillSize_Standard_Outswing(ByVal oFrameQG As QuestionGroup, ByVal ActualJambDepth As Single, ByVal baseJambDepth As Single, ByVal oInteriorExtension As Single)
        Try
            Dim SillDepthQ As Question = oFrameQG.Questions(qFRAME__SILL_DEPTH)
            Dim ActualSillDepth As Single = ActualJambDepth - oInteriorExtension
            Dim JambBase As Single = baseJambDepth

            For Each xA As Answer In SillDepthQ.Answers
                If xA.BackendName.ToUpper <> "UNANSWERED" Then
                    Dim SillSize As Single = xA.FloatValue
                    Dim jambadd As Single = 0 'without jamb thicknss you will not be able do the math.
                    Dim ibackendname As String = xA.BackendName
                    If ibackendname.Contains("w/ ") AndAlso ibackendname.Contains(" Extended") Then
                        Dim inxtns = ibackendname.Substring(ibackendname.IndexOf("w/ ") + "w/ ".Length, ibackendname.IndexOf(" Extended") - (ibackendname.IndexOf("w/ ") + "w/ ".Length))
                        jambadd = CType(frac2dec(inxtns.Replace("""", "")), Single)
                    End If
                    Dim NetSillSize As Single = SillSize - jambadd
                    If NetSillSize < JambBase Then
                        xA.Visible = False
                    ElseIf NetSillSize <> JambBase AndAlso baseJambDepth <> ActualSillDepth Then
                        xA.Visible = False
                    ElseIf xA.FloatValue > ActualSillDepth AndAlso xA.FloatValue - ActualSillDepth < 0.5 Then
                        xA.Visible = False
                    End If
                End If
            Next
            ' The horn length question is hidden when the chosen sill is no deeper than the actual
            ' sill depth. Like the answer loop, it is never shown again here.
            Dim SillHornLengthQ As Question = oFrameQG.Questions("Sill Horn Length")
            If SillDepthQ.CurrentAnswer.FloatValue <= ActualSillDepth Then
                SillHornLengthQ.Visible = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides handicapped sill depth answers whose depth minus an allowance falls below the actual
    ''' jamb depth. The allowance is 2.75 with brickmould and 1.5 without. Example: with jamb depth
    ''' 4.5 and brickmould, 7 gives 4.25 and is hidden, while 7.5 gives 4.75 and stays. Without
    ''' brickmould, 7 gives 5.5 and stays.
    ''' </summary>
    Private Sub FilterSillSize_Handicapped(ByVal oFrameQG As QuestionGroup, ByVal ActualJambDepth As Single)
        Try
            Dim AllowableJambDepth As Single = ActualJambDepth
            ' When the lookup yields Nothing, the method does nothing.
            If Not oFrameQG.Questions.Item("Handicapped Sill Depth") Is Nothing Then
                ' Brickmould counts as present for any answer other than Unanswered, None or Nail
                ' Fin Only. The non-short-circuit And reads the question three times.
                If Not oFrameQG.Questions("Brickmould or Nail Fin").CurrentAnswerBackendName = "Unanswered" And Not oFrameQG.Questions("Brickmould or Nail Fin").CurrentAnswerBackendName = "None" And Not oFrameQG.Questions("Brickmould or Nail Fin").CurrentAnswerBackendName = "Nail Fin Only" Then
                    Dim SillDepthQ As Question = oFrameQG.Questions("Handicapped Sill Depth")
                    ' Only the brickmould branch makes the question visible. The other branch
                    ' keeps its current visibility and just hides answers.
                    If Not SillDepthQ.Visible Then SillDepthQ.Visible = True
                    For Each xA As Answer In SillDepthQ.Answers
                        If xA.BackendName <> "Unanswered" AndAlso xA.FloatValue - 2.75 < AllowableJambDepth Then
                            xA.Visible = False
                        End If
                    Next
                Else
                    Dim SillDepthQ As Question = oFrameQG.Questions("Handicapped Sill Depth")
                    For Each xA As Answer In SillDepthQ.Answers
                        If xA.BackendName <> "Unanswered" AndAlso xA.FloatValue - 1.5 < AllowableJambDepth Then
                            xA.Visible = False
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets which sill horn length answers show from the chosen sill depth, brickmould presence and
    ''' the sill-extended choice. Unanswered always shows. With no sill depth chosen, every flag
    ''' stays False, so only Unanswered shows. A depth equal to the actual sill depth shows only
    ''' Flush with Jamb. A different depth with brickmould and "Sill extended" shows Flush with
    ''' brickmould and Custom instead. There is no Try, so a missing question raises to the caller.
    ''' </summary>
    Private Sub FilterSillSize_SillProtusionFiltering(ByVal oFrameQG As QuestionGroup, ByVal ActualJambDepth As Single, ByVal baseJambDepth As Single, ByVal oInteriorExtension As Single)

        'This code is used to filter 'sill depth' question based on current status of other attributes.  Aug 16, 2012
        'Step-1: From WaveR onwards, we introduced new attribute 'Sill Extended to sit brickmould' which contains answers: 'Sill extended to sit brickmould' and 'Brickmould flush with the ground'.
        '        note: the 'Brickmould' answer is present in this question when the BrickMoulddOrNailFin answer = BM only / BM with nail fin / NF + BM.
        '        also, from WaveR, frame thickness selected by end user reflects the final exposed frame thickness and not the actual frame thickness value
        'Step-2: According to time selection of frame thickness and brickmould values, the sill depth question and its steps are filtered


        Dim oSillDepthQuestion As Question = oFrameQG.Questions(qFRAME__SILL_DEPTH)
        ' The extension choice is read only when this question is visible and answered, as tested
        ' below.
        Dim oSillExtendedQuestion As Question = oFrameQG.Questions(qFRAME__SILL_EXTENDED_TO_SIT_BRICKMOULD)
        Dim oSillHornLength As Question = oFrameQG.Questions("Sill Horn Length")

        ' This matches ActualSillDepth in the other sill filters: jamb depth minus interior
        ' extension.
        Dim sillvalue As Single = ActualJambDepth - oInteriorExtension
        Dim hasBrickmould As Boolean = False
        Dim isSillExtendedSelected As Boolean = False
        Dim isBrickmouldFlushSelected As Boolean = False

        'STEP-1
        If Not oFrameQG.Questions("Brickmould or Nail Fin").CurrentAnswerBackendName = "Unanswered" And Not oFrameQG.Questions("Brickmould or Nail Fin").CurrentAnswerBackendName = "None" And Not oFrameQG.Questions("Brickmould or Nail Fin").CurrentAnswerBackendName = "Nail Fin Only" Then
            ' The same three excluded answers as in the handicapped filter decide brickmould
            ' presence.
            hasBrickmould = True
        Else
            hasBrickmould = False
        End If

        ' Answers other than the two named ones leave both flags False, which behaves like no
        ' selection.
        If oSillExtendedQuestion.Visible AndAlso oSillExtendedQuestion.CurrentAnswer IsNot Nothing Then
            Select Case oSillExtendedQuestion.CurrentAnswer.BackendName
                Case "Sill extended to sit brickmould"
                    isSillExtendedSelected = True
                Case "Brickmould flush with the ground"
                    isBrickmouldFlushSelected = True
            End Select
        End If

        'STEP-2
        Dim doShowFlushWithJamb As Boolean = False
        Dim doShowFlushWithBrickmould As Boolean = False
        Dim doShowCustom As Boolean = False

        If oSillDepthQuestion.CurrentAnswer IsNot Nothing Then
            Dim oSillDepthSelected As Single = -1
            oSillDepthSelected = oSillDepthQuestion.CurrentAnswer.FloatValue
            ' This is an exact floating point match. A depth that is off by rounding is treated as
            ' a different depth.
            If sillvalue = oSillDepthSelected Then
                doShowFlushWithBrickmould = False
                doShowFlushWithJamb = True
                doShowCustom = False
                'Do not filter sill horn length options
            Else
                ' These are the defaults for a differing depth. Choosing "Brickmould flush with
                ' the ground" ends with the same values, so only "Sill extended" changes the
                ' result.
                doShowFlushWithBrickmould = False
                doShowFlushWithJamb = True
                doShowCustom = False
                If hasBrickmould Then

                    If isSillExtendedSelected Then
                        doShowFlushWithBrickmould = True
                        doShowFlushWithJamb = False
                        doShowCustom = True
                    ElseIf isBrickmouldFlushSelected Then
                        doShowFlushWithBrickmould = False
                        doShowFlushWithJamb = True
                        doShowCustom = False
                    End If

                End If
            End If
        End If

        ' Answers whose names match none of these four cases keep their current visibility.
        For Each oAnswer As Answer In oSillHornLength.Answers
            Select Case oAnswer.BackendName
                Case "Unanswered"
                    oAnswer.Visible = True
                Case "Flush with brickmould"
                    oAnswer.Visible = doShowFlushWithBrickmould
                Case "Flush with Jamb"
                    oAnswer.Visible = doShowFlushWithJamb
                Case "Custom"
                    oAnswer.Visible = doShowCustom
            End Select
        Next

    End Sub

    ''' <summary>
    ''' After base filtering, each single-answer list question with no current answer takes its
    ''' first visible answer in list order. A visible Unanswered placeholder counts. A question
    ''' whose answers are all hidden is left without an answer. The stop type is set last, so it
    ''' sees these defaults.
    ''' </summary>
    Public Overrides Sub WrappingQuestionFiltering(SourceWrap As MIREVELWrapping)
        MyBase.WrappingQuestionFiltering(SourceWrap)

        For Each gr As QuestionGroup In SourceWrap.QuestionGroups
            Dim q As Question
            For Each q In gr.Questions

                ' Or is not short-circuit here, so both type comparisons always run, which is
                ' harmless.
                If q.QuestionType = QuestionTypes.MultipleChoiceSingleAnswerList Or q.QuestionType = QuestionTypes.ModularSingleAnswerList Then
                    If q.CurrentAnswer Is Nothing Then
                        'MIN VISIBLE
                        Dim oAns As Answer
                        For Each oAns In q.Answers
                            If oAns.Visible Then
                                q.CurrentAnswer = oAns
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        Next

        SetWrappingStopType(SourceWrap)
    End Sub

    ''' <summary>
    ''' Filters each window before the base fill step, then runs the sidelite venting filter over
    ''' the whole windowset with no single window, then sets the series name. The performance
    ''' counter is created only when there is at least one window, named from the first window, and
    ''' is stopped only if it was created.
    ''' </summary>
    Public Overrides Sub AfterWindowsetFillWindows(SourceWindowset As AWindowset)

        Dim ptAfterWindowsetFillWindows As ParadigmPerformance = Nothing
        If SourceWindowset.Windows.Count > 0 Then
            ptAfterWindowsetFillWindows = CreateStartPerformanceCounter(SourceWindowset.Windows(0), "PK210 - AfterWindowsetFillWindows", "")
        End If
        For Each xW As Window In SourceWindowset.Windows
            WindowQuestionFiltering(xW)
        Next

        MyBase.AfterWindowsetFillWindows(SourceWindowset)

        FilterSidelitesConfigurationOperationVenting(SourceWindowset, Nothing)
        SetWindowSetSeriesName(SourceWindowset)

        If Not ptAfterWindowsetFillWindows Is Nothing Then
            ptAfterWindowsetFillWindows.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Maps an action name to a helper. Most cases need a non-null window and skip slider doors.
    ''' Several cases run for sliders too: grille removal and reset, branding, shipping, brickmould
    ''' validation, packaging, unanswered resets, SKU, hinge encoding and frame thickness sync.
    ''' Names matched by no case go to the prefix handlers, then to the base class.
    ''' </summary>
    Protected Overrides Sub CustomAction(FunctionName As String, Params As NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterActionParam)
        Select Case FunctionName
            Case "FilterSemiActiveConfigurationOperation"
                If Params.Window IsNot Nothing Then
                    If Not IsThisASliderDoor(Params.Window) Then
                        FilterSemiActiveConfigurationOperationVenting(Params.Window.ParentWindowset, Params.Window)
                    End If
                End If
            Case "ValidateSideliteConfigurationOperation"
                If Params.Window IsNot Nothing Then
                    If Not IsThisASliderDoor(Params.Window) Then
                        FilterSidelitesConfigurationOperationVenting(Params.Window.ParentWindowset, Params.Window)
                    End If
                End If
            Case "ValidateSideliteCombinationOperationBasedOnSLLoc"
                If Params.Window IsNot Nothing Then
                    If Not IsThisASliderDoor(Params.Window) Then
                        FurtherFilterConfigurationOperation(Params.Window)
                    End If
                End If
            Case "ValidateDoorKnockersBasedOnGlassSize"
                If Params.Window IsNot Nothing Then
                    If Not IsThisASliderDoor(Params.Window) Then
                        FilterDoorKnockerBasedOnGlassSize(Params.Window)
                    End If
                End If
            Case "ValidatePostColorOptions"
                If Params.Window IsNot Nothing Then
                    If Not IsThisASliderDoor(Params.Window) Then
                        ' Post color questions are hidden only for WaveR stacker or window
                        ' products configured StackerOpensLeft. The parentheses group the two
                        ' product types before the And.
                        If (Params.Window.ProductType = ProductTypes.WaveRStacker Or
                       Params.Window.ProductType = ProductTypes.WaveRWindow) And
                       Params.Window.ProductConfiguration = ProductConfigurations.StackerOpensLeft Then
                            Dim oColorFinishQG As QuestionGroup = Params.Window.QuestionGroups.Item(qgCOLORFINISH)
                            If Not oColorFinishQG Is Nothing Then
                                For Each oQuestion As Question In oColorFinishQG.Questions
                                    If oQuestion.BackendName.Contains("Post") Then
                                        oQuestion.Visible = False
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Case "BoringRestriction"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        If Not IsThisASliderDoor(Params.Window) Then
                            BoringRestriction(Params.Window)
                        End If
                    End If
                End If
            Case "BoringRestrictionNarrow"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        If Not IsThisASliderDoor(Params.Window) Then
                            BoringRestrictionsNarrow(Params.Window)
                        End If
                    End If
                End If
            Case "RemoveGrillesFromUnit"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        RemoveGrillesFromUnit(Params.Window)
                    End If
                End If
            Case "RunBrandingFiltering"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        RunBrandingFiltering(Params.Window)
                    End If
                End If
            Case "RunShippingMethodFiltering"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        RunShippingMethodFiltering(Params.Window)
                    End If
                End If
            Case "ForceGrillReset"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        ForceGrillReset(Params.Window)
                    End If
                End If
            ' The listed Eldorado window types fall into an empty case, so they get no sill
            ' filtering. Every other product type reaches FilterSillSize.
            Case "FilterSillSize"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        Select Case Params.Window.ProductType
                            Case ProductTypes.EldoradoDoubleMullion,
                                 ProductTypes.EldoradoSingleHung,
                                 ProductTypes.EldoradoPicture,
                                 ProductTypes.EldoradoScreen,
                                 ProductTypes.EldoradoSashWindow,
                                 ProductTypes.EldoradoVent

                            Case Else
                                FilterSillSize(Params.Window)
                        End Select
                    End If
                End If
            ' This case needs a parent windowset rather than a window check, and it filters the
            ' whole windowset.
            Case "PeepSiteFilter"
                If Not Params Is Nothing Then
                    If Not Params.Window.ParentWindowset Is Nothing Then
                        If Not IsThisASliderDoor(Params.Window) Then
                            peep_filter(Params.Window.ParentWindowset)
                        End If
                    End If
                End If
            Case "ExecutivePatternFiltering"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        If Not IsThisASliderDoor(Params.Window) Then
                            ExecutivePatternFiltering(Params.Window, IsDoor(Params.Window.ProductType))
                        End If
                    End If
                End If
            Case "FilterSillWithHorn"
                ' This is the only case wrapped in Try. Any exception from the horn filter is
                ' dropped, and dispatch returns normally.
                Try
                    If Not Params Is Nothing Then
                        If Not Params.Window Is Nothing Then
                            If Not IsThisASliderDoor(Params.Window) Then
                                FilterSillWithHorn(Params.Window)
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Case "PrimedAvailable"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        ' Primed availability is recomputed for the whole windowset only for
                        ' non-slider, non-EldoradoSingleHung products configured PicturN or VentN.
                        If Not IsThisASliderDoor(Params.Window) AndAlso Params.Window.ProductType <> ProductTypes.EldoradoSingleHung AndAlso (Params.Window.ProductConfiguration = ProductConfigurations.PicturN Or Params.Window.ProductConfiguration = ProductConfigurations.VentN) Then
                            If Not Params.Window.ParentWindowset Is Nothing Then
                                IsPrimedAvailableForAll(Params.Window.ParentWindowset)
                            End If

                        End If
                    End If
                End If
            Case "RenameDynastie"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        If Not IsThisASliderDoor(Params.Window) Then
                            RenameExecutive(Params.Window)
                        End If
                    End If
                End If
            Case "ValidateBrickmould"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        validatebrickmould(Params.Window)
                    End If
                End If
            ' This name is matched by an empty case, so it does nothing and never reaches the base
            ' class.
            Case "FilterCustomSlabsWidth"

            Case "CallPanelToSizeFiltering"

                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        ' Panel size filtering runs for every non-slider. It runs for a slider
                        ' only when the product is EldoradoSingleHung.
                        If Not IsThisASliderDoor(Params.Window) Then
                            CallPanelSizeFiletringLogic(Params.Window, IsDoor(Params.Window.ProductType))
                        ElseIf Params.Window.ProductType = ProductTypes.EldoradoSingleHung Then
                            CallPanelSizeFiletringLogic(Params.Window, IsDoor(Params.Window.ProductType))
                        End If
                    End If
                End If
            Case "ManagePackagingType"
                ' AndAlso short-circuits, so ParentCommon is read only after Params and Window are
                ' known to be non-null.
                If Not Params Is Nothing AndAlso Not Params.Window Is Nothing AndAlso Not Params.Window.ParentCommon Is Nothing Then
                    ManagePackagingType(Params.Window, Params.Window.ParentCommon)
                End If
            Case "FrameSetUnanswered"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        FrameGroupSetUnansweredForNonVisible(Params.Window)
                    End If
                End If
            Case "SetProductSKU"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        SetProductSkuAndUpc(Params.Window)
                    End If
                End If
            Case "EncodeHingeConfigurationAsSmartCode"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        EncodeHingeConfigurationAsSmartCode(Params.Window, HingeConfigurationEncodingMode.Full)
                    End If
                End If
            Case "SynchFrameThickness"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        Synchronise_Frame_Thickness_AcrossUnits(Params.Window)
                    End If
                End If
            Case Else
                ' The text left after removing the prefix is passed as the target, so
                ' "HideAllAnswersX" passes "X". Replace removes every occurrence of the prefix,
                ' not just the leading one.
                If FunctionName.StartsWith("HideAllAnswers") Then
                    HideAllAnswers(Params.Window, Replace(FunctionName, "HideAllAnswers", ""))
                ElseIf FunctionName.StartsWith("SetUnanswered") Then
                    ' The longer prefixes must be tested before the bare SetUnanswered, which
                    ' defaults to the non-visible variant. "SetUnansweredX" passes "X" to
                    ' SetUnansweredForNonVisible.
                    If FunctionName.StartsWith("SetUnansweredForNonVisible") Then
                        SetUnansweredForNonVisible(Params.Window, Replace(FunctionName, "SetUnansweredForNonVisible", ""))
                    ElseIf FunctionName.StartsWith("SetUnansweredForVisible") Then
                        SetUnansweredForVisible(Params.Window, Replace(FunctionName, "SetUnansweredForVisible", ""))
                    Else
                        SetUnansweredForNonVisible(Params.Window, Replace(FunctionName, "SetUnanswered", ""))
                    End If
                ElseIf FunctionName.StartsWith("GroupSetUnansweredForNV") Then
                    ' The NV and V group prefixes do not overlap, because
                    ' "GroupSetUnansweredForNV" does not start with "GroupSetUnansweredForV".
                    GroupSetUnansweredForNonVisible(Params.Window, Replace(FunctionName, "GroupSetUnansweredForNV", ""))
                ElseIf FunctionName.StartsWith("GroupSetUnansweredForV") Then
                    GroupSetUnansweredForVisible(Params.Window, Replace(FunctionName, "GroupSetUnansweredForV", ""))

                Else
                    MyBase.CustomAction(FunctionName, Params)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Grille application actions are handled entirely by the base class.
    ''' </summary>
    Protected Overrides Sub CustomAction(FunctionName As String, Params As NonCS_WindowQuestionFiltering.CustomGrilleAppQuestionFilterActionParam)
        MyBase.CustomAction(FunctionName, Params)
    End Sub
    ''' <summary>
    ''' The base class handles the action first. ForceGrillReset then runs on top of it, so the
    ''' reset happens after any base handling.
    ''' </summary>
    Protected Overrides Sub CustomAction(FunctionName As String, Params As NonCS_WindowQuestionFiltering.CustomGrilleFilterActionParam)
        MyBase.CustomAction(FunctionName, Params)
        Select Case FunctionName
            Case "ForceGrillReset"
                If Not Params Is Nothing Then
                    If Not Params.Window Is Nothing Then
                        ForceGrillReset(Params.Window)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Wrapping actions are handled entirely by the base class. Wrapping defaults are chosen in
    ''' WrappingQuestionFiltering instead.
    ''' </summary>
    Protected Overrides Sub CustomAction(FunctionName As String, Params As NonCS_WindowQuestionFiltering.CustomWrappingQuestionFilterActionParam)
        MyBase.CustomAction(FunctionName, Params)
    End Sub

End Class
