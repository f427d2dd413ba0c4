' Fills in default values for an advanced drawing parametric (ADP) when it asks for them, handles
' its sub-unit add and remove and sync events, and copies the ADP's current values back onto a
' window. The default handler walks the requested dimensions and then the requested named
' properties in the order given. Some cases read values that earlier cases in the same pass may
' have just set, so request order can change the results. UpdateWindow looks up the window's ADP
' and then calls UWDimensions, UWQuestions and UWOther in that order. Those steps share only the
' ADP and the window passed in.
Imports System.Math
Imports ZALDETIA.CommonLibrary.GeneralMath
Imports WeltaRia

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits VSAPKLibrary

#Region "ADP Setup Logic"
  
    'DumpProperty dimension requests
    Protected Sub StileRailADPDefaultPropertiesRequested(ByVal e As AAdvacnedDrawingParametric.DefaultPropertyRequestedEventArgs)
        ' Each requested dimension is written straight onto the requesting ADP. Dimensions with no
        ' matching case, and a non-positive width or height in the cases that test for it, leave
        ' the current value untouched.
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <ADPDefaultPropertiesRequested> - Start")
        Dim ADP As AAdvacnedDrawingParametric = e.RequestingParametric
        ' Cases run in request order and can read earlier results. Height reads FaceDimension, and
        ' YAxis reads Height and Radius. So a request list of FaceDimension then Height gives
        ' Height 6, while the reverse order uses the old face value.
        For Each MyDim As ExtendedMeasurementTypes In e.RequestedDimensions
            Select Case MyDim
                Case ExtendedMeasurementTypes.Facing
                    ' Left is the default facing, which also sets which branch the XAxis case
                    ' takes if XAxis comes later in the list.
                    ADP.Facing = FacingTypes.Left
                Case ExtendedMeasurementTypes.HeadLength
                    ' Head length is based on the width, except for the IcrossH inclusive-crossbar
                    ' shape, which bases it on the face dimension.
                    Dim WindowWidth As Single = Convert.ToSingle(ADP.Width)
                    If ADP.Shape = ExtendedShapes.IcrossHDoorInclusiveCrossbar Then
                        WindowWidth = Convert.ToSingle(ADP.FaceDimension)
                    End If

                    If WindowWidth > 0 Then
                        ' The head length starts at 75% of the base value: a width of 10 gives
                        ' 7.5.
                        Dim HeadLengthVal As Single = WindowWidth * 0.75
                        ' Rounding up is applied only when the base is over 1 and the rounded
                        ' value stays below the base. Otherwise the plain 75% is kept, so a width
                        ' of 0.8 gives 0.6.
                        If WindowWidth > 1 Then
                            Dim RoundedValue As Single = GeneralMath.Round(HeadLengthVal, 1, GeneralMath.RoundDirection.Up)
                            If RoundedValue < WindowWidth Then
                                HeadLengthVal = RoundedValue
                            End If
                        End If

                        ADP.HeadLength = HeadLengthVal
                    End If
                Case ExtendedMeasurementTypes.ShortSide
                    Select Case ADP.Shape
                        Case ExtendedShapes.LeftTriangleWide
                            ' LeftTriangleWide always gets a short side of 4, whatever the height.
                            ADP.ShortSide = 4
                        Case Else
                            Dim WindowHeight As Single = Convert.ToSingle(ADP.Height)
                            If WindowHeight > 0 Then
                                ' Other shapes get 75% of the height, rounded up when the height
                                ' is over 1. Unlike head length, the rounded value is not checked
                                ' against the height.
                                Dim ShortSideVal As Single = WindowHeight * 0.75
                                If WindowHeight > 1 Then
                                    ShortSideVal = GeneralMath.Round(ShortSideVal, 1, GeneralMath.RoundDirection.Up)
                                End If
                                ADP.ShortSide = ShortSideVal
                            End If
                    End Select
                Case ExtendedMeasurementTypes.HorizontalDistance
                    ' The local is named WindowHeight but holds the width. The horizontal distance
                    ' is 25% of the width, so a width of 20 gives 5 before rounding up.
                    Dim WindowHeight As Single = Convert.ToSingle(ADP.Width)

                    If WindowHeight > 0 Then
                        Dim HorizontalDistanceVal As Single = WindowHeight * 0.25
                        If WindowHeight > 1 Then
                            HorizontalDistanceVal = GeneralMath.Round(HorizontalDistanceVal, 1, GeneralMath.RoundDirection.up)
                        End If

                        ADP.HorizontalDistance = HorizontalDistanceVal
                    End If
                Case ExtendedMeasurementTypes.Height
                    'Parametric default handles general
                    Select Case ADP.Shape
                        ' For ConfigurableFlattop the height is twice the face plus 2, so a face
                        ' of 6 gives 14. Every other shape takes the face dimension as its height.
                        Case ExtendedShapes.ConfigurableFlattop
                            ADP.Height = ADP.FaceDimension * 2 + 2
                        Case Else
                            ADP.Height = ADP.FaceDimension
                    End Select
                Case ExtendedMeasurementTypes.FaceDimension
                    ' The face dimension defaults to a fixed 6.
                    ADP.FaceDimension = 6
                Case ExtendedMeasurementTypes.Radius
                    ' For arch-like shape codes the radius is the circle fitted by
                    ' GetDefaultRadiusFromWidthHeight. Some codes use half the face or height as
                    ' the rise, some use the full value, and the rest use fixed numbers or
                    ' multiples of the width.
                    Select Case e.RequestingParametric.Shape
                        Case ExtendedShapes.TriangleWide
                            ADP.Radius = (ADP.FaceDimension + 1)
                        Case ExtendedShapes.RightTriangle
                            ADP.Radius = 9.5
                        Case ExtendedShapes.LeftTriangleWide
                            ADP.Radius = 4
                        Case 10001, 10021, 10002, 10003, 10013, 10022, 10011, 10012, 10092, 10093
                            ' The face dimension is preferred as the rise. The height is used only
                            ' when the face is zero or negative, and if both are non-positive the
                            ' radius is left unchanged.
                            Dim CalcHeight As Double = ADP.FaceDimension
                            If CalcHeight <= 0 Then
                                CalcHeight = ADP.Height
                            End If

                            If CalcHeight > 0 Then
                                CalcHeight = CalcHeight / 2 'Radius is half to this height
                                ADP.Radius = GetDefaultRadiusFromWidthHeight(ADP.Width, CalcHeight)
                            End If

                        Case 10033, 10032
                            ADP.Radius = ADP.Width * 2
                        Case 10081, 10061, 10062, 10063, 10073
                            ' For these codes the full face or height is used as the rise, not
                            ' half of it.
                            Dim CalcHeight As Double = ADP.FaceDimension
                            If CalcHeight <= 0 Then
                                CalcHeight = ADP.Height
                            End If

                            If CalcHeight > 0 Then
                                ADP.Radius = GetDefaultRadiusFromWidthHeight(ADP.Width, CalcHeight)
                            End If
                        Case ExtendedShapes.TrapezoidDoor
                            Dim CalcHeight As Double = ADP.FaceDimension
                            If CalcHeight <= 0 Then
                                CalcHeight = ADP.Height
                            End If

                            If CalcHeight > 0 Then
                                CalcHeight = CalcHeight / 2 'Radius is half to this height

                                'If hdistance of 0 get default
                                If ADP.HorizontalDistance <= 0 Then
                                    ADPDefaultPropertiesRequested(New AAdvacnedDrawingParametric.DefaultPropertyRequestedEventArgs(ADP, New ExtendedMeasurementTypes() {ExtendedMeasurementTypes.HorizontalDistance}))
                                End If


                                ' The arch spans the width minus the horizontal distance on both
                                ' sides: a width of 20 with a distance of 5 gives 10. A negative
                                ' result leaves the radius unchanged.
                                Dim calculatedWidth As Double = ADP.Width - ADP.HorizontalDistance - ADP.HorizontalDistance
                                If calculatedWidth >= 0 Then
                                    ADP.Radius = GetDefaultRadiusFromWidthHeight(calculatedWidth, CalcHeight)
                                End If
                            End If
                        Case ExtendedShapes.PentagonB
                            ' PentagonB's radius is the distance from the origin to the point
                            ' (width/2, face/2). A width of 8 and a face of 6 give (4, 3) and a
                            ' radius of 5.
                            Dim pointB As New System.Drawing.PointF(Convert.ToSingle(ADP.Width / 2), Convert.ToSingle(ADP.FaceDimension / 2))
                            ADP.Radius = System.Math.Sqrt(pointB.X * pointB.X + pointB.Y * pointB.Y)
                        Case Else
                            ' Any shape not listed above gets a radius equal to its width.
                            ADP.Radius = ADP.Width
                    End Select

                Case ExtendedMeasurementTypes.XAxis
                    ' For left facing the axis sits at the right edge (StartX + Width). For right
                    ' facing it sits at StartX. Any other facing leaves XAxis unchanged.
                    Select Case ADP.Facing
                        Case FacingTypes.Left
                            ADP.XAxis = ADP.StartX + ADP.Width
                        Case FacingTypes.Right
                            ADP.XAxis = ADP.StartX
                    End Select
                Case ExtendedMeasurementTypes.YAxis
                    ' With StartY 0, Height 40 and Radius 12 the Y axis is 40 - 12 - 10 = 18.
                    ' Because it reads Height and Radius, it depends on whether those were set
                    ' earlier in this pass.
                    ADP.YAxis = ADP.StartY + ADP.Height - ADP.Radius - 10
                Case ExtendedMeasurementTypes.TallSide
                    ADP.TallSide = ADP.Height
            End Select

        Next

        ' Named properties apply only to a ClippedCornersConfigurationParametric and are ignored
        ' for other ADPs. Each corner value is a quarter of the smaller side: width 40 and height
        ' 20 give 5. When width and height are equal the width is used.
        For Each thisProperty As String In e.RequestedProperties
            Select Case thisProperty
                Case "CornerWidth"
                    If TypeOf ADP Is ClippedCornersConfigurationParametric Then
                        If ADP.Width > ADP.Height Then
                            DirectCast(ADP, ClippedCornersConfigurationParametric).CornerWidth = ADP.Height / 4
                        Else
                            DirectCast(ADP, ClippedCornersConfigurationParametric).CornerWidth = ADP.Width / 4
                        End If
                    End If
                Case "CornerHeight"
                    If TypeOf ADP Is ClippedCornersConfigurationParametric Then
                        If ADP.Width > ADP.Height Then
                            DirectCast(ADP, ClippedCornersConfigurationParametric).CornerHeight = ADP.Height / 4
                        Else
                            DirectCast(ADP, ClippedCornersConfigurationParametric).CornerHeight = ADP.Width / 4
                        End If
                    End If
                Case "CornerRadius"
                    If TypeOf ADP Is ClippedCornersConfigurationParametric Then
                        If ADP.Width > ADP.Height Then
                            DirectCast(ADP, ClippedCornersConfigurationParametric).CornerRadius = ADP.Height / 4
                        Else
                            DirectCast(ADP, ClippedCornersConfigurationParametric).CornerRadius = ADP.Width / 4
                        End If
                    End If
            End Select
        Next
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <ADPDefaultPropertiesRequested> - End")
    End Sub

    Protected Sub ShapeSpecifcADPDefaultPropertiesRequested(ByVal e As AAdvacnedDrawingParametric.DefaultPropertyRequestedEventArgs)
        ' Handles only MinorRadius, and only for the listed arch and cross shapes. Every other
        ' dimension or shape passes through untouched.
        Dim ADP As AAdvacnedDrawingParametric = e.RequestingParametric
        For Each MyDim As ExtendedMeasurementTypes In e.RequestedDimensions
            Select Case MyDim
                Case ExtendedMeasurementTypes.MinorRadius
                    Select Case ADP.Shape
                        Case ExtendedShapes.SquareArch, ExtendedShapes.RectangularArch, 2101, 2100, ExtendedShapes.CrossSquared, 1301
                            ' An ellipse is built from the sub-axis lengths only when both width
                            ' and height are positive. Its X-axis radius is kept only if the
                            ' calculator reports the ellipse as valid, so an invalid fit leaves
                            ' MinorRadius as it was.
                            If ADP.Width > 0 AndAlso ADP.Height > 0 Then
                                Dim nEllipse As New SharedLibrary.MathHelpers.EllipseCalculator(SharedLibrary.MathHelpers.EllipseCalculator.GetSubXAxisLength(ADP, 0), SharedLibrary.MathHelpers.EllipseCalculator.GetSubYAxisLength(ADP), 0, False)
                                If nEllipse.IsValid Then
                                    ADP.MinorRadius = nEllipse.XAxisRadius
                                End If
                            End If
                    End Select
            End Select

        Next
    End Sub

    Private Function GetDefaultRadiusFromWidthHeight(ByVal Width As Double, ByVal Height As Double) As Double
        ' The three points are the two ends of a chord of length Width on the base line and the
        ' apex at Height above its middle. A circle through them has radius (W²/4 + H²) / (2H): a
        ' width of 20 and a rise of 5 give (100 + 25) / 10 = 12.5.
        Dim radCalc As New RadiusComponent

        Dim midBottom As New PointD(0, 0)
        Dim startPoint As New PointD(Width, 0)
        Dim midTop As New PointD(Width / 2, Height)

        radCalc.CalculateFromStartPointEndPointMidPoint(midBottom, startPoint, midTop)

        Return radCalc.Radius
    End Function

    'SyncToWindowRequested
    Protected Overridable Sub ADPSyncToWindowRequested(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.SyncToWindowRequestedEventArgs)
        'Sync ADP to assigned, rest happens via subsequent events
        DirectCast(sender, AAdvacnedDrawingParametric).SyncToAssigned()
    End Sub

    'SubParametricAdded
    Protected Overridable Sub ADPSubParametricAdded(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.SubParametricAddedEventArgs)
        'Add generic sub unit to window based on new ADP
        Try
            ' Sub-unit creation is delegated by name to function 205, "CreateNewSubUnitFromADP" in
            ' "WindowsetInitialSetup", with the new and parent parametric as arguments. Handled is
            ' set only if that call returns normally.
            LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "CreateNewSubUnitFromADP", New System.Object() {e.NewParametric, e.ParentParametric})
            'Don't let base sub part logic run
            e.Handled = True
        Catch ex As Exception
            ' Any failure is rethrown with the original exception kept as the inner exception.
            ' Handled stays unset, so the caller sees the error rather than a handled event.
            Throw New Exception("An error occurred with the ADP sub unit creation logic.", ex)
        End Try
    End Sub

    'SubParametricRemoved
    Protected Overridable Sub ADPSubParametricRemoved(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.SubParametricAddedEventArgs)
        'Remove sub unit
        If e.ParentParametric.AssignedWindow IsNot Nothing Then
            ' Removes the child's assigned window from the parent window's sub units. When the
            ' parent has no assigned window, nothing is removed and the event stays unhandled.
            e.ParentParametric.AssignedWindow.SubUnits.Remove(e.NewParametric.AssignedWindow)
            e.Handled = True
        End If
    End Sub

    'ValidationErrorOccured
    Protected Overridable Sub ADPValidationErrorOccured(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.ValidationErrorOccuredEventArgs)

    End Sub
#End Region

    

#Region "ADP Sync Related Events"
    'ResettingPropertyBindings
    Protected Overridable Sub ADPResettingPropertyBindings(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.ResettingSyncEventArgs)

    End Sub

    'Sync Related events
    Protected Overridable Sub ADPSyncingFromAssignedDimension(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.DimensionSyncEventArgs)

    End Sub

    ''' <summary>
    ''' The empty overridable handlers in this region do nothing here. Derived classes can override
    ''' them to change how individual dimensions, questions and other values sync.
    ''' </summary>
    Protected Overridable Sub ADPSyncingFromAssignedQuestion(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.QuestionSyncEventArgs)

    End Sub

    Protected Overridable Sub ADPSyncingToAssignedDimension(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.DimensionSyncEventArgs)

    End Sub

    Protected Overridable Sub ADPSyncingToAssignedQuestion(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.QuestionSyncEventArgs)

    End Sub

    Protected Overridable Sub ADPSyncingToAssignedOther(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.OtherSyncEventArgs)
        ' Only "Tip-to-Tip Offsets" is marked handled here. Any other property name is left for
        ' the default sync logic.
        Select Case e.PropertyName
            Case "Tip-to-Tip Offsets"
                'No sync logic needed, handled via Windowset.sync
                e.Handled = True
        End Select
    End Sub

    Protected Overridable Sub ADPDeterminingSyncingRequiredForDimension(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.DeterminingDimensionSyncRequiredEventArgs)

    End Sub

    Protected Overridable Sub ADPDeterminingSyncingRequiredForQuestion(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.DeterminingQuestionSyncRequiredEventArgs)

    End Sub

    Protected Overridable Sub ADPSyncingFromAssignedOther(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.OtherSyncEventArgs)

    End Sub

    Protected Overridable Sub ADPDeterminingSyncingRequiredForOther(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.DeterminingOtherSyncRequiredEventArgs)

    End Sub
#End Region

    Public Overridable Function GetClipperInfo(ByVal adp As AAdvacnedDrawingParametric) As PkGeometry.ClipperScaleData
        ' A new ClipperScaleData is built from DataAccess on every call, and the ADP passed in is
        ' not read.
        Dim returnClipInfo As New PkGeometry.ClipperScaleData(DataAccess)

        Return returnClipInfo
    End Function

    Public Sub UpdateWindow(window As ParadigmPlus.AWindow)

        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <UpdateWindow> - Start", SharedLibrary.StatusReportingHelpers.GenerateDetailedWindowTemplateInformation(window))

        ' A window without an ADP returns at once, without writing the end log line or touching
        ' the window.
        Dim ADP As AAdvacnedDrawingParametric = SharedLibrary.GetADP(window)
        If ADP Is Nothing Then Exit Sub

        ' Dimensions are copied first, then questions, then other values, all from the same ADP
        ' onto the same window.
        UWDimensions(ADP, window)
        UWQuestions(ADP, window)
        UWOther(ADP, window)

        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <UpdateWindow> - End")
        Return
    End Sub

    Protected Overridable Sub UWDimensions(ByVal ADP As AAdvacnedDrawingParametric, ByVal window As AWindow)
        Dim dimTemp As Dimension

        ' The shape is copied only when the ADP has a non-zero shape that differs from the
        ' window's. Even then it is copied only for windows whose sub-unit type is NotSpecified or
        ' WindowPanel.
        If ADP.Shape <> 0 And ADP.Shape <> window.Shape Then
            Select Case window.SubUnitType
                Case SubUnitTypes.NotSpecified, SubUnitTypes.WindowPanel
                    'Changing shape for ADPs can lead to H/D placement issues,
                    'so currently the intent is to only allow the sub unit of the apropriate ADPs
                    'or the original window to change shape.
                    FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat, New Object() {"Shape", window.Shape, ADP.Shape}, window, "UWDimensions")
                    window.Shape = ADP.Shape
            End Select
        End If

        'Update Window based on ADP
        If window.Dimensions Is Nothing Then Exit Sub

        'Width
        dimTemp = window.Dimensions.FindByType(MeasurementTypes.Width)
        If dimTemp IsNot Nothing Then
            ' Each ADP value is written only if the window has that dimension. Doubles are
            ' narrowed to Single, and a trace line is written only when the old and new values
            ' differ by more than 0.001.
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso Not EqualWithinTolerance(dimTemp.Value, ADP.Width, 0.001), SnRTraceInfoFormat, New Object() {"Width", dimTemp.Value, ADP.Width}, window, "UWDimensions")
            dimTemp.SetValueAndAnsweredBy(Convert.ToSingle(ADP.Width), AnsweredBy.ADP)

            'sync to call size
            Dim CallWidth As Dimension = window.Dimensions.FindByType(MeasurementTypes.CallWidth)
            ' The size is synced to the call size only when a call-width dimension exists and its
            ' value is not negative. The same rule holds for height and face below.
            If CallWidth IsNot Nothing AndAlso CallWidth.Value >= 0 Then
                SharedLibrary.QnAHelpers.SyncSizeToCallSize(window, dimTemp, CallWidth)
            End If
        End If

        'Height 
        dimTemp = window.Dimensions.FindByType(MeasurementTypes.Height)
        If dimTemp IsNot Nothing Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso Not EqualWithinTolerance(dimTemp.Value, ADP.Height, 0.001), SnRTraceInfoFormat, New Object() {"Height", dimTemp.Value, ADP.Height}, window, "UWDimensions")
            dimTemp.SetValueAndAnsweredBy(Convert.ToSingle(ADP.Height), AnsweredBy.ADP)

            'sync to call Size
            Dim CallHeight As Dimension = window.Dimensions.FindByType(MeasurementTypes.CallHeight)
            If CallHeight IsNot Nothing AndAlso CallHeight.Value >= 0 Then
                SharedLibrary.QnAHelpers.SyncSizeToCallSize(window, dimTemp, CallHeight)
            End If
        End If

        'Face
        dimTemp = window.Dimensions.FindByType(MeasurementTypes.FaceDimension)
        If dimTemp IsNot Nothing Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso Not EqualWithinTolerance(dimTemp.Value, ADP.FaceDimension, 0.001), SnRTraceInfoFormat, New Object() {"Face", dimTemp.Value, ADP.FaceDimension}, window, "UWDimensions")
            dimTemp.SetValueAndAnsweredBy(Convert.ToSingle(ADP.FaceDimension), AnsweredBy.ADP)

            'sync to call size
            Dim CallFace As Dimension = window.Dimensions.FindByType(MeasurementTypes.CallFace)
            If CallFace IsNot Nothing AndAlso CallFace.Value >= 0 Then
                SharedLibrary.QnAHelpers.SyncSizeToCallSize(window, dimTemp, CallFace)
            End If
        End If

        'ShortSide
        dimTemp = window.Dimensions.FindByType(MeasurementTypes.ShortSide)
        If dimTemp IsNot Nothing Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso Not EqualWithinTolerance(dimTemp.Value, ADP.ShortSide, 0.001), SnRTraceInfoFormat, New Object() {"ShortSide", dimTemp.Value, ADP.ShortSide}, window, "UWDimensions")
            ' Short side, head length, radius, minor radius and horizontal distance are copied
            ' without any call-size sync.
            dimTemp.SetValueAndAnsweredBy(Convert.ToSingle(ADP.ShortSide), AnsweredBy.ADP)
        End If

        'HeadLength
        dimTemp = window.Dimensions.FindByType(MeasurementTypes.HeadLength)
        If dimTemp IsNot Nothing Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso Not EqualWithinTolerance(dimTemp.Value, ADP.HeadLength, 0.001), SnRTraceInfoFormat, New Object() {"HeadLength", dimTemp.Value, ADP.HeadLength}, window, "UWDimensions")
            dimTemp.SetValueAndAnsweredBy(Convert.ToSingle(ADP.HeadLength), AnsweredBy.ADP)
        End If

        'Radius
        dimTemp = window.Dimensions.FindByType(MeasurementTypes.Radius)
        If dimTemp IsNot Nothing Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso Not EqualWithinTolerance(dimTemp.Value, ADP.Radius, 0.001), SnRTraceInfoFormat, New Object() {"Radius", dimTemp.Value, ADP.Radius}, window, "UWDimensions")
            dimTemp.SetValueAndAnsweredBy(Convert.ToSingle(ADP.Radius), AnsweredBy.ADP)
        End If

        'MinorRadius
        dimTemp = window.Dimensions.FindByType(MeasurementTypes.MinorRadius)
        If dimTemp IsNot Nothing Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso Not EqualWithinTolerance(dimTemp.Value, ADP.MinorRadius, 0.001), SnRTraceInfoFormat, New Object() {"MinorRadius", dimTemp.Value, ADP.MinorRadius}, window, "UWDimensions")
            dimTemp.SetValueAndAnsweredBy(Convert.ToSingle(ADP.MinorRadius), AnsweredBy.ADP)
        End If

        'HorizontalDistance
        dimTemp = window.Dimensions.FindByType(MeasurementTypes.HorizontalDistance)
        If dimTemp IsNot Nothing Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso Not EqualWithinTolerance(dimTemp.Value, ADP.HorizontalDistance, 0.001), SnRTraceInfoFormat, New Object() {"HorizontalDistance", dimTemp.Value, ADP.HorizontalDistance}, window, "UWDimensions")
            dimTemp.SetValueAndAnsweredBy(Convert.ToSingle(ADP.HorizontalDistance), AnsweredBy.ADP)
        End If

        'Changing facing for ADPs can lead to H/D placement issues,
        'so currently the intent is to only allow the original window to change facing.
        FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso window.Facing <> ADP.Facing, SnRTraceInfoFormat, New Object() {"Facing", window.Facing, ADP.Facing}, window, "UWDimensions")
        ' The window's facing is always overwritten from the ADP. The facing dimension, if
        ' present, then picks the matching answer by name.
        window.Facing = ADP.Facing
        Dim dFacing As Dimension = window.Dimensions.FindByType(MeasurementTypes.Facing)
        If dFacing IsNot Nothing Then
            Select Case ADP.Facing
                Case FacingTypes.Left
                    dFacing.SetCurrentAnswerAndAnsweredBy(dFacing.Answers("Left"), AnsweredBy.ADP)

                Case FacingTypes.Right
                    dFacing.SetCurrentAnswerAndAnsweredBy(dFacing.Answers("Right"), AnsweredBy.ADP)
                Case Else
                    ' Any facing other than Left or Right selects the "NotSupported" answer.
                    dFacing.SetCurrentAnswerAndAnsweredBy(dFacing.Answers("NotSupported"), AnsweredBy.ADP)
            End Select
        End If

        dimTemp = window.Dimensions.FindByType(MeasurementTypes.Location)
        If dimTemp IsNot Nothing Then
            Select Case window.SubUnitType
                ' For panel and side-panel sub units the ADP is assumed to be an
                ' AStileAndRailPanelParametric. Its position is written to Location only when it
                ' differs from the current value.
                Case SubUnitTypes.Panel, SubUnitTypes.RIGHTSIDEPANEL, SubUnitTypes.LEFTSIDEPANEL
                    Dim ADPasStileRailPanel As AStileAndRailPanelParametric = ADP
                    If dimTemp.Value <> CSng(ADPasStileRailPanel.Position) Then
                        FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose, SnRTraceInfoFormat, New Object() {"Location", dimTemp.Value, ADPasStileRailPanel.Position}, window, "UWDimensions")
                        dimTemp.SetValueAndAnsweredBy(CSng(ADPasStileRailPanel.Position), AnsweredBy.ADP)
                    End If
            End Select
        End If

        dimTemp = window.Dimensions.FindByType(MeasurementTypes.LocationEntry)
        If dimTemp IsNot Nothing Then
            ' TryCast leaves the value Nothing for other ADP types, in which case LocationEntry is
            ' left as it is. A fixed position selects the "Custom" answer and any other selects
            ' "Standard".
            Dim ADPasStileRailPanel As AStileAndRailPanelParametric = TryCast(ADP, AStileAndRailPanelParametric)
            If ADPasStileRailPanel IsNot Nothing Then 'It's possible that Dimensions on the sub unit change but ADP does not
                If ADPasStileRailPanel.FixedPosition Then
                    FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso dimTemp.CurrentAnswerBackendName <> "Custom", SnRTraceInfoFormat, New Object() {"LocationEntry", dimTemp.Value, "Custom"}, window, "UWDimensions")
                    dimTemp.SetCurrentAnswerAndAnsweredBy(dimTemp.Answers("Custom"), AnsweredBy.ADP)
                Else
                    FenmeroTrace.WriteLineIf(FenmeroTrace.StileAndRail.TraceVerbose AndAlso dimTemp.CurrentAnswerBackendName <> "Standard", SnRTraceInfoFormat, New Object() {"LocationEntry", dimTemp.Value, "Standard"}, window, "UWDimensions")
                    dimTemp.SetCurrentAnswerAndAnsweredBy(dimTemp.Answers("Standard"), AnsweredBy.ADP)
                End If
            End If
        End If

    End Sub

End Class
