''' <summary>
''' Splits the parent parametric into a central inside gothic eyebrow glass and seven surrounding
''' glass panels, separated by rails RailThickness wide. Recalculate sizes and centers the gothic
''' from the parent's Width and Height, builds an inverse offset of it by half a rail, and gathers
''' its outline together with seven straight rail centerlines running out to the parent's edges.
''' Each centerline then becomes a pair of edges half a rail to either side. Each named panel is
''' filled from a seed point near a parent corner, side middle or bottom center, bounded by the
''' parent's components and those rail edges. Sub-parametrics are created on first use, kept in the
''' properties across passes, and re-added as children every time.
''' </summary>
Public Class ThreeBottomTwoTopConfigurationParametric
    Inherits SpecialConfigurationParametric

#Region "Fields"
    Private oInsideGothicParametric As AAdvacnedDrawingParametric = Nothing
    Private oBottomLeftParametric As AAdvacnedDrawingParametric = Nothing
    Private oCenterLeftParametric As AAdvacnedDrawingParametric = Nothing
    Private oTopLeftParametric As AAdvacnedDrawingParametric = Nothing
    Private oBottomRightParametric As AAdvacnedDrawingParametric = Nothing
    Private oCenterRightParametric As AAdvacnedDrawingParametric = Nothing
    Private oTopRightParametric As AAdvacnedDrawingParametric = Nothing
    Private oBottomCenterParametric As AAdvacnedDrawingParametric = Nothing

    ''' <summary>
    ''' These are only starting values: each Recalculate overwrites the four gothic sizes from the
    ''' parent's size, so only RailThickness keeps a value set by the caller.
    ''' </summary>
    Private dInsideGothicWidth As Double = 20
    Private dInsideGothicHeight As Double = 60
    Private dInsideGothicShortSide As Double = 58
    Private dInsideGothicRadius As Double = 30
    ''' <summary>
    ''' Every offset in Recalculate uses half of this per side, so 1 gives 0.5 on each side of a
    ''' rail.
    ''' </summary>
    Private dRailThickness As Double = 1
#End Region

#Region "Constructor(s)"
    Public Sub New()
        MyBase.New()
        ' This object is passed in so the specifications can refer back to it.
        Me.CalculationSpecifications = New ThreeBottomTwoTopConfigurationCalculationSpecifications(Me)

    End Sub
#End Region

#Region "Public Methods"
    Public Overrides Sub Dispose()
        MyBase.Dispose()
    End Sub
#End Region

#Region "Public Properties"
    Public Overrides ReadOnly Property StandardSpecialPanelType As SpecialConfigurationParametric.StandardSpecialTypes
        Get
            Return SpecialConfigurationParametric.StandardSpecialTypes.ThreeBottomTwoTop
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the center EyeBrowParametric parametric in the 3 bottom 2 top config
    ''' </summary>
    Public Property InsideGothicParametric As AAdvacnedDrawingParametric
        Get
            Return Me.oInsideGothicParametric
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            Me.oInsideGothicParametric = value
            Me.OnPropertyChanged("InsideGothicParametric")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the Bottom Left panel parametric in the 3 bottom 2 top config
    ''' </summary>
    Public Property BottomLeftParametric As AAdvacnedDrawingParametric
        Get
            Return Me.oBottomLeftParametric
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            Me.oBottomLeftParametric = value
            Me.OnPropertyChanged("BottomLeftParametric")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the Center Left panel parametric in the 3 bottom 2 top config
    ''' </summary>
    Public Property CenterLeftParametric As AAdvacnedDrawingParametric
        Get
            Return Me.oCenterLeftParametric
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            Me.oCenterLeftParametric = value
            Me.OnPropertyChanged("CenterLeftParametric")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the Top Left panel parametric in the 3 bottom 2 top config
    ''' </summary>
    Public Property TopLeftParametric As AAdvacnedDrawingParametric
        Get
            Return Me.oTopLeftParametric
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            Me.oTopLeftParametric = value
            Me.OnPropertyChanged("TopLeftParametric")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the Bottom Right panel parametric in the 3 bottom 2 top config
    ''' </summary>
    Public Property BottomRightParametric As AAdvacnedDrawingParametric
        Get
            Return Me.oBottomRightParametric
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            Me.oBottomRightParametric = value
            Me.OnPropertyChanged("BottomRightParametric")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the Center Right panel parametric in the 3 bottom 2 top config
    ''' </summary>
    Public Property CenterRightParametric As AAdvacnedDrawingParametric
        Get
            Return Me.oCenterRightParametric
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            Me.oCenterRightParametric = value
            Me.OnPropertyChanged("CenterRightParametric")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the Top Right panel parametric in the 3 bottom 2 top config
    ''' </summary>
    Public Property TopRightParametric As AAdvacnedDrawingParametric
        Get
            Return Me.oTopRightParametric
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            Me.oTopRightParametric = value
            Me.OnPropertyChanged("TopRightParametric")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the Bottom Center panel parametric in the 3 bottom 2 top config
    ''' </summary>
    Public Property BottomCenterParametric As AAdvacnedDrawingParametric
        Get
            Return Me.oBottomCenterParametric
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            Me.oBottomCenterParametric = value
            Me.OnPropertyChanged("BottomCenterParametric")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the InsideEyeBrow width property in the 3 bottom 2 top config.
    ''' This is the width of the smaller eyebrow inside the inside gothics
    ''' </summary>
    Public Property InsideGothicWidth As Double
        Get
            Return Me.dInsideGothicWidth
        End Get
        Set(ByVal value As Double)
            Me.dInsideGothicWidth = value
            Me.OnPropertyChanged("InsideGothicWidth")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the InsideEyeBrow height property in the 3 bottom 2 top config.
    ''' This is the height of the smaller eyebrow inside the inside gothics
    ''' </summary>
    Public Property InsideGothicHeight As Double
        Get
            Return Me.dInsideGothicHeight
        End Get
        Set(ByVal value As Double)
            Me.dInsideGothicHeight = value
            Me.OnPropertyChanged("InsideGothicHeight")
        End Set
    End Property
     ''' <summary>
     ''' Gets or sets the InsideEyeBrow shortside property in the 3 bottom 2 top config.
     ''' This is the shortside of the smaller eyebrow inside the inside gothics
     ''' </summary>
     Public Property InsideGothicShortSide As Double
         Get
             Return Me.dInsideGothicShortSide
         End Get
         Set(ByVal value As Double)
             Me.dInsideGothicShortSide = value
             Me.OnPropertyChanged("InsideGothicShortSide")
         End Set
     End Property
    ''' <summary>
    ''' Gets or sets the InsideEyeBrow radius property in the 3 bottom 2 top config.
    ''' This is the radius of the smaller eyebrow inside the inside gothics
    ''' </summary>
    Public Property InsideGothicRadius As Double
        Get
            Return Me.dInsideGothicRadius
        End Get
        Set(ByVal value As Double)
            Me.dInsideGothicRadius = value
            Me.OnPropertyChanged("InsideGothicRadius")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the RailThickness property in the 3 bottom 2 top config.
    ''' This is the RailThickness of the smaller eyebrow inside the inside gothics
    ''' </summary>
    Public Property RailThickness As Double
        Get
            Return Me.dRailThickness
        End Get
        Set(ByVal value As Double)
            Me.dRailThickness = value
            Me.OnPropertyChanged("RailThickness")
        End Set
    End Property

    ''' <summary>
    ''' Do whatever recalculations are necessary to update the sub parametrics that
    ''' compose the special panel
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' Without a parent, no sizes or children are touched, and only the event at the end is
        ' raised.
        If Not IsNothing(Me.ParentParametric) Then
            Dim oInsideGothicAsBeveledGlass As New GeneralShapeParametric
            Dim oOveralGatherdComponentList As New List(Of IComponent)
            Dim oInverseOffsetComponentList As New List(Of IComponent)
            Dim oPointBuildingBlockList As New List(Of PointD)
            Dim odictPointNameLookUp As New Dictionary(Of PointD, String)

            ' The gothic takes a third of the width and half the height. A 90 by 120 parent gives
            ' width 30, height 60, radius 45 and short side 58, and each assignment raises a
            ' property change.
            Me.InsideGothicWidth = Me.ParentParametric.Width / 3
            Me.InsideGothicHeight = Me.ParentParametric.Height / 2
            Me.InsideGothicRadius = Me.InsideGothicWidth * 1.5
            Me.InsideGothicShortSide = Me.InsideGothicHeight - 2


            ' Created only once; later passes reuse the same panel, so OnSubParametricAdded fires
            ' only for a new panel.
            If IsNothing(Me.InsideGothicParametric) Then
                Me.InsideGothicParametric = New SnRGlassPanelParametric
                Me.OnSubParametricAdded(Me, Me.InsideGothicParametric)
            End If
            Me.InsideGothicParametric.Shape = ExtendedShapes.ExtendedGothicEyebrow
            ' The start is set so the gothic is centered in the parent. For a 90 by 120 parent
            ' this is StartX + 45 - 15 = StartX + 30 and StartY + 60 - 30 = StartY + 30.
            Me.InsideGothicParametric.StartX = Me.ParentParametric.StartX + (Me.ParentParametric.Width / 2) - (Me.InsideGothicWidth / 2)
            Me.InsideGothicParametric.StartY = Me.ParentParametric.StartY + (Me.ParentParametric.Height / 2) - (Me.InsideGothicHeight / 2)
            Me.InsideGothicParametric.Width = Me.InsideGothicWidth
            Me.InsideGothicParametric.Height = Me.InsideGothicHeight
            Me.InsideGothicParametric.ShortSide = Me.InsideGothicShortSide
            Me.InsideGothicParametric.Radius = Me.InsideGothicRadius
            Me.InsideGothicParametric.Facing = FacingTypes.None
            Me.InsideGothicParametric.Recalculate()

            ' The same half-rail value is used for all four offset sides; the resulting shape's
            ' outline and bounds drive every rail line built below.
            Dim oInsideGothicInverseOffset As AAdvacnedDrawingParametric =
                Me.InsideGothicParametric.GenerateOffsetShape(New OffsetSettings(Me.RailThickness / 2,
                                                                                 Me.RailThickness / 2,
                                                                                 Me.RailThickness / 2,
                                                                                 Me.RailThickness / 2).GenerateInverseOffsetSettings)

            '1:  Get all the components from the inverse offset inside gothic and carve them out, and extend them 
            For Each oCurComponent As IComponent In oInsideGothicInverseOffset.Components
                ' Left-side and right-side pieces are copied in opposite directions, with the
                ' right side's start and end swapped; this changes which side each one's offset
                ' pair lands on in the loop below. Radius head pieces keep their arc, and pieces
                ' with any other location are dropped.
                Select Case oCurComponent.ComponentLocation
                    Case ComponentLocations.LeftSide
                        oOveralGatherdComponentList.Add(New LineComponent(oCurComponent.StartPoint, oCurComponent.EndPoint, False))
                    Case ComponentLocations.RightSide
                        oOveralGatherdComponentList.Add(New LineComponent(oCurComponent.EndPoint, oCurComponent.StartPoint, False))
                    Case ComponentLocations.Head, ComponentLocations.LeftHead,
                        ComponentLocations.RightHead
                        If oCurComponent.ComponentType = ComponentTypes.Radius Then
                            oOveralGatherdComponentList.Add(New RadiusComponent(CType(oCurComponent, RadiusComponent)))
                        Else
                            oOveralGatherdComponentList.Add(New LineComponent(oCurComponent.StartPoint, oCurComponent.EndPoint, False))
                        End If
                    Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                        oOveralGatherdComponentList.Add(New LineComponent(oCurComponent.StartPoint, oCurComponent.EndPoint, False))
                End Select
            Next

            '2: Extend the top, sides, and bottom components out to the edges of the overal 
            oOveralGatherdComponentList.Add(New LineComponent(New PointD(Me.ParentParametric.StartX, oInsideGothicInverseOffset.StartY), New PointD(oInsideGothicInverseOffset.StartX, oInsideGothicInverseOffset.StartY), False))
            oOveralGatherdComponentList.Add(New LineComponent(New PointD(Me.ParentParametric.StartX + Me.ParentParametric.Width, oInsideGothicInverseOffset.StartY), New PointD(oInsideGothicInverseOffset.StartX + oInsideGothicInverseOffset.Width, oInsideGothicInverseOffset.StartY), False))
            ' These two vertical rails rise from the parent's StartY to the offset's StartY at its
            ' left and right bounds, which splits the lower band into three regions.
            oOveralGatherdComponentList.Add(New LineComponent(New PointD(oInsideGothicInverseOffset.StartX, Me.ParentParametric.StartY), New PointD(oInsideGothicInverseOffset.StartX, oInsideGothicInverseOffset.StartY), False))
            oOveralGatherdComponentList.Add(New LineComponent(New PointD(oInsideGothicInverseOffset.StartX + oInsideGothicInverseOffset.Width, Me.ParentParametric.StartY), New PointD(oInsideGothicInverseOffset.StartX + oInsideGothicInverseOffset.Width, oInsideGothicInverseOffset.StartY), False))
            ' The rails at StartY + ShortSide continue the gothic's side height out to both parent
            ' edges, separating the middle side regions from the top ones.
            oOveralGatherdComponentList.Add(New LineComponent(New PointD(Me.ParentParametric.StartX, oInsideGothicInverseOffset.StartY + oInsideGothicInverseOffset.ShortSide), New PointD(oInsideGothicInverseOffset.StartX, oInsideGothicInverseOffset.StartY + oInsideGothicInverseOffset.ShortSide), False))
            oOveralGatherdComponentList.Add(New LineComponent(New PointD(oInsideGothicInverseOffset.StartX + oInsideGothicInverseOffset.Width, oInsideGothicInverseOffset.StartY + oInsideGothicInverseOffset.ShortSide), New PointD(Me.ParentParametric.StartX + Me.ParentParametric.Width, oInsideGothicInverseOffset.StartY + oInsideGothicInverseOffset.ShortSide), False))
            ' A single rail runs from the middle of the offset's top edge to the middle of the
            ' parent's top edge, which splits the area above the gothic into a left and a right
            ' region.
            oOveralGatherdComponentList.Add(New LineComponent(New PointD(oInsideGothicInverseOffset.StartX + (oInsideGothicInverseOffset.Width / 2), oInsideGothicInverseOffset.StartY + oInsideGothicInverseOffset.Height), New PointD(Me.ParentParametric.StartX + (Me.ParentParametric.Width / 2), Me.ParentParametric.StartY + Me.ParentParametric.Height), False))

            ' Each centerline becomes two edges half a rail away on either side, so every rail
            ' turns into a band of full RailThickness between the glass regions.
            For Each oCurrentComponent As IComponent In oOveralGatherdComponentList
                Select Case oCurrentComponent.ComponentType

                    Case ComponentTypes.Line
                        Dim oCurrentVector As New VectorComponent
                        oCurrentVector.GenerateFromStartPointEndPoint(oCurrentComponent.StartPoint, oCurrentComponent.EndPoint)
                        oCurrentVector.Magnitude = Me.RailThickness / 2
                        ' Turning the vector by minus a quarter turn makes it perpendicular to the
                        ' line. Its destination from each endpoint is one edge, added
                        ' end-to-start.
                        oCurrentVector.Direction -= Math.PI / 2
                        oInverseOffsetComponentList.Add(New LineComponent(oCurrentVector.GetDestinationPoint(oCurrentComponent.EndPoint), oCurrentVector.GetDestinationPoint(oCurrentComponent.StartPoint), False))
                        ' A half turn flips the vector to the opposite side, and that edge is
                        ' added start-to-end, so the two edges run in opposite directions.
                        oCurrentVector.Direction += Math.PI
                        oInverseOffsetComponentList.Add(New LineComponent(oCurrentVector.GetDestinationPoint(oCurrentComponent.StartPoint), oCurrentVector.GetDestinationPoint(oCurrentComponent.EndPoint), False))

                    Case ComponentTypes.Radius
                        Dim oCurRad As RadiusComponent = CType(oCurrentComponent, RadiusComponent)
                        ' Arcs are offset by changing the radius around the same center; the inner
                        ' arc has its start and end angles swapped, which matches how line pairs
                        ' run in opposite directions.
                        oInverseOffsetComponentList.Add(New RadiusComponent(oCurRad.Radius - (Me.RailThickness / 2), oCurRad.CenterPoint, oCurRad.EndAngle, oCurRad.StartAngle, ComponentLocations.NotSpecified))
                        oInverseOffsetComponentList.Add(New RadiusComponent(oCurRad.Radius + (Me.RailThickness / 2), oCurRad.CenterPoint, oCurRad.StartAngle, oCurRad.EndAngle, ComponentLocations.NotSpecified))

                End Select
            Next

            oInsideGothicAsBeveledGlass.CloseShape = False
            oInsideGothicAsBeveledGlass.Components.AddRange(oOveralGatherdComponentList)

            'Foreach point to represent a corner, or some part of the glass, x dimension of sizes
            Dim oBottomLeft As PointD = SharedLibrary.DrawingHelpers.GetLeftBottomPoint(Me.ParentParametric.GetAllVerticies)
            Dim oBottomRight As PointD = SharedLibrary.DrawingHelpers.GetRightBottomPoint(Me.ParentParametric.GetAllVerticies)
            Dim oTopLeft As PointD = SharedLibrary.DrawingHelpers.GetLeftTopPoint(Me.ParentParametric.GetAllVerticies)
            Dim oTopRight As PointD = SharedLibrary.DrawingHelpers.GetRightTopPoint(Me.ParentParametric.GetAllVerticies)

            odictPointNameLookUp.Clear()
            ' Each seed sits one unit in from the corner, so it lands inside a glass region
            ' instead of on the parent's border.
            oPointBuildingBlockList.Add(New PointD(oBottomLeft.X + 1, oBottomLeft.Y + 1))
            ' Points are the dictionary keys, and Dictionary.Add throws on a duplicate key. With a
            ' parent height of 2, the Bottom Left and Center Left seeds would both be (X + 1, Y +
            ' 1).
            odictPointNameLookUp.Add(oPointBuildingBlockList(oPointBuildingBlockList.Count - 1), "Bottom Left")
            oPointBuildingBlockList.Add(New PointD(oBottomLeft.X + 1, oBottomLeft.Y + (Me.ParentParametric.Height / 2)))
            odictPointNameLookUp.Add(oPointBuildingBlockList(oPointBuildingBlockList.Count - 1), "Center Left")
            oPointBuildingBlockList.Add(New PointD(oTopLeft.X + 1, oTopLeft.Y - 1))
            odictPointNameLookUp.Add(oPointBuildingBlockList(oPointBuildingBlockList.Count - 1), "Top Left")

            oPointBuildingBlockList.Add(New PointD(oBottomRight.X - 1, oBottomLeft.Y + 1))
            odictPointNameLookUp.Add(oPointBuildingBlockList(oPointBuildingBlockList.Count - 1), "Bottom Right")
            oPointBuildingBlockList.Add(New PointD(oBottomRight.X - 1, oBottomLeft.Y + (Me.ParentParametric.Height / 2)))
            odictPointNameLookUp.Add(oPointBuildingBlockList(oPointBuildingBlockList.Count - 1), "Center Right")
            oPointBuildingBlockList.Add(New PointD(oTopRight.X - 1, oTopLeft.Y - 1))
            odictPointNameLookUp.Add(oPointBuildingBlockList(oPointBuildingBlockList.Count - 1), "Top Right")

            oPointBuildingBlockList.Add(New PointD(oBottomLeft.X + (Me.ParentParametric.Width / 2), oBottomLeft.Y + 1))
            odictPointNameLookUp.Add(oPointBuildingBlockList(oPointBuildingBlockList.Count - 1), "Bottom Center")

            Dim oNewChildParametrics As New List(Of AAdvacnedDrawingParametric)
            Dim oAllComponents As New List(Of IComponent)
            ' The fill boundary is the parent's reversed components plus every rail edge; the
            ' gathered centerlines themselves are not included.
            oAllComponents.AddRange(Me.ParentParametric.GetReversedComponents)
            oAllComponents.AddRange(oInverseOffsetComponentList)
            For Each oCurPoint As PointD In oPointBuildingBlockList
                Dim oCurrentParametric As AAdvacnedDrawingParametric = Nothing
                ' The name decides which stored panel the seed fills, and a name outside the seven
                ' known ones clears blnProceedWithThisPoint.
                If odictPointNameLookUp.ContainsKey(oCurPoint) Then
                    Dim blnProceedWithThisPoint As Boolean = True
                    Dim strCurValue As String = odictPointNameLookUp(oCurPoint)
                    If strCurValue = "Bottom Left" Then
                        oCurrentParametric = Me.BottomLeftParametric
                    ElseIf strCurValue = "Center Left" Then
                        oCurrentParametric = Me.CenterLeftParametric
                    ElseIf strCurValue = "Top Left" Then
                        oCurrentParametric = Me.TopLeftParametric
                    ElseIf strCurValue = "Bottom Right" Then
                        oCurrentParametric = Me.BottomRightParametric
                    ElseIf strCurValue = "Center Right" Then
                        oCurrentParametric = Me.CenterRightParametric
                    ElseIf strCurValue = "Top Right" Then
                        oCurrentParametric = Me.TopRightParametric
                    ElseIf strCurValue = "Bottom Center" Then
                        oCurrentParametric = Me.BottomCenterParametric
                    Else
                        blnProceedWithThisPoint = False
                    End If

                    ' A missing panel is created, written back to its property so later passes
                    ' reuse it, and announced once.
                    If blnProceedWithThisPoint AndAlso IsNothing(oCurrentParametric) Then
                        oCurrentParametric = New SnRGlassPanelParametric
                        Select Case strCurValue
                            Case "Bottom Left" : Me.BottomLeftParametric = oCurrentParametric
                            Case "Center Left" : Me.CenterLeftParametric = oCurrentParametric
                            Case "Top Left" : Me.TopLeftParametric = oCurrentParametric
                            Case "Bottom Right" : Me.BottomRightParametric = oCurrentParametric
                            Case "Center Right" : Me.CenterRightParametric = oCurrentParametric
                            Case "Top Right" : Me.TopRightParametric = oCurrentParametric
                            Case "Bottom Center" : Me.BottomCenterParametric = oCurrentParametric
                        End Select
                        Me.OnSubParametricAdded(Me, oCurrentParametric)
                    End If

                End If
                ' The panel takes the geometry that GetFilledObject returns for the seed point,
                ' bounded by the boundary components gathered above.
                oCurrentParametric.SimpleCopyFromExisting(oCurrentParametric.GetFilledObject(oAllComponents.ToArray, oCurPoint))
                oCurrentParametric.Recalculate()
                oNewChildParametrics.Add(oCurrentParametric)
            Next


            'End of points loop.  Set the child parametrics to the inside gothic, the rail smaller eyebrow and all the other glass points
            Me.ChildParametrics.Clear()
            Me.ChildParametrics.Add(Me.InsideGothicParametric)
            For Each oCurChildParam As AAdvacnedDrawingParametric In oNewChildParametrics
                Me.ChildParametrics.Add(oCurChildParam)
            Next

        End If


        'Raise the recalculated event and exit
        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub


#End Region


End Class
