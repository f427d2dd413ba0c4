' Builds grille bars for full circles, straight lines, scallop arcs and gothic shapes. It asks
' several Glass objects for the same shape and merges their results into the bar or bar list made
' by the main glass. A surround glass, when given, supplies the main segment list. A spacer glass
' supplies the internal list, but only when internal grilles have a positive thickness and are
' drawn to cut length. The exterior grille settings supply the air-space list. The surround,
' spacer and exterior steps each overwrite a list only when their source yields segments, and the
' gothic methods finish by turning each bar's draw endpoints into a start angle and a sweep.
Imports System.Math
Imports System.drawing.drawing2d
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.Interface
Imports WeltaRia.Common
Imports System.Drawing
Imports WeltaRia.RenderControl
Imports System.Windows.Forms
Imports WeltaRia.GrillePattern.GrilleBar
Imports WeltaRia.Common.GP15.Enumerations

Partial Public Class GP15
    Inherits clsGrillePattern
#Region "Methods"
#Region "Get GrilleBarList from Circle"
    ''' <summary>
    ''' Returns the GrilleBar built by oGlass with its lists swapped in order: main segments from
    ''' oSurroundGlass, internal segments from oSpacerGlass, then air-space segments from the
    ''' exterior settings. JoineryType is passed ByRef but is only read. A final pass caps the end
    ''' angle of radius segments in all four lists.
    ''' </summary>
    Public Function GetFullCircleGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBar
        Dim oInteriorGlass As GrilleBar
        Dim q As GrilleBar
        Dim iSegments As Integer
        Dim oSegment As ISegment
        Dim oRadiusSegment As RadiusSegment
        Dim oSegmentList As SegmentList

        ' A positive internal thickness selects the Glass overload that also receives that
        ' thickness. Zero or a negative value uses the plain call.
        If JoineryType.InternalGrilles.BarThickness > 0.0F Then
            oInteriorGlass = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            oInteriorGlass = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
        End If
        If Not oSurroundGlass Is Nothing Then
            q = oSurroundGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
            ' The surround result replaces the whole main segment list; nothing is appended. An
            ' empty result leaves the main glass's own list in place.
            If q.GrilleBarSegments.Count > 0 Then
                ' add segments to existing GrilleBar
                oInteriorGlass.GrilleBarSegments = q.GrilleBarSegments
            End If
        End If

        ' All three conditions must hold: a positive internal thickness, drawing to cut length,
        ' and a spacer glass.
        If JoineryType.InternalGrilles.BarThickness > 0.0F And JoineryType.InternalGrilles.DrawToCutLength = True And Not (oSpacerGlass Is Nothing) Then
            q = oSpacerGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalGrilles.BarThickness)
            ' Only the spacer result's internal list is taken; its main list is ignored. An empty
            ' internal list keeps whatever oGlass produced.
            If q.GrilleBarSegmentsInternal.Count > 0 Then
                ' add segments to existing GrilleBar
                oInteriorGlass.GrilleBarSegmentsInternal = q.GrilleBarSegmentsInternal
            End If
        End If
        ' Exterior bars come from the exterior glass when drawing to cut length and that glass is
        ' set. Otherwise they come from the main glass at the exterior thickness. In both cases
        ' the result's main list becomes the air-space list.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then

            ' get exterior grilles
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                q = JoineryType.ExteriorGrilles.Glass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
            Else
                q = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If q.GrilleBarSegments.Count > 0 Then
                oInteriorGlass.GrilleBarSegmentsAirSpace = q.GrilleBarSegments
            End If

        End If

        ' The capping pass runs only when the main list exists. When it is Nothing, the other
        ' three lists are not visited either.
        If Not oInteriorGlass.GrilleBarSegments Is Nothing Then
            ' Indexes 0 to 3 pick the main, air-space, ForBOM and internal lists in turn. The
            ' ForBOM list is never assigned in this method, so it holds whatever oGlass returned.
            For iSegments = 0 To 3
                oSegmentList = Nothing
                If iSegments = 0 Then
                    oSegmentList = oInteriorGlass.GrilleBarSegments
                ElseIf iSegments = 1 Then
                    oSegmentList = oInteriorGlass.GrilleBarSegmentsAirSpace
                ElseIf iSegments = 2 Then
                    oSegmentList = oInteriorGlass.GrilleBarSegmentsForBOM
                ElseIf iSegments = 3 Then
                    oSegmentList = oInteriorGlass.GrilleBarSegmentsInternal

                End If
                ' Any of the other lists may be Nothing and is then skipped.
                If oSegmentList IsNot Nothing Then
                    For Each oSegment In oSegmentList
                        ' Only radius segments are adjusted; the assignment on the next line
                        ' relies on this type test.
                        If oSegment.SegmentType = SegmentTypes.Radius Then
                            oRadiusSegment = oSegment
                            ' cant figure out why endAngle was  6.2814399779275918 when EndAngle should be  6.281439977927592
                            If oRadiusSegment.EndAngle >= 6.281439977927592 Then
                                oRadiusSegment.EndAngle = 6.28144F
                            End If
                        End If
                    Next
                End If
            Next
        End If
        ' The caller receives the main glass's own bar object with the merged lists in it.
        Return oInteriorGlass
    End Function
#End Region
#Region "Get GrilleBarList from Line"
    ''' <summary>
    ''' Builds a straight bar from (startX, startY) to (endX, endY) with the same merge order as the
    ''' circle version, but without the end-angle pass.
    ''' </summary>
    Public Function GetGenericLineGrilleBar(ByVal startX As Single, ByVal startY As Single, ByVal endX As Single, ByVal endY As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBar
        Dim innerGlass As GrilleBar
        Dim q As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0.0F Then
            innerGlass = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            innerGlass = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
        End If
        ' The draw endpoints are set to the requested coordinates after the base call, overwriting
        ' whatever oGlass stored. The surround step below replaces only the segment list, so these
        ' endpoints stay as given.
        innerGlass.DrawStartX = startX
        innerGlass.DrawStartY = startY

        innerGlass.DrawEndX = endX
        innerGlass.DrawEndY = endY

        If Not oSurroundGlass Is Nothing Then
            q = oSurroundGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
            ' The surround list replaces the main list only when it has segments.
            If q.GrilleBarSegments.Count > 0 Then
                ' add segments to existing GrilleBar
                innerGlass.GrilleBarSegments = q.GrilleBarSegments
            End If
        End If
        ' The spacer merge again requires a positive internal thickness, drawing to cut length and
        ' a spacer glass.
        If JoineryType.InternalGrilles.BarThickness > 0.0F And JoineryType.InternalGrilles.DrawToCutLength = True And Not (oSpacerGlass Is Nothing) Then
            q = oSpacerGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalGrilles.BarThickness)
            If q.GrilleBarSegmentsInternal.Count > 0 Then
                ' add segments to existing GrilleBar
                innerGlass.GrilleBarSegmentsInternal = q.GrilleBarSegmentsInternal
            End If
        End If
        ' The exterior source is chosen as in the circle version; its main list is stored as the
        ' air-space list.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then

            ' get exterior grilles
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                q = JoineryType.ExteriorGrilles.Glass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
            Else
                q = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If q.GrilleBarSegments.Count > 0 Then
                innerGlass.GrilleBarSegmentsAirSpace = q.GrilleBarSegments
            End If

        End If

        Return innerGlass
    End Function
#End Region
#Region "Get GrilleBarList from Arc"
    ''' <summary>
    ''' Builds an arc bar of the given radius between two points. Unlike the circle and line
    ''' versions, its base internal list comes from a second call on the main glass rather than from
    ''' an overload that takes both thicknesses.
    ''' </summary>
    Public Function GetScallopGrilleBar(ByVal startX As Single, ByVal startY As Single, ByVal endX As Single, ByVal endY As Single, ByVal radius As Single, ByVal barThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBar
        Dim innerGlass As GrilleBar
        Dim q As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0.0F Then
            ' With a positive internal thickness, the main glass is asked twice: once at bar
            ' thickness for the bar itself, and once at the internal thickness.
            innerGlass = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)

            ' The second result's main list becomes the internal list with no empty check, so it
            ' may be an empty list.
            Dim qInternalGlass As GrilleBar = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalGrilles.BarThickness)
            ' add segments to existing GrilleBar
            innerGlass.GrilleBarSegmentsInternal = qInternalGlass.GrilleBarSegments


        Else
            innerGlass = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
        End If
        If Not oSurroundGlass Is Nothing Then
            q = oSurroundGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            If q.GrilleBarSegments.Count > 0 Then
                ' add segments to existing GrilleBar
                innerGlass.GrilleBarSegments = q.GrilleBarSegments
            End If
        End If
        ' Here the spacer's main list, not its internal list, is taken as the internal geometry.
        ' It replaces the list set above only when it is non-empty.
        If JoineryType.InternalGrilles.BarThickness > 0.0F And JoineryType.InternalGrilles.DrawToCutLength = True And Not (oSpacerGlass Is Nothing) Then
            q = oSpacerGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalGrilles.BarThickness)
            If q.GrilleBarSegments.Count > 0 Then
                ' add segments to existing GrilleBar
                innerGlass.GrilleBarSegmentsInternal = q.GrilleBarSegments
            End If
        End If
        ' As with the other shapes, the exterior result's main list becomes the air-space list.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then

            ' get exterior grilles
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                q = JoineryType.ExteriorGrilles.Glass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
            Else
                q = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If q.GrilleBarSegments.Count > 0 Then
                innerGlass.GrilleBarSegmentsAirSpace = q.GrilleBarSegments
            End If

        End If

        Return innerGlass
    End Function
#End Region
#Region "Ged Gothic GrilleBars"

    ''' <summary>
    ''' Returns a list of bars for a gothic shape defined by a point, a center, a direction and a
    ''' gothic type. Every merge pairs bars by index and is skipped entirely when the two lists
    ''' differ in length, so a source with a different bar count contributes nothing.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBarList
        Dim iGrilleBar As Integer
        Dim innerGlass As GrilleBarList
        Dim outerGlass As GrilleBarList
        If JoineryType.InternalGrilles.BarThickness > 0.0F Then
            innerGlass = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            Dim spacerGlasses As GrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType)
            ' In this overload, internal lists are copied for every bar, empty or not, as long as
            ' both lists have the same number of bars.
            If innerGlass.Count = spacerGlasses.Count Then
                For iGrilleBar = 0 To spacerGlasses.Count - 1
                    innerGlass.Item(iGrilleBar).GrilleBarSegmentsInternal = spacerGlasses.Item(iGrilleBar).GrilleBarSegments
                Next
            End If
        Else
            innerGlass = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
        End If
        If Not oSurroundGlass Is Nothing Then
            outerGlass = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            ' The surround step copies the four draw coordinates along with the segments. The
            ' angles computed at the end therefore follow the surround geometry for those bars.
            If innerGlass.Count = outerGlass.Count Then
                For iGrilleBar = 0 To outerGlass.Count - 1
                    If outerGlass.Item(iGrilleBar).GrilleBarSegments.Count > 0 Then
                        innerGlass.Item(iGrilleBar).GrilleBarSegments = outerGlass.Item(iGrilleBar).GrilleBarSegments
                        innerGlass.Item(iGrilleBar).DrawStartY = outerGlass.Item(iGrilleBar).DrawStartY
                        innerGlass.Item(iGrilleBar).DrawEndY = outerGlass.Item(iGrilleBar).DrawEndY
                        innerGlass.Item(iGrilleBar).DrawStartX = outerGlass.Item(iGrilleBar).DrawStartX
                        innerGlass.Item(iGrilleBar).DrawEndX = outerGlass.Item(iGrilleBar).DrawEndX
                    End If
                Next
            End If
        End If

        ' The spacer result fills internal lists bar by bar, skipping bars whose spacer list is
        ' empty.
        If JoineryType.InternalGrilles.BarThickness > 0.0F And JoineryType.InternalGrilles.DrawToCutLength = True And Not (oSpacerGlass Is Nothing) Then
            outerGlass = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType)
            If innerGlass.Count = outerGlass.Count Then
                For iGrilleBar = 0 To outerGlass.Count - 1
                    If outerGlass.Item(iGrilleBar).GrilleBarSegments.Count > 0 Then
                        innerGlass.Item(iGrilleBar).GrilleBarSegmentsInternal = outerGlass.Item(iGrilleBar).GrilleBarSegments
                    End If
                Next
            End If
        End If

        ' The exterior source is chosen as for the other shapes. Each exterior bar's main list
        ' then becomes the air-space list of the bar at the same index.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then

            ' get exterior grilles
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                outerGlass = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
            Else
                outerGlass = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
            End If


            If innerGlass.Count = outerGlass.Count Then
                For iGrilleBar = 0 To outerGlass.Count - 1
                    If outerGlass.Item(iGrilleBar).GrilleBarSegments.Count > 0 Then
                        innerGlass.Item(iGrilleBar).GrilleBarSegmentsAirSpace = outerGlass.Item(iGrilleBar).GrilleBarSegments
                    End If
                Next
            End If

        End If


        ' The angle pass runs after every merge, so it sees the final draw endpoints.
        Dim iBar As GrilleBar
        Dim startRad As Double
        Dim deltaRad As Double
        For Each iBar In innerGlass
            ' StartRad is GetAngle from the bar's center to its draw start. deltaRad holds the
            ' angle to the draw end, and EndRad stores the difference, a sweep rather than an
            ' absolute angle. For example, angles of 0.5 and 2.0 give StartRad 0.5 and EndRad 1.5,
            ' both narrowed to Single.
            startRad = GetAngle(iBar.CenterX, iBar.CenterY, iBar.DrawStartX, iBar.DrawStartY)
            deltaRad = GetAngle(iBar.CenterX, iBar.CenterY, iBar.DrawEndX, iBar.DrawEndY)
            iBar.StartRad = CSng(startRad)
            iBar.EndRad = CSng(deltaRad - startRad)
        Next

        ' The list built by the main glass is returned, with each bar updated in place.
        Return innerGlass
    End Function

    ''' <summary>
    ''' Works like the overload above, but forwards sprLineBar to every Glass call. Its internal
    ''' step differs: it skips bars whose internal source list is empty instead of copying every
    ''' list.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal sprLineBar As LineSegment, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBarList
        Dim iGrilleBar As Integer
        Dim innerGlass As GrilleBarList
        Dim outerGlass As GrilleBarList
        If JoineryType.InternalGrilles.BarThickness > 0.0F Then
            innerGlass = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            Dim spacerGlasses As GrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType, sprLineBar)
            ' The internal lists are merged only when the two calls return the same number of
            ' bars.
            If innerGlass.Count = spacerGlasses.Count Then
                For iGrilleBar = 0 To spacerGlasses.Count - 1
                    If spacerGlasses.Item(iGrilleBar).GrilleBarSegments.Count > 0 Then
                        innerGlass.Item(iGrilleBar).GrilleBarSegmentsInternal = spacerGlasses.Item(iGrilleBar).GrilleBarSegments
                    End If
                Next
            End If
        Else
            innerGlass = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
        End If
        If Not oSurroundGlass Is Nothing Then
            ' The surround bars replace segments and draw endpoints index by index, as in the
            ' first overload.
            outerGlass = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            If innerGlass.Count = outerGlass.Count Then
                For iGrilleBar = 0 To outerGlass.Count - 1
                    If outerGlass.Item(iGrilleBar).GrilleBarSegments.Count > 0 Then
                        innerGlass.Item(iGrilleBar).GrilleBarSegments = outerGlass.Item(iGrilleBar).GrilleBarSegments
                        innerGlass.Item(iGrilleBar).DrawStartY = outerGlass.Item(iGrilleBar).DrawStartY
                        innerGlass.Item(iGrilleBar).DrawEndY = outerGlass.Item(iGrilleBar).DrawEndY
                        innerGlass.Item(iGrilleBar).DrawStartX = outerGlass.Item(iGrilleBar).DrawStartX
                        innerGlass.Item(iGrilleBar).DrawEndX = outerGlass.Item(iGrilleBar).DrawEndX
                    End If
                Next
            End If
        End If

        ' The spacer merge requires the same three conditions as in the other methods and also
        ' passes sprLineBar.
        If JoineryType.InternalGrilles.BarThickness > 0.0F And JoineryType.InternalGrilles.DrawToCutLength = True And Not (oSpacerGlass Is Nothing) Then
            outerGlass = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType, sprLineBar)
            If innerGlass.Count = outerGlass.Count Then
                For iGrilleBar = 0 To outerGlass.Count - 1
                    If outerGlass.Item(iGrilleBar).GrilleBarSegments.Count > 0 Then
                        innerGlass.Item(iGrilleBar).GrilleBarSegmentsInternal = outerGlass.Item(iGrilleBar).GrilleBarSegments
                    End If
                Next
            End If
        End If
        ' The exterior source is chosen as in the first overload, with sprLineBar added to the
        ' call.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            ' get exterior grilles
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                outerGlass = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            Else
                outerGlass = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            End If


            If innerGlass.Count = outerGlass.Count Then
                For iGrilleBar = 0 To outerGlass.Count - 1
                    If outerGlass.Item(iGrilleBar).GrilleBarSegments.Count > 0 Then
                        innerGlass.Item(iGrilleBar).GrilleBarSegmentsAirSpace = outerGlass.Item(iGrilleBar).GrilleBarSegments
                    End If
                Next
            End If

        End If

        Dim iBar As GrilleBar
        Dim startRad As Double
        Dim deltaRad As Double
        ' The sweep is computed as in the first overload: GetAngle to the draw end minus GetAngle
        ' to the draw start, both taken from the bar's center.
        For Each iBar In innerGlass
            startRad = GetAngle(iBar.CenterX, iBar.CenterY, iBar.DrawStartX, iBar.DrawStartY)
            deltaRad = GetAngle(iBar.CenterX, iBar.CenterY, iBar.DrawEndX, iBar.DrawEndY)
            iBar.StartRad = CSng(startRad)
            iBar.EndRad = CSng(deltaRad - startRad)
        Next

        Return innerGlass
    End Function

#End Region
#End Region
End Class
