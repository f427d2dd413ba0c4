' Draws the surround band of a grille pattern around a glass outline and builds the band's
' geometry. Outline segments are tagged head, side or sill by window shape and segment count, then
' offset twice through CalcCompLengths: once by the negated offsets and once by the widths. Each
' segment of one pass is joined with its partner in the other into a closed band. The band becomes
' a filled region on a layer in the Sub, or a Surround grille bar in the Functions, which can also
' hand back the glass day-opening segments or an inner surround outline. Straight edges are paired
' by direction from GetAngle and arcs by centre, while GetOAValues gives an outline's bounding
' box.
Imports System.Math
Imports WeltaRia.Wrapping
Imports DorroTo.RenderControl.Primes

Partial Public Class GP3
    Inherits clsGrillePattern

#Region "Primary Drawing"

    ''' <summary>
    ''' Draws one filled region per outline segment between two offset passes of oSegs and appends
    ''' the first-pass segments to the glass's DOSegments when a glass is given. oSegs is ByRef
    ''' because the second pass may replace the caller's array with the first-pass result.
    ''' </summary>
    Private Sub DrawSurround(ByRef oSegs() As CompSegment, _
                             ByRef oLayer As LayerContainer, _
                             ByRef oFill As PrimeFill, _
                             ByVal SurroundSillOffsetfromDLO As Single, _
                             ByVal SurroundSideOffsetfromDLO As Single, _
                             ByVal SurroundHeadOffsetfromDLO As Single, _
                             ByVal SurroundSillWidth As Single, _
                             ByVal SurroundSideWidth As Single, _
                             ByVal SurroundHeadWidth As Single, _
                             Optional ByVal oGlass As Glass = Nothing)
        Dim OSAngle As Double
        Dim CurrentSegs() As CompSegment
        Dim Draw As DrawRegion
        Dim OSSegs() As CompSegment
        Dim OSAngle2, ISAngle2 As Double
        Dim oSettings As CompSettings

        ' The first pass uses the offsets negated; both sides get the same side offset.
        oSettings.HeadO = -SurroundHeadOffsetfromDLO
        oSettings.LeftSideO = -SurroundSideOffsetfromDLO
        oSettings.RightSideO = -SurroundSideOffsetfromDLO
        oSettings.SillO = -SurroundSillOffsetfromDLO

        Dim ISSegs() As CompSegment
        ' First pass; its segments become the band's CurrentSegs edge.
        ISSegs = CalcCompLengths(oSegs, oSettings)
        For l As Integer = 0 To UBound(ISSegs)
            ' Grows the array one element per segment and copies each field, giving every copy its
            ' own Point objects. RadSeg and LineSeg are reference types (they are tested with Is
            ' Nothing elsewhere), so they stay shared with ISSegs, and the Radius writes further
            ' down also show in ISSegs. Seg is not copied.
            ReDim Preserve CurrentSegs(l)
            CurrentSegs(l).EndPoint = New Point()
            CurrentSegs(l).StartPoint = New Point()
            CurrentSegs(l).JoineryEndAngle = _
                ISSegs(l).JoineryEndAngle
            CurrentSegs(l).EndPoint.X = ISSegs(l).EndPoint.X
            CurrentSegs(l).EndPoint.Y = ISSegs(l).EndPoint.Y
            CurrentSegs(l).ISRadius = ISSegs(l).ISRadius
            CurrentSegs(l).Orientation = ISSegs(l).Orientation
            CurrentSegs(l).OSRadius = ISSegs(l).OSRadius
            CurrentSegs(l).JoineryStartAngle = ISSegs(l).JoineryStartAngle
            CurrentSegs(l).StartPoint.X = ISSegs(l).StartPoint.X
            CurrentSegs(l).StartPoint.Y = ISSegs(l).StartPoint.Y
            CurrentSegs(l).RadiusEndAngle = ISSegs(l).RadiusEndAngle
            CurrentSegs(l).RadiusStartAngle = ISSegs(l).RadiusStartAngle
            CurrentSegs(l).RadiusSweepAngle = ISSegs(l).RadiusSweepAngle
            CurrentSegs(l).LineSeg = ISSegs(l).LineSeg
            CurrentSegs(l).RadSeg = ISSegs(l).RadSeg
        Next
        ' The overall width, height and start are read only from element 0, so only CurrentSegs(0)
        ' carries them.
        CurrentSegs(0).OAWidth = ISSegs(0).OAWidth
        CurrentSegs(0).OAHeight = ISSegs(0).OAHeight
        CurrentSegs(0).OAStartX = ISSegs(0).OAStartX
        CurrentSegs(0).OAStartY = ISSegs(0).OAStartY

        ' When the first pass kept the segment count, the second pass applies width minus offset
        ' to the original outline. Otherwise the bare widths are applied to the first-pass
        ' segments, which already sit at the offset. Example: offset 0.25, width 1 gives 0.75 from
        ' oSegs, or 1.0 from ISSegs.
        If (UBound(oSegs) = UBound(ISSegs)) Then
            oSettings.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
            oSettings.LeftSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            oSettings.RightSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            oSettings.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
        Else

            oSettings.HeadO = SurroundHeadWidth
            oSettings.LeftSideO = SurroundSideWidth
            oSettings.RightSideO = SurroundSideWidth
            oSettings.SillO = SurroundSillWidth
            ' Because oSegs is ByRef, the caller also sees the first-pass array after this.
            oSegs = ISSegs

        End If
        ' The second pass gives the band's other edge, matched to CurrentSegs by index in the loop
        ' below.
        OSSegs = CalcCompLengths(oSegs, oSettings)


        ' The glass's DO box takes the first-pass overall bounds, not the original outline's.
        If oGlass IsNot Nothing Then
            oGlass.DOStartX = CurrentSegs(0).OAStartX
            oGlass.DOStartY = CurrentSegs(0).OAStartY
            oGlass.DOWidth = CurrentSegs(0).OAWidth
            oGlass.DOHeight = CurrentSegs(0).OAHeight
        End If
        For l As Integer = 0 To UBound(CurrentSegs)
            If Not CurrentSegs Is Nothing And Not OSSegs Is Nothing Then

                ' The test does not depend on l, so either every segment is drawn or none is.
                ' Drawing happens only when the second pass returned at least as many segments as
                ' the first, so OSSegs(l) exists for each l.
                If OSSegs.Length > UBound(CurrentSegs) _
                And CurrentSegs.Length > UBound(CurrentSegs) Then
                    ' A new region per segment keeps each band piece a separate closed shape on
                    ' the layer.
                    Draw = New DrawRegion(oFill)

                    If CurrentSegs(l).OSRadius > 0 Then
                        'This segment is a radius.
                        OSSegs(l).RadSeg.Radius = OSSegs(l).OSRadius
                        ' Both arcs use their OSRadius as the drawing radius; these objects are
                        ' shared with the CalcCompLengths results.
                        CurrentSegs(l).RadSeg.Radius = CurrentSegs(l).OSRadius
                        OSAngle2 = OSSegs(l).RadiusEndAngle
                        OSAngle = OSSegs(l).RadiusStartAngle
                        ISAngle2 = OSSegs(l).RadiusSweepAngle

                        ' The outline runs forward along the second-pass arc, across to the
                        ' first-pass arc's end, backward along it, then back to the start.
                        ' Example: start 0 and sweep π/2 draw the outer arc 0→π/2 and the inner
                        ' arc π/2→0.
                        Draw.AddArc(OSSegs(l).RadSeg.CenterX, OSSegs(l).RadSeg.CenterY, _
                                    OSSegs(l).OSRadius, _
                                    OSAngle, ISAngle2)
                        Draw.AddLine(OSSegs(l).EndPoint.X, OSSegs(l).EndPoint.Y, _
                                     CurrentSegs(l).EndPoint.X, CurrentSegs(l).EndPoint.Y)
                        OSAngle2 = CurrentSegs(l).RadiusEndAngle
                        OSAngle = CurrentSegs(l).RadiusStartAngle
                        ISAngle2 = CurrentSegs(l).RadiusSweepAngle
                        ' Starting at the end angle with a negated sweep traces the first-pass arc
                        ' in reverse so the path closes without crossing.
                        Draw.AddArc(CurrentSegs(l).RadSeg.CenterX, CurrentSegs(l).RadSeg.CenterY, _
                                    CurrentSegs(l).OSRadius, _
                                    OSAngle2, -ISAngle2)
                        ' Closes the sector from the first-pass start back to the second-pass
                        ' start.
                        Draw.AddLine(CurrentSegs(l).StartPoint.X, CurrentSegs(l).StartPoint.Y, _
                                     OSSegs(l).StartPoint.X, OSSegs(l).StartPoint.Y)
                        If oGlass IsNot Nothing Then
                            ' OSAngle and ISAngle2 now hold the first-pass start angle and sweep,
                            ' so the glass gets the first-pass arc running forward.
                            oGlass.DOSegments.AddRadiusSegment(CurrentSegs(l).RadSeg.Radius, _
                                                               CurrentSegs(l).RadSeg.CenterX, _
                                                               CurrentSegs(l).RadSeg.CenterY, _
                                                               OSAngle, ISAngle2)
                        End If
                    Else
                        'This is a standard segment.
                        If Not OSSegs Is Nothing Then
                            ' Quadrilateral in path order: second-pass start→end, across to
                            ' first-pass end, first-pass end→start, back across.
                            Draw.AddLine(OSSegs(l).StartPoint.X, OSSegs(l).StartPoint.Y, OSSegs(l).EndPoint.X, OSSegs(l).EndPoint.Y)
                            Draw.AddLine(OSSegs(l).EndPoint.X, OSSegs(l).EndPoint.Y, CurrentSegs(l).EndPoint.X, CurrentSegs(l).EndPoint.Y)
                            Draw.AddLine(CurrentSegs(l).EndPoint.X, CurrentSegs(l).EndPoint.Y, CurrentSegs(l).StartPoint.X, CurrentSegs(l).StartPoint.Y)
                            Draw.AddLine(CurrentSegs(l).StartPoint.X, CurrentSegs(l).StartPoint.Y, OSSegs(l).StartPoint.X, OSSegs(l).StartPoint.Y)
                        End If
                        If oGlass IsNot Nothing Then
                            ' The glass receives the first-pass edge with its original direction.
                            oGlass.DOSegments.AddLineSegment(CurrentSegs(l).StartPoint.X, CurrentSegs(l).StartPoint.Y, _
                                                             CurrentSegs(l).EndPoint.X, CurrentSegs(l).EndPoint.Y)
                        End If
                    End If
                    oLayer.AddPrime(Draw)
                End If
            End If
        Next
        Exit Sub

    End Sub



    ''' <summary>
    ''' Forwards the glass's DOSegments and GlassShape to the SegmentList overload; a non-Nothing
    ''' ISSurround returns replaced by the inner surround list.
    ''' </summary>
    Private Function DrawSurround(ByVal oGlass As Glass, _
                                 ByVal SurroundSillOffset As Single, _
                                 ByVal SurroundSideOffset As Single, _
                                 ByVal SurroundHeadOffset As Single, _
                                 ByVal SurroundSillWidth As Single, _
                                 ByVal SurroundSideWidth As Single, _
                                 ByVal SurroundHeadWidth As Single, _
                                 Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList


        Dim oSL As GrilleBarList
        oSL = DrawSurround(oGlass.DOSegments, oGlass.GlassShape, _
                           SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, _
                           SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, _
                           ISSurround)
        Return oSL
    End Function


    ''' <summary>
    ''' Builds one Surround grille bar per first-pass segment that finds a partner in the second
    ''' pass, and returns them in a list. If GetCompSegments yields Nothing, the list is empty and
    ''' ISSurround is left untouched.
    ''' </summary>
    Private Function DrawSurround(ByVal oSegList As SegmentList, _
                                  ByVal Shape As WindowTypes, _
                                  ByVal SurroundSillOffset As Single, _
                                  ByVal SurroundSideOffset As Single, _
                                  ByVal SurroundHeadOffset As Single, _
                                  ByVal SurroundSillWidth As Single, _
                                  ByVal SurroundSideWidth As Single, _
                                  ByVal SurroundHeadWidth As Single, _
                                  Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList

        Dim OSAngle As Double
        Dim oSL As New GrilleBarList()
        Dim CompSegs() As CompSegment = New CompSegment(oSegList.Count - 1) {}
        ' FacingTypes.NA never equals LeftInside, so facing-dependent shapes always take their
        ' Else orientations here.
        CompSegs = GetCompSegments(oSegList, Shape, FacingTypes.NA)

        Dim Steps As CompSettings
        Dim ISAngle As Double
        Dim ISAngle2 As Double
        Dim OSLineAngle, ISLineAngle As Double
        Dim OSSegs() As CompSegment

        If CompSegs IsNot Nothing Then

            ' Unlike the Sub, a single SideO covers both sides.
            With Steps
                .HeadO = -SurroundHeadOffset
                .SideO = -SurroundSideOffset
                .SillO = -SurroundSillOffset
            End With
            Dim CurrentSegs() As CompSegment
            ' First pass from the negated offsets; its copies in OSSegs drive the pairing loop.
            CurrentSegs = CalcCompLengths(CompSegs, Steps)
            If Not IsNothing(CurrentSegs) Then

                For l As Integer = 0 To UBound(CurrentSegs)
                    ' If the first pass returned Nothing, OSSegs stays Nothing and no bars are
                    ' built.
                    ReDim Preserve OSSegs(l)
                    OSSegs(l).EndPoint = New Point()
                    OSSegs(l).StartPoint = New Point()
                    OSSegs(l).JoineryEndAngle = _
                        CurrentSegs(l).JoineryEndAngle
                    OSSegs(l).EndPoint.X = CurrentSegs(l).EndPoint.X
                    OSSegs(l).EndPoint.Y = CurrentSegs(l).EndPoint.Y
                    OSSegs(l).ISRadius = CurrentSegs(l).ISRadius
                    OSSegs(l).Orientation = CurrentSegs(l).Orientation
                    OSSegs(l).OSRadius = CurrentSegs(l).OSRadius
                    OSSegs(l).JoineryStartAngle = CurrentSegs(l).JoineryStartAngle
                    OSSegs(l).StartPoint.X = CurrentSegs(l).StartPoint.X
                    OSSegs(l).StartPoint.Y = CurrentSegs(l).StartPoint.Y
                    OSSegs(l).RadiusEndAngle = CurrentSegs(l).RadiusEndAngle
                    OSSegs(l).RadiusStartAngle = CurrentSegs(l).RadiusStartAngle
                    OSSegs(l).RadiusSweepAngle = CurrentSegs(l).RadiusSweepAngle
                    OSSegs(l).LineSeg = CurrentSegs(l).LineSeg
                    OSSegs(l).RadSeg = CurrentSegs(l).RadSeg
                Next
            End If

            ' A fresh CompSettings so nothing from the first pass carries over; the second pass
            ' starts again from the original CompSegs.
            Steps = New CompSettings
            With Steps
                .HeadO = SurroundHeadWidth - SurroundHeadOffset
                .SideO = SurroundSideWidth - SurroundSideOffset
                .SillO = SurroundSillWidth - SurroundSillOffset
            End With
            Dim ISSegs() As CompSegment

            ' Second pass at width minus offset; indexes here need not line up with OSSegs, hence
            ' the search below.
            ISSegs = CalcCompLengths(CompSegs, Steps)

            Dim ISGB As GrilleBar
            Dim PairDiff As Integer
            If Not IsNothing(OSSegs) Then
                For l As Integer = 0 To UBound(OSSegs)

                    ISGB = New GrilleBar()
                    ' -1 means no partner; the bar is then skipped.
                    PairDiff = -1
                    If OSSegs(l).OSRadius > 0 Then
                        'This is a Radius, so we need to find the radius that matches.
                        For k As Integer = 0 To UBound(ISSegs)
                            'We are establishing that the radius is close to the first radius that is looked at.
                            If ISSegs(k).OSRadius > 0 Then
                                ' Arcs pair when both centre coordinates agree within 0.015625.
                                ' The first matching arc wins, so concentric arcs at one centre
                                ' all pair with the earliest.
                                If Abs(OSSegs(l).RadSeg.CenterX - ISSegs(k).RadSeg.CenterX) <= 0.015625 _
                                AndAlso Abs(OSSegs(l).RadSeg.CenterY - ISSegs(k).RadSeg.CenterY) <= 0.015625 Then
                                    PairDiff = k 'The index of the Radius being looked for.
                                    Exit For
                                End If
                            End If
                        Next
                    Else
                        ' Directions are taken in [0, 2π) from GetAngle, so a reversed edge (about
                        ' π apart) does not pair.
                        OSLineAngle = GetAngle(OSSegs(l).LineSeg)
                        For k As Integer = 0 To UBound(ISSegs)
                            'We are searching for the same angle in the opposite segment.
                            If Not ISSegs(k).OSRadius > 0 Then
                                ISLineAngle = GetAngle(ISSegs(k).LineSeg)
                                ' Pairs a straight edge with the first second-pass edge whose
                                ' direction is within 0.15625 radians (about 9 degrees). The
                                ' difference is wrapped, so directions of 0.05 and 6.25
                                ' radians pair as nearly parallel.
                                If Abs(OSLineAngle - ISLineAngle) <= 0.15625 _
                                OrElse Abs(OSLineAngle - ISLineAngle) >= (2 * Math.PI) - 0.15625 Then
                                    PairDiff = k
                                    Exit For
                                End If

                            End If
                        Next
                    End If


                    ' Only a found partner index gets a bar built.
                    If PairDiff >= 0 And PairDiff <= UBound(ISSegs) Then
                        ' The branch follows whether each side has a RadSeg, not the OSRadius test
                        ' used in the search. A line paired with an arc matches neither branch,
                        ' gets no segments and is dropped.
                        If (Not OSSegs(l).RadSeg Is Nothing) And (Not ISSegs(PairDiff).RadSeg Is Nothing) Then
                            'Radius segment
                            If Not Abs(ISSegs(PairDiff).OSRadius - OSSegs(l).OSRadius) < 0.0001 Then
                                ISSegs(PairDiff).RadSeg.Radius = ISSegs(PairDiff).OSRadius
                                OSSegs(l).RadSeg.Radius = OSSegs(l).OSRadius
                                ' StartRad gets the partner's end angle and EndRad its start
                                ' angle; the Draw points come from the first-pass segment.
                                OSAngle = ISSegs(PairDiff).RadiusEndAngle
                                ISAngle = ISSegs(PairDiff).RadiusStartAngle
                                ISAngle2 = ISSegs(PairDiff).RadiusSweepAngle
                                ISGB.CenterX = ISSegs(PairDiff).RadSeg.CenterX
                                ISGB.CenterY = ISSegs(PairDiff).RadSeg.CenterY
                                ISGB.EndRad = ISAngle
                                ISGB.Radius = ISSegs(PairDiff).RadSeg.Radius
                                ISGB.StartRad = OSAngle
                                ISGB.DrawEndX = OSSegs(l).EndPoint.X
                                ISGB.DrawEndY = OSSegs(l).EndPoint.Y
                                ISGB.DrawStartX = OSSegs(l).StartPoint.X
                                ISGB.DrawStartY = OSSegs(l).StartPoint.Y
                                ' A full circle has a start angle within one degree of 0 and a
                                ' sweep within one degree of 2π. Example: start 0.01, sweep 6.28
                                ' passes. It is then drawn as two circles stopping 0.1 degree
                                ' short of 2π instead of as a ring sector.
                                If Abs(ISAngle) < Math.PI / 180.0 AndAlso Abs(ISAngle2 - (Math.PI * 2.0)) < Math.PI / 180.0 Then
                                    'Might need to create a radius that is less
                                    'than a full circle around.
                                    ISGB.GrilleBarSegments.Add(New RadiusSegment(ISSegs(PairDiff).OSRadius, _
                                                                                 ISSegs(PairDiff).RadSeg.CenterX, _
                                                                                 ISSegs(PairDiff).RadSeg.CenterY, _
                                                                                 0, (Math.PI * 2.0) - (Math.PI / 180.0) * 0.1))
                                    ' The inner circle uses the first-pass segment's ISRadius,
                                    ' while the other circle uses the partner's OSRadius.
                                    ISGB.GrilleBarSegments.Add(New RadiusSegment(OSSegs(l).ISRadius, _
                                                                                 OSSegs(l).RadSeg.CenterX, _
                                                                                 OSSegs(l).RadSeg.CenterY, _
                                                                                 0, (Math.PI * 2.0) - (Math.PI / 180.0) * 0.1))

                                End If
                                ' Only non-full-circle arcs get here, because the full-circle case
                                ' already added two segments.
                                If ISGB.GrilleBarSegments.Count = 0 Then
                                    ' Ring sector in path order: partner arc forward, line to the
                                    ' first-pass end, first-pass arc backward, line back to the
                                    ' partner's start.
                                    ISGB.GrilleBarSegments.Add(New RadiusSegment(ISSegs(PairDiff).OSRadius, _
                                                                                 ISSegs(PairDiff).RadSeg.CenterX, _
                                                                                 ISSegs(PairDiff).RadSeg.CenterY, _
                                                                                 ISAngle, ISAngle2))
                                    ISGB.GrilleBarSegments.Add(New LineSegment(ISSegs(PairDiff).EndPoint.X, ISSegs(PairDiff).EndPoint.Y, _
                                                                               OSSegs(l).EndPoint.X, OSSegs(l).EndPoint.Y))
                                    OSAngle = OSSegs(l).RadiusEndAngle
                                    ISAngle = OSSegs(l).RadiusStartAngle
                                    ISAngle2 = OSSegs(l).RadiusSweepAngle
                                    ' Starting at the end angle with a negated sweep runs the
                                    ' first-pass arc backward so the four pieces form one closed
                                    ' loop.
                                    ISGB.GrilleBarSegments.Add(New RadiusSegment(OSSegs(l).ISRadius, _
                                                                                 OSSegs(l).RadSeg.CenterX, _
                                                                                 OSSegs(l).RadSeg.CenterY, _
                                                                                 OSAngle, -ISAngle2))
                                    ISGB.GrilleBarSegments.Add(New LineSegment(OSSegs(l).StartPoint.X, OSSegs(l).StartPoint.Y, _
                                                                               ISSegs(PairDiff).StartPoint.X, ISSegs(PairDiff).StartPoint.Y))
                                End If
                            End If
                        ElseIf (Not OSSegs(l).LineSeg Is Nothing) And (Not ISSegs(PairDiff).LineSeg Is Nothing) Then

                            'Lineal segment
                            ISGB.DrawStartX = OSSegs(l).LineSeg.StartX
                            ISGB.DrawStartY = OSSegs(l).LineSeg.StartY
                            ISGB.DrawEndX = OSSegs(l).LineSeg.EndX
                            ISGB.DrawEndY = OSSegs(l).LineSeg.EndY
                            ' Four lines: partner start→end, across to the first-pass end,
                            ' first-pass end→start, back across. DrawStart/DrawEnd keep the
                            ' first-pass edge's own direction.
                            ISGB.GrilleBarSegments.Add(New LineSegment(ISSegs(PairDiff).StartPoint.X, ISSegs(PairDiff).StartPoint.Y, _
                                                                       ISSegs(PairDiff).EndPoint.X, ISSegs(PairDiff).EndPoint.Y))
                            ISGB.GrilleBarSegments.Add(New LineSegment(ISSegs(PairDiff).EndPoint.X, ISSegs(PairDiff).EndPoint.Y, _
                                                                       OSSegs(l).EndPoint.X, OSSegs(l).EndPoint.Y))
                            ISGB.GrilleBarSegments.Add(New LineSegment(OSSegs(l).EndPoint.X, OSSegs(l).EndPoint.Y, _
                                                                       OSSegs(l).StartPoint.X, OSSegs(l).StartPoint.Y))
                            ISGB.GrilleBarSegments.Add(New LineSegment(OSSegs(l).StartPoint.X, OSSegs(l).StartPoint.Y, _
                                                                       ISSegs(PairDiff).StartPoint.X, ISSegs(PairDiff).StartPoint.Y))
                        End If
                        ' The type is set even on empty bars; only bars with segments are added.
                        ISGB.GrilleBarType = GrilleBarTypes.Surround
                        If ISGB.GrilleBarSegments.Count > 0 Then
                            oSL.Add(ISGB)
                        End If
                    End If
                Next
            End If
            Dim ISSurroundList As SegmentList
            ' Passing any non-Nothing list asks for the surround outline; its contents are ignored
            ' and the reference is replaced.
            If ISSurround IsNot Nothing Then

                ISSurroundList = New SegmentList()
                Dim CSSegs() As CompSegment
                ' A negative side width selects the second-pass segments, otherwise the first-pass
                ' ones.
                If SurroundSideWidth < 0 Then
                    CSSegs = ISSegs
                Else
                    CSSegs = OSSegs
                End If
                If Not IsNothing(CSSegs) Then
                    For l As Integer = 0 To UBound(CSSegs)
                        If CSSegs(l).OSRadius > 0 Then
                            OSAngle = CSSegs(l).RadiusEndAngle
                            ISAngle = CSSegs(l).RadiusStartAngle
                            ISAngle2 = CSSegs(l).RadiusSweepAngle
                            ' The start argument is end angle minus sweep. Example: end 0, sweep
                            ' 2π gives a start of -2π, which the test below catches.
                            Dim ISRadSeg2 As New RadiusSegment(CSSegs(l).OSRadius, _
                                                              CSSegs(l).RadSeg.CenterX, _
                                                              CSSegs(l).RadSeg.CenterY, _
                                                              OSAngle - ISAngle2, ISAngle2)
                            ' When start is about -2π and the end is about 2π (each within one
                            ' degree), the arc is reset to 0 through 2π less 0.1 degree.
                            If Abs(-ISRadSeg2.StartAngle - (Math.PI * 2.0)) < (Math.PI / 180.0) _
                                AndAlso Abs(ISRadSeg2.EndAngle - (Math.PI * 2.0)) < (Math.PI / 180.0) Then
                                'Might need to create a radius that is less
                                'than a full circle around.
                                ISRadSeg2.StartAngle = 0
                                ISRadSeg2.EndAngle = (Math.PI * 2.0) - (Math.PI / 180.0) * 0.1
                            End If

                            ISSurroundList.Add(ISRadSeg2)
                        Else
                            ISSurroundList.Add(New LineSegment(CSSegs(l).StartPoint.X, CSSegs(l).StartPoint.Y, _
                                                               CSSegs(l).EndPoint.X, CSSegs(l).EndPoint.Y))
                        End If

                    Next
                End If
                ' Hands the new list back through the ByRef parameter.
                ISSurround = ISSurroundList
            End If

        End If

        Return oSL

    End Function

    ''' <summary>
    ''' Wraps each outline segment in a CompSegment, in list order, and tags it with an orientation
    ''' chosen by shape and segment count. A shape or count not listed leaves the default
    ''' Orientation value, which CalcCompLengths then receives as is.
    ''' </summary>
    Private Function GetCompSegments(ByVal oSegList As SegmentList, ByVal SegShape As WindowTypes, ByVal ShapeFacing As FacingTypes) As CompSegment()
        ' An empty list gives an empty array (UBound -1), which matches none of the counted cases.
        Dim CompSegs(oSegList.Count - 1) As CompSegment
        Dim i As Integer = 0
        Dim CurrentSeg As ISegment
        For Each CurrentSeg In oSegList
            CompSegs(i).Seg = CurrentSeg
            i += 1
        Next
        Select Case SegShape
            Case WindowTypes.Rectangular_1LiteDouble_Hung, _
                  WindowTypes.Rectangular_1LiteSingleHUng, _
                  WindowTypes.Square_1LiteRotated, WindowTypes.Square_1LiteSquare, _
                  WindowTypes.Square_2LiteRotated2, _
                  WindowTypes.Square_2LiteSquare, WindowTypes.Square_2LiteSquareMulled, _
                  WindowTypes.Square_4LiteSquareMulled
                ' Four segments map to Left, Head, Right, Sill, so the outline list is expected to
                ' start at the left side.
                Select Case UBound(CompSegs)
                    Case 3
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.RightSide
                        CompSegs(3).Orientation = CSOrientation.Sill
                    ' Three segments: facing LeftInside drops the left side (Head, RightSide,
                    ' Sill), otherwise the right side is dropped.
                    Case 2 'Handle combos
                        If ShapeFacing = FacingTypes.LeftInside Then
                            CompSegs(0).Orientation = CSOrientation.Head
                            CompSegs(1).Orientation = CSOrientation.RightSide
                            CompSegs(2).Orientation = CSOrientation.Sill
                        Else
                            CompSegs(0).Orientation = CSOrientation.LeftSide
                            CompSegs(1).Orientation = CSOrientation.Head
                            CompSegs(2).Orientation = CSOrientation.Sill
                        End If
                    Case 1
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Pentagon_3Lite_BottomFlat
                Select Case UBound(CompSegs)
                    Case 4
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Head
                        CompSegs(3).Orientation = CSOrientation.RightSide
                        CompSegs(4).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Pentagon_4Lite_BottomFlat
                If UBound(CompSegs) = 5 Then
                    CompSegs(0).Orientation = CSOrientation.LeftSide
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.Head
                    CompSegs(3).Orientation = CSOrientation.Head
                    CompSegs(4).Orientation = CSOrientation.RightSide
                    CompSegs(5).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Trapezoid_3Lite_CircleFront
                If UBound(CompSegs) = 3 Then
                    CompSegs(0).Orientation = CSOrientation.Head
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.Head
                    CompSegs(3).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Trapezoid_5Lite_FanFront
                If UBound(CompSegs) = 5 Then
                    CompSegs(0).Orientation = CSOrientation.LeftSide
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.Head
                    CompSegs(3).Orientation = CSOrientation.Head
                    CompSegs(4).Orientation = CSOrientation.RightSide
                    CompSegs(5).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Rectangular_Fan
                If UBound(CompSegs) = 1 Then
                    CompSegs(0).Orientation = CSOrientation.Head
                    CompSegs(1).Orientation = CSOrientation.Sill
                End If
            ' Curved shapes tag every segment Head whatever the count, so one head offset governs
            ' the whole band.
            Case WindowTypes.Square_1LiteTopCircle, _
                WindowTypes.Rectangular_1LiteCircleRadius, _
                WindowTypes.Pentagon_2Lite_TopCircular, _
                WindowTypes.Square_TopCircle_FullCircle
                For l As Integer = 0 To UBound(CompSegs)
                    CompSegs(l).Orientation = CSOrientation.Head
                Next
            Case WindowTypes.Square_FullCircle
                If UBound(CompSegs) = 2 Then
                    CompSegs(0).Orientation = CSOrientation.Head
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Square_2LiteOctagonLeft
                If UBound(CompSegs) = 4 Then
                    CompSegs(0).Orientation = CSOrientation.LeftSide
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.Head
                    CompSegs(3).Orientation = CSOrientation.RightSide
                    CompSegs(4).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Rectangular_3Lite_BottomRaisedCenter
                Select Case UBound(CompSegs)
                    Case 1
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.Sill
                    Case 3
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.RightSide
                        CompSegs(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Rectangular_4Lite_ArchFixed
                If UBound(CompSegs) = 2 Then
                    CompSegs(0).Orientation = CSOrientation.Head
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Rectangular_4Lite_SquareFixed
                If UBound(CompSegs) = 4 Then
                    CompSegs(0).Orientation = CSOrientation.LeftSide
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.Head
                    CompSegs(3).Orientation = CSOrientation.RightSide
                    CompSegs(4).Orientation = CSOrientation.Sill
                End If
            ' Four segments: LeftInside gives Head, Head, RightSide; other facings give LeftSide,
            ' Head, Head; the last is always Sill.
            Case WindowTypes.Square_1Lite_BottomFlat
                If UBound(CompSegs) = 3 Then
                    If ShapeFacing = FacingTypes.LeftInside Then
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.RightSide
                    Else
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Head
                    End If
                    CompSegs(3).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Square_2LiteOctagonRight
                If UBound(CompSegs) = 4 Then
                    CompSegs(0).Orientation = CSOrientation.LeftSide
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.Head
                    CompSegs(3).Orientation = CSOrientation.RightSide
                    CompSegs(4).Orientation = CSOrientation.Sill
                End If
            ' Both shapes share one three-segment mapping whose first two tags depend on facing.
            Case WindowTypes.Square_1LiteTransom, WindowTypes.Rectangular_3Lite_BottomFlat
                If UBound(CompSegs) = 2 Then
                    'These cases have a chance of being rotated both ways.
                    If ShapeFacing = FacingTypes.LeftInside Then
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.RightSide
                    Else
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                    End If
                    CompSegs(2).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Square_1LiteTransomSash
                If UBound(CompSegs) = 3 Then
                    CompSegs(0).Orientation = CSOrientation.LeftSide
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.RightSide
                    CompSegs(3).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Hexagon_2Lite_StraightBottom
                If UBound(CompSegs) = 2 Then
                    If ShapeFacing = FacingTypes.LeftInside Then
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.RightSide
                    Else
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                    End If
                    CompSegs(2).Orientation = CSOrientation.Sill
                End If
            ' All four segments take the head offset, so no side or sill value applies.
            Case WindowTypes.Hexagon_6Lite_Hexagon
                If UBound(CompSegs) = 3 Then
                    CompSegs(0).Orientation = CSOrientation.Head
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.Head
                    CompSegs(3).Orientation = CSOrientation.Head

                End If
        End Select

        GetCompSegments = CompSegs
    End Function

    ''' <summary>
    ''' Returns the bounding box of a segment list as start X/Y plus width and height, using each
    ''' segment's two end points. An empty list gives four zeros.
    ''' </summary>
    Private Sub GetOAValues(ByVal SegList As SegmentList, ByRef sngStartX As Single, ByRef sngStartY As Single, _
                            ByRef sngWidth As Single, ByRef sngHeight As Single)
        Dim LS As LineSegment
        Dim RS As RadiusSegment
        Dim StartY, StartX, EndX, EndY, tempWidth, tempHeight As Single
        Dim Temp As ISegment
        sngStartX = 0
        sngStartY = 0
        Dim EndPoints As RadiusBox
        tempWidth = 0.0
        tempHeight = 0.0


        For Each Temp In SegList
            If Temp.SegmentType = SegmentTypes.Line Then
                ' Every segment whose type is not Line is treated as a RadiusSegment.
                LS = Temp
                StartX = LS.StartX
                StartY = LS.StartY
                EndX = LS.EndX
                EndY = LS.EndY
            Else
                RS = Temp
                'Circular Segment
                EndPoints = GetArcWidthHeight(RS.CenterX, RS.CenterY, RS.Radius, RS.StartAngle, _
                                              RS.EndAngle)
                StartX = EndPoints.StartPoint.X
                StartY = EndPoints.StartPoint.Y
                EndX = EndPoints.EndPoint.X
                EndY = EndPoints.EndPoint.Y
            End If

            ' Seeds the box from the first segment, so the minimum is not stuck at 0 for positive
            ' coordinates. tempWidth and tempHeight hold the maximum X and Y until the end. The
            ' seed runs again whenever all four values are zero.
            If sngStartX = 0 And sngStartY = 0 And tempWidth = 0 And tempHeight = 0 Then
                sngStartX = StartX
                sngStartY = StartY
                tempWidth = EndX
                tempHeight = EndY
            End If

            ' Smallest X and largest Y so far; the checks below track largest X and smallest Y.
            If sngStartX > StartX Then sngStartX = StartX
            If sngStartX > EndX Then sngStartX = EndX

            If tempHeight < StartY Then tempHeight = StartY
            If tempHeight < EndY Then tempHeight = EndY

            If tempWidth < StartX Then tempWidth = StartX
            If tempWidth < EndX Then tempWidth = EndX

            If sngStartY > StartY Then sngStartY = StartY
            If sngStartY > EndY Then sngStartY = EndY
        Next

        ' Converts maxima to sizes. Example: lines (1,1)-(5,1) and (5,1)-(5,4) give start (1,1),
        ' width 4, height 3.
        sngWidth = tempWidth - sngStartX
        sngHeight = tempHeight - sngStartY
    End Sub

    ''' <summary>
    ''' Direction of a line from its start to its end.
    ''' </summary>
    Private Function GetAngle(ByVal oLine As LineSegment) As Double
        GetAngle = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
    End Function

    ''' <summary>
    ''' Direction of a grille bar from its Draw start to its Draw end.
    ''' </summary>
    Private Function GetAngle(ByVal oGB As GrilleBar) As Double
        GetAngle = GetAngle(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
    End Function

    ''' <summary>
    ''' Returns a direction in [0, 2π), measured from +X toward +Y. Example: (0,0)→(0,2) is π/2 and
    ''' (0,0)→(-1,0) is π.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Double, ByVal TempStartY As Double, _
                              ByVal TempEndX As Double, ByVal TempEndY As Double) As Double
        Dim oAngle As Double
        ' X values equal to 8 decimals count as vertical, which avoids dividing by zero. A
        ' zero-length segment lands here with Y equal and gets 3π/2.
        If Math.Round(TempStartX, 8) = Math.Round(TempEndX, 8) Then
            'Vertical Line

            'Just need to find out if pointed up or down.
            If TempStartY < TempEndY Then
                'Point the line down
                oAngle = Math.PI / 2
            Else
                'Point the line up.
                oAngle = 3 * Math.PI / 2
            End If
        Else
            ' Atan of the absolute slope is the reference angle in [0, π/2]; the branches put it
            ' into the right quadrant. Example: (0,0)→(1,-1) gives 2π - π/4 = 7π/4.
            oAngle = Math.Atan(Math.Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
            If TempStartX < TempEndX Then
                If TempStartY < TempEndY Then
                    '1 Quadrent.
                    oAngle = oAngle
                Else
                    '4 Quadrent
                    oAngle = ((2 * Math.PI) - (oAngle))
                End If
            Else
                If TempStartY < TempEndY Then
                    '2 Quadrent
                    oAngle = (Math.PI - (oAngle))
                Else
                    '3 Quadrent
                    oAngle = (Math.PI + (oAngle))
                End If
            End If


        End If
        ' A horizontal line running toward +X takes the 2π - 0 branch; this loop brings it back to
        ' 0.
        While oAngle >= 2 * Math.PI
            oAngle -= (2 * Math.PI)
        End While
        GetAngle = oAngle
    End Function

    ''' <summary>
    ''' Single overload that widens to Double so that one routine handles both types.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, _
                              ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
        GetAngle = GetAngle(CDbl(TempStartX), CDbl(TempStartY), CDbl(TempEndX), CDbl(TempEndY))
    End Function

#End Region

#Region "Public Library Subs and Functions"

    '--- PropertyChecks
    Private Sub GetStandardPrairieSize(ByRef DOSizing As Boolean, _
                                       Optional ByRef PrairieValue As Single = 0, _
                                       Optional ByRef BartoBarValue As Single = 0)
        ' Calls the library's GetGrillePatternStandardNum by name, passing this pattern and -1.
        ' Does nothing when LibraryObject is Nothing.
        If Not IsNothing(LibraryObject) Then
            LibraryObject.RunFunction("GetGrillePatternStandardNum", New Object() {Me, -1})
        End If
    End Sub

#End Region

End Class
