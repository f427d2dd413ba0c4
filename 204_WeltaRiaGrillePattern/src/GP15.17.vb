' Builds grille bars, either straight lines or arcs, for one glass pane and combines up to four
' layers into one GrilleBar. SyncLayerSettings first copies the older flat internal-bar fields of
' a JoineryInfo into its InternalGrilles settings when those settings are still empty. Each
' GetLineGrilleBar and GetRadiusGrilleBar overload follows the same order. The main Glass supplies
' the base bar. A surround glass, if given, replaces GrilleBarSegments. A spacer glass replaces
' GrilleBarSegmentsInternal when internal bars are drawn to cut length. The exterior settings fill
' GrilleBarSegmentsAirSpace. In the overloads that take touching bars, the touching bar is cloned
' and one of its layer lists is moved into GrilleBarSegments, so each layer is clipped against the
' matching layer of its neighbour.
Imports WeltaRia.GrillePattern.CalculationManagerClass
Imports WindowClassLibrary


Partial Public Class GP15
    Inherits clsGrillePattern

#Region " Methods to Sync Layer Setting With Settings "
    ''' <summary>
    ''' Moves the older internal-bar fields into InternalGrilles, but only while InternalGrilles has
    ''' no bar thickness and no usable coping offset. The offset counts as unusable when the overall
    ''' offset is zero or negative, or when all three per-side offsets are. For example,
    ''' BarThickness 0 with CopingOffset 0 copies the fields over. BarThickness 0 with CopingOffset
    ''' 5 and CopingOffsetHead 3 skips the copy. Because the thickness test is joined with And, any
    ''' positive InternalGrilles.BarThickness skips the whole copy.
    ''' </summary>
    Private Sub SyncLayerSettings(ByRef CustomerJoinery As JoineryInfo)
        If CustomerJoinery.InternalGrilles.BarThickness <= 0 And (CustomerJoinery.InternalGrilles.CopingOffset <= 0 Or ((CustomerJoinery.InternalGrilles.CopingOffsetHead <= 0) And (CustomerJoinery.InternalGrilles.CopingOffsetSide <= 0) And (CustomerJoinery.InternalGrilles.CopingOffsetSill <= 0))) Then
            ' A zero or negative legacy thickness is not copied, so an unset source cannot
            ' overwrite the target.
            If CustomerJoinery.InternalBarThickness > 0 Then CustomerJoinery.InternalGrilles.BarThickness = CustomerJoinery.InternalBarThickness
            ' Unlike the fields around it, DrawToCutLength is copied without any value check
            ' whenever this block runs.
            CustomerJoinery.InternalGrilles.DrawToCutLength = CustomerJoinery.InternalDrawn2InsideSpacer
            If CustomerJoinery.InternalInsideSpacerOffset > 0 Then
                ' The single offset is copied only when it is positive, and then it becomes the
                ' overall coping offset.
                CustomerJoinery.InternalGrilles.CopingOffset = CustomerJoinery.InternalInsideSpacerOffset
                ' The single offset is spread to head, sill and side only when none of the three
                ' is set yet, so per-side values already present are kept. For example, an offset
                ' of 0.25 with all sides at zero gives 0.25 on all three sides.
                If CustomerJoinery.InternalGrilles.CopingOffset <> 0 And CustomerJoinery.InternalGrilles.CopingOffsetHead = 0 And CustomerJoinery.InternalGrilles.CopingOffsetSill = 0 And CustomerJoinery.InternalGrilles.CopingOffsetSide = 0 Then
                    CustomerJoinery.InternalGrilles.CopingOffsetHead = CustomerJoinery.InternalGrilles.CopingOffset
                    CustomerJoinery.InternalGrilles.CopingOffsetSill = CustomerJoinery.InternalGrilles.CopingOffset
                    CustomerJoinery.InternalGrilles.CopingOffsetSide = CustomerJoinery.InternalGrilles.CopingOffset
                End If
            End If
            ' Maps the legacy start-point enum onto the division start-point enum. Any value other
            ' than the two listed leaves CopingStartPoint as it was.
            Select Case CustomerJoinery.InternalSpacerOffsetPoint
                Case InternalStartPointEnum.Daylight_Opening
                    CustomerJoinery.InternalGrilles.CopingStartPoint = DivisionStartPointEnum.Daylight_Opening
                Case InternalStartPointEnum.Glass
                    CustomerJoinery.InternalGrilles.CopingStartPoint = DivisionStartPointEnum.Glass
            End Select
            ' The checkrail thickness is copied only when it is positive, the same guard used for
            ' the main internal thickness.
            If CustomerJoinery.InternalBarThickness_Checkrail > 0 Then CustomerJoinery.InternalGrilles.CheckRailBarThickness = CustomerJoinery.InternalBarThickness_Checkrail
        End If
        ' This step runs outside the legacy block, so a surround is passed to InteriorGrilles even
        ' when InternalGrilles was already set up.
        If CustomerJoinery.SurroundSettings.HasSurround Then
            CustomerJoinery.InteriorGrilles.SurroundSettings = CustomerJoinery.SurroundSettings
        End If
    End Sub
#End Region

#Region " Methods to Support Legacy IDLs "
    ''' <summary>
    ''' Straight bar through the point at the given angle, with no touching bars. JoineryType is
    ''' passed ByRef but is only read here. The result is the main glass bar, with its segment lists
    ''' replaced by any non-empty lists from the surround, spacer and exterior layers.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBar
        Dim oGrilleBar As GrilleBar
        Dim oSpacerGrilleBar As GrilleBar
        ' -1 acts as a sentinel for "no internal layer". Any value that stays at zero or below
        ' selects the glass overload that has no internal-thickness argument.
        Dim InternalBarThickness As Single = -1
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            InternalBarThickness = JoineryType.InternalGrilles.BarThickness
            ' A bar whose thickness equals the checkrail thickness, within 0.0001, is treated as
            ' the checkrail. It then uses the checkrail internal thickness when one is set. For
            ' example, BarThickness 1.0, CheckrailThickness 1.0 and CheckRailBarThickness 0.75
            ' give an internal thickness of 0.75. The swap happens only when
            ' InternalGrilles.BarThickness is positive.
            If JoineryType.HasCheckrail And Math.Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 And JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                InternalBarThickness = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If


        If InternalBarThickness > 0 Then
            oGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, InternalBarThickness)
        Else
            oGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
        End If

        ' The surround glass is cut with the full bar thickness. Its segments win only when it
        ' returns at least one, so an empty result keeps the main glass segments.
        If Not (oSurroundGlass Is Nothing) Then
            oSpacerGrilleBar = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegments = oSpacerGrilleBar.GrilleBarSegments
            End If
            oSpacerGrilleBar = Nothing
        End If

        ' The spacer layer needs all three conditions: an internal thickness, drawing to cut
        ' length, and a spacer glass. Otherwise GrilleBarSegmentsInternal stays as the main glass
        ' produced it.
        If InternalBarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not (oSpacerGlass Is Nothing) Then
            oSpacerGrilleBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, InternalBarThickness)
            If oSpacerGrilleBar.GrilleBarSegmentsInternal.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsInternal = oSpacerGrilleBar.GrilleBarSegmentsInternal
            End If
            oSpacerGrilleBar = Nothing
        End If

        ' Exterior bars use their own thickness. They are clipped to the exterior glass only when
        ' drawing to cut length and that glass exists, and fall back to the main glass otherwise.
        ' Their segments land in GrilleBarSegmentsAirSpace, not in GrilleBarSegments.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
                oSpacerGrilleBar = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                oSpacerGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsAirSpace = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If
        Return oGrilleBar
    End Function

    ''' <summary>
    ''' Straight bar that meets one existing bar. startTouch tells whether that contact is at the
    ''' start or at the end of the new bar. TouchObj is expected to be a GrilleBar but is typed
    ''' Object. If it is not a GrilleBar, each layer falls back to the result computed with TouchObj
    ''' as given.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, ByVal startTouch As Boolean, ByVal TouchObj As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBar
        Dim oGrilleBar As GrilleBar
        Dim oSpacerGrilleBar As GrilleBar
        Dim InternalBarThickness As Single = -1
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            InternalBarThickness = JoineryType.InternalGrilles.BarThickness
            If JoineryType.HasCheckrail And Math.Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 And JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                InternalBarThickness = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If

        If InternalBarThickness > 0 Then
            ' The first call uses TouchObj as is. It is then repeated with a clone whose
            ' GrilleBarSegments holds the touching bar's internal segments, so the internal layer
            ' stops at the neighbour's internal bar. A cast that fails, or a Nothing TouchObj that
            ' throws on CloneMe, is caught and keeps the first result.
            oGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, InternalBarThickness)
            Dim oTouchGrilleBar As New GrilleBar
            Try
                oTouchGrilleBar = CType(TouchObj, GrilleBar).CloneMe
                ' The internal segments are read from TouchObj itself rather than from the clone.
                ' The clone only carries them in the GrilleBarSegments slot for the glass call.
                oTouchGrilleBar.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsInternal
            Catch
                oTouchGrilleBar = Nothing
            End Try
            If Not IsNothing(oTouchGrilleBar) Then
                oGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, oTouchGrilleBar, InternalBarThickness)
            End If
        Else
            oGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
        End If

        ' Exactly one of the two touch flags ends up true, chosen by startTouch, whatever flags
        ' the glass call set.
        If startTouch = True Then
            oGrilleBar.StartTouch = True
            oGrilleBar.EndTouch = False
        Else
            oGrilleBar.StartTouch = False
            oGrilleBar.EndTouch = True
        End If

        ' The bar type is recomputed only when it contradicts the endpoints: a Vertical bar whose
        ' X values differ by more than 0.0001, or a Horizontal bar whose Y values do. The angle is
        ' treated as radians in 0 to 2π with a tolerance of one degree, π/180 or about 0.01745.
        ' Angles near 0, π or 2π give Horizontal, and angles near π/2 or 3π/2 give Vertical.
        ' Anything else, such as 0.7854 or a negative angle, gives None.
        If (oGrilleBar.GrilleBarType = GrilleBarTypes.Vertical And Math.Abs(oGrilleBar.DrawStartX - oGrilleBar.DrawEndX) > 0.0001) Or (oGrilleBar.GrilleBarType = GrilleBarTypes.Horizontal And Math.Abs(oGrilleBar.DrawStartY - oGrilleBar.DrawEndY) > 0.0001) Then
            Dim delta As Single = Math.PI / 180.0#
            If (angle >= 0 And angle < delta) Or (angle < Math.PI + delta And angle > Math.PI - delta) Or (angle > (Math.PI * 2.0#) - delta And angle <= (Math.PI * 2.0#)) Then
                oGrilleBar.GrilleBarType = GrilleBarTypes.Horizontal
            ElseIf (angle > (Math.PI / 2) - delta And angle < (Math.PI / 2) + delta) Or (angle < ((3 * Math.PI) / 2) + delta And angle > ((3 * Math.PI) / 2) - delta) Then
                oGrilleBar.GrilleBarType = GrilleBarTypes.Vertical
            Else
                oGrilleBar.GrilleBarType = GrilleBarTypes.None
            End If
        End If

        ' The surround glass gets the original TouchObj and no layer clone, so it is clipped
        ' against the touching bar's main segments.
        If Not (oSurroundGlass Is Nothing) Then
            oSpacerGrilleBar = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegments = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If

        ' Same conditions as the no-touch overload. The spacer result is computed with the raw
        ' TouchObj first, then recomputed against the internal-layer clone when the cast succeeds.
        If InternalBarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not (oSpacerGlass Is Nothing) Then
            oSpacerGrilleBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, InternalBarThickness)


            Dim oTouchGrilleBar As New GrilleBar
            Try
                oTouchGrilleBar = CType(TouchObj, GrilleBar).CloneMe
                oTouchGrilleBar.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsInternal
            Catch
                oTouchGrilleBar = Nothing
            End Try
            If Not IsNothing(oTouchGrilleBar) Then
                oSpacerGrilleBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, oTouchGrilleBar, InternalBarThickness)
            End If

            ' An empty spacer result leaves the internal segments from the main glass call in
            ' place.
            If oSpacerGrilleBar.GrilleBarSegmentsInternal.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsInternal = oSpacerGrilleBar.GrilleBarSegmentsInternal
            End If
        End If

        ' Exterior bars are clipped against the touching bar's air-space segments. This happens
        ' only when they are drawn to cut length on the exterior glass. The main-glass fallback
        ' passes TouchObj unchanged.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
                oSpacerGrilleBar = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)

                Dim oTouchGrilleBar As New GrilleBar
                Try
                    oTouchGrilleBar = CType(TouchObj, GrilleBar).CloneMe
                    ' GrilleBarSegmentsAirSpace of the touching bar stands in for its main
                    ' segments. This lets the exterior glass treat the neighbour's exterior layer
                    ' as the obstacle.
                    oTouchGrilleBar.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsAirSpace
                Catch
                    oTouchGrilleBar = Nothing
                End Try
                If Not IsNothing(oTouchGrilleBar) Then
                    oSpacerGrilleBar = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, oTouchGrilleBar)
                End If
            Else
                oSpacerGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)
            End If
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsAirSpace = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If
        Return oGrilleBar
    End Function

    ''' <summary>
    ''' Straight bar running between two existing bars, one at each end. Both touch arguments are
    ''' typed Object. Unlike the single-touch overload, the main glass call is made once with the
    ''' raw touch objects and is not repeated with layer clones. The bar type is also not
    ''' reclassified here.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, ByVal startTouch As Object, ByVal endTouch As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBar
        Dim oGrilleBar As GrilleBar
        Dim oSpacerGrilleBar As GrilleBar
        Dim InternalBarThickness As Single = -1
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            InternalBarThickness = JoineryType.InternalGrilles.BarThickness
            If JoineryType.HasCheckrail And Math.Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 And JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                InternalBarThickness = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If

        If InternalBarThickness > 0 Then
            ' The internal thickness, including the checkrail swap above, is passed only when
            ' positive. The same sentinel rule applies as in the other line overloads.
            oGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, InternalBarThickness)
        Else
            oGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
        End If

        If Not (oSurroundGlass Is Nothing) Then
            oSpacerGrilleBar = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegments = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If

        If InternalBarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not (oSpacerGlass Is Nothing) Then
            oSpacerGrilleBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, InternalBarThickness)

            ' Both touching bars are cloned, and each clone's internal segments are moved into its
            ' GrilleBarSegments. Here the segments come from the clone, where the single-touch
            ' overload reads them from the original object.
            Dim oStartTouchGrilleBar As New GrilleBar
            Dim oEndTouchGrilleBar As New GrilleBar
            Try
                oStartTouchGrilleBar = CType(startTouch, GrilleBar).CloneMe
                oStartTouchGrilleBar.GrilleBarSegments = oStartTouchGrilleBar.GrilleBarSegmentsInternal
                oEndTouchGrilleBar = CType(endTouch, GrilleBar).CloneMe
                oEndTouchGrilleBar.GrilleBarSegments = oEndTouchGrilleBar.GrilleBarSegmentsInternal
            Catch
                oStartTouchGrilleBar = Nothing
                oEndTouchGrilleBar = Nothing
            End Try
            ' The layer-aware recomputation needs both clones. A failure on either end sets both
            ' to Nothing, so the raw-touch spacer result is kept.
            If Not IsNothing(oStartTouchGrilleBar) And Not IsNothing(oEndTouchGrilleBar) Then
                oSpacerGrilleBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, oStartTouchGrilleBar, oEndTouchGrilleBar, InternalBarThickness)
            End If
            If oSpacerGrilleBar.GrilleBarSegmentsInternal.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsInternal = oSpacerGrilleBar.GrilleBarSegmentsInternal
            End If
        End If

        ' Exterior handling mirrors the internal one, but uses air-space segments and the exterior
        ' thickness. Without an exterior glass or drawing to cut length, the main glass is used
        ' with the raw touch objects.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
                oSpacerGrilleBar = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)


                Dim oStartTouchGrilleBar As New GrilleBar
                Dim oEndTouchGrilleBar As New GrilleBar
                Try
                    oStartTouchGrilleBar = CType(startTouch, GrilleBar).CloneMe
                    oStartTouchGrilleBar.GrilleBarSegments = oStartTouchGrilleBar.GrilleBarSegmentsAirSpace
                    oEndTouchGrilleBar = CType(endTouch, GrilleBar).CloneMe
                    oEndTouchGrilleBar.GrilleBarSegments = oEndTouchGrilleBar.GrilleBarSegmentsAirSpace
                Catch
                    oStartTouchGrilleBar = Nothing
                    oEndTouchGrilleBar = Nothing
                End Try
                ' Both clones must exist, so a failed cast on either end keeps the exterior result
                ' computed from the raw touch objects.
                If Not IsNothing(oStartTouchGrilleBar) And Not IsNothing(oEndTouchGrilleBar) Then
                    oSpacerGrilleBar = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, oStartTouchGrilleBar, oEndTouchGrilleBar)
                End If
            Else
                oSpacerGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            End If
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsAirSpace = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If
        Return oGrilleBar
    End Function


    ''' <summary>
    ''' Arc bar centred on CenterX, CenterY with the given radius, starting at startAngle, with no
    ''' touching bars. Unlike the line overloads, this one applies no checkrail substitution and
    ''' uses InternalGrilles.BarThickness directly wherever it is positive.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBar
        Dim oGrilleBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalGrilles.BarThickness)
        Else
            oGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
        End If

        Dim oSpacerGrilleBar As GrilleBar
        ' As for straight bars, a non-empty surround result replaces the main segments, and an
        ' empty one leaves them.
        If Not (oSurroundGlass Is Nothing) Then
            oSpacerGrilleBar = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegments = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If

        ' The spacer glass gets the internal thickness read straight from the settings. Its
        ' internal segments replace the main ones only when non-empty.
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not (oSpacerGlass Is Nothing) Then
            oSpacerGrilleBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalGrilles.BarThickness)
            If oSpacerGrilleBar.GrilleBarSegmentsInternal.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsInternal = oSpacerGrilleBar.GrilleBarSegmentsInternal
            End If
        End If

        ' The exterior arc uses the exterior thickness. It is clipped to the exterior glass when
        ' drawing to cut length and that glass exists, otherwise to the main glass. The result
        ' goes into the air-space list.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
                oSpacerGrilleBar = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                oSpacerGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsAirSpace = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If
        Return oGrilleBar
    End Function

    ''' <summary>
    ''' Arc bar that touches one existing bar. startTouch is passed through to the glass calls
    ''' unchanged. Unlike the straight single-touch overload, this one does not set touch flags or
    ''' reclassify the bar type on the result.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, ByVal startTouch As Boolean, ByVal touchObject As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBar
        Dim oGrilleBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalGrilles.BarThickness)
        Else
            oGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
        End If

        Dim oSpacerGrilleBar As GrilleBar
        If Not (oSurroundGlass Is Nothing) Then
            oSpacerGrilleBar = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegments = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If

        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not (oSpacerGlass Is Nothing) Then
            oSpacerGrilleBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalGrilles.BarThickness)

            ' The touching bar is cloned and its internal segments are moved into
            ' GrilleBarSegments. If touchObject is not a GrilleBar, the exception is caught and
            ' the raw-touch spacer result stands.
            Dim oTouchGrilleBar As New GrilleBar
            Try
                oTouchGrilleBar = CType(touchObject, GrilleBar).CloneMe
                oTouchGrilleBar.GrilleBarSegments = oTouchGrilleBar.GrilleBarSegmentsInternal
            Catch
                oTouchGrilleBar = Nothing
            End Try
            If Not IsNothing(oTouchGrilleBar) Then
                oSpacerGrilleBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, oTouchGrilleBar, JoineryType.InternalGrilles.BarThickness)
            End If

            ' Only a non-empty recomputed internal list replaces the main glass internal segments.
            If oSpacerGrilleBar.GrilleBarSegmentsInternal.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsInternal = oSpacerGrilleBar.GrilleBarSegmentsInternal
            End If
        End If

        ' Exterior arcs are clipped against the neighbour's air-space layer through a clone. The
        ' main-glass fallback uses the raw touch object with the exterior thickness.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
                oSpacerGrilleBar = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)


                Dim oTouchGrilleBar As New GrilleBar
                Try
                    oTouchGrilleBar = CType(touchObject, GrilleBar).CloneMe
                    oTouchGrilleBar.GrilleBarSegments = oTouchGrilleBar.GrilleBarSegmentsAirSpace
                Catch
                    oTouchGrilleBar = Nothing
                End Try
                If Not IsNothing(oTouchGrilleBar) Then
                    oSpacerGrilleBar = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, oTouchGrilleBar)
                End If
            Else
                oSpacerGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)
            End If
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsAirSpace = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If
        Return oGrilleBar
    End Function

    ''' <summary>
    ''' Arc bar running between two touching bars. It combines the two-ended touch handling of the
    ''' straight overload with the direct internal-thickness use of the other arc overloads. There
    ''' is no checkrail swap and no retry of the main glass call.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, ByVal startTouch As Object, ByVal endTouch As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP15.JoineryInfo) As GrilleBar
        Dim oGrilleBar As GrilleBar
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalGrilles.BarThickness)
        Else
            oGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
        End If

        Dim oSpacerGrilleBar As GrilleBar
        If Not (oSurroundGlass Is Nothing) Then
            oSpacerGrilleBar = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegments = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If

        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not (oSpacerGlass Is Nothing) Then
            oSpacerGrilleBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalGrilles.BarThickness)

            ' Clones both touching bars with their internal segments moved into GrilleBarSegments.
            ' If either cast fails, both clones are discarded.
            Dim oStartTouchGrilleBar As New GrilleBar
            Dim oEndTouchGrilleBar As New GrilleBar
            Try
                oStartTouchGrilleBar = CType(startTouch, GrilleBar).CloneMe
                oStartTouchGrilleBar.GrilleBarSegments = oStartTouchGrilleBar.GrilleBarSegmentsInternal
                oEndTouchGrilleBar = CType(endTouch, GrilleBar).CloneMe
                oEndTouchGrilleBar.GrilleBarSegments = oEndTouchGrilleBar.GrilleBarSegmentsInternal
            Catch
                oStartTouchGrilleBar = Nothing
                oEndTouchGrilleBar = Nothing
            End Try
            If Not IsNothing(oStartTouchGrilleBar) And Not IsNothing(oEndTouchGrilleBar) Then
                oSpacerGrilleBar = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, oStartTouchGrilleBar, oEndTouchGrilleBar, JoineryType.InternalGrilles.BarThickness)
            End If

            ' An empty spacer result, from either the raw or the clone-based call, leaves the main
            ' glass internal segments untouched.
            If oSpacerGrilleBar.GrilleBarSegmentsInternal.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsInternal = oSpacerGrilleBar.GrilleBarSegmentsInternal
            End If
        End If

        ' The exterior layer uses air-space segments from clones of both touching bars. When
        ' either clone fails, the raw-touch exterior result is used.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
                oSpacerGrilleBar = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)

                Dim oStartTouchGrilleBar As New GrilleBar
                Dim oEndTouchGrilleBar As New GrilleBar
                Try
                    oStartTouchGrilleBar = CType(startTouch, GrilleBar).CloneMe
                    oStartTouchGrilleBar.GrilleBarSegments = oStartTouchGrilleBar.GrilleBarSegmentsAirSpace
                    oEndTouchGrilleBar = CType(endTouch, GrilleBar).CloneMe
                    oEndTouchGrilleBar.GrilleBarSegments = oEndTouchGrilleBar.GrilleBarSegmentsAirSpace
                Catch
                    oStartTouchGrilleBar = Nothing
                    oEndTouchGrilleBar = Nothing
                End Try
                If Not IsNothing(oStartTouchGrilleBar) And Not IsNothing(oEndTouchGrilleBar) Then
                    oSpacerGrilleBar = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, oStartTouchGrilleBar, oEndTouchGrilleBar)
                End If
            Else
                oSpacerGrilleBar = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            End If
            ' Air-space segments are replaced only by a non-empty exterior result. An empty one
            ' leaves whatever the main glass call produced.
            If oSpacerGrilleBar.GrilleBarSegments.Count > 0 Then
                oGrilleBar.GrilleBarSegmentsAirSpace = oSpacerGrilleBar.GrilleBarSegments
            End If
        End If

        Return oGrilleBar
    End Function

#End Region


End Class
