''' <summary>
''' Builds a cross-section by cutting a selection line through a set of selected drawings.
''' Recalculate takes the segment in SelectionLine plus one long ray past each of its ends and
''' gathers every component of every drawing in SelectionADPs. It intersects each component with the
''' three lines, notes which components meet at each point, and orders each line's points by
''' distance from the selection start. OnRequiresADPCrossSection asks event handlers for a
''' cross-section through the nested event args. GenericCrossSectionADP is a concrete subclass that
''' adds no members.
''' </summary>
Public MustInherit Class ACrossSectionADP
    Inherits AAdvacnedDrawingParametric

    ''' <summary>
    ''' Carries a request from OnRequiresADPCrossSection to its handlers. CrossSection is the only
    ''' writable member, so a handler returns its answer by setting it; it stays Nothing if no
    ''' handler does.
    ''' </summary>
    Public Class RequiresADPCrossSectionEventArgs
        Inherits System.EventArgs

        Private oSourceADP As AAdvacnedDrawingParametric = Nothing
        Private oSelectionLine As New LineComponent
        Private oCrossSection As ACrossSectionADP = Nothing

        Public Sub New(ByVal NewSourceADP As AAdvacnedDrawingParametric, ByVal NewSelectionLine As LineComponent)
            MyBase.New()
            oSourceADP = NewSourceADP
            oSelectionLine = NewSelectionLine
        End Sub

        Public ReadOnly Property SourceADP() As AAdvacnedDrawingParametric
            Get
                Return oSourceADP
            End Get
        End Property

        Public ReadOnly Property SelectionLine() As LineComponent
            Get
                Return oSelectionLine
            End Get
        End Property

        Public Property CrossSection() As ACrossSectionADP
            Get
                Return oCrossSection
            End Get
            Set(ByVal value As ACrossSectionADP)
                oCrossSection = value
            End Set
        End Property

    End Class

    Public Delegate Sub RequiresADPCrossSectionEventHandler _
        (ByVal sender As Object, ByVal e As RequiresADPCrossSectionEventArgs)
    ''' <summary>
    ''' Raised by OnRequiresADPCrossSection; handlers answer by setting e.CrossSection.
    ''' </summary>
    Public Event RequiresADPCrossSection As RequiresADPCrossSectionEventHandler

    Public Delegate Sub RequiresADPToADPCrossSectionEventHandler _
        (ByVal sender As Object, ByVal e As EventArgs)
    Public Event RequiresADPToADPCrossSection As RequiresADPToADPCrossSectionEventHandler

    ''' <summary>
    ''' Both are exposed only as read-only references, so callers set up a cut by changing this line
    ''' and this list in place before calling Recalculate.
    ''' </summary>
    Private oSelectionLine As New LineComponent
    Private oSelectionADPs As New List(Of AAdvacnedDrawingParametric)

    Public Sub New()
        MyBase.New()

    End Sub

    Public ReadOnly Property SelectionLine() As LineComponent
        Get
            Return oSelectionLine
        End Get
    End Property

    Public ReadOnly Property SelectionADPs() As List(Of AAdvacnedDrawingParametric)
        Get
            Return oSelectionADPs
        End Get
    End Property

    ''' <summary>
    ''' The result depends only on SelectionLine and SelectionADPs; the three recalculation
    ''' arguments are not read here.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        Dim oLine As LineComponent = Nothing
        Dim v As VectorComponent = Nothing

        Dim oLine2 As LineComponent = Nothing
        Dim v2 As VectorComponent = Nothing

        Dim oComponents As New List(Of IComponent)
        Dim ptIntersectionPoints As New List(Of PointD)
        Dim ptIntersectionPoints2 As New List(Of PointD)
        Dim ptIntersectionPoints3 As New List(Of PointD)
        Dim oIntersectionDistance As New List(Of Double)
        Dim oIntersectionDistance2 As New List(Of Double)
        Dim oIntersectionDistance3 As New List(Of Double)

        Dim oComponentToParent As New Dictionary(Of IComponent, AAdvacnedDrawingParametric)
        Dim oIntersectionPointsToComponentList As New Dictionary(Of PointD, List(Of IComponent))
        Dim oDistanceToIntersectionPointList As New Dictionary(Of Double, PointD)
        Dim oDistanceToIntersectionPointList2 As New Dictionary(Of Double, PointD)
        Dim oDistanceToIntersectionPointList3 As New Dictionary(Of Double, PointD)

        ' Adding pi reverses the segment's direction, so oLine runs 99999 units backwards from the
        ' start point. oLine2 keeps the direction and runs forward from the end point. For a
        ' segment from (0,0) to (10,0), the rays reach about (-99999,0) and (100009,0).
        v = Me.SelectionLine.GetVector
        v.GenerateFromMagnitudeAndDirection(99999, v.Direction + Math.PI)
        oLine = New LineComponent(Me.SelectionLine.StartPoint, v.GetDestinationPoint(Me.SelectionLine.StartPoint), False)

        v2 = Me.SelectionLine.GetVector
        v2.Magnitude = 99999
        oLine2 = New LineComponent(Me.SelectionLine.EndPoint, v2.GetDestinationPoint(Me.SelectionLine.EndPoint), False)

        ' Flattens every selected drawing into one component list and records which drawing owns
        ' each component.
        For Each oADP In Me.SelectionADPs

            ' A component shared by two selected drawings makes the dictionary Add throw.
            For Each oComponent As IComponent In oADP.Components
                oComponents.Add(oComponent)
                oComponentToParent.Add(oComponent, oADP)
            Next

        Next

        'get intersect points
        For Each oComponent In oComponents
            ' Points are keyed by PointD, so a point where several components meet is stored once,
            ' with its distance recorded once and every component appended to its list.
            For Each ptIntersection In Me.SelectionLine.GetIntersectionPoints(oComponent)

                If Not oIntersectionPointsToComponentList.ContainsKey(ptIntersection) Then
                    oIntersectionPointsToComponentList.Add(ptIntersection,
                                                           New List(Of IComponent))
                    oIntersectionPointsToComponentList(ptIntersection).Add(oComponent)
                    Dim ov As New VectorComponent
                    ov.GenerateFromStartPointEndPoint(Me.SelectionLine.StartPoint, ptIntersection)

                    oIntersectionDistance.Add(ov.Magnitude)
                    ' The distance is the dictionary key, so two different points at an equal
                    ' distance from the start point make this Add throw.
                    oDistanceToIntersectionPointList.Add(ov.Magnitude, ptIntersection)
                Else
                    oIntersectionPointsToComponentList(ptIntersection).Add(oComponent)
                End If

            Next

        Next

        ' The point dictionary is shared across the three passes. A point already found on the
        ' segment, such as one at the start point, is not added to this ray's list again; only its
        ' component is appended.
        For Each oComponent In oComponents
            For Each ptIntersection In oLine.GetIntersectionPoints(oComponent)

                If Not oIntersectionPointsToComponentList.ContainsKey(ptIntersection) Then
                    oIntersectionPointsToComponentList.Add(ptIntersection,
                                                           New List(Of IComponent))
                    oIntersectionPointsToComponentList(ptIntersection).Add(oComponent)
                    Dim ov As New VectorComponent
                    ov.GenerateFromStartPointEndPoint(Me.SelectionLine.StartPoint, ptIntersection)

                    oIntersectionDistance2.Add(ov.Magnitude)
                    oDistanceToIntersectionPointList2.Add(ov.Magnitude, ptIntersection)
                Else
                    oIntersectionPointsToComponentList(ptIntersection).Add(oComponent)
                End If

            Next

        Next

        For Each oComponent In oComponents
            For Each ptIntersection In oLine2.GetIntersectionPoints(oComponent)

                If Not oIntersectionPointsToComponentList.ContainsKey(ptIntersection) Then
                    oIntersectionPointsToComponentList.Add(ptIntersection,
                                                           New List(Of IComponent))
                    oIntersectionPointsToComponentList(ptIntersection).Add(oComponent)
                    Dim ov As New VectorComponent
                    ' Distances stay measured from the selection start, so for a segment of length
                    ' 10 the forward ray's new points all lie at distances of at least 10.
                    ov.GenerateFromStartPointEndPoint(Me.SelectionLine.StartPoint, ptIntersection)

                    oIntersectionDistance3.Add(ov.Magnitude)
                    oDistanceToIntersectionPointList3.Add(ov.Magnitude,
                                                          ptIntersection)
                Else
                    oIntersectionPointsToComponentList(ptIntersection).Add(oComponent)
                End If

            Next

        Next

        ' Sorting the distances and then looking up each point lists each line's points by their
        ' distance from the selection start. On the backward ray this runs outward, so a point at
        ' distance 3 comes before one at distance 50.
        oIntersectionDistance.Sort()
        For Each oDistance In oIntersectionDistance
            ptIntersectionPoints.Add(oDistanceToIntersectionPointList(oDistance))

        Next
        oIntersectionDistance2.Sort()
        For Each oDistance In oIntersectionDistance2
            ptIntersectionPoints2.Add(oDistanceToIntersectionPointList2(oDistance))
        Next
        oIntersectionDistance3.Sort()
        For Each oDistance In oIntersectionDistance3
            ptIntersectionPoints3.Add(oDistanceToIntersectionPointList3(oDistance))

        Next
    End Sub


    ''' <summary>
    ''' Raises the event synchronously and returns whatever CrossSection holds afterwards, which is
    ''' the value set by the last handler to set it, or Nothing if no handler is attached or none
    ''' sets it.
    ''' </summary>
    Protected Function OnRequiresADPCrossSection(ByVal SourceADP As AAdvacnedDrawingParametric,
                                            ByVal SelectionLine As LineComponent) As ACrossSectionADP

        Dim e As New RequiresADPCrossSectionEventArgs(SourceADP, SelectionLine)
        RaiseEvent RequiresADPCrossSection(Me, e)

        Return e.CrossSection
    End Function


End Class

''' <summary>
''' Concrete subclass with no members of its own, so it can be created where the abstract base
''' cannot.
''' </summary>
Public Class GenericCrossSectionADP
    Inherits ACrossSectionADP


End Class
