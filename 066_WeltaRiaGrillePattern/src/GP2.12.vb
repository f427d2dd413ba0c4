' Decides whether an existing grille bar lies inside the offset-trimmed opening, computes evenly
' spaced bar positions, and builds grille bars on glass. Each GetLineGrilleBar and
' GetRadiusGrilleBar overload first asks oGlass for the main bar. It then overwrites up to three
' segment sets on that bar: GrilleBarSegments from the surround glass, GrilleBarSegmentsInternal
' from the spacer glass, and GrilleBarSegmentsAirSpace from the exterior grille glass or oGlass.
' Overloads that take touch objects also re-clip the spacer and exterior passes against a clone of
' each touching bar. In that clone, GrilleBarSegments is swapped for the matching internal or
' airspace set, so every layer is trimmed against the same layer of its neighbour.
Imports System.Math
Imports CommonLibrary
Imports ZALDETIA.Utility.IGUUtility
Imports ZALDETIA.RenderControl
Imports ZALDETIA.RenderControl.Constants

Partial Public Class GP2
    Inherits clsGrillePattern
#Region "Global Variables"

#End Region

#Region "Math Routines For Examination Planes determinations"

    ''' <summary>
    ''' Returns True early for a bar not touching at both ends whose four draw coordinates are all
    ''' positive. Otherwise it returns True only for a horizontal or vertical bar whose start
    ''' coordinate lies strictly inside the opening, once offsets and one bar thickness are trimmed
    ''' from each side. Radius and other bar types that reach the Select always return False.
    ''' </summary>
    Private Function IsSupportBar(ByVal oGlass As Glass, ByVal TempPrevGB As GrilleBar, ByRef JoineryI As JoineryInfo) As Boolean

        ' Touch1 mirrors EndTouch and Touch2 mirrors StartTouch; only whether both are set matters
        ' below.
        Dim Touch1 As Boolean = False
        Dim Touch2 As Boolean = False

        If TempPrevGB.EndTouch = True Then
            Touch1 = True
        End If

        If TempPrevGB.StartTouch = True Then
            Touch2 = True
        End If

        ' A bar with at least one free end counts as a support bar as soon as all four of its draw
        ' coordinates are greater than zero. A coordinate of exactly 0 fails this test and falls
        ' through to the position check.
        If Touch1 = False OrElse Touch2 = False Then
            'May be a RBN support bar
            If TempPrevGB.DrawEndX > 0 AndAlso TempPrevGB.DrawEndY > 0 AndAlso TempPrevGB.DrawStartX > 0 AndAlso TempPrevGB.DrawStartY > 0 Then
                Return True
            End If
        End If

        'Determine whether the bar is the support bar
        Dim DOX As Single
        Dim DOY As Single
        Dim DOWidth As Single
        Dim DOHeight As Single

        Dim JGDivisionPattern As DivisionStartPointEnum

        ' The start point picks which segment list feeds the offset calculation, and the end point
        ' is passed to GetOffsets alongside it.
        JGDivisionPattern = JoineryI.DivisionStartPoint
        Dim DivisionBasedOn As DivisionStartPointEnum = JoineryI.DivisionEndPoint


        Dim tmpSegments As SegmentList

        ' Daylight-opening division reads DOSegments and glass division reads GlassSegments; the
        ' OS_Frame case chooses between the two with the nested test.
        If JGDivisionPattern = DivisionStartPointEnum.Based_From_DaylightOpening Then
            tmpSegments = oGlass.DOSegments
        ElseIf JGDivisionPattern = DivisionStartPointEnum.Based_From_Glass Then
            tmpSegments = oGlass.GlassSegments
        ElseIf JGDivisionPattern = DivisionStartPointEnum.Based_From_OS_Frame Then
            If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Based_From_Glass Then
                tmpSegments = oGlass.GlassSegments
            Else
                tmpSegments = oGlass.DOSegments
            End If
        End If
        ' GetLadderCount fills LD first because GetOffsets takes it as input, so these two calls
        ' must stay in this order.
        Dim LD As LadderSegs
        Call GetLadderCount(oGlass, LD)

        Dim OS As Offsets
        Dim OffsetX() As Double
        ' Only OS is read after this call; OffsetX is filled but not used in this method.
        Call GetOffsets(oGlass, tmpSegments, LD, JGDivisionPattern, DivisionBasedOn, OS, OffsetX)


        Dim FOffset As Single
        Dim LOffset As Single
        Dim OffsetWidth As Single
        Dim OffsetHeight As Single

        ' Only the last element of each offsets array (index UBound) is used, taken as an absolute
        ' value. A Nothing or empty array leaves that offset at 0, so the window then shrinks by
        ' bar thickness alone.
        Select Case TempPrevGB.GrilleBarType

            Case GrilleBarTypes.HorizontalBar
                ' GetDOHeight supplies the bottom DOY and the height DOHeight of the opening used
                ' as the vertical reference.
                Call GetDOHeight(oGlass, window, DOY, DOHeight, JoineryI)
                If Not OS.HeadOffsets Is Nothing AndAlso OS.HeadOffsets.Length > 0 Then
                    OffsetHeight = Abs(OS.HeadOffsets(UBound(OS.HeadOffsets)))
                End If
                ' Worked case: DOY 0, DOHeight 40, sill offset 2, head offset 3, BarThickness 1
                ' gives an open window 3 < DrawStartY < 36. A bar at Y 20 is a support bar; one at
                ' Y 3 or 36 is not.
                If Not OS.SillOffsets Is Nothing AndAlso OS.SillOffsets.Length > 0 Then
                    FOffset = Abs(OS.SillOffsets(UBound(OS.SillOffsets)))
                End If
                'Check
                If TempPrevGB.DrawStartY > DOY + FOffset + Grilleapp.BarThickness Then
                    If TempPrevGB.DrawStartY < DOY + DOHeight - (OffsetHeight + Grilleapp.BarThickness) Then
                        Return True
                    End If
                End If
            Case GrilleBarTypes.VerticalBar
                ' Same test on the X axis: left offsets trim the low side, right offsets trim the
                ' high side, and only DrawStartX is compared.
                Call GetDOWidth(oGlass, window, DOX, DOWidth, JoineryI)
                If Not OS.LeftOffsets Is Nothing AndAlso OS.LeftOffsets.Length > 0 Then
                    LOffset = Abs(OS.LeftOffsets(UBound(OS.LeftOffsets)))
                End If
                If Not OS.RightOffsets Is Nothing AndAlso OS.RightOffsets.Length > 0 Then
                    OffsetWidth = Abs(OS.RightOffsets(UBound(OS.RightOffsets)))
                End If
                'Check
                If TempPrevGB.DrawStartX > DOX + LOffset + Grilleapp.BarThickness Then
                    If TempPrevGB.DrawStartX < DOX + DOWidth - (OffsetWidth + Grilleapp.BarThickness) Then
                        Return True
                    End If
                End If
        End Select

        ' Reached by bars outside the trimmed window and by any type other than horizontal or
        ' vertical.
        Return False
    End Function


    ''' <summary>
    ''' Returns the centre positions of the bars that split TotalDist into numDivisions equal parts,
    ''' measured from startPoint. Two division rules are handled; any other DivisionType gives an
    ''' empty list. For numDivisions of 2 or more, numDivisions - 1 positions are returned.
    ''' </summary>
    Private Function GetEqualDivisions(ByVal division As DivisionType, ByVal numDivisions As Single, ByVal TotalDist As Single, _
                                       ByVal startPoint As Single) As List(Of Single)
        'Get a List of Locations for the equal divisions grille
        'if division=Light_to_Light then the number of divisions for a vertical grille is = number of columns includes the global contants


        Dim Locations As New List(Of Single)
        Dim i As Integer
        ' Bar thickness comes from Grilleapp, not from a parameter, so every division uses the
        ' same width.
        Dim BarThickness As Single = Grilleapp.BarThickness

        Dim GlobeDimen As Single
        Dim divDim As Single
        ' GlobeDimen is the total width taken by the numDivisions - 1 bars between the lights.
        GlobeDimen = BarThickness * (numDivisions - 1)
        If division = DivisionType.DaylightOpening Then
            ' Daylight-opening rule: bar widths are removed first so every glass light is equally
            ' wide. Example: TotalDist 30, numDivisions 3, thickness 1.5 gives GlobeDimen 3 and
            ' divDim 9, so bars centre at 9.75 and 20.25 and each light is 9 wide.
            divDim = (TotalDist - GlobeDimen) / numDivisions

            Locations.Add(startPoint + divDim + BarThickness / 2)
            ' Each following centre is one light width plus a full bar thickness (two half
            ' thicknesses) past the previous centre.
            For i = 1 To numDivisions - 2
                Locations.Add(Locations(i - 1) + divDim + BarThickness / 2 + BarThickness / 2)
            Next
        ElseIf division = DivisionType.CenterLine Then
            ' Centre-line rule: bar centres split the distance equally and thickness is ignored.
            ' For example, TotalDist 30 with 3 divisions gives centres at startPoint + 10 and
            ' startPoint + 20.
            divDim = TotalDist / numDivisions
            Locations.Add(startPoint + divDim)
            For i = 1 To numDivisions - 2
                Locations.Add(Locations(i - 1) + divDim)
            Next
        End If
        ' The returned list is in ascending order, starting with the position closest to
        ' startPoint.
        GetEqualDivisions = Locations

    End Function


#End Region


#Region "Sub/Functions to add Grille bars according to Polygon Patterns"


    ''' <summary>
    ''' Builds a straight bar through (xPoint, yPoint) at the given angle with no touching bars. The
    ''' main bar comes from oGlass. Its GrilleBarSegments are replaced by the surround-glass result,
    ''' its GrilleBarSegmentsInternal by the spacer-glass result, and its GrilleBarSegmentsAirSpace
    ''' by the exterior pass. Each replacement happens only when that pass returns at least one
    ''' segment.
    ''' </summary>
    Public Overloads Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, _
                                      ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, _
                                      ByRef JoineryType As JoineryInfo) As GrilleBar


        Dim tmpIntBarThickness As Single
        ' -1 marks "no internal grille"; every later internal step is gated on this value being
        ' greater than zero.
        tmpIntBarThickness = -1

        If JoineryType.InternalGrilles.BarThickness > 0 Then
            tmpIntBarThickness = JoineryType.InternalGrilles.BarThickness
            ' A bar whose thickness equals the checkrail thickness within 0.0001 is treated as the
            ' checkrail. It then takes the checkrail internal thickness, if one is set, instead of
            ' the normal internal thickness.
            If JoineryType.HasCheckrail = True And Math.Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 Then
                If JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                    tmpIntBarThickness = JoineryType.InternalGrilles.CheckRailBarThickness
                End If
            End If
        End If
        Dim TempGrilleBar As GrilleBar

        ' The internal thickness is passed only when it is set, so oGlass builds internal segments
        ' only for joinery with internal grilles.
        If tmpIntBarThickness > 0 Then
            TempGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, tmpIntBarThickness)
        Else
            TempGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
        End If
        Dim TempGrillebar1 As GrilleBar

        ' The surround glass result replaces only the main segments; the main bar keeps its own
        ' type, coordinates and other data.
        If Not oSurroundGlass Is Nothing Then
            'Get the surround simple grille bar
            TempGrillebar1 = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegments = TempGrillebar1.GrilleBarSegments
            End If
            TempGrillebar1 = Nothing
        End If

        ' Spacer segments are computed only when internal grilles exist and are drawn to cut
        ' length. Otherwise the internal segments stay as oGlass produced them.
        If tmpIntBarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                'Get Grille bar on spacer
                TempGrillebar1 = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, tmpIntBarThickness)
                If TempGrillebar1.GrilleBarSegmentsInternal.Count > 0 Then
                    TempGrilleBar.GrilleBarSegmentsInternal = TempGrillebar1.GrilleBarSegmentsInternal
                End If
                TempGrillebar1 = Nothing
            End If
        End If

        ' Exterior bars use the exterior bar thickness. They are clipped on the exterior grille
        ' glass when drawn to cut length and that glass exists, and on oGlass in every other case.
        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then

            If JoineryType.ExteriorGrilles.DrawToCutLength = True AndAlso Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                TempGrillebar1 = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                TempGrillebar1 = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            End If

            ' The exterior pass returns its result in GrilleBarSegments, which is stored as the
            ' airspace set on the main bar.
            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegmentsAirSpace = TempGrillebar1.GrilleBarSegments
            End If
        End If

        ' The returned object is the one oGlass created, with any overwritten segment lists
        ' applied.
        GetLineGrilleBar = TempGrilleBar
    End Function

    ''' <summary>
    ''' Builds a straight bar that touches one other bar, given by TouchObj, at its start
    ''' (startTouch True) or its end. It follows the same layer sequence as the untouched overload.
    ''' It also sets the touch flags, and re-types the bar from its angle when it is labelled
    ''' horizontal or vertical but does not run straight along that axis.
    ''' </summary>
    Public Overloads Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, _
                                              ByVal BarThickness As Single, ByVal startTouch As Boolean, ByVal TouchObj As Object, _
                                              ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, _
                                              ByRef JoineryType As JoineryInfo) As GrilleBar
        ' Chooses the internal thickness with the same checkrail rule as the first overload.
        Dim tmpIntBarThickness As Single
        tmpIntBarThickness = -1
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            tmpIntBarThickness = JoineryType.InternalGrilles.BarThickness
            If JoineryType.HasCheckrail = True And Math.Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 Then
                If JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                    tmpIntBarThickness = JoineryType.InternalGrilles.CheckRailBarThickness
                End If
            End If
        End If

        Dim TempGrilleBar As GrilleBar

        ' The first call clips against TouchObj as given. A second call then clips against a clone
        ' whose main segments are the touching bar's internal segments, and that result replaces
        ' the first.
        If tmpIntBarThickness > 0 Then
            TempGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, tmpIntBarThickness)
            Dim TempT As GrilleBar
            TempT = New GrilleBar
            ' If TouchObj is Nothing or not a GrilleBar, the cast or CloneMe throws. The catch
            ' then clears TempT, so the first oGlass result is kept.
            Try
                TempT = CType(TouchObj, GrilleBar).CloneMe
                TempT.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsInternal
            Catch
                TempT = Nothing
            End Try
            If Not IsNothing(TempT) Then
                TempGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TempT, tmpIntBarThickness)
            End If
        Else
            TempGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
        End If
        ' Exactly one of StartTouch and EndTouch is set, matching the end that meets TouchObj.
        ' IsSupportBar reads these flags.
        If startTouch = True Then
            TempGrilleBar.StartTouch = True
            TempGrilleBar.EndTouch = False
        Else
            TempGrilleBar.StartTouch = False
            TempGrilleBar.EndTouch = True
        End If
        ' And binds tighter than OrElse. A bar is re-typed only if it is labelled vertical with
        ' start and end X more than 0.0001 apart, or labelled horizontal with start and end Y more
        ' than 0.0001 apart.
        If TempGrilleBar.GrilleBarType = GrilleBarTypes.VerticalBar And Math.Abs(TempGrilleBar.DrawStartX - TempGrilleBar.DrawEndX) > 0.0001 OrElse _
            TempGrilleBar.GrilleBarType = GrilleBarTypes.HorizontalBar And Math.Abs(TempGrilleBar.DrawStartY - TempGrilleBar.DrawEndY) > 0.0001 Then
            ' The margin is one degree in radians, about 0.01745, applied on both sides of each
            ' axis angle.
            Dim nMarginValue As Single = Math.PI / 180
            ' Angles within one degree of 0, pi or 2 pi count as horizontal. For example, 0.01 is
            ' horizontal, while 0.5 fails both tests and becomes a radius bar. A negative angle
            ' such as -0.005 also ends as a radius bar, because only the range 0 to 2 pi is
            ' tested.
            If (angle >= 0 And angle < nMarginValue) OrElse (angle < Math.PI + nMarginValue And angle > Math.PI - nMarginValue) OrElse (angle > Math.PI * 2 - nMarginValue And angle <= Math.PI * 2) Then
                'horizontal 
                TempGrilleBar.GrilleBarType = GrilleBarTypes.HorizontalBar
            ElseIf (angle > Math.PI / 2 - nMarginValue And angle < Math.PI / 2 + nMarginValue) OrElse _
                 (angle < Math.PI * 3 / 2 + nMarginValue And angle > Math.PI * 3 / 2 - nMarginValue) Then
                'Vertical
                TempGrilleBar.GrilleBarType = GrilleBarTypes.VerticalBar
            Else
                ' Any angle not within one degree of a horizontal or vertical direction is typed
                ' as a radius bar.
                TempGrilleBar.GrilleBarType = GrilleBarTypes.RadiusBar
            End If
        End If
        Dim TempGrillebar1 As GrilleBar

        ' The surround pass clips against the original TouchObj, with no swap of its segment
        ' lists.
        If Not oSurroundGlass Is Nothing Then
            'Get the surround simple grille bar
            TempGrillebar1 = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegments = TempGrillebar1.GrilleBarSegments

            End If
        End If

        ' The spacer pass repeats the clone step: the touching bar's internal segments stand in
        ' for its main segments, so internal bars are clipped against internal bars.
        If tmpIntBarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                'Get Grille bar on spacer
                TempGrillebar1 = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, tmpIntBarThickness)
                Dim TempT As GrilleBar
                TempT = New GrilleBar
                ' If the clone fails, TempGrillebar1 keeps the spacer result computed against the
                ' unmodified TouchObj.
                Try
                    TempT = CType(TouchObj, GrilleBar).CloneMe
                    TempT.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsInternal
                Catch
                    TempT = Nothing
                End Try
                If Not IsNothing(TempT) Then
                    TempGrillebar1 = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TempT, tmpIntBarThickness)
                End If

                ' Only the internal segments of the spacer result are copied back; the rest of
                ' that object is discarded.
                If TempGrillebar1.GrilleBarSegmentsInternal.Count > 0 Then
                    TempGrilleBar.GrilleBarSegmentsInternal = TempGrillebar1.GrilleBarSegmentsInternal
                End If
            End If
        End If


        ' Exterior bars on the exterior grille glass are clipped against a clone carrying the
        ' touching bar's airspace segments. The fallback on oGlass uses TouchObj directly.
        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then

            If JoineryType.ExteriorGrilles.DrawToCutLength = True AndAlso Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                TempGrillebar1 = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, _
                                     JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)


                Dim TempT As GrilleBar
                TempT = New GrilleBar
                ' The clone takes GrilleBarSegmentsAirSpace so the exterior bar stops at the
                ' exterior layer of the bar it meets.
                Try
                    TempT = CType(TouchObj, GrilleBar).CloneMe
                    TempT.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsAirSpace
                Catch
                    TempT = Nothing
                End Try
                ' A failed cast or clone leaves the first exterior-glass result, which was
                ' computed against TouchObj as given.
                If Not IsNothing(TempT) Then
                    TempGrillebar1 = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, _
                                    JoineryType.ExteriorGrilles.BarThickness, startTouch, TempT)
                End If


            Else
                ' Without the exterior glass, oGlass clips the exterior bar against the unmodified
                ' TouchObj using the exterior thickness.
                TempGrillebar1 = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)
            End If


            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegmentsAirSpace = TempGrillebar1.GrilleBarSegments
            End If
        End If

        GetLineGrilleBar = TempGrilleBar
    End Function
    ''' <summary>
    ''' Builds a straight bar that runs between two touching objects, startTouch and endTouch. The
    ''' main bar and the surround pass use both objects as given. The spacer and exterior passes are
    ''' re-clipped against clones of both objects whose main segments are swapped for the matching
    ''' layer. This overload sets no touch flags and does not re-type the bar.
    ''' </summary>
    Public Overloads Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, _
                                              ByVal BarThickness As Single, ByVal startTouch As Object, ByVal endTouch As Object, _
                                              ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, _
                                              ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim tmpIntBarThickness As Single
        tmpIntBarThickness = -1

        If JoineryType.InternalGrilles.BarThickness > 0 Then
            tmpIntBarThickness = JoineryType.InternalGrilles.BarThickness
            If JoineryType.HasCheckrail = True And Math.Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 Then
                If JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                    tmpIntBarThickness = JoineryType.InternalGrilles.CheckRailBarThickness
                End If
            End If
        End If
        Dim TempGrilleBar As GrilleBar

        ' The main bar is computed once, against the original touch objects, with the internal
        ' thickness passed when one is set.
        If tmpIntBarThickness > 0 Then
            TempGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, tmpIntBarThickness)

        Else
            TempGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)

        End If
        Dim TempGrillebar1 As GrilleBar

        ' The surround glass uses the same two touch objects, and its non-empty segments replace
        ' the main segments.
        If Not oSurroundGlass Is Nothing Then
            'Get the surround simple grille bar
            TempGrillebar1 = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegments = TempGrillebar1.GrilleBarSegments
            End If
        End If

        ' The internal grille thickness is picked with the same checkrail rule as the other line
        ' overloads.
        If tmpIntBarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then

            If Not oSpacerGlass Is Nothing Then
                'Get Grille bar on spacer
                TempGrillebar1 = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, tmpIntBarThickness)

                Dim TempT As GrilleBar
                Dim TempT1 As GrilleBar
                TempT = New GrilleBar
                TempT1 = New GrilleBar
                ' Both clones must succeed. A failure on either end clears both, and the spacer
                ' result computed against the original objects is kept.
                Try
                    TempT = CType(startTouch, GrilleBar).CloneMe
                    TempT.GrilleBarSegments = TempT.GrilleBarSegmentsInternal
                    TempT1 = CType(endTouch, GrilleBar).CloneMe
                    TempT1.GrilleBarSegments = TempT1.GrilleBarSegmentsInternal
                Catch
                    TempT = Nothing
                    TempT1 = Nothing
                End Try
                ' Not IsNothing on both clones means the re-clip runs only when both touching
                ' objects were GrilleBars.
                If Not IsNothing(TempT) And Not IsNothing(TempT1) Then
                    TempGrillebar1 = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, TempT, TempT1, tmpIntBarThickness)
                End If


                ' The internal segments of whichever spacer result survived replace those on the
                ' main bar.
                If TempGrillebar1.GrilleBarSegmentsInternal.Count > 0 Then
                    TempGrilleBar.GrilleBarSegmentsInternal = TempGrillebar1.GrilleBarSegmentsInternal
                End If

            End If
        End If



        ' Exterior bars follow the same two-object pattern, using the airspace segments of both
        ' touching bars.
        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then

            If JoineryType.ExteriorGrilles.DrawToCutLength = True AndAlso Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                TempGrillebar1 = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, _
                                 JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)

                Dim TempT As GrilleBar
                Dim TempT1 As GrilleBar
                TempT = New GrilleBar
                TempT1 = New GrilleBar
                ' Each clone's main segments become its airspace segments; a failed cast on either
                ' end cancels the re-clip.
                Try
                    TempT = CType(startTouch, GrilleBar).CloneMe
                    TempT.GrilleBarSegments = TempT.GrilleBarSegmentsAirSpace
                    TempT1 = CType(endTouch, GrilleBar).CloneMe
                    TempT1.GrilleBarSegments = TempT1.GrilleBarSegmentsAirSpace
                Catch
                    TempT = Nothing
                    TempT1 = Nothing
                End Try
                ' On success, the exterior glass result clipped against both airspace clones
                ' replaces the first exterior result.
                If Not IsNothing(TempT) And Not IsNothing(TempT1) Then
                    TempGrillebar1 = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, _
                                    JoineryType.ExteriorGrilles.BarThickness, TempT, TempT1)
                End If


            Else
                ' The oGlass fallback uses the exterior bar thickness and the original touch
                ' objects.
                TempGrillebar1 = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)

            End If

            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegmentsAirSpace = TempGrillebar1.GrilleBarSegments
            End If
        End If

        GetLineGrilleBar = TempGrilleBar
    End Function

    ''' <summary>
    ''' Builds an arc bar from a centre, radius and start angle with no touching bars. It uses the
    ''' same surround, spacer and exterior layering as the line overloads.
    ''' </summary>
    Public Overloads Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, _
                                                ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, _
                                                ByRef JoineryType As JoineryInfo) As GrilleBar

        Dim TempGrilleBar As GrilleBar
        ' Arc bars take InternalGrilles.BarThickness directly, with no checkrail substitution. A
        ' value of 0 or less means no internal thickness is passed.
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            TempGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            TempGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)

        End If

        Dim TempGrillebar1 As GrilleBar
        ' Non-empty surround results replace the main arc segments.
        If Not oSurroundGlass Is Nothing Then
            'Get the surround simple grille bar
            TempGrillebar1 = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegments = TempGrillebar1.GrilleBarSegments

            End If
        End If

        ' Spacer clipping runs only when internal grilles have a thickness and are drawn to cut
        ' length.
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then

            If Not oSpacerGlass Is Nothing Then
                'Get Grille bar on spacer
                TempGrillebar1 = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalGrilles.BarThickness)
                If TempGrillebar1.GrilleBarSegmentsInternal.Count > 0 Then
                    TempGrilleBar.GrilleBarSegmentsInternal = TempGrillebar1.GrilleBarSegmentsInternal
                End If

            End If
        End If


        ' The exterior arc uses the exterior thickness, clipped on the exterior grille glass when
        ' it applies and on oGlass otherwise.
        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then

            If JoineryType.ExteriorGrilles.DrawToCutLength = True AndAlso Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                TempGrillebar1 = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                TempGrillebar1 = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)

            End If


            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegmentsAirSpace = TempGrillebar1.GrilleBarSegments
            End If
        End If
        GetRadiusGrilleBar = TempGrilleBar
    End Function
    ''' <summary>
    ''' Builds an arc bar that touches one other bar at its start (startTouch True) or its end. The
    ''' main bar is computed once against touchObject. The spacer and exterior passes are re-clipped
    ''' against a clone carrying the internal or airspace segments.
    ''' </summary>
    Public Overloads Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, _
                                            ByVal startAngle As Single, ByVal BarThickness As Single, ByVal startTouch As Boolean, _
                                            ByVal touchObject As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                                            ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim TempGrilleBar As GrilleBar
        ' Unlike the touching line overload, this overload neither sets the touch flags nor
        ' re-types the bar.
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            TempGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalGrilles.BarThickness)
        Else
            TempGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
        End If
        Dim TempGrillebar1 As GrilleBar
        If Not oSurroundGlass Is Nothing Then
            'Get the surround simple grille bar
            TempGrillebar1 = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegments = TempGrillebar1.GrilleBarSegments
            End If
        End If

        ' The spacer arc is first clipped against touchObject, then re-clipped against a clone
        ' whose main segments are the touching bar's internal segments.
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                'Get Grille bar on spacer
                TempGrillebar1 = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalGrilles.BarThickness)
                Dim TempT As GrilleBar
                TempT = New GrilleBar
                ' A Nothing or non-GrilleBar touchObject makes the cast or clone throw. TempT is
                ' then cleared and the first spacer result stands.
                Try
                    TempT = CType(touchObject, GrilleBar).CloneMe
                    TempT.GrilleBarSegments = TempT.GrilleBarSegmentsInternal
                Catch
                    TempT = Nothing
                End Try
                If Not IsNothing(TempT) Then
                    TempGrillebar1 = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, TempT, JoineryType.InternalGrilles.BarThickness)
                End If


                If TempGrillebar1.GrilleBarSegmentsInternal.Count > 0 Then
                    TempGrilleBar.GrilleBarSegmentsInternal = TempGrillebar1.GrilleBarSegmentsInternal
                End If
            End If
        End If


        ' Exterior arcs on the exterior grille glass are clipped against a clone carrying the
        ' touching bar's airspace segments.
        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then

            If JoineryType.ExteriorGrilles.DrawToCutLength = True AndAlso Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                TempGrillebar1 = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, _
                                     JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)

                ' If the clone fails, the exterior result clipped against the original touchObject
                ' is kept.
                Dim TempT As GrilleBar
                TempT = New GrilleBar
                Try
                    TempT = CType(touchObject, GrilleBar).CloneMe
                    TempT.GrilleBarSegments = TempT.GrilleBarSegmentsAirSpace
                Catch
                    TempT = Nothing
                End Try
                If Not IsNothing(TempT) Then
                    TempGrillebar1 = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, _
                                    JoineryType.ExteriorGrilles.BarThickness, startTouch, TempT)
                End If


            Else
                TempGrillebar1 = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)

            End If

            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegmentsAirSpace = TempGrillebar1.GrilleBarSegments
            End If
        End If
        GetRadiusGrilleBar = TempGrilleBar
    End Function
    ''' <summary>
    ''' Builds an arc bar that runs between two touching objects. It uses the same layered passes,
    ''' and spacer and exterior clipping use clones of both ends with swapped segment lists.
    ''' </summary>
    Public Overloads Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, _
                                                 ByVal startTouch As Object, ByVal endTouch As Object, ByVal oGlass As Glass, _
                                                 ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, _
                                                 ByRef JoineryType As JoineryInfo) As GrilleBar

        Dim TempGrilleBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            TempGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalGrilles.BarThickness)
        Else
            TempGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
        End If
        ' Both touch flags are cleared, so IsSupportBar sees this arc as touching at neither end.
        If Not TempGrilleBar Is Nothing Then
            TempGrilleBar.StartTouch = False
            TempGrilleBar.EndTouch = False
        End If
        Dim TempGrillebar1 As GrilleBar
        If Not oSurroundGlass Is Nothing Then
            'Get the surround simple grille bar
            TempGrillebar1 = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegments = TempGrillebar1.GrilleBarSegments

            End If
        End If

        ' The internal pass uses InternalGrilles.BarThickness directly and needs DrawToCutLength
        ' and a spacer glass.
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True Then
            If Not oSpacerGlass Is Nothing Then
                'Get Grille bar on spacer
                TempGrillebar1 = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalGrilles.BarThickness)
                Dim TempT As GrilleBar
                Dim TempT1 As GrilleBar
                TempT = New GrilleBar
                TempT1 = New GrilleBar
                ' If either clone fails, both are cleared and the spacer arc computed against the
                ' original objects is used.
                Try
                    TempT = CType(startTouch, GrilleBar).CloneMe
                    TempT.GrilleBarSegments = TempT.GrilleBarSegmentsInternal
                    TempT1 = CType(endTouch, GrilleBar).CloneMe
                    TempT1.GrilleBarSegments = TempT1.GrilleBarSegmentsInternal
                Catch
                    TempT = Nothing
                    TempT1 = Nothing
                End Try
                If Not IsNothing(TempT) And Not IsNothing(TempT1) Then
                    TempGrillebar1 = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, TempT, TempT1, JoineryType.InternalGrilles.BarThickness)
                End If


                If TempGrillebar1.GrilleBarSegmentsInternal.Count > 0 Then
                    TempGrilleBar.GrilleBarSegmentsInternal = TempGrillebar1.GrilleBarSegmentsInternal
                End If
            End If
        End If


        ' Exterior arcs are re-clipped against airspace clones of both ends only on the exterior
        ' grille glass.
        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then

            If JoineryType.ExteriorGrilles.DrawToCutLength = True AndAlso Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                TempGrillebar1 = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, _
                                     JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
                Dim TempT As GrilleBar
                Dim TempT1 As GrilleBar
                TempT = New GrilleBar
                TempT1 = New GrilleBar
                ' Each clone's main segments become its airspace segments, so the arc ends at the
                ' exterior layer of each neighbour.
                Try
                    TempT = CType(startTouch, GrilleBar).CloneMe
                    TempT.GrilleBarSegments = TempT.GrilleBarSegmentsAirSpace
                    TempT1 = CType(endTouch, GrilleBar).CloneMe
                    TempT1.GrilleBarSegments = TempT1.GrilleBarSegmentsAirSpace
                Catch
                    TempT = Nothing
                    TempT1 = Nothing
                End Try
                If Not IsNothing(TempT) And Not IsNothing(TempT1) Then
                    TempGrillebar1 = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, _
                                    JoineryType.ExteriorGrilles.BarThickness, TempT, TempT1)
                End If


            Else


                ' The oGlass fallback clips against the original start and end objects with the
                ' exterior thickness.
                TempGrillebar1 = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            End If


            If TempGrillebar1.GrilleBarSegments.Count > 0 Then
                TempGrilleBar.GrilleBarSegmentsAirSpace = TempGrillebar1.GrilleBarSegments
            End If
        End If

        ' The returned arc is the oGlass result, with any non-empty surround, spacer and exterior
        ' segment lists copied onto it.
        GetRadiusGrilleBar = TempGrilleBar
    End Function
#End Region

End Class
