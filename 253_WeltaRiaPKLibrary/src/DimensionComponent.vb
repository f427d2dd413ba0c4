' Produces the drawing primitives for a dimension annotation on a line or radius component: a tick
' mark at each end, the dimension line broken around a rotated text label, and the label itself.
' The abstract base keeps the label's settings as change-notifying properties. DrawMe reads those
' settings and derives everything else from TargetComponent at call time, so that property must be
' set before drawing. DrawMe returns the visible items and passes the line segments covered by the
' text back through its ByRef argument; the parameterless overload discards them.
' DimensionComponent is a concrete type that only forwards its constructors.
Imports System.Drawing
Imports DorroTo.RenderControl.Primes


''' <summary>
''' Every setter below compares the new value with the old one first, so PropertyChanged fires only
''' when a value actually changes.
''' </summary>
Public MustInherit Class ADimensionComponent
    Implements IDimensionComponent
    Implements System.ComponentModel.INotifyPropertyChanged

    Private oTargetComponent As IComponent = Nothing
    Private oReportType As DimensionReportingTypes = DimensionReportingTypes.Length
    Private oTextOrientation As DimensionTextOrientations = DimensionTextOrientations.MatchAngle
    Private sText As String = String.Empty
    ''' <summary>
    ''' Distance the drawn dimension line is shifted sideways from the target; DrawMe only applies
    ''' values above zero.
    ''' </summary>
    Private dOffset As Double = 0.0
    ''' <summary>
    ''' Requested label size; DrawMe may lower it for drawing when ScaleFontSize is on, but this
    ''' stored value is never changed.
    ''' </summary>
    Private fFontSize As Single = 10
    Private sFontFamily As String = "Arial"
    Private iFontStyle As Integer = 0
    Private bScaleFontSize As Boolean = True
    ''' <summary>
    ''' Total length of each end tick, split evenly across the dimension line: the default 2.0 puts
    ''' 1.0 on each side.
    ''' </summary>
    Private dCappingDetailLength As Double = 2.0
    Private oDimensionColor As System.Drawing.Color = System.Drawing.Color.White

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigning through the property raises PropertyChanged, though no handler can be attached
    ''' before construction returns.
    ''' </summary>
    Public Sub New(ByVal NewTargetComponent As IComponent)
        Me.New()
        TargetComponent = NewTargetComponent
    End Sub

    Public Property TargetComponent As IComponent Implements IDimensionComponent.TargetComponent
        Get
            Return oTargetComponent
        End Get
        Set(ByVal value As IComponent)
            ' IsNot compares references, so reassigning the same instance raises no event.
            If oTargetComponent IsNot value Then
                oTargetComponent = value
                OnPropertyChanged("TargetComponent")
            End If
        End Set
    End Property

    Public Property ReportType As DimensionReportingTypes Implements IDimensionComponent.ReportType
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

    Public Property TextOrientation As DimensionTextOrientations Implements IDimensionComponent.TextOrientation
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

    Public Property Text As String Implements IDimensionComponent.Text
        Get
            Return sText
        End Get
        Set(ByVal value As String)
            ' Visual Basic string comparison treats Nothing and an empty string as equal, so
            ' switching between them raises no event.
            If sText <> value Then
                sText = value
                OnPropertyChanged("Text")
            End If
        End Set
    End Property

    Public Property Offset As Double Implements IDimensionComponent.Offset
        Get
            Return dOffset
        End Get
        Set(ByVal value As Double)
            ' NaN never equals itself, so assigning NaN raises PropertyChanged on every set.
            If dOffset <> value Then
                dOffset = value
                OnPropertyChanged("Offset")
            End If
        End Set
    End Property

    Public Property FontSize As Single Implements IDimensionComponent.FontSize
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

    Public Property FontFamily As String Implements IDimensionComponent.FontFamily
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

    Public Property FontStyle As Integer Implements IDimensionComponent.FontStyle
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

    Public Property ScaleFontSize As Boolean Implements IDimensionComponent.ScaleFontSize
        Get
            Return bScaleFontSize
        End Get
        Set(ByVal value As Boolean)
            If bScaleFontSize <> value Then
                bScaleFontSize = value
                OnPropertyChanged("ScaleFontSize")
            End If
        End Set
    End Property

    Public Property CappingDetailLength As Double Implements IDimensionComponent.CappingDetailLength
        Get
            Return dCappingDetailLength
        End Get
        Set(ByVal value As Double)
            If dCappingDetailLength <> value Then
                dCappingDetailLength = value
                OnPropertyChanged("CappingDetailLength")
            End If
        End Set
    End Property

    Public Property DimensionColor As System.Drawing.Color Implements IDimensionComponent.DimensionColor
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
    ''' Convenience overload for callers that do not need the segments hidden behind the label.
    ''' </summary>
    Public Function DrawMe() As ADrawItems() Implements IDimensionComponent.DrawMe
        Return DrawMe(Nothing)
    End Function

    ''' <summary>
    ''' Builds the dimension from the target's current geometry and returns tick marks, visible
    ''' dimension segments and the label, writing the segments under the label to HiddenDetails.
    ''' TargetComponent's points are read without a Nothing check, so it must be set.
    ''' </summary>
    Public Overridable Function DrawMe(ByRef HiddenDetails() As ADrawItems) As ADrawItems() Implements IDimensionComponent.DrawMe

        Dim oDrawItems As New List(Of ADrawItems)
        Dim oDrawTargetComponent As IComponent = TargetComponent
        Dim oDefinitionPointVector As New VectorComponent 'the vector from the definition points of the component to the actual start and end points

        Dim oDimCappingDetailVectorStartNorm As New VectorComponent
        Dim oDimCappingDetailVectorEndNorm As New VectorComponent
        ' This vector's direction drives the offset, the tick orientation and the label angle, and
        ' it always comes from the original target even after an offset copy replaces the local
        ' target.
        oDefinitionPointVector.GenerateFromStartPointEndPoint(oDrawTargetComponent.StartPoint, oDrawTargetComponent.EndPoint)

        ' Line and Radius are handled identically; any other type leaves the target unshifted and
        ' both tick vectors as freshly constructed.
        Select Case oDrawTargetComponent.ComponentType
            Case ComponentTypes.Line
                ' Zero or negative offsets draw on the target itself. A positive offset moves both
                ' ends a quarter turn clockwise from the direction, and the new LineComponent
                ' replaces the local target so every later step measures the shifted line.
                If Offset > 0.0F Then
                    Dim oOffsetVector As New VectorComponent
                    oOffsetVector.GenerateFromMagnitudeAndDirection(Offset, oDefinitionPointVector.Direction - Math.PI / 2)
                    oDrawTargetComponent = New LineComponent(oOffsetVector.GetDestinationPoint(oDrawTargetComponent.StartPoint), oOffsetVector.GetDestinationPoint(oDrawTargetComponent.EndPoint), False)
                End If
                ' Two opposite half-length perpendiculars, so each tick is centred on the
                ' dimension line and spans CappingDetailLength in total.
                oDimCappingDetailVectorStartNorm.GenerateFromMagnitudeAndDirection(CappingDetailLength / 2, oDefinitionPointVector.Direction - Math.PI / 2)
                oDimCappingDetailVectorEndNorm.GenerateFromMagnitudeAndDirection(CappingDetailLength / 2, oDefinitionPointVector.Direction + Math.PI / 2)
            Case ComponentTypes.Radius
                If Offset > 0.0F Then
                    Dim oOffsetVector As New VectorComponent
                    oOffsetVector.GenerateFromMagnitudeAndDirection(Offset, oDefinitionPointVector.Direction - Math.PI / 2)
                    oDrawTargetComponent = New LineComponent(oOffsetVector.GetDestinationPoint(oDrawTargetComponent.StartPoint), oOffsetVector.GetDestinationPoint(oDrawTargetComponent.EndPoint), False)
                End If
                oDimCappingDetailVectorStartNorm.GenerateFromMagnitudeAndDirection(CappingDetailLength / 2, oDefinitionPointVector.Direction - Math.PI / 2)
                oDimCappingDetailVectorEndNorm.GenerateFromMagnitudeAndDirection(CappingDetailLength / 2, oDefinitionPointVector.Direction + Math.PI / 2)
        End Select

        Dim oDrawFontSize As Single = FontSize
        ' The clamp uses the original TargetComponent length, not the offset copy; for example, a
        ' length of 20 with FontSize 10 draws at 5.
        If ScaleFontSize AndAlso oDrawFontSize > TargetComponent.Length / 4 Then
            oDrawFontSize = CSng(TargetComponent.Length / 4)
        End If

        'the proprties for text size and style
        Dim oDimensionText As New DrawText(CSng(oDrawTargetComponent.StartPoint.X), CSng(oDrawTargetComponent.StartPoint.Y), oDrawFontSize, DimensionColor, Text, FontFamily, 0, FontStyle)
        oDimensionText.ScaleSize = True
        oDimensionText.RotateAtCorner = True
        ' CInt rounds the radian direction to whole degrees; for example, a direction of pi/2
        ' gives 90.
        oDimensionText.Angle = CInt(oDefinitionPointVector.Direction * (180 / Math.PI))
        Dim oMidPoint As PointD = oDrawTargetComponent.MidPoint
        ' The unrotated text box is centred on the dimension line's midpoint first, and that rect
        ' is what gets rotated next.
        oDimensionText.X1 = CSng(oMidPoint.X - oDimensionText.GetThisPrimeRect.Width / 2)
        oDimensionText.Y1 = CSng(oMidPoint.Y - oDimensionText.GetThisPrimeRect.Height / 2)

        Dim oDimTextRect As RectangleF = oDimensionText.GetThisPrimeRect
        Dim oDimTextCornerTL As New PointD(oDimTextRect.Left, oDimTextRect.Top)
        Dim oDimTextCornerBL As New PointD(oDimTextRect.Left, oDimTextRect.Bottom)
        Dim oDimTextCornerBR As New PointD(oDimTextRect.Right, oDimTextRect.Bottom)
        Dim oDimTextCornerTR As New PointD(oDimTextRect.Right, oDimTextRect.Top)

        Dim oRotatedDimText() As PointF = {New PointF(oDimensionText.X1, oDimensionText.Y1)}
        Dim oRotatedDimTextCorners() As PointF = {oDimTextCornerTL.GeneratePointF, oDimTextCornerBL.GeneratePointF, oDimTextCornerBR.GeneratePointF, oDimTextCornerTR.GeneratePointF}
        Dim oTextRotationMatrix As New System.Drawing.Drawing2D.Matrix
        'Factor of 4 increases general width by 1/2 width of sample text.  Factor of 1/3 adjusts height by lowering the base line by 33%.
        oTextRotationMatrix.RotateAt(-oDimensionText.Angle, New PointF(oDimTextRect.X + oDimTextRect.Width / 4, oDimTextRect.Y + (oDimTextRect.Height - (oDimTextRect.Height / 4))))
        ' Only the four corners are rotated here; the text anchor in oRotatedDimText is moved by
        ' the translation below but never rotated.
        oTextRotationMatrix.TransformPoints(oRotatedDimTextCorners)

        Dim dXMin, dXMax As Double
        Dim dYMin, dYMax As Double
        dXMin = Double.MaxValue
        dXMax = Double.MinValue
        dYMin = Double.MaxValue
        dYMax = Double.MinValue

        ' Axis-aligned bounding box of the rotated corners; its centre is what gets placed on the
        ' midpoint.
        For Each oCorner As PointF In oRotatedDimTextCorners
            If oCorner.X < dXMin Then dXMin = oCorner.X
            If oCorner.X > dXMax Then dXMax = oCorner.X
            If oCorner.Y < dYMin Then dYMin = oCorner.Y
            If oCorner.Y > dYMax Then dYMax = oCorner.Y
        Next

        oTextRotationMatrix.Reset()
        ' This shift puts the bounding-box centre on the midpoint whatever the rotation pivot was.
        ' It is applied to both the corners and the anchor, so the label and its cut-out box stay
        ' together.
        oTextRotationMatrix.Translate(CSng(oMidPoint.X - (dXMin + (dXMax - dXMin) / 2)), CSng(oMidPoint.Y - (dYMin + (dYMax - dYMin) / 2)))

        oTextRotationMatrix.TransformPoints(oRotatedDimTextCorners)
        oTextRotationMatrix.TransformPoints(oRotatedDimText)
        ' Matrix wraps a GDI+ object, so it is disposed once both transforms are done.
        oTextRotationMatrix.Dispose()

        oDimensionText.X1 = oRotatedDimText(0).X
        oDimensionText.Y1 = oRotatedDimText(0).Y

        Dim ODimTextObscureComponents(3) As IComponent
        ' Edges of the rotated label box, taken in corner order TL, BL, BR, TR and back to TL;
        ' they are the cutters used to break the dimension line.
        ODimTextObscureComponents(0) = New LineComponent(New PointD(oRotatedDimTextCorners(0)), New PointD(oRotatedDimTextCorners(1)), False)
        ODimTextObscureComponents(1) = New LineComponent(New PointD(oRotatedDimTextCorners(1)), New PointD(oRotatedDimTextCorners(2)), False)
        ODimTextObscureComponents(2) = New LineComponent(New PointD(oRotatedDimTextCorners(2)), New PointD(oRotatedDimTextCorners(3)), False)
        ODimTextObscureComponents(3) = New LineComponent(New PointD(oRotatedDimTextCorners(3)), New PointD(oRotatedDimTextCorners(0)), False)

        'Get the intersection points for the text rect.  It can be up to two points with a single line
        Dim oTargetCompitent As IComponent = oDrawTargetComponent

        Dim oTargetDims As New List(Of Double)
        Dim oTargPointDimDic As New Dictionary(Of Double, PointD)

        Dim oIntersectPoints As New List(Of PointD)
        ' Placing the line's two ends around the intersections makes the sorted list alternate
        ' between visible and hidden stretches.
        oIntersectPoints.Add(oDrawTargetComponent.StartPoint)
        oIntersectPoints.AddRange(oTargetCompitent.GetIntersectionPoints(ODimTextObscureComponents))
        oIntersectPoints.Add(oDrawTargetComponent.EndPoint)

        ' Each point is keyed by its distance from the start. A repeated distance keeps only the
        ' first point, while oTargetDims still holds the duplicate, which later yields a
        ' zero-length segment.
        For Each oPoint As PointD In oIntersectPoints
            Dim oTestVec As New VectorComponent
            oTestVec.GenerateFromStartPointEndPoint(oTargetCompitent.StartPoint, oPoint)
            oTargetDims.Add(oTestVec.Magnitude)
            If Not oTargPointDimDic.ContainsKey(oTestVec.Magnitude) Then oTargPointDimDic.Add(oTestVec.Magnitude, oPoint)
        Next

        ' Sorting orders the points along the line; for example, start 0, box edges at 8 and 12,
        ' and end 20 give [0, 8, 12, 20].
        oTargetDims.Sort()

        Dim oBeforeTextDrawItems As New List(Of ADrawItems)
        Dim oAfterTextDrawItems As New List(Of ADrawItems)

        'need to find the closest point on the target component, then find the closest point on the 
        'extension component.  Then draw the lines to those points for before and after the text block
        Dim oBeforeLineStart As PointD = oDimCappingDetailVectorStartNorm.GetDestinationPoint(oDrawTargetComponent.StartPoint)
        Dim oBeforeLineEnd As PointD = oDimCappingDetailVectorEndNorm.GetDestinationPoint(oDrawTargetComponent.StartPoint)
        Dim oAfterLineStart As PointD = oDimCappingDetailVectorStartNorm.GetDestinationPoint(oDrawTargetComponent.EndPoint)
        Dim oAfterLineEnd As PointD = oDimCappingDetailVectorEndNorm.GetDestinationPoint(oDrawTargetComponent.EndPoint)

        ' Both end ticks go in the visible list, the first at the start and the next at the end.
        oBeforeTextDrawItems.Add(New DrawLine(CSng(oBeforeLineStart.X), CSng(oBeforeLineStart.Y), CSng(oBeforeLineEnd.X), CSng(oBeforeLineEnd.Y), 0, DimensionColor, DorroTo.RenderControl.Primes.DashType.Solid))
        oBeforeTextDrawItems.Add(New DrawLine(CSng(oAfterLineStart.X), CSng(oAfterLineStart.Y), CSng(oAfterLineEnd.X), CSng(oAfterLineEnd.Y), 0, DimensionColor, DorroTo.RenderControl.Primes.DashType.Solid))


        ' Odd indices close a visible stretch and even ones after the first close a hidden one:
        ' with [0, 8, 12, 20], 0-8 and 12-20 are drawn and 8-12 goes to HiddenDetails. With no
        ' intersections, [0, 20] draws the whole line.
        For i As Integer = 0 To oTargetDims.Count - 1
            If i Mod 2 = 1 Then
                'this is the dimlines up to and after the text block
                Dim EndPoint As PointD = oTargPointDimDic(oTargetDims(i))
                Dim StartPoint As PointD = oTargPointDimDic(oTargetDims(i - 1))
                oBeforeTextDrawItems.Add(New DrawLine(CSng(StartPoint.X), CSng(StartPoint.Y), CSng(EndPoint.X), CSng(EndPoint.Y), 0, DimensionColor, DorroTo.RenderControl.Primes.DashType.Solid))
            ElseIf i > 0 Then
                'get the hidden components(the text box block) for the first or last segment of the dimension line
                'IF its the last one, this is the start of the block
                Dim StartPoint As PointD = oTargPointDimDic(oTargetDims(i - 1))
                Dim EndPoint As PointD = oTargPointDimDic(oTargetDims(i))
                oAfterTextDrawItems.Add(New DrawLine(CSng(StartPoint.X), CSng(StartPoint.Y), CSng(EndPoint.X), CSng(EndPoint.Y), 0, DimensionColor, DorroTo.RenderControl.Primes.DashType.Solid))
            End If
        Next

        For Each ShapeItem As ADrawItems In oBeforeTextDrawItems
            oDrawItems.Add(ShapeItem)
        Next

        'Stick the dimension text in the oDrawItems
        oDrawItems.Add(oDimensionText)

        ' ByRef output; the parameterless DrawMe throws these away.
        HiddenDetails = oAfterTextDrawItems.ToArray

        ' Order is ticks, visible segments, then the label last.
        Return oDrawItems.ToArray

    End Function


#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Overridable so subclasses can intercept notifications; the sender is always this instance.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub

#End Region

End Class

''' <summary>
''' Concrete dimension that adds nothing to the base beyond its constructors.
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
