Imports WeltaRia.Interface
Imports ZALDETIA.SharedLibrary
''' <summary>
''' This is an ADP that accepts a component selection line and creates cross-sections through the 
''' components of our parent. This parametric can create a cross-section definition of a parent
''' or layout elements of a child ADP that are needed to create a specific cross-section.
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ACrossSectionADP
    Inherits AAdvacnedDrawingParametric

#Region " EVENT DEFINITIONS "

    ''' <summary>
    ''' Notes that we need another ADP (typically our Parent) to create this ADP
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event RequiresADPCrossSection(ByVal sender As Object, ByVal e As RequiresADPCrossSectionEventArgs)
    ''' <summary>
    ''' This erturns an ADP link we need to add components from one ADP to another.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event RequiresADPToADPCrossSection(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Carries the source ADP and selection line to a handler; CrossSection is writable so the
    ''' handler can put the resulting cross-section ADP in it.
    ''' </summary>
    Public Class RequiresADPCrossSectionEventArgs
        Inherits System.EventArgs

        Public Sub New(ByVal NewSourceADP As AAdvacnedDrawingParametric, _
                       ByVal NewSelectionLine As LineComponent)
            MyBase.New()
            oSourceADP = NewSourceADP
            oSelectionLine = NewSelectionLine
        End Sub

        ''' <summary>
        ''' Private variable to to indicate the Source ADP of the createion property
        ''' </summary>
        ''' <remarks></remarks>
        Private oSourceADP As AAdvacnedDrawingParametric = Nothing

        Public ReadOnly Property SourceADP() As AAdvacnedDrawingParametric
            Get
                Return oSourceADP
            End Get
        End Property

        ''' <summary>
        ''' The selection line that we are viewing our children through
        ''' </summary>
        ''' <remarks></remarks>
        Private oSelectionLine As LineComponent = New LineComponent

        Public ReadOnly Property SelectionLine() As LineComponent
            Get
                Return oSelectionLine
            End Get
        End Property

        ''' <summary>
        ''' The Cross-section ADP that will be returned to this ADP.
        ''' </summary>
        ''' <remarks></remarks>
        Private oCrossSection As ACrossSectionADP = Nothing

        Public Property CrossSection() As ACrossSectionADP
            Get
                Return oCrossSection
            End Get
            Set(ByVal value As ACrossSectionADP)
                oCrossSection = value
            End Set
        End Property

    End Class


#End Region

#Region " PROPERTY DEFINITIONS "
    ''' <summary>
    ''' The selection line which defines where we look through our children ADPs
    ''' to make our cross-section.
    ''' </summary>
    ''' <remarks></remarks>
    Private oSelectionLine As LineComponent = New LineComponent

    Public ReadOnly Property SelectionLine() As LineComponent
        Get
            Return oSelectionLine
        End Get
    End Property

    ''' <summary>
    ''' The live list is returned, so the parent fills it directly; it is read at each
    ''' recalculation.
    ''' </summary>
    Private oSelectionADPs As List(Of AAdvacnedDrawingParametric) = New List(Of AAdvacnedDrawingParametric)
    ''' <summary>
    ''' Used to create a cross-sections through our ADPs, as defined by our parent. 
    ''' Our Parent, Popualte this list by noting which ADPs we are going through.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectionADPs() As List(Of AAdvacnedDrawingParametric)
        Get
            Return oSelectionADPs
        End Get
    End Property

#End Region

#Region " RECALCULATION LOGIC "
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As AAdvacnedDrawingParametric.RecalculationDirections)

        ''''''''''''''''''
        ' Nested Sub to Walk up the tree and link each ADP from the given selection ADP to a tree ADP
        ' Then walk down to find components for each
        ''''''''''''''''''''''''''''''''''''''''''''''''
        Dim vLine, vLine2 As LineComponent
        Dim vLinePerp As VectorComponent
        Dim vParentSelection As VectorComponent

        'Find the VectorComponent that is perendicular to our selection line
        vLine = Nothing
        vLine2 = Nothing
        vLinePerp = Nothing

        Dim mvarAllComponents As New List(Of IComponent)

        Dim mvarSPIntPoint As New List(Of PointD)
        Dim mvarSpIntPoint2 As New List(Of PointD)
        Dim mvarSpIntPoint3 As New List(Of PointD)

        Dim mvarSPDistList As New List(Of Double)
        Dim mvarSPDistList2 As New List(Of Double)
        Dim mvarSPDistList3 As New List(Of Double)

        Dim mvarADPDict As New Dictionary(Of IComponent, AAdvacnedDrawingParametric)
        Dim mvarPointCompDict As New Dictionary(Of PointD, List(Of IComponent))
        Dim mvarPointFromStartDict As New Dictionary(Of Double, PointD)
        Dim mvarPointFromStartDict2 As New Dictionary(Of Double, PointD)
        Dim mvarPointFromStartDict3 As New Dictionary(Of Double, PointD)

        vParentSelection = SelectionLine.GetVector
        ' Turns the vector half a turn and stretches it to 99999 units, so vLine2 runs from the
        ' start point away from the selection line.
        vParentSelection.GenerateFromMagnitudeAndDirection(99999, vParentSelection.Direction + (Math.PI))
        vLine2 = New LineComponent(SelectionLine.StartPoint, vParentSelection.GetDestinationPoint(SelectionLine.StartPoint))

        vLinePerp = SelectionLine.GetVector
        vLinePerp.Magnitude = 99999
        vLine = New LineComponent(SelectionLine.EndPoint, vLinePerp.GetDestinationPoint(SelectionLine.EndPoint))
        Dim oADP As AAdvacnedDrawingParametric
        Dim oLineComp As LineComponent

        Dim oComp As IComponent
        Dim ptCenter As PointD
        Dim vVectDist As VectorComponent

        For Each oADP In SelectionADPs
            For Each oComp In oADP.Components
                mvarAllComponents.Add(oComp)
                ' Add throws if the same component belongs to two selection ADPs.
                mvarADPDict.Add(oComp, oADP)
            Next
        Next

        For Each oComp In mvarAllComponents
            For Each ptCenter In SelectionLine.GetIntersectionPoints(oComp)
                ' The dictionary is shared by all three passes. A point already found by an
                ' earlier pass only gets the extra component, and its distance is not listed
                ' again.
                If mvarPointCompDict.ContainsKey(ptCenter) = False Then
                    mvarPointCompDict.Add(ptCenter, New List(Of IComponent))
                    mvarPointCompDict(ptCenter).Add(oComp)
                    vVectDist = New VectorComponent
                    vVectDist.GenerateFromStartPointEndPoint(SelectionLine.StartPoint, ptCenter)
                    mvarSPDistList.Add(vVectDist.Magnitude)

                    ' Keyed by distance from the selection line's start: two different points at
                    ' the same distance make Add throw. The same applies to the other two passes.
                    mvarPointFromStartDict.Add(vVectDist.Magnitude, ptCenter)
                Else
                    mvarPointCompDict(ptCenter).Add(oComp)
                End If
            Next
        Next
 
        For Each oComp In mvarAllComponents
            For Each ptCenter In vLine2.GetIntersectionPoints(oComp)
                If mvarPointCompDict.ContainsKey(ptCenter) = False Then
                    mvarPointCompDict.Add(ptCenter, New List(Of IComponent))
                    mvarPointCompDict(ptCenter).Add(oComp)
                    vVectDist = New VectorComponent
                    ' Distances for points on the extensions are also measured from the selection
                    ' line's start point.
                    vVectDist.GenerateFromStartPointEndPoint(SelectionLine.StartPoint, ptCenter)
                    mvarSPDistList2.Add(vVectDist.Magnitude)

                    mvarPointFromStartDict2.Add(vVectDist.Magnitude, ptCenter)
                Else
                    mvarPointCompDict(ptCenter).Add(oComp)
                End If
            Next
        Next

        For Each oComp In mvarAllComponents
            For Each ptCenter In vLine.GetIntersectionPoints(oComp)
                If mvarPointCompDict.ContainsKey(ptCenter) = False Then
                    mvarPointCompDict.Add(ptCenter, New List(Of IComponent))
                    mvarPointCompDict(ptCenter).Add(oComp)
                    vVectDist = New VectorComponent
                    vVectDist.GenerateFromStartPointEndPoint(SelectionLine.StartPoint, ptCenter)
                    mvarSPDistList3.Add(vVectDist.Magnitude)

                    mvarPointFromStartDict3.Add(vVectDist.Magnitude, ptCenter)
                Else
                    mvarPointCompDict(ptCenter).Add(oComp)
                End If
            Next
        Next

        ' Sorting the distances and looking each one up gives the intersection points ordered by
        ' distance from the start point.
        mvarSPDistList.Sort()

        For Each dbldist As Double In mvarSPDistList
            mvarSPIntPoint.Add(mvarPointFromStartDict(dbldist))
        Next

        mvarSPDistList2.Sort()
        For Each dbldist2 As Double In mvarSPDistList2
            mvarSpIntPoint2.Add(mvarPointFromStartDict2(dbldist2))
        Next

        mvarSPDistList3.Sort()
        For Each dbldist3 As Double In mvarSPDistList3
            mvarSpIntPoint3.Add(mvarPointFromStartDict3(dbldist3))
        Next

        For intCount As Integer = 0 To (mvarSPIntPoint.Count - 1)
            Dim PKOrigfromcode As AAdvacnedDrawingParametric = mvarADPDict(mvarPointCompDict(mvarSPIntPoint(intCount))(0))
            If intCount > 0 Then

                For lpcount As Integer = Math.Min(intCount, mvarSpIntPoint2.Count) - 1 To 0 Step -1
                    If PKOrigfromcode Is mvarADPDict(mvarPointCompDict(mvarSpIntPoint2(lpcount))(0)) Then

                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' A new event argument is built for each raise.
    ''' </summary>
    Protected Sub OnRequiresADPCrossSection(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal SelectionLine As LineComponent)
        RaiseEvent RequiresADPCrossSection(Me, New RequiresADPCrossSectionEventArgs(SourceADP, SelectionLine))
    End Sub


#End Region

End Class
