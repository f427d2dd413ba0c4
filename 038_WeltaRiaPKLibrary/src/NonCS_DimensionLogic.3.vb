' Assigns grid-style visual indicator labels to the windows, subunits, window sets and mulls of a
' window group, fills window-set dimensions and room, zip and year questions from takeoff data,
' and shows, hides and narrows look size and ratio dimensions. SetVisualIndicators labels windows
' by the rank of their start coordinates, then hands each window's subunits to
' SetVisualIndicatorForSubunit, which copies the parent's label down recursively, so a parent must
' be labelled before its subunits. FromTakeoffAfterProductSelection writes questions through
' SetTakeOffQuestion and sizes through SetDimensionFromTakeoffData, and reports its outcome in
' Parameters.Result. LookDimensionFiltering relies on LookRatioDimensionFiltering to narrow ratio
' answers, and acts on the Boolean it returns.
Imports ZALDETIA.CommonLibrary

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary
    ''' <summary>
    ''' Labels come from one of two paths. A group with a single one-row window set that has a
    ''' window with negative Width gets sequential labels and the method returns early. Every other
    ''' group gets labels from the grid of distinct start coordinates shared by all of its window
    ''' sets.
    ''' </summary>
    Overridable Sub SetVisualIndicators(ByVal oAWindowGroup As AWindowGroup)
        Dim X As Integer
        Dim XValues As New List(Of Single)
        Dim YValues As New List(Of Single)
        Dim UnitPoints As New List(Of AWindow)
        Dim tipTipDimension As Dimension

        ' Example: one set, NumberHigh 1, windows with widths 30, -1 and 30. The loop finds -1, so
        ' the windows become A1, B1 and C1 in collection order, and the set becomes A1.
        If oAWindowGroup.WindowSets.Count = 1 AndAlso oAWindowGroup.WindowSets(0).NumberHigh = 1 Then
            Dim AllLargeExpanded As Boolean = True
            For Each w As AWindow In oAWindowGroup.WindowSets(0).Windows
                If w.Width < 0 Then
                    AllLargeExpanded = False
                    Exit For
                End If
            Next
            If AllLargeExpanded = False Then
                Dim ctr As Integer = 0
                For Each w As AWindow In oAWindowGroup.WindowSets(0).Windows
                    ' Chr(65 + ctr) starts at "A". Past the 26th window it yields the characters
                    ' that follow "Z", not a two-letter label.
                    w.VisualIndicator = Chr(65 + ctr) & "1"
                    ctr += 1
                    'set the the visual indicator for the subunits
                    If Not w.SubUnits Is Nothing AndAlso w.SubUnits.Count > 0 Then
                        For Each subUnit As AWindow In w.SubUnits
                            SetVisualIndicatorForSubunit(subUnit)
                        Next
                    End If
                Next
                ctr = 1
                ' On this path the mulls of the window set are numbered MV1, MV2 and so on in
                ' collection order, whatever their orientation. The group-level mull loop at the
                ' end is skipped by the early exit.
                For Each M As Mull In oAWindowGroup.WindowSets(0).mulls
                    M.VisualIndicator = "MV" + ctr.ToString
                    ctr += 1
                Next
                oAWindowGroup.WindowSets(0).VisualIndicator = "A1"
                Exit Sub
            End If
        End If
        ' The first pass gathers the distinct StartX and StartY values across all sets, and picks
        ' one upper-left window per set. A window replaces the current pick only when both of its
        ' coordinates are less than or equal to the pick's. Example: windows at (StartX 0, StartY
        ' 10) and then (10, 0) keep the first, because 10 <= 0 fails. UnitPoints gets one entry
        ' per set in WindowSets order, and the final loop over sets relies on that order.
        For Each windowset As AWindowset In oAWindowGroup.WindowSets
            Dim upperLeftWindow As AWindow = Nothing
            For Each window As AWindow In windowset.Windows
                If Not XValues.Contains(window.StartX) Then XValues.Add(window.StartX)
                If Not YValues.Contains(window.StartY) Then YValues.Add(window.StartY)
                If upperLeftWindow Is Nothing Then upperLeftWindow = window
                If window.StartY <= upperLeftWindow.StartY AndAlso window.StartX <= upperLeftWindow.StartX Then
                    upperLeftWindow = window
                End If
            Next
            UnitPoints.Add(upperLeftWindow)
        Next

        ' After sorting, IndexOf gives the rank of a coordinate. Example: StartX values 72, 0 and
        ' 36 sort to 0, 36, 72, and StartY values 48 and 0 sort to 0, 48. A window at (36, 48)
        ' becomes "B2". Windows in different sets that share a StartX share a column letter.
        XValues.Sort()
        YValues.Sort()
        For Each W As AWindowset In oAWindowGroup.WindowSets
            For Each window As AWindow In W.Windows
                window.VisualIndicator = Chr(65 + XValues.IndexOf(window.StartX)) & CStr(YValues.IndexOf(window.StartY) + 1)
                ' For corner sets, the backend name of the "Corner Unit Location" answer is
                ' prefixed to the grid label. The prefix is added before the subunits are
                ' labelled, so the subunits inherit it.
                If W.ProductConfiguration = ProductConfigurations.Corner Then
                    tipTipDimension = window.Dimensions("Corner Unit Location")
                    If Not tipTipDimension Is Nothing AndAlso Not tipTipDimension.CurrentAnswer Is Nothing Then window.VisualIndicator = tipTipDimension.CurrentAnswerBackendName + window.VisualIndicator
                End If
                'set the the visual indicator for the subunits
                If Not window.SubUnits Is Nothing AndAlso window.SubUnits.Count > 0 Then
                    ' Subunits are labelled only after their window's label is final, because
                    ' SetVisualIndicatorForSubunit copies the parent's current label.
                    For Each subUnit As AWindow In window.SubUnits
                        SetVisualIndicatorForSubunit(subUnit)
                    Next
                End If
            Next
        Next
        ' Each window set takes the label of the upper-left window chosen for it. The indexes
        ' match because UnitPoints was filled in the same order as WindowSets.
        For X = 0 To oAWindowGroup.WindowSets.Count - 1
            oAWindowGroup.WindowSets(X).VisualIndicator = UnitPoints(X).VisualIndicator
        Next

        '----- S T A R T t o   S E T   M U L L S -----
        XValues.Clear()
        ' The lists are reused for mull coordinates. They are deduplicated and sorted, so
        ' IndexOf returns the rank of the mull's position.
        YValues.Clear()
        ' get list of location coordinates for mulls
        For Each M As Mull In oAWindowGroup.mulls
            ' Only horizontal and vertical mulls add a coordinate. A mull with any other
            ' orientation is skipped here and keeps its existing label in the next loop.
            Select Case M.MullOrientation
                Case WeltaRia.MullOrientations.Horizontal
                    If Not YValues.Contains(M.StartY) Then YValues.Add(M.StartY)
                Case WeltaRia.MullOrientations.Vertical
                    If Not XValues.Contains(M.StartX) Then XValues.Add(M.StartX)
            End Select
        Next
        XValues.Sort()
        YValues.Sort()
        For Each M As Mull In oAWindowGroup.mulls
            Select Case M.MullOrientation
                Case WeltaRia.MullOrientations.Horizontal
                    ' Example: horizontal mulls at StartY 40, 20 and 40 are labelled MH2, MH1 and
                    ' MH2. Mulls that share a coordinate share a number.
                    M.VisualIndicator = "MH" + CStr(YValues.IndexOf(M.StartY) + 1)
                Case WeltaRia.MullOrientations.Vertical
                    ' Vertical mulls are ranked by StartX in the same way horizontal mulls are
                    ' ranked by StartY. Example: vertical mulls at StartX 10 and 50 become MV1 and
                    ' MV2.
                    M.VisualIndicator = "MV" + CStr(XValues.IndexOf(M.StartX) + 1)
            End Select
        Next


    End Sub
    ''' <summary>
    ''' Does nothing when the subunit or its ParentWindow is Nothing, and in that case its own
    ''' subunits are not visited either. Example: parent "B2" and display name "Top" with
    ''' SubUnitShownSeparate give "B2 Top". A nested child of that subunit that is not shown
    ''' separately also gets "B2 Top". The recursion is depth first, so each node is labelled before
    ''' its children read it.
    ''' </summary>
    Overridable Sub SetVisualIndicatorForSubunit(ByVal subUnit As AWindow)
        If Not subUnit Is Nothing AndAlso Not subUnit.ParentWindow Is Nothing Then
            Dim visInd As String = String.Empty
            ' A parent label that is null or whitespace becomes empty. A subunit shown separately
            ' then gets a label that starts with a space, such as " Top".
            If Not String.IsNullOrWhiteSpace(subUnit.ParentWindow.VisualIndicator) Then visInd = subUnit.ParentWindow.VisualIndicator
            If subUnit.SubUnitShownSeparate Then
                subUnit.VisualIndicator = visInd & " " & subUnit.SubUnitDisplayName
            Else
                subUnit.VisualIndicator = visInd
            End If
            'set the the visual indicator for the subunits
            If Not subUnit.SubUnits Is Nothing AndAlso subUnit.SubUnits.Count > 0 Then
                For Each usubUnit As AWindow In subUnit.SubUnits
                    SetVisualIndicatorForSubunit(usubUnit)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each takeoff record is matched by Name. A later record with the same name overwrites the
    ''' value from an earlier one. A Location record is written to the "Assessment Room" question at
    ''' once, while the other records are only stored for the steps below. MeasurementEntryType also
    ''' sets HasMeasurementType, which decides whether sizes can be applied at all.
    ''' </summary>
    Overridable Sub FromTakeoffAfterProductSelection(ByVal Parameters As FromTakeoffAfterProductSelectionParameters)
        Dim DefaultTipToTip As TipToTipTypes = TipToTipTypes.TOFTOF
        Dim TouchQuoteMeasurementType As ManufacturerMeasurementTypes = ManufacturerMeasurementTypes.ImperialInches
        Dim HasMeasurementType As Boolean = False
        Dim TouchQuoteHeight As Decimal = 0
        Dim TouchQuoteWidth As Decimal = 0
        Dim TipToTipType As TipToTipTypes

        For Each TakeoffData As UnitTakeoffData In Parameters.TakeoffData
            Select Case TakeoffData.Name
                Case "MeasurementEntryType"
                    ' CInt rounds the numeric value to a whole number before it is cast to the
                    ' enum.
                    DefaultTipToTip = CType(CInt(TakeoffData.NumericValue), TipToTipTypes)
                    HasMeasurementType = True
                Case "UOM"
                    TouchQuoteMeasurementType = CType(CInt(TakeoffData.NumericValue), ManufacturerMeasurementTypes)
                Case "Height"
                    TouchQuoteHeight = TakeoffData.NumericValue
                Case "Width"
                    TouchQuoteWidth = TakeoffData.NumericValue
                Case "Location"
                    SetTakeOffQuestion(Parameters.WindowGroup, "Assessment Room", TakeoffData.StringValue)
            End Select
        Next


        'Set Assessment Zip Code
        If Not Parameters.WindowGroup Is Nothing Then
            ' The zip code and Year Built questions are filled from the quote's client and
            ' touch-quote data. Only the year part of YearBuilt is written, as a string.
            Dim Quote As Quotation.clsQuotation = Parameters.WindowGroup.Quote()
            If Not Quote Is Nothing Then
                Dim ClientTouchQuote As Quotation.TouchQuoteData = Nothing
                Dim ClientObject As ClientsStruct = Quote.clientinfo

                ' SetTakeOffQuestion ignores an empty value. VB string comparison treats Nothing
                ' as empty, so a missing JobZip is skipped as well.
                If Not ClientObject Is Nothing Then SetTakeOffQuestion(Parameters.WindowGroup, "Assessment Zip Code", ClientObject.JobZip)

                If Not Quote.TouchQuote Is Nothing Then
                    ClientTouchQuote = Quote.TouchQuote

                    If ClientTouchQuote.YearBuilt.HasValue Then SetTakeOffQuestion(Parameters.WindowGroup, "Year Built", ClientTouchQuote.YearBuilt.Value.Year.ToString)

                End If
            End If
        End If


        Dim SupportedTipToTipList As List(Of TipToTipTypes) = New List(Of TipToTipTypes)
        ' WindowSetIndex selects the window set that receives the measurement type and sizes.
        Dim CurrentWindowSet As AWindowset = Parameters.WindowGroup.WindowSets(Parameters.WindowSetIndex)
        TipToTipType = SharedLibrary.GetTipToTipType(CurrentWindowSet)

        ' Every visible, non-blank answer of "TipToTip Measurement Type" is recorded as supported.
        ' Each answer that maps to the requested tip-to-tip type is tracked as a service-rep
        ' change.
        If HasMeasurementType Then
            Dim MeasurementTypeDimension As Dimension = CurrentWindowSet.Dimensions("TipToTip Measurement Type")

            If Not MeasurementTypeDimension Is Nothing Then
                For Each Answer As WeltaRia.Answer In MeasurementTypeDimension.Answers
                    If Not Answer.IsBlankAnswer() AndAlso Answer.Visible Then
                        Dim AnswerValue As String = Answer.BackendName
                        Dim UserBasedChange As Boolean = False
                        Dim CurrentTipToTipType As TipToTipTypes = SharedLibrary.GetTipToTipType(AnswerValue)
                        SupportedTipToTipList.Add(CurrentTipToTipType)

                        If CurrentTipToTipType = DefaultTipToTip Then
                            CurrentWindowSet.TrackDimensionChange(MeasurementTypeDimension, Answer, AnsweredBy.ServiceRep)
                        End If
                    End If
                Next
            End If
        End If

        ' The outcome is set here. If sizes were given without a measurement type, the result is
        ' TakeoffDataCanNotBeSet. If the set's tip-to-tip type does not match the requested one,
        ' the result is PartialTakeoffDataSet and the supported types are returned. Otherwise the
        ' sizes are written. When neither height nor width is positive, Result is left unchanged.
        If TouchQuoteHeight > 0 OrElse TouchQuoteWidth > 0 Then
            If Not HasMeasurementType Then
                Parameters.Result = FromTakeoffAfterProductSelectionResult.TakeoffDataCanNotBeSet
            Else
                ' The type is read again from the window set so that the measurement-type answer
                ' tracked above is taken into account.
                Dim currentTT As TipToTipTypes = SharedLibrary.GetTipToTipType(CurrentWindowSet)
                If Not currentTT = DefaultTipToTip Then
                    Parameters.Result = FromTakeoffAfterProductSelectionResult.PartialTakeoffDataSet

                    If SupportedTipToTipList.Count > 0 Then
                        Parameters.SupportedTipToTipTypes = SupportedTipToTipList
                    Else
                        ' With no supported answers found, None is appended to the list already
                        ' held in Parameters, which is not replaced.
                        Parameters.SupportedTipToTipTypes.Add(TipToTipTypes.None)
                    End If
                Else
                    Dim heightResult As Single
                    Dim widthResult As Single

                    ' Values pass through unchanged when the takeoff unit matches the backend
                    ' unit. Otherwise millimetres are converted to inches, and any other unit is
                    ' treated as inches and converted to millimetres.
                    If TouchQuoteMeasurementType = DataAccess.BackendMeasurementType Then
                        'If measurements have the same uom
                        heightResult = CSng(TouchQuoteHeight)
                        widthResult = CSng(TouchQuoteWidth)
                    Else
                        'Convert
                        If TouchQuoteMeasurementType = ManufacturerMeasurementTypes.Millimeters Then
                            heightResult = GeneralMath.ConvertMillimetersToInches(CSng(TouchQuoteHeight))
                            widthResult = GeneralMath.ConvertMillimetersToInches(CSng(TouchQuoteWidth))
                        Else
                            heightResult = GeneralMath.ConvertInchesToMillimeters(CSng(TouchQuoteHeight))
                            widthResult = GeneralMath.ConvertInchesToMillimeters(CSng(TouchQuoteWidth))
                        End If
                    End If

                    TipToTipType = SharedLibrary.GetTipToTipType(CurrentWindowSet)
                    'Width

                    Dim DimensionBackEndNameString As String
                    Dim MasonDimensionBackendNameString As String
                    Dim UserBasedChange As Boolean = False

                    ' Width is applied only to the window set at index 0, while height is applied
                    ' to whichever set is selected. A tip-to-tip type of None targets the overall
                    ' frame dimensions, and any other type targets the tip-to-tip dimensions.
                    If TouchQuoteWidth > 0 And Parameters.WindowSetIndex = 0 Then
                        If TipToTipType = TipToTipTypes.None Then
                            DimensionBackEndNameString = "Overall Frame Width"
                            MasonDimensionBackendNameString = "Desired Width"
                        Else
                            DimensionBackEndNameString = "TipToTip Width"
                            MasonDimensionBackendNameString = "Desired TipToTip Width"
                        End If

                        If Not UserBasedChange Then SetDimensionFromTakeoffData(CurrentWindowSet, DimensionBackEndNameString, widthResult)
                    End If

                    If TouchQuoteHeight > 0 Then
                        If TipToTipType = TipToTipTypes.None Then
                            DimensionBackEndNameString = "Overall Frame Height"
                            MasonDimensionBackendNameString = "Desired Height"
                        Else
                            DimensionBackEndNameString = "TipToTip Height"
                            MasonDimensionBackendNameString = "Desired TipToTip Height"
                        End If

                        If Not UserBasedChange Then SetDimensionFromTakeoffData(CurrentWindowSet, DimensionBackEndNameString, heightResult)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True after tracking the value when the window set has the named dimension. Returns
    ''' False and changes nothing when it does not.
    ''' </summary>
    Private Function SetDimensionFromTakeoffData(ByVal sourceWindowset As AWindowset, ByVal dimensionName As String, ByVal value As Single) As Boolean
        Dim dimension As Dimension = sourceWindowset.Dimensions(dimensionName)
        If Not dimension Is Nothing Then
            sourceWindowset.TrackDimensionChange(dimension, value, AnsweredBy.ServiceRep)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' The question is updated in every window returned by GetAllWindows that has it and whose
    ''' current value differs. Nothing happens for a null group or an empty name or value. The
    ''' question is locked (by default) and made visible only when the tracked change actually took,
    ''' so a rejected value leaves the question as it was.
    ''' </summary>
    Protected Overridable Sub SetTakeOffQuestion(ByVal SourceWindowGroup As AWindowGroup, ByVal QuestionName As String, _
                                             ByVal AnswerValue As String, Optional ByVal LockQuestionWithValue As Boolean = True)
        If Not SourceWindowGroup Is Nothing AndAlso _
            QuestionName <> String.Empty AndAlso AnswerValue <> String.Empty Then
            For Each Window As AWindow In SourceWindowGroup.GetAllWindows()
                Dim PresetQuestion As Question = Window.QuestionGroups.FindQuestion(QuestionName)
                If Not PresetQuestion Is Nothing AndAlso PresetQuestion.CurrentStringValue <> AnswerValue Then
                    Window.TrackQuestionChange(PresetQuestion, AnswerValue, AnsweredBy.ServiceRep)
                    If PresetQuestion.CurrentStringValue = AnswerValue Then
                        PresetQuestion.Locked = LockQuestionWithValue
                        PresetQuestion.Visible = True
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' "Enter By Overall Size" is hidden when the look has more than one base look, and its answers
    ''' are cut down to "Yes" and blank. A change to the validated answer is tracked only when there
    ''' was a previous answer. With one base look or none, the dimension is made visible again and
    ''' its answer visibility is left as it is.
    ''' </summary>
    Private Sub LookDimensionFiltering(ByVal sourceWindowset As AWindowset)
        Dim currentDimension As Dimension
        Dim theLook As ALook(Of ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection) = sourceWindowset.Look
        currentDimension = Nothing
        Dim ratioDimension As Dimension
        Dim ratiosFiltered As Boolean
        Dim ratios As List(Of Ratio)
        Dim ratioDriver As Integer
        Dim isSizeDimension As Boolean
        Dim showDimension As Boolean
        Dim ratioType As RatioTypes

        If Not theLook Is Nothing Then
            currentDimension = sourceWindowset.Dimensions("Enter By Overall Size")
            If Not currentDimension Is Nothing Then
                If theLook.BaseLooks.Count > 1 Then
                    currentDimension.Visible = False
                    Dim previousAnswer As String = currentDimension.CurrentAnswerBackendName
                    For Each lookAnswer As Answer In currentDimension.Answers
                        lookAnswer.Visible = "Yes".Equals(lookAnswer.BackendName) OrElse lookAnswer.IsBlankAnswer()
                    Next
                    SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(currentDimension, SharedLibrary.IsNomenclatureBrand(Me))
                    If Not previousAnswer Is Nothing Then
                        If Not previousAnswer.Equals(currentDimension.CurrentAnswerBackendName) Then
                            sourceWindowset.TrackDimensionChange(currentDimension, currentDimension.CurrentAnswer, AnsweredBy.ServiceRep)
                        End If
                    End If
                Else
                    currentDimension.Visible = True
                End If
            End If
        End If

        ' When the look workflow is on, the ratio dimension that drives the look follows
        ' LookConfiguration: vertical uses the height ratio and hides the width ratio, and
        ' horizontal does the reverse. For any other configuration ratioDimension stays Nothing,
        ' and LookRatioDimensionFiltering then returns False.
        If Not theLook Is Nothing AndAlso PkLook.LookWorkflowEnabled(sourceWindowset) Then
            ratioDimension = Nothing
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Overall Frame Width"), True, True)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Overall Frame Height"), True, True)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Width"), True, False)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Height"), True, False)
            Select Case sourceWindowset.Shape
                Case WindowTypes.Eyebrow
                    SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Overall Frame Radius"), True, True)
                    SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Overall Frame Short Side"), True, True)
            End Select
            Select Case theLook.LookConfiguration
                Case LookConfigurations.Vertical
                    ratioDimension = sourceWindowset.Dimensions("Look Height Ratio")
                    SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Width Ratio"), False, False)
                Case LookConfigurations.Horizontal
                    ratioDimension = sourceWindowset.Dimensions("Look Width Ratio")
                    SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Height Ratio"), False, False)
            End Select
            ratiosFiltered = False
            ' The possible ratios are copied into a new list, so the eyebrow shape filter narrows
            ' the copy and not the look's own list. ratiosFiltered records whether that filter
            ' ran, and it is passed on to the size dimensions.
            ratios = New List(Of Ratio)(theLook.PossibleRatios)
            Select Case sourceWindowset.Shape
                Case WindowTypes.Eyebrow
                    ratios = ratios.Where(AddressOf IsRatioSupportedByShape).ToList()
                    ratiosFiltered = True
            End Select
            If LookRatioDimensionFiltering(ratioDimension, ratios) Then
                sourceWindowset.TrackDimensionChange(ratioDimension, ratioDimension.CurrentAnswer, AnsweredBy.ServiceRep)
            End If
            ' Each of the four look size dimensions is shown only when the look's selected ratio
            ' has the matching type. When no ratio is selected, all four are hidden.
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Center Size"), Not theLook.SelectedRatio Is Nothing AndAlso theLook.SelectedRatio.Type = RatioTypes.Center, ratiosFiltered)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Flanker Size"), Not theLook.SelectedRatio Is Nothing AndAlso theLook.SelectedRatio.Type = RatioTypes.Flanker, ratiosFiltered)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look First Size"), Not theLook.SelectedRatio Is Nothing AndAlso theLook.SelectedRatio.Type = RatioTypes.First, ratiosFiltered)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Second Size"), Not theLook.SelectedRatio Is Nothing AndAlso theLook.SelectedRatio.Type = RatioTypes.Second, ratiosFiltered)

            ' All base-look dimensions are hidden first. The loop below can only turn size
            ' dimensions back on through Filter, and it can only turn ratio dimensions off.
            Dim baseLookDimensions As Dictionary(Of Integer, Dictionary(Of String, Dimension)) = PkLook.GetBaseLookDimensions(sourceWindowset)
            For Each baseLookKey As Integer In baseLookDimensions.Keys
                For Each currentDimension In baseLookDimensions(baseLookKey).Values
                    currentDimension.Visible = False
                Next
            Next
            ' A dimension is shown only for a base look with more than one window whose index
            ' equals the ratio driver. Size dimensions also need that base look's selected ratio
            ' to have the matching type. Example: base look 1 has 3 windows, the driver is 1, and
            ' the selected ratio is Flanker, so "Flanker Size" is shown and "Center Size" is
            ' hidden, while base look 0 shows no size dimensions. ratioType is read only for size
            ' names, so its value carried over from an earlier name does no harm.
            ratioDriver = BaseLookRatioDriver(theLook)
            For baseLookIndex As Integer = 0 To theLook.BaseLooks.Count - 1
                If baseLookDimensions.ContainsKey(baseLookIndex) Then
                    For Each dimensionName As String In baseLookDimensions(baseLookIndex).Keys
                        isSizeDimension = False
                        ratioDimension = Nothing
                        Select Case dimensionName
                            Case "Center Size"
                                ratioType = RatioTypes.Center
                                isSizeDimension = True
                            Case "Flanker Size"
                                ratioType = RatioTypes.Flanker
                                isSizeDimension = True
                            Case "First Size"
                                ratioType = RatioTypes.First
                                isSizeDimension = True
                            Case "Second Size"
                                ratioType = RatioTypes.Second
                                isSizeDimension = True
                            Case "Width Ratio"
                                If theLook.BaseLooks(baseLookIndex).LookConfiguration = LookConfigurations.Vertical Then
                                    ratioDimension = baseLookDimensions(baseLookIndex)(dimensionName)
                                End If
                            Case "Height Ratio"
                                If theLook.BaseLooks(baseLookIndex).LookConfiguration = LookConfigurations.Horizontal Then
                                    ratioDimension = baseLookDimensions(baseLookIndex)(dimensionName)
                                End If
                        End Select
                        showDimension = theLook.BaseLooks(baseLookIndex).WindowsCount > 1
                        If showDimension Then showDimension = (ratioDriver = baseLookIndex)
                        If isSizeDimension Then
                            If showDimension Then
                                showDimension = Not theLook.BaseLooks(baseLookIndex).SelectedRatio Is Nothing AndAlso theLook.BaseLooks(baseLookIndex).SelectedRatio.Type = ratioType
                            End If
                            SharedLibrary.QnAHelpers.Filter(baseLookDimensions(baseLookIndex)(dimensionName), showDimension, False)
                        End If
                        ' The width ratio is handled only for a vertical base look, and the height
                        ' ratio only for a horizontal one. When validation returns True, the base
                        ' look's ratio is set to the current answer's ID. The visibility given by
                        ' LookRatioDimensionFiltering can then only be lowered by showDimension,
                        ' never raised.
                        If Not ratioDimension Is Nothing Then
                            If LookRatioDimensionFiltering(ratioDimension, theLook.BaseLooks(baseLookIndex).PossibleRatios) Then
                                theLook.SetBaseLookRatio(ratioDimension.CurrentAnswer.ID, baseLookIndex)
                            End If
                            If ratioDimension.Visible Then ratioDimension.Visible = showDimension
                        End If
                    Next
                End If
            Next
        Else
            ' Without a look, or with the workflow off, every look and base-look dimension is
            ' hidden and nothing is validated.
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Width"), False, False)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Height"), False, False)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Width Ratio"), False, False)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Height Ratio"), False, False)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Center Size"), False, False)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Flanker Size"), False, False)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look First Size"), False, False)
            SharedLibrary.QnAHelpers.Filter(sourceWindowset.Dimensions("Look Second Size"), False, False)
            Dim baseLookDimensions As Dictionary(Of Integer, Dictionary(Of String, Dimension)) = PkLook.GetBaseLookDimensions(sourceWindowset)
            For Each baseLookKey As Integer In baseLookDimensions.Keys
                For Each currentDimension In baseLookDimensions(baseLookKey).Values
                    currentDimension.Visible = False
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns False without any change when the dimension or the ratio list is Nothing. Otherwise
    ''' it narrows the answers to the given ratios, validates the current answer and returns that
    ''' result, which callers use to decide whether to track or apply the answer. It then applies
    ''' standard filtering and leaves the dimension visible only when it is not locked.
    ''' </summary>
    Private Function LookRatioDimensionFiltering(ByVal ratioDimension As Dimension, ByVal ratios As List(Of Ratio)) As Boolean
        Dim result As Boolean = False
        If ratioDimension Is Nothing Then Return result
        If ratios Is Nothing Then Return result
        LookRatioAnswerFiltering(ratioDimension, ratios)
        result = SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(ratioDimension, SharedLibrary.IsNomenclatureBrand(Me))
        SharedLibrary.QnAHelpers.ApplyStandardFiltering(ratioDimension, Nothing)
        ratioDimension.Visible = Not ratioDimension.Locked
        Return result
    End Function


End Class
