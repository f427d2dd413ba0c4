' Draws a sliding-window elevation with three panes (left, center, right) from a keyed parameter
' table and appends the resulting layers to the caller's list. Pane edges are built in a fixed
' order: frame widths from the proportion type, then glass rectangles inset from each pane's
' edges, then daylight openings inset from the glass. The additional-detail loop, the glass and
' daylight layers, the pattern images, the operation marks and the text overlay all read those
' same per-pane coordinate arrays. The inherited glass list holds one Glass per pane; it is built
' on the first draw and refreshed in place on later draws. DrawRectangleRegen and DrawArrow turn
' coordinates into closed DrawRegion outlines.
Imports System.Drawing
Imports DorroTo.RenderControl.Primes


''' <summary>
''' Parametric drawing for a three-pane slider; every dimension comes from the inherited m_AL table,
''' read by key name.
''' </summary>
Public Class TripleSlider
    Inherits Parametric

#Region " Function DrawMeLayers(ByRef oALLayers As ArrayList) "
    ''' <summary>
    ''' Appends layers to oALLayers in a fixed order: outside frame, inside-of-frame details, six
    ''' glass and daylight layers, optional pattern-image layers, operation marks, and an optional
    ''' text overlay. Every required key such as "Frame Width" or "Glass Left Sill Offset" is read
    ''' with no Nothing check, so each must be present in m_AL.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList

        Dim sOption1, AddDisplayText As String
        Dim BaseColor As System.Drawing.Color
        Dim JambWidth, FrameWidth, FrameHeight As Single
        ' Index 0, 1 and 2 are the left, center and right panes. In every pane, the Side array
        ' holds the inset from the pane's left edge and the Intlock array holds the inset from its
        ' right edge.
        Dim AllSideOffsets, StartXs, EndXs, AllHeadOffsets, AllSillOffsets, AllIntlockOffsets, StartYs, EndYs As Single()
        Dim ProportionType As String
        ' Daylight-opening insets measured inward from the glass edges, using the same left-edge
        ' and right-edge layout as the glass arrays.
        Dim AllDayHeadOffsets, AllDaySideOffsets, AllDaySillOffsets, AllDayIntlOff As Single()
        Dim AllDOStartXs, AllDOStartYs, AllDOEndXs, AllDOEndYs As Single()
        Dim NewLayerContainer, frameLayerContainer As LayerContainer
        Dim DetailCt, n As Integer

        Dim TextSize As Integer
        Const SpacingBetweenTextAndFrame As Integer = 5
        ' Widths of the left and right sections of the frame; JambWidth holds the center section's
        ' width.
        Dim Left, Right As Single
        Dim FrameStartX, FrameStartY As Single
        Dim DetailStartX, DetailStartY, DetailEndX, DetailEndY As Single
        Dim DOStartX, DOStartY, DOEndX, DOEndY As Single

        Dim ALLayers As New ArrayList
        ' True when new Glass objects must be created and stored, false when the three existing
        ' ones are refreshed in place.
        Dim DrawCalcs As Boolean

        ' A missing or empty glass list triggers a build. A list that already has entries is
        ' reused, so it must already hold an entry for each of the three panes read below.
        If glass Is Nothing Then
            glass = New GlassList
            DrawCalcs = True
        ElseIf glass.Count > 0 Then
            DrawCalcs = False
        Else
            DrawCalcs = True
        End If

        'AddDisplay text
        AddDisplayText = ""
        ' Point size passed to the bold display-text line drawn below the frame.
        TextSize = 100
        If m_AL("ADDDISPLAYTEXT") IsNot Nothing Then
            AddDisplayText = m_AL("ADDDISPLAYTEXT").sB
        End If

        'Set base color
        '----------------------------------------------------------------
        BaseColor = Color.White
        ' The name is compared in upper case, so "Tan" and "TAN" both match. A missing key or an
        ' unrecognized name leaves the color white.
        If m_AL("BaseColor") IsNot Nothing Then
            Select Case m_AL("BaseColor").sB.ToString.ToUpper
                Case "CREAM"
                    BaseColor = Color.Ivory
                Case "TAN"
                    BaseColor = Color.FromArgb(183, 174, 159)
                Case "KAKI"
                    BaseColor = Color.FromArgb(169, 159, 147)
                Case "COMMERCIALBROWN"
                    BaseColor = Color.FromArgb(96, 90, 83)
                Case "BLACK"
                    BaseColor = Color.Black
            End Select
        End If
        '---------------------------------------------------------------------------

        'Get the required dimensions for this parametric
        FrameWidth = m_AL("Frame Width").f
        FrameHeight = m_AL("Frame Height").f
        If m_AL("Operation") IsNot Nothing Then sOption1 = m_AL("Operation").sB
        ' Without this key ProportionType stays Nothing; InStr then returns 0 for every test
        ' below, so Left, Right and JambWidth all stay 0.
        If m_AL("Proportion Type") IsNot Nothing Then ProportionType = m_AL("Proportion Type").sB

        ' Frame origin; every pane, detail and opening coordinate below is offset from this point.
        FrameStartX = m_AL("StartX").f
        FrameStartY = m_AL("StartY").f

        ' ReDim with an upper bound of 2 gives three elements, one per pane.
        ReDim AllSillOffsets(2)
        ReDim AllSideOffsets(2)
        ReDim AllIntlockOffsets(2)
        ReDim AllHeadOffsets(2)

        ReDim AllDaySillOffsets(2)
        ReDim AllDaySideOffsets(2)
        ReDim AllDayIntlOff(2)
        ReDim AllDayHeadOffsets(2)

        'Glass and daylight opening offsets
        'left
        AllSillOffsets(0) = m_AL("Glass Left Sill Offset").f
        AllSideOffsets(0) = m_AL("Glass Left Side Offset").f
        AllIntlockOffsets(0) = m_AL("Glass Left Interlock Offset").f
        AllHeadOffsets(0) = m_AL("Glass Left Head Offset").f

        AllDaySillOffsets(0) = m_AL("Daylight Opening Left Sill Offset from Glass").f
        AllDaySideOffsets(0) = m_AL("Daylight Opening Left Side Offset from Glass").f
        AllDayIntlOff(0) = m_AL("Daylight Opening Left Interlock Offset from Glass").f
        AllDayHeadOffsets(0) = m_AL("Daylight Opening Left Head Offset from Glass").f

        'Center
        AllSillOffsets(1) = m_AL("Glass Center Sill Offset").f
        ' For the center pane, both edges are interlocks, so its left interlock goes into the
        ' left-edge (Side) slot and its right interlock into the right-edge (Intlock) slot.
        AllSideOffsets(1) = m_AL("Glass Center Left Interlock Offset").f
        AllIntlockOffsets(1) = m_AL("Glass Center Right Interlock Offset").f
        AllHeadOffsets(1) = m_AL("Glass Center Head Offset").f

        AllDaySillOffsets(1) = m_AL("Daylight Opening Center Sill Offset from Glass").f
        AllDaySideOffsets(1) = m_AL("Daylight Opening Center Left Interlock Offset from Glass").f
        AllDayIntlOff(1) = m_AL("Daylight Opening Center Right Interlock Offset from Glass").f
        AllDayHeadOffsets(1) = m_AL("Daylight Opening Center Head Offset from Glass").f

        'Right
        AllSillOffsets(2) = m_AL("Glass Right Sill Offset").f
        ' For the right pane, the left edge is the interlock and the right edge is the frame side,
        ' so the keys swap slots compared with the left pane.
        AllSideOffsets(2) = m_AL("Glass Right Interlock Offset").f
        AllIntlockOffsets(2) = m_AL("Glass Right Side Offset").f
        AllHeadOffsets(2) = m_AL("Glass Right Head Offset").f

        AllDaySillOffsets(2) = m_AL("Daylight Opening Right Sill Offset from Glass").f
        AllDaySideOffsets(2) = m_AL("Daylight Opening Right Interlock Offset from Glass").f
        AllDayIntlOff(2) = m_AL("Daylight Opening Right Side Offset from Glass").f
        AllDayHeadOffsets(2) = m_AL("Daylight Opening Right Head Offset from Glass").f

        'Get frame widths from the proportion type
        If InStr(ProportionType, "Proportion") > 0 Then
            ' "Flanker" takes the left and right widths directly and gives the rest to the center.
            ' For example, FrameWidth 120, Left 30 and Right 40 give JambWidth 50.
            If InStr(ProportionType, "Flanker") > 0 Then
                'There is one center width and 2 flank glass widths
                Left = m_AL("Left Proportion").f
                Right = m_AL("Right Proportion").f
                JambWidth = FrameWidth - Left - Right
            Else
                'There are two center glasses width and a left and right side width
                JambWidth = m_AL("Center Proportion").f
                ' The center width is fixed and the remainder is split evenly. For example,
                ' FrameWidth 120 and Center Proportion 40 give Left = Right = 40.
                Left = (FrameWidth - JambWidth) / 2
                Right = Left
            End If
        ElseIf InStr(ProportionType, "Glass Width") > 0 Then
            ' The section width is the glass width plus the left pane's two insets. For example,
            ' side 1, Proportion 36 and interlock 2 give Left = Right = 39, and JambWidth = 120 -
            ' 78 = 42.
            Left = AllSideOffsets(0) + m_AL("Proportion").f + AllIntlockOffsets(0)
            Right = Left
            JambWidth = FrameWidth - Left - Right
        End If

        ReDim StartXs(2)
        ReDim StartYs(2)
        ReDim EndXs(2)
        ReDim EndYs(2)
        ReDim AllDOStartXs(2)
        ReDim AllDOStartYs(2)
        ReDim AllDOEndXs(2)
        ReDim AllDOEndYs(2)

        'Left
        StartXs(0) = FrameStartX + AllSideOffsets(0)
        StartYs(0) = FrameStartY + AllSillOffsets(0)

        ' The left pane ends at the left section boundary, less its interlock inset. For example,
        ' with FrameStartX 0, Left 40, side 1 and interlock 2, the left glass spans x 1 to 38.
        EndXs(0) = FrameStartX + Left - AllIntlockOffsets(0)
        EndYs(0) = FrameStartY + FrameHeight - AllHeadOffsets(0)

        'Center
        StartXs(1) = EndXs(0) + AllIntlockOffsets(0) + AllSideOffsets(1)
        ' StartXs(1) adds the interlock back, which puts the center pane at FrameStartX + Left +
        ' its own left inset. Continuing the example, that is 40 plus the center's left inset.
        StartYs(1) = FrameStartY + AllSillOffsets(1)

        ' The center pane ends at the right section boundary less its right interlock. With
        ' FrameWidth 120 and Right 40, that is 80 minus the inset.
        EndXs(1) = FrameStartX + FrameWidth - Right - AllIntlockOffsets(1)
        EndYs(1) = FrameStartY + FrameHeight - AllHeadOffsets(1)

        'Right
        StartXs(2) = FrameStartX + FrameWidth - Right + AllSideOffsets(2)
        ' The right pane runs from the right section boundary plus its interlock inset to the
        ' frame's right edge minus its side inset.
        StartYs(2) = FrameStartY + AllSillOffsets(2)

        EndXs(2) = FrameStartX + FrameWidth - AllIntlockOffsets(2)
        EndYs(2) = FrameStartY + FrameHeight - AllHeadOffsets(2)

        'Now figure out the daylight openings
        For DetailCt = 0 To UBound(StartXs)
            AllDOStartXs(DetailCt) = StartXs(DetailCt) + AllDaySideOffsets(DetailCt)
            AllDOStartYs(DetailCt) = StartYs(DetailCt) + AllDaySillOffsets(DetailCt)
            AllDOEndXs(DetailCt) = EndXs(DetailCt) - AllDayIntlOff(DetailCt)
            AllDOEndYs(DetailCt) = EndYs(DetailCt) - AllDayHeadOffsets(DetailCt)
        Next

        'Draw frame----------------------------------------------------------------------------------------------------
        frameLayerContainer = New LayerContainer("Outside Frame")
        ' The outside frame is a plain outline of the whole frame rectangle.
        frameLayerContainer.AddPrime(DrawRectangleRegen(PrimeFill.None, FrameStartX, FrameStartY, FrameWidth, FrameHeight, BaseColor))
        oALLayers.Add(frameLayerContainer)

        'Inside frame
        frameLayerContainer = New LayerContainer("Inside Of Frame")

        ' Additional details are numbered from 1 upward. The loop stops at the first number whose
        ' Type key is missing, so any later numbers after a gap are never read.
        DetailCt = 1
        Do While Not IsNothing(m_AL("Additional Detail " & CStr(DetailCt) & " Type"))
            ' The Type value picks the branch. "Frame" draws an inset rectangle, "Daylight" draws
            ' a rectangle around a pane's opening, and anything else draws interlock lines.
            If InStr(m_AL("Additional Detail " & CStr(DetailCt) & " Type").sB, "Frame") > 0 Then

                'The transom frame
                DetailStartX = FrameStartX + m_AL("Additional Detail " & CStr(DetailCt) & " Side Offset").f
                ' The side offset is applied at both the left and the right of the frame, so the
                ' rectangle is symmetric horizontally. DetailStartY and DetailEndY also persist
                ' into later iterations, where interlock details use them for their vertical
                ' extent.
                DetailStartY = FrameStartY + m_AL("Additional Detail " & CStr(DetailCt) & " Sill Offset").f
                DetailEndX = FrameStartX + FrameWidth - m_AL("Additional Detail " & CStr(DetailCt) & " Side Offset").f
                DetailEndY = FrameStartY + FrameHeight - m_AL("Additional Detail " & CStr(DetailCt) & " Head Offset").f

                '.......................................Frame...........................................
                frameLayerContainer.AddPrime(DrawRectangleRegen(PrimeFill.None, DetailStartX, DetailStartY, DetailEndX - DetailStartX, DetailEndY - DetailStartY, BaseColor))
            ElseIf InStr(m_AL("Additional Detail " & CStr(DetailCt) & " Type").sB, "Daylight") > 0 Then
                '...............................Window drawing to spec information.................
                If InStr(m_AL("Additional Detail " & CStr(DetailCt) & " Type").sB, "1") > 0 Then
                    ' A "1" in the type selects the left pane and a "2" the center pane; any other
                    ' value falls to the right pane.
                    n = 0
                ElseIf InStr(m_AL("Additional Detail " & CStr(DetailCt) & " Type").sB, "2") > 0 Then
                    n = 1
                Else
                    n = 2
                End If
                ' Unlike the frame detail, these offsets grow the daylight opening outward: start
                ' coordinates move down and left, end coordinates move up and right.
                DOStartX = AllDOStartXs(n) - m_AL("Additional Detail " & CStr(DetailCt) & " Side Offset").f
                DOStartY = AllDOStartYs(n) - m_AL("Additional Detail " & CStr(DetailCt) & " Sill Offset").f
                DOEndX = AllDOEndXs(n) + m_AL("Additional Detail " & CStr(DetailCt) & " Side Offset").f
                DOEndY = AllDOEndYs(n) + m_AL("Additional Detail " & CStr(DetailCt) & " Head Offset").f

                frameLayerContainer.AddPrime(DrawRectangleRegen(PrimeFill.None, DOStartX, DOStartY, DOEndX - DOStartX, DOEndY - DOStartY, BaseColor))
            Else
                'The type is based on interlock location, start with horizontal offset
                If Not DetailStartY > 0 Then
                    ' If no earlier frame detail set a positive start height, the interlock lines
                    ' span the full frame height from FrameStartY.
                    DetailStartY = FrameStartY
                    DetailEndY = DetailStartY + FrameHeight
                End If
                Dim XPos As Single
                ' When this key exists, two lines are drawn symmetrically about the midpoint of
                ' the gap between adjacent daylight openings. A "1" in the type uses the
                ' left/center gap; anything else uses the center/right gap.
                If m_AL("Additional Detail " & CStr(DetailCt) & " Interlock Offset From Center Of Interlock") IsNot Nothing Then
                    'Location from middle of jamb
                    If InStr(m_AL("Additional Detail " & CStr(DetailCt) & " Type").sB, "1") > 0 Then
                        'Add to center of jamb0
                        XPos = AllDOEndXs(0) + (AllDOStartXs(1) - AllDOEndXs(0)) / 2
                    Else
                        'Add to center of jamb1
                        XPos = AllDOEndXs(1) + (AllDOStartXs(2) - AllDOEndXs(1)) / 2
                    End If
                    ' For example, left opening ending at 38, center opening starting at 42 and an
                    ' offset of 1.5 give the midpoint 40 and a first line at x = 41.5.
                    XPos = XPos + m_AL("Additional Detail " & CStr(DetailCt) & " Interlock Offset From Center Of Interlock").f
                    frameLayerContainer.AddPrime(New DrawLine(XPos, DetailStartY, XPos, DetailEndY, 0, Color.White, 0))
                    'Add minus
                    If InStr(m_AL("Additional Detail " & CStr(DetailCt) & " Type").sB, "1") > 0 Then
                        'Add to center of jamb0
                        XPos = AllDOEndXs(0) + (AllDOStartXs(1) - AllDOEndXs(0)) / 2
                    Else
                        'Add to center of jamb1
                        XPos = AllDOEndXs(1) + (AllDOStartXs(2) - AllDOEndXs(1)) / 2
                    End If
                    ' The midpoint is recomputed because XPos was shifted above; the mirror line
                    ' then lands at 38.5 in the same example.
                    XPos = XPos - m_AL("Additional Detail " & CStr(DetailCt) & " Interlock Offset From Center Of Interlock").f
                    frameLayerContainer.AddPrime(New DrawLine(XPos, DetailStartY, XPos, DetailEndY, 0, Color.White, 0))
                Else
                    'Offset from the operating side
                    If InStr(m_AL("Additional Detail " & CStr(DetailCt) & " Type").sB, "1") > 0 Then
                        ' Without the center-offset key, a single line is measured from the
                        ' operating side. For "1" it runs rightward from the left opening's right
                        ' edge; otherwise it runs leftward from the right opening's left edge.
                        XPos = AllDOEndXs(0) + m_AL("Additional Detail " & CStr(DetailCt) & " Interlock Offset from Operating").f
                    Else
                        XPos = AllDOStartXs(2) - m_AL("Additional Detail " & CStr(DetailCt) & " Interlock Offset from Operating").f
                    End If
                    frameLayerContainer.AddPrime(New DrawLine(XPos, DetailStartY, XPos, DetailEndY, 0, Color.White, 0))
                End If
            End If
            ' Advancing the counter is what moves the loop on to the next detail's Type key.
            DetailCt += 1
        Loop
        If Not frameLayerContainer Is Nothing Then oALLayers.Add(frameLayerContainer)
        '----------------------------------------------------------------------------------------------------

        'Create all of the layers-----------------------------------------------------------------------------------
        Dim LEFTGlasslayer, LeftDaylightOpeninglayer, CenterGlasslayer, CenterDaylightOpeninglayer, RightGlasslayer, RightDaylightOpeninglayer As LayerContainer
        ' Each pane gets its own glass layer and daylight-opening layer so they can be handled
        ' separately by name.
        LEFTGlasslayer = New LayerContainer("Left Glass")
        LeftDaylightOpeninglayer = New LayerContainer("Left Daylight Opening")
        CenterGlasslayer = New LayerContainer("Center Glass")
        CenterDaylightOpeninglayer = New LayerContainer("Center Daylight Opening")
        RightGlasslayer = New LayerContainer("Right Glass")
        RightDaylightOpeninglayer = New LayerContainer("Right Daylight Opening")

        ' Each pass draws one pane's outlines and also fills the matching Glass object with the
        ' same rectangles as geometry.
        For DetailCt = 0 To UBound(StartXs)
            'Draw glass
            Select Case DetailCt
                Case 0
                    ' Glass outlines use PrimeFill.None, while daylight openings use
                    ' PrimeFill.fillAround.
                    LEFTGlasslayer.AddPrime(DrawRectangleRegen(PrimeFill.None, StartXs(DetailCt), StartYs(DetailCt), _
                                                  EndXs(DetailCt) - StartXs(DetailCt), EndYs(DetailCt) - StartYs(DetailCt), BaseColor))
                    'Draw DO
                    LeftDaylightOpeninglayer.AddPrime(DrawRectangleRegen(PrimeFill.fillAround, AllDOStartXs(DetailCt), AllDOStartYs(DetailCt), _
                                                    AllDOEndXs(DetailCt) - AllDOStartXs(DetailCt), AllDOEndYs(DetailCt) - AllDOStartYs(DetailCt), BaseColor))
                Case 1
                    CenterGlasslayer.AddPrime(DrawRectangleRegen(PrimeFill.None, StartXs(DetailCt), StartYs(DetailCt), _
                                                  EndXs(DetailCt) - StartXs(DetailCt), EndYs(DetailCt) - StartYs(DetailCt), BaseColor))
                    'Draw DO
                    CenterDaylightOpeninglayer.AddPrime(DrawRectangleRegen(PrimeFill.fillAround, AllDOStartXs(DetailCt), AllDOStartYs(DetailCt), _
                                                    AllDOEndXs(DetailCt) - AllDOStartXs(DetailCt), AllDOEndYs(DetailCt) - AllDOStartYs(DetailCt), BaseColor))
                Case 2
                    RightGlasslayer.AddPrime(DrawRectangleRegen(PrimeFill.None, StartXs(DetailCt), StartYs(DetailCt), _
                                                  EndXs(DetailCt) - StartXs(DetailCt), EndYs(DetailCt) - StartYs(DetailCt), BaseColor))
                    'Draw DO
                    RightDaylightOpeninglayer.AddPrime(DrawRectangleRegen(PrimeFill.fillAround, AllDOStartXs(DetailCt), AllDOStartYs(DetailCt), _
                                                    AllDOEndXs(DetailCt) - AllDOStartXs(DetailCt), AllDOEndYs(DetailCt) - AllDOStartYs(DetailCt), BaseColor))
            End Select

            'Populate the GlassDO array first with polygons then with Glass/DO rectangles
            Dim oGlass As Glass

            ' On a rebuild a fresh Glass is created; otherwise the stored Glass for this pane
            ' index is reused.
            If DrawCalcs Then
                oGlass = New Glass
            Else
                oGlass = glass(DetailCt)
            End If

            ' Clearing first keeps a reused Glass from piling up primes and segments from earlier
            ' draws.
            oGlass.oPC.ClearPrimes()
            oGlass.GlassSegments.Clear()
            oGlass.DOSegments.Clear()
            oGlass.GlassShape = WindowTypes.Rectangle

            'create glass array
            oGlass.StartX = StartXs(DetailCt)
            oGlass.StartY = StartYs(DetailCt)
            ' Width and height are end minus start, so an inset larger than the pane gives a
            ' negative size rather than an error.
            oGlass.Width = EndXs(DetailCt) - StartXs(DetailCt)
            oGlass.Height = EndYs(DetailCt) - StartYs(DetailCt)

            'add the end points to the real glass array
            oGlass.GlassSegments.AddLineSegment(StartXs(DetailCt), StartYs(DetailCt), StartXs(DetailCt), EndYs(DetailCt))
            ' Starting with the left edge just above, the four segments trace the glass rectangle
            ' clockwise: up the left edge, across the top, down the right edge, and back along the
            ' bottom to the start point.
            oGlass.GlassSegments.AddLineSegment(StartXs(DetailCt), EndYs(DetailCt), EndXs(DetailCt), EndYs(DetailCt))
            oGlass.GlassSegments.AddLineSegment(EndXs(DetailCt), EndYs(DetailCt), EndXs(DetailCt), StartYs(DetailCt))
            oGlass.GlassSegments.AddLineSegment(EndXs(DetailCt), StartYs(DetailCt), StartXs(DetailCt), StartYs(DetailCt))

            'create DO array
            oGlass.DOStartX = AllDOStartXs(DetailCt)
            ' The daylight opening is stored in the same form as the glass rectangle: an origin
            ' and size first, then four closing segments in the same order.
            oGlass.DOStartY = AllDOStartYs(DetailCt)
            oGlass.DOWidth = AllDOEndXs(DetailCt) - AllDOStartXs(DetailCt)
            oGlass.DOHeight = AllDOEndYs(DetailCt) - AllDOStartYs(DetailCt)

            'add the end points to the real DO array
            oGlass.DOSegments.AddLineSegment(AllDOStartXs(DetailCt), AllDOStartYs(DetailCt), AllDOStartXs(DetailCt), AllDOEndYs(DetailCt))
            oGlass.DOSegments.AddLineSegment(AllDOStartXs(DetailCt), AllDOEndYs(DetailCt), AllDOEndXs(DetailCt), AllDOEndYs(DetailCt))
            oGlass.DOSegments.AddLineSegment(AllDOEndXs(DetailCt), AllDOEndYs(DetailCt), AllDOEndXs(DetailCt), AllDOStartYs(DetailCt))
            oGlass.DOSegments.AddLineSegment(AllDOEndXs(DetailCt), AllDOStartYs(DetailCt), AllDOStartXs(DetailCt), AllDOStartYs(DetailCt))

            ' Only new Glass objects are added, so the list holds exactly one entry per pane after
            ' the first draw.
            If DrawCalcs Then glass.Add(oGlass)
        Next
        ' The order of these Add calls sets the order of the layers in the caller's list: left
        ' glass and opening, then center, then right.
        If Not LEFTGlasslayer Is Nothing Then oALLayers.Add(LEFTGlasslayer)

        If Not LeftDaylightOpeninglayer Is Nothing Then oALLayers.Add(LeftDaylightOpeninglayer)
        If Not CenterGlasslayer Is Nothing Then oALLayers.Add(CenterGlasslayer)

        If Not CenterDaylightOpeninglayer Is Nothing Then oALLayers.Add(CenterDaylightOpeninglayer)
        If Not RightGlasslayer Is Nothing Then oALLayers.Add(RightGlasslayer)

        If Not RightDaylightOpeninglayer Is Nothing Then oALLayers.Add(RightDaylightOpeninglayer)

        ' A pattern image, when named, gets its own layer per pane, clipped to that pane's glass
        ' rectangle rather than its daylight opening.
        For DetailCt = 0 To UBound(StartXs)
            If Not IsNothing(m_AL("Pattern Image Name")) Then
                Dim StartShape As New DrawRegion

                StartShape.AddLine(StartXs(DetailCt), StartYs(DetailCt), StartXs(DetailCt), EndYs(DetailCt))
                StartShape.AddLine(StartXs(DetailCt), EndYs(DetailCt), EndXs(DetailCt), EndYs(DetailCt))
                StartShape.AddLine(EndXs(DetailCt), EndYs(DetailCt), EndXs(DetailCt), StartYs(DetailCt))
                StartShape.AddLine(EndXs(DetailCt), StartYs(DetailCt), StartXs(DetailCt), StartYs(DetailCt))
                StartShape.SetImage(m_AL("Pattern Image Name").sB)
                ' A fresh container per pane, named by pane index, keeps the three image layers
                ' apart.
                Dim oLC As New LayerContainer
                Select Case DetailCt
                    Case 0
                        oLC.sLayerName = "Left Pattern Images"
                    Case 1
                        oLC.sLayerName = "Center Pattern Images"
                    Case 2
                        oLC.sLayerName = "Right Pattern Images"
                End Select
                oLC.AddPrime(StartShape)
                oALLayers.Add(oLC)
            End If
        Next


        'Draw Operations------------------------------------------------------------------------------------------------

        NewLayerContainer = New LayerContainer("Operation")

        ' "Arrow" is tested first, so a value containing both "Arrow" and a direction draws an
        ' arrow. The left pane's arrow always points right.
        If m_AL("Left Operation") IsNot Nothing Then
            If InStr(m_AL("Left Operation").sB, "Arrow") > 0 Then
                NewLayerContainer.AddPrime(DrawArrow(PrimeFill.fillSolid, AllDOStartXs(0), AllDOStartYs(0), AllDOEndXs(0) - AllDOStartXs(0), AllDOEndYs(0) - AllDOStartYs(0), "Right"))
            ElseIf InStr(m_AL("Left Operation").sB, "Left") > 0 Then
                ' A "Left" operation draws two lines from the opening's right corners to the
                ' midpoint of its left edge. For example, an opening x 10 to 50 and y 0 to 80
                ' gives lines from (50,0) and (50,80) to (10,40).
                NewLayerContainer.AddPrime(New DrawLine(AllDOEndXs(0), AllDOStartYs(0), AllDOStartXs(0), AllDOStartYs(0) + (AllDOEndYs(0) - AllDOStartYs(0)) / 2, 0.0, Color.White, 0))
                NewLayerContainer.AddPrime(New DrawLine(AllDOEndXs(0), AllDOEndYs(0), AllDOStartXs(0), AllDOStartYs(0) + (AllDOEndYs(0) - AllDOStartYs(0)) / 2, 0.0, Color.White, 0))
            ElseIf InStr(m_AL("Left Operation").sB, "Right") > 0 Then
                ' A "Right" operation mirrors this: lines run from the left corners to the
                ' midpoint of the right edge.
                NewLayerContainer.AddPrime(New DrawLine(AllDOStartXs(0), AllDOStartYs(0), AllDOEndXs(0), AllDOStartYs(0) + (AllDOEndYs(0) - AllDOStartYs(0)) / 2, 0.0, Color.White, 0))
                NewLayerContainer.AddPrime(New DrawLine(AllDOStartXs(0), AllDOEndYs(0), AllDOEndXs(0), AllDOStartYs(0) + (AllDOEndYs(0) - AllDOStartYs(0)) / 2, 0.0, Color.White, 0))
            End If
        End If

        If m_AL("Center Operation") IsNot Nothing Then
            If InStr(m_AL("Center Operation").sB, "Arrow") > 0 Then
                ' Only the center pane chooses the arrow direction from the value. A value with
                ' "Arrow" but no "Left", "Right" or "Both" draws nothing.
                If InStr(m_AL("Center Operation").sB, "Left") > 0 Then
                    'Left
                    NewLayerContainer.AddPrime(DrawArrow(PrimeFill.fillSolid, AllDOStartXs(1), AllDOStartYs(1), AllDOEndXs(1) - AllDOStartXs(1), AllDOEndYs(1) - AllDOStartYs(1), "Left"))
                ElseIf InStr(m_AL("Center Operation").sB, "Right") > 0 Then
                    'right
                    NewLayerContainer.AddPrime(DrawArrow(PrimeFill.fillSolid, AllDOStartXs(1), AllDOStartYs(1), AllDOEndXs(1) - AllDOStartXs(1), AllDOEndYs(1) - AllDOStartYs(1), "Right"))
                ElseIf InStr(m_AL("Center Operation").sB, "Both") > 0 Then
                    'both arrows
                    NewLayerContainer.AddPrime(DrawArrow(PrimeFill.fillSolid, AllDOStartXs(1), AllDOStartYs(1), AllDOEndXs(1) - AllDOStartXs(1), AllDOEndYs(1) - AllDOStartYs(1), "Both"))
                End If
            ElseIf InStr(m_AL("Center Operation").sB, "Left") > 0 Or InStr(m_AL("Center Operation").sB, "CL") > 0 Then
                ' Without "Arrow", "Left" or "CL" in the center value draws the left-pointing V
                ' and "Right" or "CR" draws the right-pointing one. Left is tested first.
                NewLayerContainer.AddPrime(New DrawLine(AllDOEndXs(1), AllDOStartYs(1), AllDOStartXs(1), AllDOStartYs(1) + (AllDOEndYs(1) - AllDOStartYs(1)) / 2, 0.0, Color.White, 0))
                NewLayerContainer.AddPrime(New DrawLine(AllDOEndXs(1), AllDOEndYs(1), AllDOStartXs(1), AllDOStartYs(1) + (AllDOEndYs(1) - AllDOStartYs(1)) / 2, 0.0, Color.White, 0))
            ElseIf InStr(m_AL("Center Operation").sB, "Right") > 0 Or InStr(m_AL("Center Operation").sB, "CR") > 0 Then
                NewLayerContainer.AddPrime(New DrawLine(AllDOStartXs(1), AllDOStartYs(1), AllDOEndXs(1), AllDOStartYs(1) + (AllDOEndYs(1) - AllDOStartYs(1)) / 2, 0.0, Color.White, 0))
                NewLayerContainer.AddPrime(New DrawLine(AllDOStartXs(1), AllDOEndYs(1), AllDOEndXs(1), AllDOStartYs(1) + (AllDOEndYs(1) - AllDOStartYs(1)) / 2, 0.0, Color.White, 0))
            End If

        End If

        If m_AL("Right Operation") IsNot Nothing Then
            If InStr(m_AL("Right Operation").sB, "Arrow") > 0 Then
                ' The right pane's arrow always points left, toward the center, mirroring the left
                ' pane.
                NewLayerContainer.AddPrime(DrawArrow(PrimeFill.fillSolid, AllDOStartXs(2), AllDOStartYs(2), AllDOEndXs(2) - AllDOStartXs(2), AllDOEndYs(2) - AllDOStartYs(2), "Left"))
            ElseIf InStr(m_AL("Right Operation").sB, "Left") > 0 Or InStr(m_AL("Right Operation").sB, "CL") > 0 Then
                NewLayerContainer.AddPrime(New DrawLine(AllDOEndXs(2), AllDOStartYs(2), AllDOStartXs(2), AllDOStartYs(2) + (AllDOEndYs(2) - AllDOStartYs(2)) / 2, 0.0, Color.White, 0))
                NewLayerContainer.AddPrime(New DrawLine(AllDOEndXs(2), AllDOEndYs(2), AllDOStartXs(2), AllDOStartYs(2) + (AllDOEndYs(2) - AllDOStartYs(2)) / 2, 0.0, Color.White, 0))
            ElseIf InStr(m_AL("Right Operation").sB, "Right") > 0 Or InStr(m_AL("Right Operation").sB, "CR") > 0 Then
                NewLayerContainer.AddPrime(New DrawLine(AllDOStartXs(2), AllDOStartYs(2), AllDOEndXs(2), AllDOStartYs(2) + (AllDOEndYs(2) - AllDOStartYs(2)) / 2, 0.0, Color.White, 0))
                NewLayerContainer.AddPrime(New DrawLine(AllDOStartXs(2), AllDOEndYs(2), AllDOEndXs(2), AllDOStartYs(2) + (AllDOEndYs(2) - AllDOStartYs(2)) / 2, 0.0, Color.White, 0))
            End If
        End If

        If Not NewLayerContainer Is Nothing Then oALLayers.Add(NewLayerContainer)

        'Set Text So It Can Be Added At top And Bottom-------------------------------------------------------------------------------------------------
        Dim TextLayerContainer As LayerContainer = New LayerContainer("Text Overlay")
        ' Text is added only for a frame with positive size and a non-empty display text;
        ' otherwise the text layer is never appended.
        If FrameHeight > 0 And FrameWidth > 0 Then
            'Need to add display text here...
            If Not AddDisplayText = "" Then
                ' The text box spans x 0 to FrameWidth and sits between 5 and 10 units above the
                ' frame height. It is bold at TextSize, with white Arial text drawn through
                ' DrawDimensionLine.
                AddTextWithFontStyle(0, FrameHeight + SpacingBetweenTextAndFrame, FrameWidth, FrameHeight + 10, AddDisplayText, TextSize, FontStyle.Bold, TextLayerContainer)
                oALLayers.Add(TextLayerContainer)
            End If


        End If

        Return ALLayers
    End Function
#End Region

    ''' <summary>
    ''' Places text as a horizontal DrawDimensionLine in white Arial at a fixed size of 14 with
    ''' style 0.
    ''' </summary>
    Private Sub AddText(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal PartCode As String, ByRef x As LayerContainer)
        'Text Api call
        x.AddPrime(New DrawDimensionLine(StartX, StartY, EndX, EndY, 0.0, PartCode, 14, Color.White, "Arial", 0, DimensionOrientation.Horizontal, False))
    End Sub

    ''' <summary>
    ''' Same as the overload above, but with a caller-chosen text size.
    ''' </summary>
    Private Sub AddText(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal Text As String, ByVal TextSize As Integer, ByRef x As LayerContainer)
        x.AddPrime(New DrawDimensionLine(StartX, StartY, EndX, EndY, 0, Text, TextSize, Color.White, "Arial", 0, DimensionOrientation.Horizontal, False))
    End Sub

    ''' <summary>
    ''' Same as the overload above, but with a caller-chosen FontStyle passed through to the
    ''' dimension line.
    ''' </summary>
    Private Sub AddTextWithFontStyle(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal Text As String, ByVal TextSize As Integer, ByVal aFontStyle As FontStyle, ByRef x As LayerContainer)
        x.AddPrime(New DrawDimensionLine(StartX, StartY, EndX, EndY, 0, Text, TextSize, Color.White, "Arial", aFontStyle, DimensionOrientation.Horizontal, False))
    End Sub

    ''' <summary>
    ''' Builds a closed four-edge outline from an origin plus width and height, with its Fill set to
    ''' BaseColor.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal oFill As PrimeFill, ByVal RStartX As Single, ByVal RStartY As Single, ByVal RWidth As Single, _
                                        ByVal RHeight As Single, ByVal BaseColor As Color) As DrawRegion
        Dim ScreenCoords As New DrawRegion(oFill)
        ScreenCoords.Fill = BaseColor
        ' The edges go up the left side, across the top, down the right side and back along the
        ' bottom. For example, (10, 20, 30, 40) gives corners (10,20), (10,60), (40,60) and
        ' (40,20).
        ScreenCoords.AddLine(RStartX, RStartY, RStartX, RStartY + RHeight)
        ScreenCoords.AddLine(RStartX, RStartY + RHeight, RStartX + RWidth, RStartY + RHeight)
        ScreenCoords.AddLine(RStartX + RWidth, RStartY + RHeight, RStartX + RWidth, RStartY)
        ScreenCoords.AddLine(RStartX + RWidth, RStartY, RStartX, RStartY)
        Return ScreenCoords

    End Function

    ''' <summary>
    ''' Draws a filled arrow centered in a daylight opening. Direction is matched with
    ''' case-sensitive InStr, tried in order "L", "CL", "CR", "Both", then the default. So "Left"
    ''' takes the first branch, "Both" takes the "Both" branch, and "Right" falls through to the
    ''' default right-pointing arrow.
    ''' </summary>
    Private Function DrawArrow(ByVal oFill As PrimeFill, ByVal DOStartX As Single, ByVal DOStartY As Single, ByVal DOWidth As Single, _
                               ByVal DOHeight As Single, ByVal Direction As String) As DrawRegion
        Dim ArrowDrawRegion As New DrawRegion(oFill)
        ' The arrow is a third of the opening's width, with a 3:2 width-to-height ratio. If its
        ' height reaches a third of the opening's height, the height is capped there and the width
        ' is recomputed. For example, a 90 by 30 opening first gives width 30 and height 20; 20 is
        ' at least 10, so the height becomes 10 and the width 15.
        Dim ArrowWidth, ArrowHeight, ArrowStartX, ArrowStartY As Single

        'Set up the arrow
        ArrowWidth = DOWidth * 0.33333334F
        ArrowHeight = ArrowWidth * 2 / 3
        If ArrowHeight >= DOHeight * 0.33333334F Then
            ArrowHeight = DOHeight * 0.33333334F
            ArrowWidth = ArrowHeight * 3 / 2
        End If
        ' The arrow is centered horizontally in the opening, and its centerline is the opening's
        ' vertical midpoint.
        ArrowStartX = DOStartX + (DOWidth - ArrowWidth) / 2
        ArrowStartY = DOStartY + DOHeight / 2

        ' Every vertex offset below is a fraction of ArrowWidth, so ArrowHeight only limits the
        ' overall size.
        If InStr(Direction, "L") > 0 Then

            'Top left
            ArrowDrawRegion.AddLine(ArrowStartX, ArrowStartY, ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 3)
            'Top 
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 3, ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 6)
            'Right top
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 6, ArrowStartX + ArrowWidth, ArrowStartY + ArrowWidth / 6)
            'Right
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth, ArrowStartY + ArrowWidth / 6, ArrowStartX + ArrowWidth, ArrowStartY - ArrowWidth / 6)
            'Right bottom
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth, ArrowStartY - ArrowWidth / 6, ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 6)
            'Bottom
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 6, ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 3)
            'Bottom left
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 3, ArrowStartX, ArrowStartY)

        ElseIf InStr(Direction, "CL") > 0 Then
            'Top left
            ArrowDrawRegion.AddLine(ArrowStartX, ArrowStartY, ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 3)
            'Top 
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 3, ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 6)
            'Right top
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 6, ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 6)
            'Right
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 6, ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 6)
            'Right bottom
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 6, ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 3)
            'Bottom
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 3, ArrowStartX, ArrowStartY)
        ElseIf InStr(Direction, "CR") > 0 Then
            'Top left
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 6, ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 6)
            'Top 
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 6, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 3)
            'Right top
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 3, ArrowStartX + ArrowWidth, ArrowStartY)
            'Right
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth, ArrowStartY, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 3)
            'Right bottom
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 3, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 6)
            'Bottom
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 6, ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 6)
        ElseIf InStr(Direction, "Both") > 0 Then
            ' In the two-headed shape, this is the x distance from the arrow's start to the joint
            ' where the two halves meet.
            Dim HorizThickness As Single = ArrowWidth / 2
            'Left side
            'Top left
            ArrowDrawRegion.AddLine(ArrowStartX, ArrowStartY, ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 3)
            'Top 
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 3, ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 6)
            'Right top
            ArrowDrawRegion.AddLine(ArrowStartX + HorizThickness / 3, ArrowStartY + ArrowWidth / 6, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 6)
            'Right
            ArrowDrawRegion.AddLine(ArrowStartX + HorizThickness, ArrowStartY + ArrowWidth / 6, ArrowStartX + HorizThickness, ArrowStartY - ArrowWidth / 6)
            'Right bottom
            ArrowDrawRegion.AddLine(ArrowStartX + HorizThickness, ArrowStartY - ArrowWidth / 6, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 6)
            'Bottom
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 6, ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 3)
            'Bottom left
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 3, ArrowStartX, ArrowStartY)

            'Right side
            'Draw positive value from right middle
            ArrowDrawRegion.AddLine(ArrowStartX + HorizThickness, ArrowStartY - ArrowWidth / 6, ArrowStartX + HorizThickness, ArrowStartY + ArrowWidth / 6)
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 1.25, ArrowStartY + ArrowWidth / 6, ArrowStartX + ArrowWidth / 2, ArrowStartY + ArrowWidth / 6)
            'Right top
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 6, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 3)
            'Top top
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 3, ArrowStartX + ArrowWidth, ArrowStartY)
            'Right Right
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth, ArrowStartY, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 3)
            'Right bottom
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 3, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 6)
            'Bottom bottom
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth / 2, ArrowStartY - ArrowWidth / 6, ArrowStartX + ArrowWidth / 2, ArrowStartY - ArrowWidth / 6)

        Else
            'Default straight
            ArrowDrawRegion.AddLine(ArrowStartX, ArrowStartY - ArrowWidth / 6, ArrowStartX, ArrowStartY + ArrowWidth / 6)
            ' The shaft runs from the start to two thirds of the width, with half-thickness W/6.
            ' The head spans from two thirds of the width to the tip at full width, with
            ' half-height W/3, so the point sits on the centerline at the right.
            ArrowDrawRegion.AddLine(ArrowStartX, ArrowStartY + ArrowWidth / 6, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 6)
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 6, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 3)
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY + ArrowWidth / 3, ArrowStartX + ArrowWidth, ArrowStartY)
            ArrowDrawRegion.AddLine(ArrowStartX + ArrowWidth, ArrowStartY, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 3)
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 3, ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 6)
            ArrowDrawRegion.AddLine(ArrowStartX + 2 * ArrowWidth / 3, ArrowStartY - ArrowWidth / 6, ArrowStartX, ArrowStartY - ArrowWidth / 6)

        End If

        ' The region is returned without a fill color set, unlike DrawRectangleRegen, so only the
        ' PrimeFill passed in applies.
        Return ArrowDrawRegion
    End Function


End Class
