Imports System.Math

Imports DorroTo.RenderControl.Primes
Imports System.Drawing
Imports ZALDETIA.Parametrics.FunctionMem

''' <summary>
''' Quarter-eyebrow unit. The head is an arc of a circle of radius "Frame Radius" whose centre lies
''' outside the unit. For Facing "Left" the centre sits x_offset beyond the right edge; otherwise it
''' sits x_offset beyond the left edge. In both cases it is y_offset below the sill line.
''' </summary>
Public Class QuarterEyebrow
    Inherits Parametric
    ''' <summary>
    ''' Appends one layer container per outline to oALLayers in draw order: the offset outside frame
    ''' (if any), the outside frame, additional details, glass, daylight opening, and then the
    ''' operation lines. It also rebuilds the geometry held in the glass list.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        Dim oALReturn As New System.Collections.ArrayList

        'Local variables
        Dim f_height, f_width, f_radius As Double
        Dim DOProportion As Single
        Dim x_offset, y_offset, x, y As Double
        Dim Operation, DOPropType As String
        Dim temp_sill_offset, temp_side_offset, temp_right_side_offset, temp_head_offset As Single
        Dim DOx, DOy, DOWidth, TR, Rx As Double
        Dim count As Integer
        Dim dfPurpose As PrimeFill
        Dim sFacing As String
        Dim sLayer As String
        Dim typDraw, DrewGlass, DrewDO, typLayer, NewUnit As Boolean
        Dim oGlass, oGlass2 As Glass

        ' An existing, non-empty glass list is reused and refilled in place. A missing or empty
        ' list counts as a new unit, so the Glass objects are added to it once the daylight
        ' opening is drawn.
        If glass Is Nothing Then
            glass = New WeltaRia.GlassList
            NewUnit = True
        ElseIf glass.Count > 0 Then
            NewUnit = False
        Else
            NewUnit = True
        End If

        'Basic variables for drawing the parts of the unit
        'Recall all glass dimensions are based upon free area, not daylight opening
        'If the area is operable, the glass is always meant to be the Upper Sash
        'so that the lower sash will always swing in or out
        'all offsets are measured from the "Rough Opening", i.e. the unit frame

        'Unit frame member dimensions
        f_width = m_AL.Item("Frame Width").f                    'Full Width of the unit framing
        f_height = m_AL.Item("Frame Height").f                  'Full Height of the unit framing
        f_radius = m_AL.Item("Frame Radius").f                  'Radius of segments

        'Location of the yary
        sFacing = m_AL.Item("Facing").sB
        ' The older keys win when both the older and the newer key names are present.
        If Not m_AL.Item("Frame XA") Is Nothing Then
            'Some older parametric systems had "Frame XA/YA", so use them if they exist
            x_offset = m_AL.Item("Frame XA").f
            y_offset = m_AL.Item("Frame YA").f
        Else
            'Newer parametric systems have "Frame X/Y-Axis"
            x_offset = m_AL.Item("Frame X-Axis").f
            y_offset = m_AL.Item("Frame Y-Axis").f
        End If
        x = m_AL.Item("StartX").f
        y = m_AL.Item("StartY").f

        'Type of mulling (if any)
        If Not m_AL.Item("Operation") Is Nothing Then
            Operation = m_AL.Item("Operation").sB
        End If
        ' A missing Operation gives InStr a result of 0, so the unit is drawn as a single. Any
        ' "Hung" variant is renamed "Double Hung", which the later exact comparisons depend on.
        ' The original operation text is lost at this point.
        If InStr(Operation, "Hung") > 0 Then
            Operation = "Double Hung"
            DOProportion = m_AL.Item("Proportion").f
            DOPropType = m_AL.Item("Proportion Type").sB
        End If

        'Arrays for glass & daylight opening
        'The arrays will be for double hung units, however all single unipts will pass "null" data into the [1] position
        Dim glass_sill_offset() As Single = New Single(1) {}
        Dim glass_side_offset() As Single = New Single(1) {}
        Dim glass_right_side_offset() As Single = New Single(1) {}
        Dim glass_head_offset() As Single = New Single(1) {}
        Dim DO_sill_offset() As Single = New Single(1) {}
        Dim DO_side_offset() As Single = New Single(1) {}
        Dim DO_right_side_offset() As Single = New Single(1) {}
        Dim DO_head_offset() As Single = New Single(1) {}

        If Operation = "Double Hung" Then
            'lower sash
            glass_sill_offset(0) = m_AL.Item("Glass Lower Sill Offset").f
            ' If neither the shared nor the left/right key exists, both side offsets stay 0.
            If Not m_AL.Item("Glass Lower Side Offset") Is Nothing Then
                glass_side_offset(0) = m_AL.Item("Glass Lower Side Offset").f
                glass_right_side_offset(0) = m_AL.Item("Glass Lower Side Offset").f
            ElseIf Not m_AL.Item("Glass Lower Left Side Offset") Is Nothing Then
                glass_side_offset(0) = m_AL.Item("Glass Lower Left Side Offset").f
                glass_right_side_offset(0) = m_AL.Item("Glass Lower Right Side Offset").f
            End If
            glass_head_offset(0) = m_AL.Item("Glass Lower Head Offset").f
            ' Without upper-sash keys, the arched pane of a double hung takes the plain
            ' fixed-glass keys.
            If Not m_AL.Item("Glass Upper Sill Offset") Is Nothing Then
                'upper sash
                glass_sill_offset(1) = m_AL.Item("Glass Upper Sill Offset").f
                If Not m_AL.Item("Glass Upper Side Offset") Is Nothing Then
                    glass_side_offset(1) = m_AL.Item("Glass Upper Side Offset").f
                    glass_right_side_offset(1) = m_AL.Item("Glass Upper Side Offset").f
                Else
                    glass_side_offset(1) = m_AL.Item("Glass Upper Left Side Offset").f
                    glass_right_side_offset(1) = m_AL.Item("Glass Upper Right Side Offset").f
                End If
                glass_head_offset(1) = m_AL.Item("Glass Upper Head Offset").f
            Else
                'Fixed sash
                glass_sill_offset(1) = m_AL.Item("Glass Sill Offset").f
                If Not m_AL.Item("Glass Side Offset") Is Nothing Then
                    glass_side_offset(1) = m_AL.Item("Glass Side Offset").f
                    glass_right_side_offset(1) = m_AL.Item("Glass Side Offset").f
                ElseIf Not m_AL.Item("Glass Left Side Offset") Is Nothing Then
                    glass_side_offset(1) = m_AL.Item("Glass Left Side Offset").f
                    glass_right_side_offset(1) = m_AL.Item("Glass Right Side Offset").f
                End If
                glass_head_offset(1) = m_AL.Item("Glass Head Offset").f
            End If
            'Daylight opening measurements
            'Remember: these are measured from the glass back to edge of DO opening
            'lower sash
            DO_sill_offset(0) = m_AL.Item("Daylight Opening Lower Sill Offset from Glass").f
            If Not m_AL.Item("Daylight Opening Lower Side Offset from Glass") Is Nothing Then
                DO_side_offset(0) = m_AL.Item("Daylight Opening Lower Side Offset from Glass").f
                DO_right_side_offset(0) = m_AL.Item("Daylight Opening Lower Side Offset from Glass").f
            Else
                DO_side_offset(0) = m_AL.Item("Daylight Opening Lower Left Side Offset from Glass").f
                DO_right_side_offset(0) = m_AL.Item("Daylight Opening Lower Right Side Offset from Glass").f
            End If
            DO_head_offset(0) = m_AL.Item("Daylight Opening Lower Head Offset from Glass").f
            If Not m_AL.Item("Daylight Opening Upper Sill Offset from Glass") Is Nothing Then
                'upper sash
                DO_sill_offset(1) = m_AL.Item("Daylight Opening Upper Sill Offset from Glass").f
                If Not m_AL.Item("Daylight Opening Upper Side Offset from Glass") Is Nothing Then
                    DO_side_offset(1) = m_AL.Item("Daylight Opening Upper Side Offset from Glass").f
                    DO_right_side_offset(1) = m_AL.Item("Daylight Opening Upper Side Offset from Glass").f
                Else
                    DO_side_offset(1) = m_AL.Item("Daylight Opening Upper Left Side Offset from Glass").f
                    DO_right_side_offset(1) = m_AL.Item("Daylight Opening Upper Right Side Offset from Glass").f
                End If
                DO_head_offset(1) = m_AL.Item("Daylight Opening Upper Head Offset from Glass").f
            Else
                'fixed sash
                DO_sill_offset(1) = m_AL.Item("Daylight Opening Sill Offset from Glass").f
                If Not m_AL.Item("Daylight Opening Side Offset from Glass") Is Nothing Then
                    DO_side_offset(1) = m_AL.Item("Daylight Opening Side Offset from Glass").f
                    DO_right_side_offset(1) = m_AL.Item("Daylight Opening Side Offset from Glass").f
                ElseIf Not m_AL.Item("Daylight Opening Left Side Offset from Glass") Is Nothing Then
                    DO_side_offset(1) = m_AL.Item("Daylight Opening Left Side Offset from Glass").f
                    DO_right_side_offset(1) = m_AL.Item("Daylight Opening Right Side Offset from Glass").f
                End If
                DO_head_offset(1) = m_AL.Item("Daylight Opening Head Offset from Glass").f
            End If
        Else
            'Singles and Fixed areas, OOS units
            'These items all use the upper array for the glass, no need to set the first dimension for lower
            glass_sill_offset(1) = m_AL.Item("Glass Sill Offset").f
            If Not m_AL.Item("Glass Side Offset") Is Nothing Then
                glass_side_offset(1) = m_AL.Item("Glass Side Offset").f
                glass_right_side_offset(1) = m_AL.Item("Glass Side Offset").f
            Else
                glass_side_offset(1) = m_AL.Item("Glass Left Side Offset").f
                glass_right_side_offset(1) = m_AL.Item("Glass Right Side Offset").f
            End If
            glass_head_offset(1) = m_AL.Item("Glass Head Offset").f
            DO_sill_offset(1) = m_AL.Item("Daylight Opening Sill Offset from Glass").f
            If Not m_AL.Item("Daylight Opening Side Offset from Glass") Is Nothing Then
                DO_side_offset(1) = m_AL.Item("Daylight Opening Side Offset from Glass").f
                DO_right_side_offset(1) = m_AL.Item("Daylight Opening Side Offset from Glass").f
            Else
                DO_side_offset(1) = m_AL.Item("Daylight Opening Left Side Offset from Glass").f
                DO_right_side_offset(1) = m_AL.Item("Daylight Opening Right Side Offset from Glass").f
            End If
            DO_head_offset(1) = m_AL.Item("Daylight Opening Head Offset from Glass").f
        End If

        'Done with the common values. Now the unique items to this parametric
        '-------------------------------------------------------------------------------
        typLayer = True
        typDraw = True
        DrewGlass = False
        DrewDO = False

        'Set the appropriate glass array for the current drawing
        If NewUnit Then
            oGlass = New Glass
            If Operation = "Double Hung" Then
                oGlass2 = New Glass
            End If
        Else
            If Operation = "Double Hung" Then
                oGlass = glass.Item(1)
                oGlass2 = glass.Item(0)
            Else
                oGlass = glass.Item(0)
            End If
        End If
        ' Reused Glass objects still hold the previous draw's segments. Clearing them keeps
        ' repeated calls from piling up duplicates.
        oGlass.oPC.ClearPrimes()
        oGlass.GlassSegments.Clear()
        oGlass.DOSegments.Clear()
        If Operation = "Double Hung" Then
            oGlass2.oPC.ClearPrimes()
            oGlass2.GlassSegments.Clear()
            oGlass2.DOSegments.Clear()
        End If

        count = 0

        'Loop through the unit creating each layer needed
        'There will always be at least 1 additional unit layer for Glass or Daylight Opening
        'Possibly there will be layers for sills, jambs, posts, transoms, 
        While typDraw

            'Determine which set of offset parameters need to be used by the current layer
            If count = 0 Then
                ' typLayer makes this offset outline happen only once, even though count returns
                ' to 0 afterwards.
                If Not IsNothing(m_AL.Item("OS Frame Sill Offset")) And typLayer Then

                    temp_sill_offset = m_AL.Item("OS Frame Sill Offset").f   'Thickness of the Frame sill
                    If Not m_AL.Item("OS Frame Side Offset") Is Nothing Then
                        temp_side_offset = m_AL.Item("OS Frame Side Offset").f       'offset measured from the Frame edge
                        temp_right_side_offset = m_AL.Item("OS Frame Side Offset").f       'offset measured from the Frame edge
                    Else
                        temp_side_offset = m_AL.Item("OS Frame Left Side Offset").f       'offset measured from the Frame edge
                        temp_right_side_offset = m_AL.Item("OS Frame Right Side Offset").f       'offset measured from the Frame edge
                    End If
                    temp_head_offset = m_AL.Item("OS Frame Head Offset").f       'offset measured from the Frame edge
                    typLayer = False
                    ' The increment at the end of this pass brings count back to 0, so the next
                    ' pass draws the un-offset outside frame.
                    count -= 1    'set the count so that the array is resent to the outside of the framing
                Else
                    temp_sill_offset = 0   'no need to offset the outside of the window
                    temp_side_offset = 0   'no need to offset the outside of the window
                    temp_right_side_offset = 0 'no need to offset the outside of the window
                    temp_head_offset = 0   'no need to offset the outside of the window
                End If
            ElseIf Not IsNothing(m_AL.Item("Additional Detail " & count & " Sill Offset")) Then
                temp_sill_offset = m_AL.Item("Additional Detail " & count & " Sill Offset").f
                If Not m_AL.Item("Additional Detail " & count & " Side Offset") Is Nothing Then

                    temp_side_offset = m_AL.Item("Additional Detail " & count & " Side Offset").f
                    temp_right_side_offset = m_AL.Item("Additional Detail " & count & " Side Offset").f
                Else
                    temp_side_offset = m_AL.Item("Additional Detail " & count & " Left Side Offset").f
                    temp_right_side_offset = m_AL.Item("Additional Detail " & count & " Right Side Offset").f
                End If
                temp_head_offset = m_AL.Item("Additional Detail " & count & " Head Offset").f
            Else
                ' For a double hung the arched pane sits above the whole lower sash. Its sill is
                ' the lower glass sill, plus the lower glass height (DOProportion), plus the lower
                ' head, plus the upper sill. For example, 2 + 30 + 1.5 + 1 = 34.5. The daylight
                ' opening pass adds DO_sill_offset(1) to that sum. Sides and head always come from
                ' index 1.
                If Not DrewGlass Then
                    'No more detail layers to be stolen, so call the glass layers
                    If Operation = "Double Hung" Then
                        'Lower upper
                        temp_sill_offset = glass_sill_offset(0) + DOProportion + glass_head_offset(0) + glass_sill_offset(1)
                    Else
                        temp_sill_offset = glass_sill_offset(1)
                    End If


                    temp_side_offset = glass_side_offset(1)
                    temp_right_side_offset = glass_right_side_offset(1)
                    temp_head_offset = glass_head_offset(1)
                    DrewGlass = True
                Else
                    'draw the Daylight Opening layer right off of the Glass layers
                    If Operation = "Double Hung" Then
                        'lower sash
                        temp_sill_offset = glass_sill_offset(0) + DOProportion + glass_head_offset(0) + glass_sill_offset(1) + DO_sill_offset(1)
                    Else
                        'single and oos units
                        temp_sill_offset = glass_sill_offset(1) + DO_sill_offset(1)
                    End If
                    temp_side_offset = glass_side_offset(1) + DO_side_offset(1)
                    temp_right_side_offset = glass_right_side_offset(1) + DO_right_side_offset(1)
                    temp_head_offset = glass_head_offset(1) + DO_head_offset(1)
                    DrewDO = True
                End If
            End If

            'setup the DrawRegion according to the subclass purpose: regular or casing (see image)
            If DrewDO Then
                dfPurpose = PrimeFill.Fill
            Else
                dfPurpose = PrimeFill.Sketch
            End If
            Dim oDrw As New DrawRegion(dfPurpose)

            'define the key variables to draw the jamb
            If sFacing = "Left" And f_radius - temp_head_offset <= x_offset + f_width - temp_side_offset Or sFacing = "Right" And f_radius - temp_head_offset <= x_offset + f_width - temp_right_side_offset Then
                ' This runs when the reduced radius does not reach past the far jamb. The head
                ' offset is reset so that f_radius - temp_head_offset equals the distance from the
                ' centre to the far jamb. That keeps the Sqrt argument for Rx at zero, and Rx then
                ' becomes -(y_offset + sill), so the sill-intersection branch is taken.
                If sFacing = "Left" Then
                    'head offset is larger than the Radius, so draw the arc at the largest point of the frame
                    temp_head_offset = f_radius + temp_side_offset - x_offset - f_width   'not really the offset to draw the line, but used to define t/r
                Else
                    temp_head_offset = f_radius + temp_right_side_offset - x_offset - f_width
                End If
            End If

            'find the TR corner of the top segement of the Registration Width / left (right) edge of the floor section
            If sFacing = "Left" Then
                ' TR is the height of the tall jamb (the one nearer the centre) above this layer's
                ' sill. Example: R = 50, x_offset = 10, side = 2, y_offset = 5, sill = 3 gives
                ' Sqrt(2500 - 144) - 8 ≈ 40.54.
                TR = Sqrt((f_radius - temp_head_offset) ^ 2 - (x_offset + temp_right_side_offset) ^ 2) - y_offset - temp_sill_offset

            Else
                TR = Sqrt((f_radius - temp_head_offset) ^ 2 - (x_offset + temp_side_offset) ^ 2) - y_offset - temp_sill_offset
            End If

            'find TL corner for the floor section (where segement intersects sill)
            If sFacing = "Left" Then

                ' Rx is the arc height at the far jamb above the sill. A value of zero or below
                ' means the arc meets the sill before it reaches that jamb.
                Rx = Sqrt((f_radius - temp_head_offset) ^ 2 - (x_offset + f_width - temp_side_offset) ^ 2) - y_offset - temp_sill_offset
            Else

                Rx = Sqrt((f_radius - temp_head_offset) ^ 2 - (x_offset + f_width - temp_right_side_offset) ^ 2) - y_offset - temp_sill_offset
            End If

            ' A positive Rx gives a short far jamb and full width. Otherwise the width ends where
            ' the arc crosses the sill line.
            If Rx > 0 Then
                DOWidth = f_width - temp_side_offset - temp_right_side_offset
            Else
                If sFacing = "Left" Then
                    ' Example: R = 100 with every offset 0 gives a width of 100.
                    DOWidth = Sqrt((f_radius - temp_head_offset) ^ 2 - (y_offset + temp_sill_offset) ^ 2) - x_offset - temp_right_side_offset
                Else
                    DOWidth = Sqrt((f_radius - temp_head_offset) ^ 2 - (y_offset + temp_sill_offset) ^ 2) - x_offset - temp_side_offset
                End If
            End If
            'calculate the upper left corner of the actual Daylight Opening height / left side edge of Rough Opening
            If sFacing = "Left" Then
                ' A left-facing unit has its tall jamb on the right, so the width is measured
                ' leftwards from the right edge.
                DOx = x + f_width - temp_right_side_offset - DOWidth
            Else
                DOx = x + temp_side_offset
            End If
            DOy = y + temp_sill_offset

            'space holders for segments that will make up the frame shape
            Dim Theta2, Theta1 As Double

            'calculate the Arc start and finish angles 
            'The unique Eyebrow shape has two possible orientations
            If sFacing = "Left" Then
                ' The angles are in radians, as Acos and Asin return them. The tall jamb lies
                ' nearer the centre, so the sweep Theta2 - Theta1 is positive for both facings.
                ' Each Acos or Asin argument must stay within [-1, 1].
                Theta1 = PI - Acos((x_offset + temp_right_side_offset) / (f_radius - temp_head_offset))   'first angle will always be here
                If Rx > 0 Then
                    Theta2 = PI - Acos((x_offset + f_width - temp_side_offset) / (f_radius - temp_head_offset))
                Else
                    Theta2 = PI - Asin((y_offset + temp_sill_offset) / (f_radius - temp_head_offset))
                End If
            Else
                If Rx > 0 Then
                    Theta1 = Acos((x_offset + f_width - temp_right_side_offset) / (f_radius - temp_head_offset))
                Else
                    Theta1 = Asin((y_offset + temp_sill_offset) / (f_radius - temp_head_offset))
                End If
                Theta2 = Acos((x_offset + temp_side_offset) / (f_radius - temp_head_offset))  'second angle will always be here
            End If


            ' DrewDO is tested first because DrewGlass is also still true on the daylight opening
            ' pass.
            If DrewDO Then 'Was just drawing the Daylight opening
                If Operation = "Double Hung" Then
                    ' The lower sash daylight opening is a plain rectangle inset from the lower
                    ' glass by the index 0 DO offsets.
                    oGlass2.DOStartX = x + glass_side_offset(0) + DO_side_offset(0)
                    oGlass2.DOStartY = y + glass_sill_offset(0) + DO_sill_offset(0)
                    oGlass2.DOWidth = f_width - glass_side_offset(0) - glass_right_side_offset(0) - DO_side_offset(0) - DO_right_side_offset(0)
                    ' The lower sash height is DOProportion less the DO sill and head. For
                    ' example, 30 - 0.5 - 0.5 = 29.
                    oGlass2.DOHeight = DOProportion - DO_sill_offset(0) - DO_head_offset(0)
                    oGlass2.DOSegments.AddLineSegment(oGlass2.DOStartX, oGlass2.DOStartY, oGlass2.DOStartX, oGlass2.DOStartY + oGlass2.DOHeight)
                    oGlass2.DOSegments.AddLineSegment(oGlass2.DOStartX, oGlass2.DOStartY + oGlass2.DOHeight, oGlass2.DOStartX + oGlass2.DOWidth, oGlass2.DOStartY + oGlass2.DOHeight)
                    oGlass2.DOSegments.AddLineSegment(oGlass2.DOStartX + oGlass2.DOWidth, oGlass2.DOStartY + oGlass2.DOHeight, oGlass2.DOStartX + oGlass2.DOWidth, oGlass2.DOStartY)
                    oGlass2.DOSegments.AddLineSegment(oGlass2.DOStartX + oGlass2.DOWidth, oGlass2.DOStartY, oGlass2.DOStartX, oGlass2.DOStartY)
                End If
                oGlass.DOStartX = DOx
                oGlass.DOStartY = DOy
                oGlass.DOWidth = DOWidth
                If Operation = "Double Hung" Then
                    ' The height of the arched pane is whatever remains of the frame height. For
                    ' example, 80 - 2 - 30 - 1.5 - 1 - 2 - 0.5 - 0.5 = 42.5. A single uses the
                    ' tall jamb height instead.
                    oGlass.DOHeight = f_height - glass_sill_offset(0) - DOProportion - glass_head_offset(0) - glass_sill_offset(1) - glass_head_offset(1) - DO_sill_offset(1) - DO_head_offset(1)
                Else
                    oGlass.DOHeight = TR
                End If

            ElseIf DrewGlass Then
                If Operation = "Double Hung" Then
                    ' The lower sash glass is a rectangle DOProportion high. It is stored as four
                    ' segments forming a closed loop that ends at its start corner.
                    oGlass2.StartX = x + glass_side_offset(0)
                    oGlass2.StartY = y + glass_sill_offset(0)
                    oGlass2.Width = f_width - glass_side_offset(0) - glass_right_side_offset(0)
                    oGlass2.Height = DOProportion
                    oGlass2.GlassSegments.AddLineSegment(oGlass2.StartX, oGlass2.StartY, oGlass2.StartX, oGlass2.StartY + oGlass2.Height)
                    oGlass2.GlassSegments.AddLineSegment(oGlass2.StartX, oGlass2.StartY + oGlass2.Height, oGlass2.StartX + oGlass2.Width, oGlass2.StartY + oGlass2.Height)
                    oGlass2.GlassSegments.AddLineSegment(oGlass2.StartX + oGlass2.Width, oGlass2.StartY + oGlass2.Height, oGlass2.StartX + oGlass2.Width, oGlass2.StartY)
                    oGlass2.GlassSegments.AddLineSegment(oGlass2.StartX + oGlass2.Width, oGlass2.StartY, oGlass2.StartX, oGlass2.StartY)
                End If

                oGlass.StartX = DOx
                oGlass.StartY = DOy
                oGlass.Width = DOWidth
                If Operation = "Double Hung" Then
                    oGlass.Height = f_height - glass_sill_offset(0) - DOProportion - glass_head_offset(0) - glass_sill_offset(1) - glass_head_offset(1)
                Else
                    oGlass.Height = TR
                End If
            End If

            'Make the drawregion for this layer's outline
            If sFacing = "Left" Then
                ' The segments are recorded in outline order: short jamb (only when Rx > 0), arc,
                ' tall jamb, then sill back to the start.
                If Rx > 0 Then
                    oDrw.AddLine(DOx, DOy, DOx, DOy + Rx)
                    If DrewDO Then
                        oGlass.DOSegments.AddLineSegment(DOx, DOy, DOx, DOy + Rx)
                    ElseIf DrewGlass Then
                        oGlass.GlassSegments.AddLineSegment(DOx, DOy, DOx, DOy + Rx)
                    End If

                End If
                ' The arc centre lies to the right of the unit for Facing "Left".
                oDrw.AddArc(x + f_width + x_offset, y - y_offset, f_radius - temp_head_offset, Theta1, Theta2 - Theta1)    'passes left on center of X-offset and top on center of Y-offset
                If DrewDO Then
                    oGlass.DOSegments.AddRadiusSegment(f_radius - temp_head_offset, x + f_width + x_offset, y - y_offset, Theta1, Theta2 - Theta1)
                ElseIf DrewGlass Then
                    oGlass.GlassSegments.AddRadiusSegment(f_radius - temp_head_offset, x + f_width + x_offset, y - y_offset, Theta1, Theta2 - Theta1)
                End If
                oDrw.AddLine(DOx + DOWidth, DOy + TR, DOx + DOWidth, DOy)
                If DrewDO Then
                    oGlass.DOSegments.AddLineSegment(DOx + DOWidth, DOy + TR, DOx + DOWidth, DOy)
                ElseIf DrewGlass Then
                    oGlass.GlassSegments.AddLineSegment(DOx + DOWidth, DOy + TR, DOx + DOWidth, DOy)
                End If
                oDrw.AddLine(DOx + DOWidth, DOy, DOx, DOy)
                If DrewDO Then
                    oGlass.DOSegments.AddLineSegment(DOx + DOWidth, DOy, DOx, DOy)
                ElseIf DrewGlass Then
                    oGlass.GlassSegments.AddLineSegment(DOx + DOWidth, DOy, DOx, DOy)
                End If
            Else
                ' This is the mirror image: tall jamb, arc, short jamb (only when Rx > 0), then
                ' sill.
                oDrw.AddLine(DOx, DOy, DOx, DOy + TR)
                If DrewDO Then
                    oGlass.DOSegments.AddLineSegment(DOx, DOy, DOx, DOy + TR)
                ElseIf DrewGlass Then
                    oGlass.GlassSegments.AddLineSegment(DOx, DOy, DOx, DOy + TR)
                End If
                ' The arc centre lies to the left of the unit for any facing other than "Left".
                oDrw.AddArc(x - x_offset, y - y_offset, f_radius - temp_head_offset, Theta1, Theta2 - Theta1)    'passes left on center of X-offset and top on center of Y-offset
                If DrewDO Then
                    oGlass.DOSegments.AddRadiusSegment(f_radius - temp_head_offset, x - x_offset, y - y_offset, Theta1, Theta2 - Theta1)
                ElseIf DrewGlass Then
                    oGlass.GlassSegments.AddRadiusSegment(f_radius - temp_head_offset, x - x_offset, y - y_offset, Theta1, Theta2 - Theta1)
                End If
                If Rx > 0 Then
                    oDrw.AddLine(DOx + DOWidth, DOy + Rx, DOx + DOWidth, DOy)
                    If DrewDO Then
                        oGlass.DOSegments.AddLineSegment(DOx + DOWidth, DOy + Rx, DOx + DOWidth, DOy)
                    ElseIf DrewGlass Then
                        oGlass.GlassSegments.AddLineSegment(DOx + DOWidth, DOy + Rx, DOx + DOWidth, DOy)
                    End If
                End If
                oDrw.AddLine(DOx + DOWidth, DOy, DOx, DOy)
                If DrewDO Then
                    oGlass.DOSegments.AddLineSegment(DOx + DOWidth, DOy, DOx, DOy)
                ElseIf DrewGlass Then
                    oGlass.GlassSegments.AddLineSegment(DOx + DOWidth, DOy, DOx, DOy)
                End If

            End If

            'Define the layer type and add the primes to this drawregion.
            'Primary Layers
            If count = 0 Then
                'New primary level: frame sills
                sLayer = "Outside Frame"
            Else
                ' Count is 0 only on the un-offset outside frame pass.
                If DrewGlass Then
                    If DrewDO Then
                        sLayer = "Daylight Opening"
                    Else
                        sLayer = "Glass"
                    End If
                Else
                    sLayer = "Additional Detail"
                End If
            End If
            Dim nLayer As New DorroTo.RenderControl.Primes.LayerContainer(sLayer)
            nLayer.AddPrime(oDrw)

            ' The lower sash rectangle goes into the same layer as the arched pane, with the same
            ' fill as that layer. Its segments are all lines, which is why they are iterated as
            ' LineSegment.
            If Operation = "Double Hung" Then
                If DrewDO Then
                    oDrw = New DrawRegion(PrimeFill.Fill)
                    Dim oSeg As LineSegment
                    For Each oSeg In oGlass2.DOSegments
                        oDrw.AddLine(oSeg.StartX, oSeg.StartY, oSeg.EndX, oSeg.EndY)
                    Next
                    nLayer.AddPrime(oDrw)
                ElseIf DrewGlass Then
                    oDrw = New DrawRegion(PrimeFill.Sketch)
                    Dim oSeg As LineSegment
                    For Each oSeg In oGlass2.GlassSegments
                        oDrw.AddLine(oSeg.StartX, oSeg.StartY, oSeg.EndX, oSeg.EndY)
                    Next
                    nLayer.AddPrime(oDrw)
                End If
            End If

            oALLayers.Add(nLayer)

            count += 1

            ' The daylight opening pass is always the last one, so every unit yields at least a
            ' glass layer and a daylight opening layer.
            If DrewDO Then
                typDraw = False

                ' The lower sash is added before the upper one, which gives the index 0 (lower) /
                ' 1 (upper) order that a redraw reads back.
                If NewUnit Then
                    'Glass Layers
                    If Operation = "Double Hung" Then
                        glass.Add(oGlass2)
                    End If
                    glass.Add(oGlass)
                End If
            End If


        End While

        'Draw the Jack lines
        Dim x1(2), y1(2), RunBit, ExtraBit As Single
        ' After the loop, DOx, DOy, DOWidth, TR and Rx hold the daylight opening values, so the
        ' operation lines are drawn on that outline. Whichever facing applies, RunBit is the left
        ' jamb height and ExtraBit is the right jamb height.
        If sFacing = "Left" Then
            RunBit = Rx
            ExtraBit = TR
        Else
            RunBit = TR
            ExtraBit = Rx
        End If
        If InStr(Operation, "L") > 0 Then
            'jack lines on left side
            x1(0) = DOx + DOWidth
            y1(0) = DOy
            x1(1) = DOx
            ' The apex sits on the left jamb at half the right jamb height, capped at the left
            ' jamb's own height.
            If ExtraBit / 2 < RunBit Then
                y1(1) = DOy + ExtraBit / 2
            Else
                y1(1) = DOy + RunBit
            End If
            x1(2) = DOx + DOWidth
            y1(2) = DOy + ExtraBit
        ElseIf InStr(Operation, "R") > 0 Then
            'jack lines on right side
            x1(0) = DOx
            y1(0) = DOy
            x1(1) = DOx + DOWidth
            ' The apex sits on the right jamb at half the left jamb height, capped at the right
            ' jamb's own height.
            If RunBit / 2 < ExtraBit Then
                y1(1) = DOy + RunBit / 2
            Else
                y1(1) = DOy + ExtraBit
            End If
            x1(2) = DOx
            y1(2) = DOy + RunBit
        End If

        ' x1(0) stays 0 unless Operation contains "L" or "R", so no "Operation" layer is added in
        ' that case.
        If x1(0) > 0 Then

            Dim nLayer4 As New DorroTo.RenderControl.Primes.LayerContainer("Operation")

            nLayer4.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(x1(0), y1(0), x1(1), y1(1), 0, Color.White, 1))
            nLayer4.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(x1(1), y1(1), x1(2), y1(2), 0, Color.White, 1))
            oALLayers.Add(nLayer4)
        End If

        Return oALReturn
    End Function
End Class
