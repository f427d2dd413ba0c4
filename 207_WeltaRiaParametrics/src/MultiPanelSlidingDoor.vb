' Draws a multi-panel sliding or pocket door as a set of named layers and keeps one Glass record
' per panel describing its glass and daylight-opening outlines. DrawMeLayers reads every dimension
' from m_AL by parameter name and appends layers, in drawing order, to the caller's oALLayers
' list: the outer track, optional pockets, the inner frame, then outline, glass, daylight-opening
' and operation layers for each panel. Panels are laid left to right, each starting at the
' previous panel's right edge minus its own overlap. DrawRectangleRegen builds every rectangle,
' and DrawArrow draws the slide-direction arrow inside a panel's daylight opening.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.Modeler.Interface
Imports System.runtime.serialization
Imports ZALDETIA.Tools
Imports WindowClassLib

''' <summary>
''' Parametric subclass whose geometry comes entirely from named values in m_AL; the class declares
''' no fields of its own and writes panel glass data into the inherited glass list.
''' </summary>
Public Class MultiPanelSlidingDoor
    Inherits Parametric

    Public Sub New()
        MyBase.new()

    End Sub

    ''' <summary>
    ''' Results reach the caller only through oALLayers; the local LayerList is never filled, so the
    ''' returned list is empty both on the early exit and at the end. X grows to the right and
    ''' StartY is the sill edge, with heights added upward.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        Dim oLayer As LayerContainer
        Dim oFrameLayer As Object
        Dim oPrime As PrimeContainer
        Dim oHL As HLineContainer
        Dim i As Integer
        Dim iPanelCount As Single
        Dim LayerList As System.Collections.ArrayList
        LayerList = New System.Collections.ArrayList

        Dim StartX As Single
        Dim StartY As Single
        Dim iCounter As Integer
        Dim PanelUpperBound As Single

        Dim FWidth As Single
        Dim FHeight As Single
        Dim oFrame As Frame

        Dim PWidth As Single
        Dim OverallTrackLength As Single
        Dim FrameHTopOffset As Single
        Dim FrameHBottomOffset As Single

        Dim ProductType As String
        Dim PocketLength As Single


        Dim PWStartX As Single
        Dim PWStartY As Single
        Dim PWWidth As Single
        Dim PWHeight As Single

        Dim SillOffset() As Single
        Dim RSideOffset() As Single
        Dim LSideOffset() As Single
        Dim HeadOffset() As Single
        Dim DOSillOffset() As Single
        Dim DORSideOffset() As Single
        Dim DOLSideOffset() As Single
        Dim DOHeadOffset() As Single
        Dim PanelWidth() As Single
        Dim PanelOverlap() As Single

        Dim PH As Single
        Dim FrameSillOffset As Single
        Dim FrameLSideOffset As Single
        Dim FrameRSideOffset As Single
        Dim FrameHeadOffset As Single

        Dim FrameInnerStartX As Single
        Dim FrameInnerStartY As Single
        Dim FrameInnerEndX As Single
        Dim FrameInnerEndY As Single

        Dim UsableOpeningStartX As Single
        Dim UsableOpeningStartY As Single
        Dim UsableOpeningEndX As Single
        Dim UsableOpeningEndY As Single

        Dim PreviousAdjacentPanelOverlap As Single

        Dim DOSillOffsetAdj As Single
        Dim DOLSideOffsetAdj As Single
        Dim DOHeadOffsetAdj As Single
        Dim DORSideOffsetAdj As Single
        Dim PanelOperation As String
        Dim Operations() As Char
        Dim HasTransom As Boolean

        Dim OpLayer As LayerContainer
        Dim PointerDir As String
        Dim DoorOpenCode As String = ""
        Dim CurrentCount As Integer = 0
        Dim flagRegenGlass As Boolean

        Dim oGlass As Glass
        iCounter = 0
        ' The panel count is read as a Single and later serves as a loop bound, an array bound and
        ' a comparison value against the length of the operation string.
        iPanelCount = m_AL("Number of Panels").f

        ' A zero or negative count returns before any layer is appended or the glass list is
        ' touched.
        If iPanelCount <= 0 Then
            Return LayerList
        Else
            PanelUpperBound = iPanelCount - 1
        End If
        ' The glass list is rebuilt when it is missing or shorter than the panel count; a list
        ' that is long enough is reused entry by entry. For example, with 4 stored entries and 3
        ' panels, the first 3 are rewritten and the fourth is left as it was.
        If (glass Is Nothing) Then
            glass = New GlassList
            flagRegenGlass = True
        ElseIf glass.Count < iPanelCount Then
            glass = New GlassList
            flagRegenGlass = True
        Else
            flagRegenGlass = False
        End If
        FWidth = m_AL("Frame Width").f
        FHeight = m_AL("Frame Height").f

        OverallTrackLength = m_AL("Overall Track Length").f
        PanelOperation = m_AL("Panel Operation").sB
        ' Each character of Panel Operation describes one panel ("X" gets an arrow, "O" gets
        ' none), and a "-" marks a transom position that is not a panel. For example, "X-X" has
        ' HasTransom true and three characters for two panels.
        Operations = PanelOperation.ToCharArray()
        HasTransom = PanelOperation.Contains("-")
        StartX = m_AL("StartX").f
        StartY = m_AL("StartY").f

        oLayer = New LayerContainer("Outside Frame")
        ' The outside rectangle spans the whole Overall Track Length rather than Frame Width, so
        ' it encloses any pockets drawn next.
        oLayer.AddPrime(DrawRectangleRegen(0, StartX, StartY, OverallTrackLength, FHeight))
        oALLayers.Add(oLayer)

        ProductType = m_AL("Product Type").sB
        ' Only the two pocket product types add a pocket layer; any other product type, including
        ' MultiSlidingDoor, skips it.
        Select Case ProductType
            Case "PocketDoor", "DoublePocketDoor"
                PocketLength = m_AL("Pocket Length").f
                oLayer = New LayerContainer("Pocket(s)")

                If m_AL("Pocket Location") IsNot Nothing Then
                    Select Case (m_AL("Pocket Location").sB)
                        Case "Left"
                            oLayer.AddPrime(DrawRectangleRegen(5, StartX, StartY,
                                                              PocketLength, FHeight))
                            ' StartX becomes PocketLength itself, not StartX plus PocketLength, so
                            ' the frame and panels begin at the pocket's length measured from
                            ' zero.
                            StartX = PocketLength
                        Case "Right"
                            ' The right pocket is placed from the track end without adding StartX,
                            ' and StartX is left unchanged because the panels still start from the
                            ' left.
                            oLayer.AddPrime(DrawRectangleRegen(5, OverallTrackLength - PocketLength, StartY,
                                                              PocketLength, FHeight))
                    End Select
                Else
                    ' With no Pocket Location parameter, a pocket is drawn at each end. For
                    ' example, with track 300, pocket 80 and StartX 0, the pockets cover 0–80 and
                    ' 220–300, and the frame then starts at 80.
                    oLayer.AddPrime(DrawRectangleRegen(5, StartX, StartY,
                       PocketLength, FHeight))
                    oLayer.AddPrime(DrawRectangleRegen(5, OverallTrackLength - PocketLength, StartY,
                       PocketLength, FHeight))
                    StartX = PocketLength
                End If
                oALLayers.Add(oLayer)

        End Select


        ' Each bound comes from the Single PanelUpperBound; with 3 panels every array has indexes
        ' 0 to 2, one slot per panel.
        ReDim SillOffset(PanelUpperBound)
        ReDim LSideOffset(PanelUpperBound)
        ReDim RSideOffset(PanelUpperBound)
        ReDim HeadOffset(PanelUpperBound)
        ReDim DOSillOffset(PanelUpperBound)
        ReDim DOLSideOffset(PanelUpperBound)
        ReDim DORSideOffset(PanelUpperBound)
        ReDim DOHeadOffset(PanelUpperBound)
        ReDim PanelWidth(PanelUpperBound)
        ReDim PanelOverlap(PanelUpperBound)

        FrameSillOffset = m_AL("Frame To Panel Sill Offset").f
        FrameLSideOffset = m_AL("Frame To Panel Left Side Offset").f
        FrameRSideOffset = m_AL("Frame To Panel Right Side Offset").f
        FrameHeadOffset = m_AL("Frame To Panel Head Offset").f
        PH = m_AL("Panel Height").f

        ' The inner frame is inset from the frame by the four frame-to-panel offsets. For example,
        ' StartX 80, Frame Width 140, left offset 2 and right offset 3 give an inner span of 82 to
        ' 217.
        FrameInnerStartX = StartX + FrameLSideOffset
        FrameInnerStartY = StartY + FrameSillOffset
        FrameInnerEndX = StartX + FWidth - FrameRSideOffset
        FrameInnerEndY = StartY + FHeight - FrameHeadOffset

        oFrameLayer = New LayerContainer("Frame to Panel")
        oFrameLayer.AddPrime(DrawRectangleRegen(0, FrameInnerStartX, FrameInnerStartY, FrameInnerEndX - FrameInnerStartX, FrameInnerEndY - FrameInnerStartY))
        oALLayers.Add(oFrameLayer)

        ' This first pass reads every per-panel parameter, named with the 1-based panel number,
        ' into the 0-based arrays used by the drawing pass below.
        For i = 1 To iPanelCount
            iCounter = i - 1
            SillOffset(iCounter) = m_AL("Panel " + i.ToString() + " Glass Sill Offset").f
            LSideOffset(iCounter) = m_AL("Panel " + i.ToString() + " Glass Left Side Offset").f
            RSideOffset(iCounter) = m_AL("Panel " + i.ToString() + " Glass Right Side Offset").f
            HeadOffset(iCounter) = m_AL("Panel " + i.ToString() + " Glass Head Offset").f
            DOSillOffset(iCounter) = m_AL("Panel " + i.ToString() + " Daylight Opening Sill Offset").f
            DOLSideOffset(iCounter) = m_AL("Panel " + i.ToString() + " Daylight Opening Left Side Offset").f
            DORSideOffset(iCounter) = m_AL("Panel " + i.ToString() + " Daylight Opening Right Side Offset").f
            DOHeadOffset(iCounter) = m_AL("Panel " + i.ToString() + " Daylight Opening Head Offset").f
            PanelWidth(iCounter) = m_AL("Panel " + i.ToString() + " Panel Width").f
            PanelOverlap(iCounter) = m_AL("Panel " + i.ToString() + " Panel Overlap").f
        Next i

        For i = 1 To iPanelCount
            'defaults
            iCounter = i - 1
            OpLayer = New LayerContainer("Panel " + i.ToString())
            'Glass Layer
            Dim GlassLayer As LayerContainer = New LayerContainer("Panel " + i.ToString() + " Glass")
            'DO Layer
            Dim DOLayer As LayerContainer = New LayerContainer("Panel " + i.ToString() + " Daylight Opening")

            ' PWWidth and PWHeight hold the right and top coordinates, not sizes. PWWidth carries
            ' over between iterations, which is how each later panel finds the previous panel's
            ' right edge.
            Select Case iCounter
                Case 0
                    'this is the first panel
                    'first panel is aligned to the left edge of the frame.
                    PWStartX = FrameInnerStartX + 0
                    PWStartY = FrameInnerStartY + 0

                    'the overlap parameter does not apply to the right side...
                    PWWidth = FrameInnerStartX + PanelWidth(iCounter) + 0

                    ' The first panel sits at the inner frame's bottom-left corner; its top is the
                    ' sill plus Panel Height.
                    PWHeight = FrameInnerStartY + PH
                Case Else
                    ' The overlap comes from the current panel's own entry, so Panel 1 Panel
                    ' Overlap is never read. For example, inner start 10, widths of 100 and
                    ' overlaps of 5 give panels at 10–110, 105–205 and 200–300.
                    PreviousAdjacentPanelOverlap = PanelOverlap(iCounter)
                    PWStartX = PWWidth - PreviousAdjacentPanelOverlap
                    PWStartY = PWStartY + 0
                    PWWidth = PWStartX + PanelWidth(iCounter)
                    PWHeight = PWStartY + PH
            End Select

            ' The glass rectangle is inset from the panel outline by the glass offsets, and the
            ' daylight opening is inset from the glass by the daylight offsets. For example, a
            ' panel at 10–110 with glass left and right offsets of 2 and daylight offsets of 3
            ' gives glass at 12–108 and an opening at 15–105.
            DOSillOffsetAdj = DOSillOffset(iCounter)
            DOLSideOffsetAdj = DOLSideOffset(iCounter)
            DOHeadOffsetAdj = DOHeadOffset(iCounter)
            DORSideOffsetAdj = DORSideOffset(iCounter)

            'Glass outlines
            UsableOpeningStartX = PWStartX + LSideOffset(iCounter)
            UsableOpeningStartY = PWStartY + SillOffset(iCounter)
            UsableOpeningEndX = PWStartX + PanelWidth(iCounter) - RSideOffset(iCounter)
            UsableOpeningEndY = PWStartY + PH - HeadOffset(iCounter)

            Dim OpStartX As Single = UsableOpeningStartX + DOLSideOffsetAdj
            Dim OpStartY As Single = UsableOpeningStartY + DOSillOffsetAdj

            Dim OpEndX As Single = UsableOpeningEndX - DORSideOffsetAdj
            Dim OpEndY As Single = UsableOpeningEndY - DOHeadOffsetAdj

            ' Three rectangles are added per panel: the outline, the glass and the daylight
            ' opening, the last with a different fill value. Each size is end coordinate minus
            ' start coordinate.
            OpLayer.AddPrime(DrawRectangleRegen(0, PWStartX, PWStartY, PWWidth - PWStartX, PWHeight - PWStartY))
            'Glass layer
            GlassLayer.AddPrime(DrawRectangleRegen(0, UsableOpeningStartX, UsableOpeningStartY, UsableOpeningEndX - UsableOpeningStartX,
                                               UsableOpeningEndY - UsableOpeningStartY))
            DOLayer.AddPrime(DrawRectangleRegen(2, OpStartX, OpStartY, OpEndX - OpStartX,
                                               OpEndY - OpStartY))


            If OpLayer IsNot Nothing Then
                oALLayers.Add(OpLayer)
            End If
            If GlassLayer IsNot Nothing Then
                oALLayers.Add(GlassLayer)
            End If
            If DOLayer IsNot Nothing Then
                oALLayers.Add(DOLayer)
            End If

            ' When the list is reused, the Glass at index iCounter is rewritten in place, so entry
            ' k always describes panel k+1.
            If flagRegenGlass Then
                oGlass = New Glass
            Else
                oGlass = glass(iCounter)
            End If

            ' Clearing first keeps a reused Glass from piling new outlines on top of those from an
            ' earlier regeneration.
            oGlass.oPC.ClearPrimes()
            oGlass.GlassSegments.Clear()
            oGlass.DOSegments.Clear()

            oGlass.GlassShape = WindowTypes.Rectangle
            'Glass Outlines based on Code above
            'Step 1: Store Start Coordinates (Bottom Left),  Width and Height of the Glass
            oGlass.StartX = UsableOpeningStartX
            oGlass.StartY = UsableOpeningStartY
            oGlass.Width = UsableOpeningEndX - UsableOpeningStartX
            oGlass.Height = UsableOpeningEndY - UsableOpeningStartY
            'Step 2: Define the Segments - please note that the segments describe the outline of the shape starting from the rotation point moving clockwise
            'Glass Segments
            oGlass.GlassSegments.AddLineSegment(UsableOpeningStartX, UsableOpeningStartY, UsableOpeningStartX, UsableOpeningEndY)
            oGlass.GlassSegments.AddLineSegment(UsableOpeningStartX, UsableOpeningEndY, UsableOpeningEndX, UsableOpeningEndY)
            oGlass.GlassSegments.AddLineSegment(UsableOpeningEndX, UsableOpeningEndY, UsableOpeningEndX, UsableOpeningStartY)
            oGlass.GlassSegments.AddLineSegment(UsableOpeningEndX, UsableOpeningStartY, UsableOpeningStartX, UsableOpeningStartY)
            'Step 1: Store Start Coordinates (Bottom Left),  Width and Height of the Glass
            oGlass.DOStartX = OpStartX
            oGlass.DOStartY = OpStartY
            oGlass.DOWidth = OpEndX - OpStartX
            oGlass.DOHeight = OpEndY - OpStartY
            'Step 2: Define the Segments - please note that the segments describe the outline of the shape starting from the rotation point moving clockwise
            'DO Segments
            oGlass.DOSegments.AddLineSegment(OpStartX, OpStartY, OpStartX, OpEndY)
            oGlass.DOSegments.AddLineSegment(OpStartX, OpEndY, OpEndX, OpEndY)
            oGlass.DOSegments.AddLineSegment(OpEndX, OpEndY, OpEndX, OpStartY)
            oGlass.DOSegments.AddLineSegment(OpEndX, OpStartY, OpStartX, OpStartY)
            ' New Glass objects are appended in panel order, which keeps the index-per-panel rule
            ' for the next call.
            If flagRegenGlass Then glass.Add(oGlass)

            ' The code is reset for every panel so an "O" panel never redraws the arrow chosen for
            ' the panel before it.
            DoorOpenCode = String.Empty
            ' OpLayer is reused for a separate operation layer; the panel outline layer it held
            ' has already been appended.
            OpLayer = New LayerContainer("Panel " + i.ToString() + " Operation")
            ' Operations are applied only when the string length matches the panel count, plus one
            ' when a dash is present. Otherwise no panel gets an operation layer and CurrentCount
            ' stays 0. For example, with 3 panels "XOX" and "X-OX" are used, but "XO" is ignored.
            If (HasTransom And Operations.Length = (iPanelCount + 1)) Or _
                (Not HasTransom And Operations.Length = iPanelCount) Then
                'load operations if no transom or if no. of operations = no. of panels
                If CStr(Operations(CurrentCount)) = "-" Then CurrentCount = CurrentCount + 1 'comment out this line if ops count == num panels
                ' CurrentCount indexes the operation string separately from the panel index and
                ' steps over a dash. For "X-X", panel 1 reads index 0; panel 2 finds "-" at index
                ' 1 and reads index 2.
                Select Case Operations(CurrentCount)
                    Case "X"c
                        ' Only "X" panels of the three listed product types get a direction; any
                        ' other product type leaves the code empty.
                        Select Case ProductType
                            Case "PocketDoor"
                                ' A single pocket door with no Pocket Location parameter gets no
                                ' arrow.
                                If m_AL("Pocket Location") IsNot Nothing Then
                                    PointerDir = m_AL("Pocket Location").sB
                                    If HasTransom Then
                                        ' With a transom, the last character is at index
                                        ' iPanelCount, so this branch and the next one separate
                                        ' the first and last characters from the middle ones.
                                        If CurrentCount = 0 Then
                                            Select Case PointerDir
                                                Case "Left" : DoorOpenCode = "Both"
                                                Case "Right" : DoorOpenCode = "Right"
                                            End Select

                                        ElseIf CurrentCount = iPanelCount Then
                                            Select Case PointerDir
                                                Case "Left" : DoorOpenCode = "Left"
                                                Case "Right" : DoorOpenCode = "Both"
                                            End Select
                                        Else 'if there is a transom
                                            ' A middle panel next to a transom dash points away
                                            ' from it: a dash after it gives "Left" and a dash
                                            ' before it gives "Right".
                                            If CStr(Operations(CurrentCount + 1)) = "-" Then '+ 1
                                                DoorOpenCode = "Left"
                                            ElseIf CStr(Operations(CurrentCount - 1)) = "-" Then
                                                DoorOpenCode = "Right"
                                            Else
                                                DoorOpenCode = "Both"
                                            End If
                                        End If
                                    Else 'load only one arrow
                                        ' Without a transom, the arrow uses the pocket location
                                        ' string directly, pointing toward the pocket side.
                                        Select Case PointerDir
                                            Case "Left" : DoorOpenCode = "Left"
                                            Case "Right" : DoorOpenCode = "Right"
                                        End Select
                                    End If

                                End If
                            Case "DoublePocketDoor"
                                ' Double pocket doors get "Both" unless a transom dash sits beside
                                ' the panel. For "X-X", index 0 gets "Left" and index 2 gets
                                ' "Right".
                                If HasTransom Then 'incl transom
                                    If CurrentCount = 0 Then
                                        If CStr(Operations(CurrentCount + 1)) = "-" Then
                                            DoorOpenCode = "Left"
                                        Else
                                            DoorOpenCode = "Both"
                                        End If
                                    ElseIf CurrentCount = iPanelCount Then
                                        If CStr(Operations(CurrentCount - 1)) = "-" Then
                                            DoorOpenCode = "Right"
                                        Else
                                            DoorOpenCode = "Both"
                                        End If
                                    Else
                                        If CStr(Operations(CurrentCount + 1)) = "-" Then
                                            DoorOpenCode = "Left"
                                        ElseIf CStr(Operations(CurrentCount - 1)) = "-" Then
                                            DoorOpenCode = "Right"
                                        Else : DoorOpenCode = "Both"
                                        End If
                                    End If
                                Else : DoorOpenCode = "Both"
                                End If

                            Case "MultiSlidingDoor"

                                ' The first character always gets "Right" and the last always gets
                                ' "Left". The last index is iPanelCount with a transom and
                                ' iPanelCount - 1 without one, because the dash adds one
                                ' character.
                                If CurrentCount = 0 Then
                                    DoorOpenCode = "Right"
                                ElseIf HasTransom And CurrentCount = iPanelCount Then
                                    DoorOpenCode = "Left"
                                ElseIf Not HasTransom And CurrentCount = iPanelCount - 1 Then
                                    DoorOpenCode = "Left"
                                Else
                                    ' logic extended to handle any number of panels, includes transom logic
                                    If CStr(Operations(CurrentCount + 1)) = "-" Then
                                        DoorOpenCode = "Left"
                                    ElseIf CStr(Operations(CurrentCount - 1)) = "-" Then
                                        DoorOpenCode = "Right"
                                    Else : DoorOpenCode = "Both"
                                    End If
                                End If

                        End Select
                    ' An "O" panel leaves the code empty, so its operation layer is added with no
                    ' arrow.
                    Case "O"c


                End Select
                ' The arrow fits inside the daylight opening. "Left", "Right" and "Both" each
                ' choose a different branch in DrawArrow.
                If DoorOpenCode.Length > 0 Then OpLayer.AddPrime(DrawArrow(3, OpStartX, OpStartY,
                    OpEndX - OpStartX, OpEndY - OpStartY, DoorOpenCode))
                If OpLayer IsNot Nothing Then
                    oALLayers.Add(OpLayer)
                End If
                ' The index advances once per processed panel, after any dash was already skipped
                ' above.
                CurrentCount = CurrentCount + 1
            End If

        Next

        ' All drawing has gone into oALLayers, so this list is still empty here.
        Return LayerList


    End Function
    ''' <summary>
    ''' Builds a closed four-line region from the bottom-left corner: up the left side, across the
    ''' top, down the right side and back along the bottom, the same order used for the glass
    ''' segments.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal oFill As DorroTo.RenderControl.Primes.PrimeFill, ByVal RStartX As Single, ByVal RStartY As Single, ByVal RWidth As Single, ByVal RHeight As Single) As DrawRegion
        Dim oRegion As DrawRegion
        oRegion = New DrawRegion(oFill)

        oRegion.AddLine(RStartX, RStartY, RStartX, RStartY + RHeight)
        oRegion.AddLine(RStartX, RStartY + RHeight, RStartX + RWidth, RStartY + RHeight)
        oRegion.AddLine(RStartX + RWidth, RStartY + RHeight, RStartX + RWidth, RStartY)
        oRegion.AddLine(RStartX + RWidth, RStartY, RStartX, RStartY)

        Return oRegion
    End Function

    ''' <summary>
    ''' Sizes and centres the arrow from the daylight opening, then chooses the outline by searching
    ''' Direction for substrings in a fixed order.
    ''' </summary>
    Private Function DrawArrow(ByVal oFill As DorroTo.RenderControl.Primes.PrimeFill, ByVal DOStartX As Single, ByVal DOStartY As Single,
                               ByVal DOWidth As Single, ByVal DOHeight As Single, ByVal Direction As String) As DrawRegion
        'arrow drawn uses only the daylight opening height or width to determine the arrow's widht and height
        Dim oRegion As DrawRegion = New DrawRegion(oFill)
        Dim y As Single 'tail height
        Dim x As Single 'tail width
        Dim dx As Single 'tail start x
        Dim dy As Single 'tail start y
        ' The arrow is a third of the opening width and two thirds as tall as it is long, unless
        ' that height reaches a third of the opening height. For example, a 90 by 30 opening first
        ' gives x 30 and y 20; since 20 ≥ 10, y becomes 10 and x becomes 15.
        x = DOWidth * (1.0F / 3.0F)
        y = x * 2 / 3
        If y >= DOHeight * (1.0F / 3.0F) Then
            y = DOHeight * (1.0F / 3.0F)
            x = y * 3 / 2
        End If
        ' dx centres the arrow horizontally and dy sits at mid-height. With the 90-wide opening
        ' and x 15 above, dx is the start plus 37.5.
        dx = DOStartX + (DOWidth - x) / 2
        dy = DOStartY + DOHeight / 2

        ' "Left" matches here. The tip is at (dx, dy), the head is x/3 long with a half-height of
        ' x/3, and the shaft is x/6 each side of dy, running to dx + x.
        If InStr(Direction, "L") > 0 Then
            oRegion.AddLine(dx, dy, dx + x / 3, dy + x / 3)
            oRegion.AddLine(dx + x / 3, dy + x / 3, dx + x / 3, dy + x / 6)
            oRegion.AddLine(dx + x / 3, dy + x / 6, dx + x, dy + x / 6)
            oRegion.AddLine(dx + x, dy + x / 6, dx + x, dy - x / 6)
            oRegion.AddLine(dx + x, dy - x / 6, dx + x / 3, dy - x / 6)
            oRegion.AddLine(dx + x / 3, dy - x / 6, dx + x / 3, dy - x / 3)
            oRegion.AddLine(dx + x / 3, dy - x / 3, dx, dy)
        ElseIf InStr(Direction, "CL") > 0 Then
            oRegion.AddLine(dx, dy, dx + x / 3, dy + x / 3)
            oRegion.AddLine(dx + x / 3, dy + x / 3, dx + x / 3, dy + x / 6)
            oRegion.AddLine(dx + x / 3, dy + x / 6, dx + x / 3, dy + x / 6)
            oRegion.AddLine(dx + x * 2 / 3, dy - x / 6, dx + x / 3, dy - x / 6)
            oRegion.AddLine(dx + x / 3, dy - x / 6, dx + x / 3, dy - x / 3)
            oRegion.AddLine(dx + x / 3, dy - x / 3, dx, dy)

        ElseIf InStr(Direction, "CR") > 0 Then
            oRegion.AddLine(dx + x / 3, dy + x / 6, dx + x / 3, dy + x / 6)
            oRegion.AddLine(dx + x * 2 / 3, dy + x / 6, dx + x * 2 / 3, dy + x / 3)
            oRegion.AddLine(dx + x * 2 / 3, dy + x / 3, dx + x, dy)
            oRegion.AddLine(dx + x, dy, dx + x * 2 / 3, dy - x / 3)
            oRegion.AddLine(dx + x * 2 / 3, dy - x / 3, dx + x * 2 / 3, dy - x / 6)
            oRegion.AddLine(dx + x * 2 / 3, dy - x / 6, dx + x / 3, dy - x / 6)

        ElseIf InStr(Direction, "Both") > 0 Then
            ' x2 is the arrow's horizontal midpoint; this branch draws a left head and a right
            ' head joined by shaft lines around that midpoint.
            Dim x2 = x / 2
            oRegion.AddLine(dx, dy, dx + x / 3, dy + x / 3)
            oRegion.AddLine(dx + x / 3, dy + x / 3, dx + x / 3, dy + x / 6)
            oRegion.AddLine(dx + x2 / 3, dy + x / 6, dx + x * 2 / 3, dy + x / 6)
            oRegion.AddLine(dx + x2, dy + x / 6, dx + x2, dy - x / 6)
            oRegion.AddLine(dx + x2, dy - x / 6, dx + x * 2 / 3, dy - x / 6)
            oRegion.AddLine(dx + x / 3, dy - x / 6, dx + x / 3, dy - x / 3)
            oRegion.AddLine(dx + x / 3, dy - x / 3, dx, dy)
            oRegion.AddLine(dx + x2, dy - x / 6, dx + x2, dy + x / 6)

            oRegion.AddLine(dx + x / 1.25, dy + x / 6, dx + x / 2, dy + x / 6)
            oRegion.AddLine(dx + x * 2 / 3, dy + x / 6, dx + x * 2 / 3, dy + x / 3)
            oRegion.AddLine(dx + x * 2 / 3, dy + x / 3, dx + x, dy)
            oRegion.AddLine(dx + x, dy, dx + x * 2 / 3, dy - x / 3)
            oRegion.AddLine(dx + x * 2 / 3, dy - x / 3, dx + x * 2 / 3, dy - x / 6)
            oRegion.AddLine(dx + x / 2, dy - x / 6, dx + x / 2, dy - x / 6)
        Else
            ' "Right" falls through to here as the mirror of the left arrow: a flat tail at dx, a
            ' shaft to two thirds of x and the tip at dx + x.
            oRegion.AddLine(dx, dy - x / 6, dx, dy + x / 6)
            oRegion.AddLine(dx, dy + x / 6, dx + x * 2 / 3, dy + x / 6)
            oRegion.AddLine(dx + x * 2 / 3, dy + x / 6, dx + x * 2 / 3, dy + x / 3)
            oRegion.AddLine(dx + x * 2 / 3, dy + x / 3, dx + x, dy)
            oRegion.AddLine(dx + x, dy, dx + x * 2 / 3, dy - x / 3)
            oRegion.AddLine(dx + x * 2 / 3, dy - x / 3, dx + x * 2 / 3, dy - x / 6)
            oRegion.AddLine(dx + x * 2 / 3, dy - x / 6, dx, dy - x / 6)
        End If
        Return oRegion
    End Function


End Class
