' Builds the drawing of a four-panel sliding unit from the named parameters in m_AL and appends
' the layers to the caller's oALLayers. DrawMeLayers first reads the frame colour, frame size,
' proportion type and per-panel offsets. It then works out a glass rectangle and a
' daylight-opening rectangle for each of the four panels, left to right. It emits frame, detail,
' glass, daylight, pattern, arrow and text layers in that order. It also fills or refreshes the
' shared Me.glass list with one Glass record per panel. DrawRectangleRegen and DrawArrow build the
' closed regions; the AddText helpers wrap text in a dimension-line primitive.
Imports System.Drawing

Public Class QuadSlider
    Inherits Parametric


    ''' <summary>
    ''' Callers get the drawing through oALLayers, which is appended to in a fixed order. The
    ''' returned oAL is a new list that nothing here adds to. Me.glass is rebuilt when it is missing
    ''' or empty; otherwise its first four entries are updated in place.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oAL As New ArrayList
        Dim CreateGlasses As Boolean

        ' CreateGlasses decides, once for the whole call, whether the panel loop adds new Glass
        ' objects or rewrites existing ones. Reuse keeps the same Glass instances across redraws
        ' when the list is already filled.
        If IsNothing(Me.glass) Then
            glass = New GlassList()
            CreateGlasses = True
        Else
            If glass.Count > 0 Then
                CreateGlasses = False
            Else
                CreateGlasses = True
            End If
        End If


        Dim sOperation As String
        Dim sAdditionalText As String = ""

        Dim TextSize As Integer
        TextSize = 100

        Dim oFrameLayer As DorroTo.RenderControl.Primes.LayerContainer
        Dim oGlass1, oGlass2, oGlass3, oGlass4 As DorroTo.RenderControl.Primes.LayerContainer
        Dim oDO1, oDO2, oDO3, oDO4 As DorroTo.RenderControl.Primes.LayerContainer
        Dim oTextLayer As DorroTo.RenderControl.Primes.LayerContainer

        Dim oFrameColor As Color
        Dim strFrameColor As String
        ' White is the default and is kept when BaseColor is absent or names a colour not listed
        ' below.
        oFrameColor = Color.White

        If Not m_AL("BaseColor") Is Nothing Then
            ' The name is upper-cased, so "Tan", "tan" and "TAN" all match the same case.
            strFrameColor = m_AL("BaseColor").sB.ToString.ToUpper
            Select Case strFrameColor
                Case "CREAM"
                    oFrameColor = Color.Ivory
                Case "TAN"
                    oFrameColor = Color.FromArgb(183, 174, 159)
                Case "KAKI"
                    oFrameColor = Color.FromArgb(169, 159, 147)
                Case "COMMERCIALBROWN"
                    oFrameColor = Color.FromArgb(96, 90, 83)
                Case "BLACK"
                    oFrameColor = Color.Black
            End Select
        End If

        Dim dFrameWidth As Single
        Dim dFrameHeight As Single
        ' Frame size and start point are read without a null check, so these keys are expected to
        ' be present on every drawing.
        dFrameWidth = m_AL("Frame Width").f
        dFrameHeight = m_AL("Frame Height").f

        If Not CType(m_AL("Operation"), ALData) Is Nothing Then
            sOperation = CType(m_AL("Operation"), ALData).sB
        End If
        If Not m_AL("ADDDISPLAYTEXT") Is Nothing Then
            sAdditionalText = m_AL("ADDDISPLAYTEXT").sB
        End If
        Dim dStartX As Single

        Dim sProportionType As String = ""
        If Not m_AL("Proportion Type") Is Nothing Then
            sProportionType = m_AL("Proportion Type").sB
        End If
        Dim dStartY As Single

        dStartX = m_AL("StartX").f
        dStartY = m_AL("StartY").f

        Dim x, y, dVisWidth, dVisHeight, dOpWidth As Single
        Dim dDetailX, dDetailY, dDetailWidth, dDetailHeight As Single
        Dim dGlassLeftSideOffset, dGlassRightSideOffset As Single
        Dim j As Integer

        'each array holds one value per panel, from left to right
        'glass offsets are from the frame, daylight opening offsets are from the glass
        Dim dGlassSillOffsets(3) As Single
        Dim dGlassLeftOffsets(3) As Single
        Dim dGlassRightOffsets(3) As Single
        Dim dGlassHeadOffsets(3) As Single
        Dim dDOSillOffsets(3) As Single
        Dim dDOLeftOffsets(3) As Single
        Dim dDORightOffsets(3) As Single
        Dim dDOHeadOffsets(3) As Single

        ' Index 0 is the left panel, whose outer side meets the frame and whose right edge meets
        ' an interlock. Index 3 mirrors it on the right, and indexes 1 and 2 have interlocks on
        ' both sides.
        dGlassSillOffsets(0) = m_AL("Glass Left Sill Offset").f
        dGlassLeftOffsets(0) = m_AL("Glass Left Side Offset").f
        dGlassRightOffsets(0) = m_AL("Glass Left Interlock Offset").f
        dGlassHeadOffsets(0) = m_AL("Glass Left Head Offset").f
        dDOSillOffsets(0) = m_AL("Daylight Opening Left Sill Offset from Glass").f
        dDOLeftOffsets(0) = m_AL("Daylight Opening Left Side Offset from Glass").f
        dDORightOffsets(0) = m_AL("Daylight Opening Left Interlock Offset from Glass").f
        dDOHeadOffsets(0) = m_AL("Daylight Opening Left Head Offset from Glass").f

        dGlassSillOffsets(1) = m_AL("Glass Left-Center Sill Offset").f
        dGlassLeftOffsets(1) = m_AL("Glass Left-Center Left Interlock Offset").f
        dGlassRightOffsets(1) = m_AL("Glass Left-Center Right Interlock Offset").f
        dGlassHeadOffsets(1) = m_AL("Glass Left-Center Head Offset").f
        dDOSillOffsets(1) = m_AL("Daylight Opening Left-Center Sill Offset from Glass").f
        dDOLeftOffsets(1) = m_AL("Daylight Opening Left-Center Left Interlock Offset from Glass").f
        dDORightOffsets(1) = m_AL("Daylight Opening Left-Center Right Interlock Offset from Glass").f
        dDOHeadOffsets(1) = m_AL("Daylight Opening Left-Center Head Offset from Glass").f

        dGlassSillOffsets(2) = m_AL("Glass Right-Center Sill Offset").f
        dGlassLeftOffsets(2) = m_AL("Glass Right-Center Left Interlock Offset").f
        dGlassRightOffsets(2) = m_AL("Glass Right-Center Right Interlock Offset").f
        dGlassHeadOffsets(2) = m_AL("Glass Right-Center Head Offset").f
        dDOSillOffsets(2) = m_AL("Daylight Opening Right-Center Sill Offset from Glass").f
        dDOLeftOffsets(2) = m_AL("Daylight Opening Right-Center Left Interlock Offset from Glass").f
        dDORightOffsets(2) = m_AL("Daylight Opening Right-Center Right Interlock Offset from Glass").f
        dDOHeadOffsets(2) = m_AL("Daylight Opening Right-Center Head Offset from Glass").f

        dGlassSillOffsets(3) = m_AL("Glass Right Sill Offset").f
        dGlassLeftOffsets(3) = m_AL("Glass Right Interlock Offset").f
        dGlassRightOffsets(3) = m_AL("Glass Right Side Offset").f
        dGlassHeadOffsets(3) = m_AL("Glass Right Head Offset").f
        dDOSillOffsets(3) = m_AL("Daylight Opening Right Sill Offset from Glass").f
        dDOLeftOffsets(3) = m_AL("Daylight Opening Right Interlock Offset from Glass").f
        dDORightOffsets(3) = m_AL("Daylight Opening Right Side Offset from Glass").f
        dDOHeadOffsets(3) = m_AL("Daylight Opening Right Head Offset from Glass").f


        ' This block sets the widths that place the panels across the frame. dGlassLeftSideOffset
        ' and dGlassRightSideOffset are the widths of the two outer panel zones, and dOpWidth is
        ' the width of each of the two centre zones. If the type contains none of the tested
        ' words, all three stay 0 and every panel edge collapses onto the frame edges.
        If InStr(sProportionType, "Proportion") > 0 Then
            ' Flanker mode takes the outer widths directly and splits what remains between the two
            ' centre zones. With a frame width of 120 and left and right proportions of 30,
            ' dOpWidth is (120-30-30)/2 = 30.
            If InStr(sProportionType, "Flanker") > 0 Then
                'fixed flankers
                dGlassLeftSideOffset = m_AL("Left Proportion").f
                dGlassRightSideOffset = m_AL("Right Proportion").f
                dOpWidth = (dFrameWidth - dGlassLeftSideOffset - dGlassRightSideOffset) / 2
            Else
                'whole is op
                dOpWidth = m_AL("Center Proportion").f / 2
                dGlassLeftSideOffset = (dFrameWidth - dOpWidth * 2) / 2
                dGlassRightSideOffset = dGlassLeftSideOffset
            End If
        ElseIf InStr(sProportionType, "Glass Width") > 0 Then
            ' Glass Width mode treats Proportion as a visible glass width and adds the left
            ' panel's two glass offsets to get the outer zone width. For example, 1 + 28 + 1 = 30.
            ' The right zone is set to the same width, so the two outer zones are always equal
            ' here.
            dGlassLeftSideOffset = dGlassLeftOffsets(0) + m_AL("Proportion").f + dGlassRightOffsets(0)
            dGlassRightSideOffset = dGlassLeftSideOffset
            dOpWidth = (dFrameWidth - dGlassLeftSideOffset - dGlassRightSideOffset) / 2
        End If

        ' In each pair, "In" holds the lower X and Y corner and "Out" holds the upper one. Each
        ' panel is therefore the rectangle from (InVX, InVY) to (OutVX, OutVY).
        Dim dGlassInVX(3) As Single 'interior verts of glass
        Dim dGlassInVY(3) As Single
        Dim dGlassOutVX(3) As Single 'outside verts of glass
        Dim dGlassOutVY(3) As Single
        Dim dDaylightInVX(3) As Single 'interior verts of DO
        Dim dDaylightInVY(3) As Single
        Dim dDaylightOutVX(3) As Single 'outside verts of DO
        Dim dDaylightOutVY(3) As Single

        ' Each zone is shrunk by its panel's offsets: side or interlock offsets horizontally, the
        ' sill offset from StartY and the head offset from the top of the frame. With StartX 0,
        ' zones of 30 and all offsets 1, the glass spans X 1-29, 31-59, 61-89 and 91-119.
        dGlassInVX(0) = dStartX + dGlassLeftOffsets(0)
        dGlassInVY(0) = dStartY + dGlassSillOffsets(0)
        dGlassOutVX(0) = dStartX + dGlassLeftSideOffset - dGlassRightOffsets(0)
        dGlassOutVY(0) = dStartY + dFrameHeight - dGlassHeadOffsets(0)

        ' Adding back the left panel's interlock offset returns to the zone boundary at StartX +
        ' dGlassLeftSideOffset. From there, this panel's own left offset is applied.
        dGlassInVX(1) = dGlassOutVX(0) + dGlassRightOffsets(0) + dGlassLeftOffsets(1)
        dGlassInVY(1) = dStartY + dGlassSillOffsets(1)
        dGlassOutVX(1) = dStartX + dGlassLeftSideOffset + dOpWidth - dGlassRightOffsets(1)
        dGlassOutVY(1) = dStartY + dFrameHeight - dGlassHeadOffsets(1)

        dGlassInVX(2) = dGlassOutVX(1) + dGlassRightOffsets(1) + dGlassLeftOffsets(2)
        dGlassInVY(2) = dStartY + dGlassSillOffsets(2)
        dGlassOutVX(2) = dStartX + dGlassLeftSideOffset + dOpWidth * 2 - dGlassRightOffsets(2)
        dGlassOutVY(2) = dStartY + dFrameHeight - dGlassHeadOffsets(2)

        ' The right panel is measured back from the right frame edge, so it stays aligned to that
        ' edge whatever the centre widths are.
        dGlassInVX(3) = dStartX + dFrameWidth - dGlassRightSideOffset + dGlassLeftOffsets(3)
        dGlassInVY(3) = dStartY + dGlassSillOffsets(3)
        dGlassOutVX(3) = dStartX + dFrameWidth - dGlassRightOffsets(3)
        dGlassOutVY(3) = dStartY + dFrameHeight - dGlassHeadOffsets(3)


        Dim i As Integer
        ' The daylight opening is the glass rectangle shrunk inward by the panel's four "from
        ' Glass" offsets. It must be computed after all glass corners, because the detail and
        ' arrow code below reads it.
        For i = 0 To UBound(dGlassInVX)
            dDaylightInVX(i) = dGlassInVX(i) + dDOLeftOffsets(i)
            dDaylightInVY(i) = dGlassInVY(i) + dDOSillOffsets(i)
            dDaylightOutVX(i) = dGlassOutVX(i) - dDORightOffsets(i)
            dDaylightOutVY(i) = dGlassOutVY(i) - dDOHeadOffsets(i)
        Next

        'draw static frame
        'draw frame
        oFrameLayer = New DorroTo.RenderControl.Primes.LayerContainer("Outside Frame")
        ' The outer frame is a single filled rectangle covering the whole frame area in the frame
        ' colour.
        oFrameLayer.AddPrime(DrawRectangleRegen(0, dStartX, dStartY, dFrameWidth, dFrameHeight, oFrameColor))
        oALLayers.Add(oFrameLayer)

        'assign frame value to glass and add to layer
        oFrameLayer = New DorroTo.RenderControl.Primes.LayerContainer("Inside Of Frame")
        ' Additional details are numbered from 1, and the loop stops at the first number whose
        ' Type key is missing. A gap in the numbering therefore hides every later detail. All
        ' details share the "Inside Of Frame" layer.
        i = 1
        While Not IsNothing(m_AL("Additional Detail " & i & " Type"))
            ' A Frame detail is the frame rectangle inset by Side Offset on both left and right,
            ' Sill Offset at the bottom and Head Offset at the top. It also leaves y and
            ' dVisHeight set, and later interlock lines reuse those values as their vertical
            ' extent.
            If InStr(m_AL("Additional Detail " & i & " Type").sB, "Frame") > 0 Then
                x = dStartX + m_AL("Additional Detail " & i & " Side Offset").f
                y = dStartY + m_AL("Additional Detail " & i & " Sill Offset").f
                dVisWidth = dStartX + dFrameWidth - m_AL("Additional Detail " & i & " Side Offset").f
                dVisHeight = dStartY + dFrameHeight - m_AL("Additional Detail " & i & " Head Offset").f
                oFrameLayer.AddPrime(DrawRectangleRegen(0, x, y, dVisWidth - x, dVisHeight - y, oFrameColor))
            ElseIf InStr(m_AL("Additional Detail " & i & " Type").sB, "Daylight") > 0 Then
                ' The type text picks the panel: a "1" selects the left panel and a "2" selects
                ' the left-centre panel. Anything else selects the right-centre panel, so the
                ' right panel is never chosen here.
                If InStr(m_AL("Additional Detail " & i & " Type").sB, "1") > 0 Then
                    j = 0
                ElseIf InStr(m_AL("Additional Detail " & i & " Type").sB, "2") > 0 Then
                    j = 1
                Else
                    j = 2
                End If
                ' A Daylight detail grows the chosen daylight opening outward. Side Offset is
                ' applied to both the left and right edges, Sill Offset below and Head Offset
                ' above.
                dDetailX = dDaylightInVX(j) - m_AL("Additional Detail " & i & " Side Offset").f
                dDetailY = dDaylightInVY(j) - m_AL("Additional Detail " & i & " Sill Offset").f
                dDetailWidth = dDaylightOutVX(j) + m_AL("Additional Detail " & i & " Side Offset").f
                dDetailHeight = dDaylightOutVY(j) + m_AL("Additional Detail " & i & " Head Offset").f
                oFrameLayer.AddPrime(DrawRectangleRegen(0, dDetailX, dDetailY, dDetailWidth - dDetailX, dDetailHeight - dDetailY, oFrameColor))
            Else
                ' Interlock lines run from y to dVisHeight. If no earlier Frame detail in this
                ' loop has set y to a positive value, they span the full frame height from StartY
                ' instead.
                If Not y > 0 Then
                    y = dStartY
                    dVisHeight = y + dFrameHeight
                End If
                ' When a centre-relative offset is given, two white lines are drawn symmetrically
                ' about the middle of the interlock gap. The gap is the space between one panel's
                ' daylight right edge and the next panel's daylight left edge. With edges at 28
                ' and 32 and an offset of 0.5, the lines fall at 30.5 and 29.5.
                If Not m_AL("Additional Detail " & i & " Interlock Offset From Center Of Interlock") Is Nothing Then
                    If InStr(m_AL("Additional Detail " & i & " Type").sB, "1") > 0 Then
                        ' A type containing "1" uses the interlock between the left and
                        ' left-centre panels; any other type uses the one between the two centre
                        ' panels.
                        dDetailX = dDaylightOutVX(0) + (dDaylightInVX(1) - dDaylightOutVX(0)) / 2
                    Else
                        dDetailX = dDaylightOutVX(1) + (dDaylightInVX(2) - dDaylightOutVX(1)) / 2
                    End If
                    dDetailX = dDetailX + m_AL("Additional Detail " & i & " Interlock Offset From Center Of Interlock").f
                    oFrameLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(dDetailX, y, dDetailX, dVisHeight, 0, Color.White, 0))

                    If InStr(m_AL("Additional Detail " & i & " Type").sB, "1") > 0 Then
                        ' The centre is recomputed because dDetailX was moved by the offset above.
                        ' Subtracting the offset from the fresh centre gives the mirrored line.
                        dDetailX = dDaylightOutVX(0) + (dDaylightInVX(1) - dDaylightOutVX(0)) / 2
                    Else
                        dDetailX = dDaylightOutVX(1) + (dDaylightInVX(2) - dDaylightOutVX(1)) / 2
                    End If

                    dDetailX = dDetailX - m_AL("Additional Detail " & i & " Interlock Offset From Center Of Interlock").f
                    oFrameLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(dDetailX, y, dDetailX, dVisHeight, 0, Color.White, 0))
                Else
                    ' Without a centre-relative offset, a single line is placed relative to an
                    ' operating panel's daylight edge. For "1" it is measured right from the left
                    ' panel's daylight right edge; otherwise it is measured left from the
                    ' right-centre panel's daylight left edge.
                    If InStr(m_AL("Additional Detail " & i & " Type").sB, "1") > 0 Then
                        dDetailX = dDaylightOutVX(0) + m_AL("Additional Detail " & i & " Interlock Offset from Operating").f
                    Else
                        dDetailX = dDaylightInVX(2) - m_AL("Additional Detail " & i & " Interlock Offset from Operating").f
                    End If

                    oFrameLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(dDetailX, y, dDetailX, dVisHeight, 0, Color.White, 0))
                End If
            End If
            i = i + 1
        End While
        If Not oFrameLayer Is Nothing Then
            oALLayers.Add(oFrameLayer)
        End If

        'create layers
        oGlass1 = New DorroTo.RenderControl.Primes.LayerContainer("Left Glass")
        oDO1 = New DorroTo.RenderControl.Primes.LayerContainer("Left Daylight Opening")
        oGlass2 = New DorroTo.RenderControl.Primes.LayerContainer("Center Left Glass")
        oDO2 = New DorroTo.RenderControl.Primes.LayerContainer("Center Left Daylight Opening")
        oGlass3 = New DorroTo.RenderControl.Primes.LayerContainer("Center Right Glass")
        oDO3 = New DorroTo.RenderControl.Primes.LayerContainer("Center Right Daylight Opening")
        oGlass4 = New DorroTo.RenderControl.Primes.LayerContainer("Right Glass")
        oDO4 = New DorroTo.RenderControl.Primes.LayerContainer("Right Daylight Opening")
        ' Each pass draws one panel's glass and daylight rectangles into that panel's layers, then
        ' records the same geometry in the matching Glass object.
        For i = 0 To UBound(dGlassInVX)
            Select Case i
                Case 0
                    ' Glass and daylight are drawn with different fill arguments (0 and 2), both
                    ' in the frame colour.
                    oGlass1.AddPrime(DrawRectangleRegen(0, dGlassInVX(i), dGlassInVY(i), dGlassOutVX(i) - dGlassInVX(i), dGlassOutVY(i) - dGlassInVY(i), oFrameColor))
                    oDO1.AddPrime(DrawRectangleRegen(2, dDaylightInVX(i), dDaylightInVY(i), dDaylightOutVX(i) - dDaylightInVX(i), dDaylightOutVY(i) - dDaylightInVY(i), oFrameColor))
                Case 1
                    oGlass2.AddPrime(DrawRectangleRegen(0, dGlassInVX(i), dGlassInVY(i), dGlassOutVX(i) - dGlassInVX(i), dGlassOutVY(i) - dGlassInVY(i), oFrameColor))
                    oDO2.AddPrime(DrawRectangleRegen(2, dDaylightInVX(i), dDaylightInVY(i), dDaylightOutVX(i) - dDaylightInVX(i), dDaylightOutVY(i) - dDaylightInVY(i), oFrameColor))
                Case 2
                    oGlass3.AddPrime(DrawRectangleRegen(0, dGlassInVX(i), dGlassInVY(i), dGlassOutVX(i) - dGlassInVX(i), dGlassOutVY(i) - dGlassInVY(i), oFrameColor))
                    oDO3.AddPrime(DrawRectangleRegen(2, dDaylightInVX(i), dDaylightInVY(i), dDaylightOutVX(i) - dDaylightInVX(i), dDaylightOutVY(i) - dDaylightInVY(i), oFrameColor))
                Case 3
                    oGlass4.AddPrime(DrawRectangleRegen(0, dGlassInVX(i), dGlassInVY(i), dGlassOutVX(i) - dGlassInVX(i), dGlassOutVY(i) - dGlassInVY(i), oFrameColor))
                    oDO4.AddPrime(DrawRectangleRegen(2, dDaylightInVX(i), dDaylightInVY(i), dDaylightOutVX(i) - dDaylightInVX(i), dDaylightOutVY(i) - dDaylightInVY(i), oFrameColor))
            End Select
            Dim oGlassData As Glass
            If CreateGlasses Then
                oGlassData = New Glass
            Else
                ' Reuse assumes Me.glass holds at least four Glass entries, indexed left to right
                ' to match i.
                oGlassData = DirectCast(Me.glass(i), Glass)
            End If
            ' Primitives and both segment lists are cleared first so that a reused Glass gets only
            ' this call's geometry and not an extra copy on each redraw.
            oGlassData.oPC.ClearPrimes()
            oGlassData.GlassSegments.Clear()
            oGlassData.DOSegments.Clear()

            oGlassData.GlassShape = WindowTypes.Rectangle
            oGlassData.StartX = dGlassInVX(i)
            oGlassData.StartY = dGlassInVY(i)
            oGlassData.Width = dGlassOutVX(i) - dGlassInVX(i)
            oGlassData.Height = dGlassOutVY(i) - dGlassInVY(i)
            ' The four segments form a closed loop. It starts at the lower-left corner, goes up
            ' the left edge, across the top, down the right edge and back along the bottom, the
            ' same order DrawRectangleRegen uses.
            oGlassData.GlassSegments.AddLineSegment(dGlassInVX(i), dGlassInVY(i), dGlassInVX(i), dGlassOutVY(i))
            oGlassData.GlassSegments.AddLineSegment(dGlassInVX(i), dGlassOutVY(i), dGlassOutVX(i), dGlassOutVY(i))
            oGlassData.GlassSegments.AddLineSegment(dGlassOutVX(i), dGlassOutVY(i), dGlassOutVX(i), dGlassInVY(i))
            oGlassData.GlassSegments.AddLineSegment(dGlassOutVX(i), dGlassInVY(i), dGlassInVX(i), dGlassInVY(i))

            oGlassData.DOStartX = dDaylightInVX(i)
            oGlassData.DOStartY = dDaylightInVY(i)
            oGlassData.DOWidth = dDaylightOutVX(i) - dDaylightInVX(i)
            oGlassData.DOHeight = dDaylightOutVY(i) - dDaylightInVY(i)
            ' The daylight outline repeats the glass outline pattern using the shrunk daylight
            ' corners.
            oGlassData.DOSegments.AddLineSegment(dDaylightInVX(i), dDaylightInVY(i), dDaylightInVX(i), dDaylightOutVY(i))
            oGlassData.DOSegments.AddLineSegment(dDaylightInVX(i), dDaylightOutVY(i), dDaylightOutVX(i), dDaylightOutVY(i))
            oGlassData.DOSegments.AddLineSegment(dDaylightOutVX(i), dDaylightOutVY(i), dDaylightOutVX(i), dDaylightInVY(i))
            oGlassData.DOSegments.AddLineSegment(dDaylightOutVX(i), dDaylightInVY(i), dDaylightInVX(i), dDaylightInVY(i))
            If CreateGlasses Then
                Me.glass.Add(oGlassData)
            End If
        Next
        ' Glass and daylight layers are added centre-left, centre-right, right and then left, so
        ' the left panel's pair comes last among them.
        If Not oGlass2 Is Nothing Then
            oALLayers.Add(oGlass2)
        End If
        If Not oDO2 Is Nothing Then
            oALLayers.Add(oDO2)
        End If
        If Not oGlass3 Is Nothing Then
            oALLayers.Add(oGlass3)
        End If
        If Not oDO3 Is Nothing Then
            oALLayers.Add(oDO3)
        End If
        If Not oGlass4 Is Nothing Then
            oALLayers.Add(oGlass4)
        End If
        If Not oDO4 Is Nothing Then
            oALLayers.Add(oDO4)
        End If
        If Not oGlass1 Is Nothing Then
            oALLayers.Add(oGlass1)
        End If
        If Not oDO1 Is Nothing Then
            oALLayers.Add(oDO1)
        End If

        'Draw Pattern Windows if Any
        For i = 0 To UBound(dGlassInVX)
            If Not IsNothing(m_AL("Pattern Image Name")) Then
                Dim oPictureRegion As DorroTo.RenderControl.Primes.DrawRegion
                oPictureRegion = New DorroTo.RenderControl.Primes.DrawRegion()

                oPictureRegion.AddLine(dGlassInVX(i), dGlassInVY(i), dGlassInVX(i), dGlassOutVY(i))
                oPictureRegion.AddLine(dGlassInVX(i), dGlassOutVY(i), dGlassOutVX(i), dGlassOutVY(i))
                oPictureRegion.AddLine(dGlassOutVX(i), dGlassOutVY(i), dGlassOutVX(i), dGlassInVY(i))
                oPictureRegion.AddLine(dGlassOutVX(i), dGlassInVY(i), dGlassInVX(i), dGlassInVY(i))
                oPictureRegion.SetImage(m_AL("Pattern Image Name").sB)


                Dim oPatternLayer As New DorroTo.RenderControl.Primes.LayerContainer
                Select Case i
                    Case 0
                        oPatternLayer.sLayerName = "Left Pattern Images"
                    Case 1
                        oPatternLayer.sLayerName = "Center Pattern Images"
                    Case 2
                        oPatternLayer.sLayerName = "Center Right Pattern Images"
                    Case 3
                        oPatternLayer.sLayerName = "Right Pattern Images"
                End Select
                oPatternLayer.AddPrime(oPictureRegion)
                oALLayers.Add(oPatternLayer)

            End If
        Next

        'add layer for arrow for sash 2 and 3
        oFrameLayer = New DorroTo.RenderControl.Primes.LayerContainer("Operation")
        ' Jamb arrows go on the two outer panels only: a right-pointing arrow on the left panel
        ' and a left-pointing arrow on the right panel. Either parameter set to "JAMB ARROWS" (any
        ' case) turns them on.
        If Not m_AL("2PLUS2 Operation") Is Nothing Then
            Select Case m_AL("2PLUS2 Operation").sB.ToString.ToUpper
                Case "JAMB ARROWS"
                    oFrameLayer.AddPrime(DrawArrow(3, dDaylightInVX(0), dDaylightInVY(0), dDaylightOutVX(0) - dDaylightInVX(0), dDaylightOutVY(0) - dDaylightInVY(0), "Right"))
                    oFrameLayer.AddPrime(DrawArrow(3, dDaylightInVX(3), dDaylightInVY(3), dDaylightOutVX(3) - dDaylightInVX(3), dDaylightOutVY(3) - dDaylightInVY(3), "Left"))
            End Select
        End If
        Dim bColor As Boolean = False

        If Not m_AL("Luma Operation") Is Nothing Then
            Select Case m_AL("Luma Operation").sB.ToString.ToUpper
                Case "JAMB ARROWS"
                    oFrameLayer.AddPrime(DrawArrow(3, dDaylightInVX(0), dDaylightInVY(0), dDaylightOutVX(0) - dDaylightInVX(0), dDaylightOutVY(0) - dDaylightInVY(0), "Right"))
                    oFrameLayer.AddPrime(DrawArrow(3, dDaylightInVX(3), dDaylightInVY(3), dDaylightOutVX(3) - dDaylightInVX(3), dDaylightOutVY(3) - dDaylightInVY(3), "Left"))
            End Select
        End If

        ' The two centre panels always get arrows, pointing away from each other: left on the
        ' left-centre panel and right on the right-centre panel.
        oFrameLayer.AddPrime(DrawArrow(3, dDaylightInVX(1), dDaylightInVY(1), dDaylightOutVX(1) - dDaylightInVX(1), dDaylightOutVY(1) - dDaylightInVY(1), "Left"))
        oFrameLayer.AddPrime(DrawArrow(3, dDaylightInVX(2), dDaylightInVY(2), dDaylightOutVX(2) - dDaylightInVX(2), dDaylightOutVY(2) - dDaylightInVY(2), "Right"))

        If Not oFrameLayer Is Nothing Then
            oALLayers.Add(oFrameLayer)
        End If

        'add layer 
        'creates a new layer and adds the text
        oTextLayer = New DorroTo.RenderControl.Primes.LayerContainer("Text Overlay")
        ' The caption sits in a band just above the frame height, from 0 to the frame width in X.
        ' Its layer is only added when the frame has a positive size and there is text to show.
        If dFrameHeight > 0 And dFrameWidth > 0 AndAlso sAdditionalText <> "" Then
            AddTextWithFontStyle(0, dFrameHeight + 5, dFrameWidth, dFrameHeight + 10, sAdditionalText, TextSize, FontStyle.Bold, oTextLayer)
            oALLayers.Add(oTextLayer)
        End If
        Return oAL
    End Function


    ''' <summary>
    ''' Builds a closed rectangular region from a corner and a size, with the given fill argument
    ''' and colour. The edges go up, across the top, down and back along the bottom. A negative
    ''' width or height just mirrors the rectangle about the start corner.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal oFill As DorroTo.RenderControl.Primes.PrimeFill, ByVal RStartX As Single, ByVal RStartY As Single, ByVal RWidth As Single, ByVal RHeight As Single, ByVal BaseColor As Color) As DorroTo.RenderControl.Primes.DrawRegion
        Dim oRect As DorroTo.RenderControl.Primes.DrawRegion
        oRect = New DorroTo.RenderControl.Primes.DrawRegion(oFill)
        oRect.Fill = BaseColor
        oRect.AddLine(RStartX, RStartY, RStartX, RStartY + RHeight)
        oRect.AddLine(RStartX, RStartY + RHeight, RStartX + RWidth, RStartY + RHeight)
        oRect.AddLine(RStartX + RWidth, RStartY + RHeight, RStartX + RWidth, RStartY)
        oRect.AddLine(RStartX + RWidth, RStartY, RStartX, RStartY)

        Return oRect
    End Function


    ''' <summary>
    ''' Adds PartCode as a horizontal dimension-line label between the two points, in white Arial at
    ''' a fixed size of 14.
    ''' </summary>
    Private Sub AddText(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal PartCode As String, ByRef x As DorroTo.RenderControl.Primes.LayerContainer)
        x.AddPrime(New DorroTo.RenderControl.Primes.DrawDimensionLine(StartX, StartY, EndX, EndY, 0, PartCode, 14, Color.White, "Arial", 0, DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal, False))
    End Sub

    ''' <summary>
    ''' Same as the overload above but with a caller-chosen text size.
    ''' </summary>
    Private Sub AddText(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal Text As String, ByVal TextSize As Integer, ByRef x As DorroTo.RenderControl.Primes.LayerContainer)
        x.AddPrime(New DorroTo.RenderControl.Primes.DrawDimensionLine(StartX, StartY, EndX, EndY, 0, Text, TextSize, Color.White, "Arial", 0, DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal, False))
    End Sub

    ''' <summary>
    ''' Like the sized overload, but it also passes a font style; DrawMeLayers uses it with
    ''' FontStyle.Bold for the caption.
    ''' </summary>
    Private Sub AddTextWithFontStyle(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal Text As String, ByVal TextSize As Integer, ByVal aFontStyle As FontStyle, ByRef x As DorroTo.RenderControl.Primes.LayerContainer)
        x.AddPrime(New DorroTo.RenderControl.Primes.DrawDimensionLine(StartX, StartY, EndX, EndY, 0, Text, TextSize, Color.White, "Arial", aFontStyle, DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal, False))
    End Sub


    ''' <summary>
    ''' Returns an arrow outline centred in the given daylight rectangle, with its fill argument
    ''' passed through. The direction string is matched by substring: "Left" contains "L" and takes
    ''' the first branch. "Right" contains none of the tested substrings and takes the final branch,
    ''' which points right.
    ''' </summary>
    Private Function DrawArrow(ByVal oFill As DorroTo.RenderControl.Primes.PrimeFill, ByVal DOStartX As Single, ByVal DOStartY As Single, ByVal DOWidth As Single, ByVal DOHeight As Single, ByVal Direction As String) As DorroTo.RenderControl.Primes.DrawRegion
        Dim oarrow As DorroTo.RenderControl.Primes.DrawRegion
        oarrow = New DorroTo.RenderControl.Primes.DrawRegion(oFill)
        Dim Width, Height, x, y As Single
        ' The arrow is sized to a third of the opening width, with a nominal height of two-thirds
        ' of that width. If this is too tall for a third of the opening height, height is capped
        ' there and width is recomputed at 1.5 times the height. For a 90 by 60 opening, width 30
        ' and height 20 are kept. For a 90 by 30 opening, height becomes 10 and width 15.
        Width = DOWidth * 0.33333334F
        Height = (Width * 2) / 3
        If Height >= DOHeight * 0.33333334F Then
            Height = DOHeight * 0.33333334F
            Width = (Height * 3) / 2
        End If
        ' The arrow is centred horizontally in the opening, and y is its vertical midline. The
        ' outline's vertical extent comes from Width, not Height: the head spans plus or minus
        ' Width/3 and the shaft plus or minus Width/6.
        x = DOStartX + (DOWidth - Width) / 2
        y = DOStartY + DOHeight / 2
        If InStr(Direction, "L") > 0 Then
            ' Left-pointing outline: the tip is at (x, y), the head ends at x + Width/3 and the
            ' shaft runs to x + Width.
            oarrow.AddLine(x, y, x + Width / 3, y + Width / 3)
            oarrow.AddLine(x + Width / 3, y + Width / 3, x + Width / 3, y + Width / 6)
            oarrow.AddLine(x + Width / 3, y + Width / 6, x + Width, y + Width / 6)
            oarrow.AddLine(x + Width, y + Width / 6, x + Width, y - Width / 6)
            oarrow.AddLine(x + Width, y - Width / 6, x + Width / 3, y - Width / 6)
            oarrow.AddLine(x + Width / 3, y - Width / 6, x + Width / 3, y - Width / 3)
            oarrow.AddLine(x + Width / 3, y - Width / 3, x, y)
        ElseIf InStr(Direction, "CL") > 0 Then
            oarrow.AddLine(x, y, x + Width / 3, y + Width / 3)
            oarrow.AddLine(x + Width / 3, y + Width / 3, x + Width / 3, y + Width / 6)
            oarrow.AddLine(x + Width / 3, y + Width / 6, x + Width / 3, y + Width / 6)
            oarrow.AddLine(x + Width * 2 / 3, y - Width / 6, x + Width / 3, y - Width / 6)
            oarrow.AddLine(x + Width / 3, y - Width / 6, x + Width / 3, y - Width / 3)
            oarrow.AddLine(x + Width / 3, y - Width / 3, x, y)
        ElseIf InStr(Direction, "CR") > 0 Then
            oarrow.AddLine(x + Width / 3, y + Width / 6, x + Width / 3, y + Width / 6)
            oarrow.AddLine(x + Width * 2 / 3, y + Width / 6, x + Width * 2 / 3, y + Width / 3)
            oarrow.AddLine(x + Width * 2 / 3, y + Width / 3, x + Width, y)
            oarrow.AddLine(x + Width, y, x + Width * 2 / 3, y - Width / 3)
            oarrow.AddLine(x + Width * 2 / 3, y - Width / 3, x + Width * 2 / 3, y - Width / 6)
            oarrow.AddLine(x + Width * 2 / 3, y - Width / 6, x + Width / 3, y - Width / 6)
        ElseIf InStr(Direction, "Both") > 0 Then
            Dim w As Single = Width / 2
            oarrow.AddLine(x, y, x + Width / 3, y + Width / 3)
            oarrow.AddLine(x + Width / 3, y + Width / 3, x + Width / 3, y + Width / 6)
            oarrow.AddLine(x + w / 3, y + Width / 6, x + Width * 2 / 3, y + Width / 6)
            oarrow.AddLine(x + w, y + Width / 6, x + w, y - Width / 6)
            oarrow.AddLine(x + w, y - Width / 6, x + Width * 2 / 3, y - Width / 6)
            oarrow.AddLine(x + Width / 3, y - Width / 6, x + Width / 3, y - Width / 3)
            oarrow.AddLine(x + Width / 3, y - Width / 3, x, y)
            oarrow.AddLine(x + w, y - Width / 6, x + w, y + Width / 6)

            oarrow.AddLine(x + Width / 1.25, y + Width / 6, x + Width / 2, y + Width / 6)
            oarrow.AddLine(x + Width * 2 / 3, y + Width / 6, x + Width * 2 / 3, y + Width / 3)
            oarrow.AddLine(x + Width * 2 / 3, y + Width / 3, x + Width, y)
            oarrow.AddLine(x + Width, y, x + Width * 2 / 3, y - Width / 3)
            oarrow.AddLine(x + Width * 2 / 3, y - Width / 3, x + Width * 2 / 3, y - Width / 6)
            oarrow.AddLine(x + Width / 2, y - Width / 6, x + Width / 2, y - Width / 6)
        Else
            ' Right-pointing outline: the shaft runs from x to x + 2·Width/3 and the head ends in
            ' a tip at (x + Width, y). With Width 30 that is a shaft to x + 20, a head from y - 10
            ' to y + 10, and the tip at x + 30.
            oarrow.AddLine(x, y - Width / 6, x, y + Width / 6)
            oarrow.AddLine(x, y + Width / 6, x + Width * 2 / 3, y + Width / 6)
            oarrow.AddLine(x + Width * 2 / 3, y + Width / 6, x + Width * 2 / 3, y + Width / 3)
            oarrow.AddLine(x + Width * 2 / 3, y + Width / 3, x + Width, y)
            oarrow.AddLine(x + Width, y, x + Width * 2 / 3, y - Width / 3)
            oarrow.AddLine(x + Width * 2 / 3, y - Width / 3, x + Width * 2 / 3, y - Width / 6)
            oarrow.AddLine(x + Width * 2 / 3, y - Width / 6, x, y - Width / 6)
        End If

        Return oarrow
    End Function
End Class
