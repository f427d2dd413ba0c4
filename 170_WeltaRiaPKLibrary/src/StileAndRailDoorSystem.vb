''' <summary>
''' Represents a door system consisting of a set of doors and continuous rails
''' </summary>
Public Class StileAndRailDoorSystem : Inherits AAdvacnedDrawingParametric

    '  Private Attributes

        Private oDoors As New List(Of StileAndRailDoor)
        ''' <summary>
        ''' Each continuous rail's position in this list is its place in the stack. Recalculate
        ''' spaces non-fixed rails by their index between the nearest fixed rails before and after
        ''' them, so reordering the list moves rails.
        ''' </summary>
        Private oContinuousRails As New List(Of SnRContinuousIntermediateRailParametric)
        ''' <summary>
        ''' Maps each continuous rail to the slabs it must not cross. Every rail added through
        ''' AddContinuousRail or loaded from XML gets an empty list here. GetLinkedSlabs returns
        ''' nothing for a rail that is not a key.
        ''' </summary>
        Private oSlabExclusions As New Dictionary(Of SnRContinuousIntermediateRailParametric, List(Of StileAndRailSlab))

    '  Public Methods

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Public Constructor
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub New()
            ' The base constructor runs first, so the drawing settings below replace whatever
            ' defaults it set.
            MyBase.New()

            Me.DrawingSettings.LayerName = "Door System"
            Me.DrawingSettings.LayerDrawOrder = 100
            Me.DrawingSettings.SelectionOrder = 100
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Dispose
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub Dispose()
            ' After this call the three collections are Nothing, so any later call that walks
            ' doors, rails or exclusions on this object throws a NullReferenceException.
            MyBase.Dispose()

            For Each oDoor As StileAndRailDoor In oDoors
                oDoor.Dispose()
            Next
            oDoors.Clear()
            oDoors = Nothing

            For Each oRail As SnRContinuousIntermediateRailParametric In oContinuousRails
                oRail.Dispose()
            Next
            oContinuousRails.Clear()
            oContinuousRails = Nothing

            ' The slab lists held as values are not disposed or emptied here; only the map itself
            ' is cleared and dropped.
            oSlabExclusions.Clear()
            oSlabExclusions = Nothing

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''  Copy From Existing
        ''' </summary>
        ''' <param name="SourceObject">Obejct to copy from</param>
        ''' -----------------------------------------------------------------------------
        Public Shadows Sub CopyFromExisting(ByVal SourceObject As StileAndRailDoorSystem)

            ' The doors, rails and exclusion lists added below are the source's own objects, not
            ' copies. Both systems then share them: a door's ParentDoorSystem still points at the
            ' source, editing one system's exclusion list changes the other's, and disposing
            ' either system disposes the shared doors and rails.
            MyBase.CopyFromExisting(SourceObject)

            Me.oDoors.Clear()
            For Each oDoor As StileAndRailDoor In SourceObject.Doors
                Me.oDoors.Add(oDoor)
            Next

            Me.oContinuousRails.Clear()
            For Each oRail As SnRContinuousIntermediateRailParametric In SourceObject.ContinuousRails
                Me.oContinuousRails.Add(oRail)
            Next

            Me.oSlabExclusions.Clear()
            ' SlabExclusions returns the source's live dictionary, so the List values added here
            ' are the very instances the source uses.
            For Each oSlabExclusion As KeyValuePair(Of SnRContinuousIntermediateRailParametric, List(Of StileAndRailSlab)) In SourceObject.SlabExclusions
                Me.oSlabExclusions.Add(oSlabExclusion.Key, oSlabExclusion.Value)
            Next

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Clone
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Shadows Function Clone() As StileAndRailDoorSystem

            ' The result has the same sharing as CopyFromExisting: a new system object over the
            ' same doors, rails and exclusion lists.
            Clone = New StileAndRailDoorSystem
            Clone.CopyFromExisting(Me)

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Doors
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property Doors() As StileAndRailDoor()
            Get
                ' ToArray gives a snapshot, so changing the returned array does not change the
                ' system; use AddDoor or ClearDoors instead.
                Return oDoors.ToArray
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' ContinuousRails
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property ContinuousRails() As SnRContinuousIntermediateRailParametric()
            Get
                ' Returns a snapshot array; rails must be added through AddContinuousRail so that
                ' each one also gets an exclusion entry.
                Return oContinuousRails.ToArray
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' SlabExclusions
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property SlabExclusions() As Dictionary(Of SnRContinuousIntermediateRailParametric, List(Of StileAndRailSlab))
            Get
                ' Unlike Doors and ContinuousRails, this returns the live dictionary. Callers add
                ' slabs to a rail's list in place, and GetLinkedSlabs and Recalculate read those
                ' changes directly.
                Return oSlabExclusions
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' AddDoor
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub AddDoor(ByVal NewDoor As StileAndRailDoor)

            ' The door is added without a duplicate check, and the back-link is set so the door
            ' can reach this system.
            Me.oDoors.Add(NewDoor)
            NewDoor.ParentDoorSystem = Me

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' AddContinuousRail
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub AddContinuousRail(ByVal NewRail As SnRContinuousIntermediateRailParametric)

            ' Adding a rail that is already present makes Dictionary.Add on the next line throw an
            ' ArgumentException. By then the rail has already been appended to the list.
            Me.oContinuousRails.Add(NewRail)
            Me.oSlabExclusions.Add(NewRail, New List(Of StileAndRailSlab))
            NewRail.ParentDoorSystem = Me

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' ClearDoors
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub ClearDoors()

            ' Only the list is emptied. The doors are not disposed, their ParentDoorSystem is left
            ' as is, and slabs from them stay in any exclusion list.
            oDoors.Clear()

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' ClearContinuousRails
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub ClearContinuousRails()

            ' Before the rails are dropped, every intermediate rail that Recalculate filled from
            ' one of them is unlinked and marked as no longer inherited. Each continuous rail's
            ' own InheratingIntermediateRails list is left unchanged.
            For Each oRail As SnRContinuousIntermediateRailParametric In oContinuousRails
                If Not IsNothing(oRail.InheratingIntermediateRails) Then
                    For Each oInherated As SnRIntermediateRailParametric In oRail.InheratingIntermediateRails
                        oInherated.InheritedContinuousRail = Nothing
                        oInherated.IsInheritedFromContinuousRail = False
                    Next
                End If
            Next

            ' The exclusion map is cleared together with the rail list so that the two stay in
            ' step.
            Me.oContinuousRails.Clear()
            Me.oSlabExclusions.Clear()

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' GetBoundingRectangle
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Function GetBoundingRectangle(ByVal SourceVerticalBoundsOption As StileAndRailContinuousRailCalculationSpecifications.RailVerticalBoundsOptions, ByVal SourceHorizontalBoundsOption As StileAndRailContinuousRailCalculationSpecifications.RailHorizontalBoundsOptions) As System.Drawing.RectangleF

            ' The extremes let the first door replace them. With no doors, or an option that
            ' neither Select handles, the bounds stay at these values in the returned rectangle.
            Dim dMinX As Double = Double.MaxValue
            Dim dMinY As Double = Double.MaxValue
            Dim dMaxX As Double = Double.MinValue
            Dim dMaxY As Double = Double.MinValue

            '  Horizontal Bounds
                Select Case SourceHorizontalBoundsOption
                    ' This is the union of all door frames. For example, doors at StartX 0 width
                    ' 30 and StartX 30 width 36 give minimum 0 and maximum 66.
                    Case StileAndRailContinuousRailCalculationSpecifications.RailHorizontalBoundsOptions.EdgeOfFrame
                        For Each oDoor As StileAndRailDoor In oDoors
                            If oDoor.StartX < dMinX Then dMinX = oDoor.StartX
                            If oDoor.StartX + oDoor.Width > dMaxX Then dMaxX = oDoor.StartX + oDoor.Width
                        Next
                    ' The first pass only picks the door with the smallest StartX and the door
                    ' with the largest right edge. Because the tests are strict, the earlier door
                    ' in the list wins a tie.
                    Case StileAndRailContinuousRailCalculationSpecifications.RailHorizontalBoundsOptions.EdgeOfOuterOpenings
                        Dim oMinDoor As StileAndRailDoor = Nothing
                        Dim oMaxDoor As StileAndRailDoor = Nothing
                        For Each oDoor As StileAndRailDoor In oDoors
                            If oDoor.StartX < dMinX Then
                                dMinX = oDoor.StartX
                                oMinDoor = oDoor
                            End If
                            If oDoor.StartX + oDoor.Width > dMaxX Then
                                dMaxX = oDoor.StartX + oDoor.Width
                                oMaxDoor = oDoor
                            End If
                        Next
                        ' The frame extents found above are discarded, so only opening edges of
                        ' the two chosen doors count. Slabs with no OpeningConfiguration add
                        ' nothing, and if none has one the bounds stay at the extremes.
                        dMinX = Double.MaxValue
                        dMaxX = Double.MinValue
                        If Not IsNothing(oMinDoor) And Not IsNothing(oMaxDoor) Then
                            For Each oSlab As StileAndRailSlab In oMinDoor.Slabs
                                If Not IsNothing(oSlab.OpeningConfiguration) Then
                                    If oSlab.OpeningConfiguration.StartX < dMinX Then dMinX = oSlab.OpeningConfiguration.StartX
                                End If
                            Next
                            For Each oSlab As StileAndRailSlab In oMaxDoor.Slabs
                                If Not IsNothing(oSlab.OpeningConfiguration) Then
                                    If oSlab.OpeningConfiguration.StartX + oSlab.OpeningConfiguration.Width > dMaxX Then dMaxX = oSlab.OpeningConfiguration.StartX + oSlab.OpeningConfiguration.Width
                                End If
                            Next
                        End If
                End Select

            '  Vertical Bounds
                Select Case SourceVerticalBoundsOption
                    Case StileAndRailContinuousRailCalculationSpecifications.RailVerticalBoundsOptions.EdgeOfFrame
                        For Each oDoor As StileAndRailDoor In oDoors
                            If oDoor.StartY < dMinY Then dMinY = oDoor.StartY
                            If oDoor.StartY + oDoor.Height > dMaxY Then dMaxY = oDoor.StartY + oDoor.Height
                        Next
                    ' Here oMaxDoor receives the door with the smallest StartY and oMinDoor the
                    ' door with the largest top edge. The names are used as they stand.
                    Case StileAndRailContinuousRailCalculationSpecifications.RailVerticalBoundsOptions.MinimumOpeningBounds
                        Dim oMinDoor As StileAndRailDoor = Nothing
                        Dim oMaxDoor As StileAndRailDoor = Nothing
                        For Each oDoor As StileAndRailDoor In oDoors
                            If oDoor.StartY < dMinY Then
                                dMinY = oDoor.StartY
                                oMaxDoor = oDoor
                            End If
                            If oDoor.StartY + oDoor.Height > dMaxY Then
                                dMaxY = oDoor.StartY + oDoor.Height
                                oMinDoor = oDoor
                            End If
                        Next
                        ' Unlike the horizontal case, the minimum starts low and only rises, and
                        ' the maximum starts high and only falls. The result is the tightest
                        ' opening band: the largest opening StartY in oMaxDoor and the smallest
                        ' opening top in oMinDoor. Openings starting at 4 and 6 with tops at 80
                        ' and 78 give 6 and 78.
                        dMinY = Double.MinValue
                        dMaxY = Double.MaxValue
                        If Not IsNothing(oMinDoor) And Not IsNothing(oMaxDoor) Then
                            For Each oSlab As StileAndRailSlab In oMaxDoor.Slabs
                                If Not IsNothing(oSlab.OpeningConfiguration) Then
                                    If oSlab.OpeningConfiguration.StartY > dMinY Then dMinY = oSlab.OpeningConfiguration.StartY
                                End If
                            Next
                            For Each oSlab As StileAndRailSlab In oMinDoor.Slabs
                                If Not IsNothing(oSlab.OpeningConfiguration) Then
                                    If oSlab.OpeningConfiguration.StartY + oSlab.OpeningConfiguration.Height < dMaxY Then dMaxY = oSlab.OpeningConfiguration.StartY + oSlab.OpeningConfiguration.Height
                                End If
                            Next
                        End If
                End Select

            ' Top receives the maximum Y and Bottom the minimum Y, so with 6 and 78 Top is 78,
            ' Bottom is 6 and Height is -72. Recalculate relies on this: it reads Bottom as its
            ' ceiling and Top as its floor. The Double values are narrowed to Single here.
            Return System.Drawing.RectangleF.FromLTRB(dMinX, dMaxY, dMaxX, dMinY)

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' GetLowestCurvedBound
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Function GetLowestCurvedBound() As Double

            ' Takes the smallest sill rail top edge (StartY plus Height) over every slab of every
            ' door. A sill at StartY 0 with Height 4 gives 4. If there is no sill rail,
            ' Double.MaxValue is returned.
            Dim dOutput As Double = Double.MaxValue

            For Each oDoor As StileAndRailDoor In Me.Doors
                For Each oSlab As StileAndRailSlab In oDoor.Slabs
                    If Not IsNothing(oSlab.SillRail) Then
                        If oSlab.SillRail.StartY + oSlab.SillRail.Height < dOutput Then dOutput = oSlab.SillRail.StartY + oSlab.SillRail.Height
                    End If
                Next
            Next

            Return dOutput

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' GetHighestCurvedBound
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Function GetHighestCurvedBound() As Double

            ' Takes the largest head rail StartY over all slabs, or Double.MinValue if no slab has
            ' a head rail. Only StartY is compared, not the rail's top edge.
            Dim dOutput As Double = Double.MinValue

            For Each oDoor As StileAndRailDoor In Me.Doors
                For Each oSlab As StileAndRailSlab In oDoor.Slabs
                    If Not IsNothing(oSlab.HeadRail) Then
                        If oSlab.HeadRail.StartY > dOutput Then dOutput = oSlab.HeadRail.StartY
                    End If
                Next
            Next

            Return dOutput

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' GetLinkedSlabs
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Function GetLinkedSlabs(ByVal SourceRail As SnRContinuousIntermediateRailParametric) As StileAndRailSlab()

            ' The result is every slab of every door, in door order then slab order, minus those
            ' in the rail's exclusion list. A rail that is not in the map yields an empty array,
            ' not all slabs.
            Dim oSlabList As New List(Of StileAndRailSlab)

            If Me.SlabExclusions.ContainsKey(SourceRail) Then
                For Each oDoor As StileAndRailDoor In Me.oDoors
                    For Each oSlab As StileAndRailSlab In oDoor.Slabs
                        If Not Me.SlabExclusions(SourceRail).Contains(oSlab) Then
                            oSlabList.Add(oSlab)
                        End If
                    Next
                Next
            End If

            Return oSlabList.ToArray

        End Function

    '  ADP Implementaiton

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Type
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
            Get
                Return AdvancedDrawingParametricTypes.SnRDoorSystem
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Subunit Type
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Overrides ReadOnly Property SubUnitType() As WeltaRia.SubUnitTypes
            Get
                Return SubUnitTypes.SnR_DoorSystem
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Recalculate
        ''' </summary>
        ''' <param name="RecalculationSource">The object whose change resulted in the recalculation (Nothing for independently fixed parametrics)</param>
        ''' <param name="LastRecalculationSource">The immediate object to call this recalculation</param>
        ''' <param name="RecalculationDirection">Represents whether the recalculation is either moving up from the child to the parent or down from the parent to the child</param>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

            '  Calculate all Continuous Rails
            '------------------------------------------------------------

                For i As Integer = 0 To oContinuousRails.Count - 1

                    ' Every rail, fixed or not, spans the bounding rectangle that its own bound
                    ' options select. Only the vertical placement below depends on FixedPosition.
                    Dim oRail As SnRContinuousIntermediateRailParametric = oContinuousRails(i)
                    Dim oRect As System.Drawing.RectangleF = Me.GetBoundingRectangle(oRail.CalculationSpecifications.RailVerticalBoundsOption, oRail.CalculationSpecifications.RailHorizontalBoundsOption)
                    oRail.StartX = oRect.Left
                    oRail.Width = oRect.Right - oRect.Left

                    ' A fixed-position rail keeps its StartY and also serves as a bound for the
                    ' floating rails around it.
                    If Not oRail.FixedPosition Then

                        ' If no fixed rail bounds this side, the rectangle's Bottom (minimum Y)
                        ' and Top (maximum Y) are the limits.
                        Dim dMinCeiling As Double = oRect.Bottom
                        Dim dMaxFloor As Double = oRect.Top

                        ' -1 and Count act as virtual indexes for the rectangle edges, so the
                        ' index arithmetic below works even with no fixed rail.
                        Dim iMinCeilingIndex As Integer = -1
                        Dim iMaxFloorIndex As Integer = oContinuousRails.Count
                        Dim iSectionCount As Integer = 0
                        Dim dSectionHeight As Double = 0
                        Dim dDistanceFromEdge As Double
                        ' Every rail uses half the thickness of the first rail in the list, taken
                        ' as Height, or as FaceDimension when Height is not positive.
                        If oContinuousRails(0).Height > 0 Then
                            dDistanceFromEdge = oContinuousRails(0).Height / 2
                        Else
                            dDistanceFromEdge = oContinuousRails(0).FaceDimension / 2
                        End If

                        ' Rail i is not fixed here, so this search really starts at the previous
                        ' rail. It uses the nearest fixed rail before it, and the ceiling is that
                        ' rail's top edge.
                        For x As Integer = i To 0 Step -1
                            If oContinuousRails(x).FixedPosition Then
                                iMinCeilingIndex = x
                                dMinCeiling = oContinuousRails(x).StartY + oContinuousRails(x).Height
                                Exit For
                            End If
                        Next

                        ' The nearest fixed rail after i gives the floor at its StartY.
                        For x As Integer = i To oContinuousRails.Count - 1
                            If oContinuousRails(x).FixedPosition Then
                                iMaxFloorIndex = x
                                dMaxFloor = oContinuousRails(x).StartY
                                Exit For
                            End If
                        Next

                        ' This is the number of rails between the two bounds, all of them
                        ' floating. With 3 rails and none fixed, the bounds are -1 and 3, which
                        ' gives 3.
                        iSectionCount = iMaxFloorIndex - (iMinCeilingIndex + 1)

                        ' The span, widened by the edge distance at both ends, is split into one
                        ' more gap than there are floating rails. With Bottom 6, Top 78 and Height
                        ' 2 (distance 1), the gap is (79 - 5) / 4 = 18.5.
                        dSectionHeight = (dMaxFloor + dDistanceFromEdge - (dMinCeiling - dDistanceFromEdge)) / (iSectionCount + 1)
                        If oRail.Height > 0 Then
                            ' The rail's centre is placed a whole number of gaps past the lower
                            ' bound, and half its own thickness is then subtracted to get StartY.
                            ' Continuing the example, rails 0, 1 and 2 get centres 23.5, 42 and
                            ' 60.5 and StartY values 22.5, 41 and 59.5. The spacing depends only
                            ' on fixed rails, so the order in which floating rails are placed does
                            ' not matter.
                            oRail.StartY = dMinCeiling - dDistanceFromEdge + (dSectionHeight * (i - iMinCeilingIndex)) - (oRail.Height / 2)
                        Else
                            oRail.StartY = dMinCeiling - dDistanceFromEdge + (dSectionHeight * (i - iMinCeilingIndex)) - (oRail.FaceDimension / 2)
                        End If

                    End If

                    ' The rail is recalculated only after its position is final, with this system
                    ' as the immediate source and the direction FromParent.
                    oRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

                Next

            '  Reconstruct Inherated Intermediate Rails
            '------------------------------------------------------------

                Dim oSlabInherations As New Dictionary(Of StileAndRailSlab, List(Of SnRContinuousIntermediateRailParametric))
                ' Build a map from each slab to the continuous rails crossing it. Rails are
                ' appended in list order, so each slab's list stays bottom to top, and the
                ' rails that cross its opening fill its items below in that order.
                For i As Integer = 0 To oContinuousRails.Count - 1
                    ' GetLinkedSlabs walks every slab for each rail, and the slabs excluded for
                    ' that rail are left out of the map.
                    For Each oLinkedSlab As StileAndRailSlab In GetLinkedSlabs(oContinuousRails(i))
                        If Not oSlabInherations.ContainsKey(oLinkedSlab) Then
                            oSlabInherations.Add(oLinkedSlab, New List(Of SnRContinuousIntermediateRailParametric))
                        End If
                        oSlabInherations(oLinkedSlab).Add(oContinuousRails(i))
                    Next
                Next

                For Each oInheratingSlab As KeyValuePair(Of StileAndRailSlab, List(Of SnRContinuousIntermediateRailParametric)) In oSlabInherations
                    ' A slab with no opening configuration receives no inherited rails, even
                    ' though rails cross it.
                    If IsNothing(oInheratingSlab.Key.OpeningConfiguration) Then
                        Continue For
                    End If
                    ' Switching to ByRow first zeroes the item count so that none of the old
                    ' layout's items carry over.
                    If Not oInheratingSlab.Key.OpeningConfiguration.SnRConfigurationType = SnRConfigurationPanelParametric.SnRConfigurationTypes.ByRow Then
                        oInheratingSlab.Key.OpeningConfiguration.SnRConfigurationType = SnRConfigurationPanelParametric.SnRConfigurationTypes.ByRow
                        oInheratingSlab.Key.OpeningConfiguration.IntermediateItemCount = 0
                    End If
                    ' The count starts at the number of crossing rails. It is lowered for each
                    ' rail that does not intersect the opening, while iItem tracks the next item
                    ' to fill. For example, with 3 rails where the middle one misses, items 0 and
                    ' 1 take rails 0 and 2 and the count ends at 2.
                    oInheratingSlab.Key.OpeningConfiguration.IntermediateItemCount = oInheratingSlab.Value.Count
                    Dim iItem As Integer = 0
                    For i As Integer = 0 To oInheratingSlab.Value.Count - 1
                        Dim oInterObject As AAdvacnedDrawingParametric = oInheratingSlab.Key.OpeningConfiguration.GetIntersectionObject(oInheratingSlab.Value(i))
                        If Not IsNothing(oInterObject) Then
                            ' The item takes its geometry from the intersection object and is then
                            ' fixed in position, so the opening's own layout does not respace it.
                            CType(oInheratingSlab.Key.OpeningConfiguration.IntermediateItems(iItem), SnRIntermediateRailParametric).SimpleCopyFromExisting(oInterObject)
                            CType(oInheratingSlab.Key.OpeningConfiguration.IntermediateItems(iItem), SnRIntermediateRailParametric).FixedPosition = True
                            CType(oInheratingSlab.Key.OpeningConfiguration.IntermediateItems(iItem), SnRIntermediateRailParametric).InheritedContinuousRail = oInheratingSlab.Value(i)
                            CType(oInheratingSlab.Key.OpeningConfiguration.IntermediateItems(iItem), SnRIntermediateRailParametric).IsInheritedFromContinuousRail = True
                            ' This back-link is what ClearContinuousRails walks to unlink the
                            ' items again.
                            oInheratingSlab.Value(i).InheratingIntermediateRails.Add(oInheratingSlab.Key.OpeningConfiguration.IntermediateItems(iItem))
                            CType(oInheratingSlab.Key.OpeningConfiguration.IntermediateItems(iItem), SnRIntermediateRailParametric).Recalculate()
                            iItem += 1
                        Else
                            oInheratingSlab.Key.OpeningConfiguration.IntermediateItemCount -= 1
                        End If
                    Next
                    ' The opening is recalculated once, after all of its items have been filled
                    ' and recalculated.
                    oInheratingSlab.Key.OpeningConfiguration.Recalculate()
                Next

            ' The recalculated notification is raised only after rails and openings are done,
            ' using the arguments this method received.
            OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        End Sub

    '  Graphing Implementation

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Draw Me Layers
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

            Dim oALReturn As New System.Collections.ArrayList

            ' Only doors are drawn here; the continuous rails are not passed to DrawMeLayers by
            ' this method. When DrawChildrenParametrics is false, the result is an empty list.
            If Me.DrawChildrenParametrics Then
                For Each oDoor As StileAndRailDoor In oDoors
                    oALReturn.AddRange(oDoor.DrawMeLayers(oALLayers))
                Next
            End If

            Return oALReturn

        End Function

    '  Serialization Implementation

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' AppendCustomSerialization
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

            ' Rails are written before doors, each as raw XML from its own GetSerialization. Slab
            ' exclusions are not written.
            MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

            '  Continuous Rails
            Writer.WriteStartElement("ContinuousRails") 'open property element
            For Each oRail As SnRContinuousIntermediateRailParametric In oContinuousRails
                Writer.WriteRaw(oRail.GetSerialization(ForStandard, ForHashCode))
            Next
            Writer.WriteEndElement() 'close property element

            '  Doors
            Writer.WriteStartElement("Doors") 'open property element
            For Each oDoor As StileAndRailDoor In oDoors
                Writer.WriteRaw(oDoor.GetSerialization(ForStandard, ForHashCode))
            Next
            Writer.WriteEndElement() 'close property element

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' LoadCustomSerialization
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

            Dim sReturn As String = ""

            Select Case SourceNode.Name
                Case "Doors"
                    ' Loaded doors are appended to the existing list, so loading into a system
                    ' that already has doors keeps the old ones. The back-link is set before
                    ' LoadSerialization so that it is in place while the door loads.
                    For Each oDoorNode As System.Xml.XmlNode In SourceNode.ChildNodes
                        Dim oDoor As New StileAndRailDoor
                        oDoor.ParentDoorSystem = Me
                        sReturn &= oDoor.LoadSerialization(oDoorNode, CheckPKUpdate)
                        oDoors.Add(oDoor)
                    Next
                Case "ContinuousRails"
                    For Each oRailNode As System.Xml.XmlNode In SourceNode.ChildNodes
                        Dim oRail As New SnRContinuousIntermediateRailParametric
                        oRail.ParentDoorSystem = Me
                        sReturn &= oRail.LoadSerialization(oRailNode, CheckPKUpdate)
                        ' Each loaded rail gets a new, empty exclusion list, because exclusions
                        ' are not stored in the XML.
                        oSlabExclusions.Add(oRail, New List(Of StileAndRailSlab))
                        oContinuousRails.Add(oRail)
                    Next
                Case Else
                    sReturn &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
            End Select

            Return sReturn

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Get Child ADPs
        ''' </summary>
        ''' <param name="SearchRecursively">Boolean stating whether child objects should be recursively checked</param>
        ''' <returns>Array containing child ADPs</returns>
        ''' -----------------------------------------------------------------------------
        Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()

            ' The base class's children come first. Each door follows, with its descendants when
            ' SearchRecursively is true, and then each continuous rail in the same way.
            Dim oList As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

            For Each oDoor As StileAndRailDoor In Me.oDoors
                oList.Add(oDoor)
                If SearchRecursively Then oList.AddRange(oDoor.GetChildADPs(SearchRecursively))
            Next

            For Each oRail As SnRContinuousIntermediateRailParametric In Me.oContinuousRails
                oList.Add(oRail)
                If SearchRecursively Then oList.AddRange(oRail.GetChildADPs(SearchRecursively))
            Next

            Return oList.ToArray

        End Function

End Class
