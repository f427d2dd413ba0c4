' Builds grille bars for a glass pane by combining results from up to four glass outlines, each of
' which trims the same bar geometry. For each bar shape, the main glass produces the bar that is
' returned. A surround glass, when given, replaces its main segments. A spacer glass fills its
' internal segments when internal grilles are cut to length. Exterior-grille settings fill its
' airspace segments. The order matters: each later step overwrites only one segment list, and only
' when its own result is non-empty, so earlier results survive empty trims. Option Strict Off lets
' the code mix Single and Double values and turn an ISegment into a RadiusSegment without a cast.
Option Strict Off
Option Explicit On
Imports WeltaRia.DatabaseAccess
Imports WeltaRia.CoreBusinessLogic
Imports ZALDETIA.Industry.CascadeCode.Windows
Partial Public Class GP25
    Inherits clsGrillePattern

    ''' <summary>
    ''' Builds a straight bar at (xPoint, yPoint) along angle, trimmed between startTouch and
    ''' endTouch. When the touches are GrilleBar objects, the spacer and exterior steps re-trim
    ''' against them using their internal or airspace segments instead of their main segments.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, ByVal startTouch As Object, ByVal endTouch As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim oOuterBar, oInnerBar As GrilleBar
        Dim InsideThick As Single = -1.0

        If JoineryType.InternalGrilles.BarThickness > 0 Then
            InsideThick = JoineryType.InternalGrilles.BarThickness
            ' A checkrail bar is recognised by its thickness matching CheckrailThickness within
            ' 0.0001 rather than exactly. For example, with BarThickness 1.25 and
            ' CheckrailThickness 1.25 the difference is 0, so a positive CheckRailBarThickness
            ' wins. With BarThickness 1.0, the plain internal thickness stays.
            If JoineryType.HasCheckrail And System.Math.Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 And JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                InsideThick = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If

        If InsideThick > 0 Then
            oOuterBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, InsideThick)
        Else
            oOuterBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
        End If

        ' An empty segment list from the surround glass leaves the main glass segments in place
        ' instead of blanking the bar.
        If Not oSurroundGlass Is Nothing Then
            oInnerBar = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegments = oInnerBar.GrilleBarSegments
        End If

        'get the bar closest to the edge of the square glass if touches the grille
        If InsideThick > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            oInnerBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, InsideThick)
            Dim startbar, EndBar As New GrilleBar
            ' Any failure in the casts or CloneMe calls, including a touch that is Nothing or of
            ' another type, falls to the Catch. The Catch clears both substitutes, so a half-built
            ' pair is never used.
            Try
                startbar = CType(startTouch, GrilleBar).CloneMe
                ' The clone's main list is replaced by its internal list, so the spacer glass is
                ' handed the touching bar's internal geometry wherever it reads GrilleBarSegments.
                ' The swap is made on the CloneMe result, not on startTouch itself.
                startbar.GrilleBarSegments = startbar.GrilleBarSegmentsInternal
                EndBar = CType(endTouch, GrilleBar).CloneMe
                EndBar.GrilleBarSegments = EndBar.GrilleBarSegmentsInternal
            Catch
                startbar = Nothing : EndBar = Nothing
            End Try
            If Not IsNothing(startbar) And Not IsNothing(EndBar) Then
                oInnerBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startbar, EndBar, InsideThick)
            End If
            ' Only the internal list of the outer bar is overwritten here; its main and airspace
            ' lists are untouched.
            If oInnerBar.GrilleBarSegmentsInternal.Count > 0 Then oOuterBar.GrilleBarSegmentsInternal = oInnerBar.GrilleBarSegmentsInternal
        End If

        ' Exterior grilles are trimmed with their own bar thickness. The result always lands in
        ' the airspace list of the outer bar, never in its main list.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                oInnerBar = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
                Dim startbar, EndBar As New GrilleBar
                Try
                    startbar = CType(startTouch, GrilleBar).CloneMe
                    startbar.GrilleBarSegments = startbar.GrilleBarSegmentsAirSpace
                    EndBar = CType(endTouch, GrilleBar).CloneMe
                    EndBar.GrilleBarSegments = EndBar.GrilleBarSegmentsAirSpace
                Catch
                    startbar = Nothing : EndBar = Nothing
                End Try
                If Not IsNothing(startbar) And Not IsNothing(EndBar) Then
                    oInnerBar = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startbar, EndBar)
                End If
            Else
                ' This fallback path passes the original touches unchanged, with no substitution.
                oInnerBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            End If
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegmentsAirSpace = oInnerBar.GrilleBarSegments
        End If

        ' The returned bar is the main glass result, with whichever of its main, internal and
        ' airspace lists the later steps replaced.
        GetLineGrilleBar = oOuterBar

    End Function

    ''' <summary>
    ''' Arc bar without touch objects. Unlike the line version, the internal thickness is taken
    ''' straight from InternalGrilles.BarThickness, with no checkrail check and no -1 sentinel.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim oOuterBar, oInnerBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oOuterBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            oOuterBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
        End If

        If Not oSurroundGlass Is Nothing Then
            oInnerBar = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegments = oInnerBar.GrilleBarSegments
        End If

        'get the bar closest to the edge of the square glass if touches the grille
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            oInnerBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalGrilles.BarThickness)
            If oInnerBar.GrilleBarSegmentsInternal.Count > 0 Then oOuterBar.GrilleBarSegmentsInternal = oInnerBar.GrilleBarSegmentsInternal
        End If

        ' Same exterior rule as for lines: a dedicated glass when cut to length, otherwise the
        ' main glass, always with the exterior thickness and always into the airspace list.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                oInnerBar = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                oInnerBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegmentsAirSpace = oInnerBar.GrilleBarSegments
        End If
        GetRadiusGrilleBar = oOuterBar
    End Function

    ''' <summary>
    ''' Arc bar with a single touch: startTouch is a Boolean flag passed through to each glass, and
    ''' touchObject is the bar touched. Only one substitute clone is built in the spacer and
    ''' exterior steps.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, ByVal startTouch As Boolean, ByVal touchObject As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim oOuterBar, oInnerBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oOuterBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalGrilles.BarThickness)
        Else
            oOuterBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
        End If

        If Not oSurroundGlass Is Nothing Then
            oInnerBar = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegments = oInnerBar.GrilleBarSegments
        End If

        'get the bar closest to the edge of the square glass if touches the grille
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            ' Fallback spacer result, kept when touchObject cannot be cast to GrilleBar and
            ' cloned.
            oInnerBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalGrilles.BarThickness)
            Dim startbar As New GrilleBar
            Try
                startbar = CType(touchObject, GrilleBar).CloneMe
                startbar.GrilleBarSegments = startbar.GrilleBarSegmentsInternal
            Catch
                startbar = Nothing
            End Try
            If Not IsNothing(startbar) Then
                oInnerBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, startbar, JoineryType.InternalGrilles.BarThickness)
            End If
            If oInnerBar.GrilleBarSegmentsInternal.Count > 0 Then oOuterBar.GrilleBarSegmentsInternal = oInnerBar.GrilleBarSegmentsInternal
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                oInnerBar = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)
                Dim startbar As New GrilleBar
                Try
                    startbar = CType(touchObject, GrilleBar).CloneMe
                    ' For the exterior step, the clone presents its airspace segments as the main
                    ' list instead.
                    startbar.GrilleBarSegments = startbar.GrilleBarSegmentsAirSpace
                Catch
                    startbar = Nothing
                End Try
                If Not IsNothing(startbar) Then
                    oInnerBar = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, startbar)
                End If

            Else
                ' No substitution on this path; touchObject goes through as given.
                oInnerBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)
            End If
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegmentsAirSpace = oInnerBar.GrilleBarSegments
        End If
        GetRadiusGrilleBar = oOuterBar
    End Function

    ''' <summary>
    ''' Arc bar trimmed between two touch objects. It follows the same four steps as
    ''' GetLineGrilleBar, but the internal thickness has no checkrail check.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, ByVal startTouch As Object, ByVal endTouch As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim oOuterBar, oInnerBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oOuterBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalGrilles.BarThickness)
        Else
            oOuterBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
        End If


        If Not oSurroundGlass Is Nothing Then
            oInnerBar = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegments = oInnerBar.GrilleBarSegments
        End If

        'get the bar closest to the edge of the square glass if touches the grille
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            ' Kept only if either touch fails to become a GrilleBar clone in the Try block below.
            oInnerBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalGrilles.BarThickness)

            Dim startbar, Endbar As New GrilleBar
            Try
                startbar = CType(startTouch, GrilleBar).CloneMe
                startbar.GrilleBarSegments = startbar.GrilleBarSegmentsInternal
                Endbar = CType(endTouch, GrilleBar).CloneMe
                Endbar.GrilleBarSegments = Endbar.GrilleBarSegmentsInternal
            Catch
                startbar = Nothing : Endbar = Nothing
            End Try
            If Not IsNothing(startbar) And Not IsNothing(Endbar) Then
                ' Both clones are needed. A failure on the end touch after the start succeeded
                ' still clears both in the Catch.
                oInnerBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startbar, Endbar, JoineryType.InternalGrilles.BarThickness)
            End If
            If oInnerBar.GrilleBarSegmentsInternal.Count > 0 Then oOuterBar.GrilleBarSegmentsInternal = oInnerBar.GrilleBarSegmentsInternal
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                oInnerBar = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
                Dim startbar, Endbar As New GrilleBar
                Try
                    startbar = CType(startTouch, GrilleBar).CloneMe
                    startbar.GrilleBarSegments = startbar.GrilleBarSegmentsAirSpace
                    Endbar = CType(endTouch, GrilleBar).CloneMe
                    Endbar.GrilleBarSegments = Endbar.GrilleBarSegmentsAirSpace
                Catch
                    startbar = Nothing : Endbar = Nothing
                End Try
                If Not IsNothing(startbar) And Not IsNothing(Endbar) Then
                    oInnerBar = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startbar, Endbar)
                End If
            Else
                oInnerBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            End If
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegmentsAirSpace = oInnerBar.GrilleBarSegments
        End If
        GetRadiusGrilleBar = oOuterBar
    End Function

    ''' <summary>
    ''' Full circle bar built with the same four steps. A final pass then caps the end angle of
    ''' every radius segment in all four segment lists of the result.
    ''' </summary>
    Public Function GetFullCircleGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim oOuterBar, oInnerBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oOuterBar = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            oOuterBar = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
        End If

        If Not oSurroundGlass Is Nothing Then
            oInnerBar = oSurroundGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegments = oInnerBar.GrilleBarSegments
        End If

        'get the bar closest to the edge of the square glass if touches the grille
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            oInnerBar = oSpacerGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalGrilles.BarThickness)
            If oInnerBar.GrilleBarSegmentsInternal.Count > 0 Then oOuterBar.GrilleBarSegmentsInternal = oInnerBar.GrilleBarSegmentsInternal
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                oInnerBar = JoineryType.ExteriorGrilles.Glass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
            Else
                oInnerBar = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegmentsAirSpace = oInnerBar.GrilleBarSegments
        End If
        ' The result is assigned before the clamp below; the clamp edits segments reached through
        ' oOuterBar afterwards.
        GetFullCircleGrilleBar = oOuterBar

        'for bug 6641 to fix the circle grille bar is drawn as a small segment instead of the when pasted on vertical and horizonatl line in the 
        'sidelight
        If Not oOuterBar.GrilleBarSegments Is Nothing Then
            Dim iGrillparts As Integer
            Dim iSegment As ISegment
            Dim sRadiusSegment As RadiusSegment
            Dim aSegmentList As SegmentList
            ' Indexes 0 to 3 visit the main, airspace, BOM and internal lists. Each list is checked for
            ' Nothing on its own.
            For iGrillparts = 0 To 3
                aSegmentList = Nothing
                If iGrillparts = 0 Then
                    aSegmentList = oOuterBar.GrilleBarSegments
                ElseIf iGrillparts = 1 Then
                    aSegmentList = oOuterBar.GrilleBarSegmentsAirSpace
                ElseIf iGrillparts = 2 Then
                    aSegmentList = oOuterBar.GrilleBarSegmentsForBOM
                ElseIf iGrillparts = 3 Then
                    aSegmentList = oOuterBar.GrilleBarSegmentsInternal
                End If
                If Not aSegmentList Is Nothing Then
                    ' Only radius segments are changed; other segment types in the same list are
                    ' passed over.
                    For Each iSegment In aSegmentList
                        If iSegment.SegmentType = SegmentTypes.Radius Then
                            ' This implicit conversion from ISegment to RadiusSegment compiles
                            ' only because Option Strict is Off.
                            sRadiusSegment = iSegment
                            ' Any end angle at or above the threshold is set to 6.28144F. For
                            ' example, 6.2820 becomes 6.28144, while 3.0 is left as is, so the
                            ' clamp only lowers values.
                            If sRadiusSegment.EndAngle >= 6.281439977927592 Then
                                sRadiusSegment.EndAngle = 6.28144F
                            End If
                        End If
                    Next
                End If
            Next
        End If
        '******** Ends here 
    End Function

    ''' <summary>
    ''' Straight bar between two explicit end points, with no angle and no touch objects.
    ''' </summary>
    Public Function GetGenericLineGrilleBar(ByVal startX As Single, ByVal startY As Single, ByVal endX As Single, ByVal endY As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim oOuterBar, oInnerBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oOuterBar = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            oOuterBar = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
        End If

        ' The draw end points are set from the inputs before any other glass is consulted. Later
        ' steps replace segment lists only, so these coordinates always reflect the caller's
        ' points.
        oOuterBar.DrawStartX = startX
        oOuterBar.DrawStartY = startY
        oOuterBar.DrawEndX = endX
        oOuterBar.DrawEndY = endY

        ' A non-empty surround result replaces the main segments; an empty one keeps the main
        ' glass segments.
        If Not oSurroundGlass Is Nothing Then
            oInnerBar = oSurroundGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegments = oInnerBar.GrilleBarSegments
        End If

        'get the bar closest to the edge of the square glass if touches the grille
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            ' The spacer result's internal list is used here, as in the line and arc methods, not
            ' its main list.
            oInnerBar = oSpacerGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalGrilles.BarThickness)
            If oInnerBar.GrilleBarSegmentsInternal.Count > 0 Then oOuterBar.GrilleBarSegmentsInternal = oInnerBar.GrilleBarSegmentsInternal
        End If

        ' Exterior segments go to the airspace list, trimmed by the dedicated exterior glass only
        ' when cut to length.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                oInnerBar = JoineryType.ExteriorGrilles.Glass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
            Else
                oInnerBar = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegmentsAirSpace = oInnerBar.GrilleBarSegments
        End If
        GetGenericLineGrilleBar = oOuterBar
    End Function

    ''' <summary>
    ''' Scallop bar between two points with a given radius. The glass scallop call takes no separate
    ''' internal thickness, so the internal list is filled by a second call in which the internal
    ''' thickness stands in as the bar thickness.
    ''' </summary>
    Public Function GetScallopGrilleBar(ByVal startX As Single, ByVal startY As Single, ByVal endX As Single, ByVal endY As Single, ByVal radius As Single, ByVal barThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim oOuterBar, oInnerBar As GrilleBar

        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oOuterBar = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            ' The internal bar's main segments become the outer bar's internal segments, unlike
            ' other shapes that copy GrilleBarSegmentsInternal.
            Dim bar As GrilleBar = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalGrilles.BarThickness)
            oOuterBar.GrilleBarSegmentsInternal = bar.GrilleBarSegments
        Else
            ' Without an internal thickness, the internal list keeps whatever the main glass call
            ' returned.
            oOuterBar = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
        End If

        If Not oSurroundGlass Is Nothing Then
            oInnerBar = oSurroundGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegments = oInnerBar.GrilleBarSegments
        End If

        'get the bar closest to the edge of the square glass if touches the grille
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            oInnerBar = oSpacerGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalGrilles.BarThickness)
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegmentsInternal = oInnerBar.GrilleBarSegments
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                oInnerBar = JoineryType.ExteriorGrilles.Glass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
            Else
                ' Exterior bars use the exterior thickness as bar thickness, trimmed by the main
                ' glass when no dedicated exterior glass applies.
                oInnerBar = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If oInnerBar.GrilleBarSegments.Count > 0 Then oOuterBar.GrilleBarSegmentsAirSpace = oInnerBar.GrilleBarSegments
        End If
        GetScallopGrilleBar = oOuterBar
    End Function

    ''' <summary>
    ''' Gothic shapes come back as a list of bars, so every merge step pairs bars by index. Each
    ''' step runs only when both lists have the same count; otherwise that step's data is dropped.
    ''' The last loop derives StartRad and EndRad for each bar from its center and draw end points.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBarList
        Dim oOuterGBL, oInnerGBL As GrilleBarList
        Dim i As Integer
        Dim sAngle, eAngle As Double

        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oOuterGBL = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            ' As with scallops, the internal data is a second full call with the internal
            ' thickness, whose main segments are copied across by index.
            Dim iGrilleBarList As GrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType)
            ' A count mismatch, for example 3 outer bars against 2 internal bars, leaves every
            ' internal list as the main glass returned it.
            If oOuterGBL.Count = iGrilleBarList.Count Then
                For i = 0 To iGrilleBarList.Count - 1
                    oOuterGBL(i).GrilleBarSegmentsInternal = iGrilleBarList(i).GrilleBarSegments
                Next
            End If
        Else
            oOuterGBL = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
        End If

        If Not oSurroundGlass Is Nothing Then
            ' The surround glass is called with the plain bar thickness, the same as the main
            ' glass call.
            oInnerGBL = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            If oOuterGBL.Count = oInnerGBL.Count Then
                For i = 0 To oInnerGBL.Count - 1
                    If oInnerGBL(i).GrilleBarSegments.Count > 0 Then
                        oOuterGBL(i).GrilleBarSegments = oInnerGBL(i).GrilleBarSegments
                        ' The surround glass also supplies the draw end points. This must happen
                        ' before the angle loop, which reads these points.
                        oOuterGBL(i).DrawStartY = oInnerGBL(i).DrawStartY
                        oOuterGBL(i).DrawEndY = oInnerGBL(i).DrawEndY
                        oOuterGBL(i).DrawStartX = oInnerGBL(i).DrawStartX
                        oOuterGBL(i).DrawEndX = oInnerGBL(i).DrawEndX

                    End If
                Next
            End If
        End If

        'get the bar closest to the edge of the square glass if touches the grille
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            ' The spacer step uses the internal thickness as bar thickness, and copies the
            ' result's main segments into the internal lists.
            oInnerGBL = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType)
            If oOuterGBL.Count = oInnerGBL.Count Then
                For i = 0 To oInnerGBL.Count - 1
                    If oInnerGBL(i).GrilleBarSegments.Count > 0 Then oOuterGBL(i).GrilleBarSegmentsInternal = oInnerGBL(i).GrilleBarSegments
                Next
            End If

        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                oInnerGBL = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
            Else
                oInnerGBL = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
            End If
            ' Airspace segments are copied only when the exterior list lines up one-to-one with
            ' the outer list.
            If oOuterGBL.Count = oInnerGBL.Count Then
                For i = 0 To oInnerGBL.Count - 1
                    If oInnerGBL(i).GrilleBarSegments.Count > 0 Then oOuterGBL(i).GrilleBarSegmentsAirSpace = oInnerGBL(i).GrilleBarSegments
                Next
            End If
        End If
        Dim oGrilleBar As GrilleBar
        ' Runs for every bar regardless of which steps above applied, so the angles follow the
        ' final draw points.
        For Each oGrilleBar In oOuterGBL
            ' GetAngle is given the bar's center and a draw end point. sAngle is taken from the
            ' start point and eAngle from the end point.
            sAngle = GetAngle(oGrilleBar.CenterX, oGrilleBar.CenterY, oGrilleBar.DrawStartX, oGrilleBar.DrawStartY)
            eAngle = GetAngle(oGrilleBar.CenterX, oGrilleBar.CenterY, oGrilleBar.DrawEndX, oGrilleBar.DrawEndY)
            oGrilleBar.StartRad = CSng(sAngle)
            ' EndRad holds the difference, not the end angle. For example, sAngle 0.5 and eAngle
            ' 2.0 give StartRad 0.5 and EndRad 1.5. No wrap is applied, so an eAngle below sAngle
            ' gives a negative value.
            oGrilleBar.EndRad = CSng(eAngle - sAngle)
        Next
        GetGothicGrilleBar = oOuterGBL
    End Function
End Class
