' Sets up door-model answers and the question screens of stile-and-rail door subunits. A model
' preset's size ranges are matched against one window dimension measured by
' GetDoorModelDimensionValue. The first range that matches writes either a fixed answer or an
' offset answer into the final preset. StileRailDoorQuestionFiltering runs for one subunit and
' branches on SubUnitType to hide, show, lock or reset its questions. It hands rail shape
' questions to FilterHeadRailShapes or FilterSillRailShapes, which prune answers through
' HideUnsupportedRailShapes, and hands panels in a stile/rail container to ShowRailFace,
' FilterGrooveQuestions and FilterClavosQuestions. UpdateDoorModelDisplayName keeps a string
' question in step with the chosen model and reports whether it changed it.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.DoorModels

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits VSAPKLibrary
    ''' <summary>
    ''' Picks the answer for a model preset from its size ranges. The window is measured once, in
    ''' the dimension of the first range. A size of zero or below leaves the preset untouched; that
    ''' includes the -1 returned when nothing can be measured. Ranges are tested in list order and
    ''' only the first match is applied, so where ranges overlap the earlier one wins. If no range
    ''' matches, nothing is written.
    ''' </summary>
    Protected Overridable Sub SetDoorModelAnswerFromSizeRanges(ByVal window As AWindow, ByVal setup As DoorModelUnitSetup,
        ByVal modelPreset As DoorModels.DoorModelPreset, ByVal finalPreset As Preset)

        ' A null or empty range list means the preset has no size-based answer, so the window is
        ' not even measured.
        If modelPreset.SizeRanges Is Nothing OrElse modelPreset.SizeRanges.Count = 0 Then Return
        ' The first range fixes which dimension is measured for the whole list.
        Dim sizeRange As DoorModelPresetRange = modelPreset.SizeRanges(0)
        Dim dimension As DoorModelDimensions = sizeRange.Dimension
        Dim size As Single = GetDoorModelDimensionValue(window, dimension)
        ' Non-positive sizes stop here before any range is tested, so a lower bound of 0 with
        ' IncludeLowerBound set can never be hit.
        If size <= 0 Then Return
        For Each range As DoorModelPresetRange In modelPreset.SizeRanges
            ' Because the loop returns on the first match, only ranges visited up to and including
            ' the match are checked for a matching dimension.
            If range.Dimension <> dimension Then
                Throw New InvalidOperationException("A model's preset may only use a single dimension for its size ranges.")
            End If
            ' Sizes strictly between the bounds always match, while a bound itself matches only
            ' when its Include flag is set. For example, take ranges 30–36 and 36–42, each
            ' including only its lower bound. A size of 36 fails the first range because its upper
            ' bound is excluded, and it matches the second.
            Dim test As Boolean = (size > range.LowerBound AndAlso size < range.UpperBound)
            test = test OrElse (range.IncludeLowerBound AndAlso size = range.LowerBound)
            test = test OrElse (range.IncludeUpperBound AndAlso size = range.UpperBound)
            If test Then
                ' Returning straight after the write keeps any later range from overwriting the
                ' answer.
                SetDoorModelAnswerFromSizeRange(window, finalPreset, range, size)
                Return
            End If
        Next
    End Sub
    '---------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub SetDoorModelAnswerFromSizeRange(ByVal window As AWindow, ByVal preset As Preset,
                ByVal range As DoorModels.DoorModelPresetRange, ByVal size As Single)
        ' Writes the answer for one matched range. FixedValue copies the range's stored answer
        ' into AnswerValue. OffsetDimension stores the measured size minus the range's offset in
        ' AnswerFloatValue. Any other calculation type raises an exception, so the caller's preset
        ' is left unchanged.
        Select Case range.AnswerCalculation
            Case DoorModelAnswerCalculations.FixedValue
                preset.AnswerValue = range.AnswerFixedValue
            Case DoorModelAnswerCalculations.OffsetDimension
                ' For example, a measured size of 80 with an AnswerOffset of 1.5 stores 78.5.
                preset.AnswerFloatValue = size - range.AnswerOffset
            Case Else
                Throw New NotImplementedException("Unrecognized answer calculation type for the model's size range.")
        End Select
    End Sub
    '---------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Function GetDoorModelDimensionValue(ByVal window As AWindow, ByVal dimension As DoorModels.DoorModelDimensions) As Single
        ' Measures the window in the requested dimension and returns -1 when no usable value
        ' exists; SetDoorModelAnswerFromSizeRanges treats that as "apply nothing". Subunits are
        ' rejected with an exception before any measuring.
        If window.IsSubUnit Then Throw New NotImplementedException("Subunit models have not been implemented.")
        ' The value -1 covers two cases: no mulled element was found, or an element had no
        ' positive size.
        Dim result As Single = -1
        Select Case dimension
            Case DoorModels.DoorModelDimensions.Height : result = window.Height
            Case DoorModels.DoorModelDimensions.Width : result = window.Width
            ' For the mulled dimensions the result is the largest height or width among the
            ' MulledWindowElement subunits, not their sum. For example, mulled widths of 30, 36
            ' and 24 give 36.
            Case DoorModels.DoorModelDimensions.TotalMulledHeight, DoorModels.DoorModelDimensions.TotalMulledWidth
                For Each unit As AWindow In window.SubUnits
                    ' Subunits of any other type do not count toward the measurement.
                    If unit.SubUnitType <> SubUnitTypes.MulledWindowElement Then Continue For
                    Dim measurement As Single
                    If dimension = DoorModels.DoorModelDimensions.TotalMulledHeight Then
                        measurement = unit.Height
                    Else
                        measurement = unit.Width
                    End If
                    ' One element without a positive measurement voids the whole result, even if
                    ' larger values were already seen. For example, widths of 30 then 0 give -1.
                    If measurement <= 0 Then
                        result = -1
                        Exit For
                    End If
                    ' Because the result starts at -1, the first positive measurement always
                    ' replaces it.
                    If measurement > result Then result = measurement
                Next
            Case Else : Throw New NotImplementedException("Unrecognized dimension type for the model's size range.")
        End Select

        Return result
    End Function
    '---------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Function UpdateDoorModelDisplayName(ByVal window As AWindow, ByVal setup As DoorModelUnitSetup) As Boolean
        ' Copies the selected model's display name into the question named by the setup. Returns
        ' True only when a new value was actually written. A missing question name or a missing
        ' question returns False with no change.
        If String.IsNullOrEmpty(setup.ModelDisplayNameQuestionName) Then Return False
        Dim displayName As Question = window.QuestionGroups.FindQuestion(setup.ModelDisplayNameQuestionName)
        If displayName Is Nothing Then Return False
        ' Only string questions are written; any other question type is left alone and reported as
        ' unchanged.
        If displayName.QuestionType = QuestionTypes.StringQuestion Then
            Dim answer As String
            If setup.Model IsNot Nothing Then
                answer = setup.Model.DisplayName
            Else
                ' With no model chosen, the question is set to an empty string.
                answer = String.Empty
            End If
            ' An equal value is left alone together with its AnsweredBy; only a real change is
            ' written, and it is marked as a system default.
            If displayName.CurrentStringValue <> answer Then
                displayName.SetCurrentStringValueAndAnsweredBy(answer, AnsweredBy.SystemDefault)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Filters the questions of one stile-and-rail subunit according to its SubUnitType. Each If
    ''' tests that same property, so only the block for the window's own type runs. The final step
    ''' resets the applied image whenever ApplyImageQuestionVisible is False. That flag is set only
    ''' in the panel-in-container path, so every other type acts on whatever value it already holds.
    ''' </summary>
    Protected Overridable Sub StileRailDoorQuestionFiltering(ByVal SourceWindow As AWindow)
        Dim CurrentQuestion As Question
        Dim CurrentQuestion2 As Question
        Dim Shape As ExtendedShapes
        Dim ADP As AAdvacnedDrawingParametric
        Dim TempADP As AAdvacnedDrawingParametric
        If SourceWindow.SubUnitType = SubUnitTypes.StileRailContainer Then
            'This might already be done on the windowsetup previous stuff, but do it again here to make sure.
            'We don't want the user changing the shape of the stile/rail container after that subsequent subunits have had its shapes set in the parent
            FilterStileRailContainer(SourceWindow)
        End If
        If SourceWindow.SubUnitType = SubUnitTypes.IntermediateStile Then
            'Handle question filtering:
            'Deal with the remaining non horizontal shapes
            HideUnsupportedStileShapes(SourceWindow)
        End If
        ' Stile rails are told apart by SubUnitName, and names other than these two get no
        ' filtering.
        If SourceWindow.SubUnitType = SubUnitTypes.StileRail Then
            'Handle question filtering:
            Select Case SourceWindow.SubUnitName
                Case "Head Rail"
                    FilterHeadRailShapes(SourceWindow)
                Case "Sill Rail"
                    FilterSillRailShapes(SourceWindow)
            End Select
        End If
        ' Intermediate rails first get their shape answers pruned. Both face questions are then
        ' hidden up front, because ShowRailFace can only show them again, never hide them.
        If SourceWindow.SubUnitType = SubUnitTypes.IntermediateRail Then
            FilterIntermediateRailShapes(SourceWindow)
            Dim DefaultFace As Question
            DefaultFace = SourceWindow.QuestionGroups.FindQuestion("Rail Configuration Face")
            If DefaultFace Is Nothing = False Then
                DefaultFace.Visible = False
            End If
            Dim CustomFace As Question
            CustomFace = SourceWindow.QuestionGroups.FindQuestion("Rail Configuration Custom Face")
            If CustomFace Is Nothing = False Then
                CustomFace.Visible = False
            End If
            Dim ConfigType As Question
            ConfigType = SourceWindow.QuestionGroups.FindQuestion("Rail Configuration Type")

            ' The shape from the rail's drawing parametric decides which configuration answers are
            ' offered and whether the face questions come back.
            Shape = GetADPShapeFromWindow(SourceWindow)
            If ConfigType Is Nothing = False Then
                ' All configuration answers are hidden, then Standard is always restored. Bullet
                ' or Diamond Bullet is added back only when the rail has the matching shape.
                ConfigType.HideAllAnswers()
                SharedLibrary.QnAHelpers.SetVisibility(ConfigType, "Standard", True)
                Select Case Shape
                    Case ExtendedShapes.IntermediateRailBullet, ExtendedShapes.IntermediateRailBase, ExtendedShapes.ContinuousRailBullet
                        SharedLibrary.QnAHelpers.SetVisibility(ConfigType, "Bullet", True)
                    Case ExtendedShapes.IntermediateRailDiamondBullet
                        SharedLibrary.QnAHelpers.SetVisibility(ConfigType, "Diamond Bullet", True)
                End Select
            End If
            Dim PanelType As Question
            PanelType = SourceWindow.QuestionGroups.FindQuestion("Rail Configuration Panel Type")
            If PanelType Is Nothing = False Then
                Dim ShowCustomPanelAnswer As Boolean
                ShowCustomPanelAnswer = False
                ' The panel type question stays hidden unless the current configuration answer is
                ' Bullet or Diamond Bullet.
                PanelType.Visible = False
                If ConfigType Is Nothing = False Then
                    Select Case ConfigType.CurrentAnswerBackendName
                        Case "Bullet"
                            PanelType.Visible = True
                            ' The faces are shown again only when the chosen configuration agrees
                            ' with the actual shape. For example, a Bullet answer on a
                            ' diamond-bullet rail shows the panel type but neither face question.
                            Select Case Shape
                                Case ExtendedShapes.IntermediateRailBullet, ExtendedShapes.IntermediateRailBase, ExtendedShapes.ContinuousRailBullet
                                    ShowCustomPanelAnswer = True
                            End Select
                        Case "Diamond Bullet"
                            PanelType.Visible = True
                            Select Case Shape
                                Case ExtendedShapes.IntermediateRailDiamondBullet
                                    ShowCustomPanelAnswer = True
                            End Select
                    End Select
                End If
                If ShowCustomPanelAnswer Then
                    ' DefaultFace or CustomFace may be Nothing here; ShowRailFace checks each one
                    ' before using it.
                    ShowRailFace(DefaultFace, CustomFace)
                End If
            End If

            ' A rail inherited from a continuous rail is marked as continuous, and its
            ' Intermediate Rails questions are locked. Any other intermediate rail parametric just
            ' has the Rail Continuous question hidden.
            ADP = SharedLibrary.GetADP(SourceWindow)
            If IsNothing(ADP) = False AndAlso TypeOf ADP Is SnRIntermediateRailParametric Then
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Rail Continuous")
                If IsNothing(CurrentQuestion) = False Then
                    If CType(ADP, SnRIntermediateRailParametric).IsInheritedFromContinuousRail Then
                        ' The answer is forced to Yes on every pass. The Else path only hides the
                        ' question and leaves its answer as it is.
                        SharedLibrary.QnAHelpers.SetQuestionCurrentAnswer(CurrentQuestion, "Yes")
                        CurrentQuestion.Visible = True
                    Else
                        CurrentQuestion.Visible = False
                    End If
                End If
                If CType(ADP, SnRIntermediateRailParametric).IsInheritedFromContinuousRail Then
                    If SharedLibrary.QnAHelpers.QuestionGroupExists(SourceWindow, "Intermediate Rails") Then
                        ' Every question in the group is locked, and nothing in this method
                        ' unlocks them again.
                        For Each CurrentQuestion2 In SourceWindow.QuestionGroups("Intermediate Rails").Questions
                            CurrentQuestion2.Locked = True
                        Next
                    End If
                End If
            End If
        End If
        If SourceWindow.SubUnitType = SubUnitTypes.ContinuousRail Then


            ' Continuous rails share the intermediate rail shape filter, but none of the face,
            ' configuration or continuity handling above.
            FilterIntermediateRailShapes(SourceWindow)

        End If

        Dim ContinuousRailCount As Question
        Dim CustomContinuousRailCount As Question
        ' A negative Continuous Rail Count shows the custom count for direct entry. Any other
        ' value is copied into the custom count as a system default and the custom count is
        ' hidden; for example, a count of 2 sets the custom count to 2. Both questions must exist,
        ' or nothing changes.
        If SourceWindow.SubUnitType = SubUnitTypes.IntermediateRailContainer Then
            ContinuousRailCount = SourceWindow.QuestionGroups.FindQuestion("Continuous Rail Count")
            CustomContinuousRailCount = SourceWindow.QuestionGroups.FindQuestion("Custom Continuous Rail Count")
            If IsNothing(ContinuousRailCount) = False AndAlso IsNothing(CustomContinuousRailCount) = False Then
                If ContinuousRailCount.CurrentFloatValue < 0 Then
                    CustomContinuousRailCount.Visible = True
                Else
                    CustomContinuousRailCount.SetCurrentFloatValueAndAnsweredBy(ContinuousRailCount.CurrentFloatValue, AnsweredBy.SystemDefault)
                    CustomContinuousRailCount.Visible = False
                End If
            End If
        End If

        Dim PanelConfigurationType As Question
        Dim SubPanelType As Question
        Dim ConfigurationRadiusEntry As Question
        Dim ConfigurationRadius As Question
        Dim ConfigurationRailFace As Question
        Dim ConfigurationCustomRailFace As Question
        Dim CrossBuckSplit As Question
        ' Panel questions for sub panel type, radius, rail faces and crossbuck split all start
        ' hidden. Later, only the special panel types re-show the ones they use.
        If SourceWindow.SubUnitType = SubUnitTypes.Panel Then
            PanelConfigurationType = SourceWindow.QuestionGroups.FindQuestion("Panel Configuration")
            SubPanelType = SourceWindow.QuestionGroups.FindQuestion("Sub Panel Type")
            If SubPanelType Is Nothing = False Then
                SubPanelType.Visible = False
            End If
            ConfigurationRadiusEntry = SourceWindow.QuestionGroups.FindQuestion("Configuration Radius Entry")
            If ConfigurationRadiusEntry Is Nothing = False Then
                ConfigurationRadiusEntry.Visible = False
            End If
            ConfigurationRadius = SourceWindow.QuestionGroups.FindQuestion("Configuration Radius")
            If ConfigurationRadius Is Nothing = False Then
                ConfigurationRadius.Visible = False
            End If
            ConfigurationRailFace = SourceWindow.QuestionGroups.FindQuestion("Configuration Rail Face")
            If ConfigurationRailFace Is Nothing = False Then
                ConfigurationRailFace.Visible = False
            End If
            ConfigurationCustomRailFace = SourceWindow.QuestionGroups.FindQuestion("Configuration Custom Rail Face")
            If ConfigurationCustomRailFace Is Nothing = False Then
                ConfigurationCustomRailFace.Visible = False
            End If

            CrossBuckSplit = SourceWindow.QuestionGroups.FindQuestion("Crossbuck Split")
            If CrossBuckSplit Is Nothing = False Then
                CrossBuckSplit.Visible = False
            End If

            'Set Corner Type visibility
            SharedLibrary.QnAHelpers.SetVisibility(SourceWindow, "Intermediate Stiles and Panels", "Corner Type", False)

            ' A panel outside a stile/rail container gets no configuration. The configuration,
            ' groove and clavos questions are hidden, and their type answers are reset to None.
            If IsNothing(SourceWindow.ParentWindow) OrElse SourceWindow.ParentWindow.SubUnitType <> SubUnitTypes.StileRailContainer Then
                'I would like to set this to none, but if the a right groove is added and the panel is cleared but answered by a rule, it constantly looses that groove when you select a group ID.
                'refer to the initial configuration question filtering.
                'We now have panel answers session save and load functionality, so we no longer have to worry about cleaing answers between grooves, so this now works if you select groove, 
                'add a custom conigurations and vice versa.
                If PanelConfigurationType IsNot Nothing = True Then
                    ' Setting None before hiding the question leaves the hidden question with a
                    ' defined, system-default answer.
                    PanelConfigurationType.SetCurrentAnswerByAnswerNameAndAnsweredBy("None", AnsweredBy.SystemDefault)
                    PanelConfigurationType.Answers.HideAllAnswers()
                    PanelConfigurationType.Visible = False
                End If

                CurrentQuestion = Nothing
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Type")
                If CurrentQuestion Is Nothing = False Then
                    CurrentQuestion.Visible = False
                    ' Only the type questions, groove and clavos, get a None answer; the
                    ' measurement questions are just hidden and keep their values.
                    CurrentQuestion.SetCurrentAnswerByAnswerNameAndAnsweredBy("None", AnsweredBy.SystemDefault)
                End If
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Thickness")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Entered By")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Desired Distance")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Count")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Minimum Distance")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Orientation")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Spacing")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Draw Groove To Offset")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Division Size Offset")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Left Division Size Offset")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Right Division Size Offset")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Clavos Type")
                If CurrentQuestion Is Nothing = False Then
                    CurrentQuestion.Visible = False
                    CurrentQuestion.SetCurrentAnswerByAnswerNameAndAnsweredBy("None", AnsweredBy.SystemDefault)
                End If
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Clavos Size")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
                CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Clavos Offset")
                If CurrentQuestion Is Nothing = False Then CurrentQuestion.Visible = False
            Else
                Dim Result As SpecialConfigurationParametric.StandardSpecialTypes
                ' The special panel type comes from another library class, called by number and
                ' method name with this window as its argument. Types not handled below show none
                ' of the extra questions.
                Result = LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "GetSRSpecialPanelType", New Object() {SourceWindow})
                Dim RecheckVisibility As Boolean = False
                Select Case Result
                    Case SpecialConfigurationParametric.StandardSpecialTypes.DoubleCrossBuck
                        If IsNothing(SubPanelType) = False Then
                            SubPanelType.Visible = True
                            ' Crossbuck Split is shown only when the Sub Panel Type question also
                            ' exists.
                            If IsNothing(CrossBuckSplit) = False Then
                                CrossBuckSplit.Visible = True
                            End If
                        End If
                        RecheckVisibility = True
                    Case SpecialConfigurationParametric.StandardSpecialTypes.Corners
                        If IsNothing(SubPanelType) = False Then
                            SubPanelType.Visible = True
                        End If
                        RecheckVisibility = True
                    Case SpecialConfigurationParametric.StandardSpecialTypes.CornerRadius
                        If IsNothing(SubPanelType) = False Then
                            SubPanelType.Visible = True
                        End If
                        ' Corner-radius panels show Corner Type instead of asking ShowRailFace to
                        ' restore the rail faces.
                        RecheckVisibility = False
                        CurrentQuestion = SourceWindow.QuestionGroups.FindQuestion("Corner Type")
                        If IsNothing(CurrentQuestion) = False Then
                            CurrentQuestion.Visible = True
                        End If
                    Case SpecialConfigurationParametric.StandardSpecialTypes.OnePanelRadius
                        Dim ShowRadiusEntry As Boolean
                        ShowRadiusEntry = True
                        If IsNothing(ConfigurationRadiusEntry) = False Then
                            ConfigurationRadiusEntry.Visible = True

                            ' A non-negative Radius Entry value with a non-Custom answer already
                            ' supplies the radius, so Configuration Radius stays hidden.
                            ' Otherwise, and also when the entry question is missing,
                            ' Configuration Radius is shown.
                            If ConfigurationRadiusEntry.CurrentFloatValue >= 0 AndAlso ConfigurationRadiusEntry.CurrentAnswerBackendName <> "Custom" Then
                                ShowRadiusEntry = False
                            End If
                        End If
                        If ShowRadiusEntry = True And IsNothing(ConfigurationRadius) = False Then
                            ConfigurationRadius.Visible = True
                        End If
                End Select
                ' Only the double cross buck and corner types restore the rail faces; for every
                ' other type they stay hidden from the start of the panel branch.
                If RecheckVisibility Then ShowRailFace(ConfigurationRailFace, ConfigurationCustomRailFace)
                If IsNothing(PanelConfigurationType) = False Then
                    ' In this branch the parent always exists and is a stile/rail container. So
                    ' the parent's parametric shape is used when it is an
                    ' AAdvacnedDrawingParametric, and the panel's own Shape is used otherwise. The
                    ' panel's own ADP is never consulted.
                    Shape = SourceWindow.Shape
                    TempADP = TryCast(SourceWindow.ADP, AAdvacnedDrawingParametric)
                    If IsNothing(SourceWindow.ParentWindow) = False AndAlso SourceWindow.ParentWindow.SubUnitType = SubUnitTypes.StileRailContainer Then
                        TempADP = TryCast(SourceWindow.ParentWindow.ADP, AAdvacnedDrawingParametric)
                    End If
                    If IsNothing(TempADP) = False Then
                        Shape = TempADP.Shape
                    End If
                    ' Standard rectangular and trapezoid shapes keep every configuration answer.
                    ' Any other shape loses Cross Buck, 3 Bottom 2 Top and Clipped Corners. Those
                    ' answers are only hidden here, never shown again.
                    Select Case Shape
                        Case ExtendedShapes.Trapezoid, ExtendedShapes.Rectangle, ExtendedShapes.SnRStandardShape, ExtendedShapes.ShapeStandard
                        Case Else
                            PanelConfigurationType.Answers.SetVisible(False, "Cross Buck")
                            PanelConfigurationType.Answers.SetVisible(False, "3 Bottom 2 Top")
                            PanelConfigurationType.Answers.SetVisible(False, "Clipped Corners")
                    End Select

                End If
                ' A panel that itself contains panel subunits has its Wood Panel Type question
                ' hidden.
                If SourceWindow.SubUnits.GetByType(SubUnitTypes.Panel).Count > 0 Then
                    Dim WoodPanelType As Question = SourceWindow.QuestionGroups.FindQuestion("Wood Panel Type")
                    If IsNothing(WoodPanelType) = False Then WoodPanelType.Visible = False
                End If
                ' Apply Image starts off and is turned on only for a Custom panel configuration;
                ' the end of the method reads this flag again.
                SourceWindow.ApplyImageQuestionVisible = False

                If IsNothing(PanelConfigurationType) = False Then
                    'If Not handled then the Apply Image should be Visible
                    If IsNothing(PanelConfigurationType.CurrentAnswer) = False _
                        AndAlso PanelConfigurationType.CurrentAnswer.BackendName = "Custom" Then
                        SourceWindow.ApplyImageQuestionVisible = True
                    End If
                End If

                ' Groove and clavos filtering runs only for panels inside a stile/rail container,
                ' because the other branch has already hidden those questions.
                FilterGrooveQuestions(SourceWindow)
                FilterClavosQuestions(SourceWindow)
            End If
        End If
        If Not SourceWindow.ApplyImageQuestionVisible Then
            SourceWindow.ResetAppliedImage()
        End If
    End Sub
    ''' <summary>
    ''' Shows the face question and decides whether the custom face is shown too. The custom face
    ''' appears unless the face question has a non-negative value and a current answer other than
    ''' Custom. When the face question is missing, the custom face is shown on its own. Nothing is
    ''' ever hidden here, so callers hide both questions first.
    ''' </summary>
    Private Sub ShowRailFace(ByVal callFace As Question, ByVal customFace As Question)
        Dim showCustomPanelAnswer As Boolean = True
        If IsNothing(callFace) = False Then
            callFace.Visible = True
            If callFace.CurrentFloatValue >= 0 _
                AndAlso IsNothing(callFace.CurrentAnswer) = False _
                AndAlso callFace.CurrentAnswer.BackendName <> "Custom" Then
                showCustomPanelAnswer = False
            End If
        End If
        If showCustomPanelAnswer And IsNothing(customFace) = False Then
            customFace.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Hides the groove questions that do not fit the panel's current groove choices. It never
    ''' shows a question, so it can only narrow what is already visible.
    ''' </summary>
    Private Sub FilterGrooveQuestions(ByVal SourceWindow As AWindow)
        'Handle question filtering
        Dim currentQuestion As Question = Nothing
        Dim grooveEnteredBy As String = String.Empty
        ' isGrooveBlank ends up True when Groove Type has a non-blank answer other than None.
        ' Every hiding rule below that uses it fires when it is False.
        Dim isGrooveBlank As Boolean = False
        ' blankGroove records whether Groove Entered By currently holds a blank answer.
        Dim blankGroove As Boolean = False

        If SourceWindow IsNot Nothing Then
            currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Type")
            If Not currentQuestion Is Nothing AndAlso Not currentQuestion.CurrentAnswer Is Nothing AndAlso Not currentQuestion.CurrentAnswer.IsBlankAnswer Then
                Select Case currentQuestion.CurrentAnswer.BackendName
                    Case "None"
                    Case Else
                        isGrooveBlank = True
                End Select
            End If

            currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Entered By")
            If Not currentQuestion Is Nothing AndAlso Not currentQuestion.CurrentAnswer Is Nothing Then
                blankGroove = currentQuestion.CurrentAnswer.IsBlankAnswer
                grooveEnteredBy = currentQuestion.CurrentAnswer.BackendName
                ' Entered By is hidden when isGrooveBlank is False, but only if it has a current
                ' answer, since this whole block is skipped otherwise.
                If Not isGrooveBlank Then currentQuestion.Visible = False
            End If

            currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Count")
            If Not currentQuestion Is Nothing Then
                ' Count and desired distance are alternatives. Entering by desired distance hides
                ' the count, entering by number hides the distance, and a blank Entered By hides
                ' both. For example, with a groove selected and Entered By set to Number of
                ' Grooves, Groove Count keeps its visibility and Groove Desired Distance is
                ' hidden.
                If grooveEnteredBy = "Desired Distance Between Grooves" OrElse blankGroove Then currentQuestion.Visible = False
                If Not isGrooveBlank Then currentQuestion.Visible = False
            End If

            currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Desired Distance")
            If Not currentQuestion Is Nothing Then
                If grooveEnteredBy = "Number of Grooves" OrElse blankGroove Then currentQuestion.Visible = False
                If Not isGrooveBlank Then currentQuestion.Visible = False
            End If

            'hide them all.
            If Not isGrooveBlank Then
                currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Thickness")
                If Not currentQuestion Is Nothing Then currentQuestion.Visible = False
                currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Orientation")
                If Not currentQuestion Is Nothing Then currentQuestion.Visible = False
                currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Minimum Distance")
                If Not currentQuestion Is Nothing Then currentQuestion.Visible = False
                currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Groove Spacing")
                If Not currentQuestion Is Nothing Then currentQuestion.Visible = False
                currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Draw Groove To Offset")
                If Not currentQuestion Is Nothing Then currentQuestion.Visible = False
                currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Division Size Offset")
                If Not currentQuestion Is Nothing Then currentQuestion.Visible = False
                currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Left Division Size Offset")
                If Not currentQuestion Is Nothing Then currentQuestion.Visible = False
                currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Right Division Size Offset")
                If Not currentQuestion Is Nothing Then currentQuestion.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the clavos version of the groove rule. Unless Clavos Type holds a non-blank answer
    ''' other than None, Clavos Offset and Clavos Size are hidden. As with grooves, nothing is shown
    ''' here.
    ''' </summary>
    Private Sub FilterClavosQuestions(ByVal SourceWindow As AWindow)
        'Handle question filtering
        Dim currentQuestion As Question = Nothing

        If SourceWindow IsNot Nothing Then
            ' isClavoBlank becomes True only when Clavos Type holds a non-blank answer other than
            ' None.
            Dim isClavoBlank As Boolean = False
            currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Clavos Type")
            If Not currentQuestion Is Nothing AndAlso Not currentQuestion.CurrentAnswer Is Nothing AndAlso Not currentQuestion.CurrentAnswer.IsBlankAnswer Then
                Select Case currentQuestion.CurrentAnswer.BackendName
                    Case "None"
                    Case Else
                        isClavoBlank = True
                End Select
            End If

            currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Clavos Offset")
            If Not currentQuestion Is Nothing AndAlso Not isClavoBlank Then currentQuestion.Visible = False

            currentQuestion = SourceWindow.QuestionGroups.FindQuestion("Clavos Size")
            If Not currentQuestion Is Nothing AndAlso Not isClavoBlank Then currentQuestion.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Hides every visible, non-blank shape answer whose shape is not in supportedShapes. Answers
    ''' that are already hidden are skipped, and blank answers always stay. So this can only narrow
    ''' what earlier filtering left visible.
    ''' </summary>
    Private Sub HideUnsupportedRailShapes(ByVal shapeQuestion As Question, ByVal supportedShapes As ExtendedShapes())
        For Each shapeAnswer As Answer In shapeQuestion.Answers
            If shapeAnswer.Visible Then
                If shapeAnswer.IsBlankAnswer Then Continue For
                ' GetADPShapeFromAnswer turns the answer into an ExtendedShapes value so it can be
                ' compared with the supported list.
                Dim shape As ExtendedShapes = GetADPShapeFromAnswer(shapeAnswer)
                If Not supportedShapes.Contains(shape) Then shapeAnswer.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Restricts the head rail shape answers according to the parent window's shape and hides the
    ''' sill rail shape question. Standard parent shapes get a broad list and stay unlocked, while
    ''' the named special shapes get a short list and a locked question. Any parent shape not listed
    ''' falls back to AAdvacnedDrawingParametric.SupportedShapes.
    ''' </summary>
    Private Sub FilterHeadRailShapes(ByVal railSubunit As AWindow)
        Dim headRailShape As Question = railSubunit.QuestionGroups.FindQuestion("Head Rail Shape")
        Dim sillRailShape As Question = railSubunit.QuestionGroups.FindQuestion("Sill Rail Shape")

        Dim backupRailShape As Question = Nothing

        ' The generic Rail Shape question is looked up only when one of the two named questions is
        ' absent. It is used only if the head rail question is the missing one.
        If headRailShape Is Nothing Or sillRailShape Is Nothing Then backupRailShape = railSubunit.QuestionGroups.FindQuestion("Rail Shape")

        ' Without a parent window the shape stays 0 and goes through the Select Case like any
        ' other value.
        Dim parentShape As ExtendedShapes = 0
        If Not railSubunit.ParentWindow Is Nothing Then
            parentShape = railSubunit.ParentWindow.Shape
        End If

        If Not sillRailShape Is Nothing Then sillRailShape.Visible = False

        If headRailShape Is Nothing Then headRailShape = backupRailShape

        If Not headRailShape Is Nothing Then
            Dim supportedShapes As ExtendedShapes()
            Select Case parentShape
                Case ExtendedShapes.Trapezoid, ExtendedShapes.Rectangle, ExtendedShapes.SnRStandardShape, ExtendedShapes.ShapeStandard
                    supportedShapes = New ExtendedShapes() {ExtendedShapes.Trapezoid, ExtendedShapes.IntermediateRailBase, ExtendedShapes.IntermediateRailBullet,
                                                            ExtendedShapes.IntermediateRailScallop, ExtendedShapes.IntermediateRailOverlay, ExtendedShapes.IntermediateRailMitt,
                                                            ExtendedShapes.SnRElipticalRail, ExtendedShapes.IntermediateRailDiamondBullet, ExtendedShapes.ContinuousRailBase,
                                                            ExtendedShapes.ContinuousRailBullet}
                Case ExtendedShapes.PentagonW, ExtendedShapes.PentagonS
                    supportedShapes = New ExtendedShapes() {ExtendedShapes.PentagonW, ExtendedShapes.PentagonS}
                    headRailShape.Locked = True
                Case ExtendedShapes.RoundFrontOval, ExtendedShapes.RoundBackOval
                    supportedShapes = New ExtendedShapes() {ExtendedShapes.IntermediateRailTriangle}
                    headRailShape.Locked = True
                Case ExtendedShapes.RectangleTBF
                    supportedShapes = New ExtendedShapes() {ExtendedShapes.SnRTriangleFan}
                    headRailShape.Locked = True
                Case ExtendedShapes.Dome
                    supportedShapes = New ExtendedShapes() {ExtendedShapes.ThreeBottomTwoTop, ExtendedShapes.SnRTriangleFan, ExtendedShapes.SnRthreebottomandtwotop, _
                                                            ExtendedShapes.SnRthreebottomandtwotop2, ExtendedShapes.SnRcrossbuck,
                                                            ExtendedShapes.SnRcrossbucktwobottomtwotop}
                    headRailShape.Locked = True
                Case ExtendedShapes.BulletS
                    ' Some supported entries are looked up at run time by gallery answer name
                    ' through SnRParametricLibrary, rather than taken from ExtendedShapes
                    ' constants.
                    supportedShapes = New ExtendedShapes() {SnRParametricLibrary.GetAnswerNameID("Gallery", "Panel Shapes", "Bullet", AnswerType.AnswerVisible), ExtendedShapes.SnRTriangleFan, _
                                                            SnRParametricLibrary.GetAnswerNameID("Gallery", "Panel Shapes", "Penta", AnswerType.AnswerVisible),
                                                            SnRParametricLibrary.GetAnswerNameID("Gallery", "Panel Shapes", "Scallop", AnswerType.AnswerVisible),
                                                            ExtendedShapes.ExtendedGallery_RailTriangleShape, SnRParametricLibrary.GetAnswerNameID("Gallery", "Panel Shapes", "Base", AnswerType.AnswerVisible)}
                    headRailShape.Locked = True
                Case ExtendedShapes.SnRGableDamaged, ExtendedShapes.SnRGable, ExtendedShapes.ThreeBottomTwoTop1301, ExtendedShapes.SnRJetSeries51, ExtendedShapes.RoundBackShape
                    supportedShapes = New ExtendedShapes() {SnRParametricLibrary.GetAnswerNameID("Gallery", "Panel Shapes", "Scallop", AnswerType.AnswerVisible),
                                                            ExtendedShapes.ExtendedGallery_RailTriangleShape, SnRParametricLibrary.GetAnswerNameID("Gallery", "Panel Shapes", "Base", AnswerType.AnswerVisible),
                                                            SnRParametricLibrary.GetAnswerNameID("Gallery", "Panel Shapes", "Bullet", AnswerType.AnswerVisible), SnRParametricLibrary.GetAnswerNameID("Gallery", "Panel Shapes", "Overlay NotchDown", AnswerType.AnswerVisible)}
                    headRailShape.Locked = True

                Case Else
                    supportedShapes = AAdvacnedDrawingParametric.SupportedShapes
            End Select

            HideUnsupportedRailShapes(headRailShape, supportedShapes)
            ' CommonLocked is set to FromPK for every parent shape, separately from the Locked
            ' flag that only the special shapes set.
            headRailShape.CommonLocked = CommonLock.FromPK
        End If
    End Sub

    ''' <summary>
    ''' Mirrors FilterHeadRailShapes for the sill rail. It hides the head rail shape question, falls
    ''' back to Rail Shape when the sill question is missing, and prunes the sill answers by parent
    ''' shape.
    ''' </summary>
    Private Sub FilterSillRailShapes(ByVal railSubunit As AWindow)
        'filter sill rail based on window shape. We do this here so that we can take into account answer conditions
        'in the future, if needed. 
        Dim headRailShape As Question = railSubunit.QuestionGroups.FindQuestion("Head Rail Shape")
        Dim sillRailShape As Question = railSubunit.QuestionGroups.FindQuestion("Sill Rail Shape")

        Dim backupRailShape As Question = Nothing

        If headRailShape Is Nothing Or sillRailShape Is Nothing Then backupRailShape = railSubunit.QuestionGroups.FindQuestion("Rail Shape")

        Dim parentShape As ExtendedShapes = 0
        If Not railSubunit.ParentWindow Is Nothing Then
            parentShape = railSubunit.ParentWindow.Shape
        End If

        If Not headRailShape Is Nothing Then headRailShape.Visible = False

        If sillRailShape Is Nothing Then sillRailShape = backupRailShape

        If Not sillRailShape Is Nothing Then
            Dim supportedShapes As ExtendedShapes()
            ' Standard parents keep the base, bullet, scallop, overlay, mitt and elliptical rail
            ' shapes plus their continuous-rail variants. Any other parent shape leaves only
            ' Trapezoid and locks the question.
            Select Case parentShape
                Case ExtendedShapes.Trapezoid, ExtendedShapes.Rectangle, ExtendedShapes.SnRStandardShape, ExtendedShapes.ShapeStandard
                    supportedShapes = New ExtendedShapes() {ExtendedShapes.Trapezoid, ExtendedShapes.IntermediateRailBase, ExtendedShapes.IntermediateRailBullet,
                                                            ExtendedShapes.IntermediateRailScallop, ExtendedShapes.IntermediateRailOverlay, ExtendedShapes.IntermediateRailMitt,
                                                            ExtendedShapes.SnRElipticalRail, ExtendedShapes.ContinuousRailBase, ExtendedShapes.ContinuousRailMitt,
                                                            ExtendedShapes.ContinuousRailScallop, ExtendedShapes.ContinuousRailOverlay, ExtendedShapes.ContinuousRailEliptical}
                Case Else
                    supportedShapes = New ExtendedShapes() {ExtendedShapes.Trapezoid}
                    sillRailShape.Locked = True
            End Select

            HideUnsupportedRailShapes(sillRailShape, supportedShapes)
            sillRailShape.CommonLocked = CommonLock.FromPK
        End If
    End Sub
End Class
