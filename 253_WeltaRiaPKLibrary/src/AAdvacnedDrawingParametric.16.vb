' Copies, clones and offsets a parametric drawing shape built from line, radius, text and region
' components. GenerateOffsetShape is the entry point for offsetting. It starts from a
' GeneralShapeParametric copy of this shape and rejects offsets larger than the shape's width or
' height. It then dispatches on GenerateOffsetShapeSettings.OffsetShapeLogic to either the
' geometric routine GenerateOffsetShapeOriginal or the Clipper-based routine
' GenerateOffsetShapeClipper, and both fall back to a SimpleCopyFromExisting copy flagged
' InvalidOffsettedShape when they fail. GetComponentOffset maps a component's location to its
' side's offset, and GenerateOffsetShapeSettings is shared state that is changed only for the
' length of one call and then restored.
Imports WeltaRia.PKLibrary.EnumExtensions

Partial Public MustInherit Class AAdvacnedDrawingParametric
	Inherits ASerializableADP

#Region "Methods"

	''' <summary>
	''' Performs the exact same function as the CopyFromExisting method for ADP.
	''' </summary>
	''' <param name="SourceObject"></param>
	''' <remarks></remarks>
	Public Sub SimpleCopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric, _
									 ByVal CopyCalculationProperties As Boolean)
		Dim tComponent As IComponent

		' Geometry values are assigned one by one. The component list is then rebuilt, so the copy
		' ends up with the same dimensions and shape but its own component objects.
		Me.StartX = SourceObject.StartX
		Me.StartY = SourceObject.StartY

		Me.Facing = SourceObject.Facing
		Me.Width() = SourceObject.Width()
		Me.Height() = SourceObject.Height()
		Me.HeadLength = SourceObject.HeadLength
		Me.ShortSide = SourceObject.ShortSide
		Me.TallSide = SourceObject.TallSide
		Me.Radius = SourceObject.Radius
		Me.MajorRadius = SourceObject.MajorRadius
		Me.MinorRadius = SourceObject.MinorRadius
		Me.HeadRadius = SourceObject.HeadRadius
		Me.HeadMinorRadius = SourceObject.HeadMinorRadius
		Me.HeadMajorRadius = SourceObject.HeadMajorRadius
		Me.SillRadius = SourceObject.SillRadius
		Me.SillMinorRadius = SourceObject.SillMinorRadius
		Me.SillMajorRadius = SourceObject.SillMajorRadius
		Me.SubMajorAxis = SourceObject.SubMajorAxis
		Me.SubMinorAxis = SourceObject.SubMinorAxis
		Me.HorizontalDistance = SourceObject.HorizontalDistance
		Me.VerticalFaceDimension = SourceObject.VerticalFaceDimension
		Me.HorizontalFaceDimension = SourceObject.HorizontalFaceDimension
		Me.InsideFaceDimension = SourceObject.InsideFaceDimension
		Me.XAxis = SourceObject.XAxis
		Me.YAxis = SourceObject.YAxis
		Me.Shape = SourceObject.Shape
		Me.InvalidOffsettedShape = SourceObject.InvalidOffsettedShape
		Me.PitchAngle = SourceObject.PitchAngle
		' Each source component is rebuilt through the copy constructor of its concrete type, so
		' later edits to one shape's components do not touch the other's. The Select has no Case
		' Else, so component types other than Line, Radius, Text and Region are not carried over.
		Me.Components.Clear()
		For Each tComponent In SourceObject.Components
			Select Case tComponent.ComponentType

				Case ComponentTypes.Line
					Me.Components.Add(New LineComponent(CType(tComponent, LineComponent)))

				Case ComponentTypes.Radius
					Me.Components.Add(New RadiusComponent(CType(tComponent, RadiusComponent)))
				Case ComponentTypes.Text
					Me.Components.Add(New TextComponent(CType(tComponent, TextComponent)))
				Case ComponentTypes.Region
					Me.Components.Add(New RegionComponent(CType(tComponent, RegionComponent)))
			End Select
		Next

		' Calculation-related properties are copied only on request. The one-argument overload
		' passes False, so by default the target keeps its own AutoCalculateShape, orientation and
		' lookup list.
		If CopyCalculationProperties Then
			Me.AutoCalculateShape = SourceObject.AutoCalculateShape
			Me.GeneralOrientation = SourceObject.GeneralOrientation
			Me.ShapeLookupList = SourceObject.ShapeLookupList
			' The source's handler is taken only when this object has none, so an existing handler
			' on the target is kept.
			If DefaultPropertyRequestedEvent Is Nothing Then DefaultPropertyRequestedEvent = SourceObject.DefaultPropertyRequestedEvent
		End If

		' The check reads the backing field, so a source with no settings leaves this object's
		' settings unchanged. Otherwise the settings are rebuilt through the
		' AdpOffsetShapeSettings copy constructor.
		If SourceObject._generateOffsetShapesettings IsNot Nothing Then
			Me.GenerateOffsetShapeSettings = New AdpOffsetShapeSettings(SourceObject.GenerateOffsetShapeSettings)
		End If

		' The clipper info delegate is assigned, not rebuilt, so both shapes call the same
		' function.
		Me.GetClipperInfoFunction = SourceObject.GetClipperInfoFunction


	End Sub

	''' <summary>
	''' Copies geometry and components only, leaving calculation properties as they are on the
	''' target.
	''' </summary>
	Public Sub SimpleCopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
		SimpleCopyFromExisting(SourceObject, False)
	End Sub


	''' <summary>
	''' GetClonedInstance supplies an empty object of the right type, which CopyFromExisting then
	''' fills. If the factory returns Nothing, Clone returns Nothing without copying.
	''' </summary>
	Public Function Clone() As AAdvacnedDrawingParametric
		Dim newAdp As AAdvacnedDrawingParametric = GetClonedInstance()

		If newAdp IsNot Nothing Then
			newAdp.CopyFromExisting(Me)
		End If

		Return newAdp
	End Function

	''' <summary>
	''' Derived types override this so Clone returns their own type; the base version falls back to
	''' GeneralShapeParametric.
	''' </summary>
	Protected Overridable Function GetClonedInstance() As AAdvacnedDrawingParametric
		Return New GeneralShapeParametric()
	End Function

	''' <summary>
	''' The Obsolete attribute's error flag makes any call to this overload fail to compile.
	''' </summary>
	<Obsolete("Use GenerateOffsetShape(OffsetSettings)", True)> _
	Public Function GenerateUniformOffsetShape(ByVal Offset As Double) As GeneralShapeParametric
		Dim CenterPointOfOffsetShape As PointD
		' The origin is the bounding-box centre. For example, StartX 10 and Width 40 give X 30.
		CenterPointOfOffsetShape = New PointD(Me.StartX + (Me.Width / 2), Me.StartY + (Me.Height / 2))
		Return GenerateUniformOffsetShape(Offset, CenterPointOfOffsetShape)
	End Function

	<Obsolete("Use GenerateOffsetShape(OffsetSettings)", True)> _
	Public Function GenerateUniformOffsetShape(ByVal Offset As Double, ByVal OriginPoint As PointD) As GeneralShapeParametric
		' Each endpoint is moved Offset units along the vector from that endpoint toward
		' OriginPoint. For example, endpoint (0,0) with origin (10,0) and Offset 2 becomes (2,0),
		' so a positive offset pulls the shape toward the origin.
		Dim OffsetADP As New GeneralShapeParametric(Me)
		Dim OriginalComponent As IComponent
		Dim tOffsetComponent As IComponent
		Dim OffsetVector As VectorComponent

		OffsetADP.Components.Clear()
		For Each OriginalComponent In Me.Components
			OffsetVector = New VectorComponent
			Select Case OriginalComponent.ComponentType
				Case ComponentTypes.Radius
					tOffsetComponent = New RadiusComponent(CType(OriginalComponent, RadiusComponent))
				' Any component that is not a radius is treated as a line here, so a Text or
				' Region component would fail the cast.
				Case Else
					tOffsetComponent = New LineComponent(CType(OriginalComponent, LineComponent))
			End Select
			OffsetVector.GenerateFromStartPointEndPoint(OriginalComponent.StartPoint, OriginPoint)
			OffsetVector.Magnitude = Offset
			tOffsetComponent.StartPoint = OffsetVector.GetDestinationPoint(OriginalComponent.StartPoint)
			OffsetVector.GenerateFromStartPointEndPoint(OriginalComponent.EndPoint, OriginPoint)
			OffsetVector.Magnitude = Offset
			tOffsetComponent.EndPoint = OffsetVector.GetDestinationPoint(OriginalComponent.EndPoint)
			OffsetADP.Components.Add(tOffsetComponent)
		Next
		OffsetADP.RecalcuatePropertiesFromComponents()
		' The uniform offset is recorded as the same value on all four sides.
		OffsetADP.AssignedOffsetSettings = New OffsetSettings(Offset, Offset, Offset, Offset)

		Return OffsetADP
	End Function

	''' <summary>
	''' Generate Return a New Offsetted ADP based on assigned offset settings
	''' </summary>
	''' <param name="offsets">A valid Offset Settings instance.</param>
	''' <param name="updateAssigned">Indicates whether or not the assigned Offset Settings on the returned ADP will be updated from the offset</param>
	''' <returns>A new Offsetted ADP </returns>
	''' <remarks>
	'''  While offsets are assumed to be with respect to a <see cref="OffsetSettings.ShapeOffsetBasis.ShapeBasis"/>, it's possible to use trickery to obtain a MaterialBasis offset.
	'''  For example a Right and Normal Angle of 5 degrees can get modeled like a Vertical and Oblique Angle of 5 degrees.  </remarks>
	Public Function GenerateOffsetShape(offsets As OffsetSettings, updateAssigned As Boolean) As AAdvacnedDrawingParametric
		' The flag is saved, overridden for this one call, and put back in Finally, so it is
		' restored even if the offset throws.
		Dim original = GenerateOffsetShapeSettings.UpdateAssignedOffsets
		Try
			GenerateOffsetShapeSettings.UpdateAssignedOffsets = updateAssigned
			Return Me.GenerateOffsetShape(offsets)
		Finally
			GenerateOffsetShapeSettings.UpdateAssignedOffsets = original
		End Try

	End Function

	''' <summary>
	''' Generate Return a New Offsetted ADP based on assigned offset settings
	''' </summary>
	''' <param name="offsets">A valid Offset Settings instance.</param>
	''' <returns>A new Offsetted ADP </returns>
	''' <remarks>
	'''  While offsets are assumed to be with respect to a <see cref="OffsetSettings.ShapeOffsetBasis.ShapeBasis"/>, it's possible to use trickery to obtain a MaterialBasis offset.
	'''  For example a Right and Normal Angle of 5 degrees can get modeled like a Vertical and Oblique Angle of 5 degrees.  </remarks>
	Public Function GenerateOffsetShape(ByVal offsets As OffsetSettings) As AAdvacnedDrawingParametric
		Dim OffsetADP As AAdvacnedDrawingParametric

		' The result starts as a full copy, so an empty offset request returns an unchanged copy
		' without touching the settings.
		OffsetADP = New GeneralShapeParametric(Me)
		' if result equals empty offset settings then return a copy
		If (offsets = OffsetSettings.EmptyOffsetSettings) Then Return OffsetADP
		' The flag is reset and the components are cleared so that the chosen routine rebuilds the
		' shape from scratch.
		OffsetADP.InvalidOffsettedShape = False
		OffsetADP.Components.Clear()
		' A copy of the settings is taken before any work. Finally swaps it back in, so changes
		' made to the settings during generation do not last beyond this call, although the
		' property then holds a new instance.
		Dim original = New AdpOffsetShapeSettings(GenerateOffsetShapeSettings)

		' The size check only applies to positive offsets. For example, Width 30 with a
		' WidthOffset of 35 marks the result invalid, while a negative offset is never rejected
		' here.
		Try
			'If an offset exceeds the matching dimension of the shape then the offset shape is invalid
			If (offsets.WidthOffset > 0 AndAlso Me.Width < offsets.WidthOffset) OrElse _
			(offsets.HeightOffset > 0 AndAlso Me.Height < offsets.HeightOffset) Then
				OffsetADP.InvalidOffsettedShape = True
			Else
				'Generate The Offsetted Shape
				Select Case GenerateOffsetShapeSettings.OffsetShapeLogic
					Case AdpOffsetShapeVersion.Original
						GenerateOffsetShapeOriginal(offsets, OffsetADP)
					Case AdpOffsetShapeVersion.Clipper
						' The offsets are produced per component in the same order as Components,
						' so each edge is paired by position with its own distance. Select is
						' lazy, so GetComponentOffset runs only when the clipper consumes the
						' sequence.
						Dim lines = Components.Select(Function(c) GetComponentOffset(c, offsets))
						GenerateOffsetShapeClipper(lines, OffsetADP)
					Case Else
						Throw New NotImplementedException(String.Format("GenerateOffsetShape does not support AdpOffsetShapeVersion {0}", GenerateOffsetShapeSettings.ToString))
				End Select
			End If


			' When requested, the result records the offsets actually applied, or the empty
			' settings if the shape came out invalid.
			If GenerateOffsetShapeSettings.UpdateAssignedOffsets Then
				If OffsetADP.InvalidOffsettedShape Then
					OffsetADP.AssignedOffsetSettings = OffsetSettings.EmptyOffsetSettings
				Else
					OffsetADP.AssignedOffsetSettings = offsets
				End If
			End If

			Return OffsetADP
		Finally
			'Subsequent to the complete offset logic restore the original settings
			GenerateOffsetShapeSettings = original
		End Try
	End Function


	''' <summary>
	''' Works in two phases. First, each line is shifted along its normal and stretched far past
	''' both ends, and each arc becomes a full circle with its radius grown or shrunk. Second, each
	''' element is cut between its intersections with the previous and next element, treating the
	''' list as a closed loop. The maps tie every offset element back to its original so that
	''' angles, normals and sweep directions survive for the validity check. Shapes with one or two
	''' components take their own branches.
	''' </summary>
	Private Sub GenerateOffsetShapeOriginal(ByVal offsets As OffsetSettings, ByVal offsetResultAdp As AAdvacnedDrawingParametric)

		Dim OffsetComponentsList As New System.Collections.Generic.List(Of IComponent)
		' Maps each offset element to the original it came from. A bulge arc maps to itself
		' because it has no original.
		Dim OffsetToOriginalComponentMap As New System.Collections.Generic.Dictionary(Of IComponent, IComponent)
		Dim OriginalComponentMidPointMap As New System.Collections.Generic.Dictionary(Of IComponent, PointD)
		Dim OriginalComponentStartAngleMap As New System.Collections.Generic.Dictionary(Of IComponent, Double)
		Dim OriginalComponentEndAngleMap As New System.Collections.Generic.Dictionary(Of IComponent, Double)
		' The normal of each original line, keyed by its extended offset line. The map at the next
		' declaration re-keys the same normal to the trimmed result line.
		Dim LineComponentNormalMapList As New System.Collections.Generic.Dictionary(Of LineComponent, VectorComponent)
		Dim OriginalRadiusComponentSweepAngleMap As New System.Collections.Generic.Dictionary(Of RadiusComponent, Double)

		Dim InverseLineComponentNormalMapList As New System.Collections.Generic.Dictionary(Of LineComponent, VectorComponent)
		Dim OffsetRadiusComponentSweepAngleMap As New System.Collections.Generic.Dictionary(Of RadiusComponent, Double)

		Dim OriginalComponent As IComponent
		Dim tRadiusComponent As RadiusComponent
		Dim tLineComponent As LineComponent
		Dim LinearVector As VectorComponent
		Dim OriginalLineVector As VectorComponent
		Dim SweepDirection As Integer


		' Only Line and Radius components are offset; other component types are left out of the
		' result.
		For Each OriginalComponent In Me.Components
			Select Case OriginalComponent.ComponentType
				Case ComponentTypes.Line
					tLineComponent = New LineComponent(CType(OriginalComponent, LineComponent))

					' The shift distance depends on the line's side. A location not listed leaves
					' the vector's magnitude as GetVector returned it.
					LinearVector = tLineComponent.GetVector
					Select Case tLineComponent.ComponentLocation
						Case ComponentLocations.LeftSide
							LinearVector.Magnitude = offsets.LeftSideOffset
						Case ComponentLocations.RightSide
							LinearVector.Magnitude = offsets.RightSideOffset
						Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
							LinearVector.Magnitude = offsets.TopOffset
						Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
							LinearVector.Magnitude = offsets.BottomOffset
					End Select
					' Turning the direction by a quarter turn makes the vector perpendicular to
					' the line. Both endpoints move by the same vector, so the line moves parallel
					' to itself.
					LinearVector.Direction -= (Math.PI / 2)
					tLineComponent.StartPoint = LinearVector.GetDestinationPoint(tLineComponent.StartPoint)
					tLineComponent.EndPoint = LinearVector.GetDestinationPoint(tLineComponent.EndPoint)
					' The midpoint is taken before the extension below, so it is the midpoint of
					' the shifted segment and not of the long construction line.
					OriginalComponentMidPointMap.Add(tLineComponent, tLineComponent.MidPoint)
					OriginalLineVector = DirectCast(OriginalComponent, LineComponent).GetVector
					' Stretching 1000 units past each end lets the line still meet its shifted
					' neighbours. For example, (0,0)-(10,0) shifted up 2 becomes
					' (-1000,2)-(1010,2).
					OriginalLineVector.Magnitude = 1000
					tLineComponent.EndPoint = OriginalLineVector.GetDestinationPoint(tLineComponent.EndPoint)
					' Reversing the direction by π extends the start point backwards along the
					' original line.
					OriginalLineVector.Direction += Math.PI
					tLineComponent.StartPoint = OriginalLineVector.GetDestinationPoint(tLineComponent.StartPoint)
					OffsetComponentsList.Add(tLineComponent)
					OffsetToOriginalComponentMap.Add(tLineComponent, OriginalComponent)
					' The normal is recomputed from the original line. Directions within 0.0001 of
					' 0 or 2π are snapped to 0 so that equal normals compare equal later.
					LinearVector = DirectCast(OriginalComponent, LineComponent).GetVector
					LinearVector.Direction -= (Math.PI / 2)
					If Math.Abs(LinearVector.Direction - (2 * Math.PI)) < 0.0001 Or Math.Abs(LinearVector.Direction) < 0.0001 Then LinearVector.Direction = 0
					LineComponentNormalMapList.Add(tLineComponent, LinearVector)
				Case ComponentTypes.Radius
					tRadiusComponent = New RadiusComponent(CType(OriginalComponent, RadiusComponent))

					' The sweep sign decides whether the offset grows or shrinks the radius. For
					' example, radius 10 with an offset of 2 becomes 12 for a positive sweep and 8
					' for a negative one.
					SweepDirection = 1
					If tRadiusComponent.SweepAngle < 0 Then SweepDirection = -1

					tRadiusComponent.Radius += (GetComponentOffset(tRadiusComponent, offsets) * SweepDirection)

					OriginalComponentMidPointMap.Add(tRadiusComponent, tRadiusComponent.MidPoint)
					OriginalComponentStartAngleMap.Add(tRadiusComponent, tRadiusComponent.StartAngle)
					OriginalComponentEndAngleMap.Add(tRadiusComponent, tRadiusComponent.EndAngle)

					' The arc becomes a full circle in the original's sweep direction, so
					' intersections with its neighbours can be found anywhere around it. The real
					' extent is cut out in the second pass.
					If CType(OriginalComponent, RadiusComponent).SweepAngle > 0 Then
						tRadiusComponent.StartAngle = 0
						tRadiusComponent.EndAngle = 2 * Math.PI
					Else
						tRadiusComponent.StartAngle = 2 * Math.PI
						tRadiusComponent.EndAngle = 0
					End If
					OffsetComponentsList.Add(tRadiusComponent)
					OffsetToOriginalComponentMap.Add(tRadiusComponent, OriginalComponent)
					OriginalRadiusComponentSweepAngleMap.Add(tRadiusComponent, CType(OriginalComponent, RadiusComponent).SweepAngle)
			End Select
		Next

		If OffsetComponentsList.Count > 2 Then
			Dim ComponentIndex As Integer
			Dim tBulgeComponent As RadiusComponent
			Dim tPreviousComponent As IComponent
			Dim tCurrentComponent As IComponent
			Dim tNextComponent As IComponent
			Dim tIntersectionPoints As List(Of PointD)
			Dim tIntersectionNextPoints As List(Of PointD)
			Dim SelectedIntersectionPoint As PointD
			Dim SelectedIntersectionNextPoint As PointD
			Dim tLineComponent2 As LineComponent
			Dim tNewOffsetLineComponent As LineComponent
			Dim tRadiusComponent2 As RadiusComponent
			Dim tNewOffsetRadiusComponent As RadiusComponent
			Dim tOffsetDirection As Double
			Dim tOffsetProjectionAngle As Double
			Dim tCurrentComponentDirection As Double
			Dim NewStartAngle As Double
			Dim NewEndAngle As Double
			Dim StartAngleOffset As Double
			Dim tOffsetRadiusComponent As RadiusComponent
			Dim ewItethough As Boolean
			Dim previousHyperExtended As Boolean

			' Two consecutive circles that no longer touch (centre gap above the sum of the radii
			' plus 0.001) get a bridging arc centred in the gap. For example, centres 30 apart
			' with radii 10 and 12 leave a gap of 8, giving a bulge of radius 4 centred 14 from
			' the previous centre.
			Dim bulgeRadiusMap As New Dictionary(Of Integer, IComponent)
			For ComponentIndex = 0 To OffsetComponentsList.Count - 1
				tNextComponent = OffsetComponentsList(ComponentIndex)
				tPreviousComponent = Nothing
				If ComponentIndex > 0 Then
					tPreviousComponent = OffsetComponentsList(ComponentIndex - 1)
				Else
					' Index 0 pairs with the last element, closing the loop.
					tPreviousComponent = OffsetComponentsList(OffsetComponentsList.Count - 1)
				End If
				If tNextComponent.ComponentType = ComponentTypes.Radius And tPreviousComponent.ComponentType = ComponentTypes.Radius Then
					' new bulge method.

					Dim radNext = DirectCast(tNextComponent, RadiusComponent)
					Dim radPrevious = DirectCast(tPreviousComponent, RadiusComponent)
					Dim line = New VectorComponent()
					line.GenerateFromStartPointEndPoint(radPrevious.CenterPoint, radNext.CenterPoint)
					If (line.Magnitude) > (radNext.Radius + radPrevious.Radius + 0.001) Then
						Dim mid = New VectorComponent()
						Dim width = line.Magnitude - (radNext.Radius + radPrevious.Radius)

						mid.GenerateFromMagnitudeAndDirection(radPrevious.Radius + (width / 2), line.Direction)
						Dim midPoint = mid.GetDestinationPoint(radPrevious.CenterPoint)
						tBulgeComponent = New RadiusComponent((line.Magnitude - (radNext.Radius + radPrevious.Radius)) / 2, midPoint, CType(OffsetToOriginalComponentMap(radNext), RadiusComponent).StartAngle, CType(OffsetToOriginalComponentMap(radPrevious), RadiusComponent).EndAngle)
						' Keyed by the index of the following circle, so the bulge is inserted
						' just before it.
						bulgeRadiusMap.Add(OffsetComponentsList.IndexOf(tNextComponent), tBulgeComponent)
						OffsetToOriginalComponentMap.Add(tBulgeComponent, tBulgeComponent)
						OriginalRadiusComponentSweepAngleMap.Add(tBulgeComponent, tBulgeComponent.SweepAngle)
					End If
				End If
			Next

			' Each insertion pushes later elements one place on. Keys were added in ascending
			' index order, so adding the running shift keeps each bulge before the intended
			' circle.
			Dim bulgeIndexShift = 0
			For Each bulgePair In bulgeRadiusMap
				OffsetComponentsList.Insert(bulgePair.Key + bulgeIndexShift, bulgePair.Value)
				bulgeIndexShift += 1
			Next

			' Second pass: every element is bounded by its intersections with its circular
			' neighbours and then added to the result.
			For ComponentIndex = 0 To OffsetComponentsList.Count - 1
				' get components.
				tCurrentComponent = OffsetComponentsList(ComponentIndex)
				tPreviousComponent = Nothing
				tNextComponent = Nothing
				tIntersectionPoints = Nothing
				tIntersectionNextPoints = Nothing
				If ComponentIndex = 0 Then
					tPreviousComponent = OffsetComponentsList(OffsetComponentsList.Count - 1)
					tNextComponent = OffsetComponentsList(ComponentIndex + 1)
				ElseIf ComponentIndex = OffsetComponentsList.Count - 1 Then
					tPreviousComponent = OffsetComponentsList(ComponentIndex - 1)
					tNextComponent = OffsetComponentsList(0)
				Else
					tPreviousComponent = OffsetComponentsList(ComponentIndex - 1)
					tNextComponent = OffsetComponentsList(ComponentIndex + 1)
				End If

				Select Case tCurrentComponent.ComponentType
					Case ComponentTypes.Line
						'--------------------------------------------------------------
						'Assumes only 2 offset shapes can intersect
						'--------------------------------------------------------------
						'Code below created to go find the best line that defines the best intersection 
						tLineComponent2 = CType(OffsetToOriginalComponentMap.Item(tCurrentComponent), LineComponent)

						' A circle and a line meet in up to two points, so
						' GetBestOffsetIntersectionPoints uses the original components to narrow
						' the choice. Line-to-line and circle-to-circle cases use the plain
						' intersection.
						If tPreviousComponent.ComponentType = ComponentTypes.Radius Then
							'--------------------------------------------------------------
							'assume radius either adds or removes from radius (not both)
							'--------------------------------------------------------------
							'Code below created to go find the best best intersection between radius and line
							tIntersectionPoints = GetBestOffsetIntersectionPoints(DirectCast(tPreviousComponent, RadiusComponent), DirectCast(tCurrentComponent, LineComponent), OffsetToOriginalComponentMap)
						Else
							tIntersectionPoints = tCurrentComponent.GetIntersectionPoints(tPreviousComponent)
						End If

						If (tNextComponent.ComponentType = ComponentTypes.Radius) Then
							tIntersectionNextPoints = GetBestOffsetIntersectionPoints(DirectCast(tCurrentComponent, LineComponent), DirectCast(tNextComponent, RadiusComponent), OffsetToOriginalComponentMap)
						Else
							tIntersectionNextPoints = tCurrentComponent.GetIntersectionPoints(tNextComponent)
						End If

						' If either side has no intersection, this element is left out of the
						' result.
						If tIntersectionNextPoints.Count > 0 AndAlso tIntersectionPoints.Count > 0 Then

							' Each list is reduced to one point, and the segment is added only
							' when neither pick is PointD.Empty.
							SelectedIntersectionPoint = GetPointFromMagnitude(tIntersectionPoints, tCurrentComponent)
							SelectedIntersectionNextPoint = GetPointFromMagnitude(tIntersectionNextPoints, tCurrentComponent)
							If SelectedIntersectionPoint <> PointD.Empty And SelectedIntersectionNextPoint <> PointD.Empty Then
								tNewOffsetLineComponent = New LineComponent(SelectedIntersectionPoint, SelectedIntersectionNextPoint, False)
								offsetResultAdp.Components.Add(tNewOffsetLineComponent)
								' The trimmed line inherits the original line's normal, which the
								' validity check compares against.
								InverseLineComponentNormalMapList.Add(tNewOffsetLineComponent, LineComponentNormalMapList(CType(tCurrentComponent, LineComponent)))
							End If
						End If
					Case ComponentTypes.Radius

						If tPreviousComponent.ComponentType = ComponentTypes.Line Then
							tIntersectionPoints = GetBestOffsetIntersectionPoints(CType(tPreviousComponent, LineComponent), CType(tCurrentComponent, RadiusComponent), OffsetToOriginalComponentMap)
						Else
							tIntersectionPoints = tCurrentComponent.GetIntersectionPoints(tPreviousComponent)
						End If

						If tNextComponent.ComponentType = ComponentTypes.Line Then
							tIntersectionNextPoints = GetBestOffsetIntersectionPoints(DirectCast(tCurrentComponent, RadiusComponent), DirectCast(tNextComponent, LineComponent), OffsetToOriginalComponentMap)
						Else
							tIntersectionNextPoints = tCurrentComponent.GetIntersectionPoints(tNextComponent)
						End If

						If tIntersectionNextPoints.Count > 0 AndAlso tIntersectionPoints.Count > 0 Then

							' Angles are measured about the original arc's centre. The offset
							' circle only changed its radius, so it shares that centre.
							tRadiusComponent2 = CType(OffsetToOriginalComponentMap.Item(tCurrentComponent), RadiusComponent)
							tCurrentComponentDirection = VectorComponent.GetAbsoluteDirection(tRadiusComponent2.StartAngle)
							tOffsetProjectionAngle = VectorComponent.GetAbsoluteDirection(tRadiusComponent2.EndAngle)

							' For a positive sweep, the new start is the largest unwrapped
							' direction to the previous intersections and the new end is the
							' smallest to the next ones. Directions are shifted by 2π relative to
							' the original end or start angle so they stay on the same turn as the
							' arc.
							If tRadiusComponent2.SweepAngle > 0 Then
								previousHyperExtended = False
								ewItethough = False

								' When the following original is a negative-sweep arc, the end is
								' instead taken as the largest direction.
								If (OffsetToOriginalComponentMap(tNextComponent).ComponentType = ComponentTypes.Radius AndAlso DirectCast(OffsetToOriginalComponentMap(tNextComponent), RadiusComponent).SweepAngle < 0) Then
									previousHyperExtended = True
								End If
								' ewItethough is False at this point, so the start is seeded at
								' Double.MinValue and the maximum is kept.
								NewStartAngle = If(ewItethough, Double.MaxValue, Double.MinValue)
								NewEndAngle = If(previousHyperExtended, Double.MinValue, Double.MaxValue)
								For Each Intersection In tIntersectionPoints
									tOffsetDirection = VectorComponent.GetAbsoluteDirection(tRadiusComponent2.CenterPoint, Intersection)
									If tRadiusComponent2.IsHyperExtended AndAlso tRadiusComponent2.EndAngle > 2 * Math.PI Then
										If tOffsetDirection < tOffsetProjectionAngle + 0.0001 Then tOffsetDirection = tOffsetDirection + (2 * Math.PI)
									Else
										If tOffsetDirection > tOffsetProjectionAngle + 0.0001 Then tOffsetDirection = tOffsetDirection - (2 * Math.PI)
									End If
									If ewItethough Then
										If tOffsetDirection < NewStartAngle Then NewStartAngle = tOffsetDirection
									Else
										If tOffsetDirection > NewStartAngle Then NewStartAngle = tOffsetDirection
									End If
								Next
								For Each Intersection In tIntersectionNextPoints
									tOffsetDirection = VectorComponent.GetAbsoluteDirection(tRadiusComponent2.CenterPoint, Intersection)
									If tRadiusComponent2.IsHyperExtended AndAlso tRadiusComponent2.StartAngle < 0 Then
										If tOffsetDirection > tCurrentComponentDirection - 0.0001 Then tOffsetDirection = tOffsetDirection - (2 * Math.PI)
									Else
										If tOffsetDirection < tCurrentComponentDirection - 0.0001 Then tOffsetDirection = tOffsetDirection + (2 * Math.PI)
									End If
									If previousHyperExtended Then
										If tOffsetDirection > NewEndAngle Then NewEndAngle = tOffsetDirection
									Else
										If tOffsetDirection < NewEndAngle Then NewEndAngle = tOffsetDirection
									End If
								Next
							Else
								' For a negative sweep the choices mirror the branch above: the
								' smallest direction becomes the start and the largest becomes the
								' end.
								NewStartAngle = Double.MaxValue
								NewEndAngle = Double.MinValue
								For Each Intersection In tIntersectionPoints
									tOffsetDirection = VectorComponent.GetAbsoluteDirection(tRadiusComponent2.CenterPoint, Intersection)
									If tRadiusComponent2.IsHyperExtended AndAlso tRadiusComponent2.EndAngle < 0 Then
										If tOffsetDirection > tOffsetProjectionAngle - 0.0001 Then tOffsetDirection = tOffsetDirection - (2 * Math.PI)
									Else
										If tOffsetDirection < tOffsetProjectionAngle - 0.0001 Then tOffsetDirection = tOffsetDirection + (2 * Math.PI)
									End If
									If tOffsetDirection < NewStartAngle Then NewStartAngle = tOffsetDirection
								Next
								For Each Intersection In tIntersectionNextPoints
									tOffsetDirection = VectorComponent.GetAbsoluteDirection(tRadiusComponent2.CenterPoint, Intersection)
									If tRadiusComponent2.IsHyperExtended AndAlso (tRadiusComponent2.StartAngle > 2 * Math.PI) Then
										If tOffsetDirection < tCurrentComponentDirection + 0.0001 Then tOffsetDirection = tOffsetDirection + (2 * Math.PI)
									Else
										If tOffsetDirection > tCurrentComponentDirection + 0.0001 Then tOffsetDirection = tOffsetDirection - (2 * Math.PI)
									End If
									If tOffsetDirection > NewEndAngle Then NewEndAngle = tOffsetDirection
								Next
							End If

							' An angle still at its seed value means no usable intersection was
							' found, and the arc is dropped.
							If NewStartAngle > Double.MinValue And NewStartAngle < Double.MaxValue And NewEndAngle > Double.MinValue And NewEndAngle < Double.MaxValue Then

								' The angles are brought within one turn of each other. For
								' example, start 0.5 and end 7.0 give 6.5, which is at least 2π,
								' so the start becomes about 6.783 and the sweep about 0.217.
								StartAngleOffset = NewEndAngle - NewStartAngle
								Do While StartAngleOffset >= (2 * Math.PI)
									NewStartAngle += (2 * Math.PI)
									StartAngleOffset = NewEndAngle - NewStartAngle
								Loop
								Do While StartAngleOffset <= -(2 * Math.PI)
									NewEndAngle += (2 * Math.PI)
									StartAngleOffset = NewEndAngle - NewStartAngle
								Loop
								tOffsetRadiusComponent = CType(tCurrentComponent, RadiusComponent)
								' The new arc keeps the offset circle's radius and centre and
								' takes the trimmed angles.
								tNewOffsetRadiusComponent = New RadiusComponent(tOffsetRadiusComponent.Radius, tOffsetRadiusComponent.CenterPoint, NewStartAngle, NewEndAngle)
								offsetResultAdp.Components.Add(tNewOffsetRadiusComponent)
								OffsetRadiusComponentSweepAngleMap.Add(tNewOffsetRadiusComponent, OriginalRadiusComponentSweepAngleMap.Item(tOffsetRadiusComponent))
							End If
						End If ' Not Radius Intersections
				End Select
			Next

		ElseIf OffsetComponentsList.Count > 1 Then
			' The two-component case covers one line plus one arc. It proceeds only when the
			' extended line cuts the offset circle at two points.
			If (OffsetComponentsList(0).ComponentType = ComponentTypes.Line And OffsetComponentsList(1).ComponentType = ComponentTypes.Radius) Or
			 (OffsetComponentsList(0).ComponentType = ComponentTypes.Radius And OffsetComponentsList(1).ComponentType = ComponentTypes.Line) Then
				Dim OffsetLine As LineComponent = Nothing
				Dim OffsetRadius As RadiusComponent = Nothing
				Dim OriginalRadiusComponent As RadiusComponent

				If OffsetComponentsList(0).ComponentType = ComponentTypes.Line Then
					OffsetLine = CType(OffsetComponentsList(0), LineComponent)
					OffsetRadius = CType(OffsetComponentsList(1), RadiusComponent)
				Else
					OffsetLine = CType(OffsetComponentsList(1), LineComponent)
					OffsetRadius = CType(OffsetComponentsList(0), RadiusComponent)
				End If

				Dim tPointList As System.Collections.Generic.List(Of PointD) = OffsetLine.GetIntersectionPoints(OffsetRadius)
				If tPointList.Count = 2 Then
					OriginalRadiusComponent = DirectCast(OffsetToOriginalComponentMap.Item(OffsetRadius), RadiusComponent)
					' Directions are taken from the original arc's centre and then ordered, so
					' StartDirection is the smaller of the two.
					Dim tPointOneDirection = VectorComponent.GetDirection(OriginalRadiusComponent.CenterPoint, tPointList.Item(0))
					Dim tPointTwoDirection = VectorComponent.GetDirection(OriginalRadiusComponent.CenterPoint, tPointList.Item(1))

					Dim newOffsetLine As LineComponent = Nothing
					Dim newBulgeRadius As RadiusComponent = Nothing

					Dim StartDirection As Double
					Dim EndDirection As Double

					If tPointOneDirection < tPointTwoDirection Then
						StartDirection = tPointOneDirection
						EndDirection = tPointTwoDirection
					Else
						StartDirection = tPointTwoDirection
						EndDirection = tPointOneDirection
					End If
					newOffsetLine = New LineComponent(tPointList.Item(0), tPointList.Item(1), False)

					' For a hyper-extended original, one bound is shifted down by 2π so the arc
					' wraps through zero. Otherwise, when both new angles lie past the original's
					' bounding angle, the arc is replaced by GenerateInverseLine's result.
					If OriginalRadiusComponent.IsHyperExtended Then
						If OriginalRadiusComponent.SweepAngle > 0 Then
							newBulgeRadius = New RadiusComponent(OffsetRadius.Radius, OffsetRadius.CenterPoint, EndDirection - (2 * Math.PI), StartDirection)
						Else
							newBulgeRadius = New RadiusComponent(OffsetRadius.Radius, OffsetRadius.CenterPoint, StartDirection, EndDirection - (2 * Math.PI))
						End If
					Else
						If OriginalRadiusComponent.SweepAngle > 0 Then
							newBulgeRadius = New RadiusComponent(OffsetRadius.Radius, OffsetRadius.CenterPoint, StartDirection, EndDirection)
							If newBulgeRadius.StartAngle > OriginalRadiusComponent.EndAngle AndAlso newBulgeRadius.EndAngle > OriginalRadiusComponent.EndAngle Then
								newBulgeRadius = newBulgeRadius.GenerateInverseLine()
							End If
						Else
							newBulgeRadius = New RadiusComponent(OffsetRadius.Radius, OffsetRadius.CenterPoint, EndDirection, StartDirection)
							If newBulgeRadius.StartAngle > OriginalRadiusComponent.StartAngle AndAlso newBulgeRadius.EndAngle > OriginalRadiusComponent.StartAngle Then
								newBulgeRadius = newBulgeRadius.GenerateInverseLine()
							End If
						End If
					End If

					offsetResultAdp.Components.Add(newOffsetLine)
					offsetResultAdp.Components.Add(newBulgeRadius)
					' Sorting clockwise gives the chord and the arc a consistent order before the
					' validity check.
					offsetResultAdp.SortComponentsClockwise()

					InverseLineComponentNormalMapList.Add(newOffsetLine, LineComponentNormalMapList.Item(OffsetLine))
					OffsetRadiusComponentSweepAngleMap.Add(newBulgeRadius, OriginalRadiusComponentSweepAngleMap.Item(OffsetRadius))
				End If
			End If
		ElseIf OffsetComponentsList.Count > 0 Then
			' A single arc is offset as a full circle with the new radius, running in the same
			' sweep direction as the original.
			If OffsetComponentsList(0).ComponentType = ComponentTypes.Radius Then
				Dim valid As RadiusComponent = DirectCast(OffsetComponentsList(0), RadiusComponent)

				If valid IsNot Nothing Then
					' add perfect circle onto.
					If DirectCast(OffsetToOriginalComponentMap(valid), RadiusComponent).SweepAngle > 0 Then
						offsetResultAdp.Components.Add(New RadiusComponent(valid.Radius, valid.CenterPoint, 0, 2 * Math.PI))
					Else
						offsetResultAdp.Components.Add(New RadiusComponent(valid.Radius, valid.CenterPoint, 2 * Math.PI, 0))
					End If
					' Components(0) is the circle just added, because the result's components were
					' cleared before this routine ran.
					OffsetRadiusComponentSweepAngleMap.Add(DirectCast(offsetResultAdp.Components(0), RadiusComponent), OriginalRadiusComponentSweepAngleMap(valid))
				End If
			End If
		End If


		' The components are checked against the recorded normals and sweeps first. Only then are
		' they sorted, given locations and used to recalculate properties, and finally checked as
		' a whole shape.
		If IsOffsettedADPComponentsValid(offsetResultAdp, InverseLineComponentNormalMapList, OffsetRadiusComponentSweepAngleMap) Then
			' sort,
			offsetResultAdp.SortComponentsClockwise()
			' assign lines
			SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(offsetResultAdp.Components.ToArray)

			offsetResultAdp.RecalcuatePropertiesFromComponents()
			If Not Me.IsOffsettedADPValid(offsetResultAdp) Then
				' SimpleCopyFromExisting overwrites InvalidOffsettedShape from this shape, which
				' is why the flag is set afterwards.
				offsetResultAdp.SimpleCopyFromExisting(Me)
				offsetResultAdp.InvalidOffsettedShape = True
			End If
		Else
			' On failure the result is a copy of the original with its size reduced by the
			' offsets. For example, Width 50 with a WidthOffset of 4 reports 46.
			offsetResultAdp.SimpleCopyFromExisting(Me)

			' invalid shape.
			offsetResultAdp.Width -= offsets.WidthOffset
			offsetResultAdp.Height -= offsets.HeightOffset
			offsetResultAdp.InvalidOffsettedShape = True
		End If

	End Sub


#Region "UDF"
	''' <summary>
	''' Edges are built from this shape and oriented clockwise; any orientation error marks the
	''' result invalid without running the clipper. The clipper uses the scale from
	''' GetClipperScaleInfo and the arc restriction from the current settings.
	''' </summary>
	Private Sub GenerateOffsetShapeClipper(offsets As IEnumerable(Of Double), ByVal offsetResultAdp As AAdvacnedDrawingParametric)
		' Setup Clipper
		Dim clipper = New PkGeometry.ParadigmClipperOffset(New PkGeometry.ParadigmClipper(GetClipperScaleInfo))
		clipper.RestrictArc = Me.GenerateOffsetShapeSettings.RestrictArcs

		' List Edges
		Dim edges = PkGeometry.EdgeFactory.BuildEdges(Me, clipper.Clipper)
		Dim sortError As New List(Of PkGeometry.ParadigmClipperError)(PkGeometry.EdgeFactory.OrientEdges(edges, PkGeometry.ShapeEdgeOrientation.Clockwise))
		If sortError.Count = 0 Then
			clipper.AddShape(edges, offsets, True)
			If clipper.Execute() Then

				' The clipper's edges replace the result's components one to one through
				' ToAdpComponent. Locations and properties are then recomputed from them.
				Dim offsetEdges = clipper.Result
				' we need to sort to bottom left for components.
				PkGeometry.EdgeFactory.OrientEdges(offsetEdges, PkGeometry.ShapeEdgeOrientation.ClockwiseBottomLeft)

				' Generate the new ADP shape
				offsetResultAdp.Components.Clear()
				offsetResultAdp.Components.AddRange(offsetEdges.Select(Function(edge) edge.ToAdpComponent))

				Call SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(offsetResultAdp.Components.ToArray)
				offsetResultAdp.RecalcuatePropertiesFromComponents()
			Else
				offsetResultAdp.InvalidOffsettedShape = True
			End If
		Else
			offsetResultAdp.InvalidOffsettedShape = True
		End If

		' Every failure path ends with a copy of the original. The flag is set again because the
		' copy takes the value from this shape.
		If offsetResultAdp.InvalidOffsettedShape Then
			offsetResultAdp.SimpleCopyFromExisting(Me)
			offsetResultAdp.InvalidOffsettedShape = True
		End If
	End Sub

	''' <summary>
	''' A location not listed returns 0, so such a component is not moved. For example, LeftHead and
	''' RightHead both use TopOffset.
	''' </summary>
	Private Shared Function GetComponentOffset(component As IComponent, offsets As OffsetSettings) As Double
		Select Case component.ComponentLocation
			Case ComponentLocations.LeftSide
				Return offsets.LeftSideOffset
			Case ComponentLocations.RightSide
				Return offsets.RightSideOffset
			Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
				Return offsets.TopOffset
			Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
				Return offsets.BottomOffset
		End Select
		Return 0
	End Function

#End Region

#End Region

End Class
