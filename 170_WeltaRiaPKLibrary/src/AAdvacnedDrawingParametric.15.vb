' Derives a drawing parametric's measurements, shape and facing from its line and radius
' components, and covers child lookup, dimension visibility filtering, per-measurement info
' storage and event raising. Recalculate either rebuilds the components from the current shape
' through a GeneralShapeParametric or keeps the existing ones, then calls
' RecalcuatePropertiesFromComponents. That method zeroes every derived property and optionally
' re-detects the shape. It then makes two passes over Components: one for the bounding box, one
' for side lengths, radii and facing votes. It finishes by rounding, then setting the face
' reference point from the shortest vertical line. The assigned window, windowset, window group
' and mull are kept mutually exclusive by the change raisers, and dimension filtering reads
' whichever of them AssignedType selects.
Imports System.Collections.Generic
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports ZALDETIA.CommonLibrary.GeneralMath
Imports System.Drawing

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP

#Region "Recalculation"

    ''' <summary>
    ''' With a shape set, the components are regenerated from it on a copy of this parametric, so a
    ''' failed generation leaves both Components and every derived property exactly as they were.
    ''' Without a shape, the existing components are the only source, and the properties are
    ''' recomputed from them directly.
    ''' </summary>
    Public Overridable Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        If Shape <> ExtendedShapes.NotSpecified Then
            Dim ShapeParametric As New GeneralShapeParametric
            ' The cast lets the copy run the base class CopyFromExisting on the new
            ' GeneralShapeParametric, so it starts from this object's shape and settings before
            ' generating.
            DirectCast(ShapeParametric, AAdvacnedDrawingParametric).CopyFromExisting(Me)
            If ShapeParametric.GenerateComponentsFromShape() Then
                ' Components are cleared and refilled instead of replaced, so this object keeps
                ' its own list and only the entries come from the generated copy.
                Components.Clear()
                Components.AddRange(ShapeParametric.Components)
                RecalcuatePropertiesFromComponents()
            End If
        Else
            RecalcuatePropertiesFromComponents()
        End If
    End Sub

    ''' <summary>
    ''' Every derived property is zeroed first, so a measurement whose source is not found among the
    ''' components (for example no radius components) ends as 0 rather than keeping an older value.
    ''' Facing falls back to Up the same way.
    ''' </summary>
    Public Overridable Sub RecalcuatePropertiesFromComponents()
        StartX = 0
        StartY = 0
        Width = 0
        Height = 0
        ShortSide = 0
        FaceDimension = 0
        VerticalFaceDimension = 0
        HorizontalFaceDimension = 0
        HeadLength = 0
        Radius = 0
        MajorRadius = 0
        MinorRadius = 0
        HeadRadius = 0
        HeadMajorRadius = 0
        HeadMinorRadius = 0
        SillRadius = 0
        SillMajorRadius = 0
        SillMinorRadius = 0
        Facing = FacingTypes.Up

        ' Shape is re-detected before any measuring because the arch handling near the end picks
        ' its FaceDimension rule from the new Shape value.
        If AutoCalculateShape Then
            Shape = RecalculateShapeFromComponents()
        End If

        ' Double.MaxValue and Double.MinValue serve as "nothing found yet" markers for minima and
        ' maxima. Each property below is only written when its marker was replaced by a real
        ' component value.
        Dim MinHorizontalLength, MinHorizontalFace, MaxHeadRadius, MaxRadius, MaxSillRadius, MinVerticalLength, MinHeadRadius, MinRadius, MinSillRadius, MaxX, MaxY As Double
        Dim MinX As Double = Double.MaxValue
        Dim MinY As Double = Double.MaxValue
        MaxX = Double.MinValue
        MaxY = Double.MinValue
        MinHorizontalLength = Double.MaxValue
        MinVerticalLength = Double.MaxValue
        MinRadius = Double.MaxValue
        MaxRadius = Double.MinValue
        MinSillRadius = Double.MaxValue
        MaxSillRadius = Double.MinValue
        MinHeadRadius = Double.MaxValue
        MaxHeadRadius = Double.MinValue
        Dim MinVerticalFace As Double = Double.MaxValue
        MinHorizontalFace = Double.MaxValue

        Dim HorizontalCount, FirstFacingCount, SecondFacingCount, VerticalCount As Integer
        Dim NewFacing As FacingTypes = FacingTypes.Up
        VerticalCount = 0
        HorizontalCount = 0
        FirstFacingCount = 0
        SecondFacingCount = 0

        'Bounding box of all components
        For Each Comp As IComponent In Components
            ' Line components add both end points to the box; component types other than Line and
            ' Radius add nothing.
            Select Case Comp.ComponentType
                Case ComponentTypes.Line
                    If Comp.StartPoint.X < MinX Then
                        MinX = Comp.StartPoint.X
                    End If
                    If Comp.EndPoint.X < MinX Then
                        MinX = Comp.EndPoint.X
                    End If
                    If Comp.StartPoint.Y < MinY Then
                        MinY = Comp.StartPoint.Y
                    End If
                    If Comp.EndPoint.Y < MinY Then
                        MinY = Comp.EndPoint.Y
                    End If
                    If Comp.StartPoint.X > MaxX Then
                        MaxX = Comp.StartPoint.X
                    End If
                    If Comp.EndPoint.X > MaxX Then
                        MaxX = Comp.EndPoint.X
                    End If
                    If Comp.StartPoint.Y > MaxY Then
                        MaxY = Comp.StartPoint.Y
                    End If
                    If Comp.EndPoint.Y > MaxY Then
                        MaxY = Comp.EndPoint.Y
                    End If
                Case ComponentTypes.Radius
                    ' A radius component is boxed by its GetRadiusBox rectangle, using Left and
                    ' Bottom for the minima and Right and Top for the maxima.
                    Dim RadiusComp As RadiusComponent = CType(Comp, RadiusComponent)
                    Dim RadiusBox As RectangleF = RadiusComp.GetRadiusBox()
                    If RadiusBox.Left < MinX Then
                        MinX = RadiusBox.Left
                    End If
                    If RadiusBox.Bottom < MinY Then
                        MinY = RadiusBox.Bottom
                    End If
                    If RadiusBox.Right > MaxX Then
                        MaxX = RadiusBox.Right
                    End If
                    If RadiusBox.Top > MaxY Then
                        MaxY = RadiusBox.Top
                    End If
            End Select
        Next

        ' With no line or radius components, the markers never move, and StartX, StartY, Width and
        ' Height stay at the 0 set above.
        If MinX < Double.MaxValue Then
            StartX = MinX
        End If
        If MinY < Double.MaxValue Then
            StartY = MinY
        End If
        If MinX < Double.MaxValue And MaxX > Double.MinValue Then
            Width = MaxX - MinX
        End If
        If MinY < Double.MaxValue And MinY > Double.MinValue Then
            Height = MaxY - MinY
        End If

        'Side lengths, radii and facing counts
        For Each Comp As IComponent In Components
            ' This second pass needs Width and Height from the first, because full-width and
            ' full-height lines are left out of the shortest-side search.
            Select Case Comp.ComponentType
                Case ComponentTypes.Line
                    Dim LineComp As LineComponent = CType(Comp, LineComponent)
                    ' HeadLength comes from the shortest horizontal line (ends within 0.001 in Y)
                    ' that is not the full width. Example: width 48 with a 24-long top line and a
                    ' 48-long bottom line gives 24. A plain rectangle, whose horizontal lines are
                    ' all full width, leaves HeadLength at 0.
                    If Math.Abs(Comp.StartPoint.Y - Comp.EndPoint.Y) < 0.001 AndAlso Not (Math.Abs(LineComp.Length - Width) < 0.001) AndAlso LineComp.Length < MinHorizontalLength Then
                        MinHorizontalLength = LineComp.Length
                    End If
                    ' ShortSide comes from the shortest vertical line that is not the full height.
                    ' Example: a left side of 60 equal to Height and a right side of 40 gives
                    ' ShortSide 40.
                    If Math.Abs(Comp.StartPoint.X - Comp.EndPoint.X) < 0.001 Then
                        If Not (Math.Abs(LineComp.Length - Height) < 0.001) AndAlso LineComp.Length < MinVerticalLength Then
                            MinVerticalLength = LineComp.Length
                        End If
                    End If
                Case ComponentTypes.Radius
                    Dim RadiusComp As RadiusComponent = CType(Comp, RadiusComponent)
                    ' Overall radius extremes cover every radius component. The Select below adds
                    ' separate extremes only for those located at the head or sill variants; other
                    ' locations count only toward the overall values.
                    If RadiusComp.Radius > MaxRadius Then
                        MaxRadius = RadiusComp.Radius
                    End If
                    If RadiusComp.Radius < MinRadius Then
                        MinRadius = RadiusComp.Radius
                    End If
                    Select Case RadiusComp.ComponentLocation
                        Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                            If RadiusComp.Radius > MaxHeadRadius Then
                                MaxHeadRadius = RadiusComp.Radius
                            End If
                            If RadiusComp.Radius < MinHeadRadius Then
                                MinHeadRadius = RadiusComp.Radius
                            End If
                        Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                            If RadiusComp.Radius > MaxSillRadius Then
                                MaxSillRadius = RadiusComp.Radius
                            End If
                            If RadiusComp.Radius < MinSillRadius Then
                                MinSillRadius = RadiusComp.Radius
                            End If
                    End Select
            End Select

            ' Every component votes through GetFacing. Only Left and Right votes are counted, and
            ' they decide Facing below.
            If Comp.GetFacing() = FacingTypes.Left Then
                FirstFacingCount += 1
            ElseIf Comp.GetFacing() = FacingTypes.Right Then
                SecondFacingCount += 1
            End If

            ' The vertical and horizontal line counts are gathered here but are not read by
            ' anything later in this method.
            If Comp.ComponentType = ComponentTypes.Line Then
                Select Case CType(Comp, LineComponent).GetLineOrientation()
                    Case LineComponent.LineComponentOrientations.Vertical
                        VerticalCount += 1
                    Case LineComponent.LineComponentOrientations.Horizontal
                        HorizontalCount += 1
                End Select
            End If
        Next

        'Determine facing
        If FirstFacingCount > 0 Or SecondFacingCount > 0 Then
            ' The majority of Left or Right votes wins. On a tie, the lower bottom corner decides:
            ' a higher bottom-right corner gives Left, a higher bottom-left gives Right, and equal
            ' heights leave Up.
            If FirstFacingCount > SecondFacingCount Then
                NewFacing = FacingTypes.Left
            ElseIf SecondFacingCount > FirstFacingCount Then
                NewFacing = FacingTypes.Right
            Else
                Dim Verticies As PointD() = GetAllVerticies()
                Dim BottomLeft As PointD = SharedLibrary.DrawingHelpers.GetBottomLeftPoint(Verticies)
                Dim BottomRight As PointD = SharedLibrary.DrawingHelpers.GetBottomRightPoint(Verticies)
                If BottomRight.Y > BottomLeft.Y Then
                    NewFacing = FacingTypes.Left
                ElseIf BottomLeft.Y > BottomRight.Y Then
                    NewFacing = FacingTypes.Right
                End If
            End If
        Else
            ' With no Left or Right votes at all, facing is read from the corner points. These
            ' come from GetAllVerticies called with True and 10, and they start out as
            ' PointD.Empty in case the helpers find nothing.
            Dim TopLeft As PointD = PointD.Empty
            Dim TopRight As PointD = PointD.Empty
            Dim BottomLeft As PointD = PointD.Empty
            Dim BottomRight As PointD = PointD.Empty
            Dim Verticies As PointD() = GetAllVerticies(True, 10)
            TopLeft = SharedLibrary.DrawingHelpers.GetTopLeftPoint(Verticies)
            TopRight = SharedLibrary.DrawingHelpers.GetTopRightPoint(Verticies)
            BottomLeft = SharedLibrary.DrawingHelpers.GetBottomLeftPoint(Verticies)
            BottomRight = SharedLibrary.DrawingHelpers.GetBottomRightPoint(Verticies)
            If TopLeft <> PointD.Empty Or TopRight <> PointD.Empty Then
                ' When the two top corners are distinct points, the higher one decides: a higher
                ' top-left means Left, a higher top-right means Right. Only on equal heights are
                ' the bottom corners checked.
                If Not (Math.Abs(TopLeft.X - TopRight.X) < 0.001 And Math.Abs(TopLeft.Y - TopRight.Y) < 0.001) Then
                    If TopLeft.Y > TopRight.Y Then
                        NewFacing = FacingTypes.Left
                    ElseIf TopRight.Y > TopLeft.Y Then
                        NewFacing = FacingTypes.Right
                    ElseIf BottomLeft <> PointD.Empty Or BottomRight <> PointD.Empty Then
                        ' For the bottom corners the rule is reversed: a higher bottom-left means
                        ' Right. If both bottom corners are the same point, its X against the
                        ' horizontal centre StartX + Width / 2 decides, with left of centre
                        ' meaning Left.
                        If Not (Math.Abs(BottomLeft.X - BottomRight.X) < 0.001 And Math.Abs(BottomLeft.Y - BottomRight.Y) < 0.001) Then
                            If BottomLeft.Y > BottomRight.Y Then
                                NewFacing = FacingTypes.Right
                            ElseIf BottomRight.Y > BottomLeft.Y Then
                                NewFacing = FacingTypes.Left
                            End If
                        ElseIf BottomLeft.X < StartX + Width / 2 Then
                            NewFacing = FacingTypes.Left
                        ElseIf BottomLeft.X > StartX + Width / 2 Then
                            NewFacing = FacingTypes.Right
                        End If
                    End If
                ElseIf TopLeft.X < StartX + Width / 2 Then
                    NewFacing = FacingTypes.Right
                ElseIf TopLeft.X > StartX + Width / 2 Then
                    NewFacing = FacingTypes.Left
                End If
            End If
        End If

        If MinHorizontalLength < Double.MaxValue Then
            ' HorizontalDistance gets the same value as HeadLength, but it is not zeroed at the
            ' start, so it keeps its old value when no qualifying horizontal line exists.
            HeadLength = MinHorizontalLength
            HorizontalDistance = MinHorizontalLength
        End If
        If MinVerticalLength < Double.MaxValue Then
            ShortSide = MinVerticalLength
        End If
        If MaxRadius > Double.MinValue Then
            ' Major values take the largest radius and minor values the smallest. Radius mirrors
            ' the minor value, so with one radius component all three are equal.
            MajorRadius = MaxRadius
        End If
        If MinRadius < Double.MaxValue Then
            Radius = MinRadius
            MinorRadius = MinRadius
        End If
        If MaxHeadRadius > Double.MinValue Then
            HeadMajorRadius = MaxHeadRadius
        End If
        If MinHeadRadius < Double.MaxValue Then
            HeadRadius = MinHeadRadius
            HeadMinorRadius = MinHeadRadius
        End If
        If MaxSillRadius > Double.MinValue Then
            SillMajorRadius = MaxSillRadius
        End If
        If MinSillRadius < Double.MaxValue Then
            SillRadius = MinSillRadius
            SillMinorRadius = MinSillRadius
        End If

        ' Each face dimension is the smallest positive candidate. Vertical uses Height and
        ' ShortSide, horizontal uses Width and HeadLength. Example: Width 48 with HeadLength 24
        ' gives HorizontalFaceDimension 24, and a zero HeadLength falls back to 48.
        If Height > 0 And Height < MinVerticalFace Then
            MinVerticalFace = Height
        End If
        If Width > 0 And Width < MinHorizontalFace Then
            MinHorizontalFace = Width
        End If
        If ShortSide > 0 And ShortSide < MinVerticalFace Then
            MinVerticalFace = ShortSide
        End If
        If HeadLength > 0 And HeadLength < MinHorizontalFace Then
            MinHorizontalFace = HeadLength
        End If
        If MinVerticalFace < Double.MaxValue Then
            VerticalFaceDimension = MinVerticalFace
        End If
        If MinHorizontalFace < Double.MaxValue Then
            HorizontalFaceDimension = MinHorizontalFace
        End If

        ' Facing is assigned only here, after all measurements, so NewFacing stays Up whenever no
        ' rule above settled it.
        Facing = NewFacing

        Select Case Shape
            ' For the two arch-in-arch shapes, FaceDimension is the radial gap between the outer
            ' and inner arcs. Example: radii 30 and 26 give 4. For any other shape it stays 0.
            Case ExtendedShapes.ArchOutArchIn, ExtendedShapes.InvArchOutInvArchIn
                Dim SmallestRadius As Double = Double.MaxValue
                Dim LargestRadius As Double = Double.MinValue
                For Each Comp As IComponent In Components
                    If Comp.ComponentType = ComponentTypes.Radius Then
                        If CType(Comp, RadiusComponent).Radius < SmallestRadius Then
                            SmallestRadius = CType(Comp, RadiusComponent).Radius
                        End If
                        If CType(Comp, RadiusComponent).Radius > LargestRadius Then
                            LargestRadius = CType(Comp, RadiusComponent).Radius
                        End If
                    End If
                Next
                FaceDimension = LargestRadius - SmallestRadius
        End Select

        ' Rounding to the nearest 0.001 matches the 0.001 tolerance used in the comparisons. It
        ' covers only these three values; the other derived properties keep full precision.
        HeadLength = SharedLibrary.MathHelpers.Round(HeadLength, 0.001, RoundDirection.Nearest)
        ShortSide = SharedLibrary.MathHelpers.Round(ShortSide, 0.001, RoundDirection.Nearest)
        FaceDimension = SharedLibrary.MathHelpers.Round(FaceDimension, 0.001, RoundDirection.Nearest)
        ' This has to run last because it reads the final Components and gives the point its own
        ' rule, independent of the properties above.
        FaceLocationReferencePoint = RecalculateFaceLocationReferencePoint()
    End Sub

    ''' <summary>
    ''' ShapeLookupList sets which matcher is tried first, rail or standard, and the other one is
    ''' the fallback. The first shape in the first non-empty match list wins, and NotSpecified is
    ''' returned when neither list has a match. Metadata is generated again for each matcher that is
    ''' tried.
    ''' </summary>
    Protected Overridable Function RecalculateShapeFromComponents() As ExtendedShapes
        Dim Result As ExtendedShapes = ExtendedShapes.NotSpecified
        Dim MatchedShapes As List(Of ExtendedShapes)
        If ShapeLookupList = TwoDimensionalShapeMetadataLists.RailList Then
            MatchedShapes = TwoDimensionalShapeMetadata.GenerateMetadataInformation(Me).GetMatchedRailExtendedShapes()
            If MatchedShapes.Count > 0 Then
                Result = MatchedShapes(0)
            Else
                MatchedShapes = TwoDimensionalShapeMetadata.GenerateMetadataInformation(Me).GetMatchedStandardExtendedShapes()
                If MatchedShapes.Count > 0 Then
                    Result = MatchedShapes(0)
                End If
            End If
        Else
            MatchedShapes = TwoDimensionalShapeMetadata.GenerateMetadataInformation(Me).GetMatchedStandardExtendedShapes()
            If MatchedShapes.Count > 0 Then
                Result = MatchedShapes(0)
            Else
                MatchedShapes = TwoDimensionalShapeMetadata.GenerateMetadataInformation(Me).GetMatchedRailExtendedShapes()
                If MatchedShapes.Count > 0 Then
                    Result = MatchedShapes(0)
                End If
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' The result uses the X of the shortest vertical line (ends within 0.001 in X) and the Y
    ''' reached after half its vector from the start. Example: a line from (0,10) to (0,50) has
    ''' length 40, half 20, giving (0,30). With no vertical line, the result is Nothing.
    ''' </summary>
    Protected Overridable Function RecalculateFaceLocationReferencePoint() As PointD
        Dim ShortestLength As Double = Double.MaxValue
        Dim ShortestLine As LineComponent = Nothing
        Dim ReferencePoint As PointD = Nothing
        For Each Comp As IComponent In Components
            If Comp.ComponentType = ComponentTypes.Line Then
                ' The strict less-than keeps the first of several equally short vertical lines.
                If Math.Abs(Comp.StartPoint.X - Comp.EndPoint.X) < 0.001 AndAlso CType(Comp, LineComponent).Length < ShortestLength Then
                    ShortestLength = CType(Comp, LineComponent).Length
                    ShortestLine = CType(Comp, LineComponent)
                End If
            End If
        Next
        If Not IsNothing(ShortestLine) Then
            Dim HalfVector As VectorComponent = ShortestLine.GetVector()
            HalfVector.Magnitude = HalfVector.Magnitude / 2
            ReferencePoint = New PointD(ShortestLine.StartPoint.X, HalfVector.GetDestinationPoint(ShortestLine.StartPoint).Y)
        End If
        Return ReferencePoint
    End Function

    ''' <summary>
    ''' The base class always allows recalculation; derived classes can override this to block it.
    ''' </summary>
    Public Overridable Function IsValidToRecalculate() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' An unspecified shape can only be recalculated from existing components, so it needs at least
    ''' one. A specified shape needs every measurement type that the shape requires to be available,
    ''' meaning the unavailable list must be empty.
    ''' </summary>
    Protected Function IsShapeValidToRecalculate() As Boolean
        Dim IsValid As Boolean = False
        If Shape = ExtendedShapes.NotSpecified Then
            If Components.Count > 0 Then
                IsValid = True
            End If
        Else
            Dim UnavailableDimensions As List(Of ExtendedMeasurementTypes) = GetUnavailableDimensionsList(GetMeasurementTypesForShape(Shape))
            If UnavailableDimensions.Count = 0 Then
                IsValid = True
            End If
        End If
        Return IsValid
    End Function

#End Region

#Region "Child ADPs"

    ''' <summary>
    ''' The recursive search supplies the whole subtree to callers such as
    ''' GetChildADPsBySubUnitType.
    ''' </summary>
    Public Function GetAllChildADPs() As AAdvacnedDrawingParametric()
        Return GetChildADPs(True)
    End Function

    ''' <summary>
    ''' The base implementation has no children and returns an empty array, never Nothing, so
    ''' callers can loop over the result without a null check.
    ''' </summary>
    Public Overridable Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Return New AAdvacnedDrawingParametric() {}
    End Function

    Public Overridable Function MatchToADP(ByVal TargetADP As AAdvacnedDrawingParametric) As Boolean
        Return False
    End Function

    Public Overridable Sub CreateChildADPs()
    End Sub

    ''' <summary>
    ''' Matches are returned with this object first, when CheckCurrent is set, and then the children
    ''' in the order GetAllChildADPs gives them. An empty array means no match.
    ''' </summary>
    Public Function GetChildADPsBySubUnitType(ByVal TargetType As WeltaRia.SubUnitTypes, ByVal CheckCurrent As Boolean) As AAdvacnedDrawingParametric()
        Dim Result As New List(Of AAdvacnedDrawingParametric)
        If CheckCurrent AndAlso SubUnitType = TargetType Then
            Result.Add(Me)
        End If
        For Each ChildADP As AAdvacnedDrawingParametric In GetAllChildADPs()
            If ChildADP.SubUnitType = TargetType Then
                Result.Add(ChildADP)
            End If
        Next
        Return Result.ToArray()
    End Function

    ''' <summary>
    ''' Walks up recursively and returns the nearest ancestor with the given manager type. The
    ''' object itself is never checked, and Nothing is returned once the chain ends without a match.
    ''' </summary>
    Public Function FindParentByManagerType(ByVal ManagerType As ADPManagerTypes) As AAdvacnedDrawingParametric
        If ParentADP IsNot Nothing Then
            If ParentADP.ADPManagerType = ManagerType Then
                Return ParentADP
            End If
            Return ParentADP.FindParentByManagerType(ManagerType)
        End If
        Return Nothing
    End Function

#End Region

#Region "Dimension Filtering"

    ''' <summary>
    ''' Only the dimensions of the item selected by AssignedType are filtered. Any other assigned
    ''' type leaves all dimensions unchanged.
    ''' </summary>
    Public Sub FilterAssignedDimensions()
        Select Case AssignedType
            Case ADPAssignedItemTypes.Window
                FilterAssignedDimensions(AssignedWindow.Dimensions)
            Case ADPAssignedItemTypes.Windowset
                FilterAssignedDimensions(AssignedWindowset.Dimensions)
            Case ADPAssignedItemTypes.WindowGroup
                FilterAssignedDimensions(AssignedWindowGroup.Dimensions)
        End Select
    End Sub

    Protected Overridable Sub FilterAssignedDimensions(ByVal SourceDimensions As WeltaRia.DimensionList)
        For Each SourceDimension As WeltaRia.Dimension In SourceDimensions
            FilterAssignedDimension(SourceDimension)
        Next
    End Sub

    ''' <summary>
    ''' Each recognised dimension is first reset to hidden and unlocked, then shown or locked by
    ''' rules that depend on its kind and on the current Shape. Width and Height are always shown.
    ''' Width, Height, Leg and Radius are locked whenever the assigned window group uses any
    ''' tip-to-tip type.
    ''' </summary>
    Protected Overridable Sub FilterAssignedDimension(ByVal SourceDimension As WeltaRia.Dimension)
        Select Case SourceDimension.MeasurementKind
            Case MeasurementTypes.Width
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                SourceDimension.Visible = True
                If AssignedType = ADPAssignedItemTypes.WindowGroup Then
                    If AssignedWindowGroup.TipToTipType <> TipToTipTypes.None Then
                        SourceDimension.Locked = True
                    End If
                End If
            Case MeasurementTypes.Height
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                SourceDimension.Visible = True
                If AssignedType = ADPAssignedItemTypes.WindowGroup Then
                    If AssignedWindowGroup.TipToTipType <> TipToTipTypes.None Then
                        SourceDimension.Locked = True
                    End If
                End If
            Case MeasurementTypes.Leg
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                Select Case Shape
                    ' Leg is shown only for the listed extended shapes. For every other shape it
                    ' stays hidden after the reset, though it can still be locked.
                    Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.ExtendedIsoscelesTriangle, ExtendedShapes.ExtendedHalfRound, ExtendedShapes.ExtendedQuarterRound, ExtendedShapes.ExtendedEyebrow, ExtendedShapes.ExtendedQuarterEyebrow
                        SourceDimension.Visible = True
                End Select
                If AssignedType = ADPAssignedItemTypes.WindowGroup Then
                    If AssignedWindowGroup.TipToTipType <> TipToTipTypes.None Then
                        SourceDimension.Locked = True
                    End If
                End If
            Case MeasurementTypes.Radius
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                Select Case Shape
                    ' Radius is shown for both the plain and the extended round and eyebrow
                    ' shapes.
                    Case ExtendedShapes.HalfRound, ExtendedShapes.QuarterRound, ExtendedShapes.ExtendedHalfRound, ExtendedShapes.ExtendedQuarterRound, ExtendedShapes.ExtendedEyebrow, ExtendedShapes.ExtendedQuarterEyebrow, ExtendedShapes.Eyebrow, ExtendedShapes.QuarterEyebrow
                        SourceDimension.Visible = True
                End Select
                If AssignedType = ADPAssignedItemTypes.WindowGroup Then
                    If AssignedWindowGroup.TipToTipType <> TipToTipTypes.None Then
                        SourceDimension.Locked = True
                    End If
                End If
            Case Else
                ' Other measurement kinds are matched by BackendName. A name not listed here keeps
                ' whatever visibility and lock state it already had.
                Select Case SourceDimension.BackendName
                    Case "Hold Width"
                        ResetDimensionVisibilityAndLockedState(SourceDimension)
                        ' Hold dimensions are shown only when the direct parent is a grid manager;
                        ' grandparents are not searched.
                        If ParentADP IsNot Nothing AndAlso ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                            SourceDimension.Visible = True
                        End If
                    Case "Hold Height"
                        ResetDimensionVisibilityAndLockedState(SourceDimension)
                        If ParentADP IsNot Nothing AndAlso ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                            SourceDimension.Visible = True
                        End If
                    Case "Lock Width"
                        ResetDimensionVisibilityAndLockedState(SourceDimension)
                        If ParentADP IsNot Nothing AndAlso ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                            ' Lock dimensions are already hidden by the reset, so this assignment
                            ' only repeats the hidden state under a grid manager.
                            SourceDimension.Visible = False
                        End If
                    Case "Lock Height"
                        ResetDimensionVisibilityAndLockedState(SourceDimension)
                        If ParentADP IsNot Nothing AndAlso ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                            SourceDimension.Visible = False
                        End If
                End Select
        End Select
    End Sub

    Protected Sub ResetDimensionVisibilityAndLockedState(ByVal SourceDimension As WeltaRia.Dimension)
        SourceDimension.Visible = False
        SourceDimension.Locked = False
    End Sub

#End Region

#Region "Measurement Info"

    ''' <summary>
    ''' Available means the key exists and also holds a non-null info.
    ''' </summary>
    Public Function IsMeasurementInfoAvailable(ByVal SourceMeasurementType As ExtendedMeasurementTypes) As Boolean
        If MeasurementsInfo.ContainsKey(SourceMeasurementType) AndAlso MeasurementsInfo(SourceMeasurementType) IsNot Nothing Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns Nothing both for a missing key and for a key whose info is Nothing, so callers
    ''' cannot tell these apart here.
    ''' </summary>
    Public Function GetMeasurementInfo(ByVal SourceMeasurementType As ExtendedMeasurementTypes) As IMeasurementInfo
        If MeasurementsInfo.ContainsKey(SourceMeasurementType) Then
            Return MeasurementsInfo(SourceMeasurementType)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Only keys already in MeasurementsInfo can be updated; an unknown measurement type is not
    ''' added and returns False. Passing Nothing as the info is accepted and stored.
    ''' </summary>
    Public Function SetMeasurementInfo(ByVal SourceMeasurementType As ExtendedMeasurementTypes, ByVal SourceInfo As IMeasurementInfo) As Boolean
        If MeasurementsInfo.ContainsKey(SourceMeasurementType) Then
            MeasurementsInfo(SourceMeasurementType) = SourceInfo
            Return True
        End If
        Return False
    End Function

    Protected Sub SetMeasurementSizingMethod(ByVal SourceMeasurementType As ExtendedMeasurementTypes, ByVal SizingMethod As MeasurementSizingMethods, ByVal SetByUser As Boolean)
        ' The info is rebuilt only when it is missing or the sizing method actually changes.
        ' Setting the same method again keeps the existing info and its user flag.
        If MeasurementsInfo.ContainsKey(SourceMeasurementType) AndAlso (MeasurementsInfo(SourceMeasurementType) Is Nothing OrElse MeasurementsInfo(SourceMeasurementType).SizingMethod <> SizingMethod) Then
            MeasurementsInfo(SourceMeasurementType) = AMeasurementInfo.GetMeasurementInfo(SizingMethod, SetByUser)
        End If
    End Sub

#End Region

#Region "Event Raisers"

    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub

    Protected Overridable Sub OnDimensionChanged(ByVal DimensionName As String)
        RaiseEvent DimensionChanged(Me, New DimensionChangedEventArgs(DimensionName))
    End Sub

    Protected Overridable Sub OnRecalculated(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        RaiseEvent Recalculated(Me, New RecalculatedEventArgs(RecalculationSource, LastRecalculationSource, RecalculationDirection))
    End Sub

    Protected Overridable Sub OnSubParametricAdded(ByVal ParentParametric As AAdvacnedDrawingParametric, ByVal NewParametric As AAdvacnedDrawingParametric)
        RaiseEvent SubParametricAdded(Me, New SubParametricAddedEventArgs(ParentParametric, NewParametric))
    End Sub

    Protected Overridable Sub OnSubParametricRemoved(ByVal RemovedParametric As AAdvacnedDrawingParametric)
        ' Removal reuses SubParametricAddedEventArgs, with this object as the parent and the
        ' removed parametric as the new one.
        RaiseEvent SubParametricRemoved(Me, New SubParametricAddedEventArgs(Me, RemovedParametric))
    End Sub

    Protected Overridable Sub OnDefaultPropertyRequested(ByVal RequestedDimensions As ExtendedMeasurementTypes())
        ' This overload passes an empty parameter array, so handlers receive an empty array rather
        ' than Nothing.
        RaiseEvent DefaultPropertyRequested(Me, New DefaultPropertyRequestedEventArgs(Me, RequestedDimensions, New String() {}))
    End Sub

    Protected Overridable Sub OnDefaultPropertyRequested(ByVal RequestedDimensions As ExtendedMeasurementTypes(), ByVal RequestedParameters As String())
        RaiseEvent DefaultPropertyRequested(Me, New DefaultPropertyRequestedEventArgs(Me, RequestedDimensions, RequestedParameters))
    End Sub

    Protected Overridable Sub OnSyncToWindowRequestedFromRecalculation(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        RaiseEvent SyncToWindowRequested(Me, New SyncToWindowRequestedEventArgs(SyncToWindowRequestReasons.Recalculated, New RecalculatedRequestReasonDetails(RecalculationSource, LastRecalculationSource, RecalculationDirection)))
    End Sub

    ''' <summary>
    ''' Assigning a window clears the windowset, window group and mull, so at most one assigned item
    ''' is set at a time. Clearing the window leaves the others as they are. Bindings are reset
    ''' before the event is raised, so handlers see the new assignment.
    ''' </summary>
    Protected Overridable Sub OnAssignedWindowChanged()
        If AssignedWindow IsNot Nothing Then
            AssignedWindowset = Nothing
            AssignedWindowGroup = Nothing
            AssignedMull = Nothing
        End If
        ResetPropertyBindings()
        RaiseEvent AssignedWindowChanged(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Same exclusivity as for the window: a non-null windowset clears the other three assignments
    ''' before bindings are reset and the event is raised.
    ''' </summary>
    Protected Overridable Sub OnAssignedWindowsetChanged()
        If AssignedWindowset IsNot Nothing Then
            AssignedWindow = Nothing
            AssignedWindowGroup = Nothing
            AssignedMull = Nothing
        End If
        ResetPropertyBindings()
        RaiseEvent AssignedWindowsetChanged(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' A non-null window group clears the window, windowset and mull, in the same order of steps as
    ''' the other assignment raisers.
    ''' </summary>
    Protected Overridable Sub OnAssignedWindowGroupChanged()
        If AssignedWindowGroup IsNot Nothing Then
            AssignedWindow = Nothing
            AssignedWindowset = Nothing
            AssignedMull = Nothing
        End If
        ResetPropertyBindings()
        RaiseEvent AssignedWindowGroupChanged(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' A non-null mull clears the other three assignments, completing the rule that at most one
    ''' assignment is set at a time.
    ''' </summary>
    Protected Overridable Sub OnAssignedMullChanged()
        If AssignedMull IsNot Nothing Then
            AssignedWindow = Nothing
            AssignedWindowset = Nothing
            AssignedWindowGroup = Nothing
        End If
        ResetPropertyBindings()
        RaiseEvent AssignedMullChanged(Me, New EventArgs())
    End Sub

    Protected Overridable Sub OnValidationErrorOccured(ByVal ErrorMessage As String)
        RaiseEvent ValidationErrorOccured(Me, New ValidationErrorOccuredEventArgs(ErrorMessage))
    End Sub

    ''' <summary>
    ''' Handlers signal through Args.Handled, which is copied back into the ByRef argument so the
    ''' caller can skip its own handling. It stays at the args default when no handler sets it.
    ''' </summary>
    Protected Overridable Sub OnResettingPropertyBindings(ByRef Handled As Boolean)
        Dim Args As New ResettingSyncEventArgs
        RaiseEvent ResettingPropertyBindings(Me, Args)
        Handled = Args.Handled
    End Sub

    ''' <summary>
    ''' Same Handled round trip as for resetting bindings, with the property name and target
    ''' dimension passed to the handlers.
    ''' </summary>
    Protected Overridable Sub OnSyncingFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As WeltaRia.Dimension, ByRef Handled As Boolean)
        Dim Args As New DimensionSyncEventArgs(PropertyName, TargetDimension)
        RaiseEvent SyncingFromAssignedDimension(Me, Args)
        Handled = Args.Handled
    End Sub

    Protected Overridable Sub OnSyncingFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As WeltaRia.Question, ByRef Handled As Boolean)
        Dim Args As New QuestionSyncEventArgs(PropertyName, TargetQuestion)
        RaiseEvent SyncingFromAssignedQuestion(Me, Args)
        Handled = Args.Handled
    End Sub

    ''' <summary>
    ''' Same Handled round trip, for sync targets that are neither dimensions nor questions.
    ''' </summary>
    Protected Overridable Sub OnSyncingFromAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object, ByRef Handled As Boolean)
        Dim Args As New OtherSyncEventArgs(PropertyName, TargetObject)
        RaiseEvent SyncingFromAssignedOther(Me, Args)
        Handled = Args.Handled
    End Sub

#End Region

End Class
