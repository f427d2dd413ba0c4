' Runs the question-filtering pass for one window or door unit, then adjusts the unit's questions
' to match its product type, series and answers. WindowQuestionFiltering first sets derived
' attributes, then calls the base filtering, then decides a ready flag that controls panel-size
' filtering and panel question marking. After that it splits on series: non-Profiles units get
' grille, glass-size, jamb, brickmould, renaming and stop-type work, while Profiles units get a
' shorter glass and grille pass. Discounting_Lock_questions always runs last, and
' EnforcePrecisionOnQuestion rounds the custom jamb width to a 1/16 step.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia

Partial Public Class BrickmouldDimensionCalculator 'VSA/General\Paradigm Logic Code\WindowEntrances_LogicCode
    Inherits GeneratedScript_TransformLogic

#Region " Window Question Filtering "
    ''' <summary>
    ''' Most steps below sit in their own empty Try/Catch, so a missing group or question usually
    ''' skips only that step rather than the whole pass. The order of steps still matters, because
    ''' later steps can overwrite visibility or answer lists set by earlier ones.
    ''' </summary>
    Public Overrides Sub WindowQuestionFiltering(ByVal SourceWindow As AWindow)
        Dim MyParadigmPerformance As ParadigmPerformance

        ' The counter started here is stopped part-way through each series branch, before the
        ' grille and stop-type work. That later work is not timed.
        MyParadigmPerformance = Me.CreateStartPerformanceCounter(SourceWindow, "PK210 - WindowQuestionFiltering", "")
        SetSDICustomClientData(SourceWindow)
        'Set the UnitOperation attribute from the Configuration Operation attribute.
        If Not CSSharedFunctions.IsThisASliderDoor(SourceWindow) Then
            ' The unit operation is set before MyBase.WindowQuestionFiltering, so the base
            ' filtering already has it when it runs. Slider doors skip this step and the operation
            ' and venting steps below.
            SetUnitOperationFromConfigurationOperation(SourceWindow)
        End If
        MyBase.WindowQuestionFiltering(SourceWindow)

        If Not CSSharedFunctions.IsThisASliderDoor(SourceWindow) Then
            'added call to filtering of Confiuration operation for double door
            FilterDoubleDoorOperationAnswers(SourceWindow)
            SetUnitConfigurationOperationVenting(SourceWindow)
            'set CO attributes for singles
            SetUnitConfigurationOperationVenting_ForSingleUnits(SourceWindow)
            ' The mull-post height check applies only to the Sideone product type.
            If SourceWindow.ProductType = ProductTypes.Sideone Then
                ValidateDirectSetsideliteMullPostHeight(SourceWindow)
            End If
        End If
        Dim ReadyToMfg As Object
        Dim bIsDoor As Boolean
        ' ReadyToMfg starts from IsReadyForQuestionFiltering and is then overridden in a fixed
        ' order. A Window unit is forced False, but the Profiles check comes next, so a Window in
        ' the Profiles series ends True. The sliding-sash check comes last, so a sliding sash
        ' stays False even in the Profiles series.
        ReadyToMfg = Me.IsReadyForQuestionFiltering(SourceWindow)
        '-- Check if this window is a door configuration
        bIsDoor = IsDoor(SourceWindow.ProductType)

        If SourceWindow.ProductType = ProductTypes.Window Then
            ReadyToMfg = False
            ' Window units get panel-size filtering here even though ReadyToMfg is cleared,
            ' because the ready branch below will not run for them outside the Profiles series.
            CallPanelSizeFiletringLogic(SourceWindow, bIsDoor)
        End If

        If SourceWindow.SeriesID = SeriesList.Profiles Then
            ReadyToMfg = True
        End If
        If SourceWindow.ProductType = ProductTypes.Sliding_System_Sash Then
            ReadyToMfg = False
            ' All the locks share one Try, so the first missing parts question stops every lock
            ' after it. Manufacturer users keep search, reason, quantity and colour finish
            ' editable. Everyone else also gets those locked, along with the whole colour finish
            ' group.
            Try
                'lock fields
                SourceWindow.QuestionGroups.Item(qgPARTS).Questions.Item("Part Number").Locked = True
                SourceWindow.QuestionGroups.Item(qgPARTS).Questions.Item("Part Length").Locked = True
                SourceWindow.QuestionGroups.Item(qgPARTS).Questions.Item("Part Category").Locked = True
                If Not Me.UserObject Is Nothing AndAlso Not Me.UserObject.Manufacturer Then
                    SourceWindow.QuestionGroups.Item(qgPARTS).Questions.Item("Search Part").Locked = True
                    SourceWindow.QuestionGroups.Item(qgPARTS).Questions.Item("Part Reason").Locked = True
                    SourceWindow.QuestionGroups.Item(qgPARTS).Questions.Item("Part Quantity").Locked = True
                    LockQuestionGroup(SourceWindow, qgCOLORFINISH)
                End If
            Catch ex As Exception
                'ignore, could happen if not enough parts
            End Try
        End If

        ' ReadyToMfg is an Object, so CBool converts whatever IsReadyForQuestionFiltering
        ' returned.
        If CBool(ReadyToMfg) Then
            'everything else don't need a question group, so we need to make this distinction
            Dim bByPassPerformanceFiltering As Boolean
            bByPassPerformanceFiltering = True
            If Not SourceWindow.QuestionGroups(qgDOORPANEL) Is Nothing Then
                If isAllQuestionGroupNotAnswered(SourceWindow, qgDOORPANEL) Then
                    bByPassPerformanceFiltering = False
                ElseIf isAllQuestionGroupAnswered(SourceWindow, qgDOORPANEL) Then
                    bByPassPerformanceFiltering = False
                End If
                If (Not bByPassPerformanceFiltering) And (Not Me.bByPassPerformanceFiltering) Then
                    bByPassPerformanceFiltering = True
                End If

            End If
            If Not SourceWindow.QuestionGroups(qgSIDELITEPANEL) Is Nothing Then
                If isAllQuestionGroupNotAnswered(SourceWindow, qgSIDELITEPANEL) Then
                    bByPassPerformanceFiltering = False
                ElseIf isAllQuestionGroupAnswered(SourceWindow, qgSIDELITEPANEL) Then
                    bByPassPerformanceFiltering = False
                End If
                If (Not bByPassPerformanceFiltering) And (Not Me.bByPassPerformanceFiltering) Then
                    bByPassPerformanceFiltering = True
                End If
            End If

            CallPanelSizeFiletringLogic(SourceWindow, bIsDoor)
            ' Economy doors are given the glass code answer "NO GLASS". The Try absorbs a missing
            ' door panel group or glass code question.
            If isEconomyDoor(SourceWindow) Then
                Try
                    SourceWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASS_CODE).CurrentStringValue = "NO GLASS"
                Catch ex As Exception
                    'fail silently
                End Try
            End If

            If Not IsNothing(SourceWindow.QuestionGroups(qgDOORPANEL)) Then
                ' Every visible door panel question is marked QuestionWasUnansweredButChanged, and
                ' hidden ones are reset to 0. The sidelite panel loop below does the same for that
                ' group.
                For Each q As Question In SourceWindow.QuestionGroups(qgDOORPANEL).Questions
                    If q.Visible Then
                        q.CommonLogicValue = CommonLogicValues.QuestionWasUnansweredButChanged
                    Else
                        q.CommonLogicValue = 0
                    End If
                Next
            End If

            ' sidelite panel
            If Not IsNothing(SourceWindow.QuestionGroups(qgSIDELITEPANEL)) Then
                For Each q As Question In SourceWindow.QuestionGroups(qgSIDELITEPANEL).Questions
                    If q.Visible Then
                        q.CommonLogicValue = CommonLogicValues.QuestionWasUnansweredButChanged
                    Else
                        q.CommonLogicValue = 0
                    End If
                Next
            End If
        End If

        ' Transom units get their own panel-size filtering, followed by capping and then colour
        ' correspondence.
        If IsTransom(SourceWindow) Then
            CallTransomPanelSizeFilteringLogic(SourceWindow)
            SetTransomCapping(SourceWindow)
            SetTransomColorCorrespondance(SourceWindow)
        End If

        ' Everything from here to the matching Else applies only outside the Profiles series. The
        ' Else branch handles Profiles units.
        If SourceWindow.SeriesID <> SeriesList.Profiles Then
            ManageJambDepth(SourceWindow)

            'RFA 14477
            ManageTransomMultipurposeMoulding(SourceWindow)
            '-- Validate Show Additional Option Question
            ValidateShowAdditionalOptionsQuestion(SourceWindow)

            SetWindowStopType(SourceWindow)

            If Not MyParadigmPerformance Is Nothing Then MyParadigmPerformance.Stop()

            ' For the three Entranceways series, grille questions are hidden unless
            ' CommodityGlassCheck passes. The Sideone and other-product cases below then decide
            ' which grille app is actually applied.
            If (SourceWindow.SeriesName = "Gold Entranceways" Or SourceWindow.SeriesName = "Platinum Entranceways" Or SourceWindow.SeriesName = "Bronze Entranceways") And Not CommodityGlassCheck(SourceWindow) Then

                SourceWindow.GrilleQuestionGroup.GrilleTypeQuestion.Visible = False
                SourceWindow.GrilleQuestionGroup.GrillePatternQuestion.Visible = False


                If SourceWindow.ProductType = ProductTypes.Sideone Then
                    'handles mullpost side lite case 
                    If SourceWindow.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
                        If SourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS) IsNot Nothing Then
                            ' Only the listed direct-set sidelite answers take part. Any other
                            ' answer leaves the grille questions hidden.
                            Select Case SourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).CurrentAnswerBackendName
                                Case "PVC Direct Set", "Full Lite", "1/2 Lite", "53", "64", "3/4 Lite", "Other"
                                    ' With custom glass, the first grille app whose GAI is 0 is
                                    ' applied, unless the current app already has GAI 0. Without
                                    ' custom glass, the two grille questions are shown again.
                                    If IsSideliteWithCustomGlass(SourceWindow) Then
                                        ' bypass grille logic
                                        If SourceWindow.Grilleapp IsNot Nothing AndAlso SourceWindow.GrilleEngine IsNot Nothing Then
                                            If SourceWindow.Grilleapp.GAI <> 0 Then 'something other than no pattern
                                                For Each app As AGrilleApp In SourceWindow.AllGrilleApps
                                                    If (app.GAI = 0) Then ' no pattern
                                                        SourceWindow.GrilleEngine.ApplyGrilleAppToWindow(SourceWindow, app)
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Else 'this case not selected, effectively re-reading the bypass
                                        SourceWindow.GrilleQuestionGroup.GrillePatternQuestion.Visible = True
                                        SourceWindow.GrilleQuestionGroup.GrilleTypeQuestion.Visible = True

                                    End If
                            End Select
                        End If
                    End If


                Else
                    If SourceWindow.Grilleapp IsNot Nothing AndAlso SourceWindow.GrilleEngine IsNot Nothing Then
                        ' Non-sidelite units in these series switch to the first grille app with
                        ' GAI 10. Nothing happens if the window has no current grille app or no
                        ' grille engine.
                        If SourceWindow.Grilleapp.GAI <> 10 Then 'if the grid app is not set to hide 
                            For Each app As AGrilleApp In SourceWindow.AllGrilleApps
                                If (app.GAI = 10) Then
                                    SourceWindow.GrilleEngine.ApplyGrilleAppToWindow(SourceWindow, app)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If


            Else

                ' Grille questions are shown by default for other series. They are hidden again
                ' when the Glass Type answer's backend name contains BLINDS, matched in upper
                ' case.
                SourceWindow.GrilleQuestionGroup.GrilleTypeQuestion.Visible = True
                SourceWindow.GrilleQuestionGroup.GrillePatternQuestion.Visible = True

                If SourceWindow.QuestionGroups(qgGLASS) IsNot Nothing _
                    AndAlso SourceWindow.QuestionGroups(qgGLASS).Questions("Glass Type") IsNot Nothing _
                    AndAlso SourceWindow.QuestionGroups(qgGLASS).Questions("Glass Type").CurrentAnswer IsNot Nothing _
                    AndAlso SourceWindow.QuestionGroups(qgGLASS).Questions("Glass Type").CurrentAnswerBackendName.ToUpper().Contains("BLINDS") Then
                    SourceWindow.GrilleQuestionGroup.GrilleTypeQuestion.Visible = False
                    SourceWindow.GrilleQuestionGroup.GrillePatternQuestion.Visible = False
                End If
            End If
            '++ Filtering the configuration Operation according to the Operation type
            '++  this is for BAY and BOW UNITS
            FilterSidelitesConfigurationOperationVenting(SourceWindow.ParentWindowSet, SourceWindow)

            '-- End of Filtering the configuration Operation according to the Operation type

            Try
                If SourceWindow Is Nothing Then
                    ' don't do anything
                Else
                    ' When the door panel's Standard Glazing Type is exactly "Esta", the
                    ' glass-size answers are cut down to just "22 x 36".
                    Dim qg1 As QuestionGroup = SourceWindow.QuestionGroups(qgDOORPANEL)
                    If (qg1 IsNot Nothing) AndAlso qg1.Questions("Standard Glazing Type") IsNot Nothing _
                        AndAlso qg1.Questions("Standard Glazing Type") IsNot Nothing _
                        AndAlso qg1.Questions("Standard Glazing Type").CurrentAnswerBackendName = "Esta" Then
                        If qg1.Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                            qg1.Questions(qDOORPANELGLASSSIZE).HideAllAnswers()
                            qg1.Questions(qDOORPANELGLASSSIZE).Answers.SetVisible(True, "22 x 36")
                        End If
                    End If
                End If ' SourceWindow Is Nothing
            Catch ex As Exception
                ' don't do anything
            End Try

            Try
                If SourceWindow Is Nothing Then
                    ' don't do anything
                Else
                    ' This block runs after the Esta block and also starts with HideAllAnswers. On
                    ' a unit that matches both, the glass-size list ends up as this block's list.
                    Dim qg1 As QuestionGroup = SourceWindow.QuestionGroups(qgDOORPANEL)
                    If (qg1 IsNot Nothing) AndAlso qg1.Questions("Standard Glazing Method") IsNot Nothing _
                        AndAlso qg1.Questions("Standard Glazing Method") IsNot Nothing _
                        AndAlso qg1.Questions("Standard Glazing Method").CurrentAnswerBackendName.ToUpper.Contains("BLINDS") Then
                        If qg1.Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                            qg1.Questions(qDOORPANELGLASSSIZE).HideAllAnswers()
                            ' "20 x 64" is offered only to non-economy doors that are in neither
                            ' the ON nor the QC commodity stock program. "22 x 36" and
                            ' "Unanswered" are always offered.
                            If Not isEconomyDoor(SourceWindow) AndAlso (Not CSSharedFunctions.isCommodityStockProgram(SourceWindow, "ON") And Not CSSharedFunctions.isCommodityStockProgram(SourceWindow, "QC")) Then

                                qg1.Questions(qDOORPANELGLASSSIZE).Answers.SetVisible(True, "20 x 64")
                            End If

                            qg1.Questions(qDOORPANELGLASSSIZE).Answers.SetVisible(True, "22 x 36")
                            qg1.Questions(qDOORPANELGLASSSIZE).Answers.SetVisible(True, "Unanswered")
                        End If
                        If qg1.Questions("Glass Moulding") IsNot Nothing Then

                            ' With blinds, the flat resin moulding answer is hidden and the
                            ' woodgrain finish resin moulding answer is shown.
                            qg1.Questions("Glass Moulding").Answers.SetVisible(False, "Flat Resin Glass Moulding")
                            qg1.Questions("Glass Moulding").Answers.SetVisible(True, "Woodgrain Finish Resin Glass Moulding")
                        End If
                    End If
                End If ' SourceWindow Is Nothing
            Catch ex As Exception
                ' don't do anything
            End Try

            If Not CSSharedFunctions.IsThisASliderDoor(SourceWindow) Then
                RemoveThickJambWeldedPVC(SourceWindow)
            End If

            'Filling the Real Sized of the glass using the database and according to select glass Size
            If Not CSSharedFunctions.IsThisASliderDoor(SourceWindow) Then
                SetupRealGlassSize(SourceWindow)
            End If


            Try  '20178
                ' The jamb precision check and both brickmould calls share one Try, so an
                ' exception in the precision check also skips the brickmould dimensions. The
                ' brickmould calls work on ParentCommon, not on the unit itself.
                ValidateCustomExtensionDepth(SourceWindow)

                ' Find min required brickmould legs for TTT and cut lines
                SetBrickmouldDimensionTTT(SourceWindow.ParentCommon)
                SetBrickmouldDimensionCut(SourceWindow.ParentCommon)
            Catch ex As Exception
            End Try

            'renaming DoorPanel group to Toplite, per RFA 16146
            Try
                ' For Window units, the door panel group and its questions are relabelled, with
                ' the French group name handled separately from the English one. Question display
                ' names have "Door" replaced by "Toplite".
                If SourceWindow.ProductType = ProductTypes.Window Then
                    SourceWindow.QuestionGroups(qgDOORPANEL).Name = SourceWindow.QuestionGroups(qgDOORPANEL).Name.Replace(qgDOORPANEL, "Toplite")
                    SourceWindow.QuestionGroups(qgDOORPANEL).Name = SourceWindow.QuestionGroups(qgDOORPANEL).Name.Replace("Panneau de porte", "Imposte")
                    For Each q As Question In SourceWindow.QuestionGroups(qgDOORPANEL).Questions
                        q.DisplayName = q.DisplayName.Replace("Door", "Toplite")
                    Next
                End If
            Catch ex As Exception

            End Try
            'populate answers for Estar specific logic questions
            If SourceWindow.ProductType.ToString.ToUpper.Contains("SLIDING") Then
                ' Any product type whose name contains SLIDING, in upper case, gets this
                ' population step.
                PopulateEstarSlider2(SourceWindow)

            End If

            'Mark all visible, unlocked questions which have not been answered as 'resolving'.
            'This implements RFA 4663.
            Try
                ' Stop types are set for every group except DISCOUNTING and BOM COSTING, compared
                ' in upper case. Only Float and String questions are touched; other question types
                ' keep their current stop type.
                For Each qg As QuestionGroup In SourceWindow.QuestionGroups
                    If qg.BackendName.ToUpper() <> "DISCOUNTING" And qg.BackendName.ToUpper() <> "BOM COSTING" Then
                        For Each q As Question In qg.Questions
                            If q.QuestionType = QuestionTypes.Float Then
                                If q.Visible = True And q.Locked = False Then
                                    ' A visible, unlocked float at 0 or below is Resolving, and a
                                    ' positive one is Recommended. For example, a width of 0 needs
                                    ' resolving, while 36.5 is Recommended.
                                    If q.CurrentFloatValue <= 0 Then
                                        q.StopType = StopTypeEnum.Resolving
                                    Else
                                        q.StopType = StopTypeEnum.Recommended
                                    End If
                                Else
                                    q.StopType = StopTypeEnum.Recommended
                                End If
                            ElseIf q.QuestionType = QuestionTypes.String Then
                                If q.Visible = True And q.Locked = False Then
                                    'Default all unanswered visible string questions, to 'Resolving'
                                    'BUT /DON'T/ resolve 'Unit Tag' question
                                    If (qg.BackendName = qgUNITTYPE And q.BackendName = "UnitTag") Then
                                        q.StopType = StopTypeEnum.Recommended
                                    ElseIf q.CurrentStringValue = "" Then
                                        q.StopType = StopTypeEnum.Resolving
                                    Else
                                        q.StopType = StopTypeEnum.Recommended
                                    End If
                                Else
                                    ' Hidden or locked string questions are always Recommended,
                                    ' whatever their value.
                                    q.StopType = StopTypeEnum.Recommended
                                End If

                            End If
                        Next
                    End If
                Next
            Catch ex As Exception

            End Try
        Else


            ' The Profiles branch sets the window stop type and stops the counter before doing any
            ' of its glass and grille work.
            SetWindowStopType(SourceWindow)
            If Not MyParadigmPerformance Is Nothing Then MyParadigmPerformance.Stop()
            Try
                'renaming DoorPanel group to Glass
                If SourceWindow.ProductType = ProductTypes.EstarNoMat Then
                    ' For EstarNoMat units, the door panel group and its question labels are
                    ' renamed toward the glass group name instead of Toplite.
                    SourceWindow.QuestionGroups(qgDOORPANEL).Name = SourceWindow.QuestionGroups(qgDOORPANEL).Name.Replace(qgDOORPANEL, qgGLASS)
                    SourceWindow.QuestionGroups(qgDOORPANEL).Name = SourceWindow.QuestionGroups(qgDOORPANEL).Name.Replace("Panneau de porte", "Verre")
                    For Each q As Question In SourceWindow.QuestionGroups(qgDOORPANEL).Questions
                        q.DisplayName = q.DisplayName.Replace("Door", qgGLASS)
                    Next
                End If
            Catch ex As Exception

            End Try
            ' bIsDelta records whether the Standard Glazing Type contains DELTA. It is used
            ' further down to keep a Standard glass family from enabling grilles.
            Dim bIsDelta As Boolean = False
            Try
                If SourceWindow Is Nothing Then
                    ' don't do anything
                Else
                    Dim qg1 As QuestionGroup = SourceWindow.QuestionGroups(qgDOORPANEL)
                    If (qg1 IsNot Nothing) AndAlso qg1.Questions("Standard Glazing Method") IsNot Nothing _
                        AndAlso qg1.Questions("Standard Glazing Method") IsNot Nothing Then
                        ' Unlike the non-Profiles branch, "20 x 64" is offered here with blinds
                        ' regardless of economy or commodity-stock status.
                        If qg1.Questions("Standard Glazing Method").CurrentAnswerBackendName.ToUpper.Contains("BLINDS") Then
                            If qg1.Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                                qg1.Questions(qDOORPANELGLASSSIZE).HideAllAnswers()
                                qg1.Questions(qDOORPANELGLASSSIZE).Answers.SetVisible(True, "20 x 64")
                                qg1.Questions(qDOORPANELGLASSSIZE).Answers.SetVisible(True, "22 x 36")
                                qg1.Questions(qDOORPANELGLASSSIZE).Answers.SetVisible(True, "Unanswered")
                            End If
                            If qg1.Questions("Glass Moulding") IsNot Nothing Then
                                qg1.Questions("Glass Moulding").Answers.SetVisible(False, "Flat Resin Glass Moulding")
                                qg1.Questions("Glass Moulding").Answers.SetVisible(True, "Woodgrain Finish Resin Glass Moulding")
                            End If
                        End If
                        If qg1.Questions("Standard Glazing Type") IsNot Nothing AndAlso _
                            qg1.Questions("Standard Glazing Type").CurrentAnswer IsNot Nothing AndAlso _
                            qg1.Questions("Standard Glazing Type").CurrentAnswerBackendName.ToUpper.Contains("DELTA") Then
                            bIsDelta = True
                        End If
                    End If
                End If
            Catch ex As Exception
                ' don't do anything
            End Try

            Try
                ' Grilles stay enabled only when the glass family contains STANDARD and the
                ' glazing type is not Delta. Any failed lookup leaves the flag False, so the
                ' grilles are removed and hidden.
                Dim bIsGlassSTandardsSeries As Boolean = False
                If SourceWindow Is Nothing Then
                    ' don't do anything
                Else
                    Dim qg1 As QuestionGroup = SourceWindow.QuestionGroups(qgDOORPANEL)
                    If (qg1 IsNot Nothing) AndAlso qg1.Questions(qDOORPANELGLASSFAMILY) IsNot Nothing _
                           AndAlso qg1.Questions(qDOORPANELGLASSFAMILY).CurrentAnswer IsNot Nothing Then
                        If qg1.Questions(qDOORPANELGLASSFAMILY).CurrentAnswerBackendName.ToUpper.Contains("STANDARD") Then
                            bIsGlassSTandardsSeries = True
                            If bIsDelta Then
                                bIsGlassSTandardsSeries = False
                            End If
                        End If

                    End If
                End If
                If Not bIsGlassSTandardsSeries Then
                    ' REMOVE THE GRILLES FROM UNIT
                    If SourceWindow.Grilleapp IsNot Nothing AndAlso SourceWindow.GrilleEngine IsNot Nothing AndAlso SourceWindow.Grilleapp.GAI <> 10 Then
                        For Each app As AGrilleApp In SourceWindow.AllGrilleApps
                            If app.GAI = 10 Then
                                SourceWindow.GrilleEngine.ApplyGrilleAppToWindow(SourceWindow, app)
                                Exit For
                            End If
                        Next
                    End If

                End If

                ' Both grille questions follow the same flag, so they are shown or hidden
                ' together.
                SourceWindow.GrilleQuestionGroup.GrilleTypeQuestion.Visible = bIsGlassSTandardsSeries
                SourceWindow.GrilleQuestionGroup.GrillePatternQuestion.Visible = bIsGlassSTandardsSeries
                ' The real glass size is filled inside the same Try, so an exception in the grille
                ' work above skips it.
                SetupRealGlassSize(SourceWindow)
            Catch ex As Exception
                ' no need
            End Try

        End If
        Try
            ' The discount locks run for every series and product type. Their Try also catches the
            ' failure when one of the discount questions is missing.
            Discounting_Lock_questions(SourceWindow)
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Exits quietly when the window or its discounting group is absent. Otherwise it locks six
    ''' discount questions fetched through CSSharedFunctions.GetQuestion. A missing question raises
    ''' on its Locked assignment and leaves the later locks unset, which is why the caller wraps
    ''' this call.
    ''' </summary>
    Private Sub Discounting_Lock_questions(ByVal ow As Window)
        If ow Is Nothing OrElse ow.QuestionGroups.Item(qgDISCOUNTING) Is Nothing Then
            Exit Sub
        End If
        Dim qdgeneraldiscount As Question = CSSharedFunctions.GetQuestion(ow, qgDISCOUNTING, qDISCOUNTING_GENERAL_DISCOUNT)
        Dim qdPickupDiscount As Question = CSSharedFunctions.GetQuestion(ow, qgDISCOUNTING, qDISCOUNTING_RONA_ADD_DISCOUNT)
        Dim qpromotionaldiscount As Question = CSSharedFunctions.GetQuestion(ow, qgDISCOUNTING, qDISCOUNTING_PROMOTIONAL_DISCOUNT_PRCT)
        Dim qpromotionaldiscountammount As Question = CSSharedFunctions.GetQuestion(ow, qgDISCOUNTING, qDISCOUNTING_PROMOTIONAL_DISCOUNT_AMOUNT)
        Dim qPickupDiscount As Question = CSSharedFunctions.GetQuestion(ow, qgDISCOUNTING, qDISCOUNTING_PICKUP_DISCOUNT)
        Dim qvolumeRebate As Question = CSSharedFunctions.GetQuestion(ow, qgDISCOUNTING, qDISCOUNTING_VOLUME_REBATE)
        qdgeneraldiscount.Locked = True
        qdPickupDiscount.Locked = True
        qpromotionaldiscount.Locked = True
        qpromotionaldiscountammount.Locked = True
        qPickupDiscount.Locked = True
        qvolumeRebate.Locked = True
    End Sub
    ''' <summary>
    ''' The width is only rounded when the custom jamb question is visible and positive, so zero,
    ''' negative or hidden values are left as they are. MinValue and MaxValue are passed as -1,
    ''' which turns clamping off.
    ''' </summary>
    Private Sub ValidateCustomExtensionDepth(ByVal ow As Window)
        Dim qCustomJamb As Question = CSSharedFunctions.GetQuestion(ow, qgFRAME, qFRAME__CUSTOM_JAMB_OVERALL_WIDTH)
        If qCustomJamb IsNot Nothing AndAlso qCustomJamb.Visible AndAlso qCustomJamb.CurrentFloatValue > 0 Then
            EnforcePrecisionOnQuestion(qCustomJamb, 0.0625F, -1, -1)
        End If
    End Sub
    ''' <summary>
    ''' Rounds the question's float value to the nearest multiple of precision, then clamps it to
    ''' MinValue and MaxValue. A bound of zero or less means that side is not checked. Any exception
    ''' is swallowed, leaving the question unchanged.
    ''' </summary>
    Public Sub EnforcePrecisionOnQuestion(ByRef aQuestion As Question, ByVal precision As Single, Optional ByVal MinValue As Single = -1, Optional ByVal MaxValue As Single = -1)
        Try
            If aQuestion IsNot Nothing Then
                Dim value As Single = aQuestion.CurrentFloatValue
                ' Mod gives the distance above the lower multiple of precision. With a precision
                ' of 0.0625, a value of 10.1 gives a remainder of 0.0375, which is not below
                ' 0.03125, so the value rounds up to 10.125. A value of 10.02 gives 0.02 and
                ' rounds down to 10.0.
                Dim Reste As Single = value Mod precision
                If Reste <> 0 Then
                    If Reste < precision / 2 Then
                        value = value - Reste
                    Else
                        value = value + (precision - Reste)
                    End If
                End If
                ' Clamping happens after rounding, so a bound that is not itself a multiple of
                ' precision is stored exactly as given.
                If MinValue > 0 AndAlso value < MinValue Then
                    value = MinValue
                End If
                If MaxValue > 0 AndAlso value > MaxValue Then
                    value = MaxValue
                End If
                aQuestion.CurrentFloatValue = value
            End If

        Catch ex As Exception
            'just ignore
        End Try

    End Sub
    ''' <summary>
    ''' Applies the first grille app on the window whose GAI is 10, unless the current app already
    ''' has GAI 10. Nothing happens if the window has no grille app or no grille engine. Only the
    ''' first match is used.
    ''' </summary>
    Private Sub RemoveGrillesFromUnit(ByVal ow As Window)
        If ow.Grilleapp IsNot Nothing AndAlso ow.GrilleEngine IsNot Nothing AndAlso ow.Grilleapp.GAI <> 10 Then
            For Each app As AGrilleApp In ow.AllGrilleApps
                If app.GAI = 10 Then
                    ow.GrilleEngine.ApplyGrilleAppToWindow(ow, app)
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

End Class
