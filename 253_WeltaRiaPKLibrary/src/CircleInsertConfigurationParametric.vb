''' <summary>
''' Builds a special panel configuration where a round glass insert sits centered inside a wood
''' panel copied from the parent parametric. Recalculate reads the parent's head and sill components
''' to find a vertical span, and takes StartX to StartX + Width as the horizontal span. It centers
''' the circle in that box and creates the wood and glass sub-parametrics on first use, announcing
''' each through OnSubParametricAdded. The two sub-parametrics then become the only children, wood
''' first, and OnRecalculated is raised. CopyFromExisting clones the circle and copies the radius,
''' while Dispose releases both owned sub-parametrics.
''' </summary>
Public Class CircleInsertConfigurationParametric
    Inherits SpecialConfigurationParametric

#Region "Fields"
    ''' <summary>
    ''' Created on the first Recalculate and refreshed from ParentParametric on every later pass;
    ''' this object disposes it in Dispose.
    ''' </summary>
    Private oParentWoodPanel As SnRWoodPanelParametric = Nothing
    Private oCirclePanel As AAdvacnedDrawingParametric = Nothing
    ''' <summary>
    ''' A value of zero or less makes Recalculate size the circle from the glass box instead of
    ''' using this value.
    ''' </summary>
    Private dCirclePanelRadius As Double = 0

#End Region
#Region "Constructor(s)"
    Public Sub New()
        MyBase.New()
        ' This object is passed in so the specifications can refer back to it; Recalculate later
        ' hands their WoodPanelSpecifications to the wood panel it creates.
        Me.CalculationSpecifications = New CircleInsetConfigurationCalculationSpecifications(Me)

    End Sub
#End Region

#Region "Public Properties"
    Public Property ParentWoodPanel As SnRWoodPanelParametric
        Get
            Return Me.oParentWoodPanel
        End Get
        Set(ByVal value As SnRWoodPanelParametric)
            Me.oParentWoodPanel = value
            Me.OnPropertyChanged("ParentWoodPanel")
        End Set
    End Property
    Public Property CirclePanel As AAdvacnedDrawingParametric
        Get
            Return Me.oCirclePanel
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            Me.oCirclePanel = value
            Me.OnPropertyChanged("CirclePanel")
        End Set
    End Property
    Public Property CirclePanelRadius As Double
        Get
            Return Me.dCirclePanelRadius
        End Get
        Set(ByVal value As Double)
            Me.dCirclePanelRadius = value
            Me.OnPropertyChanged("CirclePanelRadius")
        End Set
    End Property

    Public Overrides ReadOnly Property StandardSpecialPanelType As SpecialConfigurationParametric.StandardSpecialTypes
        Get
            Return SpecialConfigurationParametric.StandardSpecialTypes.CircleInsert
        End Get
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Both owned sub-parametrics are disposed and then set to Nothing, so a second Dispose call
    ''' skips them instead of disposing them again.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        If Not IsNothing(Me.oCirclePanel) Then
            Me.oCirclePanel.Dispose()
            Me.oCirclePanel = Nothing
        End If
        If Not IsNothing(Me.oParentWoodPanel) Then
            Me.oParentWoodPanel.Dispose()
            Me.oParentWoodPanel = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Creates an intersection area, that sits within the dimension of the root parametric's dimensional boundaries
    ''' The shape of the intersected area, and some addition calculation logic makes this a special configuration
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' Without a parent there is nothing to measure, so the children stay as they were, but
        ' OnRecalculated is still raised below.
        If Not IsNothing(Me.ParentParametric) Then

            Dim oNonWoodComponentsGSP As New GeneralShapeParametric
            Dim oWoodComponentsGSP As New GeneralShapeParametric
            Dim intWoodPanelBottom As Double = 0
            Dim intWoodPanelTop As Double = 0
            Dim intWoodPanelRight As Double = 0
            Dim intWoodPanelLeft As Double = 0
            Dim dblGlassWidth As Double = 0
            Dim dblGlassHeight As Double = 0
            Dim dblCircleDiameter As Double = 0

            ' Sill pieces go into one shape and head pieces into another, so that each shape's
            ' vertices can be measured separately; components with any other location are ignored.
            For Each oCurrComponent As IComponent In Me.ParentParametric.Components
                Select Case oCurrComponent.ComponentLocation
                    Case ComponentLocations.Sill, ComponentLocations.LeftSill,
                    ComponentLocations.RightSill
                        oNonWoodComponentsGSP.Components.Add(oCurrComponent)
                    Case ComponentLocations.Head, ComponentLocations.LeftHead,
                        ComponentLocations.RightHead
                        oWoodComponentsGSP.Components.Add(oCurrComponent)
                    Case Else
                End Select
            Next

            intWoodPanelLeft = Me.ParentParametric.StartX
            intWoodPanelRight = Me.ParentParametric.StartX + Me.ParentParametric.Width
            ' The Y of the head pieces' bottom-left vertex becomes the box's bottom edge, and the
            ' Y of the sill pieces' top-left vertex becomes its top edge.
            intWoodPanelBottom = SharedLibrary.DrawingHelpers.GetBottomLeftPoint(oWoodComponentsGSP.GetAllVerticies(True, 10)).Y
            intWoodPanelTop = SharedLibrary.DrawingHelpers.GetTopLeftPoint(oNonWoodComponentsGSP.GetAllVerticies(True, 10)).Y

            dblGlassWidth = intWoodPanelRight - intWoodPanelLeft
            ' This is bottom minus top, so for example a bottom of 70 and a top of 10 give a
            ' height of 60.
            dblGlassHeight = intWoodPanelBottom - intWoodPanelTop

            Dim center As New PointD(intWoodPanelLeft + (dblGlassWidth / 2), intWoodPanelTop + (dblGlassHeight / 2))
            ' An explicit radius wins; otherwise a quarter of the smaller box side is used, so a
            ' 40 by 60 box gives 40 / 4 = 10.
            If Me.CirclePanelRadius > 0 Then
                dblCircleDiameter = Me.CirclePanelRadius
            Else
                If dblGlassWidth < dblGlassHeight Then
                    dblCircleDiameter = dblGlassWidth / 4
                Else
                    dblCircleDiameter = dblGlassHeight / 4
                End If
            End If

            ' Created only once; later passes reuse the same panel, so OnSubParametricAdded fires
            ' once per sub-parametric.
            If IsNothing(Me.ParentWoodPanel) Then
                Me.ParentWoodPanel = New SnRWoodPanelParametric
                Me.ParentWoodPanel.CalculationSpecifications = Me.CalculationSpecifications.WoodPanelSpecifications
                Me.OnSubParametricAdded(Me, Me.ParentWoodPanel)
            End If

            If IsNothing(Me.oCirclePanel) Then
                Me.oCirclePanel = New SnRGlassPanelParametric
                Me.OnSubParametricAdded(Me, Me.oCirclePanel)
            End If

            ' The wood panel takes the parent's current geometry on every pass, so it follows
            ' changes to the parent.
            Me.ParentWoodPanel.SimpleCopyFromExisting(Me.ParentParametric)

            Me.oCirclePanel.Shape = ExtendedShapes.FullCircle
            ' The start is moved back from the center by the radius on both axes; with the center
            ' at (50, 40) and a radius of 10, the start becomes (40, 30).
            Me.oCirclePanel.StartX = center.X - dblCircleDiameter
            Me.oCirclePanel.StartY = center.Y - dblCircleDiameter
            Me.oCirclePanel.Radius = dblCircleDiameter
            Me.oCirclePanel.Recalculate()

            ' Children are rebuilt from scratch on each pass, so they always hold just these two
            ' panels, in wood-then-circle order.
            Me.ChildParametrics.Clear()
            Me.ChildParametrics.Add(Me.ParentWoodPanel)
            Me.ChildParametrics.Add(Me.oCirclePanel)


        End If
        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    ''' <summary>
    ''' Only the radius and circle panel are copied here; the wood panel is left alone because
    ''' Recalculate recopies it from ParentParametric.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        Dim oSource As CircleInsertConfigurationParametric = TryCast(SourceObject, CircleInsertConfigurationParametric)
        If Not oSource Is Nothing Then
            Me.dCirclePanelRadius = oSource.dCirclePanelRadius
            If Not IsNothing(oSource.oCirclePanel) Then
                Dim oClone As AAdvacnedDrawingParametric = oSource.oCirclePanel.Clone
                ' The current circle is disposed before the clone replaces it, so the old panel is
                ' not left undisposed.
                If Not IsNothing(Me.oCirclePanel) Then Me.oCirclePanel.Dispose()
                Me.oCirclePanel = oClone
                Me.OnSubParametricAdded(Me, Me.oCirclePanel)
            Else
                If Not IsNothing(Me.oCirclePanel) Then Me.oCirclePanel.Dispose()
                Me.oCirclePanel = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' This returns a new instance with default fields; no state from this object is carried over
    ''' here.
    ''' </summary>
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New CircleInsertConfigurationParametric
    End Function
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' This gives a typed view of the base specifications; the CType throws an InvalidCastException
    ''' if the base holds a specifications object of another type.
    ''' </summary>
    Public Shadows Property CalculationSpecifications() As CircleInsetConfigurationCalculationSpecifications
        Get
            Return CType(MyBase.CalculationSpecifications, CircleInsetConfigurationCalculationSpecifications)
        End Get
        Set(ByVal value As CircleInsetConfigurationCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property

#End Region

End Class
