' Builds grille bars for circle, straight-line, scallop and gothic shapes. Each method asks a
' Glass object for the base geometry, then layers in segment lists computed from other glass
' objects. Every method follows the same order. First the main glass builds the bar, including
' internal segments when the joinery's internal grille thickness is positive. Next a surround
' glass may replace the main segments, and a spacer glass may replace the internal segments when
' internal grilles draw to cut length. Last, the exterior grille settings fill the air-space
' segments. The joinery info steers each branch but is only read. The circle method finishes by
' clamping large end angles on radius segments, and the gothic methods, which return a list of
' bars, finish by deriving each bar's start angle and sweep from its draw points.
Imports System
Imports System.Math
Imports System.XML.XPath
Imports System.Windows.Forms
Imports WeltaRia.Objects
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary
Imports WeltaRia.RenderControl
Imports WeltaRia.Common
Imports WeltaRia.ClassLibrary.Errors


Partial Public Class GP2
    Inherits clsGrillePattern

    'HQ 45071 -- Specific Grille Pattern shapes for Circle Grille Bar
    Public Function GetFullCircleGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single _
    , ByVal BarThickness As Single _
    , ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass _
    , ByRef JoineryType As JoineryInfo) As GrilleBar
        ' The main glass supplies the base bar. A positive internal grille thickness selects the
        ' overload that also takes that thickness. When it is zero or negative, the overload
        ' without it is used.
        Dim mGrilleBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            mGrilleBar = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            mGrilleBar = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
        End If
        ' When a surround glass is given, its circle bar is built at BarThickness only. Its
        ' segments replace the main bar's GrilleBarSegments only if it produced at least one, so
        ' an empty result leaves the main glass's segments in place.
        Dim mGrilleBarSurround As GrilleBar
        If Not oSurroundGlass Is Nothing Then
            mGrilleBarSurround = oSurroundGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
            If mGrilleBarSurround.GrilleBarSegments.Count > 0 Then
                mGrilleBar.GrilleBarSegments = mGrilleBarSurround.GrilleBarSegments
            End If
        End If
        ' Spacer internal segments replace the main internal list only when the internal thickness
        ' is positive and DrawToCutLength is set. They are read from GrilleBarSegmentsInternal of
        ' a bar built with both thicknesses, the same overload used for the base bar.
        Dim mGrilleBarSpacer As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength Then
            If Not oSpacerGlass Is Nothing Then
                mGrilleBarSpacer = oSpacerGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalGrilles.BarThickness)
                If mGrilleBarSpacer.GrilleBarSegmentsInternal.Count > 0 Then
                    mGrilleBar.GrilleBarSegmentsInternal = mGrilleBarSpacer.GrilleBarSegmentsInternal
                End If
            End If
        End If

        ' Exterior grilles fill the air-space list. When they draw to cut length and carry their
        ' own glass, that glass builds the bar; otherwise the main glass builds it. In both cases
        ' the bar is built at the exterior bar thickness. mGrilleBarSurround is reused as a
        ' scratch variable here, so its earlier value is dropped.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then mGrilleBarSurround = JoineryType.ExteriorGrilles.Glass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness) _
                Else mGrilleBarSurround = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
            If mGrilleBarSurround.GrilleBarSegments.Count > 0 Then
                mGrilleBar.GrilleBarSegmentsAirSpace = mGrilleBarSurround.GrilleBarSegments
            End If
        End If


        'HQ 40066 : Adjusting endangle value.
        Dim i As Integer, s As ISegment, rs As RadiusSegment, sl As SegmentList
        ' Adjusts end angles on radius segments in all four segment lists. The guard tests
        ' GrilleBarSegments alone, so when that list is Nothing the other three lists are left as
        ' they are, even if they hold segments.
        If Not mGrilleBar.GrilleBarSegments Is Nothing Then
            ' Indexes 0 to 3 select the main, air-space, BOM and internal lists in that order. A
            ' list that is Nothing is skipped.
            For i = 0 To 3
                sl = Nothing
                If i = 0 Then sl = mGrilleBar.GrilleBarSegments _
                Else If i = 1 Then sl = mGrilleBar.GrilleBarSegmentsAirSpace _
                Else If i = 2 Then sl = mGrilleBar.GrilleBarSegmentsForBOM _
                Else If i = 3 Then sl = mGrilleBar.GrilleBarSegmentsInternal
                If Not sl Is Nothing Then
                    For Each s In sl
                        If s.SegmentType = SegmentTypes.Radius Then
                            rs = s
                            ' Any end angle at or above 6.281439977927592 is set to 6.28144. For
                            ' example, an end angle of 6.283 becomes 6.28144, while 6.2 stays
                            ' unchanged. Segments that are not of the Radius type are never
                            ' touched.
                            If rs.EndAngle >= 6.281439977927592 Then
                                rs.EndAngle = 6.28144
                            End If
                        End If
                    Next
                End If
            Next
        End If
        '-----------------------End HQ 40066 ----------------------------------------


        Return (mGrilleBar)
    End Function
    ''' <summary>
    ''' Builds a straight bar between the two given points using the same layering as the circle
    ''' method, but with no angle adjustment afterwards.
    ''' </summary>
    Public Function GetGenericLineGrilleBar(ByVal startX As Single, ByVal startY As Single, ByVal endX As Single, ByVal endY As Single _
    , ByVal BarThickness As Single _
    , ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass _
    , ByRef JoineryType As JoineryInfo) As GrilleBar


        Dim mGrilleBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            mGrilleBar = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            mGrilleBar = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
        End If
        ' The draw endpoints are set to the requested coordinates right after the base build, so
        ' they hold the caller's points whatever the glass returned. The later steps change only
        ' segment lists, never these coordinates.
        mGrilleBar.DrawStartX = startX
        mGrilleBar.DrawStartY = startY
        mGrilleBar.DrawEndX = endX
        mGrilleBar.DrawEndY = endY
        Dim mGrilleBarSurround As GrilleBar
        ' Same rule as the circle case: a surround result replaces the main segments only when it
        ' holds at least one segment.
        If Not oSurroundGlass Is Nothing Then
            mGrilleBarSurround = oSurroundGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
            If mGrilleBarSurround.GrilleBarSegments.Count > 0 Then
                mGrilleBar.GrilleBarSegments = mGrilleBarSurround.GrilleBarSegments
            End If
        End If
        Dim mGrilleBarSpacer As GrilleBar
        ' Both conditions must hold. The spacer bar is built with both thicknesses, and only its
        ' internal list is taken, and only when it is non-empty.
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength Then
            If Not oSpacerGlass Is Nothing Then
                mGrilleBarSpacer = oSpacerGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalGrilles.BarThickness)
                If mGrilleBarSpacer.GrilleBarSegmentsInternal.Count > 0 Then
                    mGrilleBar.GrilleBarSegmentsInternal = mGrilleBarSpacer.GrilleBarSegmentsInternal
                End If
            End If
        End If
        ' When exterior grilles draw to cut length and have a glass, that glass builds the
        ' air-space bar; otherwise the main glass does. Either way the bar uses the exterior bar
        ' thickness.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then mGrilleBarSurround = JoineryType.ExteriorGrilles.Glass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness) _
                Else mGrilleBarSurround = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
            If mGrilleBarSurround.GrilleBarSegments.Count > 0 Then
                mGrilleBar.GrilleBarSegmentsAirSpace = mGrilleBarSurround.GrilleBarSegments
            End If
        End If

        Return (mGrilleBar)
    End Function

    ''' <summary>
    ''' Builds a scallop bar from two points and a radius, using the same surround, spacer and
    ''' air-space layering as the other shapes.
    ''' </summary>
    Public Function GetScallopGrilleBar(ByVal startX As Single, ByVal startY As Single, ByVal endX As Single, ByVal endY As Single, _
                                        ByVal radius As Single, ByVal barThickness As Single, _
                                        ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, _
                                        ByRef JoineryType As JoineryInfo) As GrilleBar

        Dim mGrilleBar As GrilleBar
        ' The scallop overload takes a single thickness. So the internal segments come from a
        ' second build at the internal thickness, whose GrilleBarSegments become the main bar's
        ' internal list. The Else branch builds the same main bar but leaves the internal list as
        ' the glass returned it.
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            mGrilleBar = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            Dim mGrilleBarInner As GrilleBar = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalGrilles.BarThickness)
            mGrilleBar.GrilleBarSegmentsInternal = mGrilleBarInner.GrilleBarSegments
        Else
            'we draw all glass grille and we need it to be a scallop
            mGrilleBar = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
        End If
        Dim mGrilleBarSurround As GrilleBar
        If Not oSurroundGlass Is Nothing Then
            ' The surround scallop is built at the outer thickness, and its segments replace the
            ' main ones only when non-empty.
            mGrilleBarSurround = oSurroundGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            If mGrilleBarSurround.GrilleBarSegments.Count > 0 Then
                mGrilleBar.GrilleBarSegments = mGrilleBarSurround.GrilleBarSegments
            End If
        End If
        Dim mGrilleBarSpacer As GrilleBar
        ' When this step runs with a non-empty result, it overwrites the internal list set from
        ' the main glass above. In that case the spacer glass decides the internal segments.
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength Then
            If Not oSpacerGlass Is Nothing Then
                mGrilleBarSpacer = oSpacerGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalGrilles.BarThickness)
                If mGrilleBarSpacer.GrilleBarSegments.Count > 0 Then
                    mGrilleBar.GrilleBarSegmentsInternal = mGrilleBarSpacer.GrilleBarSegments
                End If
            End If
        End If
        ' Air-space segments come from the exterior grille glass when it draws to cut length and
        ' is present, otherwise from the main glass, built at the exterior thickness.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then mGrilleBarSurround = JoineryType.ExteriorGrilles.Glass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness) _
                Else mGrilleBarSurround = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
            If mGrilleBarSurround.GrilleBarSegments.Count > 0 Then
                mGrilleBar.GrilleBarSegmentsAirSpace = mGrilleBarSurround.GrilleBarSegments
            End If
        End If

        Return (mGrilleBar)
    End Function

    ''' <summary>
    ''' Returns a list of gothic bars rather than one bar. Each layering step pairs bars by index
    ''' and is skipped as a whole when the two lists differ in length. For example, a three-bar main
    ''' list and a two-bar surround list leave the main list untouched.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, _
                                       ByVal centerY As Single, ByVal barThickness As Single, _
                                       ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, _
                                       ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, _
                                       ByRef JoineryType As JoineryInfo) As GrilleBarList

        Dim mGrilleBar As GrilleBar
        Dim mGrilleBarList As GrilleBarList
        Dim i As Integer
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            mGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            Dim mGrilleBarListInternal As GrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType)
            ' In this overload, internal segments are copied for every paired bar, even when the
            ' internal bar has no segments.
            If mGrilleBarList.Count = mGrilleBarListInternal.Count Then
                For i = 0 To mGrilleBarListInternal.Count - 1
                    mGrilleBarList(i).GrilleBarSegmentsInternal = mGrilleBarListInternal(i).GrilleBarSegments
                Next
            End If
        Else
            'we draw all glass grille and we need it to be a gothic
            mGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
        End If
        Dim mGrilleBarListSurround As GrilleBarList
        If Not oSurroundGlass Is Nothing Then
            mGrilleBarListSurround = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            ' A surround bar that has segments also brings its draw start and end points. The
            ' angle step at the end of this method reads those points, so the surround glass
            ' decides the angles for those bars.
            If mGrilleBarList.Count = mGrilleBarListSurround.Count Then
                For i = 0 To mGrilleBarListSurround.Count - 1
                    If mGrilleBarListSurround(i).GrilleBarSegments.Count > 0 Then
                        mGrilleBarList(i).GrilleBarSegments = mGrilleBarListSurround(i).GrilleBarSegments
                        mGrilleBarList(i).DrawStartY = mGrilleBarListSurround(i).DrawStartY
                        mGrilleBarList(i).DrawEndY = mGrilleBarListSurround(i).DrawEndY
                        mGrilleBarList(i).DrawStartX = mGrilleBarListSurround(i).DrawStartX
                        mGrilleBarList(i).DrawEndX = mGrilleBarListSurround(i).DrawEndX
                    End If
                Next
            End If
        End If
        Dim mGrilleBarListSpacer As GrilleBarList
        ' Spacer segments go into the internal list only when the internal thickness is positive,
        ' DrawToCutLength is set, a spacer glass is given and the list lengths match.
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength Then
            If Not oSpacerGlass Is Nothing Then
                mGrilleBarListSpacer = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType)
                If mGrilleBarList.Count = mGrilleBarListSpacer.Count Then
                    For i = 0 To mGrilleBarListSpacer.Count - 1
                        If mGrilleBarListSpacer(i).GrilleBarSegments.Count > 0 Then
                            mGrilleBarList(i).GrilleBarSegmentsInternal = mGrilleBarListSpacer(i).GrilleBarSegments
                        End If
                    Next
                End If
            End If
        End If
        Dim mGrilleBarListSurroundAirSpace As GrilleBarList
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            ' The exterior grille glass is used when it draws to cut length and is present;
            ' otherwise the main glass is used. The result fills each paired bar's air-space list
            ' when non-empty.
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then mGrilleBarListSurroundAirSpace = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType) _
                Else mGrilleBarListSurroundAirSpace = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
            If mGrilleBarList.Count = mGrilleBarListSurroundAirSpace.Count Then
                For i = 0 To mGrilleBarListSurroundAirSpace.Count - 1
                    If mGrilleBarListSurroundAirSpace(i).GrilleBarSegments.Count > 0 Then
                        mGrilleBarList(i).GrilleBarSegmentsAirSpace = mGrilleBarListSurroundAirSpace(i).GrilleBarSegments
                    End If
                Next
            End If
        End If

        ' This step runs last so it sees draw points that may have been replaced by the surround
        ' glass. StartRad takes the angle GetAngle gives for the draw start point about the bar's
        ' center. EndRad stores the difference between the end and start angles rather than the
        ' end angle itself. For a start of 0.5 and an end of 2.0, StartRad is 0.5 and EndRad is
        ' 1.5. No wrap is applied, so start 5.0 and end 1.0 give an EndRad of -4.0.
        For Each mGrilleBar In mGrilleBarList
            Dim StartRadians As Double = GetAngle(mGrilleBar.CenterX, mGrilleBar.CenterY, mGrilleBar.DrawStartX, mGrilleBar.DrawStartY)
            Dim EndRadians As Double = GetAngle(mGrilleBar.CenterX, mGrilleBar.CenterY, mGrilleBar.DrawEndX, mGrilleBar.DrawEndY)

            mGrilleBar.StartRad = StartRadians
            mGrilleBar.EndRad = EndRadians - StartRadians
        Next
        Return (mGrilleBarList)

    End Function

    ''' <summary>
    ''' Same as the gothic method above, but sprLineBar is passed through to every Glass call.
    ''' Internal segments from the main glass are copied only when non-empty.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, _
                                      ByVal centerY As Single, ByVal barThickness As Single, _
                                      ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal sprLineBar As LineSegment, _
                                      ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, _
                                      ByRef JoineryType As JoineryInfo) As GrilleBarList

        Dim mGrilleBar As GrilleBar
        Dim mGrilleBarList As GrilleBarList
        Dim i As Integer
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            mGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            Dim mGrilleBarListInternal As GrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType, sprLineBar)
            If mGrilleBarList.Count = mGrilleBarListInternal.Count Then
                For i = 0 To mGrilleBarListInternal.Count - 1
                    ' An internal bar with no segments leaves that main bar's internal list as the
                    ' glass returned it.
                    If mGrilleBarListInternal(i).GrilleBarSegments.Count > 0 Then
                        mGrilleBarList(i).GrilleBarSegmentsInternal = mGrilleBarListInternal(i).GrilleBarSegments
                    End If
                Next
            End If
        Else
            'we draw all glass grille and we need it to be a gothic
            mGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
        End If
        Dim mGrilleBarListSurround As GrilleBarList
        If Not oSurroundGlass Is Nothing Then
            ' As in the other overload, a non-empty surround bar replaces both the segments and
            ' the draw points that the angle step later reads.
            mGrilleBarListSurround = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            If mGrilleBarList.Count = mGrilleBarListSurround.Count Then
                For i = 0 To mGrilleBarListSurround.Count - 1
                    If mGrilleBarListSurround(i).GrilleBarSegments.Count > 0 Then
                        mGrilleBarList(i).GrilleBarSegments = mGrilleBarListSurround(i).GrilleBarSegments
                        mGrilleBarList(i).DrawStartY = mGrilleBarListSurround(i).DrawStartY
                        mGrilleBarList(i).DrawEndY = mGrilleBarListSurround(i).DrawEndY
                        mGrilleBarList(i).DrawStartX = mGrilleBarListSurround(i).DrawStartX
                        mGrilleBarList(i).DrawEndX = mGrilleBarListSurround(i).DrawEndX
                    End If
                Next
            End If
        End If
        Dim mGrilleBarListSpacer As GrilleBarList
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength Then
            If Not oSpacerGlass Is Nothing Then
                ' The spacer bar is built at the internal thickness, and its GrilleBarSegments
                ' become the internal list of the paired main bar when non-empty.
                mGrilleBarListSpacer = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType, sprLineBar)
                If mGrilleBarList.Count = mGrilleBarListSpacer.Count Then
                    For i = 0 To mGrilleBarListSpacer.Count - 1
                        If mGrilleBarListSpacer(i).GrilleBarSegments.Count > 0 Then
                            mGrilleBarList(i).GrilleBarSegmentsInternal = mGrilleBarListSpacer(i).GrilleBarSegments
                        End If
                    Next
                End If
            End If
        End If
        Dim mGrilleBarListSurroundAirSpace As GrilleBarList
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            ' Air-space bars come from the exterior grille glass when it draws to cut length and
            ' is present, otherwise from the main glass, at the exterior thickness.
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then mGrilleBarListSurroundAirSpace = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar) _
                Else mGrilleBarListSurroundAirSpace = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            If mGrilleBarList.Count = mGrilleBarListSurroundAirSpace.Count Then
                For i = 0 To mGrilleBarListSurroundAirSpace.Count - 1
                    If mGrilleBarListSurroundAirSpace(i).GrilleBarSegments.Count > 0 Then
                        mGrilleBarList(i).GrilleBarSegmentsAirSpace = mGrilleBarListSurroundAirSpace(i).GrilleBarSegments
                    End If
                Next
            End If
        End If

        ' Derives start angle and sweep from the final draw points, exactly as in the other
        ' overload. The sweep can be negative when the end angle is below the start.
        For Each mGrilleBar In mGrilleBarList
            Dim StartRadians As Double = GetAngle(mGrilleBar.CenterX, mGrilleBar.CenterY, mGrilleBar.DrawStartX, mGrilleBar.DrawStartY)
            Dim EndRadians As Double = GetAngle(mGrilleBar.CenterX, mGrilleBar.CenterY, mGrilleBar.DrawEndX, mGrilleBar.DrawEndY)

            mGrilleBar.StartRad = StartRadians
            mGrilleBar.EndRad = EndRadians - StartRadians
        Next
        Return (mGrilleBarList)

    End Function


End Class
