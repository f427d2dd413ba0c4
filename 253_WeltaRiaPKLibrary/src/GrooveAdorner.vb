Option Strict Off
Option Explicit On


Imports ZALDETIA.CommonLibrary

Public Class GrooveAdorner
    Inherits AADPAdorner

#Region "Properties"
    Private m_TargetADPs As List(Of AAdvacnedDrawingParametric)
    ''' <summary>
    ''' The list is created on first read, so the getter never returns Nothing, even after
    ''' Nothing is assigned.
    ''' </summary>
    Public Property TargetADPs() As List(Of AAdvacnedDrawingParametric)
        Get
            If m_TargetADPs Is Nothing Then
                m_TargetADPs = New List(Of AAdvacnedDrawingParametric)
            End If
            Return m_TargetADPs
        End Get
        Set(ByVal value As List(Of AAdvacnedDrawingParametric))
            m_TargetADPs = value
        End Set
    End Property

    Private m_GrooveADPs As List(Of AAdvacnedDrawingParametric)
    Public Property GrooveADPs() As List(Of AAdvacnedDrawingParametric)
        Get
            If m_GrooveADPs Is Nothing Then
                m_GrooveADPs = New List(Of AAdvacnedDrawingParametric)
            End If
            Return m_GrooveADPs
        End Get
        Set(ByVal value As List(Of AAdvacnedDrawingParametric))
            m_GrooveADPs = value
        End Set
    End Property

    Private m_PanelADPs As List(Of AAdvacnedDrawingParametric)
    Public Property PanelADPs() As List(Of AAdvacnedDrawingParametric)
        Get
            If m_PanelADPs Is Nothing Then
                m_PanelADPs = New List(Of AAdvacnedDrawingParametric)
            End If
            Return m_PanelADPs
        End Get
        Set(ByVal value As List(Of AAdvacnedDrawingParametric))
            m_PanelADPs = value
        End Set
    End Property

    Public Shadows Property CalculationSpecifications() As GrooveAdornerCalculationSpecifications
        Get
            ' The base property holds the object. This cast relies on it being the
            ' GrooveAdornerCalculationSpecifications that the constructor sets.
            Return CType(MyBase.CalculationSpecifications, GrooveAdornerCalculationSpecifications)
        End Get
        Set(ByVal Value As GrooveAdornerCalculationSpecifications)
            MyBase.CalculationSpecifications = Value
        End Set
    End Property

#End Region

#Region "Methods"
#Region "Constructors"
    Public Sub New(ByVal NewAdorningADP As AAdvacnedDrawingParametric)

        MyBase.New(NewAdorningADP)

        'Set other default properties
        CloseShape = False
        ' Every groove copies these drawing settings in GetGroovesInPanel.
        DrawingSettings.LayerName = "Grooves"
        DrawingSettings.LayerDrawOrder = 101
        CalculationSpecifications = New GrooveAdornerCalculationSpecifications(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Draws ADP into a layers arraylist
    ''' </summary>
    ''' <param name="oALLayers"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        ' Only groove shapes are drawn here; PanelADPs are not.
        Dim oALReturn As New System.Collections.ArrayList
        'Draw the actual object
        For Each oGroove As AAdvacnedDrawingParametric In GrooveADPs
            oALReturn.AddRange(oGroove.DrawMeLayers(oALLayers))
        Next
        Return oALReturn
    End Function

    ''' <summary>
    ''' Calculates the components of the object
    ''' </summary>
    ''' <param name="RecalculationSource">The ADP that originally triggered recalculation</param>
    ''' <param name="LastRecalculationSource">The ADP that triggered recalculation on the last object</param>
    ''' <param name="RecalculationDirection">Indicates the direction of recalculation in the tree of ADPs</param>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'Start from scratch
        Components.Clear()
        ' The lists are cleared on every pass so grooves and pieces never accumulate. Any
        ' early exit below therefore leaves nothing to draw.
        GrooveADPs.Clear()
        PanelADPs.Clear()

        'Bail now if grooves not requested.
        If Not CalculationSpecifications.DrawGrooves Then Exit Sub
        'Make sure paramter values are set correctly.  Discontinue as needed
        If CalculationSpecifications.GrooveThickness <= 0 Then Exit Sub

        ' A thickness of zero or less would make the groove rectangle flat, so nothing is
        ' made.
        If (CalculationSpecifications.GrooveOrientation = GeneralOrientations.Horizontal) Then
            Dim oShapeFactory As New ShapeDefinitionFactory()
            Dim oShapeDefinition As IShapeDefinition = oShapeFactory.GenerateDefinitionFromADP(Me.AdorningADP)

            Dim lHTopBarCount As Integer = 0
            Dim lHBottomBarCount As Integer = 0
            Dim lHTotalBarCount As Integer = 0
            lHTopBarCount = CType(oShapeDefinition.Properties(ShapeDefinitionPropertyTypes.HeadComponentCount), System.Int32)
            lHBottomBarCount = CType(oShapeDefinition.Properties(ShapeDefinitionPropertyTypes.SillComponentCount), System.Int32)
            lHTotalBarCount = CType(oShapeDefinition.Properties(ShapeDefinitionPropertyTypes.HorizontalLineCount), System.Int32)

            ' Horizontal grooves need every horizontal line to be a head or sill component,
            ' and at most two lines in total. Head 1, sill 1, total 2 passes; a total of 3
            ' warns. This only adds a warning, and grooves are still applied.
            If lHTotalBarCount <> lHTopBarCount + lHBottomBarCount Or lHTotalBarCount > 2 Then
                AddLimitation(4001, "Panel shape does not support horizontal grooves.", LimitationLevels.Warning)
            End If

        End If

        'Default trimming.  Have to override for others.
        Dim oTargetADPs As List(Of AAdvacnedDrawingParametric) = GetTargetADPs()

        'Do it
        ApplyGrooves(oTargetADPs)
    End Sub

    ''' <summary>
    ''' Calculate the desired and maximum number of grooves base on the bounding box of the division.
    ''' </summary>
    ''' <param name="BoundingBox"></param>
    ''' <remarks></remarks>
    Private Sub CalculateDesiredAndMaxGrooveCountFromBoundingBox(ByVal BoundingBox As BoundsD)
        'Get the correct dimension
        Dim dBoundingDimensionSize As Single = 0
        ' Vertical grooves are spaced across the width, and horizontal ones up the height.
        Select Case CalculationSpecifications.GrooveOrientation
            Case GeneralOrientations.Vertical
                dBoundingDimensionSize = BoundingBox.Right - BoundingBox.Left
            Case GeneralOrientations.Horizontal
                dBoundingDimensionSize = BoundingBox.Top - BoundingBox.Bottom
        End Select

        CalculateDesiredAndMaxGrooveCountFromDivisionSize(dBoundingDimensionSize)
    End Sub

    ''' <summary>
    ''' Calculates the desired and maximum number of grooves based on the division size and the spacing restrictions
    ''' </summary>
    ''' <param name="DivisionSize"></param>
    ''' <remarks>
    ''' Maximum count is the greatest number of grooves that will fit in the division based on min spacing set in the 
    ''' settings plus grooves can extend into the horzontal plate.  Calculate the max number of groove that can fit in
    ''' the division.
    ''' If spacing is set to 3, 3 grooves with be placed at 1/4 x 1/2/y x 3/4 x, 1/2, 3/4 position in a 1-x/1-y division size.
    ''' 
    ''' Design parameters for the grooves specify a desired spacing of the grooves.  Calculate the number of grooves
    ''' based on the desired spacing.
    ''' </remarks>
    Private Sub CalculateDesiredAndMaxGrooveCountFromDivisionSize(ByVal DivisionSize As Single)
        'Check to see if the number of grooves was not been explicitly defined and is being calculated
        'This has to come first so that max and desired apply correctly.
        If CalculationSpecifications.GrooveCount <= 0 AndAlso CalculationSpecifications.DesiredSpacing > 0 Then
            ' The count is bays minus one. A division of 20 with a desired spacing of 5 rounds
            ' to 4 bays, so 3 grooves. The result is stored on the specifications, so while it
            ' stays positive later calls keep it instead of recalculating it.
            CalculationSpecifications.GrooveCount = CInt(GeneralMath.Round(DivisionSize / CalculationSpecifications.DesiredSpacing, 0, CalculationSpecifications.DesiredSpacingRoundingDirection))
            CalculationSpecifications.GrooveCount -= 1
        End If

        'Do max first because the desired count may lead to grooves clumped together
        If CalculationSpecifications.GrooveMinDistance > 0 Then
            ' The maximum is the number of whole bays at the minimum distance, rounded down,
            ' less one. A division of 20 with a minimum of 6 gives 3 bays and 2 grooves.
            CalculationSpecifications.m_MaximumGrooveCount = CInt(GeneralMath.Round(DivisionSize / CalculationSpecifications.GrooveMinDistance, 0, GeneralMath.RoundDirection.Down))
            CalculationSpecifications.m_MaximumGrooveCount -= 1
        End If

        'Constrain maximums
        If CalculationSpecifications.m_MaximumGrooveCount > CalculationSpecifications.MaximumSupportedGrooveCount Then CalculationSpecifications.m_MaximumGrooveCount = CalculationSpecifications.MaximumSupportedGrooveCount
        ' GrooveCount is capped only by MaximumSupportedGrooveCount; m_MaximumGrooveCount is
        ' not applied to it here.
        If CalculationSpecifications.GrooveCount > CalculationSpecifications.MaximumSupportedGrooveCount Then CalculationSpecifications.GrooveCount = CalculationSpecifications.MaximumSupportedGrooveCount

        'Calculate actual spacing
        If CalculationSpecifications.GrooveCount > 0 Then
            ' Grooves split the division into GrooveCount + 1 equal bays, so 3 grooves in 20
            ' gives a spacing of 5. With no grooves the spacing keeps its earlier value.
            CalculationSpecifications.m_GrooveSpacing = DivisionSize / (CalculationSpecifications.GrooveCount + 1)
        End If

    End Sub

    ''' <summary>
    ''' Use of this function needs to be able to assume that the input source ADPs
    ''' represent the plan shape of the panel.  The component chain of the object
    ''' also should be valid and closed.
    ''' </summary>
    ''' <param name="SourceTargetADPs"></param>
    ''' <remarks></remarks>
    Private Sub ApplyGrooves(ByVal SourceTargetADPs As List(Of AAdvacnedDrawingParametric))
        Dim iNumBinsForTargetADPs As Integer = 0
        Dim oTargetADPs As New List(Of AAdvacnedDrawingParametric)

        'This defines the division size adp.
        Dim oInnerPanelADP As AAdvacnedDrawingParametric = GetDivisionSizeADP(AdorningADP, False)
        If oInnerPanelADP.InvalidOffsettedShape Then
            AddLimitation(4011, "Offset Shape could not be generated.  Grooves will not be drawn.", LimitationLevels.Warning)
            Exit Sub
        End If
        Dim oOverallDivisionBounds As BoundsD = oInnerPanelADP.GetBounds

        ' For horizontal grooves the left and right division offsets are applied to Top and
        ' Bottom.
        Select Case CalculationSpecifications.GrooveOrientation
            Case GeneralOrientations.Vertical
                oOverallDivisionBounds.Left += CalculationSpecifications.LeftDivisionSizeOffset
                oOverallDivisionBounds.Right -= CalculationSpecifications.RightDivisionSizeOffset
            Case GeneralOrientations.Horizontal
                oOverallDivisionBounds.Top -= CalculationSpecifications.LeftDivisionSizeOffset
                oOverallDivisionBounds.Bottom += CalculationSpecifications.RightDivisionSizeOffset
            Case Else
                Throw New NotImplementedException()
        End Select
        CalculateDesiredAndMaxGrooveCountFromBoundingBox(oOverallDivisionBounds)

        If FenmeroTrace.Grooves.TraceVerbose Then
            FenmeroTrace.WriteLineIf(FenmeroTrace.Grooves.TraceVerbose, FENMEROTrace_ReportInfo_GrooveCalcSpecs(CalculationSpecifications, "ApplyGrooves 1, CalculationSpecifications"), "ApplyGrooves")
            FenmeroTrace.WriteLineIf(FenmeroTrace.Grooves.TraceVerbose, FENMEROTrace_ReportInfo_ADP(AdorningADP, "ApplyGrooves 1, AdorningADP"), "ApplyGrooves")
            FenmeroTrace.WriteLineIf(FenmeroTrace.Grooves.TraceVerbose, FENMEROTrace_ReportInfo_ADP(oInnerPanelADP, "ApplyGrooves 1, oInnerPanelADP"), "ApplyGrooves")
            FenmeroTrace.WriteLineIf(FenmeroTrace.Grooves.TraceVerbose, FENMEROTrace_ReportInfo_Bounds(oOverallDivisionBounds, "ApplyGrooves 1, oOverallDivisionBounds"), "ApplyGrooves")
        End If

        'Check for less than min distance
        If CalculationSpecifications.GrooveMinDistance > CalculationSpecifications.GrooveSpacing Then
            AddLimitation(4002, "Grooves are too close together.", LimitationLevels.Warning)
        End If

        'Need to divide up the target panels
        If SourceTargetADPs.Count > 0 Then
            ' With no targets this stays 0, so only the inner panel is split and no groove
            ' shapes are made.
            iNumBinsForTargetADPs = 1  'groove


            For Each oTargetADP As AAdvacnedDrawingParametric In SourceTargetADPs
                ' Targets are offset with the groove offset added, so grooves are cut from the
                ' target shape inset by DrawGrooveToOffset as well as its beading and raised
                ' panel offsets.
                Dim oTargetPanelADP As AAdvacnedDrawingParametric = GetDivisionSizeADP(oTargetADP, True)
                oTargetADPs.Add(oTargetPanelADP)
                If oTargetPanelADP.InvalidOffsettedShape Then
                    AddLimitation(4011, "Offset Shape could not be generated.  Grooves will not be drawn.", LimitationLevels.Warning)
                    ' Leaving here draws nothing, because Recalculate already cleared
                    ' GrooveADPs and PanelADPs.
                    Exit Sub
                End If
            Next

        End If

        'Need to extend the guide line to the edges of the division to preclude self intersecting shape slivers as a result of
        'intersecting with the inner panel.
        Dim oExtendedGrooves As List(Of Tuple(Of LineComponent, GeneralShapeParametric)) = GetExtendedGrooves(oOverallDivisionBounds)

        'Place the grooves
        For i = 0 To CalculationSpecifications.GrooveCount - 1
            ' Bin 0 splits the inner panel into PanelADPs; bin 1 cuts groove shapes from each
            ' target into GrooveADPs.
            For iNumBin As Integer = 0 To iNumBinsForTargetADPs
                Dim oTargetADPs2 As List(Of AAdvacnedDrawingParametric)
                Select Case iNumBin
                    Case 0 'groove
                        oTargetADPs2 = New List(Of AAdvacnedDrawingParametric)({oInnerPanelADP})
                    Case 1 'outer panel
                        oTargetADPs2 = oTargetADPs
                    Case Else
                        Throw New NotImplementedException()
                End Select
                ' oExtendedGrooves holds GrooveCount entries, one for each index i.
                Dim oPoint As LineComponent = oExtendedGrooves(i).Item1
                Dim oLine As GeneralShapeParametric = oExtendedGrooves(i).Item2
                For Each oTargetADP As AAdvacnedDrawingParametric In oTargetADPs2
                    For Each oNewGrooveADP As GeneralShapeParametric In GetGroovesInPanel(oTargetADP, oLine, oPoint)
                        Select Case iNumBin
                            Case 0
                                UpdatePanelADPs(oNewGrooveADP, oInnerPanelADP)
                            Case 1
                                GrooveADPs.Add(oNewGrooveADP)
                        End Select
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns a groove guide
    ''' </summary>
    ''' <param name="overallDivisionBounds"></param>
    ''' <returns></returns>
    Private Function GetExtendedGrooves(ByVal overallDivisionBounds As BoundsD) As List(Of Tuple(Of LineComponent, GeneralShapeParametric))
        Dim oReturn As New List(Of Tuple(Of LineComponent, GeneralShapeParametric))
        ' Starting one spacing in keeps the first groove off the division edge. With spacing 5
        ' and 3 grooves the guides sit at 5, 10 and 15 from the left or bottom edge.
        Dim dDistanceTraveled As Single = CalculationSpecifications.GrooveSpacing

        'Loop through and set the lines on the bounding box of the division
        For i As Integer = 0 To CalculationSpecifications.GrooveCount - 1
            Dim oStartPoint As PointD
            Dim oEndPoint As PointD
            ' Only vertical and horizontal are handled here; ApplyGrooves throws for any other
            ' orientation before this is called.
            Select Case CalculationSpecifications.GrooveOrientation
                Case GeneralOrientations.Vertical
                    oStartPoint = New PointD(overallDivisionBounds.Left + dDistanceTraveled, overallDivisionBounds.Bottom)
                    oEndPoint = New PointD(overallDivisionBounds.Left + dDistanceTraveled, overallDivisionBounds.Top)
                Case GeneralOrientations.Horizontal
                    oStartPoint = New PointD(overallDivisionBounds.Left, overallDivisionBounds.Bottom + dDistanceTraveled)
                    oEndPoint = New PointD(overallDivisionBounds.Right, overallDivisionBounds.Bottom + dDistanceTraveled)
            End Select
            Dim oLine As New LineComponent(oStartPoint, oEndPoint)

            'Need to extend line for intersections
            Dim oVector As New VectorComponent
            oVector.GenerateFromStartPointEndPoint(oLine.StartPoint, oLine.EndPoint)
            ' Each end is pushed 100 units outward so the guide crosses the whole outline. The
            ' vector is then turned by pi to move the start point the other way.
            oVector.Magnitude = 100
            oLine.EndPoint = oVector.GetDestinationPoint(oLine.EndPoint)
            oVector.Direction += Math.PI
            oLine.StartPoint = oVector.GetDestinationPoint(oLine.StartPoint)

            Dim oVectorA As New VectorComponent()
            oVectorA.GenerateFromStartPointEndPoint(oLine.StartPoint, oLine.EndPoint)
            ' The two vectors sit at right angles to the guide, half the thickness each way. A
            ' thickness of 0.5 puts the long edges 0.25 to either side.
            oVectorA.GenerateFromMagnitudeAndDirection(CalculationSpecifications.GrooveThickness / 2, oVectorA.Direction + HalfPI)

            Dim oVectorB As New VectorComponent()
            oVectorB.GenerateFromStartPointEndPoint(oLine.StartPoint, oLine.EndPoint)
            oVectorB.GenerateFromMagnitudeAndDirection(CalculationSpecifications.GrooveThickness / 2, oVectorB.Direction - HalfPI)

            'Now Get the intersecting ADP --- break object out here
            Dim oGroove As New GeneralShapeParametric()
            oGroove.Components.Clear()
            ' The edges run A-start, A-end, B-end, B-start and back to A-start, giving a
            ' closed rectangle around the guide.
            oGroove.Components.Add(New LineComponent(oVectorA.GetDestinationPoint(oLine.StartPoint), oVectorA.GetDestinationPoint(oLine.EndPoint)))
            oGroove.Components.Add(New LineComponent(oVectorA.GetDestinationPoint(oLine.EndPoint), oVectorB.GetDestinationPoint(oLine.EndPoint)))
            oGroove.Components.Add(New LineComponent(oVectorB.GetDestinationPoint(oLine.EndPoint), oVectorB.GetDestinationPoint(oLine.StartPoint)))
            oGroove.Components.Add(New LineComponent(oVectorB.GetDestinationPoint(oLine.StartPoint), oVectorA.GetDestinationPoint(oLine.StartPoint)))

            'store results
            oReturn.Add(New Tuple(Of LineComponent, GeneralShapeParametric)(oLine, oGroove))

            'next guide
            dDistanceTraveled += CalculationSpecifications.GrooveSpacing

        Next

        'return
        Return oReturn
    End Function

    ''' <summary>
    ''' This function returns groove ADPs that are in the a panel.
    ''' </summary>
    ''' <param name="offsetTargetADP">This should be the offset shape of a target ADP.</param>
    ''' <param name="extendedGrooveADP">The Groove shape</param>
    ''' <param name="grooveGuideLine"></param>
    ''' <returns></returns>
    Private Function GetGroovesInPanel(ByVal offsetTargetADP As AAdvacnedDrawingParametric, ByVal extendedGrooveADP As AAdvacnedDrawingParametric, ByVal grooveGuideLine As LineComponent) As List(Of GeneralShapeParametric)
        Dim oReturn As New List(Of GeneralShapeParametric)

        'build a component collection of the target panel to test
        Dim oTargetComponents As New List(Of IComponent)
        ' The fill below is bounded by both the panel outline and the groove rectangle.
        oTargetComponents.AddRange(offsetTargetADP.GetReversedComponents)
        oTargetComponents.AddRange(extendedGrooveADP.GetReversedComponents)

        'Now get the intersection points of the groove guide and target panel
        Dim iGrooveLocations As New SortedDictionary(Of Single, PointD)
        ' Points are keyed by their coordinate along the guide, so they come out sorted along
        ' it. Points sharing that coordinate collapse into one entry.
        For Each oPoint As PointD In grooveGuideLine.GetIntersectionPoints(offsetTargetADP.Components.ToArray)
            Select Case CalculationSpecifications.GrooveOrientation
                Case GeneralOrientations.Vertical
                    iGrooveLocations(oPoint.Y) = oPoint
                Case GeneralOrientations.Horizontal
                    iGrooveLocations(oPoint.X) = oPoint
            End Select
        Next

        'Create lines between the intersection pairs and form a groove between each pair of points
        Dim oPointToPointGuide As PointD = New PointD(Double.MinValue, Double.MinValue)
        Dim oPointToPointGuideInside As PointD = New PointD(Double.MinValue, Double.MinValue)
        ' Points are taken two at a time in sorted order. For a closed outline, consecutive
        ' points alternate between entering and leaving the panel, and a trailing odd point
        ' makes no groove.
        For Each oPoint As PointD In iGrooveLocations.Values
            If oPointToPointGuide.IsEmpty Then 'This is the first pass for the pair.
                oPointToPointGuide = oPoint
            Else 'This is the second pass for the pair.
                If oPointToPointGuideInside.IsEmpty Then oPointToPointGuideInside = oPoint  'Need this to find the inside point
                If oPointToPointGuide.X <> Single.MinValue AndAlso oPointToPointGuideInside.X <> Single.MinValue Then
                    Dim oRayPoint As PointD
                    Select Case CalculationSpecifications.GrooveOrientation
                        Case GeneralOrientations.Vertical
                            ' The ray point is the midpoint of the pair along the guide.
                            ' Points at Y 2 and Y 10 give Y 6, with X taken from the first
                            ' point.
                            oRayPoint = New PointD(oPointToPointGuide.X, oPointToPointGuide.Y + ((oPointToPointGuideInside.Y - oPointToPointGuide.Y) / 2))
                        Case GeneralOrientations.Horizontal
                            oRayPoint = New PointD(oPointToPointGuide.X + ((oPointToPointGuideInside.X - oPointToPointGuide.X) / 2), oPointToPointGuide.Y)
                    End Select

                    'Now Get the intersecting ADP
                    Dim oGroove As AAdvacnedDrawingParametric = extendedGrooveADP.GetFilledObject(oTargetComponents.ToArray, oRayPoint)
                    ' A pair whose fill finds nothing adds no groove.
                    If Not IsNothing(oGroove) Then
                        Dim oGrooveInstance As New GeneralShapeParametric()
                        oGrooveInstance.SimpleCopyFromExisting(oGroove)
                        ' Each groove takes this adorner's drawing settings, so it lands on
                        ' the Grooves layer at draw order 101 unless those were changed.
                        oGrooveInstance.DrawingSettings.CopyFromExisting(DrawingSettings)
                        oReturn.Add(oGrooveInstance)
                    End If

                    'next pass
                    oPointToPointGuide = New PointD(Double.MinValue, Double.MinValue)
                    oPointToPointGuideInside = New PointD(Double.MinValue, Double.MinValue)
                End If
            End If
        Next

        'return
        Return oReturn

    End Function

    ''' <summary>
    ''' This function will update the collection of panel ADPs. 
    ''' </summary>
    ''' <param name="grooveInPanelADP">This will be an ADP that represents a divided terget panel. Typically this would be divided using groove ADPs</param>
    ''' <param name="overallPanelADP">This is the overall panel ADP that spawned grooveInPanelADP.</param>
    Private Sub UpdatePanelADPs(ByVal grooveInPanelADP As AAdvacnedDrawingParametric, ByVal overallPanelADP As AAdvacnedDrawingParametric)
        ' The first groove splits the whole panel; each later groove splits every piece
        ' already made.
        If PanelADPs.Count > 0 Then
            Dim oTempPanelADPs As New List(Of AAdvacnedDrawingParametric)
            ' Walking backwards means RemoveAt(i) and the appended pieces leave the unvisited
            ' indices unchanged. Pieces added on this pass are not split again by the same
            ' groove.
            For i = PanelADPs.Count - 1 To 0 Step -1
                'Test to see if the pop up panel is within Panel ADPs. If so, trim the pop up panel off of the original 
                oTempPanelADPs.AddRange(PanelADPs(i).GetSubdividedADP(grooveInPanelADP, 0.1, New List(Of PointD)))
                ' A piece is replaced only when the groove divides it; otherwise it stays as
                ' it is.
                If oTempPanelADPs.Count > 0 Then
                    PanelADPs.AddRange(oTempPanelADPs)
                    PanelADPs.RemoveAt(i)
                End If
                'The original o shape was just replaced with two shapes. Add them to the panel ADPs.
                oTempPanelADPs.Clear()
            Next
        Else
            ' If this returns nothing, PanelADPs stays empty and the next groove splits the
            ' whole panel again.
            PanelADPs.AddRange(overallPanelADP.GetSubdividedADP(grooveInPanelADP, 0.1, New List(Of PointD)))
        End If
    End Sub

    Public Overridable Function GetTargetADPs() As List(Of AAdvacnedDrawingParametric)
        Dim oArrayList As New List(Of AAdvacnedDrawingParametric)

        'Check to see if a target path was specified
        Dim oSpecialConfig As SpecialConfigurationParametric = Nothing
        ' Explicit targets take priority and are returned as the same list, not a copy.
        If TargetADPs.Count = 0 Then
            'Check to see if grooves are being adorned to a special configuration.
            oSpecialConfig = TryCast(AdorningADP, SpecialConfigurationParametric)
            If Not oSpecialConfig Is Nothing Then
                ' Only wood panel children become targets. Glass children add warning 4008,
                ' and any other children are skipped.
                For Each oSnRWoodPanel As AAdvacnedDrawingParametric In oSpecialConfig.ChildParametrics
                    If TypeOf oSnRWoodPanel Is SnRWoodPanelParametric Then
                        oArrayList.Add(oSnRWoodPanel)
                    ElseIf TypeOf oSnRWoodPanel Is SnRGlassPanelParametric Then
                        AddLimitation(4008, "Grooves not supported on glass panels.", LimitationLevels.Warning)
                    End If
                Next
            Else
                'Set to the single shape reference
                oArrayList.Add(Me.AdorningADP)
            End If
        Else
            'Set to the target that was specified
            Return TargetADPs
        End If
        Return oArrayList
    End Function

    ''' <summary>
    ''' Draws an inner ADP offsetted from the panels outside dimension by the
    ''' raised panel and bead offsets defined in the sourceADP CalculationSpecifications.
    ''' An ADP is returned who's shape defines the inner panel.  If grooves are specified
    ''' and as such are going to be added to the ADP that the inner ADP is being returned for
    ''' then set the boolean to True to "Add" the groove offset specification to the offset specified by the user.
    ''' </summary>
    ''' <param name="sourceADP"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetDivisionSizeADP(ByVal sourceADP As AAdvacnedDrawingParametric, Optional ByVal ApplyGrooveOffsets As Boolean = True) As AAdvacnedDrawingParametric

        Dim oOverallDivisionOffset As New OffsetSettings
        Dim oCurrentBeadingDetailOffset As OffsetSettings = Nothing
        Dim oPreviousBeadingDetailOffset As OffsetSettings = Nothing

        'offset from innermost offsets
        Dim oStileAndRailPanelSpecifications As StileAndRailWoodPanelCalculationSpecifications = TryCast(sourceADP.CalculationSpecifications, StileAndRailWoodPanelCalculationSpecifications)

        Dim oKeys As New List(Of Integer)
        Dim oPanels As New List(Of StileAndRailWoodPanelCalculationSpecifications)

        ' When sourceADP has no stile and rail specifications, the panels come from the
        ' children of AdorningADP's special configuration, whatever sourceADP is.
        If oStileAndRailPanelSpecifications Is Nothing Then
            'Attempt to find stile and rail ADPs in the special config
            Dim oSpecialConfig As SpecialConfigurationParametric = Nothing
            oSpecialConfig = TryCast(AdorningADP, SpecialConfigurationParametric)
            If Not oSpecialConfig Is Nothing Then
                For Each oStileAndRailPanel As AAdvacnedDrawingParametric In oSpecialConfig.ChildParametrics
                    If TypeOf oStileAndRailPanel Is AStileAndRailPanelParametric Then
                        oStileAndRailPanelSpecifications = TryCast(oStileAndRailPanel.CalculationSpecifications, StileAndRailWoodPanelCalculationSpecifications)
                        If Not oStileAndRailPanelSpecifications Is Nothing Then
                            oPanels.Add(oStileAndRailPanelSpecifications)
                            If oStileAndRailPanelSpecifications.RaisedPanelOffsets.Count > 0 Then
                                ' This warns once for each child with raised panel offsets;
                                ' those offsets are still applied below.
                                AddLimitation(4003, "Grooves not allowed with special panel configurations and raised panel.", LimitationLevels.Warning)
                            End If
                        End If
                    End If
                Next
            End If
        Else
            oPanels.Add(oStileAndRailPanelSpecifications)
        End If

        'Offset for the beading details.  Choose max
        If Not oPanels Is Nothing Then
            For Each oStileAndRailPanelSpecification As StileAndRailWoodPanelCalculationSpecifications In oPanels

                oKeys.Clear()
                For Each oOffsetSetting As KeyValuePair(Of Integer, OffsetSettings) In oStileAndRailPanelSpecification.BeadingDetailOffsets
                    oKeys.Add(oOffsetSetting.Key)
                Next
                ' Keys are taken in the collection's enumeration order. Sequential types build
                ' on the previous result: A, B, C give A - prefit, then that + B, then that +
                ' C. Parallel gives each one on its own, less prefit. Either way only the last
                ' result is used below.
                For i As Integer = 0 To oKeys.Count - 1
                    'based on type, apply offset
                    Select Case oStileAndRailPanelSpecification.BeadingDetailOffsettingType
                        Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel, AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                            If i = 0 Then
                                oCurrentBeadingDetailOffset = oStileAndRailPanelSpecification.BeadingDetailOffsets.Item(oKeys(i)) - oStileAndRailPanelSpecification.PanelPrefitOffsets
                            Else
                                If Not IsNothing(oPreviousBeadingDetailOffset) Then oCurrentBeadingDetailOffset = oPreviousBeadingDetailOffset + oStileAndRailPanelSpecification.BeadingDetailOffsets.Item(oKeys(i))
                            End If
                        Case Else
                            'Parallel
                            oCurrentBeadingDetailOffset = oStileAndRailPanelSpecification.BeadingDetailOffsets.Item(oKeys(i)) - oStileAndRailPanelSpecification.PanelPrefitOffsets
                    End Select
                    oPreviousBeadingDetailOffset = oCurrentBeadingDetailOffset
                Next

                ' Each side keeps the largest offset across beading, raised panel and all
                ' panels.
                If Not oCurrentBeadingDetailOffset Is Nothing Then
                    oOverallDivisionOffset.BottomOffset = Math.Max(oOverallDivisionOffset.BottomOffset, oCurrentBeadingDetailOffset.BottomOffset)
                    oOverallDivisionOffset.TopOffset = Math.Max(oOverallDivisionOffset.TopOffset, oCurrentBeadingDetailOffset.TopOffset)
                    oOverallDivisionOffset.LeftSideOffset = Math.Max(oOverallDivisionOffset.LeftSideOffset, oCurrentBeadingDetailOffset.LeftSideOffset)
                    oOverallDivisionOffset.RightSideOffset = Math.Max(oOverallDivisionOffset.RightSideOffset, oCurrentBeadingDetailOffset.RightSideOffset)
                End If
                ' This reset stops the raised panel pass from reusing the beading result.
                ' oPreviousBeadingDetailOffset is not reset, but the first raised panel step
                ' never reads it.
                oCurrentBeadingDetailOffset = Nothing

                'Raised Panel
                oKeys.Clear()
                For Each oOffsetSetting As KeyValuePair(Of Integer, OffsetSettings) In oStileAndRailPanelSpecification.RaisedPanelOffsets
                    oKeys.Add(oOffsetSetting.Key)
                Next
                For i As Integer = 0 To oKeys.Count - 1
                    'based on type, apply offset
                    Select Case oStileAndRailPanelSpecification.RaisedPanelOffsettingType
                        Case StileAndRailWoodPanelCalculationSpecifications.RaisedPanelOffsettingTypes.SequentiallyFromPanel, StileAndRailWoodPanelCalculationSpecifications.RaisedPanelOffsettingTypes.SequentiallyFromGlass
                            If i = 0 Then
                                oCurrentBeadingDetailOffset = oStileAndRailPanelSpecification.RaisedPanelOffsets.Item(oKeys(i)) - oStileAndRailPanelSpecification.PanelPrefitOffsets
                            Else
                                If Not IsNothing(oPreviousBeadingDetailOffset) Then oCurrentBeadingDetailOffset = oPreviousBeadingDetailOffset + oStileAndRailPanelSpecification.RaisedPanelOffsets.Item(oKeys(i))
                            End If
                        Case Else
                            'Parallel
                            oCurrentBeadingDetailOffset = oStileAndRailPanelSpecification.RaisedPanelOffsets.Item(oKeys(i)) - oStileAndRailPanelSpecification.PanelPrefitOffsets
                    End Select
                    oPreviousBeadingDetailOffset = oCurrentBeadingDetailOffset
                Next

                If Not oCurrentBeadingDetailOffset Is Nothing Then
                    oOverallDivisionOffset.BottomOffset = Math.Max(oOverallDivisionOffset.BottomOffset, oCurrentBeadingDetailOffset.BottomOffset)
                    oOverallDivisionOffset.TopOffset = Math.Max(oOverallDivisionOffset.TopOffset, oCurrentBeadingDetailOffset.TopOffset)
                    oOverallDivisionOffset.LeftSideOffset = Math.Max(oOverallDivisionOffset.LeftSideOffset, oCurrentBeadingDetailOffset.LeftSideOffset)
                    oOverallDivisionOffset.RightSideOffset = Math.Max(oOverallDivisionOffset.RightSideOffset, oCurrentBeadingDetailOffset.RightSideOffset)
                End If
            Next
        End If

        ' DrawGrooveToOffset is added to all four sides, on top of the largest detail offset.
        If ApplyGrooveOffsets Then
            'Now offset by the groove specification
            oOverallDivisionOffset.BottomOffset += Me.CalculationSpecifications.DrawGrooveToOffset
            oOverallDivisionOffset.TopOffset += Me.CalculationSpecifications.DrawGrooveToOffset
            oOverallDivisionOffset.LeftSideOffset += Me.CalculationSpecifications.DrawGrooveToOffset
            oOverallDivisionOffset.RightSideOffset += Me.CalculationSpecifications.DrawGrooveToOffset
        End If

        Return sourceADP.GenerateOffsetShape(oOverallDivisionOffset)
    End Function

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)

        'Do the base class copy first
        MyBase.CopyFromExisting(SourceObject)

        'Copy the properties
        Dim oAdorner As GrooveAdorner = TryCast(SourceObject, GrooveAdorner)
        If Not oAdorner Is Nothing Then 'Only perform this if the other thing is the same type as me
            'Copy all ADPs
            For Each oGroove As AAdvacnedDrawingParametric In oAdorner.GrooveADPs
                ' Clones are appended to whatever this adorner already holds.
                Me.GrooveADPs.Add(oGroove.Clone)
            Next
            For Each oGrooveInPanel As AAdvacnedDrawingParametric In oAdorner.PanelADPs
                Me.PanelADPs.Add(oGrooveInPanel.Clone)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns a new object that represents the same type as is implementing this function.
    ''' This function is used by the framework to perform copies of objects in the system and 
    ''' should return an instance of the object as the correct type
    ''' </summary>
    ''' <returns>AAdvacnedDrawingParametric</returns>
    Protected Overrides Function GetClonedInstance(ByVal SourceAdorningADP As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        Return New GrooveAdorner(SourceAdorningADP)
    End Function

    ''' <summary>
    ''' Overrides the default method for Dispose so that additional dispose operations can be managed.
    ''' Each override of this for a class hould be sure to call the base class dispose method in its "finally"
    ''' block.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Dispose()
        MyBase.Dispose()

        'Dispose other objects
        Dim oADP As AAdvacnedDrawingParametric
        For Each oADP In PanelADPs
            oADP.Dispose()
        Next

        For Each oADP In GrooveADPs
            oADP.Dispose()
        Next
    End Sub
#End Region

End Class
