' Copies, clones and builds offset outlines of drawing parametrics whose geometry is held as a
' list of line and radius (arc) components. CopyFromExisting first runs SimpleCopyFromExisting for
' the dimensions and the component list, then copies the settings, dictionaries and parent link.
' Clone pairs it with the overridable GetClonedInstance, so a derived type picks the instance and
' the base class fills it. GenerateUniformOffsetShape moves every component endpoint a fixed
' distance toward an origin point. GenerateOffsetShape shifts each component by the offset for its
' side, widens it into an extended line or a full circle, then trims it between its intersections
' with the previous and next components in list order, treating the list as a ring. Both offset
' methods build a new GeneralShapeParametric, recalculate its properties from the new components
' and set AssignedOffsetSettings on it.
Imports DorroTo
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
Imports WeltaRia
Imports WindowClassLibrary

''' <summary>
''' The parent of a advanced drawing parametric
''' </summary>
''' <remarks>
''' Added as part of PK1
''' <para>
'''     changed copyfromexisting to simplecopyfromexisting and added a new 
'''     copyfromexisting
''' </para>
''' </remarks>
Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Events"
#End Region

#Region "Methods"


    ''' <summary>
    ''' Copy an existing parametric into this one, like this
    ''' </summary>
    ''' <param name="SourceObject"></param>
    ''' <remarks>
    ''' </remarks>
    Public Sub CopyFromExisting(SourceObject As AAdvacnedDrawingParametric)
        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '  do these on the super class first so nothing magically copies into it
        '  from the Object we are copying form after we finish
        Me.SimpleCopyFromExisting(SourceObject)
        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Me.ID = SourceObject.ID
        ' These plain assignments run after SimpleCopyFromExisting, so they go on top of the
        ' geometry and components copied there; reference-typed values such as the offset,
        ' reporting and lookup settings are assigned straight from the source rather than rebuilt.
        Me.FaceLocationReferencePoint = SourceObject.FaceLocationReferencePoint
        Me.AutoCalculateShape = SourceObject.AutoCalculateShape
        Me.HoldSize = SourceObject.HoldSize
        Me.HoldLocation = SourceObject.HoldLocation
        Me.DrawParametric = SourceObject.DrawParametric
        Me.AutoGenerateComponenets = SourceObject.AutoGenerateComponenets
        Me.CloseShape = SourceObject.CloseShape
        Me.FillStyle = SourceObject.FillStyle
        Me.AssignedOffsetSettings = SourceObject.AssignedOffsetSettings
        Me.DimensionReportingSettings = SourceObject.DimensionReportingSettings
        Me.ShapeLookupList = SourceObject.ShapeLookupList
        Me.DrawChildrenParametrics = SourceObject.DrawChildrenParametrics
        Me.GeneralOrientation = SourceObject.GeneralOrientation
        Me.DrawOrder = SourceObject.DrawOrder
        ' DrawingSettings is filled through its own CopyFromExisting instead of being replaced, so
        ' this instance keeps its existing DrawingSettings object and that object must not be
        ' Nothing.
        Me.DrawingSettings.CopyFromExisting(SourceObject.DrawingSettings)
        ' Clearing first makes the key set match the source exactly and keeps Add from meeting a
        ' key this instance already held; each adorner value goes through Clone, so the copy gets
        ' its own adorner objects rather than the source's.
        Me.Adorners.Clear()
        For Each entry In SourceObject.Adorners
            Me.Adorners.Add(entry.Key, entry.Value.Clone)
        Next
        ' A source with no CalculationSpecifications leaves this instance's specifications as they
        ' were; otherwise they are copied into this instance's existing object, which must then
        ' not be Nothing.
        If Not IsNothing(SourceObject.CalculationSpecifications) Then Me.CalculationSpecifications.CopyFromExisting(SourceObject.CalculationSpecifications)
        ' A handler already set on this instance is kept; the source's handler is only taken over
        ' when this instance has none.
        If Me.DefaultPropertyRequestedEvent Is Nothing Then
            Me.DefaultPropertyRequestedEvent = SourceObject.DefaultPropertyRequestedEvent
        End If
        Me.SyncingEnabled = SourceObject.SyncingEnabled
        Me.RecalculationMethod = SourceObject.RecalculationMethod
        ' The three property maps are each emptied and refilled from the source, so afterwards
        ' they hold exactly the source's keys; unlike Adorners, no Clone call is made on the
        ' values.
        Me.PropertyToDimension.Clear()
        For Each entry In SourceObject.PropertyToDimension
            Me.PropertyToDimension.Add(entry.Key, entry.Value) ' we want to add Reference into it
        Next
        Me.PropertyToQuestion.Clear()
        For Each entry In SourceObject.PropertyToQuestion
            Me.PropertyToQuestion.Add(entry.Key, entry.Value) ' we want to add Reference into it
        Next
        Me.PropertyToOther.Clear()
        For Each entry In SourceObject.PropertyToOther
            Me.PropertyToOther.Add(entry.Key, entry.Value) ' we want to add Reference into it
        Next
        ' ParentADP is set last, so the copy points at the same parent as the source.
        Me.ParentADP = SourceObject.ParentADP
    End Sub

    ''' <summary>
    ''' Helper function for copying type properties that can be easily copied from type to type (not objects, ptrs just primitives and structures
    ''' </summary>
    ''' <param name="SourceObject"></param>
    ''' <remarks></remarks>
    Public Sub SimpleCopyFromExisting(SourceObject As AAdvacnedDrawingParametric)
        ' Only scalar dimensions, facing and shape go here, so this can run on its own when just
        ' geometry should match the source.
        Me.StartX = SourceObject.StartX
        Me.StartY = SourceObject.StartY
        Me.Facing = SourceObject.Facing
        Me.Width = SourceObject.Width
        Me.Height = SourceObject.Height
        Me.HeadLength = SourceObject.HeadLength
        Me.ShortSide = SourceObject.ShortSide
        Me.Radius = SourceObject.Radius
        Me.MajorRadius = SourceObject.MajorRadius
        Me.MinorRadius = SourceObject.MinorRadius
        Me.HeadRadius = SourceObject.HeadRadius
        Me.HeadMinorRadius = SourceObject.HeadMinorRadius
        Me.HeadMajorRadius = SourceObject.HeadMajorRadius
        Me.SillRadius = SourceObject.SillRadius
        Me.SillMinorRadius = SourceObject.SillMinorRadius
        Me.SillMajorRadius = SourceObject.SillMajorRadius
        Me.HorizontalDistance = SourceObject.HorizontalDistance
        Me.VerticalFaceDimension = SourceObject.VerticalFaceDimension
        Me.HorizontalFaceDimension = SourceObject.HorizontalFaceDimension
        Me.InsideFaceDimension = SourceObject.InsideFaceDimension
        Me.Shape = SourceObject.Shape
        ' The component list is rebuilt through the LineComponent and RadiusComponent copy
        ' constructors, so this instance gets new component objects; a component whose type is
        ' neither Line nor Radius is not carried over.
        Me.Components.Clear()
        For Each c In SourceObject.Components
            Select Case c.ComponentType
                Case ComponentTypes.Line
                    Me.Components.Add(New LineComponent(CType(c, LineComponent)))
                Case ComponentTypes.Radius
                    Me.Components.Add(New RadiusComponent(CType(c, RadiusComponent)))
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Generate a clone of this prameteric
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As AAdvacnedDrawingParametric
        ' GetClonedInstance supplies the concrete type, which a derived class sets by overriding
        ' it, and CopyFromExisting then fills that instance from this one; a Nothing instance is
        ' returned as is, with no copy made.
        Dim intermediate As AAdvacnedDrawingParametric = Me.GetClonedInstance
        If Not intermediate Is Nothing Then
            intermediate.CopyFromExisting(Me)
        End If
        Return intermediate
    End Function

    ''' <summary>
    ''' Get An in Stance of the Same Type o Derived Parametric
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function GetClonedInstance() As AAdvacnedDrawingParametric
        ' A derived type that does not override this gets a GeneralShapeParametric as its clone.
        Return New GeneralShapeParametric
    End Function

    ''' <summary>
    ''' The origin is the centre of the bounding rectangle: StartX 10, StartY 20, Width 100 and
    ''' Height 40 give the point (60, 40).
    ''' </summary>
    Public Function GenerateUniformOffsetShape(ByVal Offset As Double) As GeneralShapeParametric
        Dim OriginalCenterPoint As New PointD(Me.StartX + Me.Width / 2, Me.StartY + Me.Height / 2)
        Return Me.GenerateUniformOffsetShape(Offset, OriginalCenterPoint)
    End Function
    ''' <summary>
    ''' Each endpoint is moved Offset units along the line from that endpoint to OriginPoint, so a
    ''' positive Offset pulls points toward the origin; endpoint (0, 0), origin (3, 4) and Offset 1
    ''' give (0.6, 0.8).
    ''' </summary>
    Public Function GenerateUniformOffsetShape(ByVal Offset As Double, ByVal OriginPoint As PointD) As GeneralShapeParametric
        Dim OffsetSHape As New GeneralShapeParametric
        OffsetSHape.CopyFromExisting(Me)
        ' The components that CopyFromExisting brought over are dropped here and replaced by the
        ' moved ones built below.
        OffsetSHape.Components.Clear()
        For Each comp In Me.Components
            Dim VC As New VectorComponent
            Dim NC As IComponent
            Select Case comp.ComponentType
                Case ComponentTypes.Radius
                    NC = New RadiusComponent(CType(comp, RadiusComponent))
                ' Every type other than Radius goes through the line cast, so the source list is
                ' expected to hold only line and radius components.
                Case Else 'ComponentTypes.Line
                    NC = New LineComponent(CType(comp, LineComponent))
            End Select
            ' The vector is first built from the endpoint toward the origin, then only its length
            ' is replaced by Offset, so its direction is kept.
            VC.GenerateFromStartPointEndPoint(comp.StartPoint, OriginPoint)
            VC.Magnitude = Offset 'add setter to buffer recalc
            NC.StartPoint = VC.GetDestinationPoint(comp.StartPoint)
            VC.GenerateFromStartPointEndPoint(comp.EndPoint, OriginPoint)
            VC.Magnitude = Offset 'add setter to buffer recalc
            NC.EndPoint = VC.GetDestinationPoint(comp.EndPoint)
            OffsetSHape.Components.Add(NC)
        Next
        ' The derived dimensions are refreshed from the moved components here; without this call
        ' the result would still carry the dimensions copied from the source.
        OffsetSHape.RecalcuatePropertiesFromComponents() 'NOT AUTO

        ' Assign offset values
        OffsetSHape.AssignedOffsetSettings = New OffsetSettings(Offset, Offset, Offset, Offset)

        Return OffsetSHape
    End Function

    ''' <summary>
    ''' Convenience overload that always records OS as the result's assigned offsets.
    ''' </summary>
    Public Function GenerateOffsetShape(ByVal OS As OffsetSettings) As GeneralShapeParametric
        Return Me.GenerateOffsetShape(OS, True)
    End Function

    ''' <summary>
    ''' Runs in two phases: each component is first offset by the value for its ComponentLocation
    ''' and widened (lines extended at both ends, arcs turned into full circles), then each widened
    ''' component is cut back to where it meets its neighbours. After that, the result is sorted,
    ''' tagged and recalculated.
    ''' </summary>
    Public Function GenerateOffsetShape(ByVal OS As OffsetSettings, ByVal UpdateAssignedOffsets As Boolean) As GeneralShapeParametric
        Dim RetVal As New GeneralShapeParametric
        RetVal.CopyFromExisting(Me)
        RetVal.Shape = ExtendedShapes.NotSpecified
        RetVal.Components.Clear()
        Dim NewComponentList As New List(Of IComponent)
        ' Maps each working component to a snapshot taken after the offset but before widening;
        ' the trimming phase reads these snapshots to recover an arc's original angles and sweep
        ' direction, because the working arc by then spans a full circle.
        Dim ComponentCorrelationList As New Dictionary(Of IComponent, IComponent)
        Dim ComponentToNewCenterPointList As New Dictionary(Of IComponent, PointD)
        Dim OffsetRadiusComponentStartAngles As New Dictionary(Of IComponent, Double)
        Dim OffsetRadiusComponentEndAngles As New Dictionary(Of IComponent, Double)
        Dim CalculateShape As Boolean = True
        ' Empty offset settings copy the components unchanged and skip both phases; sorting,
        ' location tagging and recalculation below still run on the copy.
        If OS = OffsetSettings.EmptyOffsetSettings Then
            For Each TempComp In Me.Components
                Select Case TempComp.ComponentType
                    Case ComponentTypes.Line
                        RetVal.Components.Add(New LineComponent(CType(TempComp, LineComponent)))
                    Case ComponentTypes.Radius
                        RetVal.Components.Add(New RadiusComponent(CType(TempComp, RadiusComponent)))
                End Select
            Next
            CalculateShape = False
        End If    'If OS = OffsetSettings.EmptyOffsetSettings Then
        ' With no components there is nothing to offset, and the result keeps an empty component
        ' list.
        If Me.Components.Count <= 0 Then CalculateShape = False
        If CalculateShape Then
            For Each TempComponent As IComponent In Me.Components
                Dim NewComponent As IComponent = Nothing
                Dim NewCenterPoint As PointD
                Select Case TempComponent.ComponentType
                    Case ComponentTypes.Line
                        ' The copy constructor gives a working line, so the source component
                        ' itself is never moved.
                        Dim NewLineComp As New LineComponent(CType(TempComponent, LineComponent))
                        Dim LengthVector As New VectorComponent
                        LengthVector.GenerateFromStartPointEndPoint(NewLineComp.StartPoint, NewLineComp.EndPoint)
                        ' The side offset is chosen from the line's ComponentLocation, and the
                        ' line is pushed along its own direction turned back by a quarter turn;
                        ' locations not listed get a zero shift, so such a line keeps its
                        ' position.
                        Select Case TempComponent.ComponentLocation
                            Case ComponentLocations.Head,
                                 ComponentLocations.LeftHead,
                                 ComponentLocations.RightHead
                                LengthVector.GenerateFromMagnitudeAndDirection(OS.TopOffset, LengthVector.Direction - (Math.PI / 2))
                            Case ComponentLocations.Sill,
                                 ComponentLocations.LeftSill,
                                 ComponentLocations.RightSill
                                LengthVector.GenerateFromMagnitudeAndDirection(OS.BottomOffset, LengthVector.Direction - (Math.PI / 2))
                            Case ComponentLocations.LeftSide
                                LengthVector.GenerateFromMagnitudeAndDirection(OS.LeftSideOffset, LengthVector.Direction - (Math.PI / 2))
                            Case ComponentLocations.RightSide
                                LengthVector.GenerateFromMagnitudeAndDirection(OS.RightSideOffset, LengthVector.Direction - (Math.PI / 2))
                            Case Else
                                LengthVector.GenerateFromMagnitudeAndDirection(0, LengthVector.Direction - (Math.PI / 2))
                        End Select
                        ' Both endpoints move by the same vector, so the offset line stays
                        ' parallel to the source line and keeps its length.
                        NewLineComp.StartPoint = LengthVector.GetDestinationPoint(NewLineComp.StartPoint)
                        NewLineComp.EndPoint = LengthVector.GetDestinationPoint(NewLineComp.EndPoint)
                        ' Snapshot of the shifted but not yet extended line, taken before the
                        ' extension below changes the working object.
                        ComponentCorrelationList.Add(NewLineComp, New LineComponent(NewLineComp))
                        Dim offsetNormalVector As New VectorComponent
                        offsetNormalVector.GenerateFromStartPointEndPoint(NewLineComp.StartPoint, NewLineComp.EndPoint)
                        ' The working line is lengthened by 1000 units past each end so it still
                        ' reaches its neighbours when the offset has opened or closed a gap; a
                        ' line from (0, -5) to (10, -5) becomes (-1000, -5) to (1010, -5).
                        offsetNormalVector.GenerateFromMagnitudeAndDirection(1000, offsetNormalVector.Direction)
                        NewLineComp.EndPoint = offsetNormalVector.GetDestinationPoint(NewLineComp.EndPoint)
                        ' Adding pi reverses the direction, so this second vector pushes the start
                        ' point backward along the line.
                        offsetNormalVector.GenerateFromMagnitudeAndDirection(1000, offsetNormalVector.Direction + Math.PI)
                        NewLineComp.StartPoint = offsetNormalVector.GetDestinationPoint(NewLineComp.StartPoint)
                        NewComponent = NewLineComp
                        Dim LocatorVector As New VectorComponent
                        LocatorVector.GenerateFromStartPointEndPoint(NewLineComp.StartPoint, NewLineComp.EndPoint)
                        With LocatorVector
                            .Magnitude /= 2
                        End With
                        NewCenterPoint = LocatorVector.GetDestinationPoint(NewLineComp.StartPoint)
                    Case ComponentTypes.Radius
                        Dim NewRadiusComp As New RadiusComponent(CType(TempComponent, RadiusComponent))
                        Select Case TempComponent.ComponentLocation
                            Case ComponentLocations.Head,
                                 ComponentLocations.LeftHead,
                                 ComponentLocations.RightHead
                                ' The sign of the sweep decides whether the offset grows or
                                ' shrinks the radius: radius 20 with TopOffset 3 becomes 23 for a
                                ' positive sweep and 17 for a negative one; arcs at other
                                ' locations keep their radius.
                                If NewRadiusComp.SweepAngle > 0 Then
                                    NewRadiusComp.Radius += OS.TopOffset
                                Else
                                    NewRadiusComp.Radius -= OS.TopOffset
                                End If
                            Case ComponentLocations.Sill,
                                  ComponentLocations.LeftSill,
                                  ComponentLocations.RightSill
                                If NewRadiusComp.SweepAngle > 0 Then
                                    NewRadiusComp.Radius += OS.BottomOffset
                                Else
                                    NewRadiusComp.Radius -= OS.BottomOffset
                                End If
                            Case ComponentLocations.LeftSide
                                If NewRadiusComp.SweepAngle > 0 Then
                                    NewRadiusComp.Radius += OS.LeftSideOffset
                                Else
                                    NewRadiusComp.Radius -= OS.LeftSideOffset
                                End If
                            Case ComponentLocations.RightSide
                                If NewRadiusComp.SweepAngle > 0 Then
                                    NewRadiusComp.Radius += OS.RightSideOffset
                                Else
                                    NewRadiusComp.Radius -= OS.RightSideOffset
                                End If
                        End Select
                        Dim LocatorVector As New VectorComponent
                        LocatorVector.GenerateFromMagnitudeAndDirection(NewRadiusComp.Radius, NewRadiusComp.StartAngle + (NewRadiusComp.SweepAngle / 2))
                        NewCenterPoint = LocatorVector.GetDestinationPoint(NewRadiusComp.CenterPoint)
                        OffsetRadiusComponentStartAngles.Add(NewRadiusComp, NewRadiusComp.StartAngle)
                        OffsetRadiusComponentEndAngles.Add(NewRadiusComp, NewRadiusComp.EndAngle)
                        ' The snapshot keeps the offset arc's real start, end and sweep, which the
                        ' trimming phase needs after the next two lines widen the working arc.
                        ComponentCorrelationList.Add(NewRadiusComp, New RadiusComponent(NewRadiusComp)) 'why do we need this?
                        ' Making the working arc a full circle lets intersection tests find points
                        ' with neighbours even where the offset arc alone would no longer reach
                        ' them.
                        NewRadiusComp.StartAngle = 0
                        NewRadiusComp.EndAngle = 2 * Math.PI
                        NewComponent = NewRadiusComp
                End Select
                ' NewComponent is still Nothing for types other than Line or Radius, so such
                ' components are left out of trimming and of the result.
                If Not IsNothing(NewComponent) Then
                    NewComponentList.Add(NewComponent)
                    ComponentToNewCenterPointList.Add(NewComponent, NewCenterPoint)
                End If
            Next ' For Each TempComponent As IComponent In Me.Components
            ' Trimming needs at least two components; neighbours are taken as a ring, so the first
            ' component's previous one is the last and the last's next one is the first, and with
            ' exactly two both neighbours are the same component.
            If NewComponentList.Count > 1 Then
                For Each comp In NewComponentList
                    Select Case comp.ComponentType
                        Case ComponentTypes.Line
                            Dim LenghtVector As New VectorComponent
                            Dim PrevComp As IComponent = Nothing
                            Dim NextComp As IComponent = Nothing
                            Dim PrevComList As New List(Of PointD)
                            Dim NextComList As New List(Of PointD)
                            Dim MinC1Distance As Double = Double.MaxValue
                            Dim MinC2Distance As Double = Double.MaxValue
                            Dim PrevPoint As PointD
                            Dim NextPoint As PointD
                            LenghtVector.GenerateFromStartPointEndPoint(comp.StartPoint, comp.EndPoint)
                            If NewComponentList.IndexOf(comp) = NewComponentList.Count - 1 Then
                                PrevComp = NewComponentList(NewComponentList.IndexOf(comp) - 1)
                                NextComp = NewComponentList(0)
                            ElseIf NewComponentList.IndexOf(comp) = 0 Then
                                PrevComp = NewComponentList(NewComponentList.Count - 1)
                                NextComp = NewComponentList(NewComponentList.IndexOf(comp) + 1)
                            Else
                                PrevComp = NewComponentList(NewComponentList.IndexOf(comp) - 1)
                                NextComp = NewComponentList(NewComponentList.IndexOf(comp) + 1)
                            End If
                            ' Intersections are taken between the widened working components, so
                            ' the extended lines and full circles decide where the pieces meet.
                            PrevComList.AddRange(comp.GetIntersectionPoints(PrevComp))
                            NextComList.AddRange(comp.GetIntersectionPoints(NextComp))
                            Dim maxPrevDistance As Double = Double.MinValue
                            Dim minNextDistance As Double = Double.MaxValue
                            ' When the previous neighbour is an arc, only one point is kept: the
                            ' one farthest along that arc's real sweep, measured by a nonnegative
                            ' sweep distance from the snapshot's start, since this line begins
                            ' where the previous arc ends.
                            If PrevComList.Count > 0 And PrevComp.ComponentType = ComponentTypes.Radius Then
                                Dim PrevIntersectionPoint As PointD = PointD.Empty
                                For Each PIP As PointD In PrevComList
                                    Dim Dist As Double = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(CType(ComponentCorrelationList(PrevComp), RadiusComponent), PIP)
                                    If Dist >= 0 And Dist > maxPrevDistance Then
                                        maxPrevDistance = Dist
                                        PrevIntersectionPoint = PIP
                                        Dim Dist2 As Double = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(CType(ComponentCorrelationList(PrevComp), RadiusComponent), PIP)
                                    End If
                                Next
                                ' PointD.Empty marks that no point lay on the real sweep; the
                                ' search is then repeated on a copy moved to start at the old end
                                ' with the same sweep, so an arc from 0 to pi/2 is retried as pi/2
                                ' to pi.
                                If PrevIntersectionPoint = PointD.Empty Then
                                    Dim PrevRadius As New RadiusComponent(CType(ComponentCorrelationList(PrevComp), RadiusComponent))
                                    Dim tempAngle As Double = PrevRadius.SweepAngle
                                    tempAngle = PrevRadius.SweepAngle
                                    PrevRadius.StartAngle = PrevRadius.EndAngle
                                    PrevRadius.EndAngle = PrevRadius.StartAngle + tempAngle
                                    For Each PIP As PointD In PrevComList
                                        Dim Dist2 As Double = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(PrevRadius, PIP)
                                        If Dist2 >= 0 And Dist2 > maxPrevDistance Then
                                            maxPrevDistance = Dist2
                                            PrevIntersectionPoint = PIP
                                        End If
                                    Next
                                End If
                                ' The candidate list is cut down to the single chosen point, which
                                ' is still PointD.Empty if neither pass found one.
                                PrevComList.Clear()
                                PrevComList.Add(PrevIntersectionPoint)
                            End If
                            ' For a next neighbour that is an arc, the point nearest that arc's
                            ' start is kept, since this line ends where the next arc begins.
                            If NextComList.Count > 0 And NextComp.ComponentType = ComponentTypes.Radius Then
                                Dim NextIntersectionPoint As PointD = PointD.Empty
                                For Each NIP As PointD In NextComList
                                    Dim Dist As Double = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(CType(ComponentCorrelationList(NextComp), RadiusComponent), NIP)
                                    If Dist >= 0 And Dist < minNextDistance Then
                                        minNextDistance = Dist
                                        NextIntersectionPoint = NIP
                                    End If
                                Next
                                ' The retry uses a copy whose EndAngle is set to StartAngle minus
                                ' the sweep, so a start of pi/2 with sweep pi/2 gives an end of 0.
                                If NextIntersectionPoint = PointD.Empty Then
                                    Dim NextRadius As New RadiusComponent(CType(ComponentCorrelationList(NextComp), RadiusComponent))
                                    NextRadius.EndAngle = NextRadius.StartAngle - NextRadius.SweepAngle
                                    For Each NIP As PointD In NextComList
                                        Dim Dist2 As Double = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(NextRadius, NIP)
                                        If Dist2 >= 0 And Dist2 < minNextDistance Then
                                            minNextDistance = Dist2
                                            NextIntersectionPoint = NIP
                                        End If
                                    Next
                                End If
                                NextComList.Clear()
                                NextComList.Add(NextIntersectionPoint)
                            End If
                            ' Among the remaining candidates (all of them when the neighbour is a
                            ' line) the one closest to this line's midpoint is chosen, and the
                            ' same rule picks the end point below.
                            For Each pcp In PrevComList
                                Dim distVect As New VectorComponent
                                distVect.GenerateFromStartPointEndPoint(comp.MidPoint, pcp)
                                If distVect.Magnitude < MinC1Distance Then
                                    PrevPoint = pcp
                                    MinC1Distance = distVect.Magnitude
                                End If
                            Next
                            For Each ncp In NextComList
                                Dim distVect As New VectorComponent
                                distVect.GenerateFromStartPointEndPoint(comp.MidPoint, ncp)
                                If distVect.Magnitude < MinC2Distance Then
                                    NextPoint = ncp
                                    MinC2Distance = distVect.Magnitude
                                End If
                            Next
                            If Not IsNothing(PrevPoint) And Not IsNothing(NextPoint) Then
                                ' The trimmed line runs from its previous-neighbour point to its
                                ' next-neighbour point and is added to the result in list order.
                                Dim LineComp As New LineComponent(CType(comp, LineComponent))
                                LineComp.StartPoint = PrevPoint
                                LineComp.EndPoint = NextPoint
                                RetVal.Components.Add(LineComp)
                            End If
                        ' An arc is trimmed by angle: the angles of its intersection points as
                        ' seen from the centre set the new start (previous neighbour) and new end
                        ' (next neighbour).
                        Case ComponentTypes.Radius
                            Dim linecomp As New VectorComponent
                            Dim PrevComp As IComponent = Nothing
                            Dim NextComp As IComponent = Nothing
                            Dim PrevComList As New List(Of PointD)
                            Dim NextComList As New List(Of PointD)
                            Dim MinC1Distance As Double = Double.MinValue
                            Dim MinC2Distance As Double = Double.MinValue
                            linecomp.GenerateFromStartPointEndPoint(comp.StartPoint, comp.EndPoint)
                            If NewComponentList.IndexOf(comp) = NewComponentList.Count - 1 Then
                                PrevComp = NewComponentList(NewComponentList.IndexOf(comp) - 1)
                                NextComp = NewComponentList(0)
                            ElseIf NewComponentList.IndexOf(comp) = 0 Then
                                PrevComp = NewComponentList(NewComponentList.Count - 1)
                                NextComp = NewComponentList(NewComponentList.IndexOf(comp) + 1)
                            Else
                                PrevComp = NewComponentList(NewComponentList.IndexOf(comp) - 1)
                                NextComp = NewComponentList(NewComponentList.IndexOf(comp) + 1)
                            End If
                            PrevComList.AddRange(comp.GetIntersectionPoints(PrevComp))
                            NextComList.AddRange(comp.GetIntersectionPoints(NextComp))
                            Dim minrad As Double
                            Dim maxRad As Double
                            ' radncomp is the snapshot with the offset arc's real angles;
                            ' radincstart and radincend are the absolute directions at those
                            ' angles and serve as the reference points for wrapping candidate
                            ' angles by 2 pi.
                            Dim radncomp = CType(ComponentCorrelationList(comp), RadiusComponent)
                            Dim radVector As New VectorComponent
                            radVector.GenerateFromMagnitudeAndDirection(radncomp.Radius, radncomp.StartAngle)
                            Dim radincstart As Double = radVector.AbsoluteDirection
                            radVector.GenerateFromMagnitudeAndDirection(radncomp.Radius, radncomp.EndAngle)
                            Dim radincend As Double = radVector.AbsoluteDirection

                            ' For a positive sweep, the largest previous-side angle becomes the
                            ' start and the smallest next-side angle the end; the 1e-4 margin
                            ' keeps an angle lying on a boundary from being wrapped.
                            If radncomp.SweepAngle > 0 Then
                                minrad = Double.MinValue
                                maxRad = Double.MaxValue
                                For Each p In PrevComList
                                    Dim vc As New VectorComponent
                                    vc.GenerateFromStartPointEndPoint(radncomp.CenterPoint, p)
                                    Dim absc As Double = vc.Direction
                                    If radncomp.IsHyperExtended Then
                                        If absc < radincend - 10 ^ -4 Then absc += 2 * Math.PI
                                    Else
                                        ' Example with radincend 1.0 on an arc that is not
                                        ' hyper-extended: a previous point at direction 1.2 is
                                        ' above 0.9999, so it becomes 1.2 minus 2 pi, about -5.08.
                                        If absc > radincend - 10 ^ -4 Then absc -= 2 * Math.PI
                                    End If
                                    If absc > minrad Then minrad = absc
                                Next
                                For Each p In NextComList
                                    Dim vc As New VectorComponent
                                    vc.GenerateFromStartPointEndPoint(radncomp.CenterPoint, p)
                                    Dim absc As Double = vc.Direction
                                    If radncomp.IsHyperExtended Then
                                        If absc > radincstart + 10 ^ -4 Then absc -= 2 * Math.PI
                                    Else
                                        If absc < radincstart + 10 ^ -4 Then absc += 2 * Math.PI
                                    End If
                                    If absc < maxRad Then maxRad = absc
                                Next
                            Else
                                ' For a negative sweep the rules mirror those above: the smallest
                                ' previous-side angle becomes the start, the largest next-side
                                ' angle the end, and each wrap test is reversed.
                                minrad = Double.MaxValue
                                maxRad = Double.MinValue
                                For Each p In PrevComList
                                    Dim vc As New VectorComponent
                                    vc.GenerateFromStartPointEndPoint(radncomp.CenterPoint, p)
                                    Dim absc As Double = vc.Direction
                                    If radncomp.IsHyperExtended Then
                                        If absc > radincend + 10 ^ -4 Then absc -= 2 * Math.PI
                                    Else
                                        If absc < radincend + 10 ^ -4 Then absc += 2 * Math.PI
                                    End If
                                    If absc < minrad Then minrad = absc
                                Next
                                For Each p In NextComList
                                    Dim vc As New VectorComponent
                                    vc.GenerateFromStartPointEndPoint(radncomp.CenterPoint, p)
                                    Dim absc As Double = vc.Direction
                                    If radncomp.IsHyperExtended Then
                                        If absc < radincstart - 10 ^ -4 Then absc += 2 * Math.PI
                                    Else
                                        If absc > radincstart - 10 ^ -4 Then absc -= 2 * Math.PI
                                    End If
                                    If absc > maxRad Then maxRad = absc
                                Next
                            End If
                            ' The MinValue and MaxValue starting values survive when a neighbour
                            ' gave no intersection, and then no arc is added for this component.
                            If minrad > Double.MinValue And minrad < Double.MaxValue And maxRad > Double.MinValue And maxRad < Double.MaxValue Then
                                Dim RadComp As New RadiusComponent
                                ' Centre and radius come from the working component, which already
                                ' carries the offset radius, while the angles come from the
                                ' trimming above.
                                RadComp.CenterPoint = CType(comp, RadiusComponent).CenterPoint
                                RadComp.Radius = CType(comp, RadiusComponent).Radius
                                RadComp.StartAngle = minrad
                                RadComp.EndAngle = maxRad
                                ' Both IsHyperExtended values are compared, and
                                ' GenerateInverseLine replaces the new arc only when the snapshot
                                ' is hyper-extended and the new arc is not.
                                If radncomp.IsHyperExtended And Not RadComp.IsHyperExtended Then
                                    RadComp = RadComp.GenerateInverseLine
                                End If
                                RetVal.Components.Add(RadComp)
                            End If
                    End Select
                Next
            ElseIf Me.Components.Count = 1 Then 'hack to fix one-line component
                Select Case Me.Components(0).ComponentType
                    Case ComponentTypes.Line
                    Case ComponentTypes.Radius
                        Dim comp = New RadiusComponent(CType(Me.Components(0), RadiusComponent))
                        Dim offset As Double = Double.MinValue
                        If OS.TopOffset > offset Then offset = OS.TopOffset
                        If OS.BottomOffset > offset Then offset = OS.BottomOffset
                        If OS.LeftSideOffset > offset Then offset = OS.LeftSideOffset
                        If OS.RightSideOffset > offset Then offset = OS.RightSideOffset
                        comp.Radius -= offset
                        RetVal.Components.Add(comp)
                End Select
            End If
        End If ' If CalculateShape Then
        ' Sorting and location tagging run on every path, so the result's component order and
        ' locations come from these calls, not from the order of the source.
        RetVal.SortComponentsClockwise()
        SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(RetVal.Components.ToArray)

        Dim Vec As New VectorComponent()
        Vec.XComponent = OS.LeftSideOffset + 1
        Vec.YComponent = OS.BottomOffset + 1

        'Next bit needed to fix bug 5342
        Dim PointdArray As PointD() = GetAllVerticies(True, 10)
        ReDim Preserve PointdArray(PointdArray.Length)
        PointdArray(PointdArray.Length - 1) = PointdArray(0)

        Dim CentroidX As Double = 0
        Dim SignedArea As Double = 0
        Dim CentroidY As Double = 0

        For i As Integer = 0 To PointdArray.Length - 2
            SignedArea += PointdArray(i).X * PointdArray(i + 1).Y - PointdArray(i + 1).X * PointdArray(i).Y
        Next i
        SignedArea *= 0.5

        For i As Integer = 0 To PointdArray.Length - 2
            CentroidX += (PointdArray(i).X + PointdArray(i + 1).X) * (PointdArray(i).X * PointdArray(i + 1).Y - PointdArray(i + 1).X * PointdArray(i).Y)
        Next i
        CentroidX *= (1 / (6 * SignedArea))

        For i As Integer = 0 To PointdArray.Length - 2
            CentroidY += (PointdArray(i).Y + PointdArray(i + 1).Y) * (PointdArray(i).X * PointdArray(i + 1).Y - PointdArray(i + 1).X * PointdArray(i).Y)
        Next i
        CentroidY *= (1 / (6 * SignedArea))

        ' Recalculation is needed because the dimensions copied by CopyFromExisting still describe
        ' the source, not the new components.
        RetVal.RecalcuatePropertiesFromComponents()
        ' With UpdateAssignedOffsets set to False, the result gets a default OffsetSettings
        ' instead of OS.
        If UpdateAssignedOffsets Then
            RetVal.AssignedOffsetSettings = OS
        Else
            RetVal.AssignedOffsetSettings = New OffsetSettings()
        End If
        ' The result is always a new GeneralShapeParametric, even for empty settings or an empty
        ' component list.
        Return RetVal
    End Function

#End Region

End Class
