' Builds grille bars for a glass panel by asking Glass objects for bar geometry and merging their
' segment lists into one GrilleBar or GrilleBarList. Every function works in the same order. The
' main bar comes from oGlass. Its visible segments are replaced by those from oSurroundGlass when
' that glass is given. Internal segments come from oSpacerGlass when internal grilles are drawn to
' cut length, and air-space segments come from the exterior grille glass or oGlass. A later layer
' replaces a list only when it produced segments, so an empty result keeps the earlier list, and
' JoineryType is passed ByRef but only read here.
Imports System.Math
Imports WeltaRia.WindowInterface

Partial Public Class GP5
    Inherits clsGrillePattern

#Region "Functions"

    ''' <summary>
    ''' Radius grille bar with no touching bars. A positive InternalGrilles.BarThickness selects the
    ''' Glass overload that also takes the internal thickness, while zero or a negative value uses
    ''' the plain overload. The oGlass result is the object returned, with some of its lists swapped
    ''' for other layers, so oGlass must be set because every path calls it.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim GrilleBar As GrilleBar

        If JoineryType.InternalGrilles.BarThickness > 0 Then
            GrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            GrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
        End If

        ' The surround glass uses the same BarThickness as the main call. Its segments win only
        ' when it returns at least one, so a count of 0 leaves the segments from oGlass in place.
        If Not oSurroundGlass Is Nothing Then
            Dim tmpGrilleBar As GrilleBar = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
            If tmpGrilleBar.GrilleBarSegments.Count > 0 Then GrilleBar.GrilleBarSegments = tmpGrilleBar.GrilleBarSegments
        End If

        'added to give sit to Airspace GrilleBar when supporting a glass inside.- 12/17/2010 bug id 2236
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            ' Reached only when the internal thickness is positive and DrawToCutLength is set.
            ' With no spacer glass, GrilleBarSegmentsInternal stays as oGlass produced it.
            If Not oSpacerGlass Is Nothing Then
                Dim tmpGrilleBarInternal As GrilleBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalGrilles.BarThickness)
                ' Only the internal list is taken from the spacer result; its main and air-space
                ' lists are discarded.
                If tmpGrilleBarInternal.GrilleBarSegmentsInternal.Count > 0 Then GrilleBar.GrilleBarSegmentsInternal = tmpGrilleBarInternal.GrilleBarSegmentsInternal
            End If
        End If

        ' Air-space segments use ExteriorGrilles.BarThickness, not BarThickness. The exterior
        ' grille glass is used only when DrawToCutLength is set and that glass exists; otherwise
        ' oGlass is asked again at the exterior thickness.
        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then
            Dim tmpGrilleBarAirSpace As GrilleBar
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                tmpGrilleBarAirSpace = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                tmpGrilleBarAirSpace = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
            End If
            ' The air-space result's main GrilleBarSegments list becomes the target's
            ' GrilleBarSegmentsAirSpace.
            If tmpGrilleBarAirSpace.GrilleBarSegments.Count > 0 Then GrilleBar.GrilleBarSegmentsAirSpace = tmpGrilleBarAirSpace.GrilleBarSegments
        End If

        Return GrilleBar
    End Function

    ''' <summary>
    ''' Same layering as the overload above, but startTouch and touchObject are forwarded to every
    ''' Glass call. In the internal and exterior cut-length steps, the touching bar is cloned and
    ''' its main list swapped for the matching layer. The arc is then recomputed against that layer
    ''' of the touching bar instead of its main segments.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, ByVal startTouch As Boolean, ByVal touchObject As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim GrilleBar As GrilleBar

        If JoineryType.InternalGrilles.BarThickness > 0 Then
            GrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalGrilles.BarThickness)
        Else
            GrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim tmpGrilleBar As GrilleBar = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
            If tmpGrilleBar.GrilleBarSegments.Count > 0 Then GrilleBar.GrilleBarSegments = tmpGrilleBar.GrilleBarSegments
        End If

        'added to give sit to Airspace GrilleBar when supporting a glass inside.- 12/17/2010 bug id 2236
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                Dim tmpGrilleBarInternal As GrilleBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalGrilles.BarThickness)
                ' The New GrilleBar is only a placeholder; the Try below replaces it with the
                ' clone or with Nothing.
                Dim GrilleBarNonSpacer As New GrilleBar
                'Need to refresh GrilleBarSegmentsInternal not to be accumulated...
                Try
                    ' If touchObject is Nothing, CType yields Nothing and calling CloneMe throws,
                    ' and an object that is not a GrilleBar throws on the cast. In both cases the
                    ' Catch clears the clone and the spacer result computed with the original
                    ' touchObject is kept.
                    GrilleBarNonSpacer = CType(touchObject, GrilleBar).CloneMe
                    ' The touching bar's internal segments are placed in the GrilleBarSegments
                    ' slot, so the spacer glass call below receives that layer as the bar's
                    ' outline.
                    GrilleBarNonSpacer.GrilleBarSegments = GrilleBarNonSpacer.GrilleBarSegmentsInternal
                Catch
                    GrilleBarNonSpacer = Nothing
                End Try

                ' When cloning succeeded, this result replaces the one computed with the original
                ' touchObject.
                If Not IsNothing(GrilleBarNonSpacer) Then tmpGrilleBarInternal = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, GrilleBarNonSpacer, JoineryType.InternalGrilles.BarThickness)
                If tmpGrilleBarInternal.GrilleBarSegmentsInternal.Count > 0 Then GrilleBar.GrilleBarSegmentsInternal = tmpGrilleBarInternal.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then
            Dim tmpGrilleBarAirSpace As GrilleBar
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                ' The air-space call is made first with the original touchObject and is redone
                ' with the clone below only when cloning succeeds.
                tmpGrilleBarAirSpace = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)
                Dim GrilleBarNonSpacer As New GrilleBar
                'Need to refresh GrilleBarSegmentsInternal not to be accumulated...
                Try
                    GrilleBarNonSpacer = CType(touchObject, GrilleBar).CloneMe
                    ' Same swap as the internal step, but the clone carries the touching bar's
                    ' air-space segments in its main list.
                    GrilleBarNonSpacer.GrilleBarSegments = GrilleBarNonSpacer.GrilleBarSegmentsAirSpace
                Catch
                    GrilleBarNonSpacer = Nothing
                End Try

                If Not IsNothing(GrilleBarNonSpacer) Then tmpGrilleBarAirSpace = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, GrilleBarNonSpacer)
            Else
                ' Without cut length, oGlass is called with the raw touchObject and no clone is
                ' made.
                tmpGrilleBarAirSpace = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)
            End If
            If tmpGrilleBarAirSpace.GrilleBarSegments.Count > 0 Then GrilleBar.GrilleBarSegmentsAirSpace = tmpGrilleBarAirSpace.GrilleBarSegments
        End If

        Return GrilleBar
    End Function

    ''' <summary>
    ''' Two-touch overload in which startTouch and endTouch are both Objects, unlike the Boolean
    ''' startTouch of the overload above. Overload resolution therefore depends on the argument
    ''' types the caller passes. Both touches are forwarded to every Glass call, and the cut-length
    ''' steps recompute against clones of both touching bars.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, ByVal startTouch As Object, ByVal endTouch As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim GrilleBar As GrilleBar

        If JoineryType.InternalGrilles.BarThickness > 0 Then
            GrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalGrilles.BarThickness)
        Else
            GrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim tmpGrilleBar As GrilleBar = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
            If tmpGrilleBar.GrilleBarSegments.Count > 0 Then GrilleBar.GrilleBarSegments = tmpGrilleBar.GrilleBarSegments
        End If

        'added to give sit to Airspace GrilleBar when supporting a glass inside.- 12/17/2010 bug id 2236
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                Dim tmpGrilleBarInternal As GrilleBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalGrilles.BarThickness)
                ' Both placeholders are overwritten in the Try below.
                Dim GrilleBarNonSpacer_1 As New GrilleBar
                Dim GrilleBarNonSpacer_2 As New GrilleBar
                'Need to refresh GrilleBarSegmentsInternal not to be accumulated...
                Try
                    ' Both touches must clone for the recomputation to happen. If either cast or
                    ' CloneMe throws, the Catch clears both clones. For example, a GrilleBar
                    ' startTouch with a Nothing endTouch falls back to the result computed with
                    ' the original objects.
                    GrilleBarNonSpacer_1 = CType(startTouch, GrilleBar).CloneMe
                    GrilleBarNonSpacer_1.GrilleBarSegments = GrilleBarNonSpacer_1.GrilleBarSegmentsInternal
                    GrilleBarNonSpacer_2 = CType(endTouch, GrilleBar).CloneMe
                    GrilleBarNonSpacer_2.GrilleBarSegments = GrilleBarNonSpacer_2.GrilleBarSegmentsInternal
                Catch
                    GrilleBarNonSpacer_1 = Nothing
                    GrilleBarNonSpacer_2 = Nothing
                End Try

                ' The spacer glass is called again only when both clones exist, each carrying its
                ' internal segments in GrilleBarSegments.
                If Not IsNothing(GrilleBarNonSpacer_1) And Not IsNothing(GrilleBarNonSpacer_2) Then tmpGrilleBarInternal = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, GrilleBarNonSpacer_1, GrilleBarNonSpacer_2, JoineryType.InternalGrilles.BarThickness)
                If tmpGrilleBarInternal.GrilleBarSegmentsInternal.Count > 0 Then GrilleBar.GrilleBarSegmentsInternal = tmpGrilleBarInternal.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then
            Dim tmpGrilleBarAirSpace As GrilleBar
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                ' The first exterior result uses the raw touch objects and is kept if cloning
                ' fails below.
                tmpGrilleBarAirSpace = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
                Dim GrilleBarNonSpacer_1 As New GrilleBar
                Dim GrilleBarNonSpacer_2 As New GrilleBar
                'Need to refresh GrilleBarSegmentsInternal not to be accumulated...
                Try
                    ' Same all-or-nothing rule as the internal step, but each clone carries its
                    ' air-space segments instead.
                    GrilleBarNonSpacer_1 = CType(startTouch, GrilleBar).CloneMe
                    GrilleBarNonSpacer_1.GrilleBarSegments = GrilleBarNonSpacer_1.GrilleBarSegmentsAirSpace
                    GrilleBarNonSpacer_2 = CType(endTouch, GrilleBar).CloneMe
                    GrilleBarNonSpacer_2.GrilleBarSegments = GrilleBarNonSpacer_2.GrilleBarSegmentsAirSpace
                Catch
                    GrilleBarNonSpacer_1 = Nothing
                    GrilleBarNonSpacer_2 = Nothing
                End Try

                If Not IsNothing(GrilleBarNonSpacer_1) And Not IsNothing(GrilleBarNonSpacer_2) Then tmpGrilleBarAirSpace = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, GrilleBarNonSpacer_1, GrilleBarNonSpacer_2)
            Else
                ' Without cut length or an exterior glass, oGlass is called with the raw touch
                ' objects.
                tmpGrilleBarAirSpace = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            End If
            ' An empty air-space result leaves whatever GrilleBarSegmentsAirSpace oGlass produced.
            If tmpGrilleBarAirSpace.GrilleBarSegments.Count > 0 Then
                GrilleBar.GrilleBarSegmentsAirSpace = tmpGrilleBarAirSpace.GrilleBarSegments
            End If
        End If

        Return GrilleBar
    End Function

    ''' <summary>
    ''' Full-circle grille bar built with the same layering as the radius functions, but with no
    ''' start angle and no touches. After merging, it clamps the end angle of radius segments in
    ''' three of the lists.
    ''' </summary>
    Public Function GetFullCircleGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim GrilleBar As GrilleBar

        If JoineryType.InternalGrilles.BarThickness > 0 Then
            GrilleBar = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            GrilleBar = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim tmpGrilleBar As GrilleBar = oSurroundGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
            If tmpGrilleBar.GrilleBarSegments.Count > 0 Then GrilleBar.GrilleBarSegments = tmpGrilleBar.GrilleBarSegments
        End If

        'added to give sit to Airspace GrilleBar when supporting a glass inside.- 12/17/2010 bug id 2236
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                Dim tmpGrilleBarInternal As GrilleBar = oSpacerGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalGrilles.BarThickness)
                If tmpGrilleBarInternal.GrilleBarSegmentsInternal.Count > 0 Then GrilleBar.GrilleBarSegmentsInternal = tmpGrilleBarInternal.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then
            Dim tmpGrilleBarAirSpace As GrilleBar
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                tmpGrilleBarAirSpace = JoineryType.ExteriorGrilles.Glass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
            Else
                tmpGrilleBarAirSpace = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If tmpGrilleBarAirSpace.GrilleBarSegments.Count > 0 Then GrilleBar.GrilleBarSegmentsAirSpace = tmpGrilleBarAirSpace.GrilleBarSegments
        End If

        'bug4831.Ensures No AutoSplit happens on Internal/AirSpace SegmentList Start/EndAngle for Radius segment.
        If Not GrilleBar.GrilleBarSegments Is Nothing Then
            ' Runs only when the main list exists. For each Radius segment in the main, air-space
            ' and BOM lists, an EndAngle at or above 6.28144 is set to 6.28144. For example, 6.3
            ' becomes 6.28144 while 6.0 is left alone.
            Dim i As Integer
            Dim tmpSegment As ISegment
            For i = 0 To 2 'last segmentlist(3:internal is left out)has no use of adjusting the EndAngle.
                Dim SegmentList As SegmentList = Nothing
                ' The loop index picks a list, and a list that is Nothing is skipped.
                Select Case i
                    Case 0
                        SegmentList = GrilleBar.GrilleBarSegments
                    Case 1
                        SegmentList = GrilleBar.GrilleBarSegmentsAirSpace
                    Case 2
                        SegmentList = GrilleBar.GrilleBarSegmentsForBOM
                    Case 3
                        SegmentList = GrilleBar.GrilleBarSegmentsInternal
                End Select

                If Not SegmentList Is Nothing Then
                    For Each tmpSegment In SegmentList
                        If tmpSegment.SegmentType = SegmentTypes.Radius Then
                            ' The cast relies on SegmentType reporting Radius only for
                            ' RadiusSegment objects.
                            Dim tmp As RadiusSegment = CType(tmpSegment, RadiusSegment)
                            If tmp.EndAngle >= 6.28144F Then tmp.EndAngle = 6.28144F
                        End If
                    Next
                End If
            Next
        End If

        Return GrilleBar
    End Function

    ''' <summary>
    ''' Straight grille bar between two points, layered the same way as the radius functions.
    ''' </summary>
    Public Function GetGenericLineGrilleBar(ByVal startX As Single, ByVal startY As Single, ByVal endX As Single, ByVal endY As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim GrilleBar As GrilleBar

        If JoineryType.InternalGrilles.BarThickness > 0 Then
            GrilleBar = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            GrilleBar = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
        End If

        'Now that you know exactly where our grillebar should be positioned set it with the values passed into this function
        GrilleBar.DrawStartX = startX
        GrilleBar.DrawStartY = startY
        GrilleBar.DrawEndX = endX
        GrilleBar.DrawEndY = endY

        ' Here the surround glass replaces only segments, unlike the gothic functions. The draw
        ' points set above from the arguments are what the caller receives, whatever oGlass
        ' computed for them.
        If Not oSurroundGlass Is Nothing Then
            Dim tmpGrilleBar As GrilleBar = oSurroundGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
            If tmpGrilleBar.GrilleBarSegments.Count > 0 Then GrilleBar.GrilleBarSegments = tmpGrilleBar.GrilleBarSegments
        End If

        'added to give sit to Airspace GrilleBar when supporting a glass inside.- 12/17/2010 bug id 2236
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                Dim tmpGrilleBarInternal As GrilleBar = oSpacerGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalGrilles.BarThickness)
                ' The spacer result supplies only its internal list, and only when it is not
                ' empty.
                If tmpGrilleBarInternal.GrilleBarSegmentsInternal.Count > 0 Then GrilleBar.GrilleBarSegmentsInternal = tmpGrilleBarInternal.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then
            Dim tmpGrilleBarAirSpace As GrilleBar
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                ' Air-space geometry uses the exterior thickness on the same start and end points.
                tmpGrilleBarAirSpace = JoineryType.ExteriorGrilles.Glass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
            Else
                tmpGrilleBarAirSpace = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If tmpGrilleBarAirSpace.GrilleBarSegments.Count > 0 Then GrilleBar.GrilleBarSegmentsAirSpace = tmpGrilleBarAirSpace.GrilleBarSegments
        End If

        Return GrilleBar
    End Function

    ''' <summary>
    ''' Scallop grille bar. The scallop Glass call takes a single thickness, so the internal layer
    ''' is built by calling it a second time at the internal thickness.
    ''' </summary>
    Public Function GetScallopGrilleBar(ByVal startX As Single, ByVal startY As Single, ByVal endX As Single, ByVal endY As Single, ByVal radius As Single, ByVal barThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim GrilleBarForGlass As GrilleBar
        Dim GrilleBarForSurroundGlass As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            GrilleBarForGlass = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            ' This second call on oGlass uses InternalGrilles.BarThickness. Its main list becomes
            ' the internal list of the bar that is returned, and that list is copied even when it
            ' is empty.
            Dim GrilleBarForSpacer As GrilleBar = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalGrilles.BarThickness)
            GrilleBarForGlass.GrilleBarSegmentsInternal = GrilleBarForSpacer.GrilleBarSegments
        Else
            GrilleBarForGlass = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
        End If


        If Not oSurroundGlass Is Nothing Then
            ' GrilleBarForSurroundGlass is reused for the surround, spacer and air-space results,
            ' and each use overwrites the previous value.
            GrilleBarForSurroundGlass = oSurroundGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            If GrilleBarForSurroundGlass.GrilleBarSegments.Count > 0 Then GrilleBarForGlass.GrilleBarSegments = GrilleBarForSurroundGlass.GrilleBarSegments
        End If

        'added to give sit to Airspace GrilleBar when supporting a glass inside.- 12/17/2010 bug id 2236
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                GrilleBarForSurroundGlass = oSpacerGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalGrilles.BarThickness)
                ' A non-empty spacer result replaces the internal list computed from oGlass above.
                If GrilleBarForSurroundGlass.GrilleBarSegments.Count > 0 Then GrilleBarForGlass.GrilleBarSegmentsInternal = GrilleBarForSurroundGlass.GrilleBarSegments
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then

            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                GrilleBarForSurroundGlass = JoineryType.ExteriorGrilles.Glass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
            Else
                GrilleBarForSurroundGlass = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
            End If

            ' The exterior result's main list becomes the air-space list only when it has
            ' segments.
            If GrilleBarForSurroundGlass.GrilleBarSegments.Count > 0 Then GrilleBarForGlass.GrilleBarSegmentsAirSpace = GrilleBarForSurroundGlass.GrilleBarSegments
        End If
        Return GrilleBarForGlass
    End Function

    ''' <summary>
    ''' Gothic grille bars come back as a list, and each layer is merged into the main list bar by
    ''' bar by index. A layer is merged only when its list has the same count as the main list.
    ''' After merging, each bar gets a start angle and a sweep computed from its center and draw
    ''' points.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBarList
        Dim nIndex As Integer
        Dim tmpGrilleBarList As GrilleBarList
        Dim tmpGrilleBarListSurroundGlass As GrilleBarList
        Dim tmpGrilleBarListSpacer As GrilleBarList
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            tmpGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            tmpGrilleBarListSpacer = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType)
            ' If the counts differ, the whole layer is skipped. For example, 3 main bars and 2
            ' spacer bars means no internal segments are copied in this step.
            If tmpGrilleBarList.Count = tmpGrilleBarListSpacer.Count Then
                For nIndex = 0 To tmpGrilleBarListSpacer.Count - 1
                    ' This overload copies even an empty spacer list, while the sprLineBar
                    ' overload below copies only non-empty ones.
                    tmpGrilleBarList(nIndex).GrilleBarSegmentsInternal = tmpGrilleBarListSpacer(nIndex).GrilleBarSegments
                Next
            End If
        Else
            tmpGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
        End If

        If Not oSurroundGlass Is Nothing Then
            tmpGrilleBarListSurroundGlass = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            If tmpGrilleBarList.Count = tmpGrilleBarListSurroundGlass.Count Then
                For nIndex = 0 To tmpGrilleBarListSurroundGlass.Count - 1
                    If tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments.Count > 0 Then
                        ' Besides segments, the surround glass also supplies the draw start and
                        ' end points that the angle loop below reads.
                        tmpGrilleBarList(nIndex).GrilleBarSegments = tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments
                        tmpGrilleBarList(nIndex).DrawStartY = tmpGrilleBarListSurroundGlass(nIndex).DrawStartY
                        tmpGrilleBarList(nIndex).DrawEndY = tmpGrilleBarListSurroundGlass(nIndex).DrawEndY
                        tmpGrilleBarList(nIndex).DrawStartX = tmpGrilleBarListSurroundGlass(nIndex).DrawStartX
                        tmpGrilleBarList(nIndex).DrawEndX = tmpGrilleBarListSurroundGlass(nIndex).DrawEndX
                    End If
                Next
            End If
        End If

        'added to give sit to Airspace GrilleBar when supporting a glass inside.- 12/17/2010 bug id 2236
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                tmpGrilleBarListSurroundGlass = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType)
                ' Same count rule as above. A spacer bar with no segments leaves the earlier
                ' internal list for that index.
                If tmpGrilleBarList.Count = tmpGrilleBarListSurroundGlass.Count Then
                    For nIndex = 0 To tmpGrilleBarListSurroundGlass.Count - 1
                        If tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments.Count > 0 Then tmpGrilleBarList(nIndex).GrilleBarSegmentsInternal = tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments
                    Next
                End If
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then

            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                tmpGrilleBarListSurroundGlass = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
            Else
                tmpGrilleBarListSurroundGlass = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
            End If

            ' Air-space lists are paired by index only when the counts match.
            If tmpGrilleBarList.Count = tmpGrilleBarListSurroundGlass.Count Then
                For nIndex = 0 To tmpGrilleBarListSurroundGlass.Count - 1
                    If tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments.Count > 0 Then tmpGrilleBarList(nIndex).GrilleBarSegmentsAirSpace = tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments
                Next
            End If
        End If

        Dim startAngle As Double, endAngle As Double
        ' Runs after all merging because the surround step may have moved the draw points.
        ' StartRad is the absolute start angle, and EndRad is the sweep, end minus start. GetAngle
        ' results of 0.5 and 2.0 give StartRad 0.5 and EndRad 1.5. Results of 5.5 and 0.3 give
        ' EndRad -5.2, since no wrap is applied here.
        For Each tmpGrilleBar As GrilleBar In tmpGrilleBarList
            startAngle = GetAngle(tmpGrilleBar.CenterX, tmpGrilleBar.CenterY, tmpGrilleBar.DrawStartX, tmpGrilleBar.DrawStartY)
            endAngle = GetAngle(tmpGrilleBar.CenterX, tmpGrilleBar.CenterY, tmpGrilleBar.DrawEndX, tmpGrilleBar.DrawEndY)
            tmpGrilleBar.StartRad = CSng(startAngle)
            tmpGrilleBar.EndRad = CSng(endAngle - startAngle)
        Next

        Return tmpGrilleBarList
    End Function

    ''' <summary>
    ''' Same as the gothic overload above, with sprLineBar forwarded to every Glass call. Internal
    ''' segments from the oGlass spacer call are copied only when non-empty.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal sprLineBar As LineSegment, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBarList
        Dim nIndex As Integer
        Dim tmpGrilleBarList As GrilleBarList
        Dim tmpGrilleBarListSurroundGlass As GrilleBarList
        Dim tmpGrilleBarListSpacer As GrilleBarList
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            tmpGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            tmpGrilleBarListSpacer = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType, sprLineBar)
            If tmpGrilleBarList.Count = tmpGrilleBarListSpacer.Count Then
                For nIndex = 0 To tmpGrilleBarListSpacer.Count - 1
                    ' Unlike the overload above, an empty spacer bar keeps whatever internal list
                    ' oGlass gave that index.
                    If tmpGrilleBarListSpacer(nIndex).GrilleBarSegments.Count > 0 Then tmpGrilleBarList(nIndex).GrilleBarSegmentsInternal = tmpGrilleBarListSpacer(nIndex).GrilleBarSegments
                Next
            End If

        Else
            tmpGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
        End If

        If Not oSurroundGlass Is Nothing Then
            tmpGrilleBarListSurroundGlass = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            If tmpGrilleBarList.Count = tmpGrilleBarListSurroundGlass.Count Then
                For nIndex = 0 To tmpGrilleBarListSurroundGlass.Count - 1
                    If tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments.Count > 0 Then
                        ' The surround bar's segments and draw points replace those at the same
                        ' index when it has segments.
                        tmpGrilleBarList(nIndex).GrilleBarSegments = tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments
                        tmpGrilleBarList(nIndex).DrawStartY = tmpGrilleBarListSurroundGlass(nIndex).DrawStartY
                        tmpGrilleBarList(nIndex).DrawEndY = tmpGrilleBarListSurroundGlass(nIndex).DrawEndY
                        tmpGrilleBarList(nIndex).DrawStartX = tmpGrilleBarListSurroundGlass(nIndex).DrawStartX
                        tmpGrilleBarList(nIndex).DrawEndX = tmpGrilleBarListSurroundGlass(nIndex).DrawEndX
                    End If
                Next
            End If
        End If

        'added to give sit to Airspace GrilleBar when supporting a glass inside.- 12/17/2010 bug id 2236
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                tmpGrilleBarListSurroundGlass = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType, sprLineBar)
                ' The spacer glass result overrides the internal lists set from oGlass at the
                ' internal thickness.
                If tmpGrilleBarList.Count = tmpGrilleBarListSurroundGlass.Count Then
                    For nIndex = 0 To tmpGrilleBarListSurroundGlass.Count - 1
                        If tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments.Count > 0 Then tmpGrilleBarList(nIndex).GrilleBarSegmentsInternal = tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments
                    Next
                End If
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                tmpGrilleBarListSurroundGlass = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            Else
                tmpGrilleBarListSurroundGlass = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            End If

            ' An exterior list whose count differs from the main list adds no air-space segments
            ' at all.
            If tmpGrilleBarList.Count = tmpGrilleBarListSurroundGlass.Count Then
                For nIndex = 0 To tmpGrilleBarListSurroundGlass.Count - 1
                    If tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments.Count > 0 Then tmpGrilleBarList(nIndex).GrilleBarSegmentsAirSpace = tmpGrilleBarListSurroundGlass(nIndex).GrilleBarSegments
                Next
            End If
        End If

        Dim startAngle As Double, endAngle As Double
        ' The sweep is computed as in the overload above: StartRad is absolute and EndRad is end
        ' minus start with no wrap.
        For Each tmpGrilleBar As GrilleBar In tmpGrilleBarList
            startAngle = GetAngle(tmpGrilleBar.CenterX, tmpGrilleBar.CenterY, tmpGrilleBar.DrawStartX, tmpGrilleBar.DrawStartY)
            endAngle = GetAngle(tmpGrilleBar.CenterX, tmpGrilleBar.CenterY, tmpGrilleBar.DrawEndX, tmpGrilleBar.DrawEndY)
            tmpGrilleBar.StartRad = CSng(startAngle)
            tmpGrilleBar.EndRad = CSng(endAngle - startAngle)
        Next

        Return tmpGrilleBarList
    End Function

#End Region

End Class
