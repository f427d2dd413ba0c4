' Describes a dimension annotation for one target component and turns it into draw items. Each
' property setter raises PropertyChanged only when the value really changes. DrawMe shifts the
' target sideways by Offset and adds end ticks. It centres rotated text on the midpoint and builds
' the text's rotated box as a four-line shape. It then splits the dimension line where it crosses
' that box. Alternate pieces go to the returned visible items and to the ByRef hidden list.
' DimensionComponent is the concrete type with no behaviour of its own.
Imports DorroTo.RenderControl
Imports WeltaRia.DataAccessInterface
Imports System.ComponentModel
Imports System.Drawing

Public MustInherit Class ADimensionComponent
    Implements IDimensionComponent, INotifyPropertyChanged

    Private oTargetComponent As IComponent = Nothing

    Private oReportType As DimensionReportingTypes = PKLibrary.DimensionReportingTypes.Length
    Private oTextOrientation As DimensionTextOrientations = PKLibrary.DimensionTextOrientations.MatchAngle
    Private sText As String = String.Empty
    Private dOffset As Double = 0.0
    Private fFontSize As Single = 10.0F
    Private sFontFamily As String = "Arial"
    Private iFontStyle As Integer = 0
    Private oDimensionColor As Color = Color.White

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New()

    End Sub
    Public Sub New(ByVal NewTargetComponent As IComponent)
        Me.New()
        TargetComponent = NewTargetComponent
    End Sub

    Public Property TargetComponent() As IComponent Implements IDimensionComponent.TargetComponent
        Get
            Return oTargetComponent
        End Get
        Set(ByVal value As IComponent)
            ' Compares by reference, so assigning the same instance again raises no event.
            If Not oTargetComponent Is value Then
                oTargetComponent = value
                OnPropertyChanged("TargetComponent")
            End If
        End Set
    End Property
    Public Property ReportType() As DimensionReportingTypes Implements IDimensionComponent.ReportType
        Get
            Return oReportType
        End Get
        Set(ByVal value As DimensionReportingTypes)
            If oReportType <> value Then
                oReportType = value
                OnPropertyChanged("ReportType")
            End If
        End Set
    End Property
    Public Property TextOrientation() As DimensionTextOrientations Implements IDimensionComponent.TextOrientation
        Get
            Return oTextOrientation
        End Get
        Set(ByVal value As DimensionTextOrientations)
            If oTextOrientation <> value Then
                oTextOrientation = value
                OnPropertyChanged("TextOrientation")
            End If
        End Set
    End Property
    Public Property Text() As String Implements IDimensionComponent.Text
        Get
            Return sText
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and String.Empty as equal. Assigning Nothing
            ' while the text is empty therefore changes nothing and raises no event.
            If sText <> value Then
                sText = value
                OnPropertyChanged("Text")
            End If
        End Set
    End Property
    Public Property Offset() As Double Implements IDimensionComponent.Offset
        Get
            Return dOffset
        End Get
        Set(ByVal value As Double)
            ' Exact Double comparison: any difference at all, however small, counts as a change.
            If dOffset <> value Then
                dOffset = value
                OnPropertyChanged("Offset")
            End If
        End Set
    End Property
    Public Property FontSize() As Single Implements IDimensionComponent.FontSize
        Get
            Return fFontSize
        End Get
        Set(ByVal value As Single)
            If fFontSize <> value Then
                fFontSize = value
                OnPropertyChanged("FontSize")
            End If
        End Set
    End Property
    Public Property FontFamily() As String Implements IDimensionComponent.FontFamily
        Get
            Return sFontFamily
        End Get
        Set(ByVal value As String)
            If sFontFamily <> value Then
                sFontFamily = value
                OnPropertyChanged("FontFamily")
            End If
        End Set
    End Property
    Public Property FontStyle() As Integer Implements IDimensionComponent.FontStyle
        Get
            Return iFontStyle
        End Get
        Set(ByVal value As Integer)
            If iFontStyle <> value Then
                iFontStyle = value
                OnPropertyChanged("FontStyle")
            End If
        End Set
    End Property
    Public Property DimensionColor() As System.Drawing.Color Implements IDimensionComponent.DimensionColor
        Get
            Return oDimensionColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oDimensionColor <> value Then
                oDimensionColor = value
                OnPropertyChanged("DimensionColor")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Convenience overload that throws away the hidden segments.
    ''' </summary>
    Public Function DrawMe() As Primes.ADrawItems() Implements IDimensionComponent.DrawMe
        Dim oHiddenDetails() As Primes.ADrawItems = Nothing
        Return DrawMe(oHiddenDetails)
    End Function
    ''' <summary>
    ''' TargetComponent must be set before this is called, because its StartPoint and EndPoint are
    ''' read at once. HiddenDetails is always overwritten with the segments that fall inside the
    ''' text box.
    ''' </summary>
    Public Overridable Function DrawMe(ByRef HiddenDetails() As Primes.ADrawItems) As Primes.ADrawItems() Implements IDimensionComponent.DrawMe
        Dim oDrawItems As New List(Of Primes.ADrawItems)
        Dim oComponentToDimension As IComponent = TargetComponent

        ' oOffsetVector runs from the target's start to its end. Its Direction sets the shift
        ' direction, the tick directions and the text angle.
        Dim oOffsetVector As New VectorComponent
        Dim oLeft90VectorComponent As New VectorComponent
        Dim oRight90VectorComponent As New VectorComponent
        oOffsetVector.GenerateFromStartPointEndPoint(oComponentToDimension.StartPoint, oComponentToDimension.EndPoint)
        Select Case oComponentToDimension.ComponentType
            Case ComponentTypes.Line
                ' Only a positive Offset moves the line; zero or a negative value leaves it in
                ' place. The shift is perpendicular, at Direction − π/2, and the target is
                ' replaced by a new straight LineComponent between the two shifted endpoints.
                If Me.Offset > 0.0 Then
                    Dim oDisplacementVector As New VectorComponent
                    oDisplacementVector.GenerateFromMagnitudeAndDirection(Me.Offset, oOffsetVector.Direction - (Math.PI / 2))
                    oComponentToDimension = New LineComponent(oDisplacementVector.GetDestinationPoint(oComponentToDimension.StartPoint), oDisplacementVector.GetDestinationPoint(oComponentToDimension.EndPoint))
                End If
                ' Each tick vector is 2 units long, one at Direction − π/2 and one at + π/2. The
                ' tick drawn at each end is therefore 4 units long and centred on the line.
                oLeft90VectorComponent.GenerateFromMagnitudeAndDirection(2.0, oOffsetVector.Direction - (Math.PI / 2))
                oRight90VectorComponent.GenerateFromMagnitudeAndDirection(2.0, oOffsetVector.Direction + (Math.PI / 2))
            ' Same steps as for a line. When Offset is positive, the radius becomes a straight
            ' line between its shifted endpoints. Otherwise the original radius component is kept
            ' for the midpoint and intersection steps. Other component types get neither the shift
            ' nor tick vectors.
            Case ComponentTypes.Radius
                If Me.Offset > 0.0 Then
                    Dim oDisplacementVector As New VectorComponent
                    oDisplacementVector.GenerateFromMagnitudeAndDirection(Me.Offset, oOffsetVector.Direction - (Math.PI / 2))
                    oComponentToDimension = New LineComponent(oDisplacementVector.GetDestinationPoint(oComponentToDimension.StartPoint), oDisplacementVector.GetDestinationPoint(oComponentToDimension.EndPoint))
                End If
                oLeft90VectorComponent.GenerateFromMagnitudeAndDirection(2.0, oOffsetVector.Direction - (Math.PI / 2))
                oRight90VectorComponent.GenerateFromMagnitudeAndDirection(2.0, oOffsetVector.Direction + (Math.PI / 2))
        End Select
        Dim oTextPoint As PointD

        ' Created first at the start point so its size can be measured. The angle is Direction
        ' converted to whole degrees, so π/4 becomes 45.
        Dim oTextCollisionDetectionDrawNode As New Primes.DrawText(oComponentToDimension.StartPoint.X, oComponentToDimension.StartPoint.Y, Me.FontSize, Me.DimensionColor, Me.Text, Me.FontFamily, 0, Me.FontStyle)
        oTextCollisionDetectionDrawNode.ScaleSize = True
        oTextCollisionDetectionDrawNode.RotateAtCorner = True
        oTextCollisionDetectionDrawNode.Angle = Convert.ToInt32(oOffsetVector.Direction * (180.0 / Math.PI))

        oTextPoint = oComponentToDimension.MidPoint
        ' Centres the unrotated text rectangle on the midpoint. For a width of 20, X1 = midpoint.X
        ' − 10.
        oTextCollisionDetectionDrawNode.X1 = oTextPoint.X - (oTextCollisionDetectionDrawNode.GetThisPrimeRect.Width / 2)
        oTextCollisionDetectionDrawNode.Y1 = oTextPoint.Y - (oTextCollisionDetectionDrawNode.GetThisPrimeRect.Height / 2)

        Dim oTextCollisionPoint1, oTextCollisionPoint2, oTextCollisionPoint3, oTextCollisionPoint4 As PointD
        Dim oTextCollisionRect As RectangleF = oTextCollisionDetectionDrawNode.GetThisPrimeRect
        oTextCollisionPoint1 = New PointD(oTextCollisionRect.Left, oTextCollisionRect.Top)
        oTextCollisionPoint2 = New PointD(oTextCollisionRect.Left, oTextCollisionRect.Bottom)
        oTextCollisionPoint3 = New PointD(oTextCollisionRect.Right, oTextCollisionRect.Bottom)
        oTextCollisionPoint4 = New PointD(oTextCollisionRect.Right, oTextCollisionRect.Top)

        Dim aptTextCollisionDetection() As PointF = {New PointF(oTextCollisionDetectionDrawNode.X1, oTextCollisionDetectionDrawNode.Y1)}
        Dim aptTextCollisionPoints() As PointF = {oTextCollisionPoint1.GeneratePointF, oTextCollisionPoint2.GeneratePointF, oTextCollisionPoint3.GeneratePointF, oTextCollisionPoint4.GeneratePointF}
        ' Rotates the four corners of the unrotated rectangle by −Angle degrees. The pivot sits a
        ' quarter of the width in from the left and three quarters of the height down.
        Dim oTransliterationMatrix As New Drawing2D.Matrix
        With oTransliterationMatrix
            .RotateAt(-oTextCollisionDetectionDrawNode.Angle, New PointF(oTextCollisionRect.X + (oTextCollisionRect.Width / 4), oTextCollisionRect.Y + (oTextCollisionRect.Height - (oTextCollisionRect.Height / 4))))
        End With
        oTransliterationMatrix.TransformPoints(aptTextCollisionPoints)
        ' Finds the axis-aligned bounds of the rotated corners. The next translation moves their
        ' centre onto the midpoint. For example, a centre at (12, 8) and a midpoint at (10, 10)
        ' give a shift of (−2, +2).
        Dim dMinimumX As Double = Double.MaxValue
        Dim dMaximumX As Double = Double.MinValue
        Dim dMinimumY As Double = Double.MaxValue
        Dim dMaximumY As Double = Double.MinValue
        For Each pt As PointF In aptTextCollisionPoints
            If pt.X < dMinimumX Then dMinimumX = pt.X
            If pt.X > dMaximumX Then dMaximumX = pt.X
            If pt.Y < dMinimumY Then dMinimumY = pt.Y
            If pt.Y > dMaximumY Then dMaximumY = pt.Y
        Next
        oTransliterationMatrix.Reset()
        oTransliterationMatrix.Translate(oTextPoint.X - (dMinimumX + (dMaximumX - dMinimumX) / 2.0), oTextPoint.Y - (dMinimumY + (dMaximumY - dMinimumY) / 2.0))
        oTransliterationMatrix.TransformPoints(aptTextCollisionPoints)
        ' The same shift moves the text anchor, which is translated but not rotated. The drawn
        ' text therefore stays aligned with the collision box.
        oTransliterationMatrix.TransformPoints(aptTextCollisionDetection)
        oTransliterationMatrix.Dispose()

        oTextCollisionDetectionDrawNode.X1 = aptTextCollisionDetection(0).X
        oTextCollisionDetectionDrawNode.Y1 = aptTextCollisionDetection(0).Y

        ' A closed four-line outline of the rotated, re-centred text box, used only to find where
        ' the dimension line crosses it.
        Dim oTextCollisionGeneralShape As New WeltaRia.PKLibrary.GeneralShapeParametric
        oTextCollisionGeneralShape.Components.Add(New LineComponent(New PointD(aptTextCollisionPoints(0)), New PointD(aptTextCollisionPoints(1))))
        oTextCollisionGeneralShape.Components.Add(New LineComponent(New PointD(aptTextCollisionPoints(1)), New PointD(aptTextCollisionPoints(2))))
        oTextCollisionGeneralShape.Components.Add(New LineComponent(New PointD(aptTextCollisionPoints(2)), New PointD(aptTextCollisionPoints(3))))
        oTextCollisionGeneralShape.Components.Add(New LineComponent(New PointD(aptTextCollisionPoints(3)), New PointD(aptTextCollisionPoints(0))))
        oTextCollisionGeneralShape.Shape = PKLibrary.ExtendedShapes.NotSpecified
        oTextCollisionGeneralShape.Recalculate()

        Dim oBaseComponent As IComponent
        oBaseComponent = oComponentToDimension
        Dim oBaseComponentDistances As List(Of Double) = New List(Of Double)
        Dim oBaseComponentDistancePointIndex As Dictionary(Of Double, PointD) = New Dictionary(Of Double, PointD)
        Dim oBaseComponentSplitPoints As List(Of PointD) = New List(Of PointD)
        ' Split points in order: start, every crossing with the text box, end. Any crossings are
        ' appended in whatever order GetIntersectionPoints returns them.
        oBaseComponentSplitPoints.Add(oComponentToDimension.StartPoint)
        oBaseComponentSplitPoints.AddRange(oBaseComponent.GetIntersectionPoints(oTextCollisionGeneralShape.Components.ToArray))
        oBaseComponentSplitPoints.Add(oComponentToDimension.EndPoint)


        ' Measures each point's distance from the start so the points can be sorted along the
        ' line. The dictionary keeps only the first point for a given distance, while the list
        ' keeps every distance. Duplicate crossings therefore give zero-length segments.
        For Each pt As PointD In oBaseComponentSplitPoints
            Dim oTest As VectorComponent = New VectorComponent
            oTest.GenerateFromStartPointEndPoint(oBaseComponent.StartPoint, pt)
            oBaseComponentDistances.Add(oTest.Magnitude)
            If Not oBaseComponentDistancePointIndex.ContainsKey(oTest.Magnitude) Then oBaseComponentDistancePointIndex.Add(oTest.Magnitude, pt)
        Next

        oBaseComponentDistances.Sort()

        Dim oMainDimensionDrawItems As New List(Of Primes.ADrawItems)
        Dim oHiddenDimensionDrawItems As New List(Of Primes.ADrawItems)
        Dim oLeftDimensionLineTop As PointD = oLeft90VectorComponent.GetDestinationPoint(oComponentToDimension.StartPoint)
        Dim oLeftDimensionLineBottom As PointD = oRight90VectorComponent.GetDestinationPoint(oComponentToDimension.StartPoint)
        Dim oRightDimensionLineTop As PointD = oLeft90VectorComponent.GetDestinationPoint(oComponentToDimension.EndPoint)
        Dim oRightDimensionLineBottom As PointD = oRight90VectorComponent.GetDestinationPoint(oComponentToDimension.EndPoint)
        oMainDimensionDrawItems.Add(New Primes.DrawLine(oLeftDimensionLineTop.X, oLeftDimensionLineTop.Y, oLeftDimensionLineBottom.X, oLeftDimensionLineBottom.Y, 0.0, Me.DimensionColor, 0))
        oMainDimensionDrawItems.Add(New Primes.DrawLine(oRightDimensionLineTop.X, oRightDimensionLineTop.Y, oRightDimensionLineBottom.X, oRightDimensionLineBottom.Y, 0.0, Me.DimensionColor, 0))

        ' Sorted points are paired into segments by index. Odd indices give visible segments and
        ' even indices above zero give hidden ones. With start, two crossings and end (d0 < d1 <
        ' d2 < d3): 1 draws d0–d1, 2 hides d1–d2 inside the box, and 3 draws d2–d3. With no
        ' crossings, only the whole line is drawn.
        For iCount As Integer = 0 To oBaseComponentDistances.Count - 1
            If iCount Mod 2 = 1 Then
                Dim oSegmentStart As PointD = oBaseComponentDistancePointIndex.Item(oBaseComponentDistances.Item(iCount - 1))
                Dim oSegmentEnd As PointD = oBaseComponentDistancePointIndex.Item(oBaseComponentDistances.Item(iCount))
                oMainDimensionDrawItems.Add(New Primes.DrawLine(oSegmentStart.X, oSegmentStart.Y, oSegmentEnd.X, oSegmentEnd.Y, 0, Me.DimensionColor, 0))
            ElseIf iCount > 0 Then
                Dim oSegmentStart As PointD = oBaseComponentDistancePointIndex.Item(oBaseComponentDistances.Item(iCount - 1))
                Dim oSegmentEnd As PointD = oBaseComponentDistancePointIndex.Item(oBaseComponentDistances.Item(iCount))
                oHiddenDimensionDrawItems.Add(New Primes.DrawLine(oSegmentStart.X, oSegmentStart.Y, oSegmentEnd.X, oSegmentEnd.Y, 0, Me.DimensionColor, 0))
            End If
        Next
        ' Output order: the two end ticks, the visible segments, then the text node last.
        For Each oDrawItem As Primes.ADrawItems In oMainDimensionDrawItems
            oDrawItems.Add(oDrawItem)
        Next
        oDrawItems.Add(oTextCollisionDetectionDrawNode)
        HiddenDetails = oHiddenDimensionDrawItems.ToArray
        Return oDrawItems.ToArray
    End Function


    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub

End Class

''' <summary>
''' Concrete type that only forwards both constructors, so the base class's full dimension behaviour
''' can be instantiated.
''' </summary>
Public Class DimensionComponent
    Inherits ADimensionComponent

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal NewTargetComponent As IComponent)
        MyBase.New(NewTargetComponent)
    End Sub
End Class
