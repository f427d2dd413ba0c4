Imports System.Xml
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.CommonLibrary

''' <summary>
''' Base for the operation symbols drawn over an ADP. Every subclass lands on the shared
''' "Operation" layer with draw order 1000, set once in the constructor below.
''' </summary>
Public MustInherit Class AOperationAdorner
    Inherits AADPAdorner

    Public Enum GeneralOperationTypes
        NotSpecified
        Swinging
        Sliding
    End Enum

    ''' <summary>
    ''' Subclasses chain to this constructor, so layer settings they change in their own
    ''' constructors override these values.
    ''' </summary>
    Public Sub New(ByVal NewAdorningADP As AAdvacnedDrawingParametric)

        MyBase.New(NewAdorningADP)

        Me.DrawingSettings.LayerName = "Operation"
        Me.DrawingSettings.LayerDrawOrder = 1000

    End Sub

    ''' <summary>
    ''' The base reports NotSpecified. Subclasses override this so callers can tell swing from
    ''' slide without type checks.
    ''' </summary>
    Public Overridable ReadOnly Property GeneralOperationType() As AOperationAdorner.GeneralOperationTypes
        Get
            Return AOperationAdorner.GeneralOperationTypes.NotSpecified
        End Get
    End Property

End Class

''' <summary>
''' Draws a swing symbol as two lines from the hinge-side corners to an apex on the opposite
''' side at mid-height.
''' </summary>
Public Class SwingingOperationAdorner
    Inherits AOperationAdorner

    Public Enum SwingingDirections
        NotSpecified
        Left
        Right
    End Enum

    ''' <summary>
    ''' With NotSpecified, Recalculate clears the components and draws nothing.
    ''' </summary>
    Private oSwingingDirection As SwingingDirections = SwingingDirections.NotSpecified

    Public Sub New(ByVal NewAdorningADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAdorningADP)

        ' The swing is an open V of two separate lines, so the shape is not closed.
        Me.CloseShape = False

    End Sub

    Public Sub New(ByVal NewAdorningADP As AAdvacnedDrawingParametric, ByVal NewSwingingDirection As SwingingDirections)

        ' Chaining to the one-argument constructor applies the layer and CloseShape settings
        ' before the direction is set, which raises PropertyChanged.
        Me.New(NewAdorningADP)

        Me.SwingingDirection = NewSwingingDirection

    End Sub

    Public Property SwingingDirection() As SwingingDirections
        Get
            Return oSwingingDirection
        End Get
        Set(ByVal value As SwingingDirections)
            oSwingingDirection = value
            Me.OnPropertyChanged("SwingingDirection")
        End Set
    End Property

    Public Overrides ReadOnly Property GeneralOperationType() As AOperationAdorner.GeneralOperationTypes
        Get
            Return AOperationAdorner.GeneralOperationTypes.Swinging
        End Get
    End Property

    ''' <summary>
    ''' Components are cleared first so repeated recalculations do not pile up lines. A
    ''' direction other than Left or Right leaves the symbol empty.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        'first clear the components collection
        Me.Components.Clear()

        Select Case SwingingDirection

            Case SwingingDirections.Left

                'get the bounds
                Dim oBounds As BoundsD = Me.AdorningADP.GetBounds

                'calc the 3 points of the left swing (note that the 3rd point is just the first two flipped in Y)
                Dim p1 As New PointD(oBounds.Right, oBounds.Top)
                Dim p2 As New PointD(oBounds.Right, oBounds.Bottom)
                ' Bottom + (Top - Bottom) / 2 is mid-height, so p3 starts at the middle of the left edge.
                ' It keeps that value only if the mid-height search below finds no crossing.
                Dim p3 As New PointD(oBounds.Left, oBounds.Bottom + (oBounds.Top - oBounds.Bottom) / 2)

                Dim oTempPoint As PointD
                Dim oTempVector As VectorComponent
                Dim oTempLine As LineComponent
                ' This variable is reused: it tracks the largest distance in the first loop
                ' and the smallest in the next two.
                Dim dblLargestDistance As Double

                'now get the intersection points 
                oTempLine = New LineComponent(New PointD(oBounds.Right, oBounds.Bottom + (oBounds.Top - oBounds.Bottom) / 2), _
                                                New PointD(oBounds.Left, oBounds.Bottom + (oBounds.Top - oBounds.Bottom) / 2), _
                                                False)

                'set to a very small number in order to guarantee that the germane line (the one that would clip the existing boundary)
                'is found first
                dblLargestDistance = Double.MinValue

                ' The mid-height line runs from the right edge to the left, and the crossing
                ' farthest from its start becomes the apex. For bounds x 0..1000, crossings at
                ' x 1000 and x 0 give distances 0 and 1000, so p3 lands at x 0.
                For Each oTempPoint In oTempLine.GetIntersectionPoints(Me.AdorningADP.Components.ToArray)

                    'make a vector from the start point of the line to the temp point
                    oTempVector = New VectorComponent
                    oTempVector.GenerateFromStartPointEndPoint(oTempLine.StartPoint, oTempPoint)

                    'is the length of this temp line longer than the previosly found longest line?
                    If oTempVector.Magnitude > dblLargestDistance Then
                        'yes

                        'set the P3 point
                        p3 = oTempPoint

                        dblLargestDistance = oTempVector.Magnitude

                    End If

                Next

                'from p1 go to the left and stop at the first intersection
                oTempLine = New LineComponent(p1, p3, False)

                'set to a very large number in order to guarantee that the germane line (the one that would clip the existing boundary)
                'is found first
                dblLargestDistance = Double.MaxValue

                ' The crossing nearest to p1 is kept, so the upper leg starts where it first
                ' meets the parent's components. With no crossing, p1 stays at the corner.
                For Each oTempPoint In oTempLine.GetIntersectionPoints(Me.AdorningADP.Components.ToArray)

                    'make a vector from the start point of the line to the temp point
                    oTempVector = New VectorComponent
                    oTempVector.GenerateFromStartPointEndPoint(oTempLine.StartPoint, oTempPoint)

                    'is the length of this temp line shorter than whatever we have so far?
                    If oTempVector.Magnitude < dblLargestDistance Then
                        'yes

                        'set the P1 point
                        p1 = oTempPoint

                        dblLargestDistance = oTempVector.Magnitude

                    End If

                Next

                'from p2 go to the left and stop at the first intersection
                oTempLine = New LineComponent(p2, p3, False)

                'set to a very large number in order to guarantee that the germane line (the one that would clip the existing boundary)
                'is found first
                dblLargestDistance = Double.MaxValue

                ' Same nearest-crossing rule for the lower leg, starting from p2.
                For Each oTempPoint In oTempLine.GetIntersectionPoints(Me.AdorningADP.Components.ToArray)

                    'make a vector from the start point of the line to the temp point
                    oTempVector = New VectorComponent
                    oTempVector.GenerateFromStartPointEndPoint(oTempLine.StartPoint, oTempPoint)

                    'is the length of this temp line shorter than whatever we have so far?
                    If oTempVector.Magnitude < dblLargestDistance Then
                        'yes

                        'set the P2 point
                        p2 = oTempPoint

                        dblLargestDistance = oTempVector.Magnitude

                    End If

                Next

                'create the left swing lines
                Me.Components.Add(New LineComponent(p1, p3, True))
                Me.Components.Add(New LineComponent(p2, p3, True))

            ' Mirror of Left: the corners are on the left edge, and the mid-height search runs
            ' left to right, so the apex lands on the right side.
            Case SwingingDirections.Right

                'get the bounds
                Dim oBounds As BoundsD = Me.AdorningADP.GetBounds

                'calc the 3 points of the right swing (note that the 3rd point is just the first two flipped in Y)
                Dim p1 As New PointD(oBounds.Left, oBounds.Top)
                Dim p2 As New PointD(oBounds.Left, oBounds.Bottom)
                ' As for Left, p3 starts at the middle of the right edge and is only a fallback for
                ' when no crossing is found.
                Dim p3 As New PointD(oBounds.Right, oBounds.Bottom + (oBounds.Top - oBounds.Bottom) / 2)

                Dim oTempPoint As PointD
                Dim oTempVector As VectorComponent
                Dim oTempLine As LineComponent
                Dim dblLargestDistance As Double

                'now get the intersection points 
                oTempLine = New LineComponent(New PointD(oBounds.Left, oBounds.Bottom + (oBounds.Top - oBounds.Bottom) / 2), _
                                              New PointD(oBounds.Right, oBounds.Bottom + (oBounds.Top - oBounds.Bottom) / 2), _
                                              False)
                oTempLine.KeepColorWhenSelected = True

                'set to a very small number in order to guarantee that the germane line (the one that would clip the existing boundary)
                'is found first
                dblLargestDistance = Double.MinValue

                For Each oTempPoint In oTempLine.GetIntersectionPoints(Me.AdorningADP.Components.ToArray)

                    'make a vector from the start point of the line to the temp point
                    oTempVector = New VectorComponent
                    oTempVector.GenerateFromStartPointEndPoint(oTempLine.StartPoint, oTempPoint)

                    'is the length of this temp line longer than whatever we have so far?
                    If oTempVector.Magnitude > dblLargestDistance Then
                        'yes

                        'set the P3 point
                        p3 = oTempPoint

                        dblLargestDistance = oTempVector.Magnitude

                    End If

                Next

                'from p1 go to the right and stop at the first intersection
                oTempLine = New LineComponent(p1, p3, False)

                'set to a very large number in order to guarantee that the germane line (the one that would clip the existing boundary)
                'is found first
                dblLargestDistance = Double.MaxValue

                For Each oTempPoint In oTempLine.GetIntersectionPoints(Me.AdorningADP.Components.ToArray)

                    'make a vector from the start point of the line to the temp point
                    oTempVector = New VectorComponent
                    oTempVector.GenerateFromStartPointEndPoint(oTempLine.StartPoint, oTempPoint)

                    'is the length of this temp line shorter than whatever we have so far?
                    If oTempVector.Magnitude < dblLargestDistance Then
                        'yes

                        'set the P1 point
                        p1 = oTempPoint

                        dblLargestDistance = oTempVector.Magnitude

                    End If

                Next

                'from p2 go to the right and stop at the first intersection
                oTempLine = New LineComponent(p2, p3, False)

                'set to a very large number in order to guarantee that the germane line (the one that would clip the existing boundary)
                'is found first
                dblLargestDistance = Double.MaxValue

                For Each oTempPoint In oTempLine.GetIntersectionPoints(Me.AdorningADP.Components.ToArray)

                    'make a vector from the start point of the line to the temp point
                    oTempVector = New VectorComponent
                    oTempVector.GenerateFromStartPointEndPoint(oTempLine.StartPoint, oTempPoint)

                    'is the length of this temp line shorter than whatever we have so far?
                    If oTempVector.Magnitude < dblLargestDistance Then
                        'yes

                        'set the P2 point
                        p2 = oTempPoint

                        dblLargestDistance = oTempVector.Magnitude

                    End If

                Next

                'create the right swing lines
                Me.Components.Add(New LineComponent(p1, p3, False))
                Me.Components.Add(New LineComponent(p2, p3, False))

        End Select

    End Sub

    ''' <summary>
    ''' The new instance starts with direction NotSpecified.
    ''' </summary>
    Protected Overrides Function GetClonedInstance(ByVal SourceAdorningADP As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric

        Return New SwingingOperationAdorner(SourceAdorningADP)

    End Function

    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Writer.WriteStartElement("SwingingDirection")
        ' The direction is stored as its integer value. Renumbering or reordering
        ' SwingingDirections changes what saved data loads as.
        Writer.WriteAttributeString(Me.SerializationAttributeValue, CInt(Me.SwingingDirection).ToString)
        Writer.WriteEndElement()

    End Sub

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

        Dim strWarnings As String = ""

        Select Case SourceNode.Name

            Case "SwingingDirection"

                ' CInt throws on an empty or non-numeric value. A number outside the enum is
                ' accepted as-is and then matches no case in Recalculate, so nothing is drawn.
                Me.SwingingDirection = CInt(FoundStandardValue)

            Case Else

                ' Nodes this class does not own go to the base, so shared settings still load
                ' and their warnings are kept.
                strWarnings &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select

        Return strWarnings

    End Function

End Class

''' <summary>
''' Draws a filled arrow centred on the adorned ADP, pointing in SlidingDirection.
''' </summary>
Public Class SlidingOperationAdorner
    Inherits AOperationAdorner

    Public Enum SlidingDirections
        NotSpecified
        Left
        Right
        Up
        Down
    End Enum

#Region " Attributes "

    Private oSlidingDirection As SlidingDirections = SlidingDirections.NotSpecified

#End Region

    Public Sub New(ByVal NewAdorningADP As AAdvacnedDrawingParametric)

        MyBase.New(NewAdorningADP)

        ' Each direction builds a closed chain of seven segments ending where it began, which
        ' is what the solid fill covers.
        Me.FillStyle = PrimeFill.Solid

    End Sub

    Public Sub New(ByVal NewAdorningADP As AAdvacnedDrawingParametric, ByVal NewSlidingDirection As SlidingDirections)

        Me.New(NewAdorningADP)

        Me.SlidingDirection = NewSlidingDirection

    End Sub

    Public Property SlidingDirection() As SlidingDirections
        Get
            Return oSlidingDirection
        End Get
        Set(ByVal value As SlidingDirections)
            oSlidingDirection = value
            Me.OnPropertyChanged("SlidingDirection")
        End Set
    End Property

    Public Overrides ReadOnly Property GeneralOperationType() As AOperationAdorner.GeneralOperationTypes
        Get
            Return AOperationAdorner.GeneralOperationTypes.Sliding
        End Get
    End Property

    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        'first clear the components collection
        Me.Components.Clear()

        'for now lets not worry about width and height
        'just set this to a third of the parent's width and height

        If Me.Width <= 0 Then
            ' The size defaults to a third of the parent's only while it is not positive. For
            ' a 900 x 600 parent that gives 300 x 200. Once set, it is kept on later
            ' recalculations, so resizing the parent does not resize the arrow; only the
            ' position below follows the parent.
            Me.Width = Me.AdorningADP.Width / 3
        End If

        If Me.Height <= 0 Then
            Me.Height = Me.AdorningADP.Height / 3
        End If

        'position it in the center of the parent
        Me.StartX = Me.AdorningADP.StartX + Me.AdorningADP.Width / 2 - Me.Width / 2
        ' The position is recomputed every time. For a parent at StartX 0, StartY 0 with size
        ' 900 x 600 and an arrow of 300 x 200, the arrow starts at (300, 200).
        Me.StartY = Me.AdorningADP.StartY + Me.AdorningADP.Height / 2 - Me.Height / 2

        'now based on the sliding direction add to the components
        Select Case Me.SlidingDirection

            ' Left: the tip is at (StartX, mid-height), the head spans half the width, and the
            ' shaft runs between 25% and 75% of the height. With a 300 x 200 arrow at the
            ' origin, the tip is at (0,100), the head corners at (150,200) and (150,0), and
            ' the tail at x 300.
            Case SlidingDirections.Left

                ' The first segment must use two explicit points. The rest index
                ' Components(Count - 1), which throws on the list cleared above.
                Me.Components.Add(New LineComponent(New PointD(Me.StartX, Me.StartY + Me.Height / 2), _
                                                    New PointD(Me.StartX + Me.Width / 2, Me.StartY + Me.Height), ComponentLocations.LeftHead, True))

                ' Each following segment is built from the last added component, so the order
                ' of the Adds defines the outline. Inserting or reordering segments breaks the
                ' chain.
                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width / 2, Me.StartY + (Me.Height * 0.75)), ComponentLocations.RightSide, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width, Me.StartY + (Me.Height * 0.75)), ComponentLocations.Head, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width, Me.StartY + (Me.Height * 0.25)), ComponentLocations.RightSide, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width / 2, Me.StartY + (Me.Height * 0.25)), ComponentLocations.Sill, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width / 2, Me.StartY), ComponentLocations.RightSide, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX, Me.StartY + Me.Height / 2), ComponentLocations.LeftSill, True))

            ' Right: the tail is at StartX and the tip at (StartX + Width, mid-height).
            Case SlidingDirections.Right

                Me.Components.Add(New LineComponent(New PointD(Me.StartX, Me.StartY + (Me.Height * 0.25)), _
                                                    New PointD(Me.StartX, Me.StartY + (Me.Height * 0.75)), ComponentLocations.LeftSide, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width / 2, Me.StartY + (Me.Height * 0.75)), ComponentLocations.Head, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width / 2, Me.StartY + Me.Height), ComponentLocations.LeftSide, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width, Me.StartY + Me.Height / 2), ComponentLocations.RightHead, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width / 2, Me.StartY), ComponentLocations.RightSill, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width / 2, Me.StartY + (Me.Height * 0.25)), ComponentLocations.LeftSide, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX, Me.StartY + (Me.Height * 0.25)), ComponentLocations.Sill, True))

            ' Up puts the tip at StartY + Height, the larger Y. The head's wide edge is at
            ' mid-height and the shaft spans 25% to 75% of the width.
            Case SlidingDirections.Up

                Me.Components.Add(New LineComponent(New PointD(Me.StartX + (Me.Width * 0.25), Me.StartY), _
                                                    New PointD(Me.StartX + (Me.Width * 0.25), Me.StartY + Me.Height / 2), ComponentLocations.LeftSide, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX, Me.StartY + Me.Height / 2), ComponentLocations.Sill, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width / 2, Me.StartY + Me.Height), ComponentLocations.LeftHead, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width, Me.StartY + Me.Height / 2), ComponentLocations.RightHead, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + (Me.Width * 0.75), Me.StartY + Me.Height / 2), ComponentLocations.Sill, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + (Me.Width * 0.75), Me.StartY), ComponentLocations.RightSide, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + (Me.Width * 0.25), Me.StartY), ComponentLocations.Sill, True))

            ' Down puts the tip at StartY, the smaller Y, which is the opposite of Up.
            Case SlidingDirections.Down

                Me.Components.Add(New LineComponent(New PointD(Me.StartX + Me.Width / 2, Me.StartY), _
                                                    New PointD(Me.StartX, Me.StartY + Me.Height / 2), ComponentLocations.LeftSill, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + (Me.Width * 0.25), Me.StartY + Me.Height / 2), ComponentLocations.Head, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + (Me.Width * 0.25), Me.StartY + Me.Height), ComponentLocations.LeftSide, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + (Me.Width * 0.75), Me.StartY + Me.Height), ComponentLocations.Head, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + (Me.Width * 0.75), Me.StartY + Me.Height / 2), ComponentLocations.RightSide, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width, Me.StartY + Me.Height / 2), ComponentLocations.Head, True))

                Me.Components.Add(New LineComponent(Me.Components(Me.Components.Count - 1), _
                                                    New PointD(Me.StartX + Me.Width / 2, Me.StartY), ComponentLocations.RightSill, True))

        End Select

    End Sub

    Protected Overrides Function GetClonedInstance(ByVal SourceAdorningADP As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric

        Return New SlidingOperationAdorner(SourceAdorningADP)

    End Function

    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Writer.WriteStartElement("SlidingDirection")
        ' Stored as the integer value of SlidingDirections, so its members must keep their
        ' order for saved data to load correctly.
        Writer.WriteAttributeString(Me.SerializationAttributeValue, CInt(Me.SlidingDirection).ToString)
        Writer.WriteEndElement()

    End Sub

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

        Dim strWarnings As String = ""

        Select Case SourceNode.Name

            Case "SlidingDirection"

                ' Same conversion rules as the swing direction: an empty or non-numeric value
                ' throws, and an undeclared number draws nothing.
                Me.SlidingDirection = CInt(FoundStandardValue)

            Case Else

                strWarnings &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select

        Return strWarnings

    End Function

End Class
