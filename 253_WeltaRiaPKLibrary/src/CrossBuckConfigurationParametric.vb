Imports WeltaRia.PK3.PKLibrary

Public Class CrossBuckConfigurationParametric
    Inherits SpecialConfigurationParametric

#Region "Member Attributes"

    Private oAlphaRail As AAdvacnedDrawingParametric = Nothing
    Private oBetaRail As AAdvacnedDrawingParametric = Nothing
    Private oQ1Panel As AAdvacnedDrawingParametric = Nothing
    Private oQ2Panel As AAdvacnedDrawingParametric = Nothing
    Private oQ3Panel As AAdvacnedDrawingParametric = Nothing
    Private oQ4Panel As AAdvacnedDrawingParametric = Nothing
    Private oLeftSplitRail As AAdvacnedDrawingParametric = Nothing
    Private oRightSplitRail As AAdvacnedDrawingParametric = Nothing
    ''' <summary>
    ''' Full rail width in model units. Half of it is offset to each side of the diagonal.
    ''' </summary>
    Private dRailThickness As Double = 3.0

#End Region

#Region "Member Properties"

    Public Property AlphaRail() As AAdvacnedDrawingParametric
        Get
            Return oAlphaRail
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            oAlphaRail = Value
            OnPropertyChanged("AlphaRail")
        End Set
    End Property

    Public Property BetaRail() As AAdvacnedDrawingParametric
        Get
            Return oBetaRail
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            oBetaRail = Value
            OnPropertyChanged("BetaRail")
        End Set
    End Property

    Public Property Q1Panel() As AAdvacnedDrawingParametric
        Get
            Return oQ1Panel
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            oQ1Panel = Value
            OnPropertyChanged("Q1Panel")
        End Set
    End Property

    Public Property Q2Panel() As AAdvacnedDrawingParametric
        Get
            Return oQ2Panel
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            oQ2Panel = Value
            OnPropertyChanged("Q2Panel")
        End Set
    End Property

    Public Property Q3Panel() As AAdvacnedDrawingParametric
        Get
            Return oQ3Panel
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            oQ3Panel = Value
            OnPropertyChanged("Q3Panel")
        End Set
    End Property

    Public Property Q4Panel() As AAdvacnedDrawingParametric
        Get
            Return oQ4Panel
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            oQ4Panel = Value
            OnPropertyChanged("Q4Panel")
        End Set
    End Property

    Public Property RailThickness() As Double
        Get
            Return dRailThickness
        End Get
        Set(ByVal Value As Double)
            dRailThickness = Value
            OnPropertyChanged("RailThickness")
        End Set
    End Property

    Public Property LeftSplitRail() As AAdvacnedDrawingParametric
        Get
            Return oLeftSplitRail
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            oLeftSplitRail = Value
            OnPropertyChanged("LeftSplitRail")
        End Set
    End Property

    Public Property RightSplitRail() As AAdvacnedDrawingParametric
        Get
            Return oRightSplitRail
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            oRightSplitRail = Value
            OnPropertyChanged("RightSplitRail")
        End Set
    End Property

    Public Overrides ReadOnly Property StandardSpecialPanelType() As StandardSpecialTypes
        Get
            Return StandardSpecialTypes.CrossBuck
        End Get
    End Property

#End Region

#Region "Public Methods"

    'Constructor
    Public Sub New()

        'Set the calculation specifications object
        MyBase.CalculationSpecifications = New CrossBuckConfigurationCalculationSpecifications(Me)

        'Set the drawing settings of this object to draw on the special window layer
        Me.DrawingSettings.LayerDrawOrder = 100
        Me.DrawingSettings.SelectionOrder = 100 'Set the selection order to 100
        Me.DrawingSettings.LayerName = "Special Panel"
        Me.DrawingSettings.UseAssignedWindowNameForLayerName = False

    End Sub

    'Dispose of any adorners and my child parametrics
    Public Overrides Sub Dispose()

        'Allow the base class to dispose of the outer shape object and the adorners
        MyBase.Dispose()

        ' Each child is set to Nothing after disposal, so GetChildADPs, serialization and
        ' drawing skip it afterwards.
        If IsNothing(oAlphaRail) = False Then
            oAlphaRail.Dispose()
            oAlphaRail = Nothing
        End If
        If IsNothing(oBetaRail) = False Then
            oBetaRail.Dispose()
            oBetaRail = Nothing
        End If
        If IsNothing(oQ1Panel) = False Then
            oQ1Panel.Dispose()
            oQ1Panel = Nothing
        End If
        If IsNothing(oQ2Panel) = False Then
            oQ2Panel.Dispose()
            oQ2Panel = Nothing
        End If
        If IsNothing(oQ3Panel) = False Then
            oQ3Panel.Dispose()
            oQ3Panel = Nothing
        End If
        If IsNothing(oQ4Panel) = False Then
            oQ4Panel.Dispose()
            oQ4Panel = Nothing
        End If
        If IsNothing(oLeftSplitRail) = False Then
            oLeftSplitRail.Dispose()
            oLeftSplitRail = Nothing
        End If
        If IsNothing(oRightSplitRail) = False Then
            oRightSplitRail.Dispose()
            oRightSplitRail = Nothing
        End If

    End Sub

    'If recalculatede is called on this parametric, it will in turn recalculate all of its children
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        'Clear the child parametrics collection so that it can be loaded again with the current child parametrics of this object
        Me.ChildParametrics.Clear()

        'Recalculate all of my rails
        RecalculateRails(RecalculationSource)

        'Recalculate all of my panels
        Me.RecalculatePanels(RecalculationSource)

        'Call the base recalculate
        MyBase.RecalculateAdorners()

        'Trigger the custom recalculate event to cascade the recalculate call down the parametric hierarchy
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub

#End Region

#Region "Private Methods"

    'Recalculates the rails that form the x brace.  This includes the alpha rail (from upper left to 
    'lower right) and the beta rail (from lower left to upper right).  If one of the rails hits another
    'rail, that rail is split into two distinct rails - one goes to the left of the major rail, and one
    'goes to the right of the major rail
    Private Sub RecalculateRails(ByVal RecalculationSource As AAdvacnedDrawingParametric)

        'Create a line across the panel from the upper left corner to the lower right to determine which rail orientation falls farthest to the upper left
        Dim oUpperLeftToLowerRightLine As New LineComponent
        'Create a line across the panel from the lower left corner to the upper right to determine which rail orientation falls farthest to the lower left
        Dim oLowerLeftToUpperRightLine As New LineComponent
        'Create a vector aligned with the lines so we can offset the lines out to the ends
        Dim oTempVector As New VectorComponent

        Dim bRecalculateAlphaRail, bRecalculateBetaRail, bRecalculateSplitRail As Boolean

        bRecalculateAlphaRail = True
        bRecalculateBetaRail = True
        bRecalculateSplitRail = True

        ' BottomLeftToTopRightOnly keeps only the alpha rail, and TopLeftToBottomRightOnly
        ' keeps only the beta rail. NotSpecified keeps both rails with no split. The two Split
        ' options keep both rails and the split pair.
        Select Case Me.CalculationSpecifications.CrossRailSplitOption
            Case CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.BottomLeftToTopRightOnly
                bRecalculateBetaRail = False
                bRecalculateSplitRail = False
            Case CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.TopLeftToBottomRightOnly
                bRecalculateAlphaRail = False
                bRecalculateSplitRail = False
            Case CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.NotSpecified
                bRecalculateSplitRail = False
        End Select

        'Adjust the wanted subitems
        ResetChildParametric(oAlphaRail, bRecalculateAlphaRail, True)
        ResetChildParametric(oBetaRail, bRecalculateBetaRail, True)
        ResetChildParametric(oLeftSplitRail, bRecalculateSplitRail, True)
        ResetChildParametric(oRightSplitRail, bRecalculateSplitRail, True)

        'Set up the upper left to lower right line
        oUpperLeftToLowerRightLine.StartPoint = New PointD(Me.ParentParametric.StartX, Me.ParentParametric.StartY)
        oUpperLeftToLowerRightLine.EndPoint = New PointD(Me.ParentParametric.StartX + Me.ParentParametric.Width, Me.ParentParametric.StartY + Me.ParentParametric.Height)

        'Set up the lower left to uper right line
        oLowerLeftToUpperRightLine.StartPoint = New PointD(Me.ParentParametric.StartX, Me.ParentParametric.StartY + Me.ParentParametric.Height)
        oLowerLeftToUpperRightLine.EndPoint = New PointD(Me.ParentParametric.StartX + Me.ParentParametric.Width, Me.ParentParametric.StartY)

        'Extend both these lines out
        oTempVector.GenerateFromStartPointEndPoint(oUpperLeftToLowerRightLine.StartPoint, oUpperLeftToLowerRightLine.EndPoint)
        ' Pushes each diagonal 100 units past both corners so the rail rectangle overshoots
        ' the frame, and the fill below trims it back to the frame. For a 300 by 400 frame at
        ' (0,0), the diagonal's unit direction is (0.6,0.8). The end point moves from
        ' (300,400) to (360,480), and, after the direction is reversed, the start point moves
        ' from (0,0) to (-60,-80).
        oTempVector.Magnitude = 100
        oUpperLeftToLowerRightLine.EndPoint = oTempVector.GetDestinationPoint(oUpperLeftToLowerRightLine.EndPoint)
        ' Reversing the direction by PI lets the same 100-unit vector move the start point
        ' outward.
        oTempVector.Direction += Math.PI
        oUpperLeftToLowerRightLine.StartPoint = oTempVector.GetDestinationPoint(oUpperLeftToLowerRightLine.StartPoint)

        oTempVector.GenerateFromStartPointEndPoint(oLowerLeftToUpperRightLine.StartPoint, oLowerLeftToUpperRightLine.EndPoint)
        oTempVector.Magnitude = 100
        oLowerLeftToUpperRightLine.EndPoint = oTempVector.GetDestinationPoint(oLowerLeftToUpperRightLine.EndPoint)
        oTempVector.Direction += Math.PI
        oLowerLeftToUpperRightLine.StartPoint = oTempVector.GetDestinationPoint(oLowerLeftToUpperRightLine.StartPoint)

        'Now find the intersection of the extended lines, and we will use this to determine the underlying frame upon which to rebuild the XBrace
        Dim oModelSpaceIntersection As PointD
        ' The loop body is empty. The variable simply ends up holding the last point returned.
        For Each oModelSpaceIntersection In oUpperLeftToLowerRightLine.GetIntersectionPoints(oLowerLeftToUpperRightLine)
            'The two lines should only cross one time, so the last point found is kept
        Next 'For each model space intersection point

        'Create the alpha rail and assign it to this panel
        If bRecalculateAlphaRail = True Then
            Dim oLowerRightToUpperLeftVector As New VectorComponent
            Dim oLowerRightToUpperRightVector As New VectorComponent
            oLowerRightToUpperLeftVector.GenerateFromStartPointEndPoint(oUpperLeftToLowerRightLine.StartPoint, oUpperLeftToLowerRightLine.EndPoint)
            ' The first Generate call only sets the direction along the diagonal. This call
            ' replaces it with a half-thickness vector turned 90 degrees, so the call order
            ' matters. With a thickness of 3, the two edges sit 1.5 either side of the
            ' diagonal.
            oLowerRightToUpperLeftVector.GenerateFromMagnitudeAndDirection(Me.RailThickness / 2, oLowerRightToUpperLeftVector.Direction + (Math.PI / 2))
            oLowerRightToUpperRightVector.GenerateFromStartPointEndPoint(oUpperLeftToLowerRightLine.StartPoint, oUpperLeftToLowerRightLine.EndPoint)
            oLowerRightToUpperRightVector.GenerateFromMagnitudeAndDirection(Me.RailThickness / 2, oLowerRightToUpperRightVector.Direction - (Math.PI / 2))

            oAlphaRail.Components.Clear()
            ' Four lines traced as one closed loop: the first long edge from start to end, the
            ' cap at the end, the second long edge back, and the cap at the start.
            ' FindRailHeadAndSill relies on the two long edges running in opposite directions.
            oAlphaRail.Components.Add(New LineComponent(oLowerRightToUpperLeftVector.GetDestinationPoint(oUpperLeftToLowerRightLine.StartPoint), oLowerRightToUpperLeftVector.GetDestinationPoint(oUpperLeftToLowerRightLine.EndPoint), False))
            oAlphaRail.Components.Add(New LineComponent(oLowerRightToUpperLeftVector.GetDestinationPoint(oUpperLeftToLowerRightLine.EndPoint), oLowerRightToUpperRightVector.GetDestinationPoint(oUpperLeftToLowerRightLine.EndPoint), False))
            oAlphaRail.Components.Add(New LineComponent(oLowerRightToUpperRightVector.GetDestinationPoint(oUpperLeftToLowerRightLine.EndPoint), oLowerRightToUpperRightVector.GetDestinationPoint(oUpperLeftToLowerRightLine.StartPoint), False))
            oAlphaRail.Components.Add(New LineComponent(oLowerRightToUpperRightVector.GetDestinationPoint(oUpperLeftToLowerRightLine.StartPoint), oLowerRightToUpperLeftVector.GetDestinationPoint(oUpperLeftToLowerRightLine.StartPoint), False))

            Dim oAlphaRailFillDef As New List(Of IComponent)
            oAlphaRailFillDef.AddRange(Me.ParentParametric.GetReversedComponents)
            oAlphaRailFillDef.AddRange(oAlphaRail.GetReversedComponents)
            ' The fill is seeded at the crossing of the two diagonals. That point lies on both
            ' rails' centre lines, so the region found is the one that contains the crossing.
            Dim oAlphaRailFromFill As AAdvacnedDrawingParametric = oAlphaRail.GetFilledObject(oAlphaRailFillDef.ToArray, oModelSpaceIntersection)
            ' When no filled region comes back, the rail keeps the unclipped rectangle and is
            ' not recalculated.
            If IsNothing(oAlphaRailFromFill) = False Then
                oAlphaRail.SimpleCopyFromExisting(oAlphaRailFromFill)
                oAlphaRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If 'If IsNothing(oAlphaRailFromFill) = False Then
        End If 'If bRecalculateAlphaRail = true Then

        'Create the beta rail and assign it to this panel
        If bRecalculateBetaRail = True Then
            Dim oLowerLeftToUpperRightVector As New VectorComponent
            Dim oLowerLeftToUpperLeftVector As New VectorComponent
            oLowerLeftToUpperRightVector.GenerateFromStartPointEndPoint(oLowerLeftToUpperRightLine.StartPoint, oLowerLeftToUpperRightLine.EndPoint)
            oLowerLeftToUpperRightVector.GenerateFromMagnitudeAndDirection(Me.RailThickness / 2, oLowerLeftToUpperRightVector.Direction + (Math.PI / 2))
            oLowerLeftToUpperLeftVector.GenerateFromStartPointEndPoint(oLowerLeftToUpperRightLine.StartPoint, oLowerLeftToUpperRightLine.EndPoint)
            oLowerLeftToUpperLeftVector.GenerateFromMagnitudeAndDirection(Me.RailThickness / 2, oLowerLeftToUpperLeftVector.Direction - (Math.PI / 2))

            oBetaRail.Components.Clear()
            oBetaRail.Components.Add(New LineComponent(oLowerLeftToUpperRightVector.GetDestinationPoint(oLowerLeftToUpperRightLine.StartPoint), oLowerLeftToUpperRightVector.GetDestinationPoint(oLowerLeftToUpperRightLine.EndPoint), False))
            oBetaRail.Components.Add(New LineComponent(oLowerLeftToUpperRightVector.GetDestinationPoint(oLowerLeftToUpperRightLine.EndPoint), oLowerLeftToUpperLeftVector.GetDestinationPoint(oLowerLeftToUpperRightLine.EndPoint), False))
            oBetaRail.Components.Add(New LineComponent(oLowerLeftToUpperLeftVector.GetDestinationPoint(oLowerLeftToUpperRightLine.EndPoint), oLowerLeftToUpperLeftVector.GetDestinationPoint(oLowerLeftToUpperRightLine.StartPoint), False))
            oBetaRail.Components.Add(New LineComponent(oLowerLeftToUpperLeftVector.GetDestinationPoint(oLowerLeftToUpperRightLine.StartPoint), oLowerLeftToUpperRightVector.GetDestinationPoint(oLowerLeftToUpperRightLine.StartPoint), False))

            Dim oBetaRailFillDef As New List(Of IComponent)
            oBetaRailFillDef.AddRange(Me.ParentParametric.GetReversedComponents)
            oBetaRailFillDef.AddRange(oBetaRail.GetReversedComponents)
            ' Seeded at the same crossing point as the alpha rail, for the same reason.
            Dim oBetaRailFromFill As AAdvacnedDrawingParametric = oBetaRail.GetFilledObject(oBetaRailFillDef.ToArray, oModelSpaceIntersection)

            If IsNothing(oBetaRailFromFill) = False Then
                oBetaRail.SimpleCopyFromExisting(oBetaRailFromFill)
                oBetaRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If 'If IsNothing(oBetaRailFromFill) = False Then
        End If 'If bRecalculateBetaRail = True Then

        'Create the minor split rail
        If bRecalculateSplitRail = True Then
            ' The rail named by the split option is the minor one and gets cut around the
            ' other. ShouldDrawChildParametric hides that same rail, so that only its two
            ' pieces are drawn.
            If Me.CalculationSpecifications.CrossRailSplitOption = CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.SplitByTopLeftToBottomRightRail Then
                RecalculateSplitRails(oAlphaRail, oUpperLeftToLowerRightLine, oBetaRail, oLowerLeftToUpperRightLine)
            Else
                RecalculateSplitRails(oBetaRail, oLowerLeftToUpperRightLine, oAlphaRail, oUpperLeftToLowerRightLine)
            End If 'If Me.CalculationSpecifications.CrossRailSplitOption = CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.SplitByTopLeftToBottomRightRail Then

        End If 'If bRecalculateSplitRail = True Then

    End Sub

    'Calculates the Major and Minor split rails according to the passed in items
    Private Sub RecalculateSplitRails(ByVal minorRail As AAdvacnedDrawingParametric, ByVal minorRailGuideLine As LineComponent, ByVal majorRail As AAdvacnedDrawingParametric, ByVal majorRailGuideLine As LineComponent)

        'Grab the minor rail's head and sill
        Dim oMinorHeadRail As LineComponent = Nothing
        Dim oMinorSillRail As LineComponent = Nothing
        Dim nMinorHeadIndex As Integer = 0
        Dim nMinorSillIndex As Integer = 0

        'Grab the major rail's head and sill
        Dim oMajorHeadRail As LineComponent = Nothing
        Dim oMajorSillRail As LineComponent = Nothing
        Dim nMajorHeadIndex As Integer = 0
        Dim nMajorSillIndex As Integer = 0

        ' This runs after the minor and major rails have been filled and recalculated, so the
        ' head and sill are searched for in the clipped outlines, not in the raw rectangles.
        If FindRailHeadAndSill(minorRail, minorRailGuideLine, oMinorHeadRail, oMinorSillRail, nMinorHeadIndex, nMinorSillIndex) = False Then
            Exit Sub
        End If

        If FindRailHeadAndSill(majorRail, majorRailGuideLine, oMajorHeadRail, oMajorSillRail, nMajorHeadIndex, nMajorSillIndex) = False Then
            Exit Sub
        End If

        ' if it reaches here, we found the head and sill for both rails.  Time to do the math...

        'Find the intersection of the minor sill with the major sill
        Dim oMinorSillIntersectionPoints As List(Of PointD) = oMinorSillRail.GetIntersectionPoints(oMajorSillRail)
        'Find the intersection of the minor head with the major sill
        Dim oMinorHeadIntersectionPoints As List(Of PointD) = oMinorHeadRail.GetIntersectionPoints(oMajorSillRail)

        'Find the intersection of the minor sill with the major head
        Dim oMinorSillMajorInterSectionPoints As List(Of PointD) = oMinorSillRail.GetIntersectionPoints(oMajorHeadRail)
        'Find the intersection of the minor head with the major head
        Dim oMinorHeadMajorIntersectionPoints As List(Of PointD) = oMinorHeadRail.GetIntersectionPoints(oMajorHeadRail)

        ' Each of the four crossings between the minor rail's head and sill and the major
        ' rail's head and sill must be a single point. If any of them is not, the split rails
        ' keep the empty component lists that ResetChildParametric left them with.
        If oMinorSillIntersectionPoints.Count = 1 Then
            If oMinorSillMajorInterSectionPoints.Count <> 1 Then
                Exit Sub
            End If
            If oMinorHeadIntersectionPoints.Count <> 1 Then
                Exit Sub
            End If
            If oMinorHeadMajorIntersectionPoints.Count <> 1 Then
                Exit Sub
            End If

            Dim oM1_M As PointD = oMinorHeadMajorIntersectionPoints(0)
            Dim oM2_M As PointD = oMinorHeadIntersectionPoints(0)

            ' Sorts the two head cut points by X so that oM1_M is always the leftmost one. The
            ' minor head may meet the major sill first or the major head first, depending on
            ' which rail is minor.
            If oM1_M.X > oM2_M.X Then
                oM2_M = oMinorHeadMajorIntersectionPoints(0)
                oM1_M = oMinorHeadIntersectionPoints(0)
            End If

            Dim oM1_Sill As PointD = oMinorSillMajorInterSectionPoints(0)
            Dim oM2_Sill As PointD = oMinorSillIntersectionPoints(0)

            ' Same left-to-right sort for the two sill cut points, so that oM1_Sill is the
            ' leftmost.
            If oM1_Sill.X > oM2_Sill.X Then
                oM2_Sill = oMinorSillMajorInterSectionPoints(0)
                oM1_Sill = oMinorSillIntersectionPoints(0)
            End If

            ' if it reach this point we have 2 rail we can split without problem.
            Dim oMinorHeadRail_A As New LineComponent(oMinorHeadRail.StartPoint, oM1_M, oMinorHeadRail.ComponentLocation, False)
            ' Both guide lines start at the parent's StartX and end at StartX plus Width. With
            ' a positive width the head therefore runs toward larger X, so piece A (start to
            ' left cut) is the left piece and piece B (right cut to end) is the right piece.
            Dim oMinorHeadRail_B As New LineComponent(oM2_M, oMinorHeadRail.EndPoint, oMinorHeadRail.ComponentLocation, False)

            ' The sill runs opposite to the head, so its start point lies on the right. Piece
            ' A goes from the left cut to the sill end, and piece B goes from the sill start
            ' to the right cut.
            Dim oMinorSillRail_A As New LineComponent(oM1_Sill, oMinorSillRail.EndPoint, oMinorSillRail.ComponentLocation, False)
            Dim oMinorSillRail_B As New LineComponent(oMinorSillRail.StartPoint, oM2_Sill, oMinorSillRail.ComponentLocation, False)

            ' These two lines close each piece across the gap left by the major rail. The
            ' first joins the left head cut to the left sill cut. The second joins the right
            ' sill cut to the right head cut.
            Dim oFirstLsalLine As New LineComponent(oMinorHeadRail_A.EndPoint, oMinorSillRail_A.StartPoint, ComponentLocations.RightSide, False)
            Dim oSecondLsalLine As New LineComponent(oMinorSillRail_B.EndPoint, oMinorHeadRail_B.StartPoint, ComponentLocations.LeftSide, False)

            'Assign the split rails.
            If nMinorHeadIndex < nMinorSillIndex Then
                ' right rail runs from the head to the sill
                oRightSplitRail.Components.Add(oSecondLsalLine)
                ' Each piece takes the run of the minor rail's closed outline that lies on its
                ' side of the head and sill. With the head at index 0 and the sill at 2 of
                ' four components, the right piece is: second closing line, head B, component
                ' 1, sill B. The left piece is: head A, first closing line, sill A, component
                ' 3. Both pieces then end where they began.
                oRightSplitRail.Components.Add(oMinorHeadRail_B)
                ' Components are cloned, so the split rails never share line objects with the
                ' minor rail.
                For i As Integer = nMinorHeadIndex + 1 To nMinorSillIndex - 1
                    oRightSplitRail.Components.Add(minorRail.Components(i).CloneComponent)
                Next
                oRightSplitRail.Components.Add(oMinorSillRail_B)

                ' left rail takes the components before the head and after the sill
                For i As Integer = 0 To nMinorHeadIndex - 1
                    oLeftSplitRail.Components.Add(minorRail.Components(i).CloneComponent)
                Next
                oLeftSplitRail.Components.Add(oMinorHeadRail_A)
                oLeftSplitRail.Components.Add(oFirstLsalLine)
                oLeftSplitRail.Components.Add(oMinorSillRail_A)

                For i As Integer = nMinorSillIndex + 1 To minorRail.Components.Count - 1
                    oLeftSplitRail.Components.Add(minorRail.Components(i).CloneComponent)
                Next
            Else
                ' right rail runs from the head around to the sill

                oRightSplitRail.Components.Add(oSecondLsalLine)

                ' Here the sill comes before the head in the outline. The right piece's run
                ' therefore wraps from after the head, past the last index, back through index
                ' 0 up to the sill.
                oRightSplitRail.Components.Add(oMinorHeadRail_B)
                For i As Integer = nMinorHeadIndex + 1 To minorRail.Components.Count - 1
                    oRightSplitRail.Components.Add(minorRail.Components(i).CloneComponent)
                Next

                For i As Integer = 0 To nMinorSillIndex - 1
                    oRightSplitRail.Components.Add(minorRail.Components(i).CloneComponent)
                Next

                oRightSplitRail.Components.Add(oMinorSillRail_B)

                ' left rail takes the components between the sill and the head
                For i As Integer = nMinorSillIndex + 1 To nMinorHeadIndex - 1
                    oLeftSplitRail.Components.Add(minorRail.Components(i).CloneComponent)
                Next

                oLeftSplitRail.Components.Add(oMinorHeadRail_A)
                oLeftSplitRail.Components.Add(oFirstLsalLine)
                oLeftSplitRail.Components.Add(oMinorSillRail_A)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Picks out the two long sides of a rail outline. The head is the line that runs the same
    ''' way as the guide line, within 0.0001 radians. The sill is the line that runs the
    ''' opposite way, within 0.0001 of PI. Components that are not lines are skipped. The
    ''' function returns False, with both indexes at -1 or at the last match, when either side
    ''' is missing or when more than one line matches the same side, because the split could not
    ''' tell which edge to cut.
    ''' </summary>
    Private Shared Function FindRailHeadAndSill(ByVal rail As AAdvacnedDrawingParametric, ByVal guideLine As LineComponent, ByRef headLine As LineComponent, ByRef sillLine As LineComponent, ByRef headLineIndex As Integer, ByRef sillLineIndex As Integer) As Boolean

        headLine = Nothing
        sillLine = Nothing
        headLineIndex = -1
        sillLineIndex = -1

        Dim guideLineDirection As Double = guideLine.Direction

        ' The last matching line still overwrites the output, but the function reports failure
        ' once this flag is set.
        Dim moreThanOneMach As Boolean = False


        For i As Integer = 0 To rail.Components.Count - 1
            Dim rcLine As LineComponent = TryCast(rail.Components(i), LineComponent)

            If rcLine IsNot Nothing Then
                Dim angleSubs As Double = Math.Abs(rcLine.Direction - guideLineDirection)

                If angleSubs < 0.0001 Then
                    If headLine IsNot Nothing Then
                        moreThanOneMach = True
                    End If
                    headLine = rcLine
                    headLineIndex = i
                ElseIf Math.Abs(angleSubs - Math.PI) < 0.0001 Then
                    If sillLine IsNot Nothing Then
                        moreThanOneMach = True
                    End If
                    sillLine = rcLine
                    sillLineIndex = i
                End If
            End If

        Next

        If headLine Is Nothing OrElse sillLine Is Nothing OrElse moreThanOneMach Then
            Return False
        End If

        Return True
    End Function


    'Redraws the panels that fall within the quadrants created by the rail intersection
    Private Sub RecalculatePanels(ByVal RecalculationSource As AAdvacnedDrawingParametric)

        Dim nCurrentQuadrantNumber As Integer = 0
        Select Case Me.CalculationSpecifications.CrossRailSplitOption
            Case CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.TopLeftToBottomRightOnly
                ResetChildParametric(oQ1Panel, True, False)
                ResetChildParametric(oQ2Panel, True, False)
                ResetChildParametric(oQ3Panel, False, False)
                ResetChildParametric(oQ4Panel, False, False)

                ' Only the beta rail exists in this mode. The first piece of the subdivision
                ' becomes Q1 and the second becomes Q2. Any further pieces are ignored, and if
                ' fewer come back the unfilled panel stays empty.
                For Each oTempPanel As AAdvacnedDrawingParametric In Me.ParentParametric.GetSubdividedADP(oBetaRail, 0.1, New List(Of PointD))
                    Select Case nCurrentQuadrantNumber
                        Case 0
                            oQ1Panel.SimpleCopyFromExisting(oTempPanel)
                            oQ1Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                        Case 1
                            oQ2Panel.SimpleCopyFromExisting(oTempPanel)
                            oQ2Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                    End Select
                    nCurrentQuadrantNumber += 1
                Next 'For Each oTempPanel As AAdvacnedDrawingParametric In Me.ParentParametric.GetSubdividedADP(oBetaRail, 0.1)
            Case CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.BottomLeftToTopRightOnly
                ResetChildParametric(oQ1Panel, True, False)
                ResetChildParametric(oQ2Panel, True, False)
                ResetChildParametric(oQ3Panel, False, False)
                ResetChildParametric(oQ4Panel, False, False)

                ' Only the alpha rail exists in this mode. The first piece becomes Q2 and the
                ' second becomes Q1.
                For Each oTempPanel As AAdvacnedDrawingParametric In Me.ParentParametric.GetSubdividedADP(oAlphaRail, 0.1, New List(Of PointD))
                    Select Case nCurrentQuadrantNumber
                        Case 0
                            oQ2Panel.SimpleCopyFromExisting(oTempPanel)
                            oQ2Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                        Case 1
                            oQ1Panel.SimpleCopyFromExisting(oTempPanel)
                            oQ1Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                    End Select
                    nCurrentQuadrantNumber += 1
                Next 'For Each oTempPanel As AAdvacnedDrawingParametric In Me.ParentParametric.GetSubdividedADP(oAlphaRail, 0.1)


            Case Else
                ResetChildParametric(oQ1Panel, True, False)
                ResetChildParametric(oQ2Panel, True, False)
                ResetChildParametric(oQ3Panel, True, False)
                ResetChildParametric(oQ4Panel, True, False)

                ' The parent is cut by the alpha rail, then each half is cut by the beta rail.
                ' The pieces, in the order they come back, fill Q2, Q3, Q1 and Q4. This also
                ' covers the split modes, which subdivide by the whole rails, not by the split
                ' pieces.
                For Each oTempIntermediatePanel As AAdvacnedDrawingParametric In Me.ParentParametric.GetSubdividedADP(oAlphaRail, 0.1, New List(Of PointD))
                    For Each oTempPanel As AAdvacnedDrawingParametric In oTempIntermediatePanel.GetSubdividedADP(oBetaRail, 0.1, New List(Of PointD))
                        Select Case nCurrentQuadrantNumber
                            Case 0
                                oQ2Panel.SimpleCopyFromExisting(oTempPanel)
                                oQ2Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                            Case 1
                                oQ3Panel.SimpleCopyFromExisting(oTempPanel)
                                oQ3Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                            Case 2
                                oQ1Panel.SimpleCopyFromExisting(oTempPanel)
                                oQ1Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                            Case 3
                                oQ4Panel.SimpleCopyFromExisting(oTempPanel)
                                oQ4Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                        End Select
                        nCurrentQuadrantNumber += 1
                    Next 'For Each oTempPanel As AAdvacnedDrawingParametric In oTempIntermediatePanel.GetSubdividedADP(oBetaRail, 0.1)
                Next 'For Each oTempIntermediatePanel As AAdvacnedDrawingParametric In Me.ParentParametric.GetSubdividedADP(oAlphaRail, 0.1)

        End Select

    End Sub

    'Receives a parametric and ensures that it is properly added and/or removed to the 
    'Child parametrics collection dependant on the usesThisChild boolean value.  If this
    'variable is true and the child is null, instantiate it.  If it is false, set it to null
    Private Sub ResetChildParametric(ByRef child As AAdvacnedDrawingParametric, ByVal usesThisChild As Boolean, ByVal childIsRail As Boolean)

        ' The child is taken out first and re-added at the end, so repeated calls never list
        ' it twice. It is passed ByRef so this method can create it or set the caller's field
        ' to Nothing.
        If IsNothing(child) = False Then
            Me.ChildParametrics.Remove(child)
        End If

        If usesThisChild = False Then
            child = Nothing
        Else
            If IsNothing(child) Then
                If childIsRail = True Then
                    ' Rails are built as GeneralShapeParametric and panels as
                    ' SnRGlassPanelParametric. These are the same types
                    ' LoadCustomSerialization creates for each element.
                    child = New GeneralShapeParametric
                Else
                    child = New SnRGlassPanelParametric
                End If
                ' The shape comes from the components set in this class, not from the child's
                ' own calculation.
                child.AutoCalculateShape = False
                MyBase.OnSubParametricAdded(Me, child)
            Else
                ' An existing child is reused with its components cleared. Anything not
                ' rebuilt in this pass stays empty instead of keeping stale geometry.
                child.Components.Clear()
            End If
            Me.ChildParametrics.Add(child)
        End If

    End Sub

    'Copies all of the validly defined information from the source object into this one
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)

        'Allow the base class to copy its information first
        MyBase.CopyFromExisting(SourceObject)

        'Pull my specific source object
        Dim oCrossBuckSource As CrossBuckConfigurationParametric = TryCast(SourceObject, CrossBuckConfigurationParametric)

        'Find out if I have a source object
        If IsNothing(oCrossBuckSource) = False Then

            Me.dRailThickness = oCrossBuckSource.dRailThickness

            ' Each child is cloned, so the copy never shares rails or panels with the source.
            ' A child that is Nothing in the source clears the matching one here.
            If IsNothing(oCrossBuckSource.oAlphaRail) = False Then
                Me.oAlphaRail = oCrossBuckSource.oAlphaRail.Clone
            Else
                Me.oAlphaRail = Nothing
            End If

            If IsNothing(oCrossBuckSource.oBetaRail) = False Then
                Me.oBetaRail = oCrossBuckSource.oBetaRail.Clone
            Else
                Me.oBetaRail = Nothing
            End If

            If IsNothing(oCrossBuckSource.oQ1Panel) = False Then
                Me.oQ1Panel = oCrossBuckSource.oQ1Panel.Clone
            Else
                Me.oQ1Panel = Nothing
            End If

            If IsNothing(oCrossBuckSource.oQ2Panel) = False Then
                Me.oQ2Panel = oCrossBuckSource.oQ2Panel.Clone
            Else
                Me.oQ2Panel = Nothing
            End If

            If IsNothing(oCrossBuckSource.oQ3Panel) = False Then
                Me.oQ3Panel = oCrossBuckSource.oQ3Panel.Clone
            Else
                Me.oQ3Panel = Nothing
            End If

            If IsNothing(oCrossBuckSource.oQ4Panel) = False Then
                Me.oQ4Panel = oCrossBuckSource.oQ4Panel.Clone
            Else
                Me.oQ4Panel = Nothing
            End If

            If IsNothing(oCrossBuckSource.oLeftSplitRail) = False Then
                Me.oLeftSplitRail = oCrossBuckSource.oLeftSplitRail.Clone
            Else
                Me.oLeftSplitRail = Nothing
            End If

            If IsNothing(oCrossBuckSource.oRightSplitRail) = False Then
                Me.oRightSplitRail = oCrossBuckSource.oRightSplitRail.Clone
            Else
                Me.oRightSplitRail = Nothing
            End If

        End If

    End Sub

    'Returns a new instance of this class for cloning purposes
    Protected Overrides Function GetClonedInstance() As PKLibrary.AAdvacnedDrawingParametric

        Return New CrossBuckConfigurationParametric

    End Function

    ''' <summary>
    ''' Typed view of the specifications object set in the constructor. Every split-option check
    ''' in this class reads through it.
    ''' </summary>
    Public Shadows Property CalculationSpecifications() As CrossBuckConfigurationCalculationSpecifications
        Get
            Return MyBase.CalculationSpecifications
        End Get
        Set(ByVal value As CrossBuckConfigurationCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property

    'Writes out the XML required to rebuild this paramtric
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

        'Allow the base class to write out its XML
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        'Write out the alpha rail
        If IsNothing(oAlphaRail) = False Then
            Writer.WriteStartElement("AlphaRail")
            ' WriteRaw inserts the child's XML without escaping, so GetSerialization must
            ' return a well-formed fragment.
            Writer.WriteRaw(oAlphaRail.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        'Write out the beta rail
        If IsNothing(oBetaRail) = False Then
            Writer.WriteStartElement("BetaRail")
            Writer.WriteRaw(oBetaRail.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        'Write out the Q1 panel
        If IsNothing(oQ1Panel) = False Then
            Writer.WriteStartElement("Q1Panel")
            Writer.WriteRaw(oQ1Panel.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        'Write out the Q2 panel
        If IsNothing(oQ2Panel) = False Then
            Writer.WriteStartElement("Q2Panel")
            Writer.WriteRaw(oQ2Panel.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        'Write out the Q3 panel
        If IsNothing(oQ3Panel) = False Then
            Writer.WriteStartElement("Q3Panel")
            Writer.WriteRaw(oQ3Panel.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        'Write out the Q4 panel
        If IsNothing(oQ4Panel) = False Then
            Writer.WriteStartElement("Q4Panel")
            Writer.WriteRaw(oQ4Panel.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        'Write out the left split rail
        If IsNothing(oLeftSplitRail) = False Then
            Writer.WriteStartElement("LeftSplitRail")
            Writer.WriteRaw(oLeftSplitRail.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        'Write out the right split rail
        If IsNothing(oRightSplitRail) = False Then
            Writer.WriteStartElement("RightSplitRail")
            Writer.WriteRaw(oRightSplitRail.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        Writer.WriteStartElement("RailThickness")
        ' Written with the invariant culture so that the decimal separator does not depend on
        ' the machine's locale. LoadCustomSerialization parses it the same way.
        Writer.WriteAttributeString(SerializationAttributeValue, dRailThickness.ToString(System.Globalization.CultureInfo.InvariantCulture))
        Writer.WriteEndElement()

    End Sub

    'Overrides the function for loading custom serialization information.  Passes back an XML fragment
    'that is sent in place of this objects standard serialization XML.  If an empty string is passed back,
    'then this objects standard XML is used for serialization.  Otherwise the passed back fragment will
    'be used in place of the standard XML.
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

        Dim sCustomString As String = ""

        Select Case SourceNode.Name
            Case "AlphaRail"
                Dim osnRail As New GeneralShapeParametric
                ' The child's own XML is expected as the first child node of this wrapper
                ' element, matching what AppendCustomSerialization writes with WriteRaw.
                sCustomString &= osnRail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.oAlphaRail = osnRail
            Case "BetaRail"
                Dim osnRail As New GeneralShapeParametric
                sCustomString &= osnRail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.oBetaRail = osnRail
            Case "Q1Panel"
                Dim osnGlassPanel As New SnRGlassPanelParametric
                sCustomString &= osnGlassPanel.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.oQ1Panel = osnGlassPanel
            Case "Q2Panel"
                Dim osnGlassPanel As New SnRGlassPanelParametric
                sCustomString &= osnGlassPanel.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.oQ2Panel = osnGlassPanel
            Case "Q3Panel"
                Dim osnGlassPanel As New SnRGlassPanelParametric
                sCustomString &= osnGlassPanel.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.oQ3Panel = osnGlassPanel
            Case "Q4Panel"
                Dim osnGlassPanel As New SnRGlassPanelParametric
                sCustomString &= osnGlassPanel.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.oQ4Panel = osnGlassPanel
            Case "LeftSplitRail"
                Dim osnRail As New GeneralShapeParametric
                sCustomString &= osnRail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.oLeftSplitRail = osnRail
            Case "RightSplitRail"
                Dim osnRail As New GeneralShapeParametric
                sCustomString &= osnRail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.oRightSplitRail = osnRail
            Case "RailThickness"
                If FoundStandardValue.Length > 0 Then
                    ' A missing or empty value keeps the current thickness, which is 3.0 on a
                    ' new object. A value that is not a number makes Double.Parse throw.
                    dRailThickness = Double.Parse(FoundStandardValue, System.Globalization.CultureInfo.InvariantCulture)
                Else
                    'Leave RailThickness as default value
                End If
            Case Else
                'Pass the call on to the base class for serialization
                sCustomString &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return sCustomString

    End Function

    'Overrides the function to get a list of child ADP's from this object
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()

        'Create a list to hold the child ADP's that I find
        Dim oADPList As New List(Of AAdvacnedDrawingParametric)

        'Allow the base class to add its children first
        oADPList.AddRange(MyBase.GetChildADPs(SearchRecursively))

        'Add the alpha rail and, when searching recursively, its children
        If IsNothing(oAlphaRail) = False Then
            oADPList.Add(oAlphaRail)
            If SearchRecursively = True Then
                oADPList.AddRange(oAlphaRail.GetChildADPs(SearchRecursively))
            End If
        End If

        'Add the beta rail and, when searching recursively, its children
        If IsNothing(oBetaRail) = False Then
            oADPList.Add(oBetaRail)
            If SearchRecursively = True Then
                oADPList.AddRange(oBetaRail.GetChildADPs(SearchRecursively))
            End If
        End If

        'Add the q1 panel and, when searching recursively, its children
        If IsNothing(oQ1Panel) = False Then
            oADPList.Add(oQ1Panel)
            If SearchRecursively = True Then
                oADPList.AddRange(oQ1Panel.GetChildADPs(SearchRecursively))
            End If
        End If

        'Add the q2 panel and, when searching recursively, its children
        If IsNothing(oQ2Panel) = False Then
            oADPList.Add(oQ2Panel)
            If SearchRecursively = True Then
                oADPList.AddRange(oQ2Panel.GetChildADPs(SearchRecursively))
            End If
        End If

        'Add the q3 panel and, when searching recursively, its children
        If IsNothing(oQ3Panel) = False Then
            oADPList.Add(oQ3Panel)
            If SearchRecursively = True Then
                oADPList.AddRange(oQ3Panel.GetChildADPs(SearchRecursively))
            End If
        End If

        'Add the q4 panel and, when searching recursively, its children
        If IsNothing(oQ4Panel) = False Then
            oADPList.Add(oQ4Panel)
            If SearchRecursively = True Then
                oADPList.AddRange(oQ4Panel.GetChildADPs(SearchRecursively))
            End If
        End If

        'Add the left split rail and, when searching recursively, its children
        If IsNothing(oLeftSplitRail) = False Then
            oADPList.Add(oLeftSplitRail)
            If SearchRecursively = True Then
                oADPList.AddRange(oLeftSplitRail.GetChildADPs(SearchRecursively))
            End If
        End If

        'Add the right split rail and, when searching recursively, its children
        If IsNothing(oRightSplitRail) = False Then
            oADPList.Add(oRightSplitRail)
            If SearchRecursively = True Then
                oADPList.AddRange(oRightSplitRail.GetChildADPs(SearchRecursively))
            End If
        End If

        ' Order: base children, alpha, beta, Q1 to Q4, left split, right split. Each entry is
        ' followed by its own descendants when searching recursively.
        Return oADPList.ToArray

    End Function

    ''' <summary>
    ''' In NotSpecified mode the split rails are hidden. In each Split mode the minor rail is
    ''' hidden in favour of its two pieces. In the Only modes the choice falls to the base
    ''' class.
    ''' </summary>
    Protected Overrides Function ShouldDrawChildParametric(ByVal child As AAdvacnedDrawingParametric) As Boolean

        Select Case Me.CalculationSpecifications.CrossRailSplitOption
            Case CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.NotSpecified
                If child Is Me.LeftSplitRail Then Return False
                If child Is Me.RightSplitRail Then Return False
            Case CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.SplitByTopLeftToBottomRightRail
                If child Is Me.AlphaRail Then Return False
            Case CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.SplitByBottomLeftToTopRightRail
                If child Is Me.BetaRail Then Return False
        End Select

        Return MyBase.ShouldDrawChildParametric(child)

    End Function

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        If Not Me.CalculationSpecifications.RailDrawingSettings Is Nothing Then
            ' The rail style from the specifications is copied onto each rail before every
            ' draw, so a change to RailDrawingSettings shows up without a recalculation. Rails
            ' that are Nothing are skipped in BeforeDrawRail.
            Me.BeforeDrawRail(oAlphaRail)
            Me.BeforeDrawRail(oBetaRail)
            Me.BeforeDrawRail(oLeftSplitRail)
            Me.BeforeDrawRail(oRightSplitRail)
        End If

        Return MyBase.DrawMeLayers(oALLayers)
    End Function

    Private Sub BeforeDrawRail(ByVal rail As AAdvacnedDrawingParametric)
        If Not rail Is Nothing AndAlso Not CalculationSpecifications.RailDrawingSettings Is Nothing Then
            rail.DrawingSettings.CopyFromExisting(Me.CalculationSpecifications.RailDrawingSettings)
        End If
    End Sub

#End Region

End Class
