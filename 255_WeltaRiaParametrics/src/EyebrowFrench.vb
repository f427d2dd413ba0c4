' Builds the layered outline drawing of a two-leaf door whose head is a circular arc, appending
' render layers to the list it is given. DrawMeLayers reads the frame size, arc radius, operation
' code and proportion from m_AL, finds where the two leaves divide, and derives glass and
' daylight-opening rectangles for each leaf from an offset set chosen per leaf. It then emits, in
' order, an outer frame outline, optional inner frame and interlock details, a glass layer, a
' daylight-opening layer and finally the swing-indicator lines. Every arc is centred on the
' frame's vertical centre line, at a depth below the sill chosen so the top of the circle touches
' the frame head. The glass list is filled with Glass objects on the first build; later builds
' clear those objects and refill them by index.
Imports WeltaRia.Interface.Contracts
Imports DorroTo.RenderControl.Primes

''' <summary>
''' Draws the eyebrow French door. All of the work is in DrawMeLayers, which uses the m_AL parameter
''' lookup and the glass list.
''' </summary>
Public Class EyebrowFrench
    Inherits Parametric

    ''' <summary>
    ''' The constructor does nothing; every value is read again from m_AL on each DrawMeLayers call.
    ''' </summary>
    Public Sub New()

    End Sub

#Region "DrawMe"
    ''' <summary>
    ''' Appends layers to oALLayers in this order: Outside Frame, Inside Of Frame (only when a
    ''' Frame-type detail exists), Glass, Daylight Opening, then up to two Operation layers.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        '----------------------------
        ' Builds the shape for the
        ' eyebrow French door
        '----------------------------
        Dim alFramePrimes As New System.Collections.ArrayList
        ' Each offset array has two entries: index 0 for the left leaf and index 1 for the right
        ' leaf.
        Dim dOffset1() As Single     'Distance from bottom of frame to bottom of glass
        Dim dOffset2() As Single     'Distance from side of frame to side of glass
        Dim dOffset3() As Single     'Distance from bottom of glass to bottom of DO
        Dim dOffset4() As Single     'Distance from side of glass to side of DO
        Dim dOffset5 As Single       'Distance from interlock to side of DO
        Dim dOffset6 As Single       'Distance from side of frame to side of DO
        Dim dOffset7() As Single     'Distance from head of frame to head of glass
        Dim dOffset8() As Single     'Distance from head of glass to head of DO

        Dim dFrWid As Double       'Overall frame width
        Dim dFrHgt As Double       'Overall frame height
        Dim dFrRad As Double       'Radius of frame curvature
        Dim dShortSide As Double    'Length of short side
        Dim dFrameX As Double      'X axis of circle
        Dim dBottomOfRadius As Double
        Dim dStartX As Double
        Dim dStartY As Double
        Dim sOptOp As String
        Dim sProp1 As String
        Dim dProp1 As Single
        Dim dOffset9() As Single     'Distance from interlock to side of glass
        Dim dOffset10() As Single     'Distance from interlock side of glass to DO
        Dim bRadio As String       'Whether this is for the fixed or operating light
        Dim dEyebrowFrameLength As Double 'Length of the eyebrows along the frame
        Dim dAngleFromCenter As Double 'Angle from the center of the frame radius
        Dim dEyebrowFrameRise As Double 'Width of the eyebrow
        Dim dShortSideRad As Double 'Short side of the eyebrow on radius if present
        Dim dStartOfShortSide As Double 'Start of short side height
        ' The ...Left arrays hold the daylight-opening corners for both leaves (0 left, 1 right),
        ' and the ...Glass arrays hold the glass corners.
        Dim daStartXLeft() As Single
        Dim daStartYLeft() As Single
        Dim daEndXLeft() As Single
        Dim daEndYLeft() As Single
        Dim daStartXGlass() As Single
        Dim daStartYGlass() As Single
        Dim daEndXGlass() As Single
        Dim daEndYGlass() As Single
        Dim bDrawLeft, bDrawRight As Boolean
        Dim bPCGlass As Boolean
        Dim iCnt As Integer

        Dim oGlassPrimes As DorroTo.RenderControl.Primes.PrimeFill
        Dim oGlass As Glass
        Dim oGlassLayer As DorroTo.RenderControl.Primes.LayerContainer
        Dim oGlassRegion As DorroTo.RenderControl.Primes.DrawRegion
        ' Holds the end angle of the arc being drawn, in radians; dAngleFromCenter holds the start
        ' angle.
        Dim dFrStartX As Double
        Dim bCreateGlass As Boolean
        ' Left X of whichever outline is being built. It is reused by the frame, details, glass
        ' and daylight opening, and the swing code reads whatever value is left.
        Dim dStartOfInside As Double
        ' dStartOfInsideHead, dInterlock and dDOInterlock are set in the detail loop and read
        ' again when a leaf's opening is rebuilt for its swing.
        Dim dWidthOfInside, dStartOfInsideHead, dEyebrowHeadHgt, dInterlock As Single
        Dim dEyebrowSideOffset As Single, dEyebrowSillOffset As Single
        Dim dDOInterlock As Single
        Dim oDOGlassLayer As DorroTo.RenderControl.Primes.LayerContainer
        ' True while the left or right leaf's offset keys exist; a False value skips that leaf's
        ' glass and daylight opening.
        Dim bGlassSeL, bGlassSeR As Boolean

        '----------------------------
        ' only want to create glass objects once, otherwise
        ' they are recreated for each render control
        '----------------------------
        If glass Is Nothing Then
            ' An empty list is handled like a missing one, so Glass objects are also created when
            ' an earlier build added none.
            glass = New GlassList
            bCreateGlass = True
        Else
            If glass.Count > 0 Then
                bCreateGlass = False
            Else
                bCreateGlass = True
            End If
        End If

        '----------------------------
        ' Get the parameter values
        '----------------------------
        dFrWid = CDbl(m_AL("Frame Width").f)
        ' Width, height and radius are read with no presence check, so they are expected to exist.
        ' Frame Short Side is optional and stays 0 when absent.
        dFrHgt = CDbl(m_AL("Frame Height").f)
        dFrRad = CDbl(m_AL("Frame Radius").f)
        If Not m_AL("Frame Short Side") Is Nothing Then
            dShortSide = CDbl(m_AL("Frame Short Side").f)
        End If

        ' The arc centre sits dBottomOfRadius below the sill, at y = dStartY - dBottomOfRadius, so
        ' the top of the circle lands at dStartY - (R - H) + R = dStartY + H, the frame head. E.g.
        ' R 45 and H 40 put the centre 5 below the sill; a radius smaller than the height puts it
        ' above.
        dBottomOfRadius = dFrRad - dFrHgt

        dFrameX = CDbl(m_AL("Frame X-Axis").f)

        ' StartX and StartY are the frame's lower-left corner. Y grows upward, since heads are
        ' placed at dStartY + dFrHgt.
        dStartX = CDbl(m_AL("StartX").f)
        dStartY = CDbl(m_AL("StartY").f)

        ' get optional op params 
        If Not m_AL("Operation") Is Nothing Then
            ' With no Operation entry, sOptOp stays Nothing. InStr then finds no 'O' in either
            ' letter test, so both leaves use the Fixed keys.
            sOptOp = m_AL("Operation").sB
        End If

        ' Together these set dProp1, the X distance from dStartX to the dividing line between the
        ' two leaves.
        sProp1 = m_AL("Proportion Type").sB
        dProp1 = m_AL("Proportion").f

        '----------------------------
        ' Dimension the offset arrays
        '----------------------------
        ReDim dOffset1(1)
        ' Each array gets slots 0 and 1. Entries for a leaf whose keys are absent stay 0, so the
        ' later arithmetic still runs on them.
        ReDim dOffset2(1)
        ReDim dOffset9(1)
        ReDim dOffset7(1)
        ReDim dOffset3(1)
        ReDim dOffset4(1)
        ReDim dOffset10(1)
        ReDim dOffset8(1)

        '----------------------------
        ' Determine fixed or operating
        ' for offset parameters
        '----------------------------
        If InStr(1, Mid(sOptOp, 1, 1), "O") > 0 Then ' operating
            ' An 'O' as the first character selects the Operating keys for the left leaf; any
            ' other character, or none, selects Fixed. E.g. 'OX' gives an Operating left leaf and
            ' a Fixed right leaf.
            bRadio = "Operating"
        Else
            bRadio = "Fixed"
        End If

        ' Each flag is turned off only when its leaf's Sill Offset key is missing. The swing code
        ' then rebuilds that leaf's opening from the interlock position.
        bGlassSeL = True
        bGlassSeR = True

        '----------------------------
        ' Read in the offsets from operating
        ' or fixed light dimensions
        '----------------------------
        If Not m_AL("Glass " & bRadio & " Sill Offset") Is Nothing Then
            ' Only the Sill Offset key is tested. The other seven keys of the same set are read on
            ' the assumption that they come with it.
            dOffset1(0) = m_AL("Glass " & bRadio & " Sill Offset").f
            dOffset2(0) = m_AL("Glass " & bRadio & " Side Offset").f
            dOffset9(0) = m_AL("Glass " & bRadio & " Interlock Offset").f
            dOffset7(0) = m_AL("Glass " & bRadio & " Head Offset").f
            dOffset3(0) = m_AL("Daylight Opening " & bRadio & " Sill Offset from Glass").f
            dOffset4(0) = m_AL("Daylight Opening " & bRadio & " Side Offset from Glass").f
            dOffset10(0) = m_AL("Daylight Opening " & bRadio & " Interlock Offset from Glass").f
            dOffset8(0) = m_AL("Daylight Opening " & bRadio & " Head Offset from Glass").f
        Else
            bGlassSeL = False
        End If

        ' The second character selects the right leaf's set independently of the first.
        If InStr(1, Mid(sOptOp, 2, 1), "O") > 0 Then ' operating
            bRadio = "Operating"
        Else
            bRadio = "Fixed"
        End If

        ' The right leaf reads the Fixed or Operating keys of the second letter, with the Side and
        ' Interlock values trading places. Index 2/4 then always means the leaf's left edge,
        ' and index 9/10 its right edge.
        If Not m_AL("Glass " & bRadio & " Sill Offset") Is Nothing Then
            dOffset1(1) = m_AL("Glass " & bRadio & " Sill Offset").f
            dOffset2(1) = m_AL("Glass " & bRadio & " Interlock Offset").f
            dOffset9(1) = m_AL("Glass " & bRadio & " Side Offset").f
            dOffset7(1) = m_AL("Glass " & bRadio & " Head Offset").f
            dOffset3(1) = m_AL("Daylight Opening " & bRadio & " Sill Offset from Glass").f
            dOffset4(1) = m_AL("Daylight Opening " & bRadio & " Interlock Offset from Glass").f
            dOffset10(1) = m_AL("Daylight Opening " & bRadio & " Side Offset from Glass").f
            dOffset8(1) = m_AL("Daylight Opening " & bRadio & " Head Offset from Glass").f
        Else
            bGlassSeR = False
        End If

        '----------------------------
        ' Calculate the glass positions for the operating and fixed lights
        ' based upon proportions and required center
        '----------------------------
        If InStr(sProp1, "Proportion") > 0 Then
            '----------------------------
            ' This will coerce the mullion to the left 
            ' or right side of the overall opening based
            ' upon the requested proportion
            '----------------------------
            If InStr(sProp1, "Left") <= 0 Then
                ' A plain Proportion is a leaf width measured from the left when the type contains
                ' 'Left', and from the right otherwise. E.g. width 72 and proportion 30 from the
                ' right put the dividing line at 42.
                dProp1 = dFrWid - dProp1
            End If
        ElseIf InStr(sProp1, "Percent") > 0 Then
            '----------------------------
            ' This will coerce the mullion 
            ' position to the requested percentage
            ' It considers the glass sizes and 
            ' DO sizes
            '----------------------------
            If InStr(sProp1, "Glass") > 0 Then 'the operation is proportioned with respect to the GLASS as opposed to DO
                ' Glass percentages take a fraction of the glass-only width: the frame width less
                ' both leaves' side and interlock offsets. E.g. width 72 with offsets 2, 1, 1, 2
                ' leaves 66, and a fraction of 0.5 gives 33 of left glass.
                dProp1 = CSng(dFrWid - dOffset2(0) - dOffset9(0) - dOffset2(1) - dOffset9(1)) * dProp1
                If InStr(sProp1, "Left") <= 0 Then
                    ' When measured from the right, the left glass gets the remainder, 66 - 33
                    ' here, which equals the total times (1 - fraction).
                    dProp1 = CSng(dFrWid - dOffset2(0) - dOffset9(0) - dOffset2(1) - dOffset9(1)) - dProp1
                End If
            Else 'the proportion is based off the DAYLIGHT OPENING now.
                If InStr(sProp1, "Left") > 0 Then
                    ' Daylight-opening percentages also remove both leaves' DO insets before
                    ' scaling. A right-measured type multiplies by (1 - fraction) directly.
                    dProp1 = CSng(dFrWid - dOffset2(0) - dOffset9(0) - dOffset2(1) - dOffset9(1) - dOffset4(0) - dOffset10(0) - dOffset4(1) - dOffset10(1)) * dProp1
                Else
                    dProp1 = CSng(dFrWid - dOffset2(0) - dOffset9(0) - dOffset2(1) - dOffset9(1) - dOffset4(0) - dOffset10(0) - dOffset4(1) - dOffset10(1)) * (1 - dProp1)
                End If
                ' Adding back the left leaf's DO side and interlock insets turns the left DO width
                ' into the left glass width.
                dProp1 = dProp1 + dOffset4(0) + dOffset10(0)
            End If

            ' Adding the left glass side and interlock offsets turns the left glass width into the
            ' dividing-line position. In the example, 33 + 2 + 1 = 36, so the left glass runs from
            ' 2 to 35 and the right glass from 37 to 70.
            dProp1 = dProp1 + dOffset2(0) + dOffset9(0)
        ElseIf sOptOp = "OX" Then
            ' These branches are reached only when the type names neither Proportion nor Percent.
            ' For 'OX', Proportion is the left glass width; for 'XO', it is the right glass width;
            ' for any other code it is used as the dividing-line position unchanged.
            dProp1 = dOffset2(0) + dProp1 + dOffset9(0)
        ElseIf sOptOp = "XO" Then
            ' E.g. 'XO', width 72, right offsets 1 and 2 and a right glass of 30 give a dividing
            ' line at 72 - 33 = 39.
            dProp1 = dFrWid - (dOffset2(1) + dProp1 + dOffset9(1))
        End If

        '----------------------------
        ' Build the outer frame
        '----------------------------
        Dim bDrawmullion As Boolean = True
        bPCGlass = True
        bDrawLeft = False
        bDrawRight = False
        iCnt = 0
        ' Each corner array holds slot 0 for the left leaf and slot 1 for the right leaf.
        daStartXGlass = New Single(1) {}
        daStartYGlass = New Single(1) {}
        daEndXGlass = New Single(1) {}
        daEndYGlass = New Single(1) {}
        daStartXLeft = New Single(1) {}
        daStartYLeft = New Single(1) {}
        daEndXLeft = New Single(1) {}
        daEndYLeft = New Single(1) {}

        ' The left glass runs from the jamb side offset to the dividing line less its interlock
        ' offset, and from the sill offset up to the frame head less the head offset. This is a
        ' bounding rectangle; the arc cut-off is applied when the outline is drawn.
        daStartXGlass(0) = dStartX + dOffset2(0)
        daStartYGlass(0) = dStartY + dOffset1(0)
        daEndXGlass(0) = dStartX + dProp1 - dOffset9(0)
        daEndYGlass(0) = dStartY + dFrHgt - dOffset7(0)

        ' The right glass starts past the dividing line by its index-1 interlock value and ends at
        ' the far jamb.
        daStartXGlass(1) = dStartX + dProp1 + dOffset2(1)
        daStartYGlass(1) = dStartY + dOffset1(1)
        daEndXGlass(1) = dStartX + dFrWid - dOffset9(1)
        daEndYGlass(1) = dStartY + dFrHgt - dOffset7(1)

        iCnt = 0
        Do
            ' Each daylight opening is its glass rectangle shrunk by the DO offset on every edge.
            daStartXLeft(iCnt) = daStartXGlass(iCnt) + dOffset4(iCnt)
            daStartYLeft(iCnt) = daStartYGlass(iCnt) + dOffset3(iCnt)
            daEndXLeft(iCnt) = daEndXGlass(iCnt) - dOffset10(iCnt)
            daEndYLeft(iCnt) = daEndYGlass(iCnt) - dOffset8(iCnt)
            iCnt = iCnt + 1
        Loop Until iCnt > 1

        ' The outer outline uses zero insets. The Inside Of Frame loop reuses the same formulas
        ' with each detail's offsets.
        dEyebrowSillOffset = 0
        dEyebrowSideOffset = 0
        dEyebrowHeadHgt = 0
        oGlassPrimes = DorroTo.RenderControl.Primes.PrimeFill.Solid
        oGlassRegion = New DorroTo.RenderControl.Primes.DrawRegion(oGlassPrimes)
        ' This is the straight jamb height below the arc: the circle's height above its centre at
        ' x = W/2, minus the centre's depth below the sill. E.g. W 72, R 45, H 40 give sqrt(2025 -
        ' 1296) - 5 = 27 - 5 = 22.
        dEyebrowFrameLength = Math.Sqrt((dFrRad - dEyebrowHeadHgt) ^ 2 - (dFrWid / 2 - dEyebrowSideOffset) ^ 2) - dBottomOfRadius - dEyebrowSillOffset
        If dEyebrowFrameLength > 0 Then
            dEyebrowFrameRise = dFrWid - 2 * dEyebrowSideOffset
        Else
            ' When the circle reaches sill level inside the frame width there are no jambs, and
            ' the outline width is the chord at sill height. E.g. R 50 with the centre 30 below
            ' the sill gives 2 x sqrt(2500 - 900) = 80. A NaN length, which occurs when W/2
            ' exceeds R, also fails the > 0 test and lands here.
            dEyebrowFrameRise = 2 * Math.Sqrt((dFrRad - dEyebrowHeadHgt) ^ 2 - (dBottomOfRadius + dEyebrowSillOffset) ^ 2)
        End If
        ' Centres the outline horizontally in the frame.
        dStartOfInside = dStartX + dFrWid / 2 - dEyebrowFrameRise / 2
        dStartOfShortSide = dStartY + dEyebrowSillOffset
        '----------------------------
        ' Calculate the angle from the center of the radius
        ' to the center line of eyebrows, radian
        '----------------------------
        If dEyebrowFrameLength > 0 Then
            ' acos(half-width / radius) is the angle above horizontal at which the arc meets the
            ' jamb. W 72 and R 45 give acos(0.8), about 0.6435 rad.
            dAngleFromCenter = Math.Acos((dFrWid / 2 - dEyebrowSideOffset) / (dFrRad - dEyebrowHeadHgt))
        Else
            ' Without jambs, the arc meets the sill where its height above the centre equals
            ' dBottomOfRadius, which is why asin is used.
            dAngleFromCenter = Math.Asin((dBottomOfRadius + dEyebrowSillOffset) / (dFrRad - dEyebrowHeadHgt))
        End If
        ' The arc is symmetric about the centre line, so it ends at pi minus the start angle. The
        ' span passed to AddArc is then pi - 2 x angle, about 1.854 rad in the example.
        dFrStartX = Math.PI - dAngleFromCenter
        '----------------------------
        ' Draws the side lines, the arc
        ' and the bottom line
        '----------------------------
        If dEyebrowFrameLength > 0 Then
            ' The left jamb, arc, right jamb and sill line are added in that order. Both jamb
            ' lines are left out when the jamb length is not positive.
            oGlassRegion.AddLine(CSng(dStartOfInside), CSng(dStartOfShortSide), _
                                 CSng(dStartOfInside), CSng(dStartOfShortSide + dEyebrowFrameLength))
        End If
        ' Centred on the frame's centre line at dBottomOfRadius below the sill, with the radius
        ' reduced by the head inset.
        oGlassRegion.AddArc(CSng(dStartX + dFrWid / 2), CSng(dStartY - dBottomOfRadius), CSng(dFrRad - dEyebrowHeadHgt), CSng(dAngleFromCenter), CSng(dFrStartX - dAngleFromCenter))
        If dEyebrowFrameLength > 0 Then
            oGlassRegion.AddLine(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide + dEyebrowFrameLength), _
                                 CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide))
        End If
        ' The sill line is always drawn, across the full outline width.
        oGlassRegion.AddLine(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide), _
                             CSng(dStartOfInside), CSng(dStartOfShortSide))
        '----------------------------
        ' Add the prime to the shape primes 
        '----------------------------

        Dim sLayerName As String = "Outside Frame"
        oGlassLayer = New DorroTo.RenderControl.Primes.LayerContainer(sLayerName)
        oGlassLayer.AddPrime(oGlassRegion)

        ' Add the layer to the collection
        oALLayers.Add(oGlassLayer)

        ' This layer collects both inset outlines and interlock lines. It reaches oALLayers only
        ' from the Frame branch, so interlock lines appear only when some Frame-type detail
        ' exists.
        oGlassLayer = New DorroTo.RenderControl.Primes.LayerContainer("Inside Of Frame")
        iCnt = 1
        ' Details are numbered from 1 and read until the first missing Type key, so the numbering
        ' must have no gaps.
        While Not IsNothing(m_AL("Additional Detail " & CStr(iCnt) & " Type"))
            If InStr(m_AL("Additional Detail " & CStr(iCnt) & " Type").sB, "Frame") > 0 Then
                oGlassRegion = New DorroTo.RenderControl.Primes.DrawRegion(oGlassPrimes)
                ' Side Offset sets both the outline's left X and the side inset used in the arc
                ' formulas; Sill Offset likewise sets both the start height and the jamb
                ' reduction.
                dStartOfInside = dStartX + m_AL("Additional Detail " & CStr(iCnt) & " Side Offset").f
                dStartOfShortSide = dStartY + m_AL("Additional Detail " & CStr(iCnt) & " Sill Offset").f
                dEyebrowHeadHgt = m_AL("Additional Detail " & CStr(iCnt) & " Head Offset").f
                dEyebrowSideOffset = m_AL("Additional Detail " & CStr(iCnt) & " Side Offset").f
                dEyebrowSillOffset = m_AL("Additional Detail " & CStr(iCnt) & " Sill Offset").f
                ' The same jamb, width and angle formulas as the outer outline, using this
                ' detail's head, side and sill offsets.
                dEyebrowFrameLength = Math.Sqrt((dFrRad - dEyebrowHeadHgt) ^ 2 - (dFrWid / 2 - dEyebrowSideOffset) ^ 2) - dBottomOfRadius - dEyebrowSillOffset
                If dEyebrowFrameLength > 0 Then
                    dEyebrowFrameRise = dFrWid - 2 * dEyebrowSideOffset
                Else
                    dEyebrowFrameRise = 2 * Math.Sqrt((dFrRad - dEyebrowHeadHgt) ^ 2 - (dBottomOfRadius + dEyebrowSillOffset) ^ 2)
                End If

                '----------------------------
                ' Calculate the angle from the center of the radius
                ' to the center line of eyebrows, radian
                '----------------------------
                If dEyebrowFrameLength > 0 Then
                    dAngleFromCenter = Math.Acos((dFrWid / 2 - dEyebrowSideOffset) / (dFrRad - dEyebrowHeadHgt))
                Else
                    dAngleFromCenter = Math.Asin((dBottomOfRadius + dEyebrowSillOffset) / (dFrRad - dEyebrowHeadHgt))
                End If
                dFrStartX = Math.PI - dAngleFromCenter
                '----------------------------
                ' Draws the side lines, the arc
                ' and the bottom line
                '----------------------------
                If dEyebrowFrameLength > 0 Then
                    oGlassRegion.AddLine(CSng(dStartOfInside), CSng(dStartOfShortSide), _
                                         CSng(dStartOfInside), CSng(dStartOfShortSide + dEyebrowFrameLength))
                End If
                oGlassRegion.AddArc(CSng(dStartX + dFrWid / 2), CSng(dStartY - dBottomOfRadius), CSng(dFrRad - dEyebrowHeadHgt), CSng(dAngleFromCenter), CSng(dFrStartX - dAngleFromCenter))
                If dEyebrowFrameLength > 0 Then
                    oGlassRegion.AddLine(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide + dEyebrowFrameLength), _
                                         CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide))
                End If
                oGlassRegion.AddLine(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide), _
                                     CSng(dStartOfInside), CSng(dStartOfShortSide))
                oGlassLayer.AddPrime(oGlassRegion)
                ' The Contains check keeps the shared layer from being added once for each Frame
                ' detail.
                If Not oALLayers.Contains(oGlassLayer) Then oALLayers.Add(oGlassLayer)
            Else
                ' This works out to dStartY + dFrHgt, the frame head, because daEndYLeft(0) is the
                ' head less offsets 7 and 8.
                dStartOfInsideHead = daEndYLeft(0) + dOffset8(0) + dOffset7(0)
                ' With an 'Interlock Offset from Operating' key, a single line is drawn. It is
                ' measured from the frame centre line when the left leaf operates, and back from
                ' the right leaf's DO left edge otherwise.
                If Not m_AL("Additional Detail " & CStr(iCnt) & " Interlock Offset from Operating") Is Nothing Then
                    If InStr(1, Mid(sOptOp, 1, 1), "O") > 0 Then ' operating
                        dInterlock = CDbl(dStartX + dFrWid / 2 + m_AL("Additional Detail " & CStr(iCnt) & " Interlock Offset from Operating").f)
                    Else
                        dInterlock = daStartXLeft(1) - m_AL("Additional Detail " & CStr(iCnt) & " Interlock Offset from Operating").f
                    End If
                    ' Interlock lines run from the current dStartOfShortSide up to the frame head.
                    ' That value is the sill of the last Frame detail drawn before this one, or
                    ' the frame sill if there was none.
                    oGlassLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(dInterlock, dStartOfShortSide, dInterlock, dStartOfInsideHead, 0, System.Drawing.Color.White, 0))
                Else
                    ' Otherwise two lines straddle the midpoint of the gap between the two
                    ' daylight openings. E.g. a left DO ending at 34 and a right DO starting at
                    ' 40, with offset 2, give lines at 36 and 38.
                    dInterlock = daEndXLeft(0) + (daStartXLeft(1) - daEndXLeft(0)) / 2
                    dDOInterlock = m_AL("Additional Detail " & CStr(iCnt) & " Interlock Offset from Center of Interlock").f
                    oGlassLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(dInterlock - dDOInterlock / 2, dStartOfShortSide, dInterlock - dDOInterlock / 2, dStartOfInsideHead, 0, System.Drawing.Color.White, 0))
                    oGlassLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(dInterlock + dDOInterlock / 2, dStartOfShortSide, dInterlock + dDOInterlock / 2, dStartOfInsideHead, 0, System.Drawing.Color.White, 0))
                End If

            End If
            iCnt = iCnt + 1
        End While

        '----------------------------
        ' Build outer, inside glass and
        ' glass daylight opening
        '----------------------------
        Dim bSkip As Boolean
        iCnt = 0
        oGlassLayer = New DorroTo.RenderControl.Primes.LayerContainer("Glass")
        oDOGlassLayer = New DorroTo.RenderControl.Primes.LayerContainer("Daylight Opening")
        ' Each leaf gets a solid glass region and a Window-filled daylight-opening region. Both
        ' are copied into the leaf's Glass object as segment lists.
        For iCnt = 0 To 1
            '----------------------------
            ' This causes the glass and DO to skip if the left or right
            ' side isn't present.
            '----------------------------
            If iCnt = 0 And bGlassSeL = True Then
                bSkip = False
            ElseIf iCnt = 1 And bGlassSeR = True Then
                bSkip = False
            Else
                bSkip = True
            End If

            If bSkip = False Then
                oGlassPrimes = DorroTo.RenderControl.Primes.PrimeFill.Solid
                oGlassRegion = New DorroTo.RenderControl.Primes.DrawRegion(oGlassPrimes)


                ' On reuse, each Glass is fetched by leaf index, so the list order must match the
                ' left-then-right order in which it was filled.
                If bCreateGlass Then
                    oGlass = New Glass
                Else
                    oGlass = glass.Item(iCnt)
                End If


                ' Clearing first keeps a reused Glass from piling up primes and segments from
                ' earlier builds.
                oGlass.oPC.ClearPrimes()
                oGlass.GlassSegments.Clear()
                oGlass.DOSegments.Clear()

                oGlass.GlassShape = WindowTypes.frenchdoor

                ' The Glass keeps the leaf's glass bounding rectangle.
                oGlass.StartX = CDbl(daStartXGlass(iCnt))
                oGlass.StartY = CDbl(daStartYGlass(iCnt))
                oGlass.Width = CDbl(daEndXGlass(iCnt) - daStartXGlass(iCnt))
                oGlass.Height = CDbl(daEndYGlass(iCnt) - daStartYGlass(iCnt))

                dStartOfInside = daStartXGlass(iCnt)
                dStartOfShortSide = daStartYGlass(iCnt)

                '----------------------------
                ' This builds the side
                ' line of the glass
                '----------------------------
                If iCnt = 0 Then
                    ' For the left leaf, the left edge is the jamb and is shortened by the arc,
                    ' using the frame formula with glass offsets. For the right leaf, the left
                    ' edge is at the interlock and runs the full glass height.
                    dEyebrowFrameLength = Math.Sqrt((dFrRad - dOffset7(iCnt)) ^ 2 - (dFrWid / 2 - dOffset2(iCnt)) ^ 2) - dBottomOfRadius - dOffset1(iCnt)
                Else
                    dEyebrowFrameLength = oGlass.Height
                End If
                If iCnt = 0 Then
                    ' The reverse holds for the right edge. It is full height on the left leaf. On
                    ' the right leaf it is the jamb and uses dOffset9(1), which holds the Side
                    ' offset after the swap.
                    dShortSideRad = oGlass.Height  'the head height to glass is the same as the two sides... so it doesn't matter which one we use!
                Else
                    dShortSideRad = Math.Sqrt((dFrRad - dOffset7(iCnt)) ^ 2 - (dFrWid / 2 - dOffset9(iCnt)) ^ 2) - dBottomOfRadius - dOffset1(iCnt)
                End If

                dEyebrowFrameRise = oGlass.Width

                '----------------------------
                ' Calculate the angle from the center of the radius
                ' to the center line of eyebrows, radian
                '----------------------------
                If iCnt = 0 Then 'if the operate is left (reverse angle)
                    ' The angles place the arc's interlock end dOffset9 from the vertical through
                    ' the circle centre, and its jamb end W/2 - dOffset2 from it. The left leaf
                    ' reflects both with pi - x so the arc covers the left half. E.g. r 44,
                    ' dOffset9 1 and 34 give a start near 1.594, an end near 2.454 and a span of
                    ' about 0.86 rad.
                    dAngleFromCenter = Math.PI - Math.Acos(dOffset9(iCnt) / (dFrRad - dOffset7(iCnt)))
                    dFrStartX = Math.PI - Math.Acos((dFrWid / 2 - dOffset2(iCnt)) / (dFrRad - dOffset7(iCnt)))
                Else
                    ' For the right leaf the arc runs from the jamb end, at the smaller angle, up
                    ' toward the interlock end near the top.
                    dAngleFromCenter = Math.Acos((dFrWid / 2 - dOffset9(iCnt)) / (dFrRad - dOffset7(iCnt)))
                    dFrStartX = Math.Acos(dOffset2(iCnt) / (dFrRad - dOffset7(iCnt)))
                End If
                '----------------------------
                ' Draws the bottom outer line
                '----------------------------
                If dEyebrowFrameLength > 0 Then
                    ' This first line is the leaf's left vertical edge, drawn upward from the
                    ' glass sill. It is skipped when its length is not positive.
                    oGlassRegion.AddLine(CSng(dStartOfInside), CSng(dStartOfShortSide), _
                                         CSng(dStartOfInside), CSng(dStartOfShortSide + dEyebrowFrameLength))
                    ' Each region call is repeated into GlassSegments, so the Glass object carries
                    ' the same outline as the drawing.
                    oGlass.GlassSegments.AddLineSegment(CSng(dStartOfInside), CSng(dStartOfShortSide), _
                                                        CSng(dStartOfInside), CSng(dStartOfShortSide + dEyebrowFrameLength))
                End If
                oGlassRegion.AddArc(CSng(dStartX + dFrWid / 2), CSng(dStartY - dBottomOfRadius), CSng(dFrRad - dOffset7(iCnt)), CSng(dAngleFromCenter), CSng(dFrStartX - dAngleFromCenter))
                oGlass.GlassSegments.AddRadiusSegment(CSng(dFrRad - dOffset7(iCnt)), CSng(dStartX + dFrWid / 2), CSng(dStartY - dBottomOfRadius), CSng(dAngleFromCenter), CSng(dFrStartX - dAngleFromCenter))

                ' The right vertical edge is drawn downward only when its length is positive. Its
                ' top is the full glass height for the left leaf and the arc-limited jamb height
                ' for the right leaf.
                If dShortSideRad > 0 Then
                    '----------------------------
                    ' Draws the inside radius line
                    '----------------------------
                    If iCnt = 0 Then
                        oGlassRegion.AddLine(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide + oGlass.Height), _
                                             CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide))
                        oGlass.GlassSegments.AddLineSegment(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide + oGlass.Height), _
                                                            CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide))
                    Else
                        oGlassRegion.AddLine(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide + dShortSideRad), _
                                             CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide))
                        oGlass.GlassSegments.AddLineSegment(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide + dShortSideRad), _
                                                            CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide))
                    End If
                End If
                '----------------------------
                ' Draws the head eyebrow line
                '----------------------------
                oGlassRegion.AddLine(CSng(dStartOfInside + oGlass.Width), CSng(dStartOfShortSide), _
                                     CSng(dStartOfInside), CSng(dStartOfShortSide))
                ' The last segment is the glass's bottom edge at the sill, drawn right to left.
                oGlass.GlassSegments.AddLineSegment(CSng(dStartOfInside + oGlass.Width), CSng(dStartOfShortSide), _
                                                    CSng(dStartOfInside), CSng(dStartOfShortSide))

                '----------------------------
                ' Add the prime to the shape primes 
                '----------------------------

                oGlassLayer.AddPrime(oGlassRegion)

                ' New Glass objects are added only on the creating pass, in leaf order.
                If bCreateGlass Then
                    glass.Add(oGlass)
                End If
                ''''''''''''''''''''''''''''''''''
                '    Daylight opening glass.
                ''''''''''''''''''''''''''''''''''
                '----------------------------
                ' Change the prime type to 
                ' filled (transparent) glass
                '----------------------------
                oGlassPrimes = DorroTo.RenderControl.Primes.PrimeFill.Window

                '----------------------------
                ' instantiate a new glass region
                '----------------------------
                Dim oDORegion As New DorroTo.RenderControl.Primes.DrawRegion(oGlassPrimes)
                ' The DO bounds come from the shrunk rectangles computed before the frame was
                ' drawn.
                oGlass.DOStartX = CDbl(daStartXLeft(iCnt))
                oGlass.DOStartY = CDbl(daStartYLeft(iCnt))
                oGlass.DOWidth = CDbl(daEndXLeft(iCnt) - daStartXLeft(iCnt))
                oGlass.DOHeight = CDbl(daEndYLeft(iCnt) - daStartYLeft(iCnt))

                dStartOfInside = daStartXLeft(iCnt)
                dStartOfShortSide = daStartYLeft(iCnt)
                ' On every edge the daylight-opening inset is the sum of the glass and DO offsets.
                ' The DO arc therefore shares the glass arc's centre, with radius R - dOffset7 -
                ' dOffset8.
                dEyebrowHeadHgt = dOffset7(iCnt) + dOffset8(iCnt)
                dOffset6 = dOffset2(iCnt) + dOffset4(iCnt)
                dOffset5 = dOffset9(iCnt) + dOffset10(iCnt)
                dEyebrowSillOffset = dOffset1(iCnt) + dOffset3(iCnt)

                '----------------------------
                ' This builds the left side
                ' line of the glass
                '----------------------------
                If iCnt = 0 Then
                    ' The same side-length rules as the glass, with the combined insets.
                    dEyebrowFrameLength = Math.Sqrt((dFrRad - dEyebrowHeadHgt) ^ 2 - (dFrWid / 2 - dOffset6) ^ 2) - dBottomOfRadius - dEyebrowSillOffset
                Else
                    dEyebrowFrameLength = oGlass.DOHeight
                End If
                If iCnt = 0 Then
                    dShortSideRad = oGlass.DOHeight  'the head height to glass is the same as the two sides... so it doesn't matter which one we use!
                Else
                    dShortSideRad = Math.Sqrt((dFrRad - dEyebrowHeadHgt) ^ 2 - (dFrWid / 2 - dOffset5) ^ 2) - dBottomOfRadius - dEyebrowSillOffset
                End If

                dEyebrowFrameRise = oGlass.DOWidth

                '----------------------------
                ' Calculate the angle from the center of the radius
                ' to the center line of eyebrows, radian
                '----------------------------
                If iCnt = 0 Then
                    ' Repeats the glass angle calculation with the combined insets and the smaller
                    ' radius.
                    dAngleFromCenter = Math.PI - Math.Acos((dOffset10(iCnt) + dOffset9(iCnt)) / (dFrRad - dOffset8(iCnt) - dOffset7(iCnt)))
                    dFrStartX = Math.PI - Math.Acos((dFrWid / 2 - dOffset4(iCnt) - dOffset2(iCnt)) / (dFrRad - dOffset8(iCnt) - dOffset7(iCnt)))
                Else
                    dAngleFromCenter = Math.Acos((dFrWid / 2 - dOffset10(iCnt) - dOffset9(iCnt)) / (dFrRad - dOffset8(iCnt) - dOffset7(iCnt)))
                    dFrStartX = Math.Acos((dOffset4(iCnt) + dOffset2(iCnt)) / (dFrRad - dOffset8(iCnt) - dOffset7(iCnt)))
                End If

                '----------------------------
                ' Draws the bottom outer line
                '----------------------------
                If dEyebrowFrameLength > 0 Then
                    oDORegion.AddLine(CSng(dStartOfInside), CSng(dStartOfShortSide), _
                                      CSng(dStartOfInside), CSng(dStartOfShortSide + dEyebrowFrameLength))
                    oGlass.DOSegments.AddLineSegment(CSng(dStartOfInside), CSng(dStartOfShortSide), _
                                                     CSng(dStartOfInside), CSng(dStartOfShortSide + dEyebrowFrameLength))

                End If
                ' Concentric with the frame and glass arcs.
                oDORegion.AddArc(CSng(dStartX + dFrWid / 2), CSng(dStartY - dBottomOfRadius), CSng(dFrRad - dOffset8(iCnt) - dOffset7(iCnt)), CSng(dAngleFromCenter), CSng(dFrStartX - dAngleFromCenter))
                oGlass.DOSegments.AddRadiusSegment(CSng(dFrRad - dOffset8(iCnt) - dOffset7(iCnt)), CSng(dStartX + dFrWid / 2), CSng(dStartY - dBottomOfRadius), CSng(dAngleFromCenter), CSng(dFrStartX - dAngleFromCenter))

                If dShortSideRad > 0 Then
                    '----------------------------
                    ' Draws the right side line
                    '----------------------------
                    If iCnt = 0 Then
                        oDORegion.AddLine(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide + oGlass.DOHeight), _
                                          CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide))
                        oGlass.DOSegments.AddLineSegment(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide + oGlass.DOHeight), _
                                                         CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide))
                    Else
                        oDORegion.AddLine(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide + dShortSideRad), _
                                          CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide))
                        oGlass.DOSegments.AddLineSegment(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide + dShortSideRad), _
                                                         CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide))
                    End If
                End If
                '----------------------------
                ' Draws the head eyebrow line
                '----------------------------
                oDORegion.AddLine(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide), _
                                  CSng(dStartOfInside), CSng(dStartOfShortSide))
                oGlass.DOSegments.AddLineSegment(CSng(dStartOfInside + dEyebrowFrameRise), CSng(dStartOfShortSide), _
                                                 CSng(dStartOfInside), CSng(dStartOfShortSide))

                oDOGlassLayer.AddPrime(oDORegion)

            End If
        Next

        ' Add the layer to the collection
        If Not oGlassLayer Is Nothing Then
            ' Glass is appended before Daylight Opening. Both layers were created above, so both
            ' are added even when both leaves were skipped and they are empty.
            oALLayers.Add(oGlassLayer)
            oALLayers.Add(oDOGlassLayer)
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '                   SWING(S)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''' 

        '----------------------------
        ' Build the ops arrays
        '----------------------------
        Dim daStartXOp(2) As Single
        Dim daStartYOp(2) As Single

        '----------------------------
        ' If double hung, skip; otherwise 
        ' create the prime
        '----------------------------
        If sOptOp <> "Double Hung" Then
            '----------------------------
            ' Create the layer for the operation
            '----------------------------
            If InStr(sOptOp, "L") > 0 Then
                ' These branches use the dStartOfInside, dStartOfShortSide, dEyebrowFrameRise and
                ' dEyebrowFrameLength left by the last daylight opening drawn. That is the right
                ' leaf's when it is present. 'L' puts the apex at mid-height on the left edge;
                ' codes such as 'OX' match no branch.
                daStartXOp(0) = dStartOfInside + dEyebrowFrameRise
                daStartYOp(0) = dStartOfShortSide
                daStartXOp(1) = dStartOfInside
                daStartYOp(1) = dStartOfShortSide + dEyebrowFrameLength / 2
                daStartXOp(2) = dStartOfInside + dEyebrowFrameRise
                daStartYOp(2) = dStartOfShortSide + dEyebrowFrameLength
            ElseIf InStr(sOptOp, "R") > 0 Then
                ' 'R' mirrors this with the apex on the right edge.
                daStartXOp(0) = dStartOfInside
                daStartYOp(0) = dStartOfShortSide
                daStartXOp(1) = dStartOfInside + dEyebrowFrameRise
                daStartYOp(1) = dStartOfShortSide + dEyebrowFrameLength / 2
                daStartXOp(2) = dStartOfInside
                daStartYOp(2) = dStartOfShortSide + dEyebrowFrameLength
            ElseIf InStr(sOptOp, "A") > 0 Then
                ' 'A' draws a peak from the two sill corners to the head midpoint at dStartY +
                ' dFrHgt - dEyebrowHeadHgt.
                daStartXOp(0) = dStartOfInside
                daStartYOp(0) = dStartOfShortSide
                daStartXOp(1) = dStartOfInside + dEyebrowFrameRise / 2
                daStartYOp(1) = dStartY + dFrHgt - dEyebrowHeadHgt
                daStartXOp(2) = dStartOfInside + dEyebrowFrameRise
                daStartYOp(2) = dStartOfShortSide
            ElseIf InStr(sOptOp, "H") > 0 Then
            End If
        End If

        ' A Left Operation entry overwrites any points set from the operation code, so it takes
        ' precedence for the first swing layer.
        If Not m_AL("Left Operation") Is Nothing Then

            If bGlassSeL = False Then
                ' With no glass offsets for the left leaf, its opening is rebuilt from the values
                ' left over in dStartOfInside and dStartOfShortSide. The right edge goes at the
                ' near side of the interlock and the top at the frame head.
                daStartXLeft(0) = dStartOfInside
                daStartYLeft(0) = dStartOfShortSide
                daEndXLeft(0) = dInterlock - dDOInterlock / 2
                daEndYLeft(0) = dStartOfInsideHead
            End If

            ' 'Left' in the value puts the apex on the opening's left edge, halfway up the jamb,
            ' and returns to the full-height top at the interlock edge. The jamb height is
            ' recomputed from the frame radius with dOffset8, dOffset4 and dOffset3 only.
            If InStr(m_AL("Left Operation").sB, "Left") > 0 Then
                daStartXOp(0) = daEndXLeft(0)
                daStartYOp(0) = daStartYLeft(0)
                daStartXOp(1) = daStartXLeft(0)
                daStartYOp(1) = daStartYLeft(0) + (Math.Sqrt((dFrRad - dOffset8(0)) ^ 2 - (dFrWid / 2 - dOffset4(0)) ^ 2) - dBottomOfRadius - dOffset3(0)) / 2
                daStartXOp(2) = daEndXLeft(0)
                daStartYOp(2) = daEndYLeft(0)
            Else
                ' Otherwise the apex sits on the right (interlock) edge. The lines return to the
                ' top of the arc-limited left jamb.
                daStartXOp(0) = daStartXLeft(0)
                daStartYOp(0) = daStartYLeft(0)
                daStartXOp(1) = daEndXLeft(0)
                daStartYOp(1) = daStartYLeft(0) + (Math.Sqrt((dFrRad - dOffset8(0)) ^ 2 - (dFrWid / 2 - dOffset4(0)) ^ 2) - dBottomOfRadius - dOffset3(0)) / 2
                daStartXOp(2) = daStartXLeft(0)
                daStartYOp(2) = daStartYLeft(0) + (Math.Sqrt((dFrRad - dOffset8(0)) ^ 2 - (dFrWid / 2 - dOffset4(0)) ^ 2) - dBottomOfRadius - dOffset3(0))
            End If
        End If

        '----------------------------
        ' Draw the operation
        '----------------------------
        If daStartXOp(0) > 0 Then
            ' Each swing gets its own Operation layer. A first point at X 0 or less counts as
            ' unset, and no layer is drawn for it.
            Dim oLayerOperation As New DorroTo.RenderControl.Primes.LayerContainer("Operation")
            oLayerOperation.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(daStartXOp(0), daStartYOp(0), daStartXOp(1), daStartYOp(1), 0, System.Drawing.Color.White, 0))
            oLayerOperation.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(daStartXOp(1), daStartYOp(1), daStartXOp(2), daStartYOp(2), 0, System.Drawing.Color.White, 0))
            oALLayers.Add(oLayerOperation)
            ' Zeroing slot 0's X is enough: the second test reads nothing else, so it draws only
            ' if the Right Operation branch refills the points.
            daStartXOp(0) = 0
        End If


        If Not m_AL("Right Operation") Is Nothing Then

            '----------------------------
            ' Create a right swing
            '----------------------------
            If bGlassSeR = False Then
                ' With no glass offsets for the right leaf, its opening mirrors the left one about
                ' the frame centre line. E.g. dStartX 0, width 72, interlock 37, interlock offset
                ' 2 and left edge 3 give an opening from 36 to 69.
                daStartXLeft(1) = dStartX + dFrWid - (dInterlock - dStartX) + dDOInterlock / 2
                daStartYLeft(1) = dStartOfShortSide
                daEndXLeft(1) = dStartX + dFrWid - (dStartOfInside - dStartX)
                daEndYLeft(1) = dStartOfInsideHead
            End If

            '----------------------------
            ' Create a left swing
            '----------------------------
            If InStr(m_AL("Right Operation").sB, "Left") > 0 Then
                ' 'Left' puts the apex on the opening's left (interlock) edge and ends at the top
                ' of the arc-limited right jamb. Otherwise the apex is on the right edge and the
                ' lines return to the full-height top on the left.
                daStartXOp(0) = daEndXLeft(1)
                daStartYOp(0) = daStartYLeft(1)
                daStartXOp(1) = daStartXLeft(1)
                daStartYOp(1) = daStartYLeft(1) + (Math.Sqrt((dFrRad - dOffset8(1)) ^ 2 - (dFrWid / 2 - dOffset4(1)) ^ 2) - dBottomOfRadius - dOffset3(1)) / 2
                daStartXOp(2) = daEndXLeft(1)
                daStartYOp(2) = daStartYLeft(1) + (Math.Sqrt((dFrRad - dOffset8(1)) ^ 2 - (dFrWid / 2 - dOffset4(1)) ^ 2) - dBottomOfRadius - dOffset3(1))
            Else
                daStartXOp(0) = daStartXLeft(1)
                daStartYOp(0) = daStartYLeft(1)
                daStartXOp(1) = daEndXLeft(1)
                daStartYOp(1) = daStartYLeft(1) + (Math.Sqrt((dFrRad - dOffset8(1)) ^ 2 - (dFrWid / 2 - dOffset4(1)) ^ 2) - dBottomOfRadius - dOffset3(1)) / 2
                daStartXOp(2) = daStartXLeft(1)
                daStartYOp(2) = daEndYLeft(1)
            End If
        End If

        If daStartXOp(0) > 0 Then
            ' The right swing gets a second layer, created separately but with the same Operation
            ' name.
            Dim oLayerOperation As New DorroTo.RenderControl.Primes.LayerContainer("Operation")
            oLayerOperation.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(daStartXOp(0), daStartYOp(0), daStartXOp(1), daStartYOp(1), 0, System.Drawing.Color.White, 0))
            oLayerOperation.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(daStartXOp(1), daStartYOp(1), daStartXOp(2), daStartYOp(2), 0, System.Drawing.Color.White, 0))
            oALLayers.Add(oLayerOperation)
        End If

        ' The drawing itself is in oALLayers, which the caller passed ByRef; the return value is
        ' the separate alFramePrimes list.
        Return alFramePrimes

    End Function
#End Region


End Class
