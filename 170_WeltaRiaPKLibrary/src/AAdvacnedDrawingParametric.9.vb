Imports System.ComponentModel
Imports System.Xml
Imports ZALDETIA.CommonLibrary
Imports System.Globalization
Imports System.Math
Imports System.Reflection

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric, INotifyPropertyChanged

    ''' <summary>
    ''' Builds a rail whose head and sill are arcs of one circle centered in the rail, with straight
    ''' ends at both sides. Returns False when the rail lines do not cut the circle.
    ''' </summary>
    Private Function GC_BulletRail() As Boolean
        Dim CircleComponent As RadiusComponent
        Dim HeadPoints() As PointD
        Dim HeadLine As LineComponent
        Dim SillPoints() As PointD
        Dim SillLine As LineComponent
        Dim ReturnValue As Boolean = False
        Dim HeadArc, SillArc As RadiusComponent
        Dim comp As IComponent

        ' A radius of half the width or more is reset to zero and a default radius is requested.
        ' Unless that request sets a new value, a zero radius meets neither rail line, and the
        ' method adds nothing and returns False.
        If Radius >= Width / 2 Then
            Radius = 0
            OnDefaultPropertyRequested(New ExtendedMeasurementTypes() {ExtendedMeasurementTypes.Radius})
        End If

        ' The circle's center sits at mid-width and mid-face. The head line at center +
        ' FaceDimension/2 is then StartY + FaceDimension, and the sill line at center -
        ' FaceDimension/2 is StartY.
        CircleComponent = New RadiusComponent(Radius, New PointD(StartX + Width / 2, StartY + FaceDimension / 2), 0, 2 * Math.PI, ComponentLocations.NotSpecified)
        HeadLine = New LineComponent(New PointD(StartX, CircleComponent.CenterPoint.Y + FaceDimension / 2), New PointD(StartX + Width, CircleComponent.CenterPoint.Y + FaceDimension / 2))
        SillLine = New LineComponent(New PointD(StartX, CircleComponent.CenterPoint.Y - FaceDimension / 2), New PointD(StartX + Width, CircleComponent.CenterPoint.Y - FaceDimension / 2))
        ' A horizontal line at distance FaceDimension/2 from the center cuts the circle only when
        ' Radius > FaceDimension/2. For example, with Radius 30 and FaceDimension 40, the points
        ' sit at x = center ± sqrt(900 - 400) ≈ ± 22.36.
        HeadPoints = HeadLine.GetIntersectionPoints(CircleComponent).ToArray
        SillPoints = SillLine.GetIntersectionPoints(CircleComponent).ToArray

        ' If either rail line misses the circle, no components are added and the method returns
        ' False, so callers must check the result.
        If HeadPoints.Length >= 2 And SillPoints.Length >= 2 Then
            oComponents.Add(New LineComponent(New PointD(StartX, CircleComponent.CenterPoint.Y - FaceDimension / 2), New PointD(StartX, CircleComponent.CenterPoint.Y + FaceDimension / 2), ComponentLocations.LeftSide))
            ' Each chained line is built from the last added component so the outline stays
            ' connected. Reordering these adds changes which segment each line starts from.
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), HeadPoints(1), ComponentLocations.LeftHead))
            HeadArc = New RadiusComponent(ComponentLocations.Head)
            HeadArc.CalculateFromStartPointEndPointRadius(HeadPoints(0), HeadPoints(1), Radius)
            ' The head arc is calculated between the two head points and then reversed, so its
            ' direction matches the order of the outline.
            HeadArc = HeadArc.GenerateReverseLine
            oComponents.Add(HeadArc)
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, CircleComponent.CenterPoint.Y + FaceDimension / 2), ComponentLocations.RightHead))
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, CircleComponent.CenterPoint.Y - FaceDimension / 2), ComponentLocations.RightSide))
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), SillPoints(0), ComponentLocations.RightSill))
            SillArc = New RadiusComponent(ComponentLocations.Sill)
            SillArc.CalculateFromStartPointEndPointRadius(SillPoints(1), SillPoints(0), Radius)
            SillArc = SillArc.GenerateReverseLine
            oComponents.Add(SillArc)
            oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, CircleComponent.CenterPoint.Y - FaceDimension / 2), ComponentLocations.LeftSill))

            For Each comp In Components
                ' The two points differ only in Y, by the absolute height of the sill arc's radius
                ' box. This shifts the whole outline vertically by that amount after it is built.
                comp.Translate(New PointD(0, StartY), New PointD(0, StartY + Abs(SillArc.GetRadiusBox.Height)))
            Next

            ReturnValue = True
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Builds a rectangle whose head and sill are both replaced by arcs between points inset
    ''' HorizontalDistance from each side. For example, with Width 100 and HorizontalDistance 20,
    ''' each arc spans x 20 to 80, a chord of 60.
    ''' </summary>
    Private Function GC_ArchDefRectOutArchDefRectIn() As Boolean
        Dim HeadArc, SillArc As RadiusComponent
        Dim ReturnValue As Boolean = False

        oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + HorizontalDistance, StartY + FaceDimension), ComponentLocations.LeftHead))
        HeadArc = New RadiusComponent(ComponentLocations.Head)
        HeadArc.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width - HorizontalDistance, StartY + FaceDimension), New PointD(StartX + HorizontalDistance, StartY + FaceDimension), Radius)
        HeadArc = HeadArc.GenerateReverseLine
        oComponents.Add(HeadArc)
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + FaceDimension), ComponentLocations.RightHead))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width - HorizontalDistance, StartY), ComponentLocations.RightSill))
        SillArc = New RadiusComponent(ComponentLocations.Sill)
        ' Unlike the head arc, the sill arc is added as calculated, without reversing.
        SillArc.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width - HorizontalDistance, StartY), New PointD(StartX + HorizontalDistance, StartY), Radius)
        oComponents.Add(SillArc)
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.LeftSill))

        ReturnValue = True
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Builds a rail cut from a full circle of the given radius. The head and sill arcs share one
    ''' center, and vertical lines join them at the rail edges.
    ''' </summary>
    Private Function GC_TrueCircleRail() As Boolean
        Dim ArcCenter As PointD
        Dim HeadArc, SillArc As RadiusComponent
        Dim ReturnValue As Boolean = False

        If Radius <= 0 OrElse Radius < Width / 2 Then
            Return ReturnValue
        End If

        ' The center is Radius above StartY, so the circle's lowest point is at StartY.
        ArcCenter = New PointD(StartX + Width / 2, StartY + Radius)
        HeadArc = New RadiusComponent(ComponentLocations.Head)
        SillArc = New RadiusComponent(ComponentLocations.Sill)

        HeadArc.CenterPoint = ArcCenter
        HeadArc.Radius = Radius
        ' Acos needs Width/2/Radius in [-1, 1], so Radius must be at least Width/2. For example,
        ' with Width 100 and Radius 100, Acos(0.5) = π/3, so the head runs from 2π/3 to π/3 and
        ' the sill from 5π/3 to 4π/3.
        HeadArc.StartAngle = Math.PI - Acos(Width / 2 / Radius)
        HeadArc.EndAngle = Acos(Width / 2 / Radius)

        SillArc.CenterPoint = ArcCenter
        SillArc.Radius = Radius
        SillArc.StartAngle = 2 * Math.PI - Acos(Width / 2 / Radius)
        SillArc.EndAngle = Math.PI + Acos(Width / 2 / Radius)

        ' At these angles the arc ends sit at x = center ± Radius·cos(Acos(W/2R)) = center ±
        ' Width/2. The side lines therefore land exactly on StartX and StartX + Width. With R =
        ' 100 and W = 100 each side is 2·100·sin(π/3) ≈ 173.2 tall.
        oComponents.Add(New LineComponent(SillArc.EndPoint, HeadArc.StartPoint, ComponentLocations.LeftSide))
        oComponents.Add(HeadArc)
        oComponents.Add(New LineComponent(HeadArc.EndPoint, SillArc.StartPoint, ComponentLocations.RightSide))
        Components.Add(SillArc)

        ReturnValue = True
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Builds a six-sided outline with vertical sides of height FaceDimension centered on
    ''' mid-height, rising to a peak at mid-width top and mid-width bottom. For example, with Height
    ''' 100 and FaceDimension 20, the sides run from y 40 to 60.
    ''' </summary>
    Private Function GC_PeakedOutInvPeakedIn() As Boolean
        Dim ReturnValue As Boolean = False

        oComponents.Add(New LineComponent(New PointD(StartX, StartY + Height / 2 - FaceDimension / 2), New PointD(StartX, StartY + Height / 2 + FaceDimension / 2), ComponentLocations.LeftSide))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width / 2, StartY + Height), ComponentLocations.LeftHead))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height / 2 + FaceDimension / 2), ComponentLocations.RightHead))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height / 2 - FaceDimension / 2), ComponentLocations.RightSide))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width / 2, StartY), ComponentLocations.RightSill))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY + Height / 2 - FaceDimension / 2), ComponentLocations.LeftSill))

        ReturnValue = True
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Builds a panel whose full-height vertical sides are joined by four arcs. The arcs are taken
    ''' from two side arcs of the given radius, split where those arcs cross.
    ''' </summary>
    Private Function GC_ScallopOutInvScallopIn() As Boolean
        Dim LeftHeadArc, LeftArc As RadiusComponent
        Dim LeftLine As LineComponent
        Dim LeftSillArc As RadiusComponent
        Dim IntersectionPoints As List(Of PointD)
        Dim RightHeadArc, RightArc As RadiusComponent
        Dim RightLine As LineComponent
        Dim RightSillArc As RadiusComponent
        Dim ReturnValue As Boolean = False
        Dim TopPoint, BottomPoint As PointD

        LeftLine = New LineComponent
        RightLine = New LineComponent
        LeftHeadArc = New RadiusComponent(ComponentLocations.LeftHead)
        RightHeadArc = New RadiusComponent(ComponentLocations.RightHead)
        LeftSillArc = New RadiusComponent(ComponentLocations.LeftSill)
        RightSillArc = New RadiusComponent(ComponentLocations.RightSill)
        LeftArc = New RadiusComponent
        RightArc = New RadiusComponent
        IntersectionPoints = New List(Of PointD)

        LeftLine.ComponentLocation = ComponentLocations.LeftSide
        LeftLine.StartPoint = New PointD(StartX, StartY)
        LeftLine.EndPoint = New PointD(StartX, StartY + Height)

        RightLine.ComponentLocation = ComponentLocations.RightSide
        RightLine.StartPoint = New PointD(StartX + Width, StartY + Height)
        RightLine.EndPoint = New PointD(StartX + Width, StartY)

        LeftArc.ComponentLocation = ComponentLocations.Head
        RightArc.ComponentLocation = ComponentLocations.Head
        ' The left arc runs from the top of the left side to its bottom, and the right arc from
        ' the top of the right side to its bottom.
        LeftArc.CalculateFromStartPointEndPointRadius(LeftLine.EndPoint, LeftLine.StartPoint, Radius)
        RightArc.CalculateFromStartPointEndPointRadius(RightLine.StartPoint, RightLine.EndPoint, Radius)
        ' Subtracting a full turn leaves the end point where it was but changes the angular range
        ' the arc covers. The intersection test below works on that range.
        LeftArc.EndAngle = LeftArc.EndAngle - 2 * Math.PI

        IntersectionPoints = LeftArc.GetIntersectionPoints(RightArc)
        ' The four corner arcs are only calculated when the two side arcs cross at exactly two
        ' points. Otherwise they are still added, with only their locations set, and the method
        ' still returns True.
        If IntersectionPoints.Count = 2 Then
            ' The higher of the two crossing points becomes the head meeting point and the lower
            ' one the sill meeting point.
            If IntersectionPoints(0).Y > IntersectionPoints(1).Y Then
                TopPoint = IntersectionPoints(0)
                BottomPoint = IntersectionPoints(1)
            Else
                TopPoint = IntersectionPoints(1)
                BottomPoint = IntersectionPoints(0)
            End If

            LeftHeadArc.CalculateFromStartPointEndPointRadius(TopPoint, LeftArc.StartPoint, LeftArc.Radius)
            LeftHeadArc = LeftHeadArc.GenerateReverseLine
            RightHeadArc.CalculateFromStartPointEndPointRadius(RightArc.StartPoint, TopPoint, RightArc.Radius)
            RightHeadArc = RightHeadArc.GenerateReverseLine
            RightSillArc.CalculateFromStartPointEndPointRadius(BottomPoint, RightArc.EndPoint, RightArc.Radius)
            RightSillArc = RightSillArc.GenerateReverseLine
            LeftSillArc.CalculateFromStartPointEndPointRadius(LeftArc.EndPoint, BottomPoint, LeftArc.Radius)
            LeftSillArc = LeftSillArc.GenerateReverseLine
        End If

        ' This add order sets the outline order: left side, head arcs, right side, then sill arcs.
        oComponents.Add(LeftLine)
        oComponents.Add(LeftHeadArc)
        oComponents.Add(RightHeadArc)
        oComponents.Add(RightLine)
        oComponents.Add(RightSillArc)
        oComponents.Add(LeftSillArc)

        ReturnValue = True
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Builds a rectangle with a flat head and a sill made of two arcs joined by a straight run of
    ''' length HorizontalDistance.
    ''' </summary>
    Private Function GC_RectOutDoubleArchIn() As Boolean
        Dim ArcWidth As Double
        Dim LeftSillArc, RightSillArc As RadiusComponent
        Dim ReturnValue As Boolean = False

        LeftSillArc = New RadiusComponent
        RightSillArc = New RadiusComponent
        ' For example, with Width 100 and HorizontalDistance 40, ArcWidth is 30: the arcs span x 0
        ' to 30 and 70 to 100, with a flat sill from 30 to 70.
        ArcWidth = (Width - HorizontalDistance) / 2

        LeftSillArc.ComponentLocation = ComponentLocations.Sill
        LeftSillArc.CalculateFromStartPointEndPointRadius(New PointD(StartX + ArcWidth, StartY), New PointD(StartX, StartY), Radius)
        RightSillArc.ComponentLocation = ComponentLocations.Sill
        RightSillArc.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY), New PointD(StartX + Width - ArcWidth, StartY), Radius)

        oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + FaceDimension), ComponentLocations.Head))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
        oComponents.Add(RightSillArc)
        ' The sill arcs are calculated first because this middle line is built from their end
        ' points.
        oComponents.Add(New LineComponent(RightSillArc.EndPoint, LeftSillArc.StartPoint, ComponentLocations.Sill))
        oComponents.Add(LeftSillArc)

        ReturnValue = True
        Return ReturnValue
    End Function

#Region " Serialization "
    ''' <summary>
    ''' Returns a string that is XML serialized representing this ADP in its full glory including all Components,
    ''' Metes and Bounds, DrawingSettings, DrawingDetails, MeasurementsInfo and AssignedOffsetSettings
    ''' ADP Child classes should override this in order to persist their unique properties
    ''' </summary>
    ''' <param name="ForStandard">If True, we are serializing for a standards file</param>
    ''' <param name="ForHashCode">If True, we are adding an XML tag indexed by the hash code serialized </param>
    ''' <returns>A string containing the XML serialization for this ADP and all of its associated objects</returns>
    ''' <remarks>Various classes will have values that are differnet and not worth persisiting if they 
    ''' equal the same property on a newly constructed instance of that class.  Given that, to insure that we
    ''' are not saving data that is not useful we construct a new instance of the calss and compare each prop to
    ''' the values of the new object.  If they are equal, no need to serailize, if they are not equal, then 
    ''' serialization is required so that the material that is read in has the correct properties.  Note this is a 
    ''' convention we are abiding by for Xml reading and writing.  We begin with the Elementary Types (doubles,
    ''' status, orientation, PointD structure etc.  We will build serializations  for each child, starting with
    ''' Components.  Components owned by the ADP itself are known (they are in the Components collection).
    ''' Components used by MB's are serialized by the MBs themseleves, but exist in for the ADP in two ways.
    ''' first the SourceComponentID will match the CompID of a component in the Components collection.  It is
    ''' an inefficiency to have saved a given component twice, and can create issues when reading back in as
    ''' we may be dealing with the same component twice.  On top of the so there is an oSourceComponent refernence that
    ''' cannot have repeat entries (you cant have a reference to the same object twice.  Because of that, in 
    ''' manipulating components an MoveComponentToMB function is used to move a Component oMBComponent or 
    ''' oMBComponent to a MB.  The indidual MB serialization is not connected to the ADP smarts.  It says
    ''' essentially write the serialization for the MB.  Here we are looping through all of the components that
    ''' belong to the ADP (not the MBs).  In doing this we must verify that a given component is not on an MB.  Now
    ''' this loop would array over those has obe the mbs are dependent on the ADP Components to be created first.
    ''' For that reason they are excluded  here, with the mB being responsible for storing those components.
    ''' when the ADP is reading from file, all of the adp components are created.  Then each MB is told 
    ''' to read from file, at which time the ADP function AssignMBComponent or AssignMBRailComponent is used to push
    ''' the component out of the components collection into the MB's components collection, and assign the MBComponent
    '''  or MBRailComponent Reference
    ''' when saving an ADP  if the component has a SourceComponentID the SourceComponentID and CompID will be 
    ''' serailized.  Every component has a Serailization routine in ASerializeableShape.  Components that belong
    ''' to MBs persist all of their data in the SourceComponent Information.  FOr components that only have an
    ''' SOurceComponentID, the SourceComponent is queried from the MB and used for the same purpose.
    ''' </remarks>
    Public Overrides Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        Dim returnvalue As New System.Text.StringBuilder
        Dim writer As XmlWriter = XmlWriter.Create(returnvalue, XmlSettingHelper.GetSettings)

        'Add reference object for equality tests
        Dim ShapeRef As New GeneralShapeParametric
        '
        'write open tag
        writer.WriteStartElement("ADP")
        writer.WriteAttributeString("Type", CInt(Type).ToString)
        Dim objType As Type = Me.GetType
        ' The assembly and class names let GetADPFromSerialization recreate types that the Type
        ' attribute alone does not map to.
        writer.WriteAttributeString("AssemblyName", objType.Assembly.FullName)
        writer.WriteAttributeString("ClassName", objType.FullName)

        'The ID in a funny way is a child of the ADP
        writer.WriteStartElement("ID")
        writer.WriteAttributeString("Value", oID.ToString)
        writer.WriteEndElement()

        ' Assignment IDs are written only when an assignment exists, so a missing element means
        ' unassigned.
        If Not oAssignedWindow Is Nothing Then
            writer.WriteStartElement("AssignedWindowID")
            writer.WriteAttributeString("Value", oAssignedWindow.BackendID.ToString)
            writer.WriteEndElement()
        End If

        If Not oAssignedWindowset Is Nothing Then
            writer.WriteStartElement("AssignedWindowsetID")
            writer.WriteAttributeString("Value", oAssignedWindowset.BackendID.ToString)
            writer.WriteEndElement()
        End If

        If Not oAssignedMull Is Nothing Then
            writer.WriteStartElement("AssignedMullID")
            writer.WriteAttributeString("Value", oAssignedMull.MullID.ToString)
            writer.WriteEndElement()
        End If

        '
        'write the properties
        If oShape <> ShapeRef.oShape Then
            ' Each property is written only when it differs from a newly constructed
            ' GeneralShapeParametric. A missing element therefore means "default", and changing
            ' those defaults changes how stored XML without the element is read back.
            writer.WriteStartElement("Shape")
            ' Enums are stored as their integer values, so renumbering an enum member changes the
            ' meaning of already stored files.
            writer.WriteAttributeString("Value", CInt(oShape).ToString)
            writer.WriteEndElement()
        End If

        If oFacing <> ShapeRef.oFacing Then
            writer.WriteStartElement("Facing")
            writer.WriteAttributeString("Value", CInt(oFacing).ToString)
            writer.WriteEndElement()
        End If

        ' Doubles are written with the invariant culture so the decimal separator does not depend
        ' on the machine's locale. The reader must parse them the same way.
        If dStartX <> ShapeRef.dStartX Then
            writer.WriteStartElement("StartX")
            writer.WriteAttributeString("Value", dStartX.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dStartY <> ShapeRef.dStartY Then
            writer.WriteStartElement("StartY")
            writer.WriteAttributeString("Value", dStartY.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dWidth <> ShapeRef.dWidth Then
            writer.WriteStartElement("Width")
            writer.WriteAttributeString("Value", dWidth.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dHeight <> ShapeRef.dHeight Then
            writer.WriteStartElement("Height")
            writer.WriteAttributeString("Value", dHeight.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dHeadLength <> ShapeRef.dHeadLength Then
            writer.WriteStartElement("HeadLength")
            writer.WriteAttributeString("Value", dHeadLength.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dShortSide <> ShapeRef.dShortSide Then
            writer.WriteStartElement("ShortSide")
            writer.WriteAttributeString("Value", dShortSide.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dRadius <> ShapeRef.dRadius Then
            writer.WriteStartElement("Radius")
            writer.WriteAttributeString("Value", dRadius.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dMinorRadius <> ShapeRef.dMinorRadius Then
            writer.WriteStartElement("MinorRadius")
            writer.WriteAttributeString("Value", dMinorRadius.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dMajorRadius <> ShapeRef.dMajorRadius Then
            writer.WriteStartElement("MajorRadius")
            writer.WriteAttributeString("Value", dMajorRadius.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dHorizontalDistance <> ShapeRef.dHorizontalDistance Then
            writer.WriteStartElement("HorizontalDistance")
            writer.WriteAttributeString("Value", dHorizontalDistance.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dVerticalFaceDimension <> ShapeRef.dVerticalFaceDimension Then
            writer.WriteStartElement("VerticalFaceDimension")
            writer.WriteAttributeString("Value", dVerticalFaceDimension.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dHorizontalFaceDimension <> ShapeRef.dHorizontalFaceDimension Then
            writer.WriteStartElement("HorizontalFaceDimension")
            writer.WriteAttributeString("Value", dHorizontalFaceDimension.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If dInsideFaceDimension <> ShapeRef.dInsideFaceDimension Then
            writer.WriteStartElement("InsideFaceDimension")
            writer.WriteAttributeString("Value", dInsideFaceDimension.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        If oGeneralOrientation <> ShapeRef.oGeneralOrientation Then
            writer.WriteStartElement("GeneralOrientation")
            writer.WriteAttributeString("Value", CInt(oGeneralOrientation).ToString)
            writer.WriteEndElement()
        End If

        If bAutoCalculateShape <> ShapeRef.bAutoCalculateShape Then
            writer.WriteStartElement("AutoCalculateShape")
            writer.WriteAttributeString("Value", bAutoCalculateShape.ToString)
            writer.WriteEndElement()
        End If

        If bHoldSize <> ShapeRef.bHoldSize Then
            writer.WriteStartElement("HoldSize")
            writer.WriteAttributeString("Value", bHoldSize.ToString)
            writer.WriteEndElement()
        End If

        If bHoldLocation <> ShapeRef.bHoldLocation Then
            writer.WriteStartElement("HoldLocation")
            writer.WriteAttributeString("Value", bHoldLocation.ToString)
            writer.WriteEndElement()
        End If

        If bDrawParametric <> ShapeRef.bDrawParametric Then
            writer.WriteStartElement("DrawParametric")
            writer.WriteAttributeString("Value", bDrawParametric.ToString)
            writer.WriteEndElement()
        End If

        If oFillStyle <> ShapeRef.oFillStyle Then
            writer.WriteStartElement("FillStyle")
            writer.WriteAttributeString("Value", CInt(oFillStyle).ToString)
            writer.WriteEndElement()
        End If

        If bCloseShape <> ShapeRef.bCloseShape Then
            writer.WriteStartElement("CloseShape")
            writer.WriteAttributeString("Value", bCloseShape.ToString)
            writer.WriteEndElement()
        End If

        If bAutoGenerateComponents <> ShapeRef.bAutoGenerateComponents Then
            writer.WriteStartElement("AutoGenerateComponents")
            writer.WriteAttributeString("Value", bAutoGenerateComponents.ToString)
            writer.WriteEndElement()
        End If

        ' This is a reference comparison, not a value comparison. The settings are written
        ' whenever they are a different instance from those of a fresh reference shape.
        If oAssignedOffsetSettings IsNot ShapeRef.oAssignedOffsetSettings Then
            writer.WriteStartElement("AssignedOffsetSettings")
            ' WriteRaw inserts the child serialization without escaping or checking it, so it must
            ' be a well-formed XML fragment.
            writer.WriteRaw(oAssignedOffsetSettings.GetSerialization(ForStandard, ForHashCode))
            writer.WriteEndElement()
        End If

        If bAddReportingLayers <> ShapeRef.bAddReportingLayers Then
            writer.WriteStartElement("AddReportingLayers")
            writer.WriteAttributeString("Value", bAddReportingLayers.ToString)
            writer.WriteEndElement()
        End If

        If bSyncingEnabled <> ShapeRef.bSyncingEnabled Then
            writer.WriteStartElement("SyncingEnabled")
            writer.WriteAttributeString("Value", bSyncingEnabled.ToString)
            writer.WriteEndElement()
        End If

        If RecalculationMethod <> ShapeRef.RecalculationMethod Then
            writer.WriteStartElement("RecalculationMethod")
            ' This value is written with ToString rather than CInt, unlike the enum values above,
            ' so its reader must parse the same text form.
            writer.WriteAttributeString("Value", RecalculationMethod.ToString)
            writer.WriteEndElement()
        End If

        If oShapeLookupList <> ShapeRef.oShapeLookupList Then
            writer.WriteStartElement("ShapeLookupList")
            writer.WriteAttributeString("Value", CInt(oShapeLookupList).ToString)
            writer.WriteEndElement()
        End If

        'Drawing Settings
        writer.WriteStartElement("DrawingSettings")
        ' Drawing settings, subunit creation attributes and the children flag are always written,
        ' whatever their values.
        writer.WriteRaw(oDrawingSettings.GetSerialization(ForStandard, ForHashCode))
        writer.WriteEndElement()

        'Subunit creation Attributes
        writer.WriteStartElement("SubUnitCreationAttributes")
        writer.WriteRaw(SubUnitCreationAttributes.GetSerialization(ForStandard, ForHashCode))
        writer.WriteEndElement()

        'Should We draw subunit Children Parametrics
        writer.WriteStartElement("DrawChildrenParametrics")
        writer.WriteAttributeString("Value", DrawChildrenParametrics.ToString)
        writer.WriteEndElement()

        'write components
        If oComponents.Count > 0 Then 'note with draw components, the components collection is not the same as a subset of compoents eg MBs.  They are disjunct
            writer.WriteStartElement("Components")

            Dim c As IComponent
            For Each c In oComponents
                ' Only components held directly by this ADP are written here. Components held by
                ' MBs are written by the MBs themselves.
                writer.WriteRaw(c.GetSerialization(ForStandard, ForHashCode))
            Next

            writer.WriteEndElement()
        End If

        'write the adorner collection
        If oAdorners.Count > 0 Then
            writer.WriteStartElement("Adorners")

            Dim keyvaluepair As KeyValuePair(Of String, AADPAdorner)
            For Each keyvaluepair In oAdorners

                writer.WriteStartElement("Adorner")
                writer.WriteAttributeString("Key", keyvaluepair.Key)
                ' Every adorner value must be an AAdvacnedDrawingParametric, or this cast throws
                ' InvalidCastException.
                writer.WriteRaw(CType(keyvaluepair.Value, AAdvacnedDrawingParametric).GetSerialization(ForStandard, ForHashCode))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If

        'write the details collection
        If DrawingDetails.Count > 0 Then
            writer.WriteStartElement("DrawingDetails")

            Dim keyvaluepair As KeyValuePair(Of String, AADPDrawingDetail)
            For Each keyvaluepair In DrawingDetails

                writer.WriteStartElement("DrawingDetail")
                writer.WriteAttributeString("Key", keyvaluepair.Key)
                writer.WriteRaw(keyvaluepair.Value.GetSerialization(ForStandard, ForHashCode))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If

        'write the measurments information
        If MeasurementsInfo.Count > 0 Then
            writer.WriteStartElement("MeasurementsInfos")

            Dim keyvaluepair As KeyValuePair(Of ExtendedMeasurementTypes, IMeasurementInfo)
            For Each keyvaluepair In MeasurementsInfo

                writer.WriteStartElement("MeasurementsInfo")
                ' Measurement infos are keyed by the integer value of their measurement type.
                writer.WriteAttributeString("MeasurementType", CInt(keyvaluepair.Key).ToString)
                writer.WriteRaw(keyvaluepair.Value.GetSerialization(ForStandard, ForHashCode))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If

        ' Derived classes write here, before the ADP end tag, so their elements become children of
        ' the ADP element.
        AppendCustomSerialization(writer, ForStandard, ForHashCode)

        'write the end tag
        writer.WriteEndElement()

        ' The writer buffers its output, so it must be flushed and closed before the StringBuilder
        ' holds the complete XML.
        writer.Flush()
        writer.Close()

        'return the collected serialzation
        Return returnvalue.ToString

    End Function
    ''' <summary>
    ''' This is an empty hook by default. Overrides add extra child elements to the open ADP
    ''' element.
    ''' </summary>
    Public Overridable Sub AppendCustomSerialization(Writer As XmlWriter, ForStandard As Boolean, ForHashCode As Boolean)

    End Sub
    ''' <summary>
    ''' This is the reading counterpart to AppendCustomSerialization, and by default it reads
    ''' nothing and returns an empty string.
    ''' </summary>
    Public Overridable Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Return ""
    End Function

    ''' <summary>
    ''' Function to create, populate and return ADP using the value of the ADP Type attribute
    ''' </summary>
    ''' <param name="ADPNode">ADP Xml node that contains the necessary info and attributes
    ''' to populate the newly created ADP based on Type, Then by reading the given ADP's
    ''' element set in terms of variables and orperties specific to ADP TYpe</param>
    ''' <param name="CheckPKUpdate"></param>
    ''' <param name="ConstructorOptions"></param>
    ''' <returns>returns the new ADP</returns>
    ''' <remarks>This is an Overload function that supports creation of ADPs
    ''' with and without Constructor Options Passed in.
    ''' ADP Properties and differing constructor info is used to construct the
    ''' new ADP specific to the given derived ADP Type.
    ''' If the AdvancedDrawingParametricType is NotSpecified, then this is our 
    ''' flag indicating that this ADP is either custom or a legacy ADP which may not have 
    ''' been serialized prior to Midjet 5.  The ADP to be created will be derived based upon
    ''' </remarks>
    Public Shared Function GetADPFromSerialization(ByVal ADPNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean, _
                                                   ByVal ParamArray ConstructorOptions() As Object) As AAdvacnedDrawingParametric

        ' Any node not named "ADP", or one whose type cannot be resolved, yields Nothing.
        If ADPNode.Name = "ADP" Then
            Dim _ADPType As AdvancedDrawingParametricTypes = AdvancedDrawingParametricTypes.NotSpecified
            Dim _ADP As AAdvacnedDrawingParametric = Nothing
            If Not IsNothing(ADPNode.Attributes("Type")) Then
                ' Integer.Parse throws if the Type attribute is not an integer. A missing
                ' attribute leaves the type NotSpecified.
                _ADPType = CType(Integer.Parse(ADPNode.Attributes("Type").Value), AdvancedDrawingParametricTypes)
            End If

            'either this is a custom ADP or a legacy ADP, we cannot populate the ADP until we read in existing attributes
            Select Case _ADPType
                ' Known types are built with their parameterless constructors. ConstructorOptions
                ' is used only for types resolved by name below.
                Case AdvancedDrawingParametricTypes.GeneralShape
                    _ADP = New GeneralShapeParametric
                Case AdvancedDrawingParametricTypes.SnRDoorSystem
                    _ADP = New StileAndRailDoorSystem()
                Case AdvancedDrawingParametricTypes.SnRDoor
                    _ADP = New StileAndRailDoor()
                Case AdvancedDrawingParametricTypes.SnRSlab
                    _ADP = New StileAndRailSlab()
                Case AdvancedDrawingParametricTypes.SnRRail
                    _ADP = New StileAndRailRail
                Case AdvancedDrawingParametricTypes.SnRStile
                    _ADP = New StileAndRailStile()
                Case AdvancedDrawingParametricTypes.SnRContinuousIntermediateRail
                    _ADP = New SnRContinuousIntermediateRailParametric
                Case AdvancedDrawingParametricTypes.SnRConfigurationPanel
                    _ADP = New SnRConfigurationPanelParametric
                Case AdvancedDrawingParametricTypes.SnRGlassPanel
                    _ADP = New SnRGlassPanelParametric
                Case AdvancedDrawingParametricTypes.SnRWoodPanel
                    _ADP = New SnRWoodPanelParametric
                Case AdvancedDrawingParametricTypes.SnRSpecialPanel
                    _ADP = New SnRSpecialPanelParametric
                Case AdvancedDrawingParametricTypes.SnRIntermediateRail
                    _ADP = New SnRIntermediateRailParametric
                Case AdvancedDrawingParametricTypes.SnRIntermediateStile
                    _ADP = New SnRIntermediateStileParametric
                Case Else
                    If Not ADPNode.Attributes("AssemblyName") Is Nothing And Not ADPNode.Attributes("ClassName") Is Nothing Then
                        Dim _AssemblyName As String = ADPNode.Attributes("AssemblyName").Value
                        Dim _TypeName As String = ADPNode.Attributes("ClassName").Value
                        ' Assembly.Load throws when the named assembly cannot be found rather than
                        ' returning Nothing.
                        Dim _ReferenceAssembly As Assembly = Assembly.Load(_AssemblyName)
                        If Not _ReferenceAssembly Is Nothing Then
                            ' With throwOnError False this returns Nothing for an unknown type
                            ' name. The match is case sensitive.
                            Dim _ReferenceType As System.Type = _ReferenceAssembly.GetType(_TypeName, False, False)
                            ' The assignability check makes sure only ADP-derived types are
                            ' instantiated from the stored names.
                            If _ReferenceType IsNot Nothing AndAlso GetType(AAdvacnedDrawingParametric).IsAssignableFrom(_ReferenceType) Then
                                ' The constructor is picked to match ConstructorOptions. No
                                ' matching constructor means no ADP is created.
                                _ADP = CType(_ReferenceAssembly.CreateInstance(_TypeName, False, BindingFlags.CreateInstance, Nothing, ConstructorOptions, Nothing, Nothing), AAdvacnedDrawingParametric)
                            End If
                        End If

                    End If
            End Select

            'this populates the ADP and calls the ADP overloaded version
            'if it is from legacy or custom ADP or set from the InIt
            If Not IsNothing(_ADP) Then
                ' Construction only creates an empty ADP, and LoadSerialization then fills its
                ' properties and children from the node.
                _ADP.LoadSerialization(ADPNode, CheckPKUpdate)
                Return _ADP
            End If

        End If

        Return Nothing 'ditch 'er
    End Function
    ''' <summary>
    ''' References are registered only through the drawing details. Overrides must call this to keep
    ''' that behaviour.
    ''' </summary>
    Public Overridable Sub RegisterReferences(ByVal Settings As ADPRegisterReferencesSettings)
        Dim dd As AADPDrawingDetail
        For Each dd In DrawingDetails.Values
            dd.RegisterReferences(Settings)
        Next
    End Sub
#End Region

End Class
