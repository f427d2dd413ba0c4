' Maps each shape kind to the measurement types that describe it, and checks an instance's current
' dimensions against fixed limits. GetMeasurementTypesForShape is shared and needs no instance: it
' builds a new list on every call from one Select Case, so a caller can change the returned list
' without affecting later calls. AreShapeDimensionsValid reads the instance's Shape and its
' dimension values and runs two independent Select Case blocks, returning False at the first limit
' broken. The two methods do not call each other: the lookup says which measurements a shape uses,
' and the check says whether some of the values held for them are in range. System.ComponentModel
' supplies the INotifyPropertyChanged interface the class implements.
Imports System.ComponentModel

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric, INotifyPropertyChanged

#Region "Instantiation"

#End Region

#Region "Destruction"


#End Region

#Region "Properties and Variables"
#End Region

#Region "Public Methods for Getting ADP info"
    ''' <summary>
    ''' Returns the measurement types that apply to SourceShape, in the order they are added. That
    ''' order differs between shapes: Width is first for Rectangle but third for the AddRange cases
    ''' further down, so entries can be matched reliably by value but not by index. For a shape with
    ''' no Case, ThrowExceptionForUnhandledShape chooses between a NotImplementedException and a
    ''' Nothing result, so a caller passing False has to test for Nothing before using the list.
    ''' </summary>
    Public Shared Overloads Function GetMeasurementTypesForShape(SourceShape As ExtendedShapes, ThrowExceptionForUnhandledShape As Boolean) As List(Of ExtendedMeasurementTypes)
        ' Capacity 16 is twice the longest list built here, which has eight entries in the two
        ' cases near the end, so no list has to grow while it is filled.
        Dim MeasurementTypeList As New List(Of ExtendedMeasurementTypes)(16)
        ' Visual Basic runs only the block under the first matching Case and never falls through
        ' into the next one, so each shape gets exactly the entries written under its own Case.
        Select Case SourceShape
            ' NotSpecified shares the basic four entries (Width, Height, StartX, StartY) with the
            ' rectangles, triangles and polygons, so an unspecified shape still gets a list and
            ' never reaches the Case Else.
            Case ExtendedShapes.Rectangle, ExtendedShapes.StandardRect, ExtendedShapes.NotSpecified, _
             ExtendedShapes.IsoscelesTriangle, ExtendedShapes.Hexagon, ExtendedShapes.Octagon
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                End With
            ' Unlike TruncatedHip further down, this list has no Width; Face and HeadLength sit
            ' beside Height as the size entries.
            Case ExtendedShapes.TruncatedHipStile
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.HeadLength)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                End With
            ' The same four base entries as Rectangle, with FacingDirection as a fifth.
            Case ExtendedShapes.RightTriangle
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                End With
            ' Adds ShortSide after FacingDirection. ExtendedRightTriangle is one of the shapes
            ' whose ShortSide AreShapeDimensionsValid compares with Height, while Parallelogram is
            ' not.
            Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.Parallelogram
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                End With
            ' The same as the previous case except that PitchOffset takes the place of ShortSide
            ' as the sixth entry.
            Case ExtendedShapes.FlatParallelogram, ExtendedShapes.PitchedParallelogram
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                    .Add(ExtendedMeasurementTypes.PitchOffset)
                End With
            ' No Height entry here; the size entries are Width, Face and PitchAngle.
            Case ExtendedShapes.AngleOutAngleIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.PitchAngle)
                End With
            ' The six entries of AngleOutAngleIn plus HeadLength, shared by two shapes.
            Case ExtendedShapes.AngleRectOutAngleRectIn, ExtendedShapes.AngleRectOutAngleIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.PitchAngle)
                    .Add(ExtendedMeasurementTypes.HeadLength)
                End With
            ' Differs from AngleOutAngleIn only by also listing Height, which gives seven entries.
            Case ExtendedShapes.RectOutAngleRectIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.PitchAngle)
                End With
            Case ExtendedShapes.RectOutAngleIn
            ' The four base entries plus ShortSide, which AreShapeDimensionsValid requires to stay
            ' below Height by at least 0.001.
            Case ExtendedShapes.ExtendedIsoscelesTriangle
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                End With
            ' Seven entries, combining FacingDirection and ShortSide with HeadLength. Both blocks
            ' of AreShapeDimensionsValid apply to this shape: ShortSide is checked against Height
            ' and HeadLength against Width.
            Case ExtendedShapes.ClippedCorner
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                    .Add(ExtendedMeasurementTypes.HeadLength)
                End With
            ' ClippedCorner's list without FacingDirection; both validation blocks apply to this
            ' shape as well.
            Case ExtendedShapes.DoubleClippedCorner
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                    .Add(ExtendedMeasurementTypes.HeadLength)
                End With
            ' Diamond gets the same four entries, in the same order, as the Rectangle group, but
            ' under its own Case.
            Case ExtendedShapes.Diamond
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                End With
            ' HalfRound and Eyebrow share the four base entries plus Radius.
            Case ExtendedShapes.HalfRound, ExtendedShapes.Eyebrow
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Radius)
                End With
            ' Radius is absent here and ShortSide takes its place; compare ExtendedGothicEyebrow
            ' below, which lists both.
            Case ExtendedShapes.ExtendedEyebrow
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                End With
            ' Only the four base entries, the same as Rectangle.
            Case ExtendedShapes.ExtendedHalfRound
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                End With
            ' Height is not listed; XAxis and YAxis follow Width and the start point, and Radius
            ' comes last.
            Case ExtendedShapes.ExtendedAsymmetricalEyebrow
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.XAxis)
                    .Add(ExtendedMeasurementTypes.YAxis)
                    .Add(ExtendedMeasurementTypes.Radius)
                End With
            ' Two shapes share the base four plus FacingDirection and Radius.
            Case ExtendedShapes.QuarterRound, ExtendedShapes.QuarterEyebrow
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                    .Add(ExtendedMeasurementTypes.Radius)
                End With
            ' The previous list plus ShortSide, which AreShapeDimensionsValid keeps below Height
            ' for both of these shapes.
            Case ExtendedShapes.ExtendedQuarterRound, ExtendedShapes.ExtendedQuarterEyebrow
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                    .Add(ExtendedMeasurementTypes.Radius)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                End With
            ' The same five entries as HalfRound and Eyebrow, kept as a separate Case.
            Case ExtendedShapes.GothicEyebrow
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Radius)
                End With
            ' GothicEyebrow's list with ShortSide added after Radius, giving six entries.
            Case ExtendedShapes.ExtendedGothicEyebrow
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Radius)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                End With
            ' The shortest list in the method: only the start point and Radius, with no Width or
            ' Height.
            Case ExtendedShapes.FullCircle
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Radius)
                End With
            ' The base four plus Radius, matching GothicEyebrow.
            Case ExtendedShapes.ExtendedInverseEyebrow
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Radius)
                End With
            ' The same six entries as ExtendedGothicEyebrow, in the same order.
            Case ExtendedShapes.ExtendedOgeeEyebrow
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Radius)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                End With
            ' Fifteen shapes share this list of Width, the start point, Radius and Face, with no
            ' Height.
            Case ExtendedShapes.ArchOutArchIn, ExtendedShapes.ArchOutRectIn, ExtendedShapes.RectOutArchIn, _
                ExtendedShapes.InvArchOutInvArchIn, ExtendedShapes.InvArchOutRectIn, ExtendedShapes.RectOutInvArchIn, _
                ExtendedShapes.ArchOutInvArchIn, ExtendedShapes.InvOgeeOutOgeeIn, ExtendedShapes.RectOutInvOgeeIn, _
                ExtendedShapes.OgeeOutInvOgeeIn, ExtendedShapes.InvOgeeOutRectIn, ExtendedShapes.InvOgeeOutInvOgeeIn, _
                ExtendedShapes.RectOutOgeeIn, ExtendedShapes.OgeeOutRectIn, ExtendedShapes.OgeeOutOgeeIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Radius)
                    .Add(ExtendedMeasurementTypes.Face)
                End With
            ' The list above with XAxis and YAxis inserted after the start point.
            Case ExtendedShapes.AsymmetricalArchOutArchIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.XAxis)
                    .Add(ExtendedMeasurementTypes.YAxis)
                    .Add(ExtendedMeasurementTypes.Radius)
                    .Add(ExtendedMeasurementTypes.Face)
                End With
            ' Ten shapes get the fifteen-shape arch list with FacingDirection added as a sixth
            ' entry.
            Case ExtendedShapes.QuarterArchOutQuarterArchIn, ExtendedShapes.QuarterArchOutRectIn, _
                        ExtendedShapes.RectOutQuarterArchIn, ExtendedShapes.InvQuarterArchOutInvQuarterArchIn, _
                        ExtendedShapes.InvQuarterArchOutRectIn, ExtendedShapes.RectOutInvQuarterArchIn, _
                        ExtendedShapes.QuarterArchOutInvQuarterArchIn, ExtendedShapes.HalfOgeeOutHalfOgeeIn, _
                        ExtendedShapes.RectOutHalfOgeeIn, ExtendedShapes.HalfOgeeOutRectIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Radius)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                End With
            ' Three shapes; like the list above but without Radius.
            Case ExtendedShapes.FrenchOgeeOutFrenchOgeeIn, ExtendedShapes.FrenchOgeeOutRectIn, _
                 ExtendedShapes.RectOutFrenchOgeeIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                End With
            Case ExtendedShapes.StandardHorizontalRect
                'this is a one-offf fixture shape, and theoretically, the only parameter that
                'users want is the width of the entire shape, along with a few others
                With MeasurementTypeList
                    ' Apart from Face, Width is the only size entry here; the vertical counterpart
                    ' below uses Height in its place.
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Face)
                End With
            Case ExtendedShapes.StandardVerticalRect
                With MeasurementTypeList

                    ' Height stands where Width stands in StandardHorizontalRect; otherwise the
                    ' two lists match entry for entry.
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Face)
                End With
            ' Width, the start point, Face and Radius, without Height.
            Case ExtendedShapes.BulletRail
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.Radius)
                End With
            ' Seven entries. This case and RectOutDoubleArchIn are the only ones that include
            ' HorizontalDistance.
            Case ExtendedShapes.ArchDefRectOutArchDefRectIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.Radius)
                    .Add(ExtendedMeasurementTypes.HorizontalDistance)
                End With
            ' Width, the start point and Radius; no Face or Height.
            Case ExtendedShapes.TrueCircleRail
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Radius)
                End With
            ' The base four plus Face.
            Case ExtendedShapes.PeakedOutInvPeakedIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Face)
                End With
            ' The base four plus Radius.
            Case ExtendedShapes.ScallopOutInvScallopIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Radius)
                End With
            ' ArchDefRectOutArchDefRectIn's list without Height.
            Case ExtendedShapes.RectOutDoubleArchIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.Radius)
                    .Add(ExtendedMeasurementTypes.HorizontalDistance)
                End With
            ' The ellipse cases use MinorRadius where the round shapes use Radius.
            Case ExtendedShapes.Ellipse
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.MinorRadius)
                End With
            ' Ellipse's list plus ShortSide, which AreShapeDimensionsValid checks against Height.
            Case ExtendedShapes.ExtendedEllipse
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.MinorRadius)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                End With
            ' Ellipse's list plus FacingDirection.
            Case ExtendedShapes.QuarterEllipse
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.MinorRadius)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                End With
            ' Carries both extra entries of the two previous cases, for seven in all.
            Case ExtendedShapes.ExtendedQuarterEllipse
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.MinorRadius)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                End With
            ' The same four entries as StandardHorizontalRect.
            Case ExtendedShapes.RectOutPeakIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Face)
                End With
            ' Width, the start point, Face, Radius and FacingDirection, with no Height.
            Case ExtendedShapes.RectHalfCircleOutRectHalfCircleIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.Radius)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                End With
            ' The previous list with ShortSide added before FacingDirection.
            Case ExtendedShapes.RectHalfOvalOutRectHalfOvalIn
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.Face)
                    .Add(ExtendedMeasurementTypes.Radius)
                    .Add(ExtendedMeasurementTypes.ShortSide)
                    .Add(ExtendedMeasurementTypes.FacingDirection)
                End With
            ' The base four plus HeadLength, which AreShapeDimensionsValid keeps below Width by at
            ' least 0.001.
            Case ExtendedShapes.TruncatedHip
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.HeadLength)
                End With
            ' The same five entries as Ellipse.
            Case ExtendedShapes.FullOval
                With MeasurementTypeList
                    .Add(ExtendedMeasurementTypes.Width)
                    .Add(ExtendedMeasurementTypes.Height)
                    .Add(ExtendedMeasurementTypes.StartX)
                    .Add(ExtendedMeasurementTypes.StartY)
                    .Add(ExtendedMeasurementTypes.MinorRadius)
                End With
            Case ExtendedShapes.QuarterArchOutQuarterEllipseIn, ExtendedShapes.QuarterEllipticalEyebrowOutQuarterEllipseIn
                With MeasurementTypeList
                    ' AddRange appends the array in order, so these lists begin with StartX and
                    ' StartY rather than Width, unlike the Add-based cases above.
                    .AddRange({ExtendedMeasurementTypes.StartX, ExtendedMeasurementTypes.StartY,
                               ExtendedMeasurementTypes.Width, ExtendedMeasurementTypes.Height,
                               ExtendedMeasurementTypes.Face, ExtendedMeasurementTypes.MinorRadius})
                End With
            ' Seven entries, and the only case that lists MajorRadius; it has neither Height nor
            ' Face.
            Case ExtendedShapes.ExtendedQuarterEllipticalMajorEyebrow
                With MeasurementTypeList
                    .AddRange({ExtendedMeasurementTypes.StartX, ExtendedMeasurementTypes.StartY,
                               ExtendedMeasurementTypes.Width, ExtendedMeasurementTypes.ShortSide,
                               ExtendedMeasurementTypes.XAxis, ExtendedMeasurementTypes.MinorRadius,
                               ExtendedMeasurementTypes.MajorRadius})
                End With
            ' The same six entries, in the same order, as the QuarterArchOutQuarterEllipseIn pair.
            Case ExtendedShapes.ArchOutEllipseIn, ExtendedShapes.EllipticalEyebrowOutEllipseIn
                With MeasurementTypeList
                    .AddRange({ExtendedMeasurementTypes.StartX, ExtendedMeasurementTypes.StartY,
                               ExtendedMeasurementTypes.Width, ExtendedMeasurementTypes.Height,
                               ExtendedMeasurementTypes.Face, ExtendedMeasurementTypes.MinorRadius})
                End With
            ' Eight entries, one of the two longest lists; SubMajorAxis and SubMinorAxis appear
            ' only here and in the next case.
            Case ExtendedShapes.QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn
                With MeasurementTypeList
                    .AddRange({ExtendedMeasurementTypes.StartX, ExtendedMeasurementTypes.StartY,
                               ExtendedMeasurementTypes.Width, ExtendedMeasurementTypes.Face,
                               ExtendedMeasurementTypes.FacingDirection, ExtendedMeasurementTypes.SubMajorAxis,
                               ExtendedMeasurementTypes.SubMinorAxis, ExtendedMeasurementTypes.MinorRadius})
                End With
            ' The same eight entries, in the same order, as the previous case.
            Case ExtendedShapes.QuarterArchOutQuarterEllipticalMajorEyebrowIn
                With MeasurementTypeList
                    .AddRange({ExtendedMeasurementTypes.StartX, ExtendedMeasurementTypes.StartY,
                               ExtendedMeasurementTypes.Width, ExtendedMeasurementTypes.Face,
                               ExtendedMeasurementTypes.FacingDirection, ExtendedMeasurementTypes.SubMajorAxis,
                               ExtendedMeasurementTypes.SubMinorAxis, ExtendedMeasurementTypes.MinorRadius})
                End With
            ' Reached by any ExtendedShapes value not named in a Case above, including a number
            ' cast to ExtendedShapes that matches no named member.
            Case Else
                If ThrowExceptionForUnhandledShape Then
                    ' ToString gives the member name for a named value and the number for an
                    ' unnamed one, so the message identifies the shape either way.
                    Throw New NotImplementedException("Shape " & SourceShape.ToString & " has not been implemented for dimensioning")
                Else
                    ' Returning Nothing rather than an empty list lets a caller tell an unhandled
                    ' shape from a handled one; the final Return is skipped.
                    Return Nothing
                End If
        End Select
        ' Each Case with entries reaches this point holding the list it filled for this call.
        Return MeasurementTypeList
    End Function

    ''' <summary>
    ''' Checks the shapes for features that finicky users didn't feel comfortable with, despite of my utilmost best advice
    ''' If some ADP were messed with before I forced the limits, then at least some of the limits should soft-fail
    ''' Should also improve some ADP rendering performance, I hope
    ''' </summary>
    ''' <remarks></remarks>
    Public Function AreShapeDimensionsValid() As Boolean
        '''''''''''
        ''SHORT SIDE ONLY CHECKS
        '''''''''''
        Select Case Shape
            ' For these eleven shapes ShortSide must be at most Height minus 0.001. For example,
            ' with Height 10, ShortSide 9.999 passes, but 9.9995 fails because 9.9995 > 9.999.
            Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.ExtendedIsoscelesTriangle,
            ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner,
            ExtendedShapes.ExtendedHalfRound, ExtendedShapes.ExtendedEyebrow, ExtendedShapes.ExtendedGothicEyebrow,
            ExtendedShapes.ExtendedEllipse, ExtendedShapes.ExtendedQuarterRound, ExtendedShapes.ExtendedQuarterEyebrow,
            ExtendedShapes.ExtendedQuarterEllipse
                ' Returning here skips the head-length block, so a shape that breaks both limits
                ' still yields only False, with no sign of which limit failed.
                If ShortSide > Height - 0.001 Then Return False
            Case ExtendedShapes.ExtendedAsymmetricalEyebrow
                ' Both ShortSide and TallSide are held to the same 0.001 margin below Height, but
                ' only when Height is above zero; with Height 0 or less this shape passes the
                ' block whatever its sides are.
                If Height > 0 Then
                    If ShortSide > Height - 0.001 Then Return False
                    If TallSide > Height - 0.001 Then Return False
                End If
        End Select

        '''''''''''
        ''HEAD LENGTH ONLY CHECKS
        '''''''''''
        Select Case Shape
            ' A separate Select, so ClippedCorner and DoubleClippedCorner, having passed the
            ' ShortSide check, are tested here too.
            Case ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner,
                ExtendedShapes.TruncatedHip
                ' HeadLength must be at most Width minus 0.001. For example, Width 20 with
                ' HeadLength 20 gives 20 > 19.999, so the method returns False.
                If HeadLength > Width - 0.001 Then Return False
        End Select
        ' Any shape not named in either block, and any named shape whose values pass, is reported
        ' as valid.
        Return True
    End Function

#End Region

End Class
