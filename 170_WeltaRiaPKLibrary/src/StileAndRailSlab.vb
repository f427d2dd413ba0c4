' Models a stile-and-rail door slab as a container parametric that owns a head rail, a sill rail,
' left and right stiles, an opening configuration panel, and arrays of extra generated rails and
' stiles. Recalculate first rebuilds the slab outline from its Shape when one is set. It then
' either fits the four fixed members to that outline by intersecting oversized templates with it,
' or, when AutoGenerateFromShape is on, builds one member per outline edge or arc and lets stiles
' carve rails. Stiles are produced before rails, and rails before the opening panel, because each
' later step reads the sizes and components of the earlier members. Drawing, breakout, cloning,
' XML serialization and child enumeration all walk the same set of members, and a recalculation
' coming from a child rail or stile is passed on to the parent door system.
Imports ZALDETIA.Windows.MVP.CL
Imports System.Xml

''' <summary>
''' Holds its members in private fields. A member gets ParentSlab set to this slab when
''' StandardRecalculate creates it or when it is loaded from XML.
''' </summary>
Public Class StileAndRailSlab
    Inherits ContainerParametric

#Region "Initialization"
    ''' <summary>
    ''' A new slab has no members at all; the first Recalculate creates them, on either path.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Puts the slab on the "Slab" layer, with draw and selection order both set to 100.
        DrawingSettings.LayerName = "Slab"
        DrawingSettings.LayerDrawOrder = 100
        DrawingSettings.SelectionOrder = 100
    End Sub

    Public Overrides Sub Dispose()
        ' The base object is disposed first, then each owned member is disposed and its field
        ' cleared. A second Dispose call therefore finds Nothing and does no further work.
        MyBase.Dispose()
        If Not (oHeadRail Is Nothing) Then
            oHeadRail.Dispose()
            oHeadRail = Nothing
        End If
        If Not (oSillRail Is Nothing) Then
            oSillRail.Dispose()
            oSillRail = Nothing
        End If
        If Not (oLeftStile Is Nothing) Then
            oLeftStile.Dispose()
            oLeftStile = Nothing
        End If
        If Not (oRightStile Is Nothing) Then
            oRightStile.Dispose()
            oRightStile = Nothing
        End If
        If Not (oOpeningConfiguration Is Nothing) Then
            oOpeningConfiguration.Dispose()
            oOpeningConfiguration = Nothing
        End If
        If Not (oGeneratedRails Is Nothing) Then
            ' Each generated rail and stile is owned by this slab and is disposed one by one
            ' before the array reference is dropped.
            For Each oRail As StileAndRailRail In oGeneratedRails
                oRail.Dispose()
            Next
            oGeneratedRails = Nothing
        End If
        If Not (oGeneratedStiles Is Nothing) Then
            For Each oStile As StileAndRailStile In oGeneratedStiles
                oStile.Dispose()
            Next
            oGeneratedStiles = Nothing
        End If
        ' The parent door is only unlinked here, not disposed, because the slab does not own it.
        oParentDoor = Nothing
    End Sub

#End Region

#Region "Pseudo Containter Structure"
    ''' <summary>
    ''' Every member property below follows the same pattern: the setter stores the value and raises
    ''' OnPropertyChanged with the property name. It does not dispose the previous value. Code that
    ''' writes the private fields directly, as CopyFromExisting and LoadCustomSerialization do,
    ''' raises no notification.
    ''' </summary>
    Private oHeadRail As StileAndRailRail = Nothing
    Public Property HeadRail() As StileAndRailRail
        Get
            Return oHeadRail
        End Get
        Set(ByVal Value As StileAndRailRail)
            oHeadRail = Value
            OnPropertyChanged("HeadRail")
        End Set
    End Property

    Private oSillRail As StileAndRailRail = Nothing
    Public Property SillRail() As StileAndRailRail
        Get
            Return oSillRail
        End Get
        Set(ByVal Value As StileAndRailRail)
            oSillRail = Value
            OnPropertyChanged("SillRail")
        End Set
    End Property

    Private oLeftStile As StileAndRailStile = Nothing
    Public Property LeftStile() As StileAndRailStile
        Get
            Return oLeftStile
        End Get
        Set(ByVal value As StileAndRailStile)
            oLeftStile = value
            OnPropertyChanged("LeftStile")
        End Set
    End Property

    Private oRightStile As StileAndRailStile = Nothing
    Public Property RightStile() As StileAndRailStile
        Get
            Return oRightStile
        End Get
        Set(ByVal value As StileAndRailStile)
            oRightStile = value
            OnPropertyChanged("RightStile")
        End Set
    End Property

    ''' <summary>
    ''' The panel that fills the space left inside the four members; it is rebuilt after them on
    ''' both recalculation paths.
    ''' </summary>
    Private oOpeningConfiguration As SnRConfigurationPanelParametric = Nothing
    Public Property OpeningConfiguration() As SnRConfigurationPanelParametric
        Get
            Return oOpeningConfiguration
        End Get
        Set(ByVal value As SnRConfigurationPanelParametric)
            oOpeningConfiguration = value
            OnPropertyChanged("OpeningConfiguration")
        End Set
    End Property

    ''' <summary>
    ''' Chooses the path Recalculate takes: False (the default) runs StandardRecalculate, True runs
    ''' AutoRecalculate.
    ''' </summary>
    Private bAutoGenerateFromShape As Boolean = False
    Public Property AutoGenerateFromShape() As Boolean
        Get
            Return bAutoGenerateFromShape
        End Get
        Set(ByVal value As Boolean)
            bAutoGenerateFromShape = value
            OnPropertyChanged("AutoGenerateFromShape")
        End Set
    End Property

    ''' <summary>
    ''' Only AutoRecalculate fills this array and GeneratedStiles; StandardRecalculate never touches
    ''' them, so they keep whatever they last held.
    ''' </summary>
    Private oGeneratedRails() As StileAndRailRail = Nothing
    Public Property GeneratedRails() As StileAndRailRail()
        Get
            Return oGeneratedRails
        End Get
        Set(ByVal value As StileAndRailRail())
            oGeneratedRails = value
            OnPropertyChanged("GeneratedRails")
        End Set
    End Property

    Private oGeneratedStiles() As StileAndRailStile = Nothing
    Public Property GeneratedStiles() As StileAndRailStile()
        Get
            Return oGeneratedStiles
        End Get
        Set(ByVal value As StileAndRailStile())
            oGeneratedStiles = value
            OnPropertyChanged("GeneratedStiles")
        End Set
    End Property

    ''' <summary>
    ''' Member face dimensions used as offsets by AutoRecalculate. This value is written to XML only
    ''' when it differs from the value a freshly constructed slab has.
    ''' </summary>
    Private oAutoGenerateOffsets As New OffsetSettings(2, 2, 4, 2)
    Public Property AutoGenerateOffsets() As OffsetSettings
        Get
            Return oAutoGenerateOffsets
        End Get
        Set(ByVal value As OffsetSettings)
            oAutoGenerateOffsets = value
            OnPropertyChanged("AutoGenerateOffsets")
        End Set
    End Property

    ''' <summary>
    ''' Read by GetParentDoorSystem and by Recalculate, which uses it to push child-driven changes
    ''' up to the door system.
    ''' </summary>
    Private oParentDoor As StileAndRailDoor = Nothing
    Public Property ParentDoor() As StileAndRailDoor
        Get
            Return oParentDoor
        End Get
        Set(ByVal value As StileAndRailDoor)
            oParentDoor = value
            OnPropertyChanged("ParentDoor")
        End Set
    End Property

    ''' <summary>
    ''' Fits the four fixed members and the opening panel to the current slab outline, always in the
    ''' order left stile, right stile, head rail, sill rail, panel. The head and sill read both
    ''' stiles' FaceDimension, and the panel reads every member's components, so this order must
    ''' hold. Each member is found by building a rectangle template that overhangs the slab and
    ''' keeping its intersection with the slab (GetIntersectionObject(Me)).
    ''' </summary>
    Private Sub StandardRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        Dim oPrimaryCalculationObject As AAdvacnedDrawingParametric = Nothing
        Dim oNewTemplate As AAdvacnedDrawingParametric = Nothing
        'generate left stile from this object
        oNewTemplate = Nothing
        oPrimaryCalculationObject = Nothing
        ' First run: a new stile is created, and its default FaceDimension sizes the template. It
        ' is registered as a sub-parametric only on this branch.
        If IsNothing(LeftStile) Then
            LeftStile = New StileAndRailStile
            oNewTemplate = New GeneralShapeParametric
            oNewTemplate.Shape = ExtendedShapes.StandardVerticalRect
            oNewTemplate.StartX = Me.StartX
            ' The template starts 100 below the slab and is 200 taller, so it overhangs both ends
            ' by 100. For example, a slab at StartY 0 with Height 80 gives a template from -100 to
            ' 180, and the intersection then trims it to the slab's real top and bottom edges,
            ' including shaped ones.
            oNewTemplate.StartY = Me.StartY - 100
            oNewTemplate.FaceDimension = Me.LeftStile.FaceDimension
            oNewTemplate.Height = (Me.Height + 200)
            oNewTemplate.Recalculate()
            ' When the template does not meet the slab, the intersection is Nothing. The stile
            ' then keeps its default geometry but is still attached and registered below.
            oPrimaryCalculationObject = oNewTemplate.GetIntersectionObject(Me)
            If Not (IsNothing(oPrimaryCalculationObject)) Then
                DirectCast(LeftStile, AAdvacnedDrawingParametric).CopyFromExisting(oPrimaryCalculationObject)
                LeftStile.RecalcuatePropertiesFromComponents()
            End If
            LeftStile.ParentSlab = Me
            OnSubParametricAdded(Me, LeftStile)
        Else
            ' Existing stile: the template starts as a copy of the stile, so it carries the
            ' stile's other settings, and only its shape, position and size are overwritten before
            ' the intersection.
            oNewTemplate = New GeneralShapeParametric
            oNewTemplate.CopyFromExisting(LeftStile)
            oNewTemplate.Shape = ExtendedShapes.StandardVerticalRect
            oNewTemplate.StartX = Me.StartX
            oNewTemplate.StartY = Me.StartY - 100
            oNewTemplate.FaceDimension = Me.LeftStile.FaceDimension
            oNewTemplate.Height = (Me.Height + 200)
            oNewTemplate.Recalculate()
            oPrimaryCalculationObject = oNewTemplate.GetIntersectionObject(Me)
            If Not (IsNothing(oPrimaryCalculationObject)) Then
                DirectCast(LeftStile, AAdvacnedDrawingParametric).CopyFromExisting(oPrimaryCalculationObject)
                LeftStile.RecalcuatePropertiesFromComponents()
            End If
        End If

        'generate right stile from this object
        oNewTemplate = Nothing
        oPrimaryCalculationObject = Nothing
        If IsNothing(RightStile) Then
            RightStile = New StileAndRailStile
            oNewTemplate = New GeneralShapeParametric
            oNewTemplate.Shape = ExtendedShapes.StandardVerticalRect
            ' The right stile is placed against the slab's right edge. For example, StartX 0,
            ' Width 36 and FaceDimension 4 give a template StartX of 32.
            oNewTemplate.StartX = (Me.StartX + Me.Width) - RightStile.FaceDimension
            oNewTemplate.StartY = Me.StartY - 100
            oNewTemplate.FaceDimension = Me.RightStile.FaceDimension
            oNewTemplate.Height = (Me.Height + 200)
            oNewTemplate.Recalculate()
            oPrimaryCalculationObject = oNewTemplate.GetIntersectionObject(Me)
            If Not (IsNothing(oPrimaryCalculationObject)) Then
                DirectCast(RightStile, AAdvacnedDrawingParametric).CopyFromExisting(oPrimaryCalculationObject)
                RightStile.RecalcuatePropertiesFromComponents()
            End If
            RightStile.ParentSlab = Me
            OnSubParametricAdded(Me, RightStile)
        Else
            oNewTemplate = New GeneralShapeParametric
            oNewTemplate.CopyFromExisting(RightStile)
            oNewTemplate.Shape = ExtendedShapes.StandardVerticalRect
            oNewTemplate.StartX = Me.StartX + Me.Width - RightStile.FaceDimension
            oNewTemplate.StartY = Me.StartY - 100
            oNewTemplate.FaceDimension = Me.RightStile.FaceDimension
            oNewTemplate.Height = (Me.Height + 200)
            oNewTemplate.Recalculate()
            oPrimaryCalculationObject = oNewTemplate.GetIntersectionObject(Me)
            If Not (IsNothing(oPrimaryCalculationObject)) Then
                DirectCast(RightStile, AAdvacnedDrawingParametric).CopyFromExisting(oPrimaryCalculationObject)
                RightStile.RecalcuatePropertiesFromComponents()
            End If
        End If

        'Generate HeadRail From This Object
        oNewTemplate = Nothing
        oPrimaryCalculationObject = Nothing
        ' Head rail runs between the two stiles. For example, with StartX 0, Width 36 and both
        ' stile face dimensions 4, StartX is 4 and Width is 36 - 4 - 4 = 28.
        If IsNothing(HeadRail) Then
            HeadRail = New StileAndRailRail
            oNewTemplate = New StileAndRailRail
            oNewTemplate.Shape = ExtendedShapes.StandardHorizontalRect
            oNewTemplate.StartX = Me.StartX + Me.LeftStile.FaceDimension
            oNewTemplate.StartY = (Me.StartY + Me.Height) - HeadRail.Height
            oNewTemplate.Width = (Me.StartX + Me.Width) - Me.RightStile.FaceDimension - oNewTemplate.StartX
            ' The template's face dimension is padded by 100 past the rail's own, so the
            ' intersection with the slab decides the rail's outer edge.
            oNewTemplate.FaceDimension = HeadRail.FaceDimension + 100
            oNewTemplate.Recalculate()
            oPrimaryCalculationObject = oNewTemplate.GetIntersectionObject(Me)
            ' When an intersection exists, the rail takes that shape and recomputes its properties
            ' from the resulting components.
            If Not (IsNothing(oPrimaryCalculationObject)) Then
                DirectCast(HeadRail, AAdvacnedDrawingParametric).CopyFromExisting(oPrimaryCalculationObject)
                HeadRail.RecalcuatePropertiesFromComponents()
            Else
                HeadRail.StartX = Me.StartX + Me.LeftStile.FaceDimension
                HeadRail.StartY = (Me.StartY + Me.Height) - HeadRail.Height
                HeadRail.Width = (Me.StartX + Me.Width) - Me.RightStile.FaceDimension - oNewTemplate.StartX
                HeadRail.FaceDimension = HeadRail.FaceDimension
                HeadRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If
            HeadRail.ParentSlab = Me
            OnSubParametricAdded(Me, HeadRail)
        Else
            oNewTemplate = New GeneralShapeParametric
            oNewTemplate.CopyFromExisting(HeadRail)
            oNewTemplate.StartX = Me.StartX + Me.LeftStile.FaceDimension
            oNewTemplate.StartY = (Me.StartY + Me.Height) - HeadRail.Height
            oNewTemplate.Width = (Me.StartX + Me.Width) - Me.RightStile.FaceDimension - oNewTemplate.StartX
            oNewTemplate.FaceDimension = HeadRail.FaceDimension + 100
            oNewTemplate.Recalculate()
            oPrimaryCalculationObject = oNewTemplate.GetIntersectionObject(Me)
            If Not (IsNothing(oPrimaryCalculationObject)) Then
                DirectCast(HeadRail, AAdvacnedDrawingParametric).CopyFromExisting(oPrimaryCalculationObject)
                HeadRail.RecalcuatePropertiesFromComponents()
            Else
                HeadRail.StartX = Me.StartX + Me.LeftStile.FaceDimension
                HeadRail.StartY = (Me.StartY + Me.Height) - HeadRail.Height
                HeadRail.Width = (Me.StartX + Me.Width) - Me.RightStile.FaceDimension - oNewTemplate.StartX
                HeadRail.FaceDimension = HeadRail.FaceDimension
                HeadRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If
        End If

        'Generate SillRail From This Object
        oNewTemplate = Nothing
        oPrimaryCalculationObject = Nothing
        ' The sill template starts 100 below the slab so its bottom edge is set by the
        ' intersection. The fallback branch instead puts the sill at the slab's StartY with no
        ' overhang.
        If IsNothing(SillRail) Then
            SillRail = New StileAndRailRail
            oNewTemplate = New GeneralShapeParametric
            oNewTemplate.Shape = ExtendedShapes.StandardHorizontalRect
            oNewTemplate.StartX = Me.StartX + Me.LeftStile.FaceDimension
            oNewTemplate.StartY = Me.StartY - 100
            oNewTemplate.Width = (Me.StartX + Me.Width) - Me.RightStile.FaceDimension - oNewTemplate.StartX
            oNewTemplate.FaceDimension = 100 + SillRail.FaceDimension
            oNewTemplate.Recalculate()
            oPrimaryCalculationObject = oNewTemplate.GetIntersectionObject(Me)
            If Not (IsNothing(oPrimaryCalculationObject)) Then
                DirectCast(SillRail, AAdvacnedDrawingParametric).CopyFromExisting(oPrimaryCalculationObject)
                SillRail.RecalcuatePropertiesFromComponents()
            Else
                SillRail.StartX = Me.StartX + Me.LeftStile.FaceDimension
                SillRail.StartY = Me.StartY
                SillRail.Width = (Me.StartX + Me.Width) - Me.RightStile.FaceDimension - oNewTemplate.StartX
                SillRail.FaceDimension = SillRail.FaceDimension
                SillRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If
            SillRail.ParentSlab = Me
            OnSubParametricAdded(Me, SillRail)
        Else
            oNewTemplate = New GeneralShapeParametric
            oNewTemplate.CopyFromExisting(SillRail)
            oNewTemplate.StartX = Me.StartX + Me.LeftStile.FaceDimension
            oNewTemplate.StartY = Me.StartY - 100
            oNewTemplate.Width = (Me.StartX + Me.Width) - Me.RightStile.FaceDimension - oNewTemplate.StartX
            oNewTemplate.FaceDimension = 100 + SillRail.FaceDimension
            oNewTemplate.Recalculate()
            oPrimaryCalculationObject = oNewTemplate.GetIntersectionObject(Me)
            If Not (IsNothing(oPrimaryCalculationObject)) Then
                DirectCast(SillRail, AAdvacnedDrawingParametric).CopyFromExisting(oPrimaryCalculationObject)
                SillRail.RecalcuatePropertiesFromComponents()
            Else
                SillRail.StartX = Me.StartX + Me.LeftStile.FaceDimension
                SillRail.StartY = Me.StartY
                SillRail.Width = (Me.StartX + Me.Width) - Me.RightStile.FaceDimension - oNewTemplate.StartX
                SillRail.FaceDimension = SillRail.FaceDimension
                SillRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If
        End If

        'Generate OpeningConfiguration Object
        oNewTemplate = Nothing
        oPrimaryCalculationObject = Nothing
        ' The panel is filled from the slab's components in the order GetReversedComponents
        ' returns them, plus every member's components, so all four members must exist at this
        ' point; the branches above guarantee that they do.
        If IsNothing(OpeningConfiguration) Then
            Dim oComponents As New List(Of IComponent)
            OpeningConfiguration = New SnRConfigurationPanelParametric
            oComponents.AddRange(GetReversedComponents)
            oComponents.AddRange(HeadRail.Components)
            oComponents.AddRange(SillRail.Components)
            oComponents.AddRange(LeftStile.Components)
            oComponents.AddRange(RightStile.Components)
            ' The fill starts from a seed point just inside the corner past the left stile and
            ' sill rail. For example, StartX 0, left stile Width 4, StartY 0 and sill Height 4
            ' give (4.1, 4.1); the 0.1 keeps the seed off the member edges.
            oPrimaryCalculationObject = DirectCast(OpeningConfiguration, SnRConfigurationPanelParametric).GetFilledObject(oComponents.ToArray, New PointD(Me.StartX + Me.LeftStile.Width + 0.1, Me.StartY + Me.SillRail.Height + 0.1))
            ' When the fill finds no region, the panel keeps its previous geometry and is not
            ' recalculated.
            If Not (IsNothing(oPrimaryCalculationObject)) Then
                OpeningConfiguration.SimpleCopyFromExisting(oPrimaryCalculationObject)
                OpeningConfiguration.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If
            ' Both parent links are set only on first creation; an existing panel is assumed to be
            ' linked already.
            OpeningConfiguration.ParentParametric = Me
            OpeningConfiguration.ParentSlab = Me
            OnSubParametricAdded(Me, OpeningConfiguration)
        Else
            Dim oComponents As New List(Of IComponent)
            oComponents.AddRange(GetReversedComponents)
            oComponents.AddRange(HeadRail.Components)
            oComponents.AddRange(SillRail.Components)
            oComponents.AddRange(LeftStile.Components)
            oComponents.AddRange(RightStile.Components)
            oPrimaryCalculationObject = OpeningConfiguration.GetFilledObject(oComponents.ToArray, New PointD(Me.StartX + Me.LeftStile.Width + 0.1, Me.StartY + Me.SillRail.Height + 0.1))
            If Not (IsNothing(oPrimaryCalculationObject)) Then
                OpeningConfiguration.SimpleCopyFromExisting(oPrimaryCalculationObject)
                OpeningConfiguration.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds one member per outline component and then trims them. Each straight edge becomes a
    ''' four-sided strip offset inward, and each arc becomes a band between two concentric arcs. The
    ''' first member for each head, sill, left and right location becomes the fixed member of that
    ''' role, stiles carve the rails, and the panel is rebuilt from the offset shape.
    ''' </summary>
    Private Sub AutoRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        Dim oGeneratedHorizontalRails As New List(Of StileAndRailRail)
        Dim oGeneratedVerticalStiles As New List(Of StileAndRailStile)
        Dim oTestRails As New List(Of StileAndRailRail)
        ' Keyed by the normalized location (Head, Sill, LeftSide, RightSide), so LeftHead and
        ' RightHead share the Head entry, and LeftSill and RightSill share the Sill entry.
        Dim oSupportingObjects As New Dictionary(Of ComponentLocations, AAdvacnedDrawingParametric)

        For Each oTestComponent As IComponent In Me.Components
            Dim oNewRecparm As AAdvacnedDrawingParametric = Nothing
            ' Components whose location matches none of the cases below keep this default offset
            ' of 4.
            Dim dOffset As Double = 4
            Select Case oTestComponent.ComponentLocation
                ' This first pass copies the face dimension of the existing head, sill or side
                ' member into the shared AutoGenerateOffsets. A member not set yet keeps the stored
                ' offset. These offsets are also the ones later written to XML.
                Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                    If HeadRail IsNot Nothing Then AutoGenerateOffsets.TopOffset = HeadRail.FaceDimension
                Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                    If SillRail IsNot Nothing Then AutoGenerateOffsets.BottomOffset = SillRail.FaceDimension
                Case ComponentLocations.LeftSide
                    If LeftStile IsNot Nothing Then AutoGenerateOffsets.LeftSideOffset = LeftStile.FaceDimension
                Case ComponentLocations.RightSide
                    If RightStile IsNot Nothing Then AutoGenerateOffsets.RightSideOffset = RightStile.FaceDimension
            End Select

            ' Chooses the strip depth from the offsets that the pass above may just have refreshed
            ' from the existing members.
            Select Case oTestComponent.ComponentLocation
                Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                    dOffset = AutoGenerateOffsets.TopOffset
                Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                    dOffset = AutoGenerateOffsets.BottomOffset
                Case ComponentLocations.LeftSide
                    dOffset = AutoGenerateOffsets.LeftSideOffset
                Case ComponentLocations.RightSide
                    dOffset = AutoGenerateOffsets.RightSideOffset
            End Select

            Select Case oTestComponent.ComponentType
                Case ComponentTypes.Line
                    Dim oLine As LineComponent = oTestComponent
                    ' A tolerance of 0.001 decides the member type. The list chosen further down
                    ' uses the same tolerance for stiles and exact coordinate equality for rails.
                    If Math.Abs(oTestComponent.StartPoint.X - oTestComponent.EndPoint.X) < 0.001 Then
                        'vertical line generate a stile
                        oNewRecparm = New StileAndRailStile
                    ElseIf Math.Abs(oTestComponent.StartPoint.Y - oTestComponent.EndPoint.Y) < 0.001 Then
                        'horizontal line generate a rail
                        oNewRecparm = New StileAndRailRail
                    Else
                        'angled line a rail (for now)
                        oNewRecparm = New StileAndRailRail
                    End If
                    ' The strip has the edge as one side and a parallel copy, dOffset away, as the
                    ' opposite side. The copy is shifted along the edge direction turned a quarter
                    ' turn (π/2 subtracted), so which side the strip lies on follows the edge's
                    ' direction.
                    Dim oVector As VectorComponent = oLine.GetVector
                    Dim oChildVector As New VectorComponent
                    oChildVector.GenerateFromMagnitudeAndDirection(dOffset, oVector.Direction - 1.5707963267948966)
                    ' The four lines form a closed loop: start to end, end to offset end, offset
                    ' end to offset start, offset start back to start. Each line begins at the end
                    ' point of the previous one.
                    oNewRecparm.Components.Add(New LineComponent(oLine.StartPoint, oLine.EndPoint))
                    oNewRecparm.Components.Add(New LineComponent(oNewRecparm.Components(oNewRecparm.Components.Count - 1).EndPoint, oChildVector.GetDestinationPoint(oLine.EndPoint)))
                    oNewRecparm.Components.Add(New LineComponent(oNewRecparm.Components(oNewRecparm.Components.Count - 1).EndPoint, oChildVector.GetDestinationPoint(oLine.StartPoint)))
                    oNewRecparm.Components.Add(New LineComponent(oNewRecparm.Components(oNewRecparm.Components.Count - 1).EndPoint, oLine.StartPoint))
                    ' Position and size are derived from the new loop, so the member's StartX,
                    ' StartY, Width and Height follow the edge rather than any template.
                    oNewRecparm.RecalcuatePropertiesFromComponents()
                    ' Vertical strips go to the stiles. Exactly horizontal strips go to the
                    ' horizontal rails. Anything else, including horizontal within 0.001 but not
                    ' exactly, goes to oTestRails.
                    If Math.Abs(oTestComponent.StartPoint.X - oTestComponent.EndPoint.X) < 0.001 Then
                        oGeneratedVerticalStiles.Add(oNewRecparm)
                    ElseIf oTestComponent.StartPoint.Y = oTestComponent.EndPoint.Y Then
                        oGeneratedHorizontalRails.Add(oNewRecparm)
                    Else
                        oTestRails.Add(oNewRecparm)
                    End If
                ' For arcs, the member type depends only on location: head and sill arcs make
                ' rails, while any other location makes a stile.
                Case ComponentTypes.Radius
                    Dim oRadius As RadiusComponent = oTestComponent
                    Dim blnSweeping As Boolean = False
                    Select Case oRadius.ComponentLocation
                        Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                            oNewRecparm = New StileAndRailRail
                            ' A positive sweep angle makes the second arc the outer one (radius
                            ' plus dOffset); otherwise it is the inner one (radius minus dOffset).
                            If oRadius.SweepAngle > 0 Then blnSweeping = True
                        Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                            oNewRecparm = New StileAndRailRail
                            If oRadius.SweepAngle > 0 Then blnSweeping = True
                        Case Else
                            oNewRecparm = New StileAndRailStile
                    End Select
                    ' The four pieces of the band: two concentric arcs and two connecting lines.
                    ' The side lines are only used as cutters for the head case.
                    Dim oHeadRadius As New RadiusComponent
                    Dim oSillRadius As New RadiusComponent
                    Dim oLeftSideLine As New LineComponent
                    Dim oRightSideLine As New LineComponent
                    Select Case oRadius.ComponentLocation
                        Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                            ' The head arc keeps the source radius, center and angles, but its
                            ' location is normalized to Head.
                            oHeadRadius = New RadiusComponent(oRadius.Radius, oRadius.CenterPoint, oRadius.StartAngle, oRadius.EndAngle, ComponentLocations.Head)
                            oLeftSideLine.ComponentLocation = ComponentLocations.LeftSide
                            ' Vertical cutting lines through each end of the head arc, reaching
                            ' 100 above and below it, used to find where the second arc must stop.
                            oLeftSideLine.StartPoint = New PointD(oHeadRadius.StartPoint.X, oHeadRadius.StartPoint.Y + 100)
                            oLeftSideLine.EndPoint = New PointD(oHeadRadius.StartPoint.X, oHeadRadius.StartPoint.Y - 100)
                            oRightSideLine.ComponentLocation = ComponentLocations.RightSide
                            oRightSideLine.StartPoint = New PointD(oHeadRadius.EndPoint.X, oHeadRadius.EndPoint.Y + 100)
                            oRightSideLine.EndPoint = New PointD(oHeadRadius.EndPoint.X, oHeadRadius.EndPoint.Y - 100)
                            If blnSweeping Then
                                ' Outer band: the second arc starts as the lower half (π to 2π) at
                                ' radius plus dOffset, and its angles are then moved to where it
                                ' crosses the side lines.
                                oSillRadius = New RadiusComponent(oRadius.Radius + dOffset, oRadius.CenterPoint, Math.PI, 2 * Math.PI, ComponentLocations.Sill)
                                ' If a side line crosses the arc more than once, the last point in
                                ' the returned sequence sets the angle. If there is no crossing,
                                ' the half-circle angle stays.
                                For Each oIntersectionPoint In oSillRadius.GetIntersectionPoints(oRightSideLine)
                                    Dim oVector As New VectorComponent
                                    oVector.GenerateFromStartPointEndPoint(oHeadRadius.CenterPoint, oIntersectionPoint)
                                    oSillRadius.StartAngle = oVector.Direction
                                Next
                                For Each oIntersectionPoint In oSillRadius.GetIntersectionPoints(oLeftSideLine)
                                    Dim oVector As New VectorComponent
                                    oVector.GenerateFromStartPointEndPoint(oHeadRadius.CenterPoint, oIntersectionPoint)
                                    oSillRadius.EndAngle = oVector.Direction
                                Next
                            Else
                                ' Inner band. For example, a head arc of radius 20 with dOffset 2
                                ' gives a second arc of radius 18, which starts as the upper half
                                ' (0 to π) before being cut by the side lines.
                                oSillRadius = New RadiusComponent(oRadius.Radius - dOffset, oRadius.CenterPoint, 0, Math.PI, ComponentLocations.Sill)
                                For Each oIntersectionPoint In oSillRadius.GetIntersectionPoints(oRightSideLine)
                                    Dim oVector As New VectorComponent
                                    oVector.GenerateFromStartPointEndPoint(oHeadRadius.CenterPoint, oIntersectionPoint)
                                    oSillRadius.StartAngle = oVector.Direction
                                Next
                                For Each oIntersectionPoint In oSillRadius.GetIntersectionPoints(oLeftSideLine)
                                    Dim oVector As New VectorComponent
                                    oVector.GenerateFromStartPointEndPoint(oHeadRadius.CenterPoint, oIntersectionPoint)
                                    oSillRadius.EndAngle = oVector.Direction
                                Next
                            End If
                        Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                            ' For a sill arc the second arc reuses the source angles with start
                            ' and end swapped, so the band closes as a loop. No side-line trimming
                            ' is done here.
                            oSillRadius = New RadiusComponent(oRadius.Radius, oRadius.CenterPoint, oRadius.StartAngle, oRadius.EndAngle, ComponentLocations.Sill)
                            If blnSweeping Then
                                oHeadRadius = New RadiusComponent(oRadius.Radius + dOffset, oRadius.CenterPoint, oRadius.EndAngle, oRadius.StartAngle, ComponentLocations.Head)
                            Else
                                oHeadRadius = New RadiusComponent(oRadius.Radius - dOffset, oRadius.CenterPoint, oRadius.EndAngle, oRadius.StartAngle, ComponentLocations.Head)
                            End If
                    End Select
                    ' Piece order forms the loop: left line from the sill arc's end to the head
                    ' arc's start, head arc, right line from the head arc's end to the sill arc's
                    ' start, then the sill arc.
                    oNewRecparm.Components.Add(New LineComponent(oSillRadius.EndPoint, oHeadRadius.StartPoint, ComponentLocations.LeftSide))
                    oNewRecparm.Components.Add(oHeadRadius)
                    oNewRecparm.Components.Add(New LineComponent(oHeadRadius.EndPoint, oSillRadius.StartPoint, ComponentLocations.RightSide))
                    oNewRecparm.Components.Add(oSillRadius)
                    oNewRecparm.RecalcuatePropertiesFromComponents()
                    ' The face dimension is set after the properties are recomputed, so it stays
                    ' equal to the offset instead of a value derived from the band.
                    oNewRecparm.FaceDimension = dOffset
                    ' Radius-built rails go into the horizontal rail list, so they are never used
                    ' to carve others. The StileAndRailStile made for a side arc goes with the stiles.
                    If TypeOf oNewRecparm Is StileAndRailStile Then
                        oGeneratedVerticalStiles.Add(oNewRecparm)
                    Else
                        oGeneratedHorizontalRails.Add(oNewRecparm)
                    End If
            End Select
            ' Only the first member created for each normalized location is kept as the slab's
            ' supporting member. Later components at the same location still appear in the
            ' generated arrays.
            If Not (IsNothing(oNewRecparm)) Then
                Select Case oTestComponent.ComponentLocation
                    Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                        If Not (oSupportingObjects.ContainsKey(ComponentLocations.Head)) Then
                            oSupportingObjects.Add(ComponentLocations.Head, oNewRecparm)
                        End If
                    Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                        If Not (oSupportingObjects.ContainsKey(ComponentLocations.Sill)) Then
                            oSupportingObjects.Add(ComponentLocations.Sill, oNewRecparm)
                        End If
                    Case ComponentLocations.LeftSide
                        If Not (oSupportingObjects.ContainsKey(ComponentLocations.LeftSide)) Then
                            oSupportingObjects.Add(ComponentLocations.LeftSide, oNewRecparm)
                        End If
                    Case ComponentLocations.RightSide
                        If Not (oSupportingObjects.ContainsKey(ComponentLocations.RightSide)) Then
                            oSupportingObjects.Add(ComponentLocations.RightSide, oNewRecparm)
                        End If
                End Select
            End If
        Next

        'carve stiles with rails and stiles
        For Each oStiletoCarve As StileAndRailStile In oGeneratedVerticalStiles
            ' Each stile is stretched 100 past both ends and intersected with the slab, so its
            ' ends are trimmed to the outline before it is used as a cutter.
            Dim oTempChildrecparm As AAdvacnedDrawingParametric = Nothing
            oStiletoCarve.StartY = oStiletoCarve.StartY - 100
            oStiletoCarve.Height += 200
            oStiletoCarve.Recalculate()
            oTempChildrecparm = oStiletoCarve.GetIntersectionObject(Me)
            If Not (IsNothing(oTempChildrecparm)) Then
                oStiletoCarve.CopyFromExisting(oTempChildrecparm)
            End If
            ' Every rail is carved by every stile in turn. Each result replaces the rail's
            ' geometry in place, so the cuts add up across stiles.
            For Each oRail As StileAndRailRail In oGeneratedHorizontalRails
                Dim oCarvedSub As AAdvacnedDrawingParametric = oRail.GetCarvedObject(oStiletoCarve)
                If Not IsNothing(oCarvedSub) Then
                    oRail.CopyFromExisting(oCarvedSub)
                End If
            Next
            For Each oRail As StileAndRailRail In oTestRails
                Dim oCarvedSub As AAdvacnedDrawingParametric = oRail.GetCarvedObject(oStiletoCarve)
                If Not IsNothing(oCarvedSub) Then
                    oRail.CopyFromExisting(oCarvedSub)
                End If
            Next
        Next

        'Add all the valid rails into a generated array
        Dim oGeneratedList As New List(Of StileAndRailRail)
        ' Horizontal rails come first in GeneratedRails, followed by the other rails, in creation
        ' order within each group.
        oGeneratedList.AddRange(oGeneratedHorizontalRails)
        oGeneratedList.AddRange(oTestRails)
        GeneratedRails = oGeneratedList.ToArray
        GeneratedStiles = oGeneratedVerticalStiles.ToArray


        'Set the supporting components to the slab
        If oSupportingObjects.ContainsKey(ComponentLocations.Head) Then
            ' The supporting member's face dimension is forced to the matching offset before use.
            oSupportingObjects(ComponentLocations.Head).FaceDimension = AutoGenerateOffsets.TopOffset
            ' With no existing member, the generated object itself is assigned, so the same object
            ' is also in the generated arrays. With an existing member, only its geometry is
            ' copied in.
            If IsNothing(HeadRail) Then
                HeadRail = oSupportingObjects(ComponentLocations.Head)
            Else
                HeadRail.CopyFromExisting(oSupportingObjects(ComponentLocations.Head))
            End If
        End If
        If oSupportingObjects.ContainsKey(ComponentLocations.Sill) Then
            oSupportingObjects(ComponentLocations.Sill).FaceDimension = AutoGenerateOffsets.BottomOffset
            If IsNothing(SillRail) Then
                SillRail = oSupportingObjects(ComponentLocations.Sill)
            Else
                SillRail.CopyFromExisting(oSupportingObjects(ComponentLocations.Sill))
            End If
        End If
        If oSupportingObjects.ContainsKey(ComponentLocations.LeftSide) Then
            oSupportingObjects(ComponentLocations.LeftSide).FaceDimension = AutoGenerateOffsets.LeftSideOffset
            If IsNothing(LeftStile) Then
                LeftStile = oSupportingObjects(ComponentLocations.LeftSide)
            Else
                LeftStile.CopyFromExisting(oSupportingObjects(ComponentLocations.LeftSide))
            End If
        End If
        If oSupportingObjects.ContainsKey(ComponentLocations.RightSide) Then
            oSupportingObjects(ComponentLocations.RightSide).FaceDimension = AutoGenerateOffsets.RightSideOffset
            If IsNothing(RightStile) Then
                RightStile = oSupportingObjects(ComponentLocations.RightSide)
            Else
                RightStile.CopyFromExisting(oSupportingObjects(ComponentLocations.RightSide))
            End If
        End If

        'Generate OpeningConfiguration Object from filling by the OffsetSettings
        If IsNothing(OpeningConfiguration) Then
            ' Unlike the standard path, the panel shape comes from GenerateOffsetShape with the
            ' current offsets, not from filling between the members' components.
            OpeningConfiguration = New SnRConfigurationPanelParametric
            OpeningConfiguration.SimpleCopyFromExisting(GenerateOffsetShape(AutoGenerateOffsets))
            OpeningConfiguration.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            OpeningConfiguration.ParentParametric = Me
            OpeningConfiguration.ParentSlab = Me
        Else
            OpeningConfiguration.SimpleCopyFromExisting(GenerateOffsetShape(AutoGenerateOffsets))
            OpeningConfiguration.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If
    End Sub

    Public Function GetParentDoorSystem() As StileAndRailDoorSystem
        ' Delegates to the parent door; a slab with no parent door returns Nothing.
        If Not IsNothing(Me.ParentDoor) Then
            Return Me.ParentDoor.GetParentDoorSystem
        End If
        Return Nothing
    End Function
#End Region

#Region "Typing"
    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            ' Identifies this object to code that switches on parametric type, such as the
            ' FromChild handling in Recalculate.
            Return AdvancedDrawingParametricTypes.SnRSlab
        End Get
    End Property

#End Region

#Region "Required Interface Implements"
    Public Overrides ReadOnly Property SubUnitType() As SubUnitTypes
        Get
            ' Slab sub-unit type reported through the required interface.
            Return SubUnitTypes.SRSlab
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the outline first, then the members, and only then notifies parents and listeners,
    ''' because both recalculation paths read the slab's Components and its StartX, StartY, Width
    ''' and Height.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        ' When a Shape is set, components are generated from it on a temporary
        ' GeneralShapeParametric copy of this slab, so a failed generation leaves this slab's
        ' components untouched.
        If Me.Shape <> ExtendedShapes.NotSpecified Then
            'Use GeneralShapeParametric To Set Components from Shape
            Dim oTempGSP As New GeneralShapeParametric
            oTempGSP.CopyFromExisting(Me)
            ' If generation fails, the old components stay and the properties are not recomputed.
            If oTempGSP.GenerateComponentsFromShape Then
                Me.Components.Clear()
                Me.Components.AddRange(oTempGSP.Components)
                Me.RecalcuatePropertiesFromComponents()
            End If
        Else
            Me.RecalcuatePropertiesFromComponents()
        End If

        If Not Me.AutoGenerateFromShape Then
            'StandardRecalculate
            StandardRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        Else
            'AutoRecalculate
            AutoRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If

        ' LastRecalculationSource is read here, so a FromChild call must pass a non-null source.
        ' Only rail and stile sources trigger a door-system recalculation.
        If RecalculationDirection = RecalculationDirections.FromChild Then
            'if the recalculation request is coming from a child and the ParentDoor, force the recalc on the stile and rail door below
            'add only what is required
            Select Case LastRecalculationSource.Type
                Case AdvancedDrawingParametricTypes.SnRRail, AdvancedDrawingParametricTypes.SnRStile
                    ' Both the parent door and its door system must exist; otherwise the change
                    ' stays at slab level.
                    If Not IsNothing(ParentDoor) AndAlso Not IsNothing(ParentDoor.ParentDoorSystem) Then ParentDoor.ParentDoorSystem.Recalculate()
            End Select
        End If
        'Raise Recalculated Event To Update Anyone Listening
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    ''' <summary>
    ''' Returns the base layers followed, when DrawChildrenParametrics is set, by each non-null
    ''' member that is ValidForDrawing. The order is left stile, right stile, head, sill, panel,
    ''' generated rails, then generated stiles.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oReturnList As New ArrayList
        ' The same layer list is passed by reference to every member, so each can add to it.
        oReturnList.AddRange(MyBase.DrawMeLayers(oALLayers))

        'Specific to this Object
        If Me.DrawChildrenParametrics Then

            'Draw Manual Components
            If Not IsNothing(Me.LeftStile) AndAlso Me.LeftStile.ValidForDrawing Then
                oReturnList.AddRange(Me.LeftStile.DrawMeLayers(oALLayers))
            End If
            If Not IsNothing(Me.RightStile) AndAlso Me.RightStile.ValidForDrawing Then
                oReturnList.AddRange(Me.RightStile.DrawMeLayers(oALLayers))
            End If

            If Not IsNothing(Me.HeadRail) AndAlso Me.HeadRail.ValidForDrawing Then
                oReturnList.AddRange(Me.HeadRail.DrawMeLayers(oALLayers))
            End If
            If Not IsNothing(Me.SillRail) AndAlso Me.SillRail.ValidForDrawing Then
                oReturnList.AddRange(Me.SillRail.DrawMeLayers(oALLayers))
            End If

            If Not IsNothing(Me.OpeningConfiguration) AndAlso Me.OpeningConfiguration.ValidForDrawing Then
                oReturnList.AddRange(Me.OpeningConfiguration.DrawMeLayers(oALLayers))
            End If

            'Draw Generated Components
            If Not IsNothing(Me.GeneratedRails) AndAlso Me.GeneratedRails.Length > 0 Then
                ' A generated member that is not valid for drawing is skipped alone; the rest are
                ' still drawn.
                For Each oGeneratedRail As StileAndRailRail In Me.GeneratedRails
                    If oGeneratedRail.ValidForDrawing Then
                        oReturnList.AddRange(oGeneratedRail.DrawMeLayers(oALLayers))
                    End If
                Next
            End If
            If Not IsNothing(Me.GeneratedStiles) AndAlso Me.GeneratedStiles.Length > 0 Then
                For Each oGeneratedStile As StileAndRailStile In Me.GeneratedStiles
                    If oGeneratedStile.ValidForDrawing Then
                        oReturnList.AddRange(oGeneratedStile.DrawMeLayers(oALLayers))
                    End If
                Next
            End If
        End If

        Return oReturnList

    End Function

    ''' <summary>
    ''' Draws a breakout on a translated clone, so this slab's position is never changed. XLocation
    ''' and YLocation are ByRef and are moved for the caller.
    ''' </summary>
    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
        'This Will Push The Target Point To the BOTTOM LEFT of the DRAFT BOUNDARY
        Dim oReturnList As New ArrayList

        Dim oTempRecParm As New StileAndRailSlab
        oTempRecParm.CopyFromExisting(Me)
        ' Moves the clone so that its start point lands on (XLocation, YLocation).
        oTempRecParm.Translate(New PointD(oTempRecParm.StartX, oTempRecParm.StartY), New PointD(XLocation, YLocation))
        oReturnList.AddRange(oTempRecParm.DrawMeLayers(Nothing))
        ' Members are laid out in a column one slab width plus 5 to the right. For example, a slab
        ' Width of 36 at X 0 puts the column at X 41.
        XLocation = XLocation + (oTempRecParm.Width + 5)

        If Not IsNothing(oTempRecParm.HeadRail) Then
            ' Each member is stepped down by its own height plus 5 before it is drawn. For
            ' example, Y 0 and head Height 4 draw the head at Y -9. The member's breakout can move
            ' the location further, since it is also ByRef.
            YLocation = YLocation - (oTempRecParm.HeadRail.Height + 5)
            oReturnList.AddRange(oTempRecParm.HeadRail.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        If Not IsNothing(oTempRecParm.SillRail) Then
            YLocation = YLocation - (oTempRecParm.SillRail.Height + 5)
            oReturnList.AddRange(oTempRecParm.SillRail.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        If Not IsNothing(oTempRecParm.LeftStile) Then
            YLocation = YLocation - (oTempRecParm.LeftStile.Height + 5)
            oReturnList.AddRange(oTempRecParm.LeftStile.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        If Not IsNothing(oTempRecParm.RightStile) Then
            YLocation = YLocation - (oTempRecParm.RightStile.Height + 5)
            oReturnList.AddRange(oTempRecParm.RightStile.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        If Not IsNothing(oTempRecParm.GeneratedRails) Then
            For Each oTemp As StileAndRailRail In oTempRecParm.GeneratedRails
                YLocation = YLocation - (oTemp.Height + 5)
                oReturnList.AddRange(oTemp.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
            Next
        End If

        If Not IsNothing(oTempRecParm.GeneratedStiles) Then
            For Each oTemp As StileAndRailStile In oTempRecParm.GeneratedStiles
                YLocation = YLocation - (oTemp.Height + 5)
                oReturnList.AddRange(oTemp.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
            Next
        End If

        If Not IsNothing(oTempRecParm.OpeningConfiguration) Then
            YLocation = YLocation - (oTempRecParm.OpeningConfiguration.Height + 5)
            oReturnList.AddRange(oTempRecParm.OpeningConfiguration.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        ' X goes back to its starting value as long as the member breakouts leave X as they
        ' received it. Y stays below the last member, so the caller's next item goes underneath.
        XLocation = XLocation - (oTempRecParm.Width + 5)

        If DrawReporting Then
            ' Dimension reports come from the translated clone, so they match the drawn position.
            oReturnList.AddRange(oTempRecParm.DrawDimensionReports(ReportingSettings))
        End If

        Return oReturnList
    End Function

#End Region

#Region "Copy and Load Methods"
    ''' <summary>
    ''' Copies the base state and then gives this slab its own clones of every member and generated
    ''' array; a Nothing source member becomes Nothing here. ParentDoor and AutoGenerateOffsets are
    ''' left as they already are on this slab.
    ''' </summary>
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As StileAndRailSlab)
        ' The cast makes overload resolution pick the base-typed overload; passing SourceObject
        ' uncast would call this method again and recurse without end.
        CopyFromExisting(CType(SourceObject, AAdvacnedDrawingParametric))

        If Not IsNothing(SourceObject.oHeadRail) Then
            ' Fields are assigned directly, so no property-changed notifications are raised during
            ' a copy.
            Me.oHeadRail = SourceObject.oHeadRail.Clone
        Else
            Me.oHeadRail = Nothing
        End If
        If Not (IsNothing(SourceObject.oSillRail)) Then
            Me.oSillRail = SourceObject.oSillRail.Clone
        Else
            Me.oSillRail = Nothing
        End If
        If Not (IsNothing(SourceObject.oLeftStile)) Then
            Me.oLeftStile = SourceObject.oLeftStile.Clone
        Else
            Me.oLeftStile = Nothing
        End If
        If Not (IsNothing(SourceObject.oRightStile)) Then
            Me.oRightStile = SourceObject.oRightStile.Clone
        Else
            Me.oRightStile = Nothing
        End If
        If Not (IsNothing(SourceObject.oOpeningConfiguration)) Then
            Me.oOpeningConfiguration = SourceObject.oOpeningConfiguration.Clone
        Else
            Me.oOpeningConfiguration = Nothing
        End If

        ' The choice of recalculation path travels with the copy.
        Me.bAutoGenerateFromShape = SourceObject.bAutoGenerateFromShape

        ' Each generated member is cloned one by one into a new array, so the source and the copy
        ' share no rail or stile objects.
        If Not (IsNothing(SourceObject.oGeneratedRails)) Then
            Dim oRails As New List(Of StileAndRailRail)
            For Each oRail As StileAndRailRail In SourceObject.oGeneratedRails
                oRails.Add(oRail.Clone)
            Next
            Me.oGeneratedRails = oRails.ToArray
        Else
            Me.oGeneratedRails = Nothing
        End If
        If Not (IsNothing(SourceObject.oGeneratedStiles)) Then
            Dim oStiles As New List(Of StileAndRailStile)
            For Each oStile As StileAndRailStile In SourceObject.oGeneratedStiles
                oStiles.Add(oStile.Clone)
            Next
            Me.oGeneratedStiles = oStiles.ToArray
        Else
            Me.oGeneratedStiles = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shadows the base Clone so callers get a StileAndRailSlab carrying all members, built through
    ''' CopyFromExisting.
    ''' </summary>
    Public Shadows Function Clone() As StileAndRailSlab
        Dim oNewSlab As New StileAndRailSlab
        oNewSlab.CopyFromExisting(Me)
        Return oNewSlab
    End Function

    ''' <summary>
    ''' Writes the base data, then each present member as its own serialized XML inside a named
    ''' element. The generated arrays are always written, even when empty. The two settings are
    ''' written only when they differ from a new slab's defaults.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        ' A freshly constructed slab supplies the default values used to skip unchanged settings.
        Dim oDefPK As New StileAndRailSlab

        If Not IsNothing(Me.oHeadRail) Then
            Writer.WriteStartElement("HeadRail")
            ' WriteRaw inserts the member's serialization text as-is inside the wrapper element;
            ' LoadCustomSerialization reads it back as that element's first child.
            Writer.WriteRaw(DirectCast(Me.oHeadRail, AAdvacnedDrawingParametric).GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        If Not IsNothing(Me.oSillRail) Then
            Writer.WriteStartElement("SillRail")
            Writer.WriteRaw(DirectCast(Me.oSillRail, AAdvacnedDrawingParametric).GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        If Not IsNothing(Me.oLeftStile) Then
            Writer.WriteStartElement("LeftStile")
            Writer.WriteRaw(DirectCast(Me.oLeftStile, AAdvacnedDrawingParametric).GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
        If Not IsNothing(Me.oRightStile) Then
            Writer.WriteStartElement("RightStile")
            Writer.WriteRaw(DirectCast(Me.oRightStile, AAdvacnedDrawingParametric).GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        If Not IsNothing(Me.oOpeningConfiguration) Then
            Writer.WriteStartElement("OpeningConfiguration")
            Writer.WriteRaw(DirectCast(Me.oOpeningConfiguration, AAdvacnedDrawingParametric).GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        ' The Boolean is written in its string form ("True" or "False"), which Boolean.Parse
        ' accepts on load.
        If (Me.bAutoGenerateFromShape <> oDefPK.bAutoGenerateFromShape) Then
            Writer.WriteStartElement("AutoGenerateFromShape")
            Writer.WriteAttributeString("Value", Me.bAutoGenerateFromShape)
            Writer.WriteEndElement()
        End If

        ' Each generated rail becomes one child node, which is how the loader tells the rails
        ' apart.
        Writer.WriteStartElement("GeneratedRails")
        If Not IsNothing(Me.oGeneratedRails) Then
            For Each rrgen As StileAndRailRail In Me.oGeneratedRails
                Writer.WriteRaw(DirectCast(rrgen, AAdvacnedDrawingParametric).GetSerialization(ForStandard, ForHashCode))
            Next
        End If
        Writer.WriteEndElement()

        Writer.WriteStartElement("GeneratedStiles")
        If Not IsNothing(Me.oGeneratedStiles) Then
            For Each rstgen As StileAndRailStile In Me.oGeneratedStiles
                Writer.WriteRaw(DirectCast(rstgen, AAdvacnedDrawingParametric).GetSerialization(ForStandard, ForHashCode))
            Next
        End If
        Writer.WriteEndElement()

        ' Written through ToString and read back through OffsetSettings.Parse.
        If Me.oAutoGenerateOffsets <> oDefPK.oAutoGenerateOffsets Then
            Writer.WriteStartElement("AutoGenerateOffsets")
            Writer.WriteAttributeString("Value", Me.oAutoGenerateOffsets.ToString)
            Writer.WriteEndElement()
        End If
    End Sub

    ''' <summary>
    ''' Handles one child node per call by its element name. Any name not listed here goes to the
    ''' base loader, and messages from the base and from generated members are joined into the
    ''' returned text.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sReturnMessage As String = ""

        Select Case SourceNode.Name
            Case "HeadRail"
                ' An existing member is reused and loaded in place; a new one is created only when
                ' the field is empty. ParentSlab is set before loading.
                If IsNothing(Me.oHeadRail) Then Me.oHeadRail = New StileAndRailRail
                oHeadRail.ParentSlab = Me
                ' Only the first child is passed, matching the single serialization that
                ' AppendCustomSerialization writes inside the element.
                DirectCast(Me.oHeadRail, AAdvacnedDrawingParametric).LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case "SillRail"
                If IsNothing(Me.oSillRail) Then Me.oSillRail = New StileAndRailRail
                oSillRail.ParentSlab = Me
                DirectCast(Me.oSillRail, AAdvacnedDrawingParametric).LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case "LeftStile"
                If IsNothing(Me.oLeftStile) Then Me.oLeftStile = New StileAndRailStile
                oLeftStile.ParentSlab = Me
                DirectCast(Me.oLeftStile, AAdvacnedDrawingParametric).LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case "RightStile"
                If IsNothing(Me.oRightStile) Then Me.oRightStile = New StileAndRailStile
                oRightStile.ParentSlab = Me
                DirectCast(Me.oRightStile, AAdvacnedDrawingParametric).LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case "OpeningConfiguration"
                If IsNothing(Me.oOpeningConfiguration) Then Me.oOpeningConfiguration = New SnRConfigurationPanelParametric
                oOpeningConfiguration.ParentParametric = Me
                oOpeningConfiguration.ParentSlab = Me
                DirectCast(Me.oOpeningConfiguration, AAdvacnedDrawingParametric).LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)

            Case "AutoGenerateFromShape"
                ' An empty FoundStandardValue leaves the current setting unchanged.
                If FoundStandardValue.Length > 0 Then Me.bAutoGenerateFromShape = Boolean.Parse(FoundStandardValue)

            Case "GeneratedRails"
                ' Every child node is loaded as a new rail linked to this slab.
                Dim oNewRails As New List(Of StileAndRailRail)
                For Each oChildNode As XmlNode In SourceNode.ChildNodes
                    Dim oRail As New StileAndRailRail
                    oRail.ParentSlab = Me
                    sReturnMessage &= DirectCast(oRail, AAdvacnedDrawingParametric).LoadSerialization(oChildNode, CheckPKUpdate)
                    oNewRails.Add(oRail)
                Next
                ' An element with no children leaves GeneratedRails as it was, whether Nothing or
                ' a previous array, instead of replacing it with an empty one.
                If oNewRails.Count > 0 Then Me.oGeneratedRails = oNewRails.ToArray

            Case "GeneratedStiles"
                Dim oNewStiles As New List(Of StileAndRailStile)
                For Each oChildNode As XmlNode In SourceNode.ChildNodes
                    Dim oStile As New StileAndRailStile
                    oStile.ParentSlab = Me
                    sReturnMessage &= DirectCast(oStile, AAdvacnedDrawingParametric).LoadSerialization(oChildNode, CheckPKUpdate)
                    oNewStiles.Add(oStile)
                Next
                If oNewStiles.Count > 0 Then Me.oGeneratedStiles = oNewStiles.ToArray

            Case "AutoGenerateOffsets"
                ' An empty value keeps the current offsets.
                If FoundStandardValue.Length > 0 Then Me.oAutoGenerateOffsets = OffsetSettings.Parse(FoundStandardValue)

            Case Else
                ' Names not handled here, including the base class's own elements, fall through to
                ' the base loader.
                sReturnMessage &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return sReturnMessage
    End Function


    ''' <summary>
    ''' Returns a flat array: the base children first, then head, sill, left stile, right stile,
    ''' panel, the generated rails and the generated stiles. Members that are Nothing are skipped.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As WeltaRia.PKLibrary.AAdvacnedDrawingParametric()
        Dim oReturnList As New List(Of AAdvacnedDrawingParametric)
        oReturnList.AddRange(MyBase.GetChildADPs(SearchRecursively))

        'public members
        If Not IsNothing(oHeadRail) Then
            oReturnList.Add(oHeadRail)
            ' When searching recursively, each member's own descendants are listed right after the
            ' member itself.
            If SearchRecursively Then oReturnList.AddRange(oHeadRail.GetChildADPs(SearchRecursively))
        End If
        If Not IsNothing(oSillRail) Then
            oReturnList.Add(oSillRail)
            If SearchRecursively Then oReturnList.AddRange(oSillRail.GetChildADPs(SearchRecursively))
        End If
        If Not IsNothing(oLeftStile) Then
            oReturnList.Add(oLeftStile)
            If SearchRecursively Then oReturnList.AddRange(oLeftStile.GetChildADPs(SearchRecursively))
        End If
        If Not IsNothing(oRightStile) Then
            oReturnList.Add(oRightStile)
            If SearchRecursively Then oReturnList.AddRange(oRightStile.GetChildADPs(SearchRecursively))
        End If
        If Not IsNothing(oOpeningConfiguration) Then
            oReturnList.Add(oOpeningConfiguration)
            If SearchRecursively Then oReturnList.AddRange(oOpeningConfiguration.GetChildADPs(SearchRecursively))
        End If

        ' Generated members are listed after the fixed ones. A generated object that
        ' AutoRecalculate also assigned as a fixed member appears twice.
        If Not IsNothing(oGeneratedRails) Then
            For Each oRailMember As StileAndRailRail In oGeneratedRails
                oReturnList.Add(oRailMember)
                If SearchRecursively Then oReturnList.AddRange(oRailMember.GetChildADPs(SearchRecursively))
            Next
        End If
        If Not IsNothing(oGeneratedStiles) Then
            For Each oStileMember As StileAndRailStile In oGeneratedStiles
                oReturnList.Add(oStileMember)
                If SearchRecursively Then oReturnList.AddRange(oStileMember.GetChildADPs(SearchRecursively))
            Next
        End If


        ' A new array each call; changing it does not change the slab.
        Return oReturnList.ToArray

    End Function

#End Region

#Region "MultiStep and Related Functoins"
    ''' <summary>
    ''' Pairs a source vertex with its mitering point.
    ''' </summary>
    Public Structure AvailableVertexMiteringPoints
        Public SourceVertex As PointD
        Public MiteringPoint As PointD
    End Structure
#End Region

End Class
