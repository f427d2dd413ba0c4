' Keeps a window's questions and dimensions in step with the ADP drawing object, in both
' directions. The "UI --> Window" routines push ADP state into the window: UWQuestions picks
' answers for the shape question and the intermediate rail or stile count questions, hands groove
' questions to UWGrooveQuestions and recurses into every adorner, while UWOther copies the start
' coordinates. The "Window --> UI" routines go the other way: GenerateFromWindow runs
' GFWQuestions, GFWDimensions, GFWOther and GFWOffsets in that order and ORs their results, so the
' caller learns whether any ADP property changed. Nearly every write is preceded by a change check
' and a verbose trace line. Question edits made by UWQuestions are also added to the QA script
' history, but only when the history configuration flag is on.
Imports WeltaRia.VSALibHelper
Imports WeltaRia.LibraryBase
Imports WeltaRia.PKLibrary.Interfaces
Imports ZALDETIA.LinearMembers

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits VSAPKLibrary

#Region "UI --> Window"

    ''' <summary>
    ''' Any changes we do in the UI are applied in the ADP associated with it, next step is to update the Question
    ''' associated to the ADP in the UI, in some cases we need to trigger restructure or loading of more questions
    ''' also certain dimensions might affect other dimensions. E.g. shape changes, count changes,
    ''' </summary>
    Protected Overridable Sub UWQuestions(ByVal ADP As AAdvacnedDrawingParametric,
                                          ByVal window As AWindow)

        ' With no question groups there is nothing to look up, and returning here also skips the
        ' groove update and the recursion into adorners for this ADP.
        If window.QuestionGroups Is Nothing Then Return

        Dim trackHistory As Boolean
        ' Handed to FindQuestion together with the shape question name; its BackendName is later
        ' written to the history entries for the shape question.
        Dim questionGroup As QuestionGroup = Nothing
        Dim shapeQuestion As Question = Nothing

        ' Read once per call, so every history write in this call uses the same setting; each
        ' recursive call on an adorner reads it again.
        trackHistory = ParadigmPlusAppConfigTyped.CanViewQAScriptHistory

        ' Each shape sub unit type selects one shape question. The SnRConfiguration case updates
        ' the count questions directly and leaves shapeQuestion as Nothing, so the shape block at
        ' the end of the method does nothing for that case.
        Select Case window.SubUnitType
            Case SubUnitTypes.StileShape
                shapeQuestion = window.QuestionGroups.FindQuestion("Stile Shape", questionGroup)
            Case SubUnitTypes.RailShape
                shapeQuestion = window.QuestionGroups.FindQuestion("Rail Shape", questionGroup)
            Case SubUnitTypes.HeadRailShape
                ' Head rail shapes are told apart by sub unit name. Any other name leaves
                ' shapeQuestion as Nothing, which sends it to the "Rail Shape" fallback below.
                Select Case window.SubUnitName
                    Case "Head Rail"
                        shapeQuestion = window.QuestionGroups.FindQuestion("Head Rail Shape", questionGroup)
                    Case "Sill Rail"
                        shapeQuestion = window.QuestionGroups.FindQuestion("Sill Rail Shape", questionGroup)
                End Select

                ' Also catches the case where the head or sill rail question exists under the
                ' generic rail name instead of its own.
                If shapeQuestion Is Nothing Then
                    'we are set to loose of the question for the head rail shape, we know for sure that we can lose the shape question for a Rail and Stile Shape
                    shapeQuestion = window.QuestionGroups.FindQuestion("Rail Shape", questionGroup)
                End If

            Case SubUnitTypes.SnRConfiguration
                Dim snrConfigurationADP As SnRConfigurationPanelParametric

                ' Any other ADP type under this sub unit type gets no count update at all.
                If TypeOf ADP Is SnRConfigurationPanelParametric Then
                    snrConfigurationADP = CType(ADP, SnRConfigurationPanelParametric)
                    Dim intermidiateRailOrStileQuestionName As String = Nothing
                    Dim intermediateCustomQuestionName As String = Nothing

                    ' Only the intermediate rail and intermediate stile types set the question
                    ' names. Any other configuration type leaves both names as Nothing, and the
                    ' check below skips the whole update.
                    Select Case snrConfigurationADP.SnRConfigurationType
                        Case SnRConfigurationPanelParametric.SnRConfigurationTypes.SnR_IntermediateRail
                            intermidiateRailOrStileQuestionName = "Number of Intermediate Rails"
                            intermediateCustomQuestionName = "Custom Number of Intermediate Rails"
                        Case SnRConfigurationPanelParametric.SnRConfigurationTypes.SnR_IntermediateStile
                            intermidiateRailOrStileQuestionName = "Number of Intermediate Stiles"
                            intermediateCustomQuestionName = "Custom Number of Intermediate Stiles"
                    End Select

                    If Not intermidiateRailOrStileQuestionName Is Nothing Then
                        Dim intermediateRailOrStileProdQuestion As Question = Nothing
                        Dim questionGroupNA As QuestionGroup = Nothing
                        Dim answer As Answer = Nothing

                        ' questionGroupNA only feeds the history entry for this question and is
                        ' kept apart from the shape question's group.
                        intermediateRailOrStileProdQuestion = window.QuestionGroups.FindQuestion(intermidiateRailOrStileQuestionName, questionGroupNA)

                        ' The answer is looked up by the item count turned into text. For example,
                        ' 3 intermediate items selects the answer named "3". When no answer has
                        ' that name, the Custom path below handles the count.
                        If Not intermediateRailOrStileProdQuestion Is Nothing Then
                            'In this Window type we can't have all constants 
                            answer = intermediateRailOrStileProdQuestion.Answers(snrConfigurationADP.IntermediateItems.Length.ToString)

                            ' The answer is set only when it differs from the current one. This
                            ' avoids rewriting the answered-by marker and adding duplicate history
                            ' entries on every sync.
                            If Not answer Is Nothing Then
                                If answer IsNot intermediateRailOrStileProdQuestion.CurrentAnswer Then
                                    intermediateRailOrStileProdQuestion.SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.ParadigmPlusBuildFrame)

                                    If trackHistory Then
                                        SharedLibrary.AddQAScriptHistory(Nothing, questionGroupNA.BackendName, intermediateRailOrStileProdQuestion.BackendName, _
                                                           answer.BackendName, SharedLibrary.QAHistoryActions.Edited, String.Empty, window)
                                    End If
                                End If
                            Else
                                'look for the custom answer where we handle any value greater than 4

                                'First reset the intermediate rail or stile question
                                answer = intermediateRailOrStileProdQuestion.Answers("Custom")

                                ' This is the path for a count with no answer of its own. For
                                ' example, 6 intermediate items has no "6" answer, so "Custom" is
                                ' selected here and 6 is written into the custom number question
                                ' below.
                                If Not answer Is Nothing Then
                                    If answer IsNot intermediateRailOrStileProdQuestion.CurrentAnswer Then
                                        intermediateRailOrStileProdQuestion.SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.ParadigmPlusBuildFrame)

                                        If trackHistory Then
                                            SharedLibrary.AddQAScriptHistory(Nothing, questionGroupNA.BackendName, intermediateRailOrStileProdQuestion.BackendName, _
                                                               answer.BackendName, SharedLibrary.QAHistoryActions.Edited, String.Empty, window)
                                        End If

                                    End If
                                End If

                                'Second reset the custom intermeidate rail question
                                Dim intermediateCustomQuestion As Question
                                Dim questionGroupCustomQuestionNA As QuestionGroup = Nothing

                                ' The custom question is looked up by its own name and may sit in
                                ' a different group, so that group is tracked separately for the
                                ' history entry.
                                intermediateCustomQuestion = window.QuestionGroups.FindQuestion(intermediateCustomQuestionName, questionGroupCustomQuestionNA)
                                If Not intermediateCustomQuestion Is Nothing Then
                                    ' The check compares the stored float with the integer array
                                    ' length, so a count that already matches causes no write and
                                    ' no history entry.
                                    If intermediateCustomQuestion.CurrentFloatValue <> snrConfigurationADP.IntermediateItems.Length Then
                                        intermediateCustomQuestion.SetCurrentFloatValueAndAnsweredBy(snrConfigurationADP.IntermediateItems.Length, AnsweredBy.ParadigmPlusBuildFrame)

                                        If trackHistory Then
                                            ' For this numeric question the answer name slot is
                                            ' left empty and the new value goes in the value slot
                                            ' as text.
                                            SharedLibrary.AddQAScriptHistory(Nothing, questionGroupCustomQuestionNA.BackendName, intermediateCustomQuestion.BackendName, _
                                                               String.Empty, SharedLibrary.QAHistoryActions.Edited, intermediateCustomQuestion.CurrentFloatValue.ToString, window)
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
        End Select


        'update any changes for IVS we listen to the question after the call so that user changes are not reverted
        UWGrooveQuestions(ADP, window)

        ' Each adorner is synced against the same window, so it selects the same shape question
        ' from window.SubUnitType. The parent's shape answer is applied after this loop, so the
        ' parent's value wins over any value an adorner set on that question.
        For Each adorner As AAdvacnedDrawingParametric In ADP.Adorners.Values
            UWQuestions(adorner, window)
        Next

        ' Only the shape cases above set this. When the lookup found nothing, or the sub unit type
        ' has no shape question, no shape answer is changed.
        If shapeQuestion IsNot Nothing Then
            ' The answer is found by the text name of the ADP's shape enum value, so a shape with
            ' no matching answer name leaves the question untouched.
            Dim currentShapeAnswer As Answer = shapeQuestion.Answers(ADP.OriginalShapeOrShape.ToString())

            If Not currentShapeAnswer Is Nothing Then

                'Hey filter is enabled and the question is hidden just change the value and don't try to reset it!
                If currentShapeAnswer.BackendName = "NotSpecified" AndAlso currentShapeAnswer.Visible = False Then
                    ' A hidden "NotSpecified" answer is made visible so the current value can be
                    ' shown. The history records it as OldValueShown rather than Edited.
                    currentShapeAnswer.Visible = True

                    If trackHistory Then
                        SharedLibrary.AddQAScriptHistory(Nothing, questionGroup.BackendName, shapeQuestion.BackendName, _
                                           currentShapeAnswer.BackendName, SharedLibrary.QAHistoryActions.OldValueShown, String.Empty, window)
                    End If

                End If

                ' The answer is set only when the question is visible and the answer differs, so
                ' hidden shape questions keep their current answer.
                If currentShapeAnswer IsNot Nothing AndAlso shapeQuestion.Visible AndAlso currentShapeAnswer IsNot shapeQuestion.CurrentAnswer Then

                    ' The trace gets the field label, the old answer name (or "Null") and the new
                    ' one.
                    FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                        New Object() {"Shape",
                                      IIf(shapeQuestion.CurrentAnswer Is Nothing, "Null", shapeQuestion.CurrentAnswerBackendName),
                                      currentShapeAnswer.BackendName}, window, "UWQuestions")

                    ' Marked as answered by the frame builder rather than the user, which the
                    ' later history entry also reflects.
                    shapeQuestion.SetCurrentAnswerAndAnsweredBy(currentShapeAnswer, AnsweredBy.ParadigmPlusBuildFrame)

                    If trackHistory Then
                        SharedLibrary.AddQAScriptHistory(Nothing, questionGroup.BackendName, shapeQuestion.BackendName, _
                                           currentShapeAnswer.BackendName, SharedLibrary.QAHistoryActions.Edited, String.Empty, window)
                    End If

                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Acts only when the ADP is a GrooveAdorner; for other types it does nothing. It reaches
    ''' groove adorners through the adorner recursion in UWQuestions. The groove spacing is always
    ''' copied from the adorner and locked. The groove count is unlocked first, then locked and set
    ''' from the adorner only when DesiredSpacing is positive. Otherwise the count stays editable
    ''' and its answer is left as it is. Unlike UWQuestions, these writes add no history entries.
    ''' </summary>
    Private Sub UWGrooveQuestions(ByVal sourceADP As AAdvacnedDrawingParametric,
                                  ByVal window As AWindow)

        Dim questionGroup As QuestionGroup = Nothing
        Dim windowQuestion As Question = Nothing

        Dim tsm_GrooveAdorner As GrooveAdorner

        tsm_GrooveAdorner = Nothing

        ' TryCast yields Nothing for non-groove ADPs, so the check below is the only type filter.
        tsm_GrooveAdorner = TryCast(sourceADP, GrooveAdorner)

        If Not tsm_GrooveAdorner Is Nothing Then
            windowQuestion = window.QuestionGroups.FindQuestion("Groove Spacing")

            If Not windowQuestion Is Nothing Then
                ' The spacing is written straight through CurrentFloatValue, with no answered-by
                ' marker, and the question is locked so it can't be edited in the window.
                windowQuestion.CurrentFloatValue = tsm_GrooveAdorner.CalculationSpecifications.GrooveSpacing
                windowQuestion.Locked = True
            End If

            windowQuestion = window.QuestionGroups.FindQuestion("Groove Count")

            If Not windowQuestion Is Nothing Then
                ' The count question is unlocked on every pass, so a lock left from an earlier
                ' pass is released once DesiredSpacing drops to zero or below.
                windowQuestion.Locked = False

                If tsm_GrooveAdorner.CalculationSpecifications.DesiredSpacing > 0 Then
                    windowQuestion.Locked = True
                    ' The count answer is chosen by the text form of the adorner's GrooveCount.
                    ' For example, a count of 5 selects the answer named "5".
                    windowQuestion.SetCurrentAnswerByAnswerNameAndAnsweredBy(tsm_GrooveAdorner.CalculationSpecifications.GrooveCount.ToString, AnsweredBy.ParadigmPlusBuildFrame)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies the ADP start point into the window. The ADP coordinates are converted to Single
    ''' before the comparison, so differences finer than single precision cause no write. For
    ''' example, an ADP StartX of 10.0000001 converts to 10 and matches a window StartX of 10.
    ''' </summary>
    Protected Overridable Sub UWOther(ByVal ADP As AAdvacnedDrawingParametric, _
                                        ByVal window As AWindow)

        If window.StartX() <> Convert.ToSingle(ADP.StartX) Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                New Object() {"StartX", window.StartX, ADP.StartX}, window, "UWOther")
            ' The same Single conversion is used for both the comparison and the assignment, so
            ' the next sync sees equal values.
            window.StartX = Convert.ToSingle(ADP.StartX)
        End If

        If window.StartY <> Convert.ToSingle(ADP.StartY) Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                New Object() {"StartY", window.StartY, ADP.StartY}, window, "UWOther")
            window.StartY = Convert.ToSingle(ADP.StartY)
        End If

    End Sub

#End Region


#Region "Window --> UI"

    ''' <summary>
    ''' This event happens whenever we restart a product or go to a sub unit
    ''' </summary>
    Public Overloads Function GenerateFromWindow(ByVal window As AWindow) As Boolean
        'event that ADP will call for each window
        Return GenerateFromWindow(SharedLibrary.GetADP(window), window)
    End Function

    ''' <summary>
    ''' Logs start and end messages around the sync and returns True when any step changed the ADP.
    ''' A Nothing ADP returns False with only the log messages.
    ''' </summary>
    Private Overloads Function GenerateFromWindow(ByVal ADP As AAdvacnedDrawingParametric, _
                                                ByVal window As AWindow) As Boolean
        'event that ADP will call for each product

        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <GenerateFromWindow> - Start")

        Dim bReturnValue As Boolean = False

        If Not ADP Is Nothing Then
            ' The plain Or evaluates both operands, so every step runs even after an earlier one
            ' reports a change. Questions run first because they may update OriginalShape and
            ' Shape, which GFWDimensions reads when it chooses between total and shape-specific
            ' measurements.
            bReturnValue = GFWQuestions(ADP, window) Or bReturnValue
            bReturnValue = GFWDimensions(ADP, window) Or bReturnValue
            bReturnValue = GFWOther(ADP, window) Or bReturnValue
            bReturnValue = GFWOffsets(ADP, window) Or bReturnValue
        End If

        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <GenerateFromWindow> - End", "Return Value = " & bReturnValue.ToString)

        Return bReturnValue
    End Function

    Private Function GFWOffsets(ByVal ADP As AAdvacnedDrawingParametric, _
                             ByVal window As AWindow) As Boolean

        If ADP.AssignedWindow Is Nothing Then Return False
        ' Offsets are copied only when this exact window object is the ADP's assigned window. The
        ' work is passed to a library class function with the ADP and the window in an object
        ' array, and its Boolean result is returned.
        If ADP.AssignedWindow IsNot window Then Return False

        'Retrieve Assocaited Offset (Window x Dim) and save the value in the current ADP 
        Return LibraryObject.RunPKLibraryClassFunction(220, "WindowDrawing", "GFWOffsets", New Object() {ADP, window})

    End Function


    ''' <summary>
    ''' Copies window dimensions into the matching ADP properties, each guarded by
    ''' ShouldChangeAdpProperty and traced. It returns True if any property was written, or if the
    ''' arched style head length reset below runs. It does nothing when the window has no dimensions
    ''' or when the ADP is not assigned to this window.
    ''' </summary>
    Protected Overridable Function GFWDimensions(ByVal ADP As AAdvacnedDrawingParametric, _
                                                     ByVal window As AWindow) As Boolean
        Dim bReturnValue As Boolean = False

        If window.Dimensions Is Nothing Then Return bReturnValue

        If ADP.AssignedWindow Is Nothing Then Return bReturnValue
        If ADP.AssignedWindow IsNot window Then Return bReturnValue

        Dim dimension As Dimension
        ' The Width dimension is reused several times: for FaceDimension always, and for Width or
        ' Height when a total measurement is chosen below.
        Dim widthDimension As Dimension = window.Dimensions.FindByType(MeasurementTypes.Width)
        Dim bUseTotalWidth As Boolean = False

        Dim bUseTotalHeight As Boolean = False

        'Get the width and height dimensions
        '*** NOTE: Rail and stile origninal shapes in the ADP do not align corretly with the product
        'If the Adorner panels that define the product have backed up offsets so we have to use the 
        'offset dims based on the original Dim Info code ('Draw Adornment Panel').

        If Not widthDimension Is Nothing Then
            ' The total-measurement flags are decided only when a Width dimension exists. For rail
            ' sub unit types, a shape whose measurement list lacks ShapeSpecificWidth takes its
            ' height from the Width dimension. For stile sub unit types, such a shape takes its
            ' width from the Width dimension instead of from Length.
            Select Case window.SubUnitType
                'Added support for Cathedral Rail and Stile.
                Case SubUnitTypes.HeadRailShape, SubUnitTypes.RailShape, SubUnitTypes.CathedralRailAndStileShape
                    'If the Shape Specific dimension is not shown we should use total height
                    bUseTotalHeight = Not AAdvacnedDrawingParametric.GetMeasurementTypesForShape(ADP.OriginalShapeOrShape).Contains(ExtendedMeasurementTypes.ShapeSpecificWidth)

                    'The ugly arched shape never uses the total height.
                    If ADP.OriginalShapeOrShape = ExtendedShapes.cShapeUglyArched Then
                        ' The arched shape flagged here is forced back to the Height dimension
                        ' even when its measurement list lacks ShapeSpecificWidth.
                        bUseTotalHeight = False
                    End If
                Case SubUnitTypes.OverlayStilelock, SubUnitTypes.StileShape
                    'If the Shape Specific dimension is not shown we should use total width
                    bUseTotalWidth = Not AAdvacnedDrawingParametric.GetMeasurementTypesForShape(ADP.OriginalShapeOrShape).Contains(ExtendedMeasurementTypes.ShapeSpecificWidth)
            End Select

        End If

        Dim defaultPropertiesRequestedEventArgs As AAdvacnedDrawingParametric.DefaultPropertyRequestedEventArgs
        Dim resetStileHeadLength As AAdvacnedDrawingParametric.DefaultPropertyRequestedEventArgs

        ' With the total width flag set, ADP.Width comes from the Width dimension. Otherwise it
        ' comes from the Length dimension, which is the normal source for the ADP width here.
        If bUseTotalWidth Then
            If ShouldChangeAdpProperty(ADP.Width, widthDimension) Then
                FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                        New Object() {"Width", ADP.Width, widthDimension.Value}, window, "GFWDimensions")
                ADP.Width = widthDimension.Value
                bReturnValue = True
            End If
        Else
            dimension = window.Dimensions.FindByType(MeasurementTypes.Length)

            If ShouldChangeAdpProperty(ADP.Width, dimension) Then
                FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                        New Object() {"Width", ADP.Width, dimension.Value}, window, "GFWDimensions")
                ADP.Width = dimension.Value
                bReturnValue = True
            End If
        End If

        ' With the total height flag set, ADP.Height comes from the Width dimension, not the
        ' Height dimension. This is the rail case whose shape has no shape-specific width.
        If bUseTotalHeight Then
            If ShouldChangeAdpProperty(ADP.Height, widthDimension) Then
                FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                        New Object() {"Height", ADP.Height, widthDimension.Value}, window, "GFWDimensions")
                ADP.Height = widthDimension.Value
                bReturnValue = True
            End If
        Else
            dimension = window.Dimensions.FindByType(MeasurementTypes.Height)

            If ShouldChangeAdpProperty(ADP.Height, dimension) Then
                FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                        New Object() {"Height", ADP.Height, dimension.Value}, window, "GFWDimensions")
                ADP.Height = dimension.Value
                bReturnValue = True
            End If
        End If

        ' The remaining dimensions follow the same pattern: look up by measurement type, then copy
        ' when ShouldChangeAdpProperty reports a difference.
        dimension = window.Dimensions.FindByType(MeasurementTypes.ShortSide)

        If ShouldChangeAdpProperty(ADP.ShortSide, dimension) Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                    New Object() {"ShortSide", ADP.ShortSide, dimension.Value}, window, "GFWDimensions")
            ADP.ShortSide = dimension.Value
            bReturnValue = True
        End If

        ' FaceDimension is always taken from the Width dimension, whichever flag was set above.
        If ShouldChangeAdpProperty(ADP.FaceDimension, widthDimension) Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                    New Object() {"FaceDimension", ADP.FaceDimension, widthDimension.Value}, window, "GFWDimensions")
            ADP.FaceDimension = widthDimension.Value
            bReturnValue = True
        End If

        dimension = window.Dimensions.FindByType(MeasurementTypes.HeadLength)

        If ShouldChangeAdpProperty(ADP.HeadLength, dimension) Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                    New Object() {"HeadLength", ADP.HeadLength, dimension.Value}, window, "GFWDimensions")
            ADP.HeadLength = dimension.Value
            bReturnValue = True
        End If

        dimension = window.Dimensions.FindByType(MeasurementTypes.Radius)

        If ShouldChangeAdpProperty(ADP.Radius, dimension) Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                    New Object() {"Radius", ADP.Radius, dimension.Value}, window, "GFWDimensions")
            ADP.Radius = dimension.Value
            bReturnValue = True
        End If

        dimension = window.Dimensions.FindByType(MeasurementTypes.MinorRadius)

        If ShouldChangeAdpProperty(ADP.MinorRadius, dimension) Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                    New Object() {"MinorRadius", ADP.MinorRadius, dimension.Value}, window, "GFWDimensions")
            ADP.MinorRadius = dimension.Value
            bReturnValue = True
        End If

        dimension = window.Dimensions.FindByType(MeasurementTypes.HorizontalOffset)

        If ShouldChangeAdpProperty(ADP.HorizontalDistance, dimension) Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                    New Object() {"HorizontalDistance", ADP.HorizontalDistance, dimension.Value}, window, "GFWDimensions")
            ADP.HorizontalDistance = dimension.Value
            bReturnValue = True
        End If

        ' The angle dimensions apply only to rail, stile and cathedral sub units, where the ADP is
        ' handled as a stile and rail panel.
        Select Case window.SubUnitType
            Case SubUnitTypes.RailShape, SubUnitTypes.StileShape, SubUnitTypes.CathedralRailAndStileShape

                Dim snrAdp As AStileAndRailPanelParametric

                snrAdp = CType(ADP, AStileAndRailPanelParametric)

                dimension = window.Dimensions.FindByType(MeasurementTypes.AnglePositive)

                If dimension IsNot Nothing Then
                    ' FixedPosition is derived from the sign of the visible positive-angle
                    ' dimension. For example, a value of -5 gives True and 5 gives False. A hidden
                    ' dimension leaves FixedPosition unchanged.
                    If dimension.Visible AndAlso snrAdp.FixedPosition <> (dimension.Value < 0) Then
                        FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                            New Object() {"FixedPosition", snrAdp.FixedPosition, (dimension.Value < 0)}, window, "GFWDimensions")
                        snrAdp.FixedPosition = dimension.Value < 0
                        bReturnValue = True
                    End If
                End If

                dimension = window.Dimensions.FindByType(MeasurementTypes.Angle)

                ' Position takes the Angle dimension's value as it is, with no sign handling.
                If ShouldChangeAdpProperty(snrAdp.Position, dimension) Then
                    FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                            New Object() {"Position", snrAdp.Position, dimension.Value}, window, "GFWDimensions")
                    snrAdp.Position = dimension.Value
                    bReturnValue = True
                End If

        End Select

        ' These checks run after all the copies above, so they see the new values.
        If ADP.Shape = ExtendedShapes.cShapeFlatWithBeading _
            AndAlso ADP.FaceDimension = ADP.Height Then

            ' For a flat shape with beading whose face equals its height, the default face
            ' dimension is requested through ADPDefaultPropertiesRequested. This branch does not
            ' set the return value.
            defaultPropertiesRequestedEventArgs = New AAdvacnedDrawingParametric.DefaultPropertyRequestedEventArgs(ADP, New ExtendedMeasurementTypes() {ExtendedMeasurementTypes.FaceDimension})

            ADPDefaultPropertiesRequested(defaultPropertiesRequestedEventArgs)
        ElseIf ADP.OriginalShapeOrShape = ExtendedShapes.ArchedDesignStyle_3 _
                AndAlso ADP.FaceDimension = ADP.HeadLength AndAlso ADP.FaceDimension > 0 Then
            ' For this arched design style, a positive face that equals the head length triggers a
            ' request for the default head length. This branch does count as a change.
            resetStileHeadLength = New AAdvacnedDrawingParametric.DefaultPropertyRequestedEventArgs(ADP, New ExtendedMeasurementTypes() {ExtendedMeasurementTypes.HeadLength})
            ADPDefaultPropertiesRequested(resetStileHeadLength)

            bReturnValue = True
        End If

        Return bReturnValue
    End Function

    ''' <summary>
    ''' Dimension overload: passes the extra False argument to ShouldSyncAdpProperty, while the
    ''' question overload below uses its two-argument form.
    ''' </summary>
    Private Shared Function ShouldChangeAdpProperty(ByVal adpValue As Double, ByVal dimension As Dimension) As Boolean
        Return AAdvacnedDrawingParametric.ShouldSyncAdpProperty(adpValue, dimension, False)
    End Function

    Private Shared Function ShouldChangeAdpProperty(ByVal adpValue As Double, ByVal question As Question) As Boolean
        Return AAdvacnedDrawingParametric.ShouldSyncAdpProperty(adpValue, question)
    End Function

    ''' <summary>
    ''' Copies question answers into the ADP according to the window's sub unit type and returns
    ''' True if anything changed. Sub unit types not listed leave the ADP as it is and return False.
    ''' </summary>
    Protected Overridable Function GFWQuestions(ByVal ADP As AAdvacnedDrawingParametric, _
                                                ByVal window As AWindow) As Boolean
        Dim bReturnValue As Boolean = False

        Select Case window.SubUnitType
            Case SubUnitTypes.HeadRailShape, SubUnitTypes.RailShape, SubUnitTypes.CathedralRailAndStileShape
                Dim shape As ExtendedShapes

                ' The shape is compared with OriginalShape, but both OriginalShape and Shape are
                ' set, so the two agree after a change.
                shape = GetADPShapeFromWindow(window)

                If ADP.OriginalShape <> shape Then
                    FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                                         New Object() {"Shape", ADP.Shape, shape}, window, "GFWQuestions")
                    ADP.OriginalShape = shape
                    ADP.Shape = shape

                    bReturnValue = True
                End If

                ' Rail shapes also carry an intermediate rail configuration type and face.
                If window.SubUnitType = SubUnitTypes.RailShape Then
                    Dim railType As SnRIntermediateRailParametric.IntermediateRailConfigurationTypes = SnRIntermediateRailParametric.IntermediateRailConfigurationTypes.None
                    Dim indimeidateRailConfigurationQuestion As Question
                    Dim railConfigurationQuestionText As String

                    indimeidateRailConfigurationQuestion = window.QuestionGroups.FindQuestion("Rail Configuration Type")
                    ' When the question is missing, railType stays None, and the ADP's
                    ' configuration type is reset to None below.
                    If Not IsNothing(indimeidateRailConfigurationQuestion) Then
                        railConfigurationQuestionText = SharedLibrary.QnAHelpers.GetCurrentAnswersName(indimeidateRailConfigurationQuestion, SharedLibrary.NameTypes.AnswerBackEndName)
                        ' Only the backend names "Bullet" and "Diamond Bullet" map to a rail type;
                        ' any other answer gives None.
                        If railConfigurationQuestionText = "Bullet" Then
                            railType = SnRIntermediateRailParametric.IntermediateRailConfigurationTypes.IntermediateRail_Bullet
                        ElseIf railConfigurationQuestionText = "Diamond Bullet" Then
                            railType = SnRIntermediateRailParametric.IntermediateRailConfigurationTypes.IntermediateRail_DiamondBullet
                        Else
                            railType = SnRIntermediateRailParametric.IntermediateRailConfigurationTypes.None
                        End If
                    End If

                    Dim intermeidateRailAdp As SnRIntermediateRailParametric

                    ' Only intermediate rail ADPs carry these properties; any other rail ADP skips
                    ' the rest of this block.
                    intermeidateRailAdp = TryCast(ADP, SnRIntermediateRailParametric)
                    If Not intermeidateRailAdp Is Nothing Then
                        If intermeidateRailAdp.RailConfigurationType <> railType Then
                            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                                     New Object() {"RailConfigurationType", intermeidateRailAdp.RailConfigurationType, railType}, window, "GFWQuestions")
                            intermeidateRailAdp.RailConfigurationType = railType

                            bReturnValue = True
                        End If

                        Dim railConfigurationFaceQuestion As Question

                        ' The custom face question is preferred, and the plain face question is
                        ' used only when the custom one is not found.
                        railConfigurationFaceQuestion = window.QuestionGroups.FindQuestion("Rail Configuration Custom Face")
                        If railConfigurationFaceQuestion Is Nothing Then
                            railConfigurationFaceQuestion = window.QuestionGroups.FindQuestion("Rail Configuration Face")
                        End If

                        If ShouldChangeAdpProperty(intermeidateRailAdp.RailConfigurationFace, railConfigurationFaceQuestion) Then
                            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                                         New Object() {"RailConfigurationFace", intermeidateRailAdp.RailConfigurationFace, railConfigurationFaceQuestion.CurrentFloatValue}, window, "GFWQuestions")
                            intermeidateRailAdp.RailConfigurationFace = railConfigurationFaceQuestion.CurrentFloatValue
                            bReturnValue = True
                        End If
                    End If

                End If

            Case SubUnitTypes.OverlayStilelock
                ' Only an unset shape (0) gets the overlay stile lock default. This assignment
                ' does not count as a change in the return value.
                If ADP.Shape = 0 Then ADP.Shape = ExtendedShapes.cShapeOverlayStileLock
            Case SubUnitTypes.StileShape
                Dim shape As ExtendedShapes

                shape = GetADPShapeFromWindow(window)

                ' Same shape sync as the rail case, without the intermediate rail properties.
                If ADP.OriginalShape <> shape Then
                    FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                                         New Object() {"Shape", ADP.Shape, shape}, window, "GFWQuestions")
                    ADP.OriginalShape = shape
                    ADP.Shape = shape

                    bReturnValue = True
                End If

            ' Wood panel ADPs that are not stile and rail wood panels are tried as cross buck,
            ' clipped corners, three-bottom-two-top and circle insert configurations, in that
            ' order. Only the first matching type is updated.
            Case SubUnitTypes.WoodPanel
                'support for head and foot rail config (f19237)

                'Wood Panel for S&R was incorrectly in this case with the Flat Door stuff.
                If Not TypeOf ADP Is SnRWoodPanelParametric Then
                    Dim cbconfig As CrossBuckConfigurationParametric = TryCast(ADP, CrossBuckConfigurationParametric)
                    Dim ccconfig As ClippedCornersConfigurationParametric = TryCast(ADP, ClippedCornersConfigurationParametric)

                    If Not cbconfig Is Nothing Then
                        Dim bodycustomRailFaceQuestion As Question = window.QuestionGroups.FindQuestion("Configuration Custom Rail Face")

                        If ShouldChangeAdpProperty(cbconfig.RailThickness, bodycustomRailFaceQuestion) Then
                            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                                         New Object() {"CrossBuckADP.RailThickness", cbconfig.RailThickness, bodycustomRailFaceQuestion.CurrentFloatValue}, window, "GFWQuestions")
                            cbconfig.RailThickness = bodycustomRailFaceQuestion.CurrentFloatValue
                            bReturnValue = True
                        End If
                    ElseIf Not ccconfig Is Nothing Then
                        Dim cornerTypeQuestion As Question = window.QuestionGroups.FindQuestion("Corner Type")
                        Dim cornerType As ClippedCornersConfigurationParametric.ClippedCornersTypes = ClippedCornersConfigurationParametric.ClippedCornersTypes.NotSpecified
                        ' The corner answer's backend name is mapped to a clipped corners type.
                        ' Any other name leaves NotSpecified, and the ADP is left unchanged.
                        Dim cornerTypeQuestionText As String = SharedLibrary.QnAHelpers.GetCurrentAnswersName(cornerTypeQuestion, SharedLibrary.NameTypes.AnswerBackEndName)

                        If cornerTypeQuestionText = "Rectangular" Then
                            cornerType = ClippedCornersConfigurationParametric.ClippedCornersTypes.Rectangular
                        ElseIf cornerTypeQuestionText = "Radius" Then
                            cornerType = ClippedCornersConfigurationParametric.ClippedCornersTypes.Radius
                        ElseIf cornerTypeQuestionText = "Scalloped" Then
                            cornerType = ClippedCornersConfigurationParametric.ClippedCornersTypes.Scalloped
                        End If

                        If cornerType <> ClippedCornersConfigurationParametric.ClippedCornersTypes.NotSpecified Then
                            If ccconfig.ClippedCornersType <> cornerType Then
                                FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                                         New Object() {"ClippedCornerADP.ClippedCornersType", ccconfig.ClippedCornersType, cornerType}, window, "GFWQuestions")
                                ccconfig.ClippedCornersType = cornerType
                                bReturnValue = True
                            End If
                        End If
                    Else
                        ' Three-bottom-two-top panels read the same custom rail face question as
                        ' cross buck panels and store it as RailThickness.
                        Dim threetwoconfig As ThreeBottomTwoTopConfigurationParametric = TryCast(ADP, ThreeBottomTwoTopConfigurationParametric)

                        If Not threetwoconfig Is Nothing Then
                            Dim bodycustomRailFaceQuestion As Question = window.QuestionGroups.FindQuestion("Configuration Custom Rail Face")

                            If ShouldChangeAdpProperty(threetwoconfig.RailThickness, bodycustomRailFaceQuestion) Then
                                FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                                             New Object() {"ThreeTwoADP.RailThickness", threetwoconfig.RailThickness, bodycustomRailFaceQuestion.CurrentFloatValue}, window, "GFWQuestions")
                                threetwoconfig.RailThickness = bodycustomRailFaceQuestion.CurrentFloatValue
                                bReturnValue = True
                            End If
                        Else
                            'Circleinsert configuration is very similar to the arch top cutout
                            Dim configcircleinsert As CircleInsertConfigurationParametric = TryCast(ADP, CircleInsertConfigurationParametric)
                            If Not configcircleinsert Is Nothing Then
                                Dim circle_insert_radius As Question = window.QuestionGroups.FindQuestion("Configuration Radius")

                                ' The circle insert radius is copied from the "Configuration
                                ' Radius" question when it differs.
                                If ShouldChangeAdpProperty(configcircleinsert.CirclePanelRadius, circle_insert_radius) Then
                                    FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat,
                                                         New Object() {"CircleInsetADP.CirclePanelRadius", configcircleinsert.CirclePanelRadius, circle_insert_radius.CurrentFloatValue}, window, "GFWQuestions")
                                    configcircleinsert.CirclePanelRadius = circle_insert_radius.CurrentFloatValue
                                    bReturnValue = True
                                End If
                            End If
                        End If
                    End If
                End If

                ' Groove and clavos adorners are updated for every wood panel ADP, including stile
                ' and rail wood panels skipped by the checks above.
                bReturnValue = GFWUpdateGrooveAdorner(ADP, window) Or bReturnValue

                bReturnValue = GFWUpdateClavosAdorner(ADP, window) Or bReturnValue

                ' Each adorner goes through GFWQuestions with the same window, so it lands in this
                ' wood panel case again and its own adorners are visited in turn. Only this case
                ' recurses into adorners.
                For Each adorner As AAdvacnedDrawingParametric In ADP.Adorners.Values
                    bReturnValue = GFWQuestions(adorner, window) Or bReturnValue
                Next
        End Select

        ' True when any branch above or any adorner reported a change.
        Return bReturnValue
    End Function

#End Region

End Class
