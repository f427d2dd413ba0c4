Imports ZALDETIA.Parametrics
Imports DorroTo.RenderControl
''' <summary>
''' Draws a pentagon frame with a sloped top as layers: outside frame, any extra detail outlines,
''' glass and daylight opening. It adds a double-hung split and operation indicator lines.
''' </summary>
Public Class EllipsePentagon
    'significant arc.
    '   * this is derivative of an angled frame.
    'been altered... 11.17.08
    'width, Height, and ShortSide is for the main FRAME or opening.
    'Frame Offset/Side/Head is the seal to seal distance, where the extension jambs attach to the masonry.
    'TO make the design easier, for only this pentagon extension jamb, we will use the following offsets. We need to accomplish
    'this because when we pick an extension jamb, it must treat the shortest side correctly.
    '    * This must accomplish the following
    '    *      The shorter side is always aligned.
    '    *         This means that if a shorter side is on the left, then the left side will be flush.
    '    *         If the shorter side is on the right, then the right side will be flush.
    '    *         If the shorter side is top,    then the head will be flush.
    'To track what the shortest side is, we store the value SHORTEST SIDE value in the AL.
    'since this is a pentagon, we should only store this SHORTER SIDE value on the TOP OF THE ARC.
    'Thus we must know what the shortest side of the BOX. SO mathematics will be done to compute the offsets.  The
    'extension jamb will now align itself with the extension jamb on the right.
    Inherits Parametric
    ''' <summary>
    ''' Appends one LayerContainer per outline to oALLayers. Reads every size from m_AL and keeps
    ''' the Glass objects in glass between calls.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oALPrimeData As System.Collections.ArrayList = New ArrayList()
        Dim cFW As Single
        Dim cFH As Single
        Dim sSE As Single
        Dim bFirstGo As Boolean
        ' The glass list counts as a first pass when it is missing or empty. On a first pass new
        ' Glass objects are built and added at the end. On later calls the stored objects are
        ' reused and redrawn.
        If glass Is Nothing Then
            glass = New GlassList()
            bFirstGo = True
        Else
            If glass.Count > 0 Then
                bFirstGo = False
            Else
                bFirstGo = True
            End If
        End If
        cFW = Me.m_AL.Item("Frame Width").f
        cFH = Me.m_AL.Item("Frame Height").f
        sSE = Me.m_AL.Item("Frame Short Side").f
        Dim pf As DorroTo.RenderControl.Primes.PrimeFill
        Dim gl As Glass
        Dim glDO As Glass 'NEW : 20081010
        Dim sOP As String
        Dim sglSlope As Single
        Dim arcPTS() As Single
        Dim arcPTS2() As Single
        Dim proportional As Single
        Dim meetingStyle As String
        ' This is the angle of each sloped top side from horizontal: the rise cFH - sSE over half
        ' the frame width. For example, cFW 40, cFH 50 and sSE 30 give Atan(20 / 20) = 45 degrees.
        ' The Double result is narrowed to Single.
        Dim sglAnglex As Single = Math.Atan((cFH - sSE) / (cFW / 2))
        sglSlope = (cFH - sSE) / cFW
        Dim DO2AngleY As Single
        Dim InterlockOffset As Single
        Dim DrawWidth As Single
        Dim SillOffset As Single
        Dim StartX As Single = Me.m_AL.Item("StartX").f
        Dim StartY As Single = Me.m_AL.Item("StartY").f
        If Not IsNothing(Me.m_AL.Item("Proportion")) Then
            proportional = Me.m_AL.Item("Proportion").f
            meetingStyle = Me.m_AL.Item("Proportion Type").sB
        End If
        If Me.m_AL.Item("Operation") IsNot Nothing Then
            sOP = Me.m_AL.Item("Operation").sB
        End If
        Dim iDoors As Integer
        If sOP = "DoubleHung" Then
            iDoors = 2 'NEW : 20081010
        Else
            iDoors = 1
        End If
        Dim SideOffset As Single
        Dim HeadOffset As Single
        Dim DrawHeight As Single
        Dim i As Integer
        Dim sOPMode As String
        'going to perform this offset rather extensively. therefore, we will use the following
        'indexes.
        '0=first operable/operable
        '1=second operable
        Dim ExistGlass As Boolean
        Dim ExistGlass2 As Boolean
        Dim sillOS() As Single
        Dim sideOS() As Single
        Dim interlockOS() As Single
        Dim headOS() As Single
        Dim sillDOOS() As Single
        Dim sideDOOS() As Single
        Dim interlockDOOS() As Single
        Dim headDOOS() As Single
        ' Only an operation whose first letter is "O" uses the Operating keys. "DoubleHung" and
        ' all others use Fixed.
        If InStr(1, Mid(sOP, 1, 1), "O") > 0 Then
            sOPMode = "Operating"
        Else
            sOPMode = "Fixed"
        End If
        ExistGlass = True : ExistGlass2 = True
        ' Index 0 is the first sash and index 1 the second. ReDim leaves every offset at zero when
        ' its keys are missing.
        ReDim sillOS(1) : ReDim sideOS(1) : ReDim interlockOS(1) : ReDim headOS(1)
        ReDim sillDOOS(1) : ReDim sideDOOS(1) : ReDim interlockDOOS(1) : ReDim headDOOS(1)

        If Me.m_AL.Item("Glass " & sOPMode & " Sill Offset") IsNot Nothing Then
            'ok, i know we have letting
            'go up here on this.  AND WE HAVE GLASS OPEN...
            sillOS(0) = Me.m_AL.Item("Glass " & sOPMode & " Sill Offset").f
            sideOS(0) = Me.m_AL.Item("Glass " & sOPMode & " Side Offset").f
            interlockOS(0) = Me.m_AL.Item("Glass " & sOPMode & " Interlock Offset").f
            headOS(0) = Me.m_AL.Item("Glass " & sOPMode & " Head Offset").f
            sillDOOS(0) = Me.m_AL.Item("Daylight Opening " & sOPMode & " Sill Offset from Glass").f
            sideDOOS(0) = Me.m_AL.Item("Daylight Opening " & sOPMode & " Side Offset from Glass").f
            interlockDOOS(0) = Me.m_AL.Item("Daylight Opening " & sOPMode & " Interlock Offset from Glass").f
            headDOOS(0) = Me.m_AL.Item("Daylight Opening " & sOPMode & " Head Offset from Glass").f
        Else
            ' The index 0 offsets keep their zero defaults in this case.
            ExistGlass = False
        End If
        If InStr(1, Mid(sOP, 2, 1), "O") > 0 Then
            sOPMode = "Operating"
        Else
            sOPMode = "Fixed"
        End If

        If Me.m_AL.Item("Glass " & sOPMode & " Sill Offset") IsNot Nothing Then
            'ok, i know we have letting
            'go up here on this.  AND WE HAVE GLASS OPEN...
            sillOS(1) = Me.m_AL.Item("Glass " & sOPMode & " Sill Offset").f
            ' The second sash reads the same keys with Side and Interlock swapped. Its interlock
            ' value becomes its left offset at the divider, and its side value becomes its right
            ' offset at the frame edge.
            sideOS(1) = Me.m_AL.Item("Glass " & sOPMode & " Interlock Offset").f
            interlockOS(1) = Me.m_AL.Item("Glass " & sOPMode & " Side Offset").f
            headOS(1) = Me.m_AL.Item("Glass " & sOPMode & " Head Offset").f
            sillDOOS(1) = Me.m_AL.Item("Daylight Opening " & sOPMode & " Sill Offset from Glass").f
            sideDOOS(1) = Me.m_AL.Item("Daylight Opening " & sOPMode & " Interlock Offset from Glass").f
            interlockDOOS(1) = Me.m_AL.Item("Daylight Opening " & sOPMode & " Side Offset from Glass").f
            headDOOS(1) = Me.m_AL.Item("Daylight Opening " & sOPMode & " Head Offset from Glass").f
        Else
            ExistGlass2 = False
        End If
        'divider...
        'now i need to check for the divider meeting style.
        'this is done automatically for a double hung.
        'is it not, if not... that should already be
        'known by the frame design... and now meeting style.... i.e. the division...
        'OX = Divider placement from origin
        'XO = Divider placement from ending...
        'Proportion = Divider placement from non-divider side...
        If InStr(meetingStyle, "Proportion") > 0 Then
            If InStr(meetingStyle, "Left") > 0 Then
                'it is measured from the left... so that is fine.
            Else
                ' Converts a distance measured from the right into one from the left. For example,
                ' cFW 40 and proportional 10 give 30.
                proportional = cFW - proportional 'measured from the other side.
            End If
        ElseIf InStr(meetingStyle, "Percent") > 0 Then
            'this is assumed as a percent...
            If InStr(meetingStyle, "Glass") > 0 Then
                proportional = (cFW - sideOS(0) - interlockOS(0) - sideOS(1) - interlockOS(1)) * proportional
                If InStr(meetingStyle, "Left") > 0 Then
                    'it is measured from the left... so that is fine.
                Else
                    proportional = (cFW - sideOS(0) - interlockOS(0) - sideOS(1) - interlockOS(1)) - proportional 'measured from the other side.
                End If
            Else
                'could be... daylight opening percent.. too.
                If InStr(meetingStyle, "Left") > 0 Then
                    proportional = (cFW - sideOS(0) - interlockOS(0) - sideOS(1) - interlockOS(1) - sideDOOS(0) - interlockDOOS(0) - sideDOOS(1) - interlockDOOS(1)) * proportional
                Else
                    proportional = (cFW - sideOS(0) - interlockOS(0) - sideOS(1) - interlockOS(1) - sideDOOS(0) - interlockDOOS(0) - sideDOOS(1) - interlockDOOS(1)) * (1 - proportional)
                End If
                proportional = proportional + sideDOOS(0) + interlockDOOS(0)
            End If
            proportional = proportional + sideOS(0) + interlockOS(0)
        ElseIf sOP = "OX" Then
            'sideOS(0) is left
            'interlockOS(0) is right
            proportional = (sideOS(0) + proportional + interlockOS(0))
        ElseIf sOP = "XO" Then
            'sideOS(1) is left
            'interlockOS(1) is right
            proportional = (cFW - (sideOS(1) + proportional + interlockOS(1)))
        End If

        'divider end.
        Dim glX() As Single
        Dim glY() As Single
        Dim gr2X() As Single
        Dim gr2Y() As Single
        Dim DOx() As Single
        Dim DOy() As Single
        Dim DO2x() As Single
        Dim DO2y() As Single
        Dim k As Integer
        ReDim glX(1) : ReDim glY(1) : ReDim gr2X(1) : ReDim gr2Y(1)
        ReDim DOx(1) : ReDim DOy(1) : ReDim DO2x(1) : ReDim DO2y(1)

        k = 0
        'done with it...
        glX(0) = StartX + sideOS(0)
        glY(0) = StartY + sillOS(0)
        gr2X(0) = StartX + proportional - interlockOS(0)
        gr2Y(0) = StartY + cFH - headOS(0)
        glX(1) = StartX + proportional + sideOS(1)
        glY(1) = StartY + sillOS(1)
        gr2X(1) = StartX + cFW - interlockOS(1)
        gr2Y(1) = StartY + cFH - headOS(1)
        For k = 0 To 1
            ' Each daylight box sits inside its glass box by the daylight offsets.
            DOx(k) = glX(k) + sideDOOS(k)
            DOy(k) = glY(k) + sillDOOS(k) 'start here.
            DO2x(k) = gr2X(k) - interlockDOOS(k)
            DO2y(k) = gr2Y(k) - headDOOS(k)
        Next k
        'door is same.
        'door offset is for the initial drawing of the horizontal/vertical/operational things.
        'from the beginning offset of gl(k),gr(k)...
        If bFirstGo = True Then
            gl = New Glass 'NEW : 20081010
            If sOP = "DoubleHung" Then
                glDO = New Glass
            End If
        Else
            If sOP = "DoubleHung" Then
                gl = glass(1) 'same reference, CHANGE it all. TOP glass.
                glDO = glass(0) 'same reference, CHANGE it all. BOTTOM GLASS.
            Else
                gl = glass(0)
            End If
        End If
        ' Segments are cleared before redrawing so repeated calls do not pile up lines on the
        ' reused Glass objects.
        gl.oPC.ClearPrimes() 'CLEAR THE PRIMES, we re-draw this b1t@h.
        gl.GlassSegments.Clear() 'clear each of the segments.
        gl.DOSegments.Clear()
        If sOP = "DoubleHung" Then
            glDO.oPC.ClearPrimes() 'CLEAR THE PRIMES, we re-draw this b1t@h.
            glDO.GlassSegments.Clear() 'clear each of the segments.
            glDO.DOSegments.Clear()
        End If
        i = 0
        Dim GlassDrawingNotComplete As Boolean = True
        Dim bGlass As Boolean
        Dim bDO As Boolean
        Dim YCoord As Single
        Dim YCoord2 As Single
        Dim g3X As Single
        Dim sLayerName As String
        ' Pass 0 draws the outside frame. Each following pass uses "Additional Detail i" while its
        ' Sill Offset key exists, so the first missing index ends the details. The next pass draws
        ' the glass and sets bDO. The pass after that draws the daylight opening, sets bGlass and
        ' ends the loop.
        While GlassDrawingNotComplete
            'the minute that the YCoord = endingY, then we stop the op...
            'LDG = 3/8 TG = 3/32 DO = 1 1/8 + 1/16 = 1 1/8 + 2/32 = 3/32.
            'NEW>.. 20081010
            'DO arc top + 1/4 (glass)...
            'DO arc bottom - 1/4' (glass)...
            'NEW...
            'Stiles thickness = 20081010
            If i = 0 Then
                'first BOX
                'given the Following...
                'frame Width, frame Height, NOT AN ARC
                'BOTTOM FRAME STILE WIDTH.
                'BOTTOM FRAME OFFSETS FOR UNDEROPSERVABLE...
                SillOffset = 0 : SideOffset = 0 : InterlockOffset = 0 : HeadOffset = 0
                sLayerName = "Outside Frame"
            ElseIf Not IsNothing(Me.m_AL.Item("Additional Detail " & CStr(i) & " Sill Offset")) Then
                SillOffset = Me.m_AL.Item("Additional Detail " & CStr(i) & " Sill Offset").f
                SideOffset = Me.m_AL.Item("Additional Detail " & CStr(i) & " Left Side Offset").f
                InterlockOffset = Me.m_AL.Item("Additional Detail " & CStr(i) & " Right Side Offset").f
                HeadOffset = Me.m_AL.Item("Additional Detail " & CStr(i) & " Head Offset").f
                sLayerName = "Inside Frame"
            Else
                If bDO = False Then
                    If sOP = "DoubleHung" Then
                        'normal side...
                        'This is a special inclusion for this frame...
                        'no trim or flange builds up it's own interlock correctly.
                        SillOffset = sillOS(0) + proportional + headOS(0) + sillOS(1) 'ON THE FRAME.
                    Else
                        SillOffset = sillOS(1)
                    End If
                    SideOffset = sideOS(1)
                    InterlockOffset = interlockOS(1)
                    HeadOffset = headOS(1)
                    bDO = True
                    sLayerName = "Glass"
                ElseIf bGlass = False Then
                    If sOP = "DoubleHung" Then
                        SillOffset = sillOS(0) + proportional + headOS(0) + sillOS(1) + sillDOOS(1)
                    Else
                        SillOffset = sillOS(1) + sillDOOS(1)
                    End If
                    SideOffset = sideOS(1) + sideDOOS(1)
                    InterlockOffset = interlockOS(1) + interlockDOOS(1)
                    HeadOffset = headOS(1) + headDOOS(1)
                    bGlass = True
                    sLayerName = "Daylight Opening"
                End If
            End If

            'glNO FLANGE, JUST A BOX. so we can compute our
            ' stuff immediately...
            Dim DrawStartX As Single
            DrawStartX = 0
            Dim YWidth1 As Single
            Dim DO2AngleSeg As Single
            If i <> 0 Then
                'we can compute the angles here...
                'for this we need the TOTAL HEIGHT.
                'i cnt draw a 2nd extension that is triangular though...
                YWidth1 = (HeadOffset / Math.Cos(sglAnglex) - (SideOffset * Math.Tan(sglAnglex)))
                DO2AngleSeg = (HeadOffset / Math.Cos(sglAnglex)) 'it's ok the CSP is here... 
            End If
            ' With a short side the outline has vertical sides of height sSE, less the sill offset
            ' and the slope drop.
            If sSE > 0 Then
                DrawWidth = cFW - SideOffset - InterlockOffset
                DrawHeight = sSE - YWidth1 - SillOffset
                DO2AngleY = sSE - YWidth1 - SillOffset
                DrawStartX = StartX + SideOffset
                'here i need to compute the that starting location
                'of the flange. as we have to add down the height.
            Else
                ' With no short side the shape is a triangle, so each base corner moves inward
                ' along the slope: SillOffset / Tan plus SideOffset / Sin. At 45 degrees with sill
                ' 1 and side 1 that is 1 + 1.414 = 2.414 per side, so the width shrinks by 4.83.
                DrawWidth = cFW - 2 * CSng(SillOffset / Math.Tan(sglAnglex) + SideOffset / Math.Sin(sglAnglex))
                ' A zero height makes the vertical side segments zero length, and the YCoord <>
                ' YCoord2 checks then skip them.
                DrawHeight = 0
                DO2AngleY = 0
                DrawStartX = StartX + SillOffset / Math.Tan(sglAnglex) + SideOffset / Math.Sin(sglAnglex)

            End If
            'width needs to be changed to the angle.
            'ok so we have the angle widths that we must use to extend the X and Y
            'coordinates.
            'compute the Angle's Length....
            If bGlass Then
                ' Only the daylight opening layer is filled solid. The frame, detail and glass
                ' layers stay transparent.
                pf = DorroTo.RenderControl.Primes.PrimeFill.Solid
            Else
                pf = DorroTo.RenderControl.Primes.PrimeFill.None
            End If
            'was ldg.
            Dim dr As DorroTo.RenderControl.Primes.DrawRegion
            dr = New DorroTo.RenderControl.Primes.DrawRegion(pf)
            'here we need to base the DrawHeight and DrawWidth on the movement 
            'of the arc.
            If bGlass Then
                'NEED TO CHECK THIS IN COMPARISON TO SINGLE DR.
                'DOStartX needs to be the value, as we have no ANGLE.  
                'Now one would think that we are good here.
                'if we have positive +1 
                'then use if not
                'meaning that it doesnt matter what is changed in between... 
                If sOP = "DoubleHung" Then
                    ' For DoubleHung the bottom sash daylight box is a plain rectangle. Its height
                    ' is proportional less the daylight sill and head offsets.
                    glDO.DOStartX = StartX + sideOS(0) + sideDOOS(0)
                    glDO.DOStartY = StartY + sillOS(0) + sillDOOS(0)
                    glDO.DOWidth = (cFW - interlockOS(0) - sideOS(0) - interlockDOOS(0) - sideDOOS(0))
                    glDO.DOHeight = proportional - sillDOOS(0) - headDOOS(0) 'time to use the proportionate division, the glDoorSide.
                    glDO.DOSegments.AddLineSegment(glDO.DOStartX, glDO.DOStartY, glDO.DOStartX, glDO.DOStartY + glDO.DOHeight)
                    glDO.DOSegments.AddLineSegment(glDO.DOStartX, glDO.DOStartY + glDO.DOHeight, glDO.DOStartX + glDO.DOWidth, glDO.DOStartY + glDO.DOHeight)
                    glDO.DOSegments.AddLineSegment(glDO.DOStartX + glDO.DOWidth, glDO.DOStartY + glDO.DOHeight, glDO.DOStartX + glDO.DOWidth, glDO.DOStartY)
                    glDO.DOSegments.AddLineSegment(glDO.DOStartX + glDO.DOWidth, glDO.DOStartY, glDO.DOStartX, glDO.DOStartY)

                End If
                gl.DOStartX = DrawStartX
                gl.DOStartY = StartY + SillOffset
                gl.DOWidth = DrawWidth

                If sOP = "DoubleHung" Then
                    gl.DOHeight = sSE - DO2AngleSeg - SillOffset - HeadOffset
                Else
                    gl.DOHeight = cFH - DO2AngleSeg - SillOffset
                End If

            ElseIf bDO Then
                'STUFF IN HERE HAS ALREADY BEEN COMPUTED.
                'COMPUTED AT THE TOP OF THE IFLOOP. 
                'now for the original glass dimensions
                'next, now we get into the code...
                If sOP = "DoubleHung" Then
                    'GL IS TOP... So THAT IS THE DO OF THE BOTTOM DOOR... THAT IS THE R FOR 2
                    '
                    glDO.StartX = StartX + sideOS(0)
                    ' The bottom sash glass is a rectangle as tall as proportional.
                    glDO.StartY = StartY + sillOS(0)
                    glDO.Width = cFW - interlockOS(0) - sideOS(0)
                    glDO.Height = proportional 'the glDO width is 100% equal to proportional. 
                    glDO.GlassSegments.AddLineSegment(glDO.StartX, glDO.StartY, glDO.StartX, glDO.StartY + glDO.Height) 'right
                    glDO.GlassSegments.AddLineSegment(glDO.StartX, glDO.StartY + glDO.Height, glDO.StartX + glDO.Width, glDO.StartY + glDO.Height)
                    glDO.GlassSegments.AddLineSegment(glDO.StartX + glDO.Width, glDO.StartY + glDO.Height, glDO.StartX + glDO.Width, glDO.StartY)
                    glDO.GlassSegments.AddLineSegment(glDO.StartX + glDO.Width, glDO.StartY, glDO.StartX, glDO.StartY)
                End If
                gl.StartX = DrawStartX
                gl.StartY = StartY + SillOffset
                gl.Width = DrawWidth
                'proportional IS NEW. WE ARE GOING TO HAVE FAKE GLAZING IN EXISTENCE.
                If sOP = "DoubleHung" Then
                    'GL IS THE DO, not the normal glass...
                    gl.Height = sSE - DO2AngleSeg - sillOS(0) - proportional - headOS(0) - sillOS(1) - headOS(1)
                Else
                    gl.Height = cFH - DO2AngleSeg - SillOffset
                End If
            End If
            ' The outline runs up the left side, up the left slope to the peak at mid-width, down
            ' the right slope, down the right side and back along the base.
            YCoord = StartY + SillOffset
            YCoord2 = YCoord + DrawHeight
            ' Vertical sides of zero length are skipped rather than added as empty segments.
            If YCoord <> YCoord2 Then
                dr.AddLine(DrawStartX, YCoord, DrawStartX, YCoord2)
                If bGlass Then
                    gl.DOSegments.AddLineSegment(DrawStartX, YCoord, DrawStartX, YCoord2)
                ElseIf bDO Then
                    gl.GlassSegments.AddLineSegment(DrawStartX, YCoord, DrawStartX, YCoord2)
                End If
            End If
            'done.
            YCoord = YCoord2
            YCoord2 = StartY + cFH - DO2AngleSeg
            ' The peak is always at half the frame width, whatever the side offsets are.
            g3X = StartX + cFW / 2
            dr.AddLine(DrawStartX, YCoord, g3X, YCoord2)
            If bGlass Then
                gl.DOSegments.AddLineSegment(DrawStartX, YCoord, g3X, YCoord2)
            ElseIf bDO Then
                gl.GlassSegments.AddLineSegment(DrawStartX, YCoord, g3X, YCoord2)
            End If
            'done.
            g3X = DrawStartX + DrawWidth
            DrawStartX = StartX + cFW / 2
            YCoord = YCoord2
            YCoord2 = StartY + SillOffset + DO2AngleY
            dr.AddLine(DrawStartX, YCoord, g3X, YCoord2)
            If bGlass Then
                gl.DOSegments.AddLineSegment(DrawStartX, YCoord, g3X, YCoord2)
            ElseIf bDO Then
                gl.GlassSegments.AddLineSegment(DrawStartX, YCoord, g3X, YCoord2)
            End If

            DrawStartX = g3X
            YCoord = YCoord2
            YCoord2 = StartY + SillOffset
            If YCoord <> YCoord2 Then
                dr.AddLine(DrawStartX, YCoord, DrawStartX, YCoord2)
                If bGlass Then
                    gl.DOSegments.AddLineSegment(DrawStartX, YCoord, DrawStartX, YCoord2)
                ElseIf bDO Then
                    gl.GlassSegments.AddLineSegment(DrawStartX, YCoord, DrawStartX, YCoord2)
                End If
            End If
            g3X = DrawStartX - DrawWidth
            YCoord = YCoord2
            dr.AddLine(DrawStartX, YCoord, g3X, YCoord)

            If bGlass Then
                gl.DOSegments.AddLineSegment(DrawStartX, YCoord, g3X, YCoord)
            ElseIf bDO Then
                gl.GlassSegments.AddLineSegment(DrawStartX, YCoord, g3X, YCoord)
            End If
            Dim lc As DorroTo.RenderControl.Primes.LayerContainer
            lc = New DorroTo.RenderControl.Primes.LayerContainer(sLayerName)
            lc.AddPrime(dr)
            'line from BASE of DO to parallel of Base Flange...
            oALLayers.Add(lc)
            ' For DoubleHung the bottom sash rectangle is added to the same layer as the top sash
            ' outline.
            If sOP = "DoubleHung" Then
                If bGlass Then
                    dr = New DorroTo.RenderControl.Primes.DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.Solid)
                    Dim gls As LineSegment
                    For Each gls In glDO.DOSegments
                        dr.AddLine(gls.StartX, gls.StartY, gls.EndX, gls.EndY)
                    Next
                    lc.AddPrime(dr)
                ElseIf bDO Then
                    dr = New DorroTo.RenderControl.Primes.DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.None)
                    Dim gls As LineSegment
                    For Each gls In glDO.GlassSegments 'if this were to hit edges... this would be b1t@h
                        dr.AddLine(gls.StartX, gls.StartY, gls.EndX, gls.EndY)
                    Next
                    lc.AddPrime(dr)
                End If
                'trimming down.
                'stuff for trimming here now.
                If Not IsNothing(Me.m_AL.Item("Additional Detail " & (k + 1) & " Type")) Then
                    'EITHER A TRIM OR A ROOF STICK... If it happens to be here..
                    'ITALIC
                    'LINE LENGTH ON THE TOP OF THE INTERLOCK EXTENSION POINT. assume it's a line here. it might be an arc
                    'i dunno. but the code for this should be near identical to the above code.
                    'again prime to prime comparison though.

                    YCoord = StartY + sillOS(0) + proportional - headDOOS(0)
                    lc.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(DrawStartX - DrawWidth, YCoord, DrawStartX, YCoord, 0, System.Drawing.Color.White, CShort(0)))
                End If
            End If
            'we drew another DO.. w00t !@X$!@
            If bGlass Then
                'the last drawn thing was glass.. so THIS WAS THE END...
                'THE ONLY THING IS, WE NEED TO ADD IT BOTH TO TO GLOBAL VARIABLE.
                'IF AND ONLY IF WE HAVE ONLY 1 GLASS...
                GlassDrawingNotComplete = False

                'ok.. time to add it to the globallist..
                If bFirstGo = True Then
                    If sOP = "DoubleHung" Then
                        glass.Add(glDO)
                        'wtf the top gets pealed first.. like some kind of AM station
                    End If
                    glass.Add(gl)
                End If
            End If
            'i++
            i = i + 1
            'we know we're done when both are drawn...
            'when bGlass = true
        End While 'end of GCN.
        '
        'What we basically want to do for the outline of the door - the meeting bar is
        'here. This should complete that part of the meeting style.
        'vertical only does a couple things. it can be a vertical operable...
        'it can however, work as an arc in the perspective of the bottom... 
        'basically, the bottom and the sign...
        ReDim arcPTS(2) : ReDim arcPTS2(2)
        If sOP = "Double Hung" Then
        ElseIf InStr(sOP, "L") > 0 Then
            'special only shape for std shape...
            'arc points are the arc points...
            arcPTS(0) = DOx(1) + DrawWidth
            arcPTS2(0) = DOy(1)
            arcPTS(1) = DOx(1)
            arcPTS2(1) = DOy(1) + DrawHeight / (2)
            arcPTS(2) = DOx(1) + DrawWidth
            arcPTS2(2) = DOy(1) + DO2AngleY
            'start, center, end.  like as center arc.
        ElseIf InStr(sOP, "R") > 0 Then
            arcPTS(0) = DOx(1)
            arcPTS2(0) = DOy(1)
            arcPTS(1) = DOx(1) + DrawWidth
            arcPTS2(1) = DOy(1) + DO2AngleY / (2)
            arcPTS(2) = DOx(1)
            arcPTS2(2) = DOy(1) + DrawHeight
        ElseIf InStr(sOP, "H") > 0 Then
            'ok, this shall be BY BACON an angle.  I will only go to a 45 dec angle 
            'for this so it can always be SQUARE.
        End If
        'RECAP: center point is also start point...
        If arcPTS(0) > 0 Then
            Dim lc As DorroTo.RenderControl.Primes.LayerContainer
            lc = New DorroTo.RenderControl.Primes.LayerContainer("Operation")
            lc.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(arcPTS(0), arcPTS2(0), arcPTS(1), arcPTS2(1), CShort(0), System.Drawing.Color.White, CShort(1)))
            lc.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(arcPTS(1), arcPTS2(1), arcPTS(2), arcPTS2(2), CShort(0), System.Drawing.Color.White, CShort(1)))
            oALLayers.Add(lc)
            're applied the line to the pentagon to drawlines array, and to the pline.
        End If


        Return oALPrimeData
    End Function
End Class
