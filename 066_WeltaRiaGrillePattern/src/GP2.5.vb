Option Strict Off
Option Explicit On

Imports WeltaRia.ParadigmPlus
Imports WeltaRia.RenderControl

Partial Public Class GP2
    Inherits clsGrillePattern

    ''' <summary>
    ''' Finds the left edge and overall width of the outline the grille is laid out in, after the
    ''' joinery offsets. Results go out through DOStartX and DOWidth, and both are 0 when no outline
    ''' or no comp segments exist.
    ''' </summary>
    Private Function GetDOWidth(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartX As Single, _
                          ByRef DOWidth As Single, ByRef JoineryI As JoineryInfo) As Single

        Dim LCR As Single
        Dim UCPX As Single
        Dim UCPY As Single

        Dim RefPtOffset As Single

        Dim TotalStartX As Single
        Dim TotalWidth As Single

        Dim GlassStartX As Single
        Dim GlassStartY As Single
        Dim GlassWidth As Single
        Dim GlassHeight As Single

        Dim WidthOffset As Single
        Dim HeadOffset As Single
        Dim SillOffset As Single

        Dim sl As SegmentList

        Dim pcs As CompSettings

        With owindow
            ' Radius point offset wins over short side when both exist. If neither is present,
            ' RefPtOffset stays 0.
            If Not IsNothing(.Dimensions("Frame Radius Point Offset")) Then
                RefPtOffset = .Dimensions("Frame Radius Point Offset").Value()
            ElseIf Not IsNothing(.Dimensions("Frame Short Side")) Then
                RefPtOffset = .Dimensions("Frame Short Side").Value()
            End If

            ' Whenever "Frame XA" exists, "Frame YA" is read too, so that pair must exist
            ' together; the same holds for the X-Axis and Y-Axis pair.
            If Not IsNothing(.Dimensions("Frame XA")) Then
                UCPX = .Dimensions("Frame XA").Value()
                UCPY = .Dimensions("Frame YA").Value()
            ElseIf Not IsNothing(.Dimensions("Frame X-Axis")) Then
                UCPX = .Dimensions("Frame X-Axis").Value()
                UCPY = .Dimensions("Frame Y-Axis").Value()
            End If

            If Not IsNothing(.Dimensions("Frame Pitch Angle")) Then
                LCR = .Dimensions("Frame Pitch Angle").Value()
            End If

            ' Based_From_Glass lays the pattern out on the glass outline. Every other start point
            ' uses the daylight-opening outline and start.
            If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Based_From_Glass Then
                GlassWidth = oGlass.Width()
                GlassHeight = oGlass.Height()

                sl = oGlass.GlassSegments

                GlassStartX = oGlass.StartX - .StartX
                GlassStartY = oGlass.StartY - .StartY
            Else
                ' Start points are made relative to the window start, so a window at X 10 with an
                ' opening at X 12.5 gives 2.5.
                GlassWidth = oGlass.DOWidth()
                GlassHeight = oGlass.DOHeight()

                sl = oGlass.DOSegments

                ' The way this works in practice is that we'll
                ' totally ignore the pcTotal data and always assume
                ' the comblength starts at 0,0 of the comb section.
                ' This is because the "total" comblength starts at
                ' 0,0 of the window opening and not 0,0 of the comb.
                GlassStartX = oGlass.DOStartX - .StartX
                GlassStartY = oGlass.DOStartY - .StartY
            End If
        End With

        WidthOffset = JoineryI.LightSpeedWidthOffset
        SillOffset = JoineryI.LightSpeed_SillOffset
        HeadOffset = JoineryI.LightSpeed_HeadOffset

        ' Offsets go to CalcCompLengths with the opposite sign from JoineryInfo, so a head offset
        ' of 0.5 is passed as -0.5.
        With pcs
            ' In this function, we want this all with respect to the
            ' comb section and not with respect to the Spacer (not that
            ' it really matters).  Since the sheetmetal parts are included
            ' in the thickness, the work done in this file says that the
            ' sheetmetal offset is from the outside as measured to the
            ' back of the sheetmetal which is the same as the front of the
            ' comb section or grille.
            'CompSettings pcs - set to fix grille after glass and treat as centerline "drag" then fixe and mitre.
            .HeadO = -HeadOffset
            .SideO = -WidthOffset
            .SillO = -SillOffset

        End With

        Dim tCompSegments() As CompSegment

        ' There can be NO comp array because:
        '    No DO is defined
        '    No grille is defined
        Dim tCompLengths() As CompSegment

        ' With no segment list there are no comp segments, and the outputs below fall back to 0.
        If Not IsNothing(sl) Then
            tCompSegments = GetCompSegments(sl, oGlass.GlassShape, oGlass.GlassFacing)

            ' At this point, I have tCompSegments()
            tCompLengths = CalcCompLengths(tCompSegments, pcs)
        End If

        ' Only element 0 is read for the overall start and extent. An empty array leaves the
        ' outputs at 0 as well.
        If Not IsNothing(tCompLengths) Then
            If (tCompLengths.Length > 0) Then
                TotalStartX = tCompLengths(0).OAStartX
                TotalWidth = tCompLengths(0).OAWidth
            End If
        End If

        DOStartX = TotalStartX
        DOWidth = TotalWidth

    End Function

    ''' <summary>
    ''' Same steps as GetDOWidth, but returns the overall top and height through DOStartY and
    ''' DOHeight. They are 0 when no outline or no comp segments exist.
    ''' </summary>
    Private Function GetDOHeight(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartY As Single, _
                            ByRef DOHeight As Single, ByRef JoineryI As JoineryInfo) As Single
        Dim LCR As Single
        Dim UCPX As Single
        Dim UCPY As Single

        Dim RefPtOffset As Single

        Dim TotalStartY As Single
        Dim TotalHeight As Single

        Dim GlassStartX As Single
        Dim GlassStartY As Single
        Dim GlassWidth As Single
        Dim GlassHeight As Single

        Dim WidthOffset As Single
        Dim HeadOffset As Single
        Dim SillOffset As Single

        Dim sl As SegmentList

        Dim pcs As CompSettings

        With owindow
            If Not IsNothing(.Dimensions("Frame Radius Point Offset")) Then
                RefPtOffset = .Dimensions("Frame Radius Point Offset").Value()
            ElseIf Not IsNothing(.Dimensions("Frame Short Side")) Then
                RefPtOffset = .Dimensions("Frame Short Side").Value()
            End If

            If Not IsNothing(.Dimensions("Frame XA")) Then
                UCPX = .Dimensions("Frame XA").Value()
                UCPY = .Dimensions("Frame YA").Value()
            ElseIf Not IsNothing(.Dimensions("Frame X-Axis")) Then
                UCPX = .Dimensions("Frame X-Axis").Value()
                UCPY = .Dimensions("Frame Y-Axis").Value()
            End If

            If Not IsNothing(.Dimensions("Frame Pitch Angle")) Then
                LCR = .Dimensions("Frame Pitch Angle").Value()
            End If

            If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Based_From_Glass Then
                GlassWidth = oGlass.Width()
                GlassHeight = oGlass.Height()

                sl = oGlass.GlassSegments

                GlassStartX = oGlass.StartX - .StartX
                GlassStartY = oGlass.StartY - .StartY
            Else
                GlassWidth = oGlass.DOWidth()
                GlassHeight = oGlass.DOHeight()

                sl = oGlass.DOSegments

                ' The way this works in practice is that we'll
                ' totally ignore the pcTotal data and always assume
                ' the comblength starts at 0,0 of the comb section.
                ' This is because the "total" comblength starts at
                ' 0,0 of the window opening and not 0,0 of the comb.
                GlassStartX = oGlass.DOStartX - .StartX
                GlassStartY = oGlass.DOStartY - .StartY
            End If
        End With

        WidthOffset = JoineryI.LightSpeedWidthOffset
        WidthOffset = JoineryI.LightSpeedWidthOffset
        SillOffset = JoineryI.LightSpeed_SillOffset
        HeadOffset = JoineryI.LightSpeed_HeadOffset

        With pcs
            ' In this function, we want this all with respect to the
            ' comb section and not with respect to the Spacer (not that
            ' it really matters).  Since the sheetmetal parts are included
            ' in the thickness, the work done in this file says that the
            ' sheetmetal offset is from the outside as measured to the
            ' back of the sheetmetal which is the same as the front of the
            ' comb section or grille.
            'CompSettings pcs - set to fix grille after glass and treat as centerline "drag" then fixe and mitre.
            .HeadO = -HeadOffset
            .SideO = -WidthOffset
            .SillO = -SillOffset

        End With

        Dim tCompSegments() As CompSegment

        ' There can be NO comp array because:
        '    No DO is defined
        '    No grille is defined
        Dim tCompLengths() As CompSegment

        ' With no segment list there are no comp segments, and DOStartY and DOHeight stay 0.
        If Not IsNothing(sl) Then
            tCompSegments = GetCompSegments(sl, oGlass.GlassShape, oGlass.GlassFacing)

            ' At this point, I have tCompSegments()
            tCompLengths = CalcCompLengths(tCompSegments, pcs)
        End If

        If Not IsNothing(tCompLengths) Then
            If (tCompLengths.Length > 0) Then
                TotalHeight = tCompLengths(0).OAHeight
                TotalStartY = tCompLengths(0).OAStartY
            End If
        End If

        DOStartY = TotalStartY
        DOHeight = TotalHeight

    End Function

    ''' <summary>
    ''' Returns the shorter of the left-side and right-side comp lengths, both worked out from the
    ''' same offset outline as the width and height. The result is also written to doShortSide.
    ''' </summary>
    Private Function GetDOShortSide(ByVal oGlass As Glass, ByVal oWindow As AWindow, ByRef doShortSide As Single, ByRef JoineryI As JoineryInfo) As Single
        Dim TotalStartY As Single
        Dim TotalWidth As Single
        Dim TotalHeight As Single
        Dim RefPtOffset As Single
        Dim LCR As Single
        Dim UCPX As Single
        Dim UCPY As Single

        Dim GlassStartX As Single
        Dim GlassStartY As Single
        Dim GlassWidth As Single
        Dim GlassHeight As Single

        Dim WidthOffset As Single
        Dim HeadOffset As Single
        Dim SillOffset As Single

        Dim TotalSSHeight As Single
        Dim TotalSSWidth As Single

        Dim sl As SegmentList

        Dim pcs As CompSettings

        With oWindow
            If Not IsNothing(.Dimensions("Frame Radius Point Offset")) Then
                RefPtOffset = .Dimensions("Frame Radius Point Offset").Value()
            ElseIf Not IsNothing(.Dimensions("Frame Short Side")) Then
                RefPtOffset = .Dimensions("Frame Short Side").Value()
            End If

            If Not IsNothing(.Dimensions("Frame XA")) Then
                UCPX = .Dimensions("Frame XA").Value()
                UCPY = .Dimensions("Frame YA").Value()
            ElseIf Not IsNothing(.Dimensions("Frame X-Axis")) Then
                UCPX = .Dimensions("Frame X-Axis").Value()
                UCPY = .Dimensions("Frame Y-Axis").Value()
            End If

            If Not IsNothing(.Dimensions("Frame Pitch Angle")) Then
                LCR = .Dimensions("Frame Pitch Angle").Value()
            End If

            If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Based_From_Glass Then
                GlassWidth = oGlass.Width
                GlassHeight = oGlass.Height

                sl = oGlass.GlassSegments

                GlassStartX = oGlass.StartX - oWindow.StartX
                GlassStartY = oGlass.StartY - oWindow.StartY
            Else
                GlassWidth = oGlass.DOWidth
                GlassHeight = oGlass.DOHeight

                sl = oGlass.DOSegments

                ' The way this works in practice is that we'll
                ' totally ignore the pcTotal data and always assume
                ' the comblength starts at 0,0 of the comb section.
                ' This is because the "total" comblength starts at
                ' 0,0 of the window opening and not 0,0 of the comb.
                GlassStartX = oGlass.DOStartX - oWindow.StartX
                GlassStartY = oGlass.DOStartY - oWindow.StartY
            End If
        End With

        WidthOffset = JoineryI.LightSpeedWidthOffset
        SillOffset = JoineryI.LightSpeed_SillOffset
        HeadOffset = JoineryI.LightSpeed_HeadOffset

        With pcs
            ' In this function, we want this all with respect to the
            ' comb section and not with respect to the Spacer (not that
            ' it really matters).  Since the sheetmetal parts are included
            ' in the thickness, the work done in this file says that the
            ' sheetmetal offset is from the outside as measured to the
            ' back of the sheetmetal which is the same as the front of the
            ' comb section or grille.
            'CompSettings pcs - set to fix grille after glass and treat as centerline "drag" then fixe and mitre.
            .HeadO = -HeadOffset
            .SideO = -WidthOffset
            .SillO = -SillOffset

        End With

        Dim tCompSegments() As CompSegment

        ' There can be NO comp array because:
        '    No DO is defined
        '    No grille is defined
        Dim tCompLengths() As CompSegment

        If Not IsNothing(sl) Then
            tCompSegments = GetCompSegments(sl, oGlass.GlassShape, oGlass.GlassFacing)

            ' At this point, I have tCompSegments()
            tCompLengths = CalcCompLengths(tCompSegments, pcs)
        End If

        If Not IsNothing(tCompLengths) Then
            If (tCompLengths.Length > 0) Then
                TotalHeight = tCompLengths(0).OAHeight
                TotalStartY = tCompLengths(0).OAStartY
            End If

            Dim cs As CompSegment

            ' If more than one segment has the same side orientation, the last one in the array
            ' wins.
            For Each cs In tCompLengths
                ' can be different donut shapes because we
                ' have non-zero edge distances that make
                ' this much more interesting.
                ' create a new donut whose height is these totals
                ' and width is the same

                ' just tacking one on ANOTHER donut means a
                ' donut will be as high as the top piece and then
                ' the left and right pieces will start at that
                ' same top height which is not the intent because
                ' they don't extend all the way to the header.
                Select Case cs.Orientation
                    ' The left side length is held in TotalSSWidth and the right side in
                    ' TotalSSHeight. Despite the names, both are side lengths that get compared
                    ' below.
                    Case GP2.CSOrientation.LeftSide
                        TotalSSWidth = CSng(cs.CompLength)
                    Case GP2.CSOrientation.RightSide
                        TotalSSHeight = CSng(cs.CompLength)
                End Select
            Next
        End If

        ' TotalWidth is only ever set here, so it holds the left side length or 0.
        If TotalSSWidth > 0 Then
            TotalWidth = TotalSSWidth
        End If

        'this is left or right...use smaller
        If ((TotalSSHeight > 0) AndAlso (TotalSSHeight < TotalWidth)) Or TotalWidth <= 0 Then
            ' The right side is taken when it is positive and shorter, or when the left side is 0.
            ' Left 30.5 and right 24 gives 24. Left 30 and right 0 keeps 30. Both 0 gives 0.
            TotalWidth = TotalSSHeight
        End If

        ' A result of 0 means no side length could be measured.
        doShortSide = TotalWidth
        Return doShortSide

    End Function

End Class
