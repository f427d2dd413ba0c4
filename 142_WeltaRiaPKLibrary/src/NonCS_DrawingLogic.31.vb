Imports DorroTo.RenderControl.Primes
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Drawing.Drawing2D
Imports WeltaRia.DataAccessInterface.DataAccessInterfaceEnumerations
Imports WeltaRia.CommonLibrary
Imports WeltaRia.DrawingCommonLibrary.CLMath


Partial Public Class NonCS_DrawingLogic
Inherits VSAPKLibrary

#Region "Top Down"
    ''' <summary>
    ''' Fills MultiPanelDrawingInfo from the first window set and window. When either collection is
    ''' empty, only LayerName is set.
    ''' </summary>
    Public Overridable Sub GetTopDownDrawingInfo(ByVal SourceCommon As MIREVELCommon, ByRef MultiPanelDrawingInfo As TopDownDrawingMultiPanelSettings)
        'Description: Top down is drawn for single and multi panel. This sub is required to get the layer name and, if for a multiPanelUnit, what type of operation and the panel offsets
        'Catawiki: 1315
        'Location: \Top_Down\
        'Function_Group: Drawing Logic
        MultiPanelDrawingInfo.LayerName = "Top Down"

        If SourceCommon.WindowSets.Count > 0 AndAlso SourceCommon.Windows.Count > 0 Then
            Dim aWindowSet As AWindowset = SourceCommon.WindowSets.Item(0)
            Dim aWindow As AWindow = SourceCommon.Windows.Item(0)
            ' -1 marks a missing dimension so the window width can be used instead.
            MultiPanelDrawingInfo.OATrackLength = aWindowSet.Dimensions.GetDimensionValue("Overall Track Length", -1.0F)
            If MultiPanelDrawingInfo.OATrackLength < 0 Then
                MultiPanelDrawingInfo.OATrackLength = aWindow.Width()
            End If
            Dim aQuestion As Question = aWindow.QuestionGroups.FindQuestion("Number of Tracks")
            If aQuestion IsNot Nothing Then
                MultiPanelDrawingInfo.TrackCount = aQuestion.CurrentFloatValue
            End If
            Dim bQuestion As Question = aWindow.QuestionGroups.FindQuestion("Number of Panels")
            If bQuestion IsNot Nothing Then
                MultiPanelDrawingInfo.PanelCount = bQuestion.CurrentFloatValue
            End If
            Dim cQuestion As Question = aWindow.QuestionGroups.FindQuestion("Panel Operation")
            Dim DrawingInfoCache As New DrawingInformation
            ' A cached Panel Operation takes precedence over the question's answer. The question
            ' is used only when the cache gives an empty value.
            If SharedLibrary.TryGetDrawingInfoCache(SharedLibrary.GetMainWindow(aWindow), DrawingInfoCache) Then
                MultiPanelDrawingInfo.Operation = DrawingInfoCache.Parameters.GetStringValue("Panel Operation", String.Empty)
            End If

            If MultiPanelDrawingInfo.Operation.Length <= 0 Then
                If cQuestion IsNot Nothing Then
                    MultiPanelDrawingInfo.Operation = cQuestion.CurrentAnswerBackendName()
                End If
            End If
            ' The drawing code only recognises "-" as the stack separator.
            If MultiPanelDrawingInfo.Operation.Contains("|") Then
                MultiPanelDrawingInfo.Operation = MultiPanelDrawingInfo.Operation.Replace("|", "-")
            End If
            Dim dQuestion As Question = aWindow.QuestionGroups.FindQuestion("Panel Stacking")
            If dQuestion IsNot Nothing Then
                Select Case dQuestion.CurrentAnswerBackendName()
                    Case "Standard"
                        MultiPanelDrawingInfo.PanelStacking = PanelStacking.Standard
                    Case "Reversed"
                        MultiPanelDrawingInfo.PanelStacking = PanelStacking.Reversed
                End Select
            End If
            Dim panelLayerCount As Integer = 0
            For Each panelLayer As LayerContainer In aWindow.oPC.oLayers
                ' The pattern is not anchored at the start, so any layer name ending in "Panel"
                ' plus digits counts here. The drawing step looks widths up by the exact name
                ' "Panel N".
                If Regex.IsMatch(panelLayer.sLayerName, "Panel \d+$") Then
                    panelLayerCount += 1
                    MultiPanelDrawingInfo.PanelWidth.Add(panelLayer.sLayerName, panelLayer.Limits.Width)
                    MultiPanelDrawingInfo.PanelOffsets.Add(String.Format("{0} StartX", panelLayer.sLayerName), panelLayer.Limits.X)
                End If
            Next
            ' Zeroing PanelCount makes the panel-count check in DrawMultiPanelTopDown fail for any
            ' non-empty operation, so the top-down view is not drawn.
            If panelLayerCount <> MultiPanelDrawingInfo.PanelCount Then
                MultiPanelDrawingInfo.PanelCount = 0
            End If

            'Top Down get the dimension line gap value
            Dim DimensionLineGap As Single = System.Convert.ToSingle(SharedLibrary.GetDimensionLineGapValue(aWindowSet.Windows))
            ' DrawMultiPanelTopDown reads this key directly, so it must be added before that sub
            ' runs.
            MultiPanelDrawingInfo.PanelOffsets.Add("DimensionLineGap", DimensionLineGap)
        End If

    End Sub
    Public Overridable Sub DrawMultiPanelTopDown(ByVal SourceCommon As MIREVELCommon, ByRef MultiPanelDrawingInfo As TopDownDrawingMultiPanelSettings)
        'Description: This draws the different kinds of operations for top down
        'Catawiki: 1315
        'Location: \Top_Down\
        'Function_Group: Drawing Logic
        If SourceCommon.WindowSets.Count > 0 AndAlso SourceCommon.Windows.Count > 0 Then
            Dim aWindow As AWindow = SourceCommon.Windows.Item(0)
            ' Each non-dash character of Operation stands for one panel. A mismatch, including the
            ' zeroed PanelCount from GetTopDownDrawingInfo, leaves the layer undrawn.
            If MultiPanelDrawingInfo.Operation.Replace("-", "").Length <> MultiPanelDrawingInfo.PanelCount Then
                Exit Sub
            End If

            Dim newLayer As New LayerContainer(MultiPanelDrawingInfo.LayerName)
            Dim DimensionLineGap As Single = MultiPanelDrawingInfo.PanelOffsets("DimensionLineGap")
            Dim TrackRunHeight As Single = 4
            ' VB is case-insensitive, so OriginY below is this same variable. With a gap of 6, the
            ' track lines fall at y = -8, -12, -16 and so on.
            Dim Originy As Single = CSng(-(TrackRunHeight / 2) - DimensionLineGap)
            ' Longest run of panels between dashes. Each panel in a stack needs its own track.
            Dim maxNumber As Integer = (From stack As String In MultiPanelDrawingInfo.Operation.Split("-".ToCharArray()) Select stack.Length).Max

            'create the track runs
            For iTracks As Integer = 0 To Convert.ToInt32(MultiPanelDrawingInfo.TrackCount) - 1
                ' Each track line runs from x = 0 to the overall track length.
                newLayer.AddPrime(New DrawLine(0 + CSng(0), _
                                               CSng(OriginY), _
                                               0 + CSng(MultiPanelDrawingInfo.OATrackLength), _
                                               CSng(OriginY), _
                                               0.1F, Color.Black, 1S))
                OriginY -= TrackRunHeight
            Next

            'create the outline of the panels based off of the TrackRunHeight
            Dim TempSegmentListList As New List(Of ParadigmPlus.SegmentList)
            For paneliter As Integer = 0 To Convert.ToInt32(MultiPanelDrawingInfo.PanelCount) - 1
                Dim thisPanelWidth As Single
                ' Any panel without a width or start offset ends the sub before AddLayer, so no
                ' partial layer is added.
                If Not MultiPanelDrawingInfo.PanelWidth.TryGetValue(String.Format("Panel {0}", paneliter + 1), thisPanelWidth) Then
                    Exit Sub
                End If
                Dim thisPanelOffset As Single
                If Not MultiPanelDrawingInfo.PanelOffsets.TryGetValue(String.Format("Panel {0} StartX", paneliter + 1), thisPanelOffset) Then
                    Exit Sub
                End If
                TempSegmentListList.Add(DrawRectangleSegments(thisPanelOffset, CSng(0), thisPanelWidth, TrackRunHeight))
            Next

            'shift the existing segment list down to the right place
            If MultiPanelDrawingInfo.TrackCount > 0 AndAlso MultiPanelDrawingInfo.TrackCount < maxNumber Then
                Exit Sub
            End If
            Dim TrackNumbers As List(Of Integer) = MultiPanelTrackNumbers(MultiPanelDrawingInfo, maxNumber)

            If TrackNumbers.Count <> MultiPanelDrawingInfo.PanelCount Then
                Exit Sub
            End If

            For iTrack As Integer = 0 To TrackNumbers.Count - 1
                ' TempSegmentListList and TrackNumbers share the panel index, so the two lists
                ' must be built in the same panel order.
                Dim FinalSegments As ParadigmPlus.SegmentList = TempSegmentListList(iTrack)
                ' Moves the panel down by the gap plus one track height per track number. With a
                ' gap of 6, track 1 is shifted by -10 and track 2 by -14.
                FinalSegments = MoveSegmentList(CSng(0), -DimensionLineGap - (TrackRunHeight * TrackNumbers(iTrack)), FinalSegments)

                For Each P As ParadigmPlus.ISegment In FinalSegments
                    Dim Line As ParadigmPlus.LineSegment = CType(P, ParadigmPlus.LineSegment)
                    newLayer.AddPrime(New DrawLine(Line.StartX, Line.StartY, Line.EndX, Line.EndY, 0.1F, Color.Black, 0S))
                Next
            Next

            ' The layer is added only when every check above has passed.
            SourceCommon.oPC.AddLayer(newLayer)
        End If
    End Sub
    ''' <summary>
    ''' Gives each panel, in operation order, a 1-based track number. With Standard stacking,
    ''' "XO-OX" gives 1, 2, 2, 1.
    ''' </summary>
    Private Function MultiPanelTrackNumbers(ByVal multiPanelDrawingInfo As TopDownDrawingMultiPanelSettings, ByVal minimumNumberOfTracks As Integer) As List(Of Integer)
        ' The argument is only an initial capacity. The list is still empty here.
        Dim TrackNumbers As New List(Of Integer)(Convert.ToInt32(multiPanelDrawingInfo.PanelCount))
        Dim OperationInChar As Char() = multiPanelDrawingInfo.Operation.ToCharArray()
        Dim CurrentPanelStack As Integer
        Dim OperationCounter As Integer = 0
        Dim isReversed As Boolean = False
        Dim TrackCount As Integer = 0

        For iPanel As Integer = 0 To Convert.ToInt32(multiPanelDrawingInfo.PanelCount) - 1
            ' A dash is skipped before reading the panel's character. Only one dash is skipped per
            ' panel.
            If CStr(OperationInChar(OperationCounter)) = "-" Then
                OperationCounter += 1
            End If

            Select Case multiPanelDrawingInfo.PanelStacking
                Case PanelStacking.Standard
                    If iPanel = 0 Then
                        TrackCount = 1
                    ElseIf CStr(OperationInChar(OperationCounter - 1)) = "-" Then
                        isReversed = True
                    Else
                        TrackCount += CInt(IIf(isReversed, -1, 1))
                    End If
                Case PanelStacking.Reversed
                    If iPanel = 0 Then
                        ' Reversed stacking starts on the highest track, which is the longest
                        ' stack length passed in as minimumNumberOfTracks.
                        TrackCount = minimumNumberOfTracks
                    ElseIf CStr(OperationInChar(OperationCounter - 1)) = "-" Then
                        isReversed = True
                    Else
                        TrackCount += CInt(IIf(isReversed, 1, -1))
                    End If
            End Select

            TrackNumbers.Add(TrackCount)
            ' Moves past this panel's character. A dash, if present, is handled at the top of the
            ' next pass.
            OperationCounter += 1 'increment for the panel
        Next

        ' Shifts every track number so the smallest becomes 1. For example, Standard stacking with
        ' "X-XXX" gives 1, 1, 0, -1, and adding Abs(-1) + 1 = 2 turns that into 3, 3, 2, 1.
        If TrackNumbers.Count = 0 Then
            Return TrackNumbers
        End If
        Dim MinTrackNumber As Integer = TrackNumbers.Min()
        If MinTrackNumber < 1 Then
            MinTrackNumber = Abs(MinTrackNumber) + 1
            For iTrack As Integer = 0 To TrackNumbers.Count - 1
                TrackNumbers(iTrack) += MinTrackNumber
            Next
        ElseIf MinTrackNumber > 1 Then
            MinTrackNumber -= 1
            For iTrack As Integer = 0 To TrackNumbers.Count - 1
                TrackNumbers(iTrack) -= MinTrackNumber
            Next
        End If

        Return TrackNumbers
    End Function
    ''' <summary>
    ''' Passes False as the shared routine's last argument, which the description names ISBOM.
    ''' </summary>
    Public Overridable Function CalculateArea(ByVal unit As WeltaRia.AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        'Description: Shared Function CalculateArea(ByVal unit As WeltaRia.AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single, ByVal ISBOM As Boolean) As Single
        'Catawiki: 1422
        'Location: \PK2\
        'Function_Group: Area
        Return SharedLibrary.CalculateArea(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, False)
    End Function
    Public Overridable Function CalculateUnitedInch(ByVal unit As WeltaRia.AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        'Description: Shared Function CalculateUnitedInch(ByVal unit As WeltaRia.AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        'Location: \PK2\
        'Function_Group: United Inch
        Return SharedLibrary.CalculateUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function
    Public Overridable Function CalculateRadiusUnitedInch(ByVal unit As WeltaRia.AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        'Description: Shared Function CalculateRadiusUnitedInch(ByVal unit As WeltaRia.AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        'Location: \PK2\
        'Function_Group: Radius Inches
        Return SharedLibrary.CalculateRadiusUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function
    Public Overridable Function CalculateDiagonal(ByVal unit As WeltaRia.AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        'Description: Function CalculateDiagonal(ByVal unit As WeltaRia.AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        'Catawiki: 1457
        'Location: \PK2\
        'Function_Group: Diagonal
        Return SharedLibrary.CalculateDiagonal(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function
    Public Overridable Function CalculateOtherCustomCalculation(ByVal unit As WeltaRia.AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single, ByVal BackendName As String) As Single
        'Description: Function CalculateOtherCustomCalculation(ByVal unit As WeltaRia.AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single, ByVal BackendName As String) As Single
        'Catawiki: 1677
        'Location: \PK2\
        'Function_Group: Custom_Calculations

        Return SharedLibrary.CalculateOtherCustomCalculation(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, BackendName)
    End Function
#End Region

End Class
