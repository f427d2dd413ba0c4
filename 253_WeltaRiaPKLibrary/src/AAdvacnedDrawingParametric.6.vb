#Region "Namespaces"

Imports System.ComponentModel
Imports WeltaRia.CommonLibrary.DataAccessClient

#End Region ' Namespaces

#Region "Class Definitions"

''' <summary>
''' Encapsulates the data & behaviors for an Advanced (Composite) Drawing Parametric.
''' </summary>

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements INotifyPropertyChanged
#Region "Member Data"

#End Region ' Member Data
#Region "Methods"

    ''' <summary>
    ''' Gets a sub-ADP that is affected by a change in one of the <c>Question</c>s used to determine
    ''' the composition of this <c>AAdvancedDrawingParametric</c>, if applicable.
    ''' </summary>
    ''' <param name="ChangedQuestion">
    ''' The <c>Question</c> that was changed.
    ''' </param>
    ''' <returns>
    ''' An <c>ADrawingParametric</c> that was impacted by the <c>Question</c> change if
    ''' impacted; or <c>Nothing</c> if the <c>Question</c> did not impact a sub-ADP.
    ''' </returns>
    Public Overridable Function GetChangedQuestionSubADP(ByVal ChangedQuestion As Question) As AAdvacnedDrawingParametric Implements IAdvancedDrawingParametric.GetChangedQuestionSubADP
        ' Overridable; at this level no question change affects a sub-ADP.
        Return Nothing
    End Function


    ''' <summary>
    ''' Generates the <c>Component</c>s determined by the shape of this ADP.
    ''' </summary>
    ''' <returns>
    ''' <c>True</c> if successful; <c>False</c> otherwise.
    ''' </returns>


    Public Function GenerateComponentsFromShape() As Boolean Implements IAdvancedDrawingParametric.GenerateComponentsFromShape
        ' Uses the current Shape and always recalculates properties.
        Return GenerateComponentsFromShape(Shape, True)
    End Function


    ''' <summary>
    ''' Generates the <c>Component</c>s determined by the specified <c>ExtendedShape</c>.
    '''     </summary>
    ''' <param name="SourceShape">
    ''' An <c>ExtendedShape</c> value that identifies the essential form of the resulting line segments.
    ''' </param>
    ''' <returns>
    ''' <c>True</c> if successful; <c>False</c> otherwise.
    ''' </returns>


    Public Overridable Function GenerateComponentsFromShape(ByVal SourceShape As ExtendedShapes) As Boolean Implements IAdvancedDrawingParametric.GenerateComponentsFromShape
        ' Always recalculates properties after generating.
        Return GenerateComponentsFromShape(SourceShape, True)
    End Function


    ''' <summary>
    ''' Generates the <c>Component</c>s determined by the specified <c>ExtendedShape</c> and
    ''' optionally recalculates the dimensional properties of the ADP.
    ''' </summary>
    ''' <param name="SourceShape">
    ''' An <c>ExtendedShape</c> value that identifies the essential form of the resulting line segments.
    ''' </param>
    ''' <param name="RecalculateProperties">
    ''' A <c>Boolean</c> value that determines whether or not this procedure should
    ''' recalculate the dimensional properties of this ADP after generating the components.
    ''' </param>
    ''' <returns>
    ''' <c>True</c> if successful; <c>False</c> otherwise.
    ''' </returns>


    Public Overridable Function GenerateComponentsFromShape(ByVal SourceShape As ExtendedShapes, ByVal RecalculateProperties As Boolean) As Boolean Implements IAdvancedDrawingParametric.GenerateComponentsFromShape
        ' Starts True because the builders written as Subs report nothing. For those shapes
        ' the result depends only on the checks before the Select and on
        ' AreShapeComponentsValid.
        Dim functionReturnValue As Boolean = True

#Region "Local Constants, Variables, & Attributes"


        ' The list is emptied before any check, so every False return below leaves no segments
        ' behind rather than the previous shape's outline.
        oComponents.Clear()

#End Region ' Non-control local constants, variables, & attributes
#Region "Decision Logic & Processing"

        ' Failing either check returns False with an empty list and skips validation and
        ' recalculation.
        If Not HandleUnavailableDimensions(SourceShape) Then
            Return False
        End If
        ' HACK 09/17/13: Fix for JLM-4235 STS that morphs a bunch of ADPs
        If Not AreShapeDimensionsValid() Then
            Return False
        End If
        ' Builders called as statements cannot fail here. Only the ones assigned to
        ' functionReturnValue can stop validation and recalculation.
        Select Case SourceShape

            Case ExtendedShapes.StandardRect, ExtendedShapes.Rectangle
                functionReturnValue = GC_StandardRect(Width, Height)
            Case ExtendedShapes.RightTriangle
                GC_RightTriangle()
            Case ExtendedShapes.IsoscelesTriangle
                GC_IsoscelesTriangle()
            Case ExtendedShapes.ExtendedRightTriangle
                GC_ExtendedRightTriangle()
            Case ExtendedShapes.ExtendedIsoscelesTriangle
                GC_ExtendedIsoscelesTriangle()
            Case ExtendedShapes.ClippedCorner
                GC_ClippedCorner()
            Case ExtendedShapes.DoubleClippedCorner
                GC_DoubleClippedCorner()
            Case ExtendedShapes.Hexagon
                GC_Hexagon()
            Case ExtendedShapes.Octagon
                GC_Octagon()
            Case ExtendedShapes.Diamond
                GC_Diamond()
            Case ExtendedShapes.HalfRound
                GC_HalfRound()
            Case ExtendedShapes.Eyebrow
                GC_Eyebrow()
            Case ExtendedShapes.ExtendedHalfRound
                functionReturnValue = GC_ExtendedHalfRound()
            Case ExtendedShapes.ExtendedEyebrow
                GC_ExtendedEyebrow()
            Case ExtendedShapes.ExtendedAsymmetricalEyebrow
                functionReturnValue = GC_ExtendedAsymmetricalEyebrow()
            Case ExtendedShapes.QuarterRound
                GC_QuarterRound()
            Case ExtendedShapes.QuarterEyebrow
                GC_QuarterEyebrow()
            Case ExtendedShapes.ExtendedQuarterRound
                GC_ExtendedQuarterRound()
            Case ExtendedShapes.ExtendedQuarterEyebrow
                GC_ExtendedQuarterEyebrow()
            Case ExtendedShapes.GothicEyebrow
                GC_GothicEyebrow()
            Case ExtendedShapes.ExtendedGothicEyebrow
                GC_ExtendedGothicEyebrow()
            Case ExtendedShapes.Ellipse
                functionReturnValue = GC_Ellipse()
            Case ExtendedShapes.ExtendedEllipse
                functionReturnValue = GC_ExtendedEllipse()
            Case ExtendedShapes.QuarterEllipse
                functionReturnValue = GC_QuarterEllipse()
            Case ExtendedShapes.ExtendedQuarterEllipse
                functionReturnValue = GC_ExtendedQuarterEllipse()
            Case ExtendedShapes.FullCircle
                GC_FullCircle()
            Case ExtendedShapes.ExtendedInverseEyebrow
                GC_ExtendedInverseEyebrow()
            Case ExtendedShapes.ExtendedOgeeEyebrow
                GC_ExtendedOgeeEyebrow()
            Case ExtendedShapes.FullOval
                GC_FullOval()
            Case ExtendedShapes.StandardVerticalRect
                ' The vertical rectangle takes FaceDimension as its width, and the horizontal
                ' one takes it as its height. The other dimension still comes from Width or
                ' Height.
                functionReturnValue = GC_StandardRect(FaceDimension, Height)
            Case ExtendedShapes.StandardHorizontalRect
                functionReturnValue = GC_StandardRect(Width, FaceDimension)
            Case ExtendedShapes.ArchOutArchIn
                functionReturnValue = GC_ArchOutArchIn()
            Case ExtendedShapes.AsymmetricalArchOutArchIn
                functionReturnValue = GC_AsymmetricalArchOutArchIn()
            Case ExtendedShapes.ArchOutRectIn
                functionReturnValue = GC_ArchOutRectIn()
            Case ExtendedShapes.RectOutArchIn
                functionReturnValue = GC_RectOutArchIn()
            Case ExtendedShapes.InvArchOutInvArchIn
                functionReturnValue = GC_InvArchOutInvArchIn()
            Case ExtendedShapes.InvArchOutRectIn
                functionReturnValue = GC_InvArchOutRectIn()
            Case ExtendedShapes.RectOutInvArchIn
                functionReturnValue = GC_RectOutInvArchIn()
            Case ExtendedShapes.ArchOutInvArchIn
                functionReturnValue = GC_ArchOutInvArchIn()
            Case ExtendedShapes.QuarterArchOutQuarterArchIn
                functionReturnValue = GC_QtrArchOutQtrArchIn()
            Case ExtendedShapes.QuarterArchOutRectIn
                functionReturnValue = GC_QtrArchOutRectIn()
            Case ExtendedShapes.RectOutQuarterArchIn
                functionReturnValue = GC_RectOutQtrArchIn()
            Case ExtendedShapes.InvQuarterArchOutInvQuarterArchIn
                functionReturnValue = GC_InvQtrArchOutInvQtrArchIn()
            Case ExtendedShapes.InvQuarterArchOutRectIn
                functionReturnValue = GC_InvQtrArchOutRectIn()
            Case ExtendedShapes.RectOutInvQuarterArchIn
                functionReturnValue = GC_RectOutInvQtrArchIn()
            Case ExtendedShapes.OgeeOutOgeeIn
                functionReturnValue = GC_OgeeOutOgeeIn()
            Case ExtendedShapes.OgeeOutRectIn
                functionReturnValue = GC_OgeeOutRectIn()
            Case ExtendedShapes.RectOutOgeeIn
                functionReturnValue = GC_RectOutOgeeIn()
            Case ExtendedShapes.InvOgeeOutInvOgeeIn
                functionReturnValue = GC_InvOgeeOutInvOgeeIn()
            Case ExtendedShapes.InvOgeeOutRectIn
                functionReturnValue = GC_InvOgeeOutRectIn()
            Case ExtendedShapes.RectOutInvOgeeIn
                functionReturnValue = GC_RectOutInvOgeeIn()
            Case ExtendedShapes.OgeeOutInvOgeeIn
                functionReturnValue = GC_OgeeOutInvOgeeIn()
            Case ExtendedShapes.InvOgeeOutOgeeIn
                functionReturnValue = GC_InvOgeeOutOgeeIn()
            Case ExtendedShapes.HalfOgeeOutHalfOgeeIn
                functionReturnValue = GC_HalfOgeeOutHalfOgeeIn()
            Case ExtendedShapes.RectOutHalfOgeeIn
                functionReturnValue = GC_RectOutHalfOgeeIn()
            Case ExtendedShapes.HalfOgeeOutRectIn
                functionReturnValue = GC_HalfOgeeOutRectIn()
            Case ExtendedShapes.FrenchOgeeOutFrenchOgeeIn
                functionReturnValue = GC_FrenchOgeeOutFrenchOgeeIn()
            Case ExtendedShapes.FrenchOgeeOutRectIn
                functionReturnValue = GC_FrenchOgeeOutRectIn()
            Case ExtendedShapes.RectOutFrenchOgeeIn
                functionReturnValue = GC_RectOutFrenchOgeeIn()
            Case ExtendedShapes.BulletRail
                functionReturnValue = GC_BulletRail()
            Case ExtendedShapes.ArchDefRectOutArchDefRectIn
                functionReturnValue = GC_ArchDefRectOutArchDefRectIn()
            Case ExtendedShapes.TrueCircleRail
                functionReturnValue = GC_TrueCircleRail()
            Case ExtendedShapes.PeakedOutInvPeakedIn
                functionReturnValue = GC_PeakedOutInvPeakedIn()
            Case ExtendedShapes.ScallopOutInvScallopIn
                functionReturnValue = GC_ScallopOutInvScallopIn()
            Case ExtendedShapes.RectOutDoubleArchIn
                functionReturnValue = GC_RectOutDoubleArchIn()
            Case ExtendedShapes.TruncatedHipStile
                ' The stile form passes FaceDimension where the plain TruncatedHip case passes
                ' Width.
                functionReturnValue = GC_TruncatedHip(FaceDimension)
            Case ExtendedShapes.RectOutPeakIn
                functionReturnValue = GC_RectOutPeakIn()
            Case ExtendedShapes.RectHalfCircleOutRectHalfCircleIn
                functionReturnValue = GC_RectHalfCircleOutRectHalfCircleIn()
            Case ExtendedShapes.RectHalfOvalOutRectHalfOvalIn
                functionReturnValue = GC_RectHalfOvalOutRectHalfOvalIn()
            ' Both parallelogram values share one builder, which picks the direction of pitch
            ' from Facing alone.
            Case ExtendedShapes.Parallelogram, ExtendedShapes.PitchedParallelogram
                Call GC_PitchedParallelogram()
            Case ExtendedShapes.FlatParallelogram
                ' FlatParallelogram has no builder and returns False with the list already
                ' cleared. RectOutAngleIn and any shape not listed here do the same.
                Return False
            Case ExtendedShapes.AngleOutAngleIn
                functionReturnValue = GC_AngleOutAngleIn()
            Case ExtendedShapes.AngleRectOutAngleRectIn
                functionReturnValue = GC_AngleRectOutAngleRectIn()
            Case ExtendedShapes.AngleRectOutAngleIn
                functionReturnValue = GC_AngleRectOutAngleIn()
            Case ExtendedShapes.RectOutAngleRectIn
                functionReturnValue = GC_RectOutAngleRectIn()
            Case ExtendedShapes.RectOutAngleIn
                Return False
            Case ExtendedShapes.TruncatedHip
                functionReturnValue = GC_TruncatedHip(Width)
            Case ExtendedShapes.ExtendedQuarterEllipticalMajorEyebrow
                functionReturnValue = GC_ExtendedQuarterEllipticalMajorEyebrow()
            Case ExtendedShapes.ArchOutEllipseIn
                functionReturnValue = GC_ArchOutEllipseIn()
            Case ExtendedShapes.EllipticalEyebrowOutEllipseIn
                functionReturnValue = GC_EllipticalEyebrowOutEllipseIn()
            Case ExtendedShapes.QuarterArchOutQuarterEllipseIn
                functionReturnValue = GC_QuarterArchOutQuarterEllipseIn()
            Case ExtendedShapes.QuarterEllipticalEyebrowOutQuarterEllipseIn
                functionReturnValue = GC_QuarterEllipticalEyebrowOutQuarterEllipseIn()
            Case ExtendedShapes.QuarterArchOutQuarterEllipticalMajorEyebrowIn
                functionReturnValue = GC_QuarterArchOutQuarterEllipticalMajorEyebrowIn()
            Case ExtendedShapes.QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn
                functionReturnValue = GC_QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn()
            Case Else
                Return False
        End Select

        ' Validation runs only when the builder succeeded, so a passing check never turns a
        ' failed build back into True.
        If functionReturnValue Then
            functionReturnValue = AreShapeComponentsValid()
        End If

        ' Properties are recalculated only from an outline that passed validation. With
        ' RecalculateProperties False this method leaves the dimensional properties as they
        ' were even though the segments changed. Both operands are plain Booleans, so the
        ' non-short-circuit And has no side effect here.
        If functionReturnValue And RecalculateProperties Then
            Call RecalcuatePropertiesFromComponents()
        End If

#End Region ' Decision Logic & Processing
#Region "Cleanup"
        Return functionReturnValue
#End Region ' Cleanup
    End Function

#Region "Generate Component Shape Methods"

    ''' <summary>
    ''' Draws a closed four-segment loop from the start corner: left side up, head left to
    ''' right, right side down, then sill back to the start. For example, start (0,0) with 36 by
    ''' 80 gives corners (0,0), (0,80), (36,80), (36,0). Always returns True.
    ''' </summary>
    Private Function GC_StandardRect(ByVal rectangleWidth As Double, ByVal rectangleHeight As Double) As Boolean
#Region "Local Constants, Variables, & Attributes"

        Dim rectEndX As Double = StartX + rectangleWidth
        Dim rectEndY As Double = StartY + rectangleHeight
#End Region ' Non-control local constants, variables, & attributes
#Region "Decision Logic & Processing"

        ' This builder adds through Components rather than oComponents. It also gives every
        ' segment both end points explicitly instead of chaining from the previous one.
        Components.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, rectEndY), ComponentLocations.LeftSide, False))
        Components.Add(New LineComponent(New PointD(StartX, rectEndY), New PointD(rectEndX, rectEndY), ComponentLocations.Head, False))
        Components.Add(New LineComponent(New PointD(rectEndX, rectEndY), New PointD(rectEndX, StartY), ComponentLocations.RightSide, False))
        Components.Add(New LineComponent(New PointD(rectEndX, StartY), New PointD(StartX, StartY), ComponentLocations.Sill, False))
#End Region ' Decision Logic & Processing
#Region "Cleanup"

        Return True
#End Region ' Cleanup
    End Function


    ''' <summary>
    ''' Both vertical sides are ShortSide long, so sill and head stay parallel. Positive rises
    ''' from left to right and Negative falls. Only Positive and Negative add segments; any
    ''' other Facing leaves the list empty.
    ''' </summary>
    Private Sub GC_PitchedParallelogram()

        If Facing = FacingTypes.Positive Then
            'POSITIVELY PITCHED PARALLELOGRAM
            oComponents.Add((New LineComponent(New PointD(StartX, StartY), New PointD(EndX, EndY - ShortSide), ComponentLocations.Sill, False)))
            ' Each later segment is built from the previous component, so the order of the Add
            ' calls defines the chain. The last end point must equal the first start point for
            ' the loop to close.
            oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(EndX, EndY), ComponentLocations.RightSide, False)))
            oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY + ShortSide), ComponentLocations.Head, False)))
            oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.LeftSide, False)))


        End If

        If Facing = FacingTypes.Negative Then
            'NEGATIVELY PITCHED PARALLELOGRAM
            oComponents.Add((New LineComponent(New PointD(StartX, EndY - ShortSide), New PointD(EndX, StartY), ComponentLocations.Sill, False)))
            oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(EndX, StartY + ShortSide), ComponentLocations.RightSide, False)))
            oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, EndY), ComponentLocations.Head, False)))
            oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, EndY - ShortSide), ComponentLocations.LeftSide, False)))


        End If
    End Sub


    ''' <summary>
    ''' Positive puts the right angle at the lower right. Negative puts it at the lower left and
    ''' has no RightSide segment. In both cases the sloped edge is labelled Head.
    ''' </summary>
    Private Sub GC_RightTriangle()
        Select Case Facing
            Case FacingTypes.Positive
                'starting at the lower left sill corner (start point) draw the head
                'then draw the right side to the end of the head and finally draw the sill
                'from the end of the right side back to the start point
                oComponents.Add((New LineComponent(New PointD(StartX, StartY), New PointD(StartX + Width, StartY + Height), ComponentLocations.Head, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False)))


            Case FacingTypes.Negative
                'starting at the lower left sill corner (start point) draw the left side
                'then draw the head to the end of the left side and finally draw the sill
                'from the end of the left side back to the start point
                oComponents.Add((New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.Head, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False)))


        End Select
    End Sub


    ''' <summary>
    ''' The apex is centred at Width / 2. For example, start (0,0) with width 48 and height 24
    ''' gives an apex at (24,24).
    ''' </summary>
    Private Sub GC_IsoscelesTriangle()
        'starting at the lower left sill corner (start point) and draw the left head and then draw the right head to the endpoint
        'of the left head and then the sill connecting the end of the right head back to the start point
        oComponents.Add((New LineComponent(New PointD(StartX, StartY), New PointD(StartX + Width / 2, StartY + Height), ComponentLocations.LeftHead, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightHead, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False)))


    End Sub


    ''' <summary>
    ''' Positive has ShortSide on the left and full Height on the right, so the head rises.
    ''' Negative mirrors it, with full Height on the left and ShortSide on the right, so the
    ''' head falls.
    ''' </summary>
    Private Sub GC_ExtendedRightTriangle()
        Select Case Facing
            Case FacingTypes.Positive
                'starting at the lower left sill corner (start point) draw the left side of the triangle, then connect to the upper left head corner
                'then connext down to the lower right sill corner, then finally connect back to the original start point
                oComponents.Add((New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height), ComponentLocations.Head, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False)))


            Case FacingTypes.Negative
                'starting at the lower left sill corner (start point) draw the left side of the triangle, then connect to the upper left head corner
                'then connext down to the lower right sill corner, then finally connect back to the original start point
                oComponents.Add((New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + ShortSide), ComponentLocations.Head, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False)))


        End Select
    End Sub


    ''' <summary>
    ''' Both sides are ShortSide tall, and the apex is centred at Width / 2 at full Height.
    ''' </summary>
    Private Sub GC_ExtendedIsoscelesTriangle()
        'starting at the lower left sill corner (start point) draw the left side, then draw the left head to the upper left corner of the
        'left side, then draw the right head from the top back to the lower right corner, then draw the right side from the lower right corner
        'with a height of (StartY-ShortSide) then finally a sill from the end of the right side (lower right corner) back to the start point
        oComponents.Add((New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width / 2, StartY + Height), ComponentLocations.LeftHead, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + ShortSide), ComponentLocations.RightHead, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False)))


    End Sub


    ''' <summary>
    ''' Positive clips the upper left corner: LeftHead runs from (0, ShortSide) to (Width -
    ''' HeadLength, Height), leaving a flat Head of HeadLength at the right. For example, width
    ''' 36, height 60, HeadLength 24 and ShortSide 48 give a clip from (0,48) to (12,60).
    ''' </summary>
    Private Sub GC_ClippedCorner()
        Select Case Facing
            Case FacingTypes.Positive
                'first draw the left side with a height of ShortSide, then draw the left head starting from the end of the left side to the
                'otherwise upper left corner of the shape with a height of (length-headLength), then draw the head from the end of the
                'left head to the upper right corner of the shape with a height of headLength, then draw the right side from the end of the
                'head to the lower right corner of the shape, and finally draw the sill from the end of the right side back to the start point
                oComponents.Add((New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + (Width - HeadLength), StartY + Height), ComponentLocations.LeftHead, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height), ComponentLocations.Head, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False)))


            ' Negative clips the upper right corner instead. The flat Head of HeadLength
            ' starts at the left, and RightHead drops to ShortSide.
            Case FacingTypes.Negative
                oComponents.Add((New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + HeadLength, StartY + Height), ComponentLocations.Head, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + ShortSide), ComponentLocations.RightHead, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False)))
                oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False)))


        End Select
    End Sub


    ''' <summary>
    ''' The flat head of HeadLength is centred. Each clipped corner takes half of the leftover
    ''' width and rises Height - ShortSide. For example, width 36 and HeadLength 24 give clips 6
    ''' wide, with the head spanning x = 6 to 30.
    ''' </summary>
    Private Sub GC_DoubleClippedCorner()
        'draw the left side with a height of shortSide, then draw the left head from the end of the left side with a height of (length-headLength)/2,
        'then draw the head from the end of the left side with a height of headLength, then draw the right head from the end of the head
        'with a height of (length-headLength)/2, then draw the right side from the end of the right head with a height of
        '(height-shortSide), and finally draw the sill from the end of the right side back to the start point
        oComponents.Add((New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + (Width - HeadLength) / 2, StartY + Height), ComponentLocations.LeftHead, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width - (Width - HeadLength) / 2, StartY + Height), ComponentLocations.Head, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + ShortSide), ComponentLocations.RightHead, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False)))
        oComponents.Add((New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False)))


    End Sub


    Private Sub GC_Hexagon()
#Region "Local Constants, Variables, & Attributes"

        Dim vd As Double = 0.0
        Dim hd As Double = 0.0
        Dim sillpoffset As Double = StartX / Math.Sin(System.Math.PI * 60 / 180)
        Dim midpoffset As Double = StartY
        hd = Height / 2 / Math.Sin(System.Math.PI * 60 / 180)
        ' vd is the horizontal inset of the head and sill from the left and right points.
        ' Using tan 30° puts the slanted edges 30° off vertical, as in a regular hexagon lying
        ' on a flat sill. For example, height 40 gives vd = 20 × 0.57735 ≈ 11.55. Width must
        ' exceed 2 × vd for the head and sill to have positive length.
        vd = Height / 2 * Math.Tan(System.Math.PI * 30 / 180)
#End Region ' Non-control local constants, variables, & attributes
#Region "Decision Logic & Processing"

        ' The outline starts at the left end of the sill, not at the start point. It goes up
        ' to the left point at mid-height and returns to that same sill end with the final
        ' Sill segment. The head runs from x = vd to Width - vd.
        oComponents.Add(New LineComponent(New PointD(StartX + vd, StartY), New PointD(StartX, StartY + Height / 2), ComponentLocations.LeftSill, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + vd, StartY + Height), ComponentLocations.LeftHead, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + vd + (Width - (vd * 2)), StartY + Height), ComponentLocations.Head, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height / 2), ComponentLocations.RightHead, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width - vd, StartY), ComponentLocations.RightSill, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + vd, StartY), ComponentLocations.Sill, False))


#End Region ' Decision Logic & Processing
    End Sub


    ''' <summary>
    ''' Corners are cut at 45°: each diagonal runs hd across and hd up. The angle 0.39269908175
    ''' rad is π/8 (22.5°). A side times tan 22.5° gives the edge length of a regular octagon
    ''' that size across.
    ''' </summary>
    Private Sub GC_Octagon()
#Region "Local Constants, Variables, & Attributes"

        Dim hd As Double = 0.0
        Dim vd As Double = 0.0
        Dim LineLength As Double = 0.0
#End Region ' Non-control local constants, variables, & attributes
#Region "Decision Logic & Processing"

        ' JLM-1894: Tan was getting the opposite leg
        If Height >= Width Then
            ' In the tall case the head and sill keep the regular edge length, and the extra
            ' height goes into the vertical sides. For example, width 24 and height 30 give
            ' LineLength ≈ 9.94, vd ≈ 15.94 and hd ≈ 7.03, and 7.03 + 15.94 + 7.03 = 30.
            LineLength = Width * Math.Tan(0.39269908175)
            vd = LineLength + 0 + Height - Width
            hd = (Width - LineLength) / 2
        Else
            ' In the wide case the roles swap: vd is the regular edge length from Height, and
            ' the extra width goes into the head and sill. For example, width 30 and height 24
            ' give vd ≈ 9.94, hd ≈ 7.03 and a head of about 15.94.
            vd = Height * Math.Tan(0.39269908175)
            LineLength = vd + 0 + Width - Height
            hd = (Height - vd) / 2
        End If

        ' The outline starts at the left end of the sill, so the first segment is the lower
        ' left diagonal. The final Sill segment closes back to (StartX + hd, StartY), and the
        ' head ends at Width - hd.
        oComponents.Add(New LineComponent(New PointD(StartX + hd, StartY), New PointD(StartX, StartY + hd), ComponentLocations.LeftSill, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX, StartY + hd + vd), ComponentLocations.LeftSide, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + hd, StartY + Height), ComponentLocations.LeftHead, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + hd + (Width - (hd * 2)), StartY + Height), ComponentLocations.Head, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + hd + vd), ComponentLocations.RightHead, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + Width, StartY + hd), ComponentLocations.RightSide, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + hd + (Width - (hd * 2)), StartY), ComponentLocations.RightSill, False))
        oComponents.Add(New LineComponent(oComponents(oComponents.Count - 1), New PointD(StartX + hd, StartY), ComponentLocations.Sill, False))


#End Region ' Decision Logic & Processing
    End Sub

#End Region ' Generate Component Shape Methods
#End Region ' Methods

End Class ' AAdvacnedDrawingParametric

#End Region ' Class Definitions
