' Builds and maintains one stile-and-rail door slab, a container parametric that owns a head rail,
' a sill rail, left and right stiles, an opening configuration and, on the auto-generate path,
' arrays of generated rails and stiles. Recalculate lets the base class update the slab first,
' then runs either StandardRecalculate, which picks a shape routine from the slab's shape or from
' the parent door's shape and the slab's position in it, or AutoRecalculate, which offsets each
' outline component into a member. Each shape routine places the stiles first, then the head rail,
' then the sill from the stiles' inner edges, and last the opening from the space the members
' leave, so that order must be kept. Children are created when missing and, on the standard paths,
' announced through OnSubParametricAdded when new. The same set of children is walked by disposal,
' cloning, XML round-tripping, layer drawing and child enumeration.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports System.Xml
Imports System.Collections.Generic
Imports WeltaRia.PKLibrary.SharedLibrary.MathHelpers
Imports WeltaRiaAppConfig
Imports WeltaRia.PKLibrary.SharedLibrary
Imports WeltaRia.PKLibrary.SharedLibrary.DrawingHelpers
''' <summary>
''' A slab of a door.
''' </summary>
Public Class StileAndRailSlab
    Inherits ContainerParametric
#Region " Private Member Variables "

    ''' <summary>
    ''' Rails making up the frame.
    ''' </summary>
    Private oHeadRail As StileAndRailRail = Nothing
    ''' <summary>
    ''' Rails making up the frame.
    ''' </summary>
    Private oSillRail As StileAndRailRail = Nothing
    ''' <summary>
    ''' Stiles making up the frame.
    ''' </summary>
    Private oLeftStile As StileAndRailStile = Nothing
    ''' <summary>
    ''' Stiles making up the frame.
    ''' </summary>
    Private oRightStile As StileAndRailStile = Nothing
    ''' <summary>
    ''' Opening configuration.
    ''' </summary>
    Private oOpeningConfiguration As SnRConfigurationPanelParametric = Nothing
    ''' <summary>
    ''' Indicator for autogenerating the ADPs based on whether the parent door is arched or not.
    ''' </summary>
    Private bAutoGenerateFromShape As Boolean = False
    ''' <summary>
    ''' Rails that were generated during the last recalculation. (Only used for split constructions)
    ''' </summary>
    Private oGeneratedRails() As StileAndRailRail = Nothing
    ''' <summary>
    ''' Stiles that were generated during the last recalculation. (Only used for split constructions)
    ''' </summary>
    Private oGeneratedStiles() As StileAndRailStile = Nothing
    ''' <summary>
    ''' The offsets to use when auto-generating the extended solids.
    ''' </summary>
    Private oAutoGenerateOffsets As New OffsetSettings(2.0, 2.0, 4.0, 2.0)
    ''' <summary>
    ''' The parent door of this slab.
    ''' </summary>
    Private oParentDoor As StileAndRailDoor = Nothing

#End Region

#Region " Public properties "

    ''' <summary>
    ''' Rails making up the frame.
    ''' </summary>
    Public Property HeadRail() As StileAndRailRail
        Get
            Return oHeadRail
        End Get
        Set(ByVal Value As StileAndRailRail)
            ' The setters for the four frame members, the opening and the parent door store the
            ' value and raise the change notification even when the value is unchanged. They do
            ' not dispose the member being replaced and do not set the new member's ParentSlab, so
            ' the recalculation and loading routines assign ParentSlab themselves.
            oHeadRail = Value
            OnPropertyChanged("HeadRail")
        End Set
    End Property
    ''' <summary>
    ''' Rails making up the frame.
    ''' </summary>
    Public Property SillRail() As StileAndRailRail
        Get
            Return oSillRail
        End Get
        Set(ByVal Value As StileAndRailRail)
            oSillRail = Value
            OnPropertyChanged("SillRail")
        End Set
    End Property
    ''' <summary>
    ''' Stiles making up the frame.
    ''' </summary>
    Public Property LeftStile() As StileAndRailStile
        Get
            Return oLeftStile
        End Get
        Set(ByVal Value As StileAndRailStile)
            oLeftStile = Value
            OnPropertyChanged("LeftStile")
        End Set
    End Property
    ''' <summary>
    ''' Stiles making up the frame.
    ''' </summary>
    Public Property RightStile() As StileAndRailStile
        Get
            Return oRightStile
        End Get
        Set(ByVal Value As StileAndRailStile)
            oRightStile = Value
            OnPropertyChanged("RightStile")
        End Set
    End Property
    ''' <summary>
    ''' Opening configuration.
    ''' </summary>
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
    ''' Indicator for autogenerating the ADPs based on whether the parent door is arched or not.
    ''' </summary>
    Public Property AutoGenerateFromShape() As Boolean
        Get
            Return bAutoGenerateFromShape
        End Get
        Set(ByVal value As Boolean)
            ' Notification is raised only when the flag actually flips, so assigning False to a
            ' new slab raises nothing. Recalculate reads this flag to choose between
            ' StandardRecalculate and AutoRecalculate.
            If bAutoGenerateFromShape <> value Then
                bAutoGenerateFromShape = value
                OnPropertyChanged("AutoGenerateFromShape")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Rails that were generated during the last recalculation. (Only used for split constructions)
    ''' </summary>
    Public Property GeneratedRails() As StileAndRailRail()
        Get
            Return oGeneratedRails
        End Get
        Set(ByVal value() As StileAndRailRail)
            ' The comparison is by reference. Assigning the same array again raises no
            ' notification, even if its elements were replaced in place. StandardRecalculate
            ' assigning Nothing raises one only when an array was present.
            If oGeneratedRails IsNot value Then
                oGeneratedRails = value
                OnPropertyChanged("GeneratedRails")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stiles that were generated during the last recalculation. (Only used for split constructions)
    ''' </summary>
    Public Property GeneratedStiles() As StileAndRailStile()
        Get
            Return oGeneratedStiles
        End Get
        Set(ByVal value() As StileAndRailStile)
            ' Same reference rule as GeneratedRails. AutoRecalculate assigns a new array on each
            ' pass, so each pass raises the notification.
            If oGeneratedStiles IsNot value Then
                oGeneratedStiles = value
                OnPropertyChanged("GeneratedStiles")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The offsets to use when auto-generating the extended solids.
    ''' </summary>
    Public Property AutoGenerateOffsets() As OffsetSettings
        Get
            Return oAutoGenerateOffsets
        End Get
        Set(ByVal value As OffsetSettings)
            ' AutoRecalculate overwrites individual offsets from the members' face dimensions.
            ' AppendCustomSerialization writes this value only when it differs from the offsets a
            ' new slab starts with.
            oAutoGenerateOffsets = value
            OnPropertyChanged("AutoGenerateOffsets")
        End Set
    End Property
    ''' <summary>
    ''' The parent door of this slab.
    ''' </summary>
    Public Property ParentDoor() As StileAndRailDoor
        Get
            Return oParentDoor
        End Get
        Set(ByVal value As StileAndRailDoor)
            ' StandardRecalculate reads the door to inherit a shape, and Recalculate reads it to
            ' reach the door system. Dispose drops this reference without disposing the door, so
            ' the slab does not own it.
            oParentDoor = value
            OnPropertyChanged("ParentDoor")
        End Set
    End Property

#End Region

#Region " Constructors "

    ''' <summary>
    ''' A new slab draws on the "Slab" layer with draw and selection order 100. Its members are
    ''' created later, by the first recalculation or by deserialization.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        DrawingSettings.LayerName = "Slab"
        DrawingSettings.LayerDrawOrder = 100
        DrawingSettings.SelectionOrder = 100
    End Sub

#End Region

#Region " shared Methods "

#Region " Disposal "
    ''' <summary>
    ''' Disposes of this object including all child parametrics an nulling all event references.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Dispose()
        ' The base class is disposed first, then each owned child. Every child reference and the
        ' parent door reference are set to Nothing, so DrawMeLayers, GetChildADPs and
        ' serialization find no children afterwards.
        MyBase.Dispose()
        If oHeadRail IsNot Nothing Then
            oHeadRail.Dispose()
            oHeadRail = Nothing
        End If
        If oSillRail IsNot Nothing Then
            oSillRail.Dispose()
            oSillRail = Nothing
        End If
        If oLeftStile IsNot Nothing Then
            oLeftStile.Dispose()
            oLeftStile = Nothing
        End If
        If oRightStile IsNot Nothing Then
            oRightStile.Dispose()
            oRightStile = Nothing
        End If
        If oOpeningConfiguration IsNot Nothing Then
            oOpeningConfiguration.Dispose()
            oOpeningConfiguration = Nothing
        End If
        ' Each generated rail and stile is disposed one by one before its array reference is
        ' dropped.
        If oGeneratedRails IsNot Nothing Then
            For Each adr As StileAndRailRail In oGeneratedRails
                adr.Dispose()
            Next
            oGeneratedRails = Nothing
        End If
        If oGeneratedStiles IsNot Nothing Then
            For Each ads As StileAndRailStile In oGeneratedStiles
                ads.Dispose()
            Next
            oGeneratedStiles = Nothing
        End If
        ' The parent door is not owned by the slab, so only the reference is released.
        oParentDoor = Nothing
    End Sub
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Recalculates the slab assuming no specialized rules. Makes all visible components.
    ''' </summary>
    ''' <param name="RecalculationSource"></param>
    ''' <param name="LastRecalculationSource"></param>
    ''' <param name="RecalculationDirection"></param>
    ''' <remarks></remarks>
    Private Sub StandardRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                    ByVal LastRecalculationSource As AAdvacnedDrawingParametric, _
                                    ByVal RecalculationDirection As RecalculationDirections)
        ' The generated arrays are cleared first, so a slab switched from auto-generation back to
        ' the standard path no longer draws, enumerates or serializes the split pieces. The arrays
        ' are dropped here without disposing their elements.
        GeneratedRails = Nothing
        GeneratedStiles = Nothing
        ' The slab's own Shape wins. Only when it is NotSpecified and the slab belongs to a door
        ' do the door's shape and the slab's index in the door's Slabs list decide which routine
        ' runs.
        Dim oRecalcShape As ExtendedShapes = Shape
        If (Shape = ExtendedShapes.NotSpecified AndAlso ParentDoor IsNot Nothing) Then
            ' A door with one slab hands its shape straight to that slab, so a single-slab
            ' ExtendedEllipse door runs the full-ellipse routine.
            If ParentDoor.Slabs.Count = 1 Then
                oRecalcShape = ParentDoor.Shape
            Else
                ' With several slabs only the edge slabs take the curved routine. Example: an
                ' ExtendedEllipse door with three slabs gives indexes 0 and 2 the quarter-ellipse
                ' routine, while index 1 keeps NotSpecified and falls through to the rectangle
                ' routine.
                Select Case ParentDoor.Shape
                    Case ExtendedShapes.ExtendedEllipse
                        Dim sndx = ParentDoor.Slabs.IndexOf(Me)
                        If sndx = 0 OrElse sndx = ParentDoor.Slabs.Count - 1 Then
                            oRecalcShape = ExtendedShapes.ExtendedQuarterEllipse
                        End If
                    Case ExtendedShapes.ExtendedQuarterEllipse
                        ' For a quarter-ellipse door the curve belongs to one end. The first slab
                        ' takes it when the door faces left, the last when it faces right.
                        ' Example: a right-facing door with two slabs gives index 1 the quarter
                        ' ellipse and index 0 a rectangle.
                        Dim sndx = ParentDoor.Slabs.IndexOf(Me)
                        If (sndx = 0 AndAlso ParentDoor.Facing = FacingTypes.Left) OrElse _
                           (sndx = ParentDoor.Slabs.Count - 1 AndAlso ParentDoor.Facing = FacingTypes.Right) Then
                            oRecalcShape = ExtendedShapes.ExtendedQuarterEllipse
                        End If
                End Select
            End If
        End If
        ' Eyebrow and half round share one routine, as do quarter eyebrow with quarter round,
        ' right triangle with clipped corner, and quarter ellipse with its elliptical major
        ' eyebrow. Any other shape, including a NotSpecified that was not resolved above, is built
        ' as a rectangle. The rectangle routine is the only one that receives the recalculation
        ' direction.
        Select Case oRecalcShape
            Case ExtendedShapes.ExtendedEyebrow, ExtendedShapes.ExtendedAsymmetricalEyebrow, ExtendedShapes.ExtendedHalfRound
                StandardRecalculateExtendedEyebrowAndExtendedHalfRound(RecalculationSource, LastRecalculationSource)
            Case ExtendedShapes.ExtendedQuarterEyebrow, ExtendedShapes.ExtendedQuarterRound
                StandardRecalculateExtendedQuarterEyebrowAndQuarterRound(RecalculationSource, LastRecalculationSource)
            Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.ClippedCorner
                StandardRecalculateAngled(RecalculationSource, LastRecalculationSource)
            Case ExtendedShapes.ExtendedEllipse
                StandardRecalculateEllipse(RecalculationSource, LastRecalculationSource)
            Case ExtendedShapes.ExtendedQuarterEllipse, ExtendedShapes.ExtendedQuarterEllipticalMajorEyebrow
                StandardRecalculateQuarterEllipse(RecalculationSource, LastRecalculationSource)
            Case Else
                StandardRecalculateRectangle(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End Select
    End Sub
    ''' <summary>
    ''' Recalculates the slab assuming an extended eyebrow or a half round slab. Makes all visible components.
    ''' </summary>
    ''' <param name="RecalculationSource">The parametric that initiated the recalculation.</param>
    ''' <param name="LastRecalculationSource">The last parametric to be recalculated in this chain.</param>
    ''' <remarks></remarks>
    Private Sub StandardRecalculateExtendedEyebrowAndExtendedHalfRound(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                                                       ByVal LastRecalculationSource As AAdvacnedDrawingParametric)

        '***
        '*** Assume our first component is a radius component.
        '*** 
        Dim oARC As RadiusComponent = Nothing
        ' The arc is taken from the first radius component in the slab's components. Its centre
        ' point is passed to every GetYValueFromCircle call below, so the stile heights, the head
        ' rail's StartY and the opening's sides all derive from it.
        For Each cComponent As IComponent In Components
            If cComponent.ComponentType = ComponentTypes.Radius Then
                oARC = CType(cComponent, RadiusComponent)
                Exit For
            End If
        Next
        ' Without a radius component nothing can be placed, so the routine returns before creating
        ' or touching any child. Existing children keep their previous geometry.
        If oARC Is Nothing Then
            Exit Sub
        End If
        Dim bNewADP As Boolean
        ' Each member follows the same pattern. It is created when missing and marked as new, then
        ' configured, recalculated and given its ParentSlab. Only after that is a new member
        ' announced through OnSubParametricAdded, so listeners receive an already positioned
        ' object.
        If IsNothing(LeftStile) Then
            LeftStile = New StileAndRailStile
            bNewADP = True
        Else
            bNewADP = False
        End If
        ' The left stile is forced to a left-facing quarter eyebrow with the slab's ShortSide. Its
        ' width is its face dimension, so RequestDefaultFaceDimensionIfNotSet must run before
        ' Width and Height are derived from FaceDimension.
        LeftStile.Facing = FacingTypes.Left
        LeftStile.Shape = ExtendedShapes.ExtendedQuarterEyebrow
        LeftStile.AutoCalculateShape = False
        LeftStile.RequestDefaultFaceDimensionIfNotSet()
        LeftStile.Radius = Radius
        LeftStile.StartX = StartX
        LeftStile.StartY = StartY
        LeftStile.Width = LeftStile.FaceDimension
        LeftStile.ShortSide = ShortSide
        ' The height is the GetYValueFromCircle result at the stile's inner edge (StartX plus the
        ' face dimension) minus the stile's StartY. Example: if the call returns 70 for x = 4 and
        ' StartY is 0, Height is 70.
        LeftStile.Height = GetYValueFromCircle(StartX + LeftStile.FaceDimension, oARC.CenterPoint, LeftStile.Radius) - LeftStile.StartY
        LeftStile.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        LeftStile.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, LeftStile)
        End If

        If IsNothing(RightStile) Then
            RightStile = New StileAndRailStile
            bNewADP = True
        Else
            bNewADP = False
        End If
        RightStile.Facing = FacingTypes.Right
        RightStile.Shape = ExtendedShapes.ExtendedQuarterEyebrow
        RightStile.AutoCalculateShape = False
        RightStile.RequestDefaultFaceDimensionIfNotSet()
        RightStile.Radius = Radius
        ' The right stile mirrors the left: it starts one face dimension left of the slab's EndX,
        ' and its height is read at its own StartX, the edge that faces the opening. Example: EndX
        ' 36 and face 4 put StartX at 32.
        RightStile.StartX = EndX - RightStile.FaceDimension
        RightStile.StartY = StartY
        RightStile.Width = RightStile.FaceDimension
        RightStile.ShortSide = ShortSide
        RightStile.Height = GetYValueFromCircle(RightStile.StartX, oARC.CenterPoint, RightStile.Radius) - RightStile.StartY
        RightStile.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        RightStile.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, RightStile)
        End If

        ' When the two stiles together are wider than the slab, each is cut to just under half the
        ' slab width. Example: a slab 30 wide with 16-wide stiles (32 in total) gets two stiles
        ' 14.999 wide, 29.998 together. The stiles are not recalculated again after this cut.
        If LeftStile.Width + RightStile.Width > Width Then
            LeftStile.Width = Width / 2 - 0.001
            RightStile.Width = Width / 2 - 0.001
        End If

        If IsNothing(HeadRail) Then
            HeadRail = New StileAndRailRail
            bNewADP = True
        Else
            bNewADP = False
        End If
        HeadRail.Facing = Facing
        ' An asymmetrical slab, or stiles whose widths differ by more than 0.001, gets the
        ' asymmetrical arch rail; otherwise the symmetric arch is used. OriginalShape then records
        ' whichever shape was chosen.
        If Shape = ExtendedShapes.ExtendedAsymmetricalEyebrow OrElse Math.Abs(LeftStile.Width - RightStile.Width) > 0.001 Then
            HeadRail.Shape = ExtendedShapes.AsymmetricalArchOutArchIn
        Else
            HeadRail.Shape = ExtendedShapes.ArchOutArchIn
        End If
        HeadRail.OriginalShape = HeadRail.Shape
        HeadRail.RequestDefaultFaceDimensionIfNotSet()
        ' The head rail spans from the left stile's EndX to the right stile's StartX. Example:
        ' stiles ending at 4 and starting at 32 give a rail 28 wide. Its radius is the slab's
        ' Radius less its face dimension, so Radius 40 and face 4 give 36.
        HeadRail.Width = RightStile.StartX - LeftStile.EndX
        HeadRail.StartX = LeftStile.EndX
        HeadRail.Radius = Radius - HeadRail.FaceDimension
        ' StartY is read from the reduced radius at the rail's StartX, which is why Radius and
        ' StartX are assigned before this line.
        HeadRail.StartY = GetYValueFromCircle(HeadRail.StartX, oARC.CenterPoint, HeadRail.Radius)
        HeadRail.XAxis = oARC.CenterPoint.X
        ' When the arc centre is at or above the rail's StartY, the rail's YAxis is set to that
        ' StartY; otherwise it is the centre's Y. XAxis is the centre's X in both cases.
        Dim bAboveOnly = oARC.CenterPoint.Y >= HeadRail.StartY
        If bAboveOnly Then
            HeadRail.YAxis = HeadRail.StartY
        Else
            HeadRail.YAxis = oARC.CenterPoint.Y
        End If
        HeadRail.AutoCalculateShape = False
        HeadRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        HeadRail.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, HeadRail)
        End If
        ' True forces a plain horizontal rectangle sill. The sill reads the stiles' edges, so this
        ' call must follow the stiles' recalculation.
        StandardRecalculateSillRail(RecalculationSource, True)
        If IsNothing(OpeningConfiguration) Then
            OpeningConfiguration = New SnRConfigurationPanelParametric
            bNewADP = True
        Else
            bNewADP = False
        End If
        ' Here the opening is always an asymmetrical eyebrow, even for a symmetric slab; its
        ' ShortSide and TallSide carry any difference between the two sides.
        OpeningConfiguration.Shape = ExtendedShapes.ExtendedAsymmetricalEyebrow
        OpeningConfiguration.Facing = Facing
        OpeningConfiguration.StartX = LeftStile.EndX
        OpeningConfiguration.StartY = SillRail.EndY
        OpeningConfiguration.Width = RightStile.StartX - LeftStile.EndX
        OpeningConfiguration.Radius = Radius - HeadRail.FaceDimension
        ' The opening's height is the slab height minus the sill's height and the head rail's face
        ' dimension. Example: Height 90, a sill 6 high and a head face of 4 give 80.
        OpeningConfiguration.Height = Height - (SillRail.Height + HeadRail.FaceDimension)
        OpeningConfiguration.XAxis = HeadRail.XAxis
        OpeningConfiguration.YAxis = HeadRail.YAxis
        ' Both sides are read from the reduced radius at the opening's left and right edges and
        ' measured above its StartY. TallSide uses EndX, so StartX and Width must be assigned
        ' before these lines.
        OpeningConfiguration.ShortSide = GetYValueFromCircle(OpeningConfiguration.StartX, oARC.CenterPoint, _
                                                             OpeningConfiguration.Radius) - _
                                                             OpeningConfiguration.StartY
        OpeningConfiguration.TallSide = GetYValueFromCircle(OpeningConfiguration.EndX, oARC.CenterPoint, _
                                                            OpeningConfiguration.Radius) - _
                                                            OpeningConfiguration.StartY
        ' If one side comes back NaN and the other does not, the NaN side copies the other. If
        ' both are NaN they are left as NaN and passed to the opening unchanged.
        If Double.IsNaN(OpeningConfiguration.ShortSide) AndAlso Not Double.IsNaN(OpeningConfiguration.TallSide) Then
            OpeningConfiguration.ShortSide = OpeningConfiguration.TallSide
        ElseIf Double.IsNaN(OpeningConfiguration.TallSide) AndAlso Not Double.IsNaN(OpeningConfiguration.ShortSide) Then
            OpeningConfiguration.TallSide = OpeningConfiguration.ShortSide
        End If
        '*** This scenario is pretty unlikely, but could happen if there was no side rail yet.
        If OpeningConfiguration.ShortSide > OpeningConfiguration.TallSide Then
            ' The swap keeps ShortSide no greater than TallSide. Example: 62 and 58 become
            ' ShortSide 58 and TallSide 62.
            Dim dTemp = OpeningConfiguration.TallSide
            OpeningConfiguration.TallSide = OpeningConfiguration.ShortSide
            OpeningConfiguration.ShortSide = dTemp
        End If
        ' On this path the opening's ParentParametric and ParentSlab are set after its
        ' recalculation, whereas StandardRecalculateOpening sets them before.
        OpeningConfiguration.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        OpeningConfiguration.ParentParametric = Me
        OpeningConfiguration.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, OpeningConfiguration)
        End If
    End Sub
    ''' <summary>
    ''' Recalculates the slab assuming an extended quarter eyebrow or a quarter round slab. Makes all visible components.
    ''' </summary>
    ''' <param name="RecalculationSource">The parametric that initiated the recalculation.</param>
    ''' <param name="LastRecalculationSource">The last parametric to be recalculated in this chain.</param>
    ''' <remarks></remarks>
    Private Sub StandardRecalculateExtendedQuarterEyebrowAndQuarterRound(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                                                         ByVal LastRecalculationSource As AAdvacnedDrawingParametric)

        '***
        '*** Assume our first component is a radius component.
        '*** 
        Dim oARC As RadiusComponent = Nothing
        ' As in the eyebrow routine, the first radius component supplies the arc, and the routine
        ' returns with nothing changed when the slab has none.
        For Each cComponent As IComponent In Components
            If cComponent.ComponentType = ComponentTypes.Radius Then
                oARC = CType(cComponent, RadiusComponent)
                Exit For
            End If
        Next
        If oARC Is Nothing Then
            Exit Sub
        End If
        Dim bNewADP As Boolean
        If IsNothing(LeftStile) Then
            LeftStile = New StileAndRailStile
            bNewADP = True
        Else
            bNewADP = False
        End If
        ' Both stiles take the slab's own Facing here, unlike the eyebrow routine, which forces
        ' left and right facings.
        LeftStile.Facing = Facing
        LeftStile.Shape = ExtendedShapes.ExtendedQuarterEyebrow
        LeftStile.AutoCalculateShape = False
        LeftStile.RequestDefaultFaceDimensionIfNotSet()
        LeftStile.Radius = Radius
        LeftStile.StartX = StartX
        LeftStile.StartY = StartY
        LeftStile.Width = LeftStile.FaceDimension
        ' With Facing 0 the left stile takes the slab's ShortSide and an arc-derived height, while
        ' the right stile below spans the full slab height. Facing 1 mirrors this. Any other
        ' Facing value leaves both stiles' ShortSide and Height as they were.
        If Facing = 0 Then
            LeftStile.ShortSide = ShortSide
            LeftStile.Height = GetYValueFromCircle(StartX + LeftStile.FaceDimension, oARC.CenterPoint, LeftStile.Radius) - LeftStile.StartY
        ElseIf Facing = 1 Then
            LeftStile.ShortSide = GetYValueFromCircle(StartX + LeftStile.FaceDimension, oARC.CenterPoint, LeftStile.Radius) - LeftStile.StartY
            LeftStile.Height = Height
        End If
        LeftStile.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        LeftStile.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, LeftStile)
        End If

        If IsNothing(RightStile) Then
            RightStile = New StileAndRailStile
            bNewADP = True
        Else
            bNewADP = False
        End If
        RightStile.Facing = Facing
        RightStile.Shape = ExtendedShapes.ExtendedQuarterEyebrow
        RightStile.AutoCalculateShape = False
        RightStile.RequestDefaultFaceDimensionIfNotSet()
        RightStile.Radius = Radius
        RightStile.StartX = EndX - RightStile.FaceDimension
        RightStile.StartY = StartY
        RightStile.Width = RightStile.FaceDimension
        ' The right stile swaps roles. With Facing 0 its ShortSide comes from the arc at its
        ' StartX and its Height is the slab's Height. With Facing 1 it takes the slab's ShortSide
        ' and the arc-derived height.
        If Facing = 0 Then
            RightStile.ShortSide = GetYValueFromCircle(RightStile.StartX, oARC.CenterPoint, RightStile.Radius) - RightStile.StartY
            RightStile.Height = Height
        ElseIf Facing = 1 Then
            RightStile.ShortSide = ShortSide
            RightStile.Height = GetYValueFromCircle(RightStile.StartX, oARC.CenterPoint, RightStile.Radius) - RightStile.StartY
        End If
        RightStile.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        RightStile.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, RightStile)
        End If

        ' This is the same overlap guard as the eyebrow routine: stiles that together are wider
        ' than the slab are each cut to Width / 2 - 0.001.
        If LeftStile.Width + RightStile.Width > Width Then
            LeftStile.Width = Width / 2 - 0.001
            RightStile.Width = Width / 2 - 0.001
        End If

        If IsNothing(HeadRail) Then
            HeadRail = New StileAndRailRail
            bNewADP = True
        Else
            bNewADP = False
        End If
        HeadRail.Facing = Facing
        ' This routine does not compare stile widths or the centre's height. The head rail is
        ' always a quarter arch inside and out, with XAxis and YAxis at the arc centre.
        HeadRail.Shape = ExtendedShapes.QuarterArchOutQuarterArchIn
        HeadRail.OriginalShape = HeadRail.Shape
        HeadRail.RequestDefaultFaceDimensionIfNotSet()
        ' Radius is reduced by the face dimension before StartY is read from it. Width is assigned
        ' last, and the recalculation below sees all of these values.
        HeadRail.Radius = Radius - HeadRail.FaceDimension
        HeadRail.StartX = LeftStile.EndX
        HeadRail.StartY = GetYValueFromCircle(HeadRail.StartX, oARC.CenterPoint, HeadRail.Radius)
        HeadRail.XAxis = oARC.CenterPoint.X
        HeadRail.YAxis = oARC.CenterPoint.Y
        HeadRail.Width = RightStile.StartX - LeftStile.EndX
        HeadRail.AutoCalculateShape = False
        HeadRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        HeadRail.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, HeadRail)
        End If
        StandardRecalculateSillRail(RecalculationSource, True)
        If IsNothing(OpeningConfiguration) Then
            OpeningConfiguration = New SnRConfigurationPanelParametric
            bNewADP = True
        Else
            bNewADP = False
        End If
        ' The opening copies the slab's own Shape and the head rail's reduced radius. Its
        ' ShortSide is the distance from SillRail.EndY up to HeadRail.StartY.
        OpeningConfiguration.Shape = Shape
        OpeningConfiguration.Radius = HeadRail.Radius
        OpeningConfiguration.Facing = Facing
        OpeningConfiguration.StartX = LeftStile.EndX
        OpeningConfiguration.StartY = SillRail.EndY
        OpeningConfiguration.Width = RightStile.StartX - LeftStile.EndX
        OpeningConfiguration.ShortSide = HeadRail.StartY - SillRail.EndY
        ' The opening's Height comes from the reduced arc, measured above SillRail.EndY, at the
        ' right stile's StartX for Facing 0 and at the left stile's EndX for Facing 1. For other
        ' Facing values Height keeps its previous value.
        If Facing = 0 Then
            OpeningConfiguration.Height = GetYValueFromCircle(RightStile.StartX, oARC.CenterPoint, _
                                                              OpeningConfiguration.Radius) - _
                                                              SillRail.EndY
        ElseIf Facing = 1 Then
            OpeningConfiguration.Height = GetYValueFromCircle(LeftStile.EndX, oARC.CenterPoint, _
                                                              OpeningConfiguration.Radius) - _
                                                              SillRail.EndY
        End If
        OpeningConfiguration.XAxis = oARC.CenterPoint.X
        OpeningConfiguration.YAxis = oARC.CenterPoint.Y
        OpeningConfiguration.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        OpeningConfiguration.ParentParametric = Me
        OpeningConfiguration.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, OpeningConfiguration)
        End If
    End Sub
    ''' <summary>
    ''' Handles recalcing the sill rail.
    ''' </summary>
    ''' <param name="RecalculationSource"></param>
    ''' <remarks>In this sub, width and startX/startY are assumed to be set.</remarks>
    Private Sub StandardRecalculateSillRail(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                            ByVal ForceRectangleSill As Boolean)
        ' Precondition: LeftStile and RightStile exist and are positioned, because the sill spans
        ' from LeftStile.EndX to RightStile.StartX. The sill's StartY is the slab's StartY. Its
        ' height is not set here and stays whatever the rail already has.
        Dim bNewADP As Boolean
        If IsNothing(SillRail) Then
            SillRail = New StileAndRailRail
            bNewADP = True
        Else
            bNewADP = False
        End If

        ' An existing sill keeps its shape unless the caller forces a rectangle. The rectangle and
        ' angled routines pass False, so a sill shape set elsewhere survives them, while the
        ' curved and elliptical routines pass True and reset it.
        If ForceRectangleSill OrElse bNewADP Then
            SillRail.Shape = ExtendedShapes.StandardHorizontalRect
            SillRail.OriginalShape = SillRail.Shape
        End If
        SillRail.AutoCalculateShape = False
        SillRail.StartX = LeftStile.EndX
        SillRail.StartY = StartY
        SillRail.Width = RightStile.StartX - LeftStile.EndX
        ' ParentSlab is reassigned on each call. OnSubParametricAdded fires only for a sill
        ' created in this call, after it has been recalculated.
        SillRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        SillRail.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, SillRail)
        End If
    End Sub
    ''' <summary>
    ''' Recalculates a stile of arbitrary size whose bounds are known and present in the returned Intersect object
    ''' of the passed recalc source.
    ''' </summary>
    ''' <param name="recalculationSource"></param>
    ''' <param name="stileAdp"></param>
    ''' <remarks></remarks>
    Private Sub StandardRecalculateStile(ByVal recalculationSource As AAdvacnedDrawingParametric, _
                                         ByVal stileAdp As StileAndRailStile)
        ' A temporary vertical rectangle, one face dimension wide, is built at the stile's StartX.
        ' It starts 100 below the slab's StartY and is Height + 200 tall, so it overhangs the slab
        ' by 100 at both ends. Intersecting it with the slab then trims it to the slab's actual
        ' outline.
        Dim gspTransform As New GeneralShapeParametric
        With gspTransform
            .Shape = ExtendedShapes.StandardVerticalRect
            .ShapeLookupList = stileAdp.ShapeLookupList
            .GeneralOrientation = stileAdp.GeneralOrientation
            .StartX = stileAdp.StartX
            .StartY = StartY - 100
            '*** Can't currently create slab based solids with an angled top, need to drop slightly.
            .FaceDimension = stileAdp.FaceDimension
            .Height = Height + 200
        End With
        gspTransform.Recalculate()
        ' GetIntersectionObject(Me) is asked for the overlap with this slab. When it returns
        ' Nothing, the stile keeps its previous geometry but is still recalculated below.
        Dim adpIntersect As AAdvacnedDrawingParametric = gspTransform.GetIntersectionObject(Me)
        If adpIntersect IsNot Nothing Then
            ' The result is copied onto the existing stile object rather than replacing it, so the
            ' LeftStile or RightStile reference keeps pointing at the same instance.
            stileAdp.SimpleCopyFromExisting(adpIntersect)
        End If
        ' AutoCalculateShape is set to False before recalculation, as the other routines here do
        ' for members they have shaped themselves.
        stileAdp.AutoCalculateShape = False
        stileAdp.Recalculate(recalculationSource, Me, RecalculationDirections.FromParent)
        stileAdp.ParentSlab = Me
    End Sub
    ''' <summary>
    ''' Helper method for recalculating left and right stiles consistently.
    ''' </summary>
    ''' <param name="recalculationSource"></param>
    ''' <remarks></remarks>
    Private Sub StandardRecalculateStiles(ByVal recalculationSource As AAdvacnedDrawingParametric)
        ' The left stile is handled first and the right second; the rails that follow read
        ' LeftStile.EndX and RightStile.StartX. Each stile's face dimension is resolved before its
        ' StartX is computed.
        Dim bNewADP = LeftStile Is Nothing
        If bNewADP Then
            LeftStile = New StileAndRailStile
        End If
        LeftStile.RequestDefaultFaceDimensionIfNotSet()
        LeftStile.StartX = StartX
        StandardRecalculateStile(recalculationSource, LeftStile)
        If bNewADP Then
            OnSubParametricAdded(Me, LeftStile)
        End If

        bNewADP = RightStile Is Nothing
        If bNewADP Then
            RightStile = New StileAndRailStile
        End If
        RightStile.RequestDefaultFaceDimensionIfNotSet()
        ' The right stile is first placed from StartX + Width. Example: StartX 0, Width 36 and
        ' face 4 give StartX 32; if the trimmed stile then ends at 36, no correction follows.
        RightStile.StartX = StartX + Width - RightStile.FaceDimension
        StandardRecalculateStile(recalculationSource, RightStile)
        If bNewADP Then
            OnSubParametricAdded(Me, RightStile)
        End If

        ' If the trimmed right stile does not end within 0.001 of the slab's EndX, it is moved to
        ' EndX minus its face dimension and recalculated directly, without another intersection
        ' with the slab.
        If Math.Abs(EndX - RightStile.EndX) > 0.001 Then
            RightStile.StartX = EndX - RightStile.FaceDimension
            RightStile.Recalculate(recalculationSource, Me, RecalculationDirections.FromParent)
        End If
    End Sub
    ''' <summary>
    ''' Helper method for recalculating the opening.
    ''' </summary>
    ''' <param name="recalculationSource"></param>
    ''' <remarks></remarks>
    Private Sub StandardRecalculateOpening(ByVal recalculationSource As AAdvacnedDrawingParametric)
        ' The opening is created when missing, and both parent links are set before the fill,
        ' unlike the eyebrow and quarter routines, which set them after recalculating.
        Dim bNewADP = OpeningConfiguration Is Nothing
        If bNewADP Then
            OpeningConfiguration = New SnRConfigurationPanelParametric
        End If
        OpeningConfiguration.ParentParametric = Me
        OpeningConfiguration.ParentSlab = Me

        ' The fill runs only when the head rail is valid for drawing. Otherwise an existing
        ' opening keeps its previous geometry and a new one stays unshaped, though it is still
        ' announced below.
        If HeadRail.ValidForDrawing() Then
            'If the head rail is extruding, we can make the parameters
            ' fit to it.

            Dim ctComponents As New List(Of IComponent)
            ' The boundary handed to GetFilledObject is the slab's reversed components followed by
            ' the outlines of the left stile, right stile, sill rail and head rail.
            ctComponents.AddRange(GetReversedComponents)
            ctComponents.AddRange(LeftStile.Components)
            ctComponents.AddRange(RightStile.Components)
            ctComponents.AddRange(SillRail.Components)
            ctComponents.AddRange(HeadRail.Components)

            '*** Adding 100th of an inch to avoid precision errors that can potententially cause an extra vertex.
            Dim ptInterior As New PointD(LeftStile.EndX + 0.01, SillRail.EndY + 0.01)
            ' The interior point sits 0.01 in from the corner where LeftStile.EndX meets
            ' SillRail.EndY. Example: a stile ending at 4 and a sill top at 6 give (4.01, 6.01). A
            ' non-Nothing result replaces the opening's geometry.
            Dim adpIntersect As AAdvacnedDrawingParametric = _
                    OpeningConfiguration.GetFilledObject(ctComponents.ToArray, ptInterior)
            If Not IsNothing(adpIntersect) Then
                '*** We're filling the opening rather than carving it since the opening rectangle is only
                '*** theoretical.
                OpeningConfiguration.SimpleCopyFromExisting(adpIntersect)
                OpeningConfiguration.AutoCalculateShape = False
                OpeningConfiguration.Recalculate(recalculationSource, Me, RecalculationDirections.FromParent)
            End If
        End If
        ' OnSubParametricAdded runs last, after the opening is filled and recalculated, and only
        ' for an opening created in this call.
        If bNewADP Then
            OnSubParametricAdded(Me, OpeningConfiguration)
        End If
    End Sub
    ''' <summary>
    ''' Recalculates the slab assuming square corners. Makes all visible components.
    ''' </summary>
    ''' <param name="RecalculationSource">The parametric that initiated the recalculation.</param>
    ''' <param name="LastRecalculationSource">The last parametric to be recalculated in this chain.</param>
    ''' <remarks></remarks>
    Private Sub StandardRecalculateRectangle(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                             ByVal LastRecalculationSource As AAdvacnedDrawingParametric, _
                                             ByVal RecalculationDirection As RecalculationDirections)

        '***
        '*** Based on our simplifying assumption, our first component is a line component.
        '*** Check if our first child parametric exists, if not create it. Likewise if the
        '*** second doens't exist, create it.
        '***
        Dim bNewADP As Boolean
        ' The rectangle routine is also the fallback for NotSpecified and unrecognised shapes.
        ' Both stiles are full-height vertical rectangles starting at the slab's StartY.
        If LeftStile Is Nothing Then
            LeftStile = New StileAndRailStile
            bNewADP = True
        Else
            bNewADP = False
        End If
        ' Shape and AutoCalculateShape are reapplied on every pass, so a stile shape set elsewhere
        ' is overwritten here.
        LeftStile.Shape = ExtendedShapes.StandardVerticalRect
        LeftStile.AutoCalculateShape = False
        LeftStile.RequestDefaultFaceDimensionIfNotSet()
        LeftStile.StartX = StartX
        LeftStile.StartY = StartY
        LeftStile.Height = Height
        LeftStile.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        ' On this path ParentSlab is assigned only to newly created members; an existing member
        ' keeps whatever ParentSlab it already had.
        If bNewADP Then
            LeftStile.ParentSlab = Me
            OnSubParametricAdded(Me, LeftStile)
        End If

        If RightStile Is Nothing Then
            RightStile = New StileAndRailStile
            bNewADP = True
        Else
            bNewADP = False
        End If
        RightStile.Shape = ExtendedShapes.StandardVerticalRect
        RightStile.AutoCalculateShape = False
        RightStile.RequestDefaultFaceDimensionIfNotSet()
        ' Example: EndX 36 and a face of 4 give StartX 32, leaving 28 between a 4-wide left stile
        ' and this one for the rails and the opening.
        RightStile.StartX = EndX - RightStile.FaceDimension
        RightStile.StartY = StartY
        RightStile.Height = Height
        RightStile.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        If bNewADP Then
            RightStile.ParentSlab = Me
            OnSubParametricAdded(Me, RightStile)
        End If
        ' After recalculation, if the right stile's end misses EndX by more than 0.001, it is
        ' placed again from EndX using its face dimension as it stands after the first
        ' recalculation.
        If Math.Abs(EndX - RightStile.EndX) > 0.001 Then
            RightStile.StartX = EndX - RightStile.FaceDimension
            RightStile.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If

        ' Only a newly created head rail is made a horizontal rectangle. An existing head rail
        ' keeps its shape, and that shape decides below whether the opening is a plain rectangle
        ' or is carved.
        If HeadRail Is Nothing Then
            HeadRail = New StileAndRailRail
            '***
            '*** These are set here because they don't need to be update again since
            '*** HeadRail and SillRail don't get changed.
            '***
            HeadRail.Shape = ExtendedShapes.StandardHorizontalRect
            bNewADP = True
        Else
            bNewADP = False
        End If
        HeadRail.AutoCalculateShape = False
        HeadRail.RequestDefaultFaceDimensionIfNotSet()
        HeadRail.StartX = LeftStile.EndX
        ' The head rail hangs from the slab's top. Example: EndY 80 and a rail Height of 4 give
        ' StartY 76.
        HeadRail.StartY = EndY - HeadRail.Height
        HeadRail.Width = RightStile.StartX - LeftStile.EndX
        HeadRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        If bNewADP Then
            HeadRail.ParentSlab = Me
            OnSubParametricAdded(Me, HeadRail)
        End If

        ' If the recalculated rail's EndY misses the slab's EndY by more than 0.001, StartY is
        ' recomputed from the rail's Height as it stands after that recalculation, and the rail is
        ' recalculated once more.
        If Math.Abs(EndY - HeadRail.EndY) > 0.001 Then
            HeadRail.StartY = EndY - HeadRail.Height
            HeadRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If

        ' False keeps an existing sill's shape; only a new sill becomes a rectangle.
        StandardRecalculateSillRail(RecalculationSource, False)
        If OpeningConfiguration Is Nothing Then
            OpeningConfiguration = New SnRConfigurationPanelParametric
            bNewADP = True
        Else
            bNewADP = False
        End If
        ' The rectangle path needs both rails to be horizontal rectangles. Any other head or sill
        ' shape sends the opening through GetFilledObject instead.
        If HeadRail.Shape = ExtendedShapes.StandardHorizontalRect AndAlso _
            SillRail.Shape = ExtendedShapes.StandardHorizontalRect Then
            '***
            '*** If we are a standard rectanglular stile/rail, use a cheaper calculation method.
            '*** Else allow stile/rail to potentially carve the opening.
            '***
            OpeningConfiguration.Shape = ExtendedShapes.Rectangle
            ' Example: stiles ending at 4 and starting at 32, a sill top at 6 and a head StartY of
            ' 76 give an opening at (4, 6) that is 28 wide and 70 high.
            OpeningConfiguration.StartX = LeftStile.EndX
            OpeningConfiguration.Width = RightStile.StartX - LeftStile.EndX
            OpeningConfiguration.StartY = SillRail.EndY
            OpeningConfiguration.Height = HeadRail.StartY - SillRail.EndY
            OpeningConfiguration.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        Else
            '*** Note 2.	When carving the opening, use the reversed components from the slab (this supports
            '***            junkers, composite doors with moulded edges, etc. The opening is simply carved from
            '***            the door and does not change the reference point or orientation of the annotations.
            Dim ctComponents As New List(Of IComponent)
            ctComponents.AddRange(GetReversedComponents)
            ctComponents.AddRange(HeadRail.Components)
            ctComponents.AddRange(SillRail.Components)
            ctComponents.AddRange(LeftStile.Components)
            ctComponents.AddRange(RightStile.Components)

            ' Here the interior point sits 0.1 in from the corner of LeftStile.EndX and
            ' SillRail.EndY, a larger margin than the 0.01 used by StandardRecalculateOpening. The
            ' components are passed in the order head, sill, left stile, right stile.
            Dim adpIntersect As AAdvacnedDrawingParametric = _
                    OpeningConfiguration.GetFilledObject(ctComponents.ToArray, _
                                                         New PointD(LeftStile.EndX + 0.1, SillRail.EndY + 0.1))
            ' When GetFilledObject returns Nothing, the opening keeps its previous geometry and is
            ' not recalculated on this branch.
            If Not IsNothing(adpIntersect) Then
                OpeningConfiguration.SimpleCopyFromExisting(adpIntersect)
                OpeningConfiguration.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If
        End If
        ' Parent links are set only for a newly created opening, just before it is announced.
        If bNewADP Then
            OpeningConfiguration.ParentParametric = Me
            OpeningConfiguration.ParentSlab = Me
            OnSubParametricAdded(Me, OpeningConfiguration)
        End If
    End Sub
    ''' <summary>
    ''' Recalculates the slab assuming mitered corners. Makes all visible components.
    ''' </summary>
    ''' <param name="RecalculationSource">The parametric that initiated the recalculation.</param>
    ''' <param name="LastRecalculationSource">The last parametric to be recalculated in this chain.</param>
    ''' <remarks></remarks>
    Private Sub StandardRecalculateAngled(ByVal recalculationSource As AAdvacnedDrawingParametric, _
                                          ByVal lastRecalculationSource As AAdvacnedDrawingParametric)
        '***
        '*** Based on our simplifying assumption, our first component is a line component.
        '*** Check if our first child parametric exists, if not create it. Likewise if the
        '*** second doens't exist, create it.
        '***
        Dim bNewADP = LeftStile Is Nothing
        ' The stiles are placed the same way StandardRecalculateStiles does, each trimmed to the
        ' slab outline through StandardRecalculateStile.
        If bNewADP Then
            LeftStile = New StileAndRailStile
        End If
        LeftStile.RequestDefaultFaceDimensionIfNotSet()
        LeftStile.StartX = StartX
        StandardRecalculateStile(recalculationSource, LeftStile)
        If bNewADP Then
            OnSubParametricAdded(Me, LeftStile)
        End If

        bNewADP = RightStile Is Nothing
        If bNewADP Then
            RightStile = New StileAndRailStile
        End If
        RightStile.RequestDefaultFaceDimensionIfNotSet()
        RightStile.StartX = StartX + Width - RightStile.FaceDimension
        StandardRecalculateStile(recalculationSource, RightStile)
        If bNewADP Then
            OnSubParametricAdded(Me, RightStile)
        End If
        If Math.Abs(EndX - RightStile.EndX) > 0.001 Then
            RightStile.StartX = EndX - RightStile.FaceDimension
            RightStile.Recalculate(recalculationSource, Me, RecalculationDirections.FromParent)
        End If

        bNewADP = HeadRail Is Nothing
        If bNewADP Then
            HeadRail = New StileAndRailRail
        End If
        Dim oStileThatsNotAngled As StileAndRailStile
        Dim oStileThatsAngled As StileAndRailStile
        Dim dStileRect As Double
        Dim dRemoveHeight As Double = 0.0

        ' The left stile is treated as the angled one unless the slab faces right, in which case
        ' the roles swap. The straight stile's width and face are compared with HeadLength below,
        ' and the angled stile's width with Width - HeadLength.
        oStileThatsAngled = LeftStile
        oStileThatsNotAngled = RightStile
        If Facing = FacingTypes.Right Then
            oStileThatsNotAngled = LeftStile
            oStileThatsAngled = RightStile
        End If

        '***
        '*** Calculate a few helper distances.
        '***
        Dim dHeightSideAndRightTriangleHead As Double = HeadLength
        dStileRect = 0

        ' When HeadLength equals Width within 0.001 it is treated as 0, so the run Width -
        ' HeadLength in the pitch below becomes the full width instead of zero. Example: Width 36
        ' and HeadLength 36 give a run of 36.
        If Math.Abs(Width - dHeightSideAndRightTriangleHead) < 0.001 Then
            dHeightSideAndRightTriangleHead = 0.0
        End If

        ' The pitch is the rise from ShortSide to Height over the run Width - HeadLength. Example:
        ' Height 80, ShortSide 60, Width 36 and HeadLength 12 give Atan2(20, 24) ≈ 0.695 rad,
        ' about 39.8 degrees.
        HeadRail.PitchAngle = Math.Atan2(Height - ShortSide, Width - dHeightSideAndRightTriangleHead)
        HeadRail.AutoCalculateShape = False
        HeadRail.RequestDefaultFaceDimensionIfNotSet()
        HeadRail.Facing = Facing
        HeadRail.Width = RightStile.StartX - LeftStile.EndX
        HeadRail.StartX = LeftStile.EndX
        ' The head shape is reset to NotSpecified and chosen again from the geometry on each pass.
        ' The conditions below are tested in order, and the first match wins.
        HeadRail.Shape = ExtendedShapes.NotSpecified
        '***
        '*** Check if we should just be an angled rail.
        '***
        If Shape = ExtendedShapes.ExtendedRightTriangle Then
            ' A right-triangle slab always gets the fully sloped rail, whatever its HeadLength.
            HeadRail.Shape = ExtendedShapes.AngleOutAngleIn
        ElseIf LessThanOrEqualWithinTolerance(dHeightSideAndRightTriangleHead, oStileThatsNotAngled.Width, 0.001) Then
            ' When HeadLength is no more than the straight stile's width (within 0.001), the whole
            ' rail is sloped. Example: HeadLength 3 with a 4-wide stile gives AngleOutAngleIn.
            HeadRail.Shape = ExtendedShapes.AngleOutAngleIn
        ElseIf LessThanOrEqualWithinTolerance(Width - dHeightSideAndRightTriangleHead, oStileThatsAngled.Width, 0.001) Then
            ' In this branch the run Width - HeadLength fits within the angled stile's width, and
            ' dStileRect is how far that stile's face exceeds the run. Example: face 4, Width 36
            ' and HeadLength 33 give 4 - 3 = 1.
            dStileRect = oStileThatsAngled.FaceDimension - Width + dHeightSideAndRightTriangleHead
            ' If that excess reaches the stile's width (within 0.001), a plain rectangle head is
            ' used.
            If dStileRect + 0.001 > oStileThatsAngled.Width Then
                HeadRail.Shape = ExtendedShapes.StandardHorizontalRect
            Else
                ' tan(pitch / 2) × face, minus dStileRect, gives dRemoveHeight. Example: tan(pitch
                ' / 2) of 0.362 and face 4 give 1.448, and with dStileRect 1, dRemoveHeight is
                ' 0.448.
                Dim dAngleMinusCorner = Math.Tan(HeadRail.PitchAngle / 2) * HeadRail.FaceDimension
                dRemoveHeight = dAngleMinusCorner - dStileRect
                ' A dRemoveHeight larger than the rail width gives RectOutAngleIn, one below 0.001
                ' gives a plain rectangle, and anything in between gives RectOutAngleRectIn. The
                ' value is kept for sizing the rail and the opening below.
                If dRemoveHeight > HeadRail.Width Then
                    HeadRail.Shape = ExtendedShapes.RectOutAngleIn
                ElseIf dRemoveHeight < 0.001 Then
                    '***
                    '*** The vertical and horizontal triangles at this point intersect such that they create two isosceles
                    '*** right triangles facing opposite directions that combine to form one square.
                    '*** "Triangle" Slide 1 with link in help on how these dimensions are derived.
                    '***
                    HeadRail.Shape = ExtendedShapes.StandardHorizontalRect
                Else
                    '*** "Triangle" Slide 1 with link in help on how these dimensions are derived.
                    HeadRail.Shape = ExtendedShapes.RectOutAngleRectIn
                End If
            End If
        ElseIf GreaterThanOrEqualWithinTolerance(Math.Tan(HeadRail.PitchAngle / 2) * HeadRail.FaceDimension, _
                                                 dHeightSideAndRightTriangleHead - oStileThatsNotAngled.FaceDimension, 0.001) Then
            '*** "Triangle" Slide 1 with link in help on how these dimensions are derived.
            HeadRail.Shape = ExtendedShapes.AngleRectOutAngleIn
        Else
            '*** "Triangle" Slide 1 with link in help on how these dimensions are derived.
            HeadRail.Shape = ExtendedShapes.AngleRectOutAngleRectIn
        End If

        ' The last two cases compare tan(pitch / 2) × face with HeadLength minus the straight
        ' stile's face. Example: at 39.8 degrees with face 4 that is 1.448; HeadLength 12 and a
        ' stile face of 4 give 8; since 1.448 < 8, AngleRectOutAngleRectIn is chosen.
        ' OriginalShape then records the chosen shape.
        HeadRail.OriginalShape = HeadRail.Shape
        ' Placement depends on the chosen shape. Shapes not listed keep their previous StartY.
        Select Case HeadRail.Shape
            Case ExtendedShapes.AngleOutAngleIn
                ' A sloped head hangs below the angled stile's EndY by face / cos(pitch), the
                ' vertical depth of a band of that width running along the slope. Example: face 4
                ' at 39.8 degrees gives 4 / 0.768 ≈ 5.21.
                HeadRail.StartY = oStileThatsAngled.EndY - HeadRail.FaceDimension / Math.Cos(HeadRail.PitchAngle)
            Case ExtendedShapes.AngleRectOutAngleRectIn, ExtendedShapes.AngleRectOutAngleIn
                HeadRail.StartY = oStileThatsAngled.EndY - HeadRail.FaceDimension / Math.Cos(HeadRail.PitchAngle)
                ' The rail's HeadLength is the slab's HeadLength less the straight stile's face.
                ' Example: 12 - 4 = 8.
                HeadRail.HeadLength = HeadLength - oStileThatsNotAngled.FaceDimension
            Case ExtendedShapes.RectOutAngleRectIn
                ' For RectOutAngleRectIn the rail drops a further tan(pitch) × dRemoveHeight below
                ' one face dimension, and its Height becomes the face plus that drop. Example:
                ' 0.833 × 0.448 ≈ 0.373, so with face 4 the rail is about 4.373 high.
                Dim dTemp As Double = Math.Tan(HeadRail.PitchAngle) * dRemoveHeight
                HeadRail.StartY = oStileThatsAngled.EndY - HeadRail.FaceDimension - dTemp
                HeadRail.Height = oStileThatsAngled.EndY - HeadRail.StartY
            Case ExtendedShapes.RectOutAngleIn
                ' The rail's components are cleared before its recalculation, and its StartY is
                ' not set for this shape.
                HeadRail.Components.Clear()
            Case ExtendedShapes.StandardHorizontalRect
                ' A rectangular head hangs one face dimension below the slab's EndY.
                HeadRail.StartY = EndY - HeadRail.FaceDimension
            Case Else
        End Select
        HeadRail.Recalculate(recalculationSource, Me, RecalculationDirections.FromParent)
        If bNewADP Then
            HeadRail.ParentSlab = Me
            OnSubParametricAdded(Me, HeadRail)
        End If

        ' An existing sill keeps its shape here; the opening below is built up from SillRail.EndY.
        StandardRecalculateSillRail(recalculationSource, False)
        If OpeningConfiguration Is Nothing Then
            OpeningConfiguration = New SnRConfigurationPanelParametric
            bNewADP = True
        Else
            bNewADP = False
        End If
        ' The opening starts at the left stile's inner edge and the sill's EndY and takes the head
        ' rail's width. Its shape and heights follow the head rail's shape.
        OpeningConfiguration.AutoCalculateShape = False
        OpeningConfiguration.StartX = LeftStile.EndX
        OpeningConfiguration.StartY = SillRail.EndY
        OpeningConfiguration.Width = HeadRail.Width
        OpeningConfiguration.Facing = Facing
        Select Case HeadRail.Shape
            Case ExtendedShapes.StandardHorizontalRect
                OpeningConfiguration.Shape = ExtendedShapes.Rectangle
                OpeningConfiguration.Height = HeadRail.StartY - SillRail.EndY
            Case ExtendedShapes.AngleRectOutAngleRectIn
                ' For the clipped corner, Height is measured from SillRail.EndY to the head rail's
                ' EndY less its face, and ShortSide from SillRail.EndY to the head rail's EndY
                ' less its Height.
                OpeningConfiguration.Shape = ExtendedShapes.ClippedCorner
                OpeningConfiguration.Height = HeadRail.EndY - SillRail.EndY - HeadRail.FaceDimension
                OpeningConfiguration.ShortSide = HeadRail.EndY - HeadRail.Height - SillRail.EndY
                ' Example: a rail HeadLength of 8, tan(pitch / 2) of 0.362 and face 4 give an
                ' opening HeadLength of 8 - 1.448 = 6.552.
                OpeningConfiguration.HeadLength = HeadRail.HeadLength - Math.Tan(HeadRail.PitchAngle / 2) * HeadRail.FaceDimension
            Case ExtendedShapes.RectOutAngleRectIn
                OpeningConfiguration.Shape = ExtendedShapes.ClippedCorner
                OpeningConfiguration.Height = HeadRail.EndY - SillRail.EndY - HeadRail.FaceDimension
                OpeningConfiguration.ShortSide = HeadRail.EndY - HeadRail.Height - SillRail.EndY
                ' Here the opening's HeadLength is the rail width less dRemoveHeight. Example: 28
                ' - 0.448 = 27.552.
                OpeningConfiguration.HeadLength = HeadRail.Width - dRemoveHeight
            Case ExtendedShapes.RectOutAngleIn
                '*** The opening configuration in this case is no longer a rectangle, making dimensions impossible
                '*** to determine. So in this configuration just don't return any dimensions.
                OpeningConfiguration.Shape = ExtendedShapes.NotSpecified
                ' The opening's components, and those of each child returned by GetAllChildADPs,
                ' are cleared, so the opening and its children hold no outline. Its Height and
                ' ShortSide are not set in this case.
                OpeningConfiguration.Components.Clear()
                Dim adpsToRemove = OpeningConfiguration.GetAllChildADPs()
                For Each adp As AAdvacnedDrawingParametric In adpsToRemove
                    adp.Components.Clear()
                Next
            Case ExtendedShapes.AngleOutAngleIn, ExtendedShapes.AngleRectOutAngleIn
                ' Sloped heads give a right-triangle opening. Height runs from SillRail.EndY to
                ' the head rail's EndY less its ShortSide, and ShortSide runs from SillRail.EndY
                ' to the head rail's StartY.
                OpeningConfiguration.Shape = ExtendedShapes.ExtendedRightTriangle
                OpeningConfiguration.Height = HeadRail.EndY - SillRail.EndY - HeadRail.ShortSide
                OpeningConfiguration.ShortSide = HeadRail.StartY - SillRail.EndY
            Case Else

        End Select
        ' Parents are set before the opening's recalculation on this path, and the opening is
        ' recalculated even when no case above matched.
        OpeningConfiguration.ParentParametric = Me
        OpeningConfiguration.ParentSlab = Me
        OpeningConfiguration.Recalculate(recalculationSource, Me, RecalculationDirections.FromParent)
        If bNewADP Then
            OnSubParametricAdded(Me, OpeningConfiguration)
        End If
    End Sub
    ''' <summary>
    ''' Recalculates the slab assuming a full ellipse. Makes all visible components.
    ''' </summary>
    ''' <param name="RecalculationSource">The parametric that initiated the recalculation.</param>
    ''' <param name="LastRecalculationSource">The last parametric to be recalculated in this chain.</param>
    ''' <remarks></remarks>
    Private Sub StandardRecalculateEllipse(ByVal recalculationSource As AAdvacnedDrawingParametric, _
                                           ByVal lastRecalculationSource As AAdvacnedDrawingParametric)
        '***
        '*** First get the ellipse radii from the slabs components.
        '***
        Dim ctCurves = EllipseCalculator.GetXYEllipseRadiiComponents(Me)
        ' The two radius components come from EllipseCalculator.GetXYEllipseRadiiComponents. If
        ' either is missing, the routine returns before touching any child.
        Dim rdComponent1 As RadiusComponent = ctCurves.Item1
        Dim rdComponent2 As RadiusComponent = ctCurves.Item2
        If rdComponent1 Is Nothing OrElse rdComponent2 Is Nothing Then
            Exit Sub
        End If
        '***
        '*** Create the left and right stiles.
        '***
        StandardRecalculateStiles(recalculationSource)
        ' At this point both stiles exist and have been trimmed to the slab. The head rail is
        ' created if missing but is announced only after it has been recalculated.
        Dim bNewADP = HeadRail Is Nothing
        If bNewADP Then
            HeadRail = New StileAndRailRail
        End If

        '***
        '*** Calculate the min/max points of the
        '*** carved ellipse.
        '***
        Dim ecElllipseCalculator As New EllipseCalculator(rdComponent1, rdComponent2)
        ' An invalid calculator stops the routine after the stiles; the head rail, sill and
        ' opening are not recalculated in that case.
        If ecElllipseCalculator.IsValid = False Then
            Exit Sub
        End If
        '***
        '*** Calculate the head rail section.
        '***
        HeadRail.Shape = ExtendedShapes.NotSpecified
        ' The head rail starts at the first radius component's centre height and spans between the
        ' stiles. Its shape is then chosen from the calculator's measurements.
        HeadRail.RequestDefaultFaceDimensionIfNotSet()
        HeadRail.Facing = Facing
        HeadRail.StartX = LeftStile.EndX
        HeadRail.StartY = rdComponent1.CenterPoint.Y
        HeadRail.Width = RightStile.StartX - LeftStile.EndX
        ' The ellipse-based rail is chosen when SubYAxisYArcDistance exceeds SubXAxis minus the
        ' face by more than 0.001; otherwise the elliptical eyebrow rail is used. Example: 30
        ' against 28 - 4 = 24 takes the ellipse branch.
        If ecElllipseCalculator.SubYAxisYArcDistance - 0.001 > ecElllipseCalculator.SubXAxis - HeadRail.FaceDimension Then
            '*** Vertical segment is longer, use the ellipse as opposed to the eyebrow.
            If rdComponent1.Radius - HeadRail.FaceDimension < 0.001 Then
                '*** Ellipse thickness has eaten all of eyebrow.
                HeadRail.Shape = ExtendedShapes.ArchOutArchIn
            Else
                ' A first radius no larger than the face (within 0.001) gives ArchOutArchIn;
                ' anything larger gives ArchOutEllipseIn. Example: radius 4 with face 4 gives
                ' ArchOutArchIn.
                HeadRail.Shape = ExtendedShapes.ArchOutEllipseIn
            End If
        Else
            HeadRail.Shape = ExtendedShapes.EllipticalEyebrowOutEllipseIn
        End If
        Select Case HeadRail.Shape
            Case ExtendedShapes.EllipticalEyebrowOutEllipseIn, ExtendedShapes.ArchOutEllipseIn
                ' The ellipse-inside shapes take their height from SubYAxis and their minor radius
                ' from XAxisRadius less the face.
                HeadRail.Height = ecElllipseCalculator.SubYAxis
                HeadRail.MinorRadius = ecElllipseCalculator.XAxisRadius - HeadRail.FaceDimension
            Case ExtendedShapes.ArchOutArchIn
                ' The arch-inside rail uses YAxisRadius less the face as its radius and reads
                ' StartY at that radius around the second component's centre, replacing the StartY
                ' set above.
                HeadRail.Radius = ecElllipseCalculator.YAxisRadius - HeadRail.FaceDimension
                HeadRail.StartY = GetYValueFromCircle(HeadRail.StartX, rdComponent2.CenterPoint, HeadRail.Radius)
        End Select
        HeadRail.AutoCalculateShape = False
        HeadRail.OriginalShape = HeadRail.Shape
        ' When the head's face dimension differs from either stile's by more than 0.001, the
        ' head's width is set to 0 and its components are cleared before recalculation. Example:
        ' head 4, left stile 4 and right stile 5 empty the head.
        If Not EqualWithinTolerance(HeadRail.FaceDimension, LeftStile.FaceDimension, 0.001) OrElse _
           Not EqualWithinTolerance(HeadRail.FaceDimension, RightStile.FaceDimension, 0.001) Then
            HeadRail.Width = 0
            HeadRail.Components.Clear()
        End If
        HeadRail.Recalculate(recalculationSource, Me, RecalculationDirections.FromParent)
        HeadRail.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, HeadRail)
        End If
        '***
        '*** Calculate the sill rail.
        '***
        StandardRecalculateSillRail(recalculationSource, True)

        '***
        '*** Set the opening parameters.
        '***
        StandardRecalculateOpening(recalculationSource)
    End Sub
    ''' <summary>
    ''' Recalculates the slab assuming a quarter ellipse. Makes all visible components.
    ''' </summary>
    ''' <param name="RecalculationSource">The parametric that initiated the recalculation.</param>
    ''' <param name="LastRecalculationSource">The last parametric to be recalculated in this chain.</param>
    ''' <remarks></remarks>
    Private Sub StandardRecalculateQuarterEllipse(ByVal recalculationSource As AAdvacnedDrawingParametric, _
                                                  ByVal lastRecalculationSource As AAdvacnedDrawingParametric)
        ' A slab with no components returns at once, before the radius lookup.
        If Components.Count <= 0 Then
            Exit Sub
        End If
        '***
        '*** First get the ellipse radii from the slabs components.
        '***
        Dim ctCurves = EllipseCalculator.GetXYEllipseRadiiComponents(Me)
        Dim rdComponent1 As RadiusComponent = ctCurves.Item1
        Dim rdComponent2 As RadiusComponent = ctCurves.Item2
        If rdComponent1 Is Nothing OrElse rdComponent2 Is Nothing Then
            Exit Sub
        End If
        '***
        '*** Create the left and right stiles.
        '***
        StandardRecalculateStiles(recalculationSource)
        Dim bNewADP = HeadRail Is Nothing
        If bNewADP Then
            HeadRail = New StileAndRailRail
        End If

        '***
        '*** Calculate the min/max points of the
        '*** carved ellipse.
        '***
        Dim ecElllipseCalculator As New EllipseCalculator(rdComponent1, rdComponent2)
        If ecElllipseCalculator.IsValid = False Then
            Exit Sub
        End If
        '***
        '*** Calculate the head rail section.
        '***
        HeadRail.Shape = ExtendedShapes.NotSpecified
        HeadRail.RequestDefaultFaceDimensionIfNotSet()
        HeadRail.Facing = Facing
        HeadRail.StartX = LeftStile.EndX
        HeadRail.StartY = rdComponent1.CenterPoint.Y
        HeadRail.Width = RightStile.StartX - LeftStile.EndX
        ' This is the same split as the full ellipse. Each branch then tests whether the head
        ' width plus its face equals SubXAxis within 0.001. Example: width 28, face 4 and SubXAxis
        ' 32 give a quarter ellipse inside; SubXAxis 40 gives the elliptical major eyebrow inside.
        If ecElllipseCalculator.SubYAxisYArcDistance - 0.001 > ecElllipseCalculator.SubXAxis - HeadRail.FaceDimension Then
            '*** Vertical segment is longer, use the ellipse as opposed to the eyebrow.
            If rdComponent1.Radius - HeadRail.FaceDimension < 0.001 Then
                '*** Ellipse thickness has eaten all of eyebrow.
                HeadRail.Shape = ExtendedShapes.QuarterArchOutQuarterArchIn
            ElseIf Math.Abs(HeadRail.Width + HeadRail.FaceDimension - ecElllipseCalculator.SubXAxis) < 0.001 Then
                '*** Major radius extends full width of stile.
                HeadRail.Shape = ExtendedShapes.QuarterArchOutQuarterEllipseIn
            Else
                HeadRail.Shape = ExtendedShapes.QuarterArchOutQuarterEllipticalMajorEyebrowIn
            End If
        Else
            '*** Major radius extends full width of stile.
            If Math.Abs(HeadRail.Width + HeadRail.FaceDimension - ecElllipseCalculator.SubXAxis) < 0.001 Then
                HeadRail.Shape = ExtendedShapes.QuarterEllipticalEyebrowOutQuarterEllipseIn
            Else
                HeadRail.Shape = ExtendedShapes.QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn
            End If
        End If
        ' Only the listed properties are set for each shape; the others keep their previous
        ' values.
        Select Case HeadRail.Shape
            Case ExtendedShapes.QuarterArchOutQuarterArchIn
                ' The quarter arch uses the second radius component: its radius less the face, and
                ' its centre as the rail's XAxis and YAxis.
                HeadRail.Radius = rdComponent2.Radius - HeadRail.FaceDimension
                HeadRail.XAxis = rdComponent2.CenterPoint.X
                HeadRail.YAxis = rdComponent2.CenterPoint.Y
            Case ExtendedShapes.QuarterArchOutQuarterEllipseIn, ExtendedShapes.QuarterEllipticalEyebrowOutQuarterEllipseIn
                HeadRail.MinorRadius = rdComponent1.Radius - HeadRail.FaceDimension
                ' Quarter-ellipse-inside rails take the first radius less the face as their minor
                ' radius and CalculateRise(0) as their height.
                HeadRail.Height = ecElllipseCalculator.CalculateRise(0)
            Case ExtendedShapes.QuarterArchOutQuarterEllipticalMajorEyebrowIn, ExtendedShapes.QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn
                HeadRail.MinorRadius = rdComponent1.Radius - HeadRail.FaceDimension
                ' Major-eyebrow-inside rails reduce the calculator's SubMajorAxis and SubMinorAxis
                ' by the face dimension.
                HeadRail.SubMajorAxis = ecElllipseCalculator.SubMajorAxis - HeadRail.FaceDimension
                HeadRail.SubMinorAxis = ecElllipseCalculator.SubMinorAxis - HeadRail.FaceDimension
        End Select
        HeadRail.AutoCalculateShape = False
        HeadRail.OriginalShape = HeadRail.Shape
        ' As in the full ellipse, a head face that differs from either stile's empties the head
        ' rail.
        If Not EqualWithinTolerance(HeadRail.FaceDimension, LeftStile.FaceDimension, 0.001) OrElse _
           Not EqualWithinTolerance(HeadRail.FaceDimension, RightStile.FaceDimension, 0.001) Then
            HeadRail.Width = 0
            HeadRail.Components.Clear()
        End If
        HeadRail.Recalculate(recalculationSource, Me, RecalculationDirections.FromParent)
        HeadRail.ParentSlab = Me
        If bNewADP Then
            OnSubParametricAdded(Me, HeadRail)
        End If
        '***
        '*** Calculate the sill rail.
        '***
        StandardRecalculateSillRail(recalculationSource, True)

        '***
        '*** Set the opening parameters.
        '***
        StandardRecalculateOpening(recalculationSource)
    End Sub

    ''' <summary>
    ''' Builds the frame directly from the slab's outline. Each line, vector or radius component
    ''' becomes a member one face dimension thick. Stiles are trimmed to the slab and then carve the
    ''' rails, and the results become GeneratedRails, GeneratedStiles and the four main members. The
    ''' opening is then taken from GenerateOffsetShape with the current offsets.
    ''' </summary>
    Private Sub AutoRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                ByVal LastRecalculationSource As AAdvacnedDrawingParametric, _
                                ByVal RecalculationDirection As RecalculationDirections)
        '***
        '*** We are going to use the opening configuration as a template
        '*** which we are allow to generate a new set of parametrics.
        '***
        Dim rlGeneratedRails As List(Of StileAndRailRail) = _
            New List(Of StileAndRailRail)()
        Dim slGeneratedStiles As List(Of StileAndRailStile) = _
            New List(Of StileAndRailStile)()
        Dim rlHorizontalParametrics As List(Of StileAndRailRail) = _
            New List(Of StileAndRailRail)()
        ' One parametric is kept per location. LeftHead, Head and RightHead share the Head key,
        ' and the three sill locations share the Sill key; the first component seen at a location
        ' wins.
        Dim ldcAngeledParametrics = _
            New Dictionary(Of ComponentLocations, AAdvacnedDrawingParametric)()
        '***
        '*** Create the generated stiles and rails.
        '***
        For Each cComponent As IComponent In Components
            Dim adp As AAdvacnedDrawingParametric = Nothing
            '***
            '*** Set the face dimension.
            '***
            Dim dFaceDimension As Double = 4.0
            ' Existing members write their face dimensions into AutoGenerateOffsets before the
            ' offsets are read. A member that exists therefore overrides the stored offset for its
            ' side; with no member, the stored offset is used.
            Select Case cComponent.ComponentLocation
                Case ComponentLocations.LeftHead, ComponentLocations.Head, ComponentLocations.RightHead
                    If HeadRail IsNot Nothing Then
                        HeadRail.RequestDefaultFaceDimensionIfNotSet()
                        AutoGenerateOffsets.TopOffset = HeadRail.FaceDimension
                    End If
                Case ComponentLocations.LeftSill, ComponentLocations.Sill, ComponentLocations.RightSill
                    If SillRail IsNot Nothing Then
                        SillRail.RequestDefaultFaceDimensionIfNotSet()
                        AutoGenerateOffsets.BottomOffset = SillRail.FaceDimension
                    End If
                Case ComponentLocations.LeftSide
                    If LeftStile IsNot Nothing Then
                        LeftStile.RequestDefaultFaceDimensionIfNotSet()
                        AutoGenerateOffsets.LeftSideOffset = LeftStile.FaceDimension
                    End If
                Case ComponentLocations.RightSide
                    If RightStile IsNot Nothing Then
                        RightStile.RequestDefaultFaceDimensionIfNotSet()
                        AutoGenerateOffsets.RightSideOffset = RightStile.FaceDimension
                    End If
            End Select
            Select Case cComponent.ComponentLocation
                Case ComponentLocations.LeftHead, ComponentLocations.Head, ComponentLocations.RightHead
                    dFaceDimension = AutoGenerateOffsets.TopOffset
                Case ComponentLocations.LeftSill, ComponentLocations.Sill, ComponentLocations.RightSill
                    dFaceDimension = AutoGenerateOffsets.BottomOffset
                Case ComponentLocations.LeftSide
                    dFaceDimension = AutoGenerateOffsets.LeftSideOffset
                Case ComponentLocations.RightSide
                    dFaceDimension = AutoGenerateOffsets.RightSideOffset
            End Select
            ' Only line, vector and radius components produce a member. Any other type leaves adp
            ' as Nothing, and nothing is recorded for it.
            Select Case cComponent.ComponentType
                Case ComponentTypes.Line, ComponentTypes.Vector
                    Dim ldCurrentComponent = CType(cComponent, LineComponent)
                    '***
                    '*** If it's a standard rail, add the offset.
                    '***
                    If cComponent.StartPoint.X = cComponent.EndPoint.X Then
                        ' A vertical component becomes a stile and a horizontal one a rail. A
                        ' sloped one also becomes a rail but goes into a separate list so it can
                        ' be told apart later.
                        adp = New StileAndRailStile
                    ElseIf cComponent.StartPoint.Y = cComponent.EndPoint.Y Then
                        adp = New StileAndRailRail
                    Else
                        adp = New StileAndRailRail
                    End If
                    Dim vcOrigVector = ldCurrentComponent.GetVector
                    Dim vcOffestVector = New VectorComponent
                    ' The offset has the face dimension as its magnitude and points a quarter turn
                    ' clockwise (direction minus π/2) from the component, so the side the member
                    ' grows on follows the component's direction. Example: a face of 4 gives a
                    ' parallel edge 4 away.
                    vcOffestVector.GenerateFromMagnitudeAndDirection(dFaceDimension, vcOrigVector.Direction - (Math.PI / 2))
                    ' The four lines form a closed quadrilateral: along the component, across to
                    ' the offset end, back along the offset edge, and across to the start.
                    adp.Components.Add(New LineComponent(ldCurrentComponent.StartPoint, ldCurrentComponent.EndPoint, False))
                    adp.Components.Add(New LineComponent(adp.Components(adp.Components.Count - 1).EndPoint, _
                                                       vcOffestVector.GetDestinationPoint(ldCurrentComponent.EndPoint), False))
                    adp.Components.Add(New LineComponent(adp.Components(adp.Components.Count - 1).EndPoint, _
                                                       vcOffestVector.GetDestinationPoint(ldCurrentComponent.StartPoint), False))
                    adp.Components.Add(New LineComponent(adp.Components(adp.Components.Count - 1).EndPoint, _
                                                       ldCurrentComponent.StartPoint, False))
                    adp.RecalcuatePropertiesFromComponents()
                    ' The same vertical and horizontal tests sort the new member into stiles,
                    ' horizontal rails or angled rails.
                    If cComponent.StartPoint.X = cComponent.EndPoint.X Then
                        slGeneratedStiles.Add(CType(adp, StileAndRailStile))
                    ElseIf cComponent.StartPoint.Y = cComponent.EndPoint.Y Then
                        rlHorizontalParametrics.Add(CType(adp, StileAndRailRail))
                    Else
                        rlGeneratedRails.Add(CType(adp, StileAndRailRail))
                    End If
                Case ComponentTypes.Radius
                    '***
                    '*** Always assume the inner top of the arch is the master so to add the offset we will
                    '*** have to draw one more arch.
                    '***
                    Dim radCurrentComponent = CType(cComponent, RadiusComponent)
                    ' Head and sill arcs become rails and arcs at any other location become
                    ' stiles. For a head or sill arc, a positive SweepAngle sets bReverseOrder,
                    ' which puts the companion arc one face dimension outside the original radius
                    ' instead of inside.
                    Dim bReverseOrder = False
                    Select Case radCurrentComponent.ComponentLocation
                        Case ComponentLocations.LeftHead, ComponentLocations.Head, ComponentLocations.RightHead
                            adp = New StileAndRailRail
                            If radCurrentComponent.SweepAngle > 0 Then
                                bReverseOrder = True
                            End If
                        Case ComponentLocations.LeftSill, ComponentLocations.Sill, ComponentLocations.RightSill
                            adp = New StileAndRailRail
                            If radCurrentComponent.SweepAngle > 0 Then
                                bReverseOrder = True
                            End If
                        Case Else
                            adp = New StileAndRailStile
                    End Select
                    ' These empty components are replaced in the location cases below. For an arc
                    ' at a side location neither case applies, so the outline is built from these
                    ' defaults.
                    Dim radNewHeadLeftRail = New RadiusComponent
                    Dim radNewSill = New RadiusComponent
                    Dim lnTopToSill = New LineComponent
                    Dim lnBottomToSill = New LineComponent
                    Select Case radCurrentComponent.ComponentLocation
                        Case ComponentLocations.LeftHead, ComponentLocations.Head, ComponentLocations.RightHead
                            radNewHeadLeftRail = New RadiusComponent(radCurrentComponent.Radius, radCurrentComponent.CenterPoint, radCurrentComponent.StartAngle, radCurrentComponent.EndAngle, ComponentLocations.Head)
                            lnTopToSill.ComponentLocation = ComponentLocations.LeftSide
                            ' Two vertical guide lines, through the head arc's start and end
                            ' points and reaching 100 above and below them, are used to trim the
                            ' companion arc.
                            lnTopToSill.StartPoint = New PointD(radNewHeadLeftRail.StartPoint.X, radNewHeadLeftRail.StartPoint.Y + 100)
                            lnTopToSill.EndPoint = New PointD(radNewHeadLeftRail.StartPoint.X, radNewHeadLeftRail.StartPoint.Y - 100)
                            lnBottomToSill.ComponentLocation = ComponentLocations.RightSide
                            lnBottomToSill.StartPoint = New PointD(radNewHeadLeftRail.EndPoint.X, radNewHeadLeftRail.EndPoint.Y + 100)
                            lnBottomToSill.EndPoint = New PointD(radNewHeadLeftRail.EndPoint.X, radNewHeadLeftRail.EndPoint.Y - 100)
                            If bReverseOrder Then
                                '***
                                '*** Create the new sill rail and align its end angle with the top one.
                                '***
                                radNewSill = New RadiusComponent(radCurrentComponent.Radius + dFaceDimension, radCurrentComponent.CenterPoint, Math.PI, Math.PI * 2, ComponentLocations.Sill)
                                ' In the reversed case the companion starts as a half circle from
                                ' π to 2π with radius plus the face. StartAngle is set to the
                                ' direction from the centre to its crossing with the guide at the
                                ' head arc's end point, and EndAngle to its crossing with the
                                ' guide at the start point. With several crossings the last one
                                ' wins; with none, the half-circle angle stays.
                                For Each pdIntersect As PointD In radNewSill.GetIntersectionPoints(lnBottomToSill)
                                    Dim vcVectorToIntersect = New VectorComponent
                                    vcVectorToIntersect.GenerateFromStartPointEndPoint(radNewHeadLeftRail.CenterPoint, pdIntersect)
                                    radNewSill.StartAngle = vcVectorToIntersect.Direction
                                Next

                                For Each pdIntersect As PointD In radNewSill.GetIntersectionPoints(lnTopToSill)
                                    Dim vcVectorToIntersect = New VectorComponent
                                    vcVectorToIntersect.GenerateFromStartPointEndPoint(radNewHeadLeftRail.CenterPoint, pdIntersect)
                                    radNewSill.EndAngle = vcVectorToIntersect.Direction
                                Next
                                ' Exit Select skips the non-reversed construction below.
                                Exit Select
                            End If
                            ' Otherwise the companion starts as a half circle from 0 to π with
                            ' radius less the face and is trimmed against the same guides.
                            radNewSill = New RadiusComponent(radCurrentComponent.Radius - dFaceDimension, radCurrentComponent.CenterPoint, 0, Math.PI, ComponentLocations.Sill)
                            For Each pdIntersect As PointD In radNewSill.GetIntersectionPoints(lnBottomToSill)
                                Dim vcVectorToIntersect = New VectorComponent
                                vcVectorToIntersect.GenerateFromStartPointEndPoint(radNewHeadLeftRail.CenterPoint, pdIntersect)
                                radNewSill.StartAngle = vcVectorToIntersect.Direction
                            Next

                            For Each pdIntersect As PointD In radNewSill.GetIntersectionPoints(lnTopToSill)
                                Dim vcVectorToIntersect = New VectorComponent
                                vcVectorToIntersect.GenerateFromStartPointEndPoint(radNewHeadLeftRail.CenterPoint, pdIntersect)
                                radNewSill.EndAngle = vcVectorToIntersect.Direction
                            Next
                        Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                            ' A sill arc keeps its own geometry and gets a head companion whose
                            ' radius is the face larger when reversed or the face smaller
                            ' otherwise, with start and end angles swapped.
                            radNewSill = New RadiusComponent(radCurrentComponent.Radius, radCurrentComponent.CenterPoint, radCurrentComponent.StartAngle, radCurrentComponent.EndAngle, ComponentLocations.Sill)
                            If bReverseOrder Then
                                radNewHeadLeftRail = New RadiusComponent(radCurrentComponent.Radius + dFaceDimension, radCurrentComponent.CenterPoint, radCurrentComponent.EndAngle, radCurrentComponent.StartAngle, ComponentLocations.Head)
                            Else
                                radNewHeadLeftRail = New RadiusComponent(radCurrentComponent.Radius - dFaceDimension, radCurrentComponent.CenterPoint, radCurrentComponent.EndAngle, radCurrentComponent.StartAngle, ComponentLocations.Head)
                            End If
                    End Select
                    ' The outline runs from the sill arc's end up to the head arc's start, along
                    ' the head arc, down to the sill arc's start, and along the sill arc to close
                    ' the loop.
                    adp.Components.Add(New LineComponent(radNewSill.EndPoint, radNewHeadLeftRail.StartPoint, ComponentLocations.LeftSide, False))
                    adp.Components.Add(radNewHeadLeftRail)
                    adp.Components.Add(New LineComponent(radNewHeadLeftRail.EndPoint, radNewSill.StartPoint, ComponentLocations.RightSide, False))
                    adp.Components.Add(radNewSill)
                    adp.RecalcuatePropertiesFromComponents()
                    ' Arc members are given their face dimension after their properties are
                    ' recomputed from the components; line members are not given one here.
                    adp.FaceDimension = dFaceDimension
                    If TypeOf adp Is StileAndRailStile Then
                        slGeneratedStiles.Add(CType(adp, StileAndRailStile))
                    Else
                        rlGeneratedRails.Add(CType(adp, StileAndRailRail))
                    End If
            End Select

            If Not IsNothing(adp) Then
                '***
                '*** Save off the componennts
                '***
                Select Case cComponent.ComponentLocation
                    Case ComponentLocations.LeftHead, ComponentLocations.Head, ComponentLocations.RightHead
                        If ldcAngeledParametrics.ContainsKey(ComponentLocations.Head) = False Then
                            ldcAngeledParametrics.Add(ComponentLocations.Head, adp)
                        End If
                    Case ComponentLocations.LeftSill, ComponentLocations.Sill, ComponentLocations.RightSill
                        If ldcAngeledParametrics.ContainsKey(ComponentLocations.Sill) = False Then
                            ldcAngeledParametrics.Add(ComponentLocations.Sill, adp)
                        End If
                    Case ComponentLocations.LeftSide
                        If ldcAngeledParametrics.ContainsKey(ComponentLocations.LeftSide) = False Then
                            ldcAngeledParametrics.Add(ComponentLocations.LeftSide, adp)
                        End If
                    Case ComponentLocations.RightSide
                        If ldcAngeledParametrics.ContainsKey(ComponentLocations.RightSide) = False Then
                            ldcAngeledParametrics.Add(ComponentLocations.RightSide, adp)
                        End If
                    Case Else

                End Select
            End If
        Next

        ' Each generated stile is stretched 100 past both ends, recalculated and intersected with
        ' the slab, then used to carve every horizontal and angled rail so the rails stop at it. A
        ' later stile carves rails already carved by an earlier one.
        For Each stileAdp As StileAndRailStile In slGeneratedStiles
            With stileAdp
                .StartY = .StartY - 100
                .Height = .Height + 200
            End With
            stileAdp.Recalculate()
            ' When the intersection or a carve returns Nothing, that object keeps its uncut
            ' geometry.
            Dim adpIntersect As AAdvacnedDrawingParametric = stileAdp.GetIntersectionObject(Me)
            If adpIntersect IsNot Nothing Then
                stileAdp.SimpleCopyFromExisting(adpIntersect)
            End If
            For Each horzAdp As StileAndRailRail In rlHorizontalParametrics
                Dim horzIntersect = horzAdp.GetCarvedObject(stileAdp)
                If horzIntersect IsNot Nothing Then
                    horzAdp.SimpleCopyFromExisting(horzIntersect)
                End If
            Next
            For Each horzAdp As StileAndRailRail In rlGeneratedRails
                Dim horzIntersect = horzAdp.GetCarvedObject(stileAdp)
                If horzIntersect IsNot Nothing Then
                    horzAdp.SimpleCopyFromExisting(horzIntersect)
                End If
            Next
        Next

        '***
        '*** Store the generated values, convert these to stile and rail rail versions.
        '***
        Dim rlCombinedRailList = New List(Of StileAndRailRail)
        ' Horizontal rails are stored ahead of angled ones in GeneratedRails.
        rlCombinedRailList.AddRange(rlHorizontalParametrics)
        rlCombinedRailList.AddRange(rlGeneratedRails)
        GeneratedRails = rlCombinedRailList.ToArray
        GeneratedStiles = slGeneratedStiles.ToArray

        '***
        '*** Set the final actual parametrics with the angled versions.
        '***
        If ldcAngeledParametrics.ContainsKey(ComponentLocations.Head) Then
            ' The stored offset replaces the generated member's face dimension. When the slab has
            ' no head rail, the generated object itself becomes HeadRail, so the same instance is
            ' then held both here and in GeneratedRails; otherwise its geometry is copied and
            ' OriginalShape updated to match.
            ldcAngeledParametrics(ComponentLocations.Head).FaceDimension = AutoGenerateOffsets.TopOffset
            If IsNothing(HeadRail) Then
                HeadRail = CType(ldcAngeledParametrics(ComponentLocations.Head), StileAndRailRail)
            Else
                HeadRail.SimpleCopyFromExisting(ldcAngeledParametrics(ComponentLocations.Head))
                HeadRail.OriginalShape = HeadRail.Shape
            End If
        End If
        If ldcAngeledParametrics.ContainsKey(ComponentLocations.Sill) Then
            ldcAngeledParametrics(ComponentLocations.Sill).FaceDimension = AutoGenerateOffsets.BottomOffset
            If IsNothing(SillRail) Then
                SillRail = CType(ldcAngeledParametrics(ComponentLocations.Sill), StileAndRailRail)
            Else
                SillRail.SimpleCopyFromExisting(ldcAngeledParametrics(ComponentLocations.Sill))
                SillRail.OriginalShape = SillRail.Shape
            End If
        End If
        ' The stiles follow the same rule as the rails, except that OriginalShape is not updated.
        If ldcAngeledParametrics.ContainsKey(ComponentLocations.LeftSide) Then
            ldcAngeledParametrics(ComponentLocations.LeftSide).FaceDimension = AutoGenerateOffsets.LeftSideOffset
            If IsNothing(LeftStile) Then
                LeftStile = CType(ldcAngeledParametrics(ComponentLocations.LeftSide), StileAndRailStile)
            Else
                LeftStile.SimpleCopyFromExisting(ldcAngeledParametrics(ComponentLocations.LeftSide))
            End If
        End If
        If ldcAngeledParametrics.ContainsKey(ComponentLocations.RightSide) Then
            ldcAngeledParametrics(ComponentLocations.RightSide).FaceDimension = AutoGenerateOffsets.RightSideOffset
            If IsNothing(RightStile) Then
                RightStile = CType(ldcAngeledParametrics(ComponentLocations.RightSide), StileAndRailStile)
            Else
                RightStile.SimpleCopyFromExisting(ldcAngeledParametrics(ComponentLocations.RightSide))
            End If
        End If
        ' The opening is the result of GenerateOffsetShape with AutoGenerateOffsets. Its parent
        ' links are set only when the opening is created here.
        If IsNothing(OpeningConfiguration) Then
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

#End Region

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Gets the parent door system of this slab by grabbing the door parent of this slab and getting its
    ''' door system.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetParentDoorSystem() As StileAndRailDoorSystem
        ' Returns Nothing when the slab has no parent door; otherwise the door's own lookup
        ' decides.
        If Not IsNothing(ParentDoor) Then
            Return ParentDoor.GetParentDoorSystem
        End If
        Return Nothing
    End Function
#End Region

#Region " AAdvacnedDrawingParametric Method Overrides "
    ''' <summary>
    ''' This fixed type is what other parametrics see as LastRecalculationSource.Type; Recalculate
    ''' here tests the corresponding stile and rail values.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRSlab
        End Get
    End Property
    Public Overrides ReadOnly Property SubUnitType() As WeltaRia.SubUnitTypes
        Get
            Return SubUnitTypes.Leaf
        End Get
    End Property
    ''' <summary>
    ''' Recalculates this parametric component and broadcasts a recalculate change to all other
    ''' child and parent parametrics utilizing this one in their construction.
    ''' </summary>
    ''' <param name="RecalculationSource">Indicates that 'Me' is the parametric that initiated the recalculation.</param>
    ''' <param name="LastRecalculationSource">The AdvancedDrawingParametric that initiated the recalculation of Me.</param>
    ''' <param name="RecalculationDirection">The direction of this recalculation.</param>
    ''' <remarks></remarks>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal LastRecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal RecalculationDirection As RecalculationDirections)
        ' When history is enabled, a log entry is added before anything is recalculated.
        If HistoryEnabled Then
            AddPkLogEntry(CreatePkLogEntry(Me.GetType.Name.ToString, ReportSubUnitInfo, "Recalculate"))
        End If
        ' The base recalculation runs first, so the member routines read the slab's properties as
        ' the base class leaves them.
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        ' AutoGenerateFromShape selects between the shape-driven standard routines and the
        ' outline-offset AutoRecalculate. Adorners are recalculated after either one.
        If AutoGenerateFromShape = False Then
            StandardRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        Else
            AutoRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
        RecalculateAdorners()

        ' Only a FromChild recalculation whose last source is a stile or rail, on a slab whose
        ' door has a door system, triggers the door system's Recalculate. Other directions and
        ' sources stop at this slab. The test reads LastRecalculationSource.Type, so a FromChild
        ' call needs a non-Nothing source.
        If RecalculationDirection = RecalculationDirections.FromChild AndAlso _
            (LastRecalculationSource.Type = AdvancedDrawingParametricTypes.SnRStile OrElse _
             LastRecalculationSource.Type = AdvancedDrawingParametricTypes.SnRRail) AndAlso _
             Not IsNothing(ParentDoor) AndAlso Not IsNothing(ParentDoor.ParentDoorSystem) Then
            '***
            '*** Resize the components so that all slabs are the same size.
            '***
            ParentDoor.ParentDoorSystem.Recalculate()
        End If

        ' OnRecalculated is raised last, after the members and any door-system pass.
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub
    ''' <summary>
    ''' Used for the drawing of Dimension Report and Vertex Display Layers.
    ''' </summary>
    ''' <param name="oALLayers">ByRef Parameter that returns ALL drawing layers onto which the dimension 
    ''' drawing layers have been placed.  This is important in order to eliminate inadvertant 
    ''' crossover of graphics from different objects onto the same layer.</param>
    ''' <returns>ArrayList filled with objects of Type LayerDefinition.</returns>
    ''' <remarks>The role of this method is for an object to pass back the definitions of all drawing layers
    ''' needed to draw the Dimension Report and Vertex Display Layers to a COMMitted RenderControl.  
    ''' For each drawing layer needed, a LayerDefinition object must be instansiated and 
    ''' populated with unique drawing layer Name, default LayerColor, and a LayerDrawOrder.</remarks>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        ' Layers come from the base class first. Then, when DrawChildrenParametrics is set, each
        ' member that exists and is valid for drawing adds its layers in this order: left stile,
        ' right stile, head, sill, opening, generated rails, generated stiles.
        Dim alLayers As New ArrayList
        alLayers.AddRange(MyBase.DrawMeLayers(oALLayers))
        If DrawChildrenParametrics Then
            If Not IsNothing(LeftStile) AndAlso LeftStile.ValidForDrawing Then
                alLayers.AddRange(LeftStile.DrawMeLayers(oALLayers))
            End If
            If Not IsNothing(RightStile) AndAlso RightStile.ValidForDrawing Then
                alLayers.AddRange(RightStile.DrawMeLayers(oALLayers))
            End If
            If Not IsNothing(HeadRail) AndAlso HeadRail.ValidForDrawing Then
                alLayers.AddRange(HeadRail.DrawMeLayers(oALLayers))
            End If
            If Not IsNothing(SillRail) AndAlso SillRail.ValidForDrawing Then
                alLayers.AddRange(SillRail.DrawMeLayers(oALLayers))
            End If
            If Not IsNothing(OpeningConfiguration) AndAlso OpeningConfiguration.ValidForDrawing Then
                alLayers.AddRange(OpeningConfiguration.DrawMeLayers(oALLayers))
            End If
            If Not IsNothing(GeneratedRails) AndAlso GeneratedRails.Length > 0 Then
                For Each adpR As StileAndRailRail In GeneratedRails
                    If adpR.ValidForDrawing Then
                        alLayers.AddRange(adpR.DrawMeLayers(oALLayers))
                    End If
                Next
            End If
            If Not IsNothing(GeneratedStiles) AndAlso GeneratedStiles.Length > 0 Then
                For Each adpS As StileAndRailStile In GeneratedStiles
                    If adpS.ValidForDrawing Then
                        alLayers.AddRange(adpS.DrawMeLayers(oALLayers))
                    End If
                Next
            End If
        End If
        Return alLayers
    End Function
    ''' <summary>
    ''' Used for the breakout of the subunit into components.
    ''' </summary>
    ''' <param name="XLocation">A double used to set where the components will be drawn.</param>
    ''' <param name="YLocation">A double used to set where the components will be drawn.</param>
    ''' <param name="DrawReporting">A bool used to change if the component breakout will be drawn,
    ''' or just positions determined.</param>
    ''' <param name="ReportingSettings">A growth parameter, set through the reporting configuration.</param>
    ''' <returns>An arraylist of the layers that have been most recently be created.</returns>
    ''' <remarks></remarks>
    Public Overrides Function DrawComponentBreakout( _
                                            ByRef XLocation As Double, _
                                            ByRef YLocation As Double, _
                                            ByVal DrawReporting As Boolean, _
                                            ByVal ReportingSettings As StandardDimensionReportingLocations) _
                                            As System.Collections.ArrayList

        ' The breakout draws a copy of the slab, so translating it leaves this slab in place;
        ' adorners are cleared on the copy only.
        Dim alLayers As New ArrayList
        Dim AdpToDraw As New StileAndRailSlab

        AdpToDraw.CopyFromExisting(Me)
        AdpToDraw.Adorners.Clear()
        ' The copy is moved so that its start point lands at (XLocation, YLocation).
        AdpToDraw.Translate(New PointD(AdpToDraw.StartX, AdpToDraw.StartY), New PointD(XLocation, YLocation))
        alLayers.AddRange(AdpToDraw.DrawMeLayers(Nothing))
        ' Members are stacked in a column to the right of the slab: X advances by the slab width
        ' plus 5, and before each member Y drops by that member's height plus 5. Example: slab
        ' width 36 at X 10 puts members at X 51; from Y 100, a head rail 4 high is drawn at Y 91.
        XLocation += AdpToDraw.Width + 5

        If Not IsNothing(AdpToDraw.HeadRail) Then
            YLocation -= AdpToDraw.HeadRail.Height + 5
            ' XLocation and YLocation are passed ByRef, so a member's own breakout may move them
            ' further before the next member is drawn.
            alLayers.AddRange(AdpToDraw.HeadRail.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        If Not IsNothing(AdpToDraw.SillRail) Then
            YLocation -= AdpToDraw.SillRail.Height + 5
            alLayers.AddRange(AdpToDraw.SillRail.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        If Not IsNothing(AdpToDraw.LeftStile) Then
            YLocation -= AdpToDraw.LeftStile.Height + 5
            alLayers.AddRange(AdpToDraw.LeftStile.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        If Not IsNothing(AdpToDraw.RightStile) Then
            YLocation -= AdpToDraw.RightStile.Height + 5
            alLayers.AddRange(AdpToDraw.RightStile.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        If Not IsNothing(AdpToDraw.GeneratedRails) Then
            Dim radRailToDraw As StileAndRailRail
            For Each radRailToDraw In AdpToDraw.GeneratedRails
                YLocation -= radRailToDraw.Height + 5
                alLayers.AddRange(radRailToDraw.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
            Next
        End If

        If Not IsNothing(AdpToDraw.GeneratedStiles) Then
            Dim stsStileToDraw As StileAndRailStile
            For Each stsStileToDraw In AdpToDraw.GeneratedStiles
                YLocation -= stsStileToDraw.Height + 5
                alLayers.AddRange(stsStileToDraw.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
            Next
        End If

        If Not IsNothing(AdpToDraw.OpeningConfiguration) Then
            YLocation -= AdpToDraw.OpeningConfiguration.Height + 5
            alLayers.AddRange(AdpToDraw.OpeningConfiguration.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If
        ' X is restored to the slab's column, while Y stays below the last member so the caller
        ' continues underneath.
        XLocation -= AdpToDraw.Width + 5
        If DrawReporting = True Then
            alLayers.AddRange(AdpToDraw.DrawDimensionReports(ReportingSettings))
        End If

        Return alLayers
    End Function
    ''' <summary>
    ''' Copies all properties and subpropeties of the passed object to this one.
    ''' </summary>
    ''' <param name="SourceObject">The parametric to copy.</param>
    ''' <remarks>Use the default copy method of Me.Clone and use the instantiated
    ''' copy method of this parametrics property list one by one.</remarks>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        ' Base properties are copied first. The member copies below run only when the source is a
        ' StileAndRailSlab.
        MyBase.CopyFromExisting(SourceObject)
        Dim asSolid As StileAndRailSlab = TryCast(SourceObject, StileAndRailSlab)
        If Not asSolid Is Nothing Then

            ' Each member is cloned rather than shared, and its ParentSlab is pointed at this
            ' slab. A member that is missing in the source is cleared here.
            If Not IsNothing(asSolid.oHeadRail) Then
                oHeadRail = CType(asSolid.oHeadRail.Clone, StileAndRailRail)
                oHeadRail.ParentSlab = Me
            Else
                oHeadRail = Nothing
            End If
            If Not IsNothing(asSolid.oSillRail) Then
                oSillRail = CType(asSolid.oSillRail.Clone, StileAndRailRail)
                oSillRail.ParentSlab = Me
            Else
                oSillRail = Nothing
            End If
            If Not IsNothing(asSolid.oLeftStile) Then
                oLeftStile = CType(asSolid.oLeftStile.Clone, StileAndRailStile)
                oLeftStile.ParentSlab = Me
            Else
                oLeftStile = Nothing
            End If
            If Not IsNothing(asSolid.oRightStile) Then
                oRightStile = CType(asSolid.oRightStile.Clone, StileAndRailStile)
                oRightStile.ParentSlab = Me
            Else
                oRightStile = Nothing
            End If
            If Not IsNothing(asSolid.oOpeningConfiguration) Then
                oOpeningConfiguration = CType(asSolid.oOpeningConfiguration.Clone, SnRConfigurationPanelParametric)
                oOpeningConfiguration.ParentSlab = Me
            Else
                oOpeningConfiguration = Nothing
            End If
            ' The generated arrays are rebuilt from clones, element by element, and their
            ' ParentSlab is not reassigned here. ParentDoor and AutoGenerateOffsets are not
            ' touched by this method.
            bAutoGenerateFromShape = asSolid.bAutoGenerateFromShape
            If Not IsNothing(asSolid.oGeneratedRails) Then
                Dim rlTemp As List(Of StileAndRailRail) = New List(Of StileAndRailRail)
                For Each adpR As StileAndRailRail In asSolid.oGeneratedRails
                    rlTemp.Add(CType(adpR.Clone, StileAndRailRail))
                Next
                oGeneratedRails = rlTemp.ToArray
            Else
                oGeneratedRails = Nothing
            End If
            If Not IsNothing(asSolid.oGeneratedStiles) Then
                Dim slTemp As List(Of StileAndRailStile) = New List(Of StileAndRailStile)
                For Each adpS As StileAndRailStile In asSolid.oGeneratedStiles
                    slTemp.Add(CType(adpS.Clone, StileAndRailStile))
                Next
                oGeneratedStiles = slTemp.ToArray
            Else
                oGeneratedStiles = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gets a new uninstantiated version of this object type.
    ''' </summary>
    ''' <returns>A new AdvancedParametric classed componenet.</returns>
    ''' <remarks>Used by the Clone method to create the correct type of object
    ''' without reflection.  This method is required for every AdvancedDrawingParametric
    ''' object, including customer defined components.</remarks>
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        ' Clone uses this to obtain a blank slab, so the constructor's layer settings apply to
        ' each clone before copying.
        Return New StileAndRailSlab
    End Function
    ''' <summary>
    ''' All inherited classes should implement this routine to append any properties
    ''' that are not supported by the base Serialize function.  The appended name value
    ''' pairs will automatically be wrapped in the node called "CustomProperties".
    ''' </summary>
    ''' <param name="Writer">The XmlWriter that represents the parametric's xml serialization stream.</param>
    ''' <param name="ForStandard">If true, then the XML String is to be created for standard tracking purposes, and
    ''' certain values may not need to be serialized.  In this case, the actual FoundStandardValue can be 
    ''' seen in the Tolerance setting.</param>
    ''' <param name="ForHashCode">If true, the serialization will be used for generating the Hashcode of the parametric.  
    ''' the need for certain properties may not be necessary.</param>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        ' Base properties are written first. Each existing member is written inside its own
        ' element, with its serialization inserted raw; a missing member produces no element.
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        ' A new slab serves as the default reference, and values equal to its defaults are
        ' omitted.
        Dim oADP As New StileAndRailSlab
        If Not IsNothing(oHeadRail) Then
            Writer.WriteStartElement("HeadRail")
            Writer.WriteRaw(oHeadRail.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
        If Not IsNothing(oSillRail) Then
            Writer.WriteStartElement("SillRail")
            Writer.WriteRaw(oSillRail.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
        If Not IsNothing(oLeftStile) Then
            Writer.WriteStartElement("LeftStile")
            Writer.WriteRaw(oLeftStile.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
        If Not IsNothing(oRightStile) Then
            Writer.WriteStartElement("RightStile")
            Writer.WriteRaw(oRightStile.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
        If Not IsNothing(oOpeningConfiguration) Then
            Writer.WriteStartElement("OpeningConfiguration")
            Writer.WriteRaw(oOpeningConfiguration.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        ' AutoGenerateFromShape is written only when it differs from a new slab's value, which is
        ' False.
        If bAutoGenerateFromShape <> oADP.bAutoGenerateFromShape Then
            Writer.WriteStartElement("AutoGenerateFromShape")
            Writer.WriteAttributeString(SerializationAttributeValue, bAutoGenerateFromShape.ToString)
            Writer.WriteEndElement()
        End If
        ' The GeneratedRails and GeneratedStiles elements are written even when empty. Their
        ' children are the raw serializations of the array elements, in order.
        Writer.WriteStartElement("GeneratedRails")
        If Not IsNothing(oGeneratedRails) Then
            For Each adpR As StileAndRailRail In oGeneratedRails
                Writer.WriteRaw(adpR.GetSerialization(ForStandard, ForHashCode))
            Next
        End If
        Writer.WriteEndElement()
        Writer.WriteStartElement("GeneratedStiles")
        If Not IsNothing(oGeneratedStiles) Then
            For Each adps As StileAndRailStile In oGeneratedStiles
                Writer.WriteRaw(adps.GetSerialization(ForStandard, ForHashCode))
            Next
        End If
        Writer.WriteEndElement()
        ' Offsets are written as a string attribute only when they differ from a new slab's
        ' offsets; loading reads them back with OffsetSettings.Parse.
        If oAutoGenerateOffsets <> oADP.oAutoGenerateOffsets Then
            Writer.WriteStartElement("AutoGenerateOffsets")
            Writer.WriteAttributeString(SerializationAttributeValue, oAutoGenerateOffsets.ToString)
            Writer.WriteEndElement()
        End If
    End Sub
    ''' <summary>
    ''' All inherited classes should implement this routine to parse any 
    ''' property nodes that are not supported by the base Deserialize function.
    ''' </summary>
    ''' <param name="SourceNode">The Xml Node that represents the property to be parsed.</param>
    ''' <param name="FoundStandardValue">All custom properties have their StandardOrderValue written into 
    ''' the file in the attribute value.  This value corresponds to the a DWGStandardSettings Value.  If this
    ''' values is present, the FoundStandardValue parameter will contain the associated string value of this setting.</param>
    ''' <param name="CheckPKUpdate">If true, an 'xKeySizeUpdate' value will be present in the PK file and it's
    ''' value must be interrogated and parsed into one or more different DWGStandardSetting values.</param>
    ''' <returns>A string containing any messages that should be logged related to the deserialization of this 
    ''' XML String.</returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        ' Each element loads into the existing member if there is one, otherwise into a new one.
        ' Parents are set before LoadSerialization, and the member is read from the element's
        ' first child.
        Dim Result As String = ""
        Select Case SourceNode.Name
            Case "HeadRail"
                If IsNothing(oHeadRail) Then
                    oHeadRail = New StileAndRailRail
                End If
                oHeadRail.ParentSlab = Me
                oHeadRail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case "SillRail"
                If IsNothing(oSillRail) Then
                    oSillRail = New StileAndRailRail
                End If
                oSillRail.ParentSlab = Me
                oSillRail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case "LeftStile"
                If IsNothing(oLeftStile) Then
                    oLeftStile = New StileAndRailStile
                End If
                oLeftStile.ParentSlab = Me
                oLeftStile.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case "RightStile"
                If IsNothing(oRightStile) Then
                    oRightStile = New StileAndRailStile
                End If
                oRightStile.ParentSlab = Me
                oRightStile.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case "OpeningConfiguration"
                If IsNothing(oOpeningConfiguration) Then
                    oOpeningConfiguration = New SnRConfigurationPanelParametric
                End If
                oOpeningConfiguration.ParentParametric = Me
                oOpeningConfiguration.ParentSlab = Me
                oOpeningConfiguration.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case "AutoGenerateFromShape"
                ' An empty FoundStandardValue leaves the flag unchanged.
                If FoundStandardValue.Length > 0 Then
                    bAutoGenerateFromShape = Boolean.Parse(FoundStandardValue)
                End If
            ' Each child node becomes one new rail with this slab as ParentSlab, and its load
            ' messages are appended to the result. An element with no children leaves the current
            ' array in place.
            Case "GeneratedRails"
                Dim rlTemp As New List(Of StileAndRailRail)
                For Each nNode As Xml.XmlNode In SourceNode.ChildNodes
                    Dim adpR As New StileAndRailRail
                    adpR.ParentSlab = Me
                    Result &= adpR.LoadSerialization(nNode, CheckPKUpdate)
                    rlTemp.Add(adpR)
                Next
                If rlTemp.Count > 0 Then
                    oGeneratedRails = rlTemp.ToArray
                End If
            Case "GeneratedStiles"
                Dim slTemp As New List(Of StileAndRailStile)
                For Each nNode As Xml.XmlNode In SourceNode.ChildNodes
                    Dim adpS As New StileAndRailStile
                    adpS.ParentSlab = Me
                    Result &= adpS.LoadSerialization(nNode, CheckPKUpdate)
                    slTemp.Add(adpS)
                Next
                If slTemp.Count > 0 Then
                    oGeneratedStiles = slTemp.ToArray
                End If
            Case "AutoGenerateOffsets"
                If FoundStandardValue.Length > 0 Then
                    oAutoGenerateOffsets = OffsetSettings.Parse(FoundStandardValue)
                End If
            Case Else
                ' Element names not handled here go to the base class, and its message is
                ' appended.
                Result &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return Result
    End Function
    ''' <summary>
    ''' Gets this parametric's child parametric found.
    ''' </summary>
    ''' <param name="SearchRecursively">When TRUE, it Searches ALL child ADPs.</param>
    ''' <returns>Array of child ADPs that belong to this ADP.</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        ' The list starts with the base class's children and then adds the members in a fixed
        ' order. With SearchRecursively, each member is followed immediately by its own
        ' descendants, giving a depth-first order.
        Dim ctADPs As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        If Not IsNothing(oHeadRail) Then
            ctADPs.Add(oHeadRail)
            If SearchRecursively Then
                ctADPs.AddRange(oHeadRail.GetChildADPs(SearchRecursively))
            End If
        End If
        If Not IsNothing(oSillRail) Then
            ctADPs.Add(oSillRail)
            If SearchRecursively Then
                ctADPs.AddRange(oSillRail.GetChildADPs(SearchRecursively))
            End If
        End If
        If Not IsNothing(oLeftStile) Then
            ctADPs.Add(oLeftStile)
            If SearchRecursively Then
                ctADPs.AddRange(oLeftStile.GetChildADPs(SearchRecursively))
            End If
        End If
        If Not IsNothing(oRightStile) Then
            ctADPs.Add(oRightStile)
            If SearchRecursively Then
                ctADPs.AddRange(oRightStile.GetChildADPs(SearchRecursively))
            End If
        End If
        If Not IsNothing(oOpeningConfiguration) Then
            ctADPs.Add(oOpeningConfiguration)
            If SearchRecursively Then
                ctADPs.AddRange(oOpeningConfiguration.GetChildADPs(SearchRecursively))
            End If
        End If
        ' The generated rails and then the generated stiles come last, in array order.
        If Not IsNothing(oGeneratedRails) Then
            For Each adpR As StileAndRailRail In oGeneratedRails
                ctADPs.Add(adpR)
                If SearchRecursively Then
                    ctADPs.AddRange(adpR.GetChildADPs(SearchRecursively))
                End If
            Next
        End If
        If Not IsNothing(oGeneratedStiles) Then
            For Each adpS As StileAndRailStile In oGeneratedStiles
                ctADPs.Add(adpS)
                If SearchRecursively Then
                    ctADPs.AddRange(adpS.GetChildADPs(SearchRecursively))
                End If
            Next
        End If
        Return ctADPs.ToArray()
    End Function
#End Region

    Public Structure AvailableVertexMiteringPoints
        Dim SourceVertex As PointD
        Dim MiteringPoint As PointD
    End Structure

End Class
