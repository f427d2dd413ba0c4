' Builds and describes parametric drawing shapes in three ways. GenerateFromSegmentList turns a
' raw array of line and arc segments into a GeneralShapeParametric. It measures extents, head
' length, short side, radius and a majority facing, then recalculates from the components it
' built. GetMeasurementTypesForShape maps each shape kind to the measurement types it uses, and
' GetUnavailableDimensionsList strips from such a list the ones this instance already holds a
' usable value for. The GC_ routines append a closed outline of line and radius components to the
' shared oComponents list, reading the StartX, StartY, Width, Height, FaceDimension and Radius
' values, which must therefore be set before any GC_ routine is called.
Option Strict Off

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP
    Implements IAdvancedDrawingParametric, System.ComponentModel.INotifyPropertyChanged

#Region "   Properties"

#End Region

#Region "   IAdvanceDrawingParameteric Properties"
    ''' <summary>
    ''' Works in two passes over the same segments. The first pass widens the bounding values,
    ''' builds one component per segment and tallies facing votes from head components. The second
    ''' pass needs the finished Width and Height to pick out head length and short side. With an
    ''' empty array neither loop runs, so StartX and StartY stay at Double.MaxValue, the other
    ''' measures stay at Double.MinValue, Facing stays NotSet, and only then does
    ''' RecalcuatePropertiesFromComponents run.
    ''' </summary>
    Public Shared Function GenerateFromSegmentList(ByVal SourceCompSegs() As WeltaRia.CompSegment) As GeneralShapeParametric
        Dim oGeneralParams As New GeneralShapeParametric
        ' Only these three facing values are seeded. The increment at the vote lines reads the
        ' entry first, so GetFacing must return one of these keys or the dictionary indexer throws
        ' KeyNotFoundException.
        Dim oFacingCounter As New Dictionary(Of WeltaRia.FacingTypes, Integer)
        oFacingCounter.Add(WeltaRia.FacingTypes.Exterior, 0)
        oFacingCounter.Add(WeltaRia.FacingTypes.NotSet, 0)
        oFacingCounter.Add(WeltaRia.FacingTypes.Interior, 0)

        'set the starting defaults for the property values
        oGeneralParams.StartX = Double.MaxValue
        ' StartX above and StartY here begin at Double.MaxValue so that the first segment's
        ' smaller coordinates always replace them.
        oGeneralParams.StartY = Double.MaxValue
        ' Width, Height, ShortSide and HeadLength begin at Double.MinValue, the most negative
        ' double, so any real distance beats them. For HeadLength and ShortSide the same value
        ' later serves as the marker for "no candidate found yet".
        oGeneralParams.Width = Double.MinValue
        oGeneralParams.Height = Double.MinValue
        oGeneralParams.ShortSide = Double.MinValue
        oGeneralParams.HeadLength = Double.MinValue
        ' Facing only changes from NotSet when one side wins the vote after both loops. A tie,
        ' including zero votes each, leaves it NotSet.
        oGeneralParams.Facing = WeltaRia.FacingTypes.NotSet
        ' The list must hold only this call's components, because the vote after each segment
        ' reads the last entry as the one just added.
        oGeneralParams.Components.Clear()

        Dim oCurSeg As WeltaRia.CompSegment
        Dim oCurPoint As WeltaRia.Point
        Dim oEndPoint As WeltaRia.Point
        For lngIndex As Integer = 0 To SourceCompSegs.Length - 1
            oCurSeg = SourceCompSegs(lngIndex)
            ' A positive OSRadius marks the segment as an arc and any zero or negative value as a
            ' straight line. The two branches differ only in how Width and Height are measured and
            ' in the component type created.
            If oCurSeg.OSRadius > 0.0 Then
                ' The start and end points are stored in names that read reversed, but both are
                ' tested the same way for the minimum X and Y, so the assignment order does not
                ' change StartX or StartY.
                oEndPoint = oCurSeg.StartPoint
                oCurPoint = oCurSeg.EndPoint

                'get the startx, width and height
                'Note: these should be re-normalized if the actual
                'values are not f(0,0)
                If oEndPoint.X < oGeneralParams.StartX Then
                    oGeneralParams.StartX = oEndPoint.X
                End If

                If oCurPoint.X < oGeneralParams.StartX Then
                    oGeneralParams.StartX = oCurPoint.X
                End If

                If oEndPoint.Y < oGeneralParams.StartY Then
                    oGeneralParams.StartY = oEndPoint.Y
                End If

                If oCurPoint.Y < oGeneralParams.StartY Then
                    oGeneralParams.StartY = oCurPoint.Y
                End If

                ' For an arc the horizontal extent is measured to the corners of the segment's
                ' RadiusBox rather than to its end points, so a bulge beyond the end points still
                ' counts. The distance is taken from StartX as it stands after this segment
                ' lowered it. The second corner is only tried when the first did not already widen
                ' Width.
                If System.Math.Abs(oGeneralParams.StartX - oCurSeg.RadiusBox.EndPoint.X) > oGeneralParams.Width Then
                    oGeneralParams.Width = System.Math.Abs(oGeneralParams.StartX - oCurSeg.RadiusBox.EndPoint.X)
                ElseIf System.Math.Abs(oGeneralParams.StartX - oCurSeg.RadiusBox.StartPoint.X) > oGeneralParams.Width Then
                    oGeneralParams.Width = System.Math.Abs(oGeneralParams.StartX - oCurSeg.RadiusBox.StartPoint.X)
                End If

                ' Height follows the same rule as Width, using the Y of the RadiusBox corners
                ' measured from the current StartY.
                If System.Math.Abs(oGeneralParams.StartY - oCurSeg.RadiusBox.EndPoint.Y) > oGeneralParams.Height Then
                    oGeneralParams.Height = System.Math.Abs(oGeneralParams.StartY - oCurSeg.RadiusBox.EndPoint.Y)
                ElseIf System.Math.Abs(oGeneralParams.StartY - oCurSeg.RadiusBox.StartPoint.Y) > oGeneralParams.Height Then
                    oGeneralParams.Height = System.Math.Abs(oGeneralParams.StartY - oCurSeg.RadiusBox.StartPoint.Y)
                End If

                'create the radius component for this parameteric shape
                oGeneralParams.Components.Add(New RadiusComponent(oCurSeg))
            Else
                oEndPoint = oCurSeg.StartPoint
                oCurPoint = oCurSeg.EndPoint

                'get the startx, width and height
                'Note: these should be re-normalized if the actual
                'values are not f(0,0)
                If oEndPoint.X < oGeneralParams.StartX Then
                    oGeneralParams.StartX = oEndPoint.X
                End If

                If oCurPoint.X < oGeneralParams.StartX Then
                    oGeneralParams.StartX = oCurPoint.X
                End If

                If oEndPoint.Y < oGeneralParams.StartY Then
                    oGeneralParams.StartY = oEndPoint.Y
                End If

                If oCurPoint.Y < oGeneralParams.StartY Then
                    oGeneralParams.StartY = oCurPoint.Y
                End If

                ' For a line the extents come from its own end points. For example, a first
                ' segment from (0,0) to (10,0) sets StartX 0 and StartY 0, then Width |0-10| = 10
                ' and Height |0-0| = 0, since both beat the Double.MinValue start.
                If System.Math.Abs(oGeneralParams.StartX - oCurPoint.X) > oGeneralParams.Width Then
                    oGeneralParams.Width = System.Math.Abs(oGeneralParams.StartX - oCurPoint.X)
                ElseIf System.Math.Abs(oGeneralParams.StartX - oEndPoint.X) > oGeneralParams.Width Then
                    oGeneralParams.Width = System.Math.Abs(oGeneralParams.StartX - oEndPoint.X)
                End If

                If System.Math.Abs(oGeneralParams.StartY - oCurPoint.Y) > oGeneralParams.Height Then
                    oGeneralParams.Height = System.Math.Abs(oGeneralParams.StartY - oCurPoint.Y)
                ElseIf System.Math.Abs(oGeneralParams.StartY - oEndPoint.Y) > oGeneralParams.Height Then
                    oGeneralParams.Height = System.Math.Abs(oGeneralParams.StartY - oEndPoint.Y)
                End If

                'create the line component for this parameteric shape
                oGeneralParams.Components.Add(New LineComponent(oCurSeg))
            End If

            ' Reads the component added in this iteration. Only components located at Head,
            ' LeftHead or RightHead cast a facing vote, whether line or arc, and every other
            ' location is ignored.
            Select Case oGeneralParams.Components.Item(oGeneralParams.Components.Count - 1).ComponentType
                Case ComponentTypes.Line
                    Select Case CType(oGeneralParams.Components.Item(oGeneralParams.Components.Count - 1), LineComponent).ComponentLocation
                        Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                            oFacingCounter(CType(oGeneralParams.Components.Item(oGeneralParams.Components.Count - 1), LineComponent).GetFacing()) += 1
                        Case Else
                            'do nothing
                    End Select
                Case ComponentTypes.Radius
                    Select Case CType(oGeneralParams.Components.Item(oGeneralParams.Components.Count - 1), RadiusComponent).ComponentLocation
                        Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                            oFacingCounter(CType(oGeneralParams.Components.Item(oGeneralParams.Components.Count - 1), RadiusComponent).GetFacing()) += 1
                            ' Radius is overwritten by each head arc in turn, so with several head
                            ' arcs the last one in segment order supplies the value.
                            oGeneralParams.Radius = CType(oGeneralParams.Components.Item(oGeneralParams.Components.Count - 1), RadiusComponent).Radius
                        Case Else
                            'do nothing
                    End Select
            End Select
        Next lngIndex

        'now, run through all of the components once and get the small values associated
        'with the other measurements
        For lngIndex As Integer = 0 To SourceCompSegs.Length - 1
            ' This pass must follow the first, because it compares lengths against the final Width
            ' and Height. Arc segments are passed over here, since only their points are loaded
            ' and nothing is measured.
            oCurSeg = SourceCompSegs(lngIndex)
            If oCurSeg.OSRadius > 0.0 Then
                oCurPoint = oCurSeg.StartPoint
                oEndPoint = oCurSeg.EndPoint
            Else
                oCurPoint = oCurSeg.StartPoint
                oEndPoint = oCurSeg.EndPoint


                ' A line counts as horizontal when its end Y values differ by less than 0.001, and
                ' it qualifies for head length only when strictly shorter than Width. For example,
                ' with Width 10 a horizontal line of length 10 is skipped and one of length 3 is
                ' taken.
                If System.Math.Abs(oCurPoint.Y - oEndPoint.Y) < 0.001 AndAlso System.Math.Abs(oCurPoint.X - oEndPoint.X) < oGeneralParams.Width Then
                    'get the headlength if there is a valid segment
                    If oGeneralParams.HeadLength > Double.MinValue Then
                        ' Once a first candidate has replaced the Double.MinValue marker, only
                        ' shorter horizontal lines replace it, so HeadLength ends as the shortest
                        ' qualifying length. If no line qualifies it stays at Double.MinValue.
                        If System.Math.Abs(oCurPoint.X - oEndPoint.X) < oGeneralParams.HeadLength Then
                            oGeneralParams.HeadLength = System.Math.Abs(oCurPoint.X - oEndPoint.X)
                        End If
                    Else
                        oGeneralParams.HeadLength = System.Math.Abs(oCurPoint.X - oEndPoint.X)
                    End If
                End If

                ' This mirrors the head-length test for vertical lines, where X differs by less
                ' than 0.001 and the length is strictly below Height. The shortest such line
                ' becomes ShortSide, which otherwise stays at Double.MinValue.
                If System.Math.Abs(oCurPoint.X - oEndPoint.X) < 0.001 AndAlso System.Math.Abs(oCurPoint.Y - oEndPoint.Y) < oGeneralParams.Height Then
                    'get the short side if there is a valid segment
                    If oGeneralParams.ShortSide > Double.MinValue Then
                        If System.Math.Abs(oCurPoint.Y - oEndPoint.Y) < oGeneralParams.ShortSide Then
                            oGeneralParams.ShortSide = System.Math.Abs(oCurPoint.Y - oEndPoint.Y)
                        End If
                    Else
                        oGeneralParams.ShortSide = System.Math.Abs(oCurPoint.Y - oEndPoint.Y)
                    End If
                End If
            End If
        Next lngIndex

        Dim oDimensions As TwoDimensionalShapeMetadata = oGeneralParams.GenerateMetadataInformation
        'find the best facing measurement for this parametric component
        If oFacingCounter(WeltaRia.FacingTypes.Exterior) > oFacingCounter(WeltaRia.FacingTypes.Interior) Then
            oGeneralParams.Facing = WeltaRia.FacingTypes.Exterior
        ElseIf oFacingCounter(WeltaRia.FacingTypes.Interior) > oFacingCounter(WeltaRia.FacingTypes.Exterior) Then
            oGeneralParams.Facing = WeltaRia.FacingTypes.Interior
        End If

        ' Runs only after every measurement and Facing above is assigned, so whatever it derives
        ' from Components works with the complete list.
        oGeneralParams.RecalcuatePropertiesFromComponents()

        Return oGeneralParams
    End Function

    ''' <summary>
    ''' This function determines the dimensions that will be returned as nothing and removes
    ''' them from the generic measurement class version since a concrete instance of this 
    ''' exists.
    ''' </summary>
    ''' <param name="TargetDimensions"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUnavailableDimensionsList(ByVal TargetDimensions As List(Of ExtendedMeasurementTypes))
        ' Works on a copy, so the caller's list is never changed.
        Dim oResultList As New List(Of ExtendedMeasurementTypes)(TargetDimensions)
        Dim lngMeasurementIndex As Integer

        'GENERIC ITEMS
        lngMeasurementIndex = oResultList.IndexOf(ExtendedMeasurementTypes.StartX)
        ' StartX and StartY are removed unconditionally. Each IndexOf and RemoveAt pair removes
        ' only the first occurrence, so a type listed twice leaves its second copy in the result.
        If lngMeasurementIndex >= 0 Then
            oResultList.RemoveAt(lngMeasurementIndex)
        End If

        lngMeasurementIndex = oResultList.IndexOf(ExtendedMeasurementTypes.StartY)
        If lngMeasurementIndex >= 0 Then
            oResultList.RemoveAt(lngMeasurementIndex)
        End If

        'CONCRETE ITEMS
        lngMeasurementIndex = oResultList.IndexOf(ExtendedMeasurementTypes.Width)
        ' A concrete measure counts as available only when strictly positive. For example, with
        ' Width 12 and Height 0 a request for both returns a list that still holds Height. The
        ' Double.MinValue left unset by GenerateFromSegmentList also fails this test.
        If lngMeasurementIndex >= 0 AndAlso Me.Width > 0.0 Then
            oResultList.RemoveAt(lngMeasurementIndex)
        End If

        lngMeasurementIndex = oResultList.IndexOf(ExtendedMeasurementTypes.Height)
        If lngMeasurementIndex >= 0 AndAlso Me.Height > 0.0 Then
            oResultList.RemoveAt(lngMeasurementIndex)
        End If

        lngMeasurementIndex = oResultList.IndexOf(ExtendedMeasurementTypes.ShortSide)
        If lngMeasurementIndex >= 0 AndAlso Me.ShortSide > 0.0 Then
            oResultList.RemoveAt(lngMeasurementIndex)
        End If

        lngMeasurementIndex = oResultList.IndexOf(ExtendedMeasurementTypes.HeadLength)
        If lngMeasurementIndex >= 0 AndAlso Me.HeadLength > 0.0 Then
            oResultList.RemoveAt(lngMeasurementIndex)
        End If

        lngMeasurementIndex = oResultList.IndexOf(ExtendedMeasurementTypes.Radius)
        If lngMeasurementIndex >= 0 AndAlso Me.Radius > 0.0 Then
            oResultList.RemoveAt(lngMeasurementIndex)
        End If

        lngMeasurementIndex = oResultList.IndexOf(ExtendedMeasurementTypes.Face)
        If lngMeasurementIndex >= 0 AndAlso Me.FaceDimension > 0.0 Then
            oResultList.RemoveAt(lngMeasurementIndex)
        End If

        lngMeasurementIndex = oResultList.IndexOf(ExtendedMeasurementTypes.FacingDirection)
        ' Facing has no numeric value, so it counts as available whenever it differs from NotSet.
        If lngMeasurementIndex >= 0 AndAlso Me.Facing <> FacingTypes.NotSet Then
            oResultList.RemoveAt(lngMeasurementIndex)
        End If

        lngMeasurementIndex = oResultList.IndexOf(ExtendedMeasurementTypes.HorizontalDistance)
        If lngMeasurementIndex >= 0 AndAlso Me.HorizontalDistance > 0.0 Then
            oResultList.RemoveAt(lngMeasurementIndex)
        End If

        ' What remains is the requested list, in its original order, minus the types for which
        ' this instance already holds a usable value.
        Return oResultList
    End Function

    ''' <summary>
    ''' This routine generates and returns a list of measurement types allowed on
    ''' the shape specified in the call.
    ''' </summary>
    ''' <returns>List of ExtendedMeasurement Types</returns>
    ''' <remarks></remarks>
    Public Function GetMeasurementTypesForShape() As List(Of ExtendedMeasurementTypes)
        ' Delegates to the shared overload using this instance's Shape, so it throws the same
        ' NotImplementedException for any unlisted shape.
        Return GetMeasurementTypesForShape(Me.Shape)
    End Function

    ''' <summary>
    ''' This routine generates and returns a list of measurement types allowed on
    ''' the shape specified in the call.
    ''' </summary>
    ''' <returns>List of ExtendedMeasurement Types</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMeasurementTypesForShape(ByVal SourceShape As ExtendedShapes) As List(Of ExtendedMeasurementTypes)
        ' The 16 sets only the starting capacity. No case adds more than seven entries.
        Dim oResultList As New List(Of ExtendedMeasurementTypes)(16)

        ' Every case includes StartX and StartY. The cases differ in which of Width, Height,
        ' Radius, ShortSide, HeadLength, Face, FacingDirection and HorizontalDistance are added.
        Select Case SourceShape
            'data holders
            Case ExtendedShapes.Rectangle, ExtendedShapes.StandardRect, ExtendedShapes.NotSpecified, ExtendedShapes.IsoscelesTriangle, ExtendedShapes.Hexagon, ExtendedShapes.Octagon
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
            Case ExtendedShapes.RightTriangle
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.FacingDirection)
            Case ExtendedShapes.ExtendedRightTriangle
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.FacingDirection)
                oResultList.Add(ExtendedMeasurementTypes.ShortSide)
            Case ExtendedShapes.ExtendedIsoscelesTriangle
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.ShortSide)
            Case ExtendedShapes.ClippedCorner
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.FacingDirection)
                oResultList.Add(ExtendedMeasurementTypes.ShortSide)
                oResultList.Add(ExtendedMeasurementTypes.HeadLength)
            Case ExtendedShapes.DoubleClippedCorner
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.ShortSide)
                oResultList.Add(ExtendedMeasurementTypes.HeadLength)
            Case ExtendedShapes.Diamond
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)

                'Radius Components
            Case ExtendedShapes.HalfRound, ExtendedShapes.Eyebrow
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
            Case ExtendedShapes.ExtendedHalfRound, ExtendedShapes.ExtendedEyebrow
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
                oResultList.Add(ExtendedMeasurementTypes.ShortSide)
            Case ExtendedShapes.QuarterRound, ExtendedShapes.QuarterEyebrow
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.FacingDirection)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
            Case ExtendedShapes.ExtendedQuarterRound, ExtendedShapes.ExtendedQuarterEyebrow
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.FacingDirection)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
                oResultList.Add(ExtendedMeasurementTypes.ShortSide)
            Case ExtendedShapes.GothicEyebrow
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
            Case ExtendedShapes.ExtendedGothicEyebrow
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
                oResultList.Add(ExtendedMeasurementTypes.ShortSide)
            ' FullCircle reports only its position and Radius, with no Width or Height.
            Case ExtendedShapes.FullCircle
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
            Case ExtendedShapes.ExtendedInverseEyebrow
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
            Case ExtendedShapes.ExtendedOgeeEyebrow
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
                oResultList.Add(ExtendedMeasurementTypes.ShortSide)

                'Interior framing types
            Case ExtendedShapes.ArchOutArchIn, ExtendedShapes.ArchOutRectIn, ExtendedShapes.RectOutArchIn, _
                ExtendedShapes.InvArchOutInvArchIn, ExtendedShapes.InvArchOutRectIn, ExtendedShapes.RectOutInvArchIn, _
                ExtendedShapes.ArchOutInvArchIn, ExtendedShapes.InvOgeeOutOgeeIn, ExtendedShapes.RectOutInvOgeeIn, _
                ExtendedShapes.OgeeOutInvOgeeIn, ExtendedShapes.InvOgeeOutRectIn, ExtendedShapes.InvOgeeOutInvOgeeIn, _
                ExtendedShapes.RectOutOgeeIn, ExtendedShapes.OgeeOutRectIn, ExtendedShapes.OgeeOutOgeeIn
                ' These framing shapes report Width and Face but no Height.
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
                oResultList.Add(ExtendedMeasurementTypes.Face)
            Case ExtendedShapes.QuarterArchOutQuarterArchIn, ExtendedShapes.QuarterArchOutRectIn, ExtendedShapes.RectOutQuarterArchIn, _
    ExtendedShapes.InvQuarterArchOutInvQuarterArchIn, ExtendedShapes.InvQuarterArchOutRectIn, ExtendedShapes.RectOutInvQuarterArchIn, _
    ExtendedShapes.QuarterArchOutInvQuarterArchIn, ExtendedShapes.HalfOgeeOutHalfOgeeIn
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
                oResultList.Add(ExtendedMeasurementTypes.Face)
                oResultList.Add(ExtendedMeasurementTypes.FacingDirection)
            Case ExtendedShapes.FrenchOgeeOutFrenchOgeeIn, ExtendedShapes.FrenchOgeeOutRectIn, ExtendedShapes.RectOutFrenchOgeeIn
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Face)
                oResultList.Add(ExtendedMeasurementTypes.FacingDirection)
            ' The horizontal rectangle takes Width while the vertical one below takes Height. In
            ' the GC_ routines the missing extent of each is drawn from FaceDimension.
            Case ExtendedShapes.StandardHorizontalRect
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Face)
            Case ExtendedShapes.StandardVerticalRect
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Face)
            Case ExtendedShapes.BulletRail
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Face)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
            ' Only this shape and RectOutDoubleArchIn report HorizontalDistance.
            Case ExtendedShapes.ArchDefRectOutArchDefRectIn
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Face)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
                oResultList.Add(ExtendedMeasurementTypes.HorizontalDistance)
            Case ExtendedShapes.TrueCircleRail
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
            Case ExtendedShapes.PeakedOutInvPeakedIn
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Face)
            Case ExtendedShapes.ScallopOutInvScallopIn
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.Height)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
            Case ExtendedShapes.RectOutDoubleArchIn
                oResultList.Add(ExtendedMeasurementTypes.Width)
                oResultList.Add(ExtendedMeasurementTypes.StartX)
                oResultList.Add(ExtendedMeasurementTypes.StartY)
                oResultList.Add(ExtendedMeasurementTypes.Face)
                oResultList.Add(ExtendedMeasurementTypes.Radius)
                oResultList.Add(ExtendedMeasurementTypes.HorizontalDistance)
            Case Else
                ' Any ExtendedShapes member without a case, including one added to the enum later,
                ' ends here and throws.
                Throw New NotImplementedException("Shape " & SourceShape.ToString & " has not been implemented for dimensioning")
        End Select

        Return oResultList
    End Function

#End Region

#Region "   Generate Component Functions"

    ''' <summary>
    ''' This function generates the components description for straight vertical rectangle 
    ''' shaped openings.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GC_StandardVerticalRect() As Boolean
        ' Appends four lines to oComponents without clearing it: LeftSide up, Head across,
        ' RightSide down and Sill back, each starting at the previous line's end point, so the
        ' outline closes. The head end X reduces to StartX + FaceDimension, because the left side
        ' ends at StartX. For example, StartX 2, StartY 0, Height 5 and FaceDimension 1 give (2,0)
        ' to (2,5) to (3,5) to (3,0) to (2,0).
        Dim blnResult As Boolean = False

        'generate the left side
        oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                          New PointD(Me.StartX, Me.StartY + Me.Height), _
                                          ComponentLocations.LeftSide))

        'generate the head side of the standard rectangle
        oComponents.Add(New LineComponent(New PointD(oComponents(oComponents.Count - 1).EndPoint.X, oComponents(oComponents.Count - 1).EndPoint.Y), _
                                          New PointD(Me.StartX + (Me.FaceDimension - (oComponents(oComponents.Count - 1).EndPoint.X - Me.StartX)), (Me.StartY + Me.Height)), _
                                          ComponentLocations.Head))

        'generate the right side of the standard rectangle
        oComponents.Add(New LineComponent(New PointD(oComponents(oComponents.Count - 1).EndPoint.X, oComponents(oComponents.Count - 1).EndPoint.Y), _
                                          New PointD(Me.StartX + Me.FaceDimension, Me.StartY), _
                                          ComponentLocations.RightSide))

        'generate the sill of the standard rectangle
        oComponents.Add(New LineComponent(New PointD(oComponents(oComponents.Count - 1).EndPoint.X, oComponents(oComponents.Count - 1).EndPoint.Y), _
                                          New PointD(Me.StartX, Me.StartY), _
                                          ComponentLocations.Sill))

        ' Nothing in the routine can report failure, so it always returns True.
        blnResult = True
        Return blnResult
    End Function

    ''' <summary>
    ''' This function genereates the components description for a standard rectangle with
    ''' a straigh head.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GC_StandardHorizontalRect() As Boolean
        ' Mirrors the vertical routine with the roles swapped. Width spans across and
        ' FaceDimension sets the height. For example, StartX 0, StartY 0, Width 4 and
        ' FaceDimension 1 give (0,0) to (0,1) to (4,1) to (4,0) to (0,0), appended to oComponents
        ' without clearing it.
        Dim blnResult As Boolean = False

        'generate the left side of the standard rectangle
        oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                               New PointD(Me.StartX, Me.StartY + Me.FaceDimension), _
                                               ComponentLocations.LeftSide))

        'generate the head side of the standard rectangle
        oComponents.Add(New LineComponent(New PointD(oComponents(oComponents.Count - 1).EndPoint.X, oComponents(oComponents.Count - 1).EndPoint.Y), _
                                          New PointD(Me.StartX + (Me.Width - (oComponents(oComponents.Count - 1).EndPoint.X - Me.StartX)), (Me.StartY + Me.FaceDimension)), _
                                          ComponentLocations.Head))

        'generate the right side of the standard rectangle
        oComponents.Add(New LineComponent(New PointD(oComponents(oComponents.Count - 1).EndPoint.X, oComponents(oComponents.Count - 1).EndPoint.Y), _
                                          New PointD(Me.StartX + Me.Width, Me.StartY), _
                                          ComponentLocations.RightSide))

        'generate the sill of the standard rectangle
        oComponents.Add(New LineComponent(New PointD(oComponents(oComponents.Count - 1).EndPoint.X, oComponents(oComponents.Count - 1).EndPoint.Y), _
                                          New PointD(Me.StartX, Me.StartY), _
                                          ComponentLocations.Sill))

        ' Always returns True, since no step is checked for failure.
        blnResult = True
        Return blnResult
    End Function


    ''' <summary>
    ''' This function generates the components of an opening that has an interior of an
    ''' arch and the exterior of an arch.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GC_ArchOutArchIn() As Boolean
        ' Builds an arched band. The inner sill arc comes from the two bottom corners and Radius,
        ' and the head is a concentric arc whose radius is larger by FaceDimension. The three
        ' straight and curved pieces of the band go in first and the sill arc goes in last, so the
        ' loop runs left side, head, right side, sill.
        Dim blnResult As Boolean = False
        Dim oHeadEnd As New RadiusComponent(ComponentLocations.Head)
        ' The sill arc runs from the bottom-right corner (StartX + Width, StartY) to the
        ' bottom-left corner (StartX, StartY). Its CenterPoint then anchors the head arc.
        Dim oSillEng As New RadiusComponent(ComponentLocations.Sill)

        'generate the sill 
        oSillEng.CalculateFromStartPointEndPointRadius(New PointD(Me.StartX + Me.Width, Me.StartY), New PointD(Me.StartX, Me.StartY), Radius)

        'generate the head end by creating a parallel arc from the inside end
        oHeadEnd.Radius = (oSillEng.Radius + Me.FaceDimension)
        ' Sharing the center keeps the head parallel to the sill at a constant distance of
        ' FaceDimension.
        oHeadEnd.CenterPoint = oSillEng.CenterPoint
        ' The angles are chosen so that cos(angle) times the head radius equals Width / 2, which
        ' puts the head's end points Width / 2 either side of the shared center. For example,
        ' Width 8, sill radius 5 and FaceDimension 1 give radius 6, a start angle of acos(4/6) ≈
        ' 0.841 and an end angle of π − 0.841 ≈ 2.300. If Width / 2 exceeds that radius, Math.Acos
        ' returns NaN.
        oHeadEnd.StartAngle = Math.Acos((Me.Width / 2) / oHeadEnd.Radius)
        oHeadEnd.EndAngle = Math.PI - Math.Acos((Me.Width / 2) / oHeadEnd.Radius)

        'append the three sides of the diagonal rectangle
        Me.oComponents.Add(New LineComponent(oSillEng.EndPoint, oHeadEnd.EndPoint, ComponentLocations.LeftSide))
        ' The head is added reversed so that it runs from the left side's end toward the right
        ' side's start. Its unreversed StartPoint and EndPoint are still used for the side lines.
        Me.oComponents.Add(oHeadEnd.GenerateReverseLine)
        ' The right side joins the head's start back down to the sill's start, the bottom-right
        ' corner, where the sill arc then begins.
        Me.oComponents.Add(New LineComponent(oHeadEnd.StartPoint, oSillEng.StartPoint, ComponentLocations.RightSide))

        'append the interior of the arch
        Me.oComponents.Add(oSillEng)

        ' Always returns True.
        blnResult = True
        Return blnResult
    End Function

    ''' <summary>
    ''' This function generates the components of an opening that has an interior of a rect and
    ''' the exterior of an arch.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GC_ArchOutRectIn() As Boolean
        ' Builds a rectangle FaceDimension tall whose head is an arc of Radius across the top
        ' corners. The four pieces are appended to oComponents in order: left side, head, right
        ' side and sill.
        Dim blnResult As Boolean = False
        Dim oHeadOut As RadiusComponent

        'create the inner rectangle
        'generate the left side of the standard rectangle
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                             New PointD(Me.StartX, Me.StartY + Me.FaceDimension), _
                                             ComponentLocations.LeftSide))

        'Add the exterior outline
        oHeadOut = New RadiusComponent(ComponentLocations.Head)
        ' The arc is computed from the top-right corner to the top-left corner, the opposite of
        ' the outline's travel, hence the reversal that follows.
        oHeadOut.CalculateFromStartPointEndPointRadius(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), _
                                                       New PointD(Me.StartX, Me.StartY + Me.FaceDimension), _
                                                       Me.Radius)
        'reverse it so that it is added facing the right direction
        oHeadOut = oHeadOut.GenerateReverseLine()
        ' The reversed copy is what gets stored. The right side is then built from this last
        ' entry, so the reversal must happen before the add.
        Me.oComponents.Add(oHeadOut)

        'generate the right side of the standard rectangle
        Me.oComponents.Add(New LineComponent(Me.oComponents(Me.oComponents.Count - 1), _
                                             New PointD(Me.StartX + Me.Width, Me.StartY), _
                                             ComponentLocations.RightSide))

        'generate the sill of the standard rectangle
        Me.oComponents.Add(New LineComponent(Me.oComponents(Me.oComponents.Count - 1), _
                                             New PointD(Me.StartX, Me.StartY), _
                                             ComponentLocations.Sill))
        ' Always returns True.
        blnResult = True
        Return blnResult
    End Function


    ''' <summary>
    ''' This function generates the components for a shape that is an exterior rect opening
    ''' and an interior arch.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GC_RectOutArchIn() As Boolean
        ' Builds a rectangle FaceDimension tall whose sill is an arc of Radius. The arc is
        ' computed first but appended last, so the order stays left side, head, right side, sill.
        ' The right side ends at (StartX + Width, StartY), which is the point the arc starts from.
        Dim blnResult As Boolean = False
        Dim oSillIn As New RadiusComponent(ComponentLocations.Sill)

        'generate the sill into the shape as a radius component
        oSillIn.CalculateFromStartPointEndPointRadius(New PointD(Me.StartX + Me.Width, Me.StartY), New PointD(Me.StartX, Me.StartY), Me.Radius)

        'generate the left side of the shape
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), _
                                             New PointD(Me.StartX, Me.StartY + Me.FaceDimension), _
                                             ComponentLocations.LeftSide))

        'generate the head of the shape
        Me.oComponents.Add(New LineComponent(Me.oComponents(Me.oComponents.Count - 1), _
                                             New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), _
                                             ComponentLocations.Head))

        'generate the right side of the shape
        Me.oComponents.Add(New LineComponent(Me.oComponents(Me.oComponents.Count - 1), _
                                             New PointD(Me.StartX + Me.Width, Me.StartY), _
                                             ComponentLocations.RightSide))

        'generate the line backto the sill ofthe shape
        Me.oComponents.Add(oSillIn)

        ' Always returns True.
        blnResult = True
        Return blnResult
    End Function

    ''' <summary>
    ''' This function generates the components for opening shapes with invarch and invarch.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GC_InvArchOutInvArchIn() As Boolean
        ' Builds a band bent the opposite way. The head arc runs between the two bottom corners
        ' with Radius, and the sill is a concentric arc larger by FaceDimension that sweeps the
        ' lower half, between π and 2π. The whole component list is then shifted vertically.
        Dim blnResult As Boolean = False
        Dim oComp As IComponent
        Dim oSillIn As New RadiusComponent(ComponentLocations.Sill)
        Dim oHeadOut As New RadiusComponent(ComponentLocations.Head)
        Dim rcfResults As System.Drawing.RectangleF

        'Generate both the hole for the heand and the sill
        oHeadOut.CalculateFromStartPointEndPointRadius(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX + Me.Width, Me.StartY), Me.Radius)

        'correct the endangle for a convex or non-rectangular head
        If oHeadOut.EndAngle <= 0.0 Then oHeadOut.EndAngle += (2 * Math.PI)

        'generate the sill 
        oSillIn.Radius = oHeadOut.Radius + (Me.FaceDimension)
        oSillIn.CenterPoint = oHeadOut.CenterPoint
        ' As in GC_ArchOutArchIn, cos(angle) times the sill radius gives Width / 2, but the angles
        ' here are offset into the range π to 2π. For example, Width 8 and sill radius 6 give a
        ' start of π + 0.841 ≈ 3.983 and an end of 2π − 0.841 ≈ 5.442.
        oSillIn.StartAngle = (Math.PI + Math.Acos((Me.Width / 2) / oSillIn.Radius))
        oSillIn.EndAngle = ((2 * Math.PI) - Math.Acos((Me.Width / 2) / oSillIn.Radius))
        ' The box is taken from the sill arc before anything is shifted. It is a
        ' System.Drawing.RectangleF, so its Bottom is a Single-precision value.
        rcfResults = oSillIn.GetRadiusBox

        ' The sides join the sill's ends to the head's ends. The sill is stored reversed so that
        ' it runs from the right side's end back to the left side's start, closing the loop.
        Me.oComponents.Add(New LineComponent(oSillIn.StartPoint, oHeadOut.StartPoint, ComponentLocations.LeftSide))
        Me.oComponents.Add(oHeadOut)
        Me.oComponents.Add(New LineComponent(oHeadOut.EndPoint, oSillIn.EndPoint, ComponentLocations.RightSide))
        Me.oComponents.Add(oSillIn.GenerateReverseLine)

        'adjust the measurements so they are all positive
        For Each oComp In Me.oComponents
            ' Both points passed to Translate have X of 0, so only the vertical offset between the
            ' sill box's Bottom and StartY is involved. The loop covers every entry in
            ' oComponents, including any that were present before this routine appended its four.
            oComp.Translate(New PointD(0.0, rcfResults.Bottom), _
                            New PointD(0.0, Me.StartY))
        Next
        blnResult = True

        ' Always returns True.
        Return blnResult
    End Function

#End Region


End Class
