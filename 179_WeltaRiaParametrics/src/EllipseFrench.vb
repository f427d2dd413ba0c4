' Draws a window with two side-by-side sashes as render layers. The head is made of three circular
' arcs: two small side arcs joined by a larger top arc. DrawMeLayers reads the frame size, radii,
' per-sash offsets and optional details from m_AL. From these it derives a head radius and the
' angle where the side arcs meet the head arc, then splits the width into sash 0 on the left and
' sash 1 on the right at a point set by the proportion settings. It appends layers in a fixed
' order: outside frame, optional inner frame and interlock lines, glass and daylight regions, then
' operation chevrons. It also fills or refreshes the glass list so each drawn sash carries its
' outline as segments as well.
Option Strict Off
Imports System.Drawing
Imports System.Math
Imports DorroTo.RenderControl

''' <summary>
''' Drawing state that outlives a call is kept in the glass list, whose Glass entries are reused by
''' sash index once the list holds any.
''' </summary>
Public Class EllipseFrench
    Inherits Parametric


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Appends layer containers to oALLayers, which is how the caller receives the drawing; nothing
    ''' is added to oALReturn here. Frame Width, Frame Height, both radii, StartX, StartY,
    ''' Proportion and Proportion Type are read without the Nothing check given to the optional
    ''' keys.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        Dim iInterlockWidth As Single
        Dim bMoveGlass As Boolean
        Dim bIncludeLeft, bIncludeRight As Boolean
        Dim bLogicString3, bLogicString4 As Boolean
        Dim bGlassInLoop As Boolean

        Dim iFrameWidth As Single
        Dim iFrameHeight As Single
        Dim iShortSide As Single
        Dim iMinorRadius As Single
        Dim iMajorRadius As Single
        Dim iEllipseRadius As Single 'radius of the head ellipse

        Dim ffs, sfs, sfd, sfh, sgs, sgd, sgi, sgh As Single()

        Dim iSideWidth() As Single
        Dim iSillStart() As Single
        Dim iBottomOfHead() As Single
        Dim iBottomOfSill() As Single
        Dim iLeftEdgeDO() As Single
        Dim iTopOfSill() As Single
        Dim iBT() As Single
        Dim iBC() As Single

        Dim iHeadOffset As Single
        Dim iSideOffset As Single
        Dim iSillOffset As Single
        Dim iDOSide As Single
        Dim iDOInterlock As Single
        Dim iSCRadiusIdx As Integer
        Dim iDetail As Integer
        Dim sLC As String

        Dim fEllipse As Double
        Dim fSideAngle As Double
        Dim StartAngle As Double
        Dim SweepAngle As Double
        Dim iRise As Double
        Dim EndAngle As Double

        Dim bAddGlass As Boolean
        Dim oALReturn As New ArrayList

        ' A missing or empty glass list means new Glass objects are built and added; a list with
        ' entries is refilled in place, entry N serving sash N.
        If glass Is Nothing Then
            glass = New GlassList
            bAddGlass = True
        ElseIf glass.Count > 0 Then
            bAddGlass = False
        Else
            bAddGlass = True
        End If

        iFrameWidth = m_AL("Frame Width").f
        iFrameHeight = m_AL("Frame Height").f
        ' Without this key the short side stays 0, so the straight sides have zero height and the
        ' side arcs start at the sill.
        If Not m_AL("Frame Short Side") Is Nothing Then
            iShortSide = m_AL("Frame Short Side").f
        End If

        iMinorRadius = m_AL("Frame Minor Radius").f
        iMajorRadius = m_AL("Frame Major Radius").f

        ' With a = Frame Width/2 − minor radius and b = Frame Height − short side − minor radius,
        ' the radius is minor + a / sin(2·atan(b/a)). Example: width 100, height 70, short side
        ' 40, minor 10 gives a = 40 and b = 20. Then 2·atan(0.5) ≈ 0.927 and its sine is 0.8, so
        ' the radius is 10 + 40/0.8 = 60. Half the width must differ from the minor radius, or a
        ' is zero and the division fails.
        iEllipseRadius = iMinorRadius + ((iFrameWidth / 2 - iMinorRadius) / Sin(Atan((iFrameHeight - iShortSide - iMinorRadius) / (iFrameWidth / 2 - iMinorRadius)) * 2))

        Dim oPrimeFill As DorroTo.RenderControl.Primes.PrimeFill
        Dim oGs As Glass
        Dim bPrimeContainer As DorroTo.RenderControl.Primes.LayerContainer
        Dim bPrimeContainerDO As DorroTo.RenderControl.Primes.LayerContainer
        Dim sToolType As String
        Dim oDR As DorroTo.RenderControl.Primes.DrawRegion
        Dim x11() As Single
        Dim y11() As Single
        Dim iPercentOfStart As Single
        Dim iPercentOfType As String
        Dim iStartX, iStartY As Single
        Dim x, y As Double
        Dim iHeightOfGlass As Double
        Dim iWidth As Double
        Dim iInterlockX As Single
        Dim iInterlockTop As Single
        Dim iInterlockRight As Single

        iStartX = m_AL("StartX").f
        iStartY = m_AL("StartY").f

        If Not m_AL("Operation") Is Nothing Then
            sToolType = m_AL("Operation").sB
        End If

        iPercentOfStart = m_AL("Proportion").f
        iPercentOfType = m_AL("Proportion Type").sB

        ' One slot per sash, 0 left and 1 right. ffs is the glass sill inset, sfs and sfd the
        ' glass left and right insets, and sfh the glass head inset. sgs, sgd, sgi and sgh are the
        ' daylight insets from the glass in the same order. ReDim zeroes them, so a sash with
        ' missing keys adds 0 to the sums below.
        ReDim ffs(1)
        ReDim sfd(1)
        ReDim sfs(1)
        ReDim sfh(1)
        ReDim sgs(1)
        ReDim sgi(1)
        ReDim sgd(1)
        ReDim sgh(1)

        Dim sOperating As String
        ' The first character decides which key family, Operating or Fixed, sash 0's offsets
        ' are read from, and the second character sash 1's.
        If InStr(1, Mid(sToolType, 1, 1), "O") > 0 Then
            sOperating = "Operating"
        Else
            sOperating = "Fixed"
        End If

        'make sure there is glass to show
        bLogicString3 = True
        bLogicString4 = True

        ' A sash is drawn only when its family's key exists. Without it its flag below stays
        ' False, the sash loop skips that sash, and the operation markers fall back on
        ' interlock geometry.
        If Not m_AL("Glass " & sOperating & " Sill Offset") Is Nothing Then
            ffs(0) = m_AL("Glass " & sOperating & " Sill Offset").f
            sfs(0) = m_AL("Glass " & sOperating & " Side Offset").f
            sfd(0) = m_AL("Glass " & sOperating & " Interlock Offset").f
            sfh(0) = m_AL("Glass " & sOperating & " Head Offset").f
            sgs(0) = m_AL("Daylight Opening " & sOperating & " Sill Offset from Glass").f
            sgd(0) = m_AL("Daylight Opening " & sOperating & " Side Offset from Glass").f
            sgi(0) = m_AL("Daylight Opening " & sOperating & " Interlock Offset from Glass").f
            sgh(0) = m_AL("Daylight Opening " & sOperating & " Head Offset from Glass").f
        Else
            bLogicString3 = False
        End If

        If InStr(1, Mid(sToolType, 2, 1), "O") > 0 Then
            sOperating = "Operating"
        Else
            sOperating = "Fixed"
        End If

        ' Sash 1 reads the keys of its family with side and interlock swapped. In every
        ' array, the s-side entry is the sash's left-edge offset and the d-side entry is its
        ' right-edge offset.
        If Not m_AL("Glass " & sOperating & " Sill Offset") Is Nothing Then
            ffs(1) = m_AL("Glass " & sOperating & " Sill Offset").f
            sfs(1) = m_AL("Glass " & sOperating & " Interlock Offset").f
            sfd(1) = m_AL("Glass " & sOperating & " Side Offset").f
            sfh(1) = m_AL("Glass " & sOperating & " Head Offset").f
            sgs(1) = m_AL("Daylight Opening " & sOperating & " Sill Offset from Glass").f
            sgd(1) = m_AL("Daylight Opening " & sOperating & " Interlock Offset from Glass").f
            sgi(1) = m_AL("Daylight Opening " & sOperating & " Side Offset from Glass").f
            sgh(1) = m_AL("Daylight Opening " & sOperating & " Head Offset from Glass").f
        Else
            bLogicString4 = False
        End If

        'translate into proportion
        If InStr(iPercentOfType, "Proportion") > 0 Then
            If InStr(iPercentOfType, "Left") <= 0 Then
                iPercentOfStart = iFrameWidth - iPercentOfStart
            End If
        ElseIf InStr(iPercentOfType, "Percent") > 0 Then

            ' The fraction applies to the total glass width G, the frame width less the four glass
            ' edge insets, and sash 0's two insets are added back at the end. Example: width 100,
            ' every inset 2, 0.4 with Left: G is 92, 0.4 × 92 = 36.8, plus 4 puts the split at
            ' 40.8. Sash 0's glass then spans 2 to 38.8, exactly 36.8 wide.
            If InStr(iPercentOfType, "Glass") > 0 Then
                iPercentOfStart = (iFrameWidth - sfs(0) - sfd(0) - sfs(1) - sfd(1)) * iPercentOfStart
                If InStr(iPercentOfType, "Left") <= 0 Then
                    iPercentOfStart = (iFrameWidth - sfs(0) - sfd(0) - sfs(1) - sfd(1)) - iPercentOfStart
                End If
            Else
                ' Here the base is the total daylight width, G less the four daylight insets.
                ' Without Left, the share 1 − p is taken directly, and sash 0's daylight insets
                ' are added back before its glass insets.
                If InStr(iPercentOfType, "Left") > 0 Then
                    iPercentOfStart = (iFrameWidth - sfs(0) - sfd(0) - sfs(1) - sfd(1) - sgd(0) - sgi(0) - sgd(1) - sgi(1)) * iPercentOfStart
                Else
                    iPercentOfStart = (iFrameWidth - sfs(0) - sfd(0) - sfs(1) - sfd(1) - sgd(0) - sgi(0) - sgd(1) - sgi(1)) * (1 - iPercentOfStart)
                End If
                iPercentOfStart = iPercentOfStart + sgd(0) + sgi(0)
            End If
            iPercentOfStart = iPercentOfStart + sfs(0) + sfd(0)
        Else
            ' The value is read as one sash's glass width. OX wraps sash 0's insets around it, and
            ' XO measures sash 1 back from the right edge. Any other operation string uses the
            ' value unchanged as a distance from StartX.
            If sToolType = "OX" Then
                iPercentOfStart = sfs(0) + iPercentOfStart + sfd(0)
            ElseIf sToolType = "XO" Then
                iPercentOfStart = iFrameWidth - (sfs(1) + iPercentOfStart + sfd(1))
            End If
        End If

        ' fEllipse repeats the angle used for iEllipseRadius. fSideAngle is the rest of a right
        ' angle, and each side arc hands over to the head arc at that angle. In the example above
        ' fEllipse ≈ 0.927 and fSideAngle ≈ 0.644 rad.
        fEllipse = Atan((iFrameHeight - iShortSide - iMinorRadius) / (iFrameWidth / 2 - iMinorRadius)) * 2
        fSideAngle = PI / 2 - fEllipse

        bMoveGlass = True
        bIncludeLeft = False
        bIncludeRight = False

        iSCRadiusIdx = 0

        ' Glass edges per sash: iSideWidth is the left x, iSillStart the bottom y, iBottomOfHead
        ' the right x and iBottomOfSill the top y. Here y grows from the sill toward the head.
        ReDim iSideWidth(1)
        ReDim iSillStart(1)
        ReDim iBottomOfHead(1)
        ReDim iBottomOfSill(1)
        ReDim iLeftEdgeDO(1)
        ReDim iTopOfSill(1)
        ReDim iBT(1)
        ReDim iBC(1)

        'calculate glass edges for each side
        iSideWidth(0) = iStartX + sfs(0)
        iSillStart(0) = iStartY + ffs(0)

        ' Sash 0 ends at the split less its right inset and sash 1 starts at the split plus its
        ' left inset, so the two glasses are sfd(0) + sfs(1) apart.
        iBottomOfHead(0) = iStartX + iPercentOfStart - sfd(0)
        iBottomOfSill(0) = iStartY + iFrameHeight - sfh(0)

        'second side
        iSideWidth(1) = iStartX + iPercentOfStart + sfs(1)
        iSillStart(1) = iStartY + ffs(1)

        iBottomOfHead(1) = iStartX + iFrameWidth - sfd(1)
        iBottomOfSill(1) = iStartY + iFrameHeight - sfh(1)

        'daylight opening edges for each side
        For iSCRadiusIdx = 0 To 1
            ' Each daylight edge lies inside its glass edge: the left and bottom move in by adding
            ' the sg insets, the right and top by subtracting them.
            iLeftEdgeDO(iSCRadiusIdx) = iSideWidth(iSCRadiusIdx) + sgd(iSCRadiusIdx)
            iTopOfSill(iSCRadiusIdx) = iSillStart(iSCRadiusIdx) + sgs(iSCRadiusIdx)

            iBT(iSCRadiusIdx) = iBottomOfHead(iSCRadiusIdx) - sgi(iSCRadiusIdx)
            iBC(iSCRadiusIdx) = iBottomOfSill(iSCRadiusIdx) - sgh(iSCRadiusIdx)
        Next

        ' Zero insets make the first region trace the frame's outside. The same variables serve as
        ' insets again in the detail loop and the daylight code.
        iSillOffset = 0
        iSideOffset = 0
        iHeadOffset = 0

        ' Option Strict Off lets the fill be set from plain integers, 0 here and 2 for daylight
        ' regions.
        oPrimeFill = 0
        oDR = New DorroTo.RenderControl.Primes.DrawRegion(oPrimeFill)
        iHeightOfGlass = iShortSide - iSillOffset
        y = iStartY + iSillOffset
        iWidth = iFrameWidth - 2 * iSideOffset
        x = iStartX + iFrameWidth / 2 - iWidth / 2
        StartAngle = 0
        SweepAngle = fSideAngle
        iRise = SweepAngle
        EndAngle = PI - iRise

        'make initial component
        'perimeter including frame
        oDR.AddLine(x, y, x, y + iHeightOfGlass)
        ' The outline runs up the left side, then along the left side arc, the head arc and the
        ' right side arc, down the right side and back along the sill. The side arcs have the
        ' minor radius and cover fSideAngle each. The head arc has the major radius, centred Frame
        ' Major Radius below the top, and runs from fSideAngle to π − fSideAngle, for example
        ' 0.644 to 2.498 rad.
        oDR.AddArc(iStartX + iMinorRadius, iStartY + iShortSide, iMinorRadius - iHeadOffset, PI - SweepAngle, SweepAngle - StartAngle)
        oDR.AddArc(iStartX + iFrameWidth / 2, iStartY + iFrameHeight - iMajorRadius, iMajorRadius - iHeadOffset, iRise, EndAngle - iRise)
        oDR.AddArc(iStartX + iFrameWidth - iMinorRadius, iStartY + iShortSide, iMinorRadius - iHeadOffset, StartAngle, SweepAngle - StartAngle)
        oDR.AddLine(x + iWidth, y + iHeightOfGlass, x + iWidth, y)
        oDR.AddLine(x + iWidth, y, x, y)

        sLC = "Outside Frame"
        bPrimeContainer = New DorroTo.RenderControl.Primes.LayerContainer(sLC)

        bPrimeContainer.AddPrime(oDR)
        oALLayers.Add(bPrimeContainer)

        'Draw second - beads in frame
        bPrimeContainer = New DorroTo.RenderControl.Primes.LayerContainer("Inside Of Frame")

        ' Details are numbered from 1 and read until the first missing Type key, so a gap in the
        ' numbering ends the loop.
        iDetail = 1

        Do Until IsNothing(m_AL("Additional Detail " & iDetail & " Type"))
            ' A type containing Frame draws an inset copy of the frame outline; any other type
            ' draws interlock lines.
            If InStr(m_AL("Additional Detail " & iDetail & " Type").sB, "Frame") > 0 Then

                x = iStartX + m_AL("Additional Detail " & iDetail & " Side Offset").f
                y = iStartY + m_AL("Additional Detail " & iDetail & " Sill Offset").f
                iHeadOffset = m_AL("Additional Detail " & iDetail & " Head Offset").f
                iSideOffset = m_AL("Additional Detail " & iDetail & " Side Offset").f
                iSillOffset = m_AL("Additional Detail " & iDetail & " Sill Offset").f

                ' The inset straight sides are short side less the sill inset tall. Once the sill
                ' inset reaches the short side, the sides are dropped and only the arcs and sill
                ' line remain. x is recomputed to StartX plus the side inset, the same value set
                ' above.
                iHeightOfGlass = iShortSide - iSillOffset
                iWidth = iFrameWidth - 2 * iSideOffset
                x = iStartX + iFrameWidth / 2 - iWidth / 2
                StartAngle = 0
                SweepAngle = fSideAngle
                iRise = SweepAngle
                EndAngle = PI - iRise

                oDR = New DorroTo.RenderControl.Primes.DrawRegion(oPrimeFill)
                If iHeightOfGlass > 0 Then
                    oDR.AddLine(x, y, x, y + iHeightOfGlass)
                End If
                ' x and y already include the side and sill insets, so subtracting them again puts
                ' each arc centre back on the frame's own centres. Only the radii shrink, by the
                ' head inset, which gives arcs concentric with the frame.
                oDR.AddArc(x + iMinorRadius - iSideOffset, y + iShortSide - iSillOffset, iMinorRadius - iHeadOffset, PI - SweepAngle, SweepAngle - StartAngle)
                oDR.AddArc(x + iFrameWidth / 2 - iSideOffset, y + iFrameHeight - iMajorRadius - iSillOffset, iMajorRadius - iHeadOffset, iRise, EndAngle - iRise)
                oDR.AddArc(x + iFrameWidth - iMinorRadius - iSideOffset, y + iShortSide - iSillOffset, iMinorRadius - iHeadOffset, StartAngle, SweepAngle - StartAngle)
                If iHeightOfGlass > 0 Then
                    oDR.AddLine(x + iWidth, y + iHeightOfGlass, x + iWidth, y)
                End If
                oDR.AddLine(x + iWidth, y, x, y)

                bPrimeContainer.AddPrime(oDR)
            Else
                'interlock lines
                iInterlockTop = iBC(0) + sgh(0) + sfh(0)
                ' iInterlockTop comes out as StartY + Frame Height, because the head insets added
                ' back cancel those subtracted when iBC(0) was built. The lines start at y as last
                ' set: StartY, or an earlier Frame detail's sill line.
                If Not m_AL("Additional Detail " & iDetail & " Interlock Offset from Operating") Is Nothing Then
                    ' A single line at half the frame width plus the given offset, with StartX not
                    ' added.
                    iInterlockX = iFrameWidth / 2 + m_AL("Additional Detail " & iDetail & " Interlock Offset from Operating").f
                    bPrimeContainer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(iInterlockX, y, iInterlockX, iInterlockTop, 0, Color.White, 0))
                Else
                    ' Otherwise the interlock is centred midway between sash 0's daylight right
                    ' edge and sash 1's daylight left edge, with one line half the given width to
                    ' each side. iInterlockX and iInterlockWidth are reused later for the
                    ' operation markers when a sash has no glass.
                    iInterlockX = iBT(0) + (iLeftEdgeDO(1) - iBT(0)) / 2
                    iInterlockWidth = m_AL("Additional Detail " & iDetail & " Interlock Offset from Center of Interlock").f
                    bPrimeContainer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(iInterlockX - iInterlockWidth / 2, y, iInterlockX - iInterlockWidth / 2, iInterlockTop, 0, Color.White, 0))
                    bPrimeContainer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(iInterlockX + iInterlockWidth / 2, y, iInterlockX + iInterlockWidth / 2, iInterlockTop, 0, Color.White, 0))
                End If
            End If
            iDetail += 1

        Loop
        ' The inner layer is appended only when at least one detail was read.
        If iDetail > 1 Then
            oALLayers.Add(bPrimeContainer)
        End If

        iSCRadiusIdx = 0
        bPrimeContainer = New DorroTo.RenderControl.Primes.LayerContainer("Glass")
        bPrimeContainerDO = New DorroTo.RenderControl.Primes.LayerContainer("Daylight Opening")

        'Bottom Sash - 0
        'Top Sash - 1
        For iSCRadiusIdx = 0 To 1
            ' A True bGlassInLoop means skip: a sash is drawn only when its key family was found
            ' earlier.
            If iSCRadiusIdx = 0 And bLogicString3 Then
                bGlassInLoop = False
            ElseIf iSCRadiusIdx = 1 And bLogicString4 Then
                bGlassInLoop = False
            Else
                bGlassInLoop = True
            End If

            If Not bGlassInLoop Then
                'Set layer and fill type

                oPrimeFill = 0
                oDR = New DorroTo.RenderControl.Primes.DrawRegion(oPrimeFill)


                ' A reused entry is cleared of primes and segments before refilling, so repeated
                ' calls do not stack geometry.
                If bAddGlass Then
                    oGs = New Glass
                Else
                    oGs = glass(iSCRadiusIdx)

                End If


                'clear gs
                oGs.oPC.ClearPrimes()
                oGs.GlassSegments.Clear()
                oGs.DOSegments.Clear()


                ' With the split at 40.8 and insets of 2, sash 0's glass is 36.8 wide.
                oGs.StartX = iSideWidth(iSCRadiusIdx)
                oGs.StartY = iSillStart(iSCRadiusIdx)
                oGs.Width = iBottomOfHead(iSCRadiusIdx) - iSideWidth(iSCRadiusIdx)
                oGs.Height = iBottomOfSill(iSCRadiusIdx) - iSillStart(iSCRadiusIdx)

                x = iSideWidth(iSCRadiusIdx)
                y = iSillStart(iSCRadiusIdx)

                ' The outer side of each sash stops at the short side, where its side arc begins,
                ' while the side at the split runs the full glass height to the head arc. Example:
                ' short side 40 and sill inset 2 give 38 for the outer side.
                If iSCRadiusIdx = 0 Then
                    iHeightOfGlass = iShortSide - ffs(iSCRadiusIdx)
                Else
                    iHeightOfGlass = oGs.Height
                End If

                Dim iHeightOfGlass1 As Double
                If iSCRadiusIdx = 0 Then
                    iHeightOfGlass1 = oGs.Height
                Else
                    iHeightOfGlass1 = iShortSide - ffs(iSCRadiusIdx)
                End If

                iWidth = oGs.Width
                ' Each sash draws one side arc and part of the head arc. For sash 0 the side arc
                ' covers π − fSideAngle to π, and the head arc runs from just past π/2 to π −
                ' fSideAngle. The step past π/2 is asin of half sfs(0) over the reduced radius:
                ' sfs 2, radius 60 and head inset 2 give asin(1/58) ≈ 0.017. Sash 1 mirrors this,
                ' with the side arc from 0 to fSideAngle and the head arc from fSideAngle to just
                ' short of π/2.
                If iSCRadiusIdx = 0 Then
                    StartAngle = PI - fSideAngle
                    SweepAngle = PI
                    iRise = PI / 2 + Asin(sfs(iSCRadiusIdx) / 2 / (iEllipseRadius - sfh(iSCRadiusIdx)))
                    EndAngle = StartAngle
                Else
                    StartAngle = 0
                    SweepAngle = fSideAngle
                    iRise = SweepAngle
                    EndAngle = PI / 2 - Asin(sfd(iSCRadiusIdx) / 2 / (iEllipseRadius - sfh(iSCRadiusIdx)))
                End If

                ' Every edge goes both to the drawn region and, with the same geometry, to the
                ' Glass's segment list, in the same order: left side, arcs, right side, sill.
                oDR.AddLine(x, y, x, y + iHeightOfGlass)
                oGs.GlassSegments.AddLineSegment(x, y, x, y + iHeightOfGlass)

                If iSCRadiusIdx = 0 Then
                    ' With x = StartX + sfs(0) and y = StartY + ffs(0), the side arc centre comes
                    ' out at StartX + sfs(0) + minor − sfh(0) and StartY + short side. Both radii
                    ' are reduced by the head inset.
                    oDR.AddArc(x + iMinorRadius - sfh(iSCRadiusIdx), y + iShortSide - ffs(iSCRadiusIdx), _
                      iMinorRadius - sfh(iSCRadiusIdx), _
                      StartAngle, SweepAngle - StartAngle)
                    oGs.GlassSegments.AddRadiusSegment(iMinorRadius - sfh(iSCRadiusIdx), x + iMinorRadius - sfh(iSCRadiusIdx), y + iShortSide - ffs(iSCRadiusIdx), StartAngle, SweepAngle - StartAngle)

                    oDR.AddArc(x + iFrameWidth / 2 - sfh(iSCRadiusIdx), _
                        y + iFrameHeight - iEllipseRadius - ffs(iSCRadiusIdx), _
                        iEllipseRadius - sfh(iSCRadiusIdx), _
                        iRise, EndAngle - iRise)
                    oGs.GlassSegments.AddRadiusSegment(iEllipseRadius - sfh(iSCRadiusIdx), x + iFrameWidth / 2 - sfh(iSCRadiusIdx), y + iFrameHeight - iEllipseRadius - ffs(iSCRadiusIdx), iRise, EndAngle - iRise)

                Else
                    ' Sash 1's arc centres are placed from its glass left edge, shifted by its two
                    ' edge insets.
                    oDR.AddArc(x - sfd(iSCRadiusIdx) + sfs(iSCRadiusIdx), _
                    y + iFrameHeight - iEllipseRadius - ffs(iSCRadiusIdx), _
                    iEllipseRadius - sfh(iSCRadiusIdx), _
                    iRise, EndAngle - iRise)
                    oGs.GlassSegments.AddRadiusSegment(iEllipseRadius - sfh(iSCRadiusIdx), x - sfd(iSCRadiusIdx) + sfs(iSCRadiusIdx), y + iFrameHeight - iEllipseRadius - ffs(iSCRadiusIdx), iRise, EndAngle - iRise)

                    oDR.AddArc(x + iFrameWidth / 2 - iMinorRadius - sfd(iSCRadiusIdx) + sfs(iSCRadiusIdx), _
                    y + iShortSide - ffs(iSCRadiusIdx), _
                    iMinorRadius - sfh(iSCRadiusIdx), _
                    StartAngle, SweepAngle - StartAngle)
                    oGs.GlassSegments.AddRadiusSegment(iMinorRadius - sfh(iSCRadiusIdx), x + iFrameWidth / 2 - iMinorRadius - sfd(iSCRadiusIdx) + sfs(iSCRadiusIdx), y + iShortSide - ffs(iSCRadiusIdx), StartAngle, SweepAngle - StartAngle)

                End If
                ' iHeightOfGlass1 sets the right side: full height for sash 0, short side based
                ' for sash 1.
                oDR.AddLine(x + oGs.Width, y + iHeightOfGlass1, x + oGs.Width, y)
                oGs.GlassSegments.AddLineSegment(x + oGs.Width, y + iHeightOfGlass1, x + oGs.Width, y)

                oDR.AddLine(x + oGs.Width, y, x, y)
                oGs.GlassSegments.AddLineSegment(x + oGs.Width, y, x, y)

                'add to layer container
                bPrimeContainer.AddPrime(oDR)

                ' Only newly built Glass objects are added; reused ones are already in the list.
                If bAddGlass Then
                    glass.Add(oGs)
                End If

                'daylight opening
                oPrimeFill = 2
                Dim oDR2 As New DorroTo.RenderControl.Primes.DrawRegion(oPrimeFill)

                oGs.DOStartX = iLeftEdgeDO(iSCRadiusIdx)
                oGs.DOStartY = iTopOfSill(iSCRadiusIdx)
                oGs.DOWidth = iBT(iSCRadiusIdx) - iLeftEdgeDO(iSCRadiusIdx)
                oGs.DOHeight = iBC(iSCRadiusIdx) - iTopOfSill(iSCRadiusIdx)


                x = iLeftEdgeDO(iSCRadiusIdx)
                y = iTopOfSill(iSCRadiusIdx)

                ' Each daylight inset combines the glass inset with the daylight inset from glass,
                ' for example a head of 2 + 2 = 4.
                iHeadOffset = sfh(iSCRadiusIdx) + sgh(iSCRadiusIdx)
                iDOSide = sfs(iSCRadiusIdx) + sgd(iSCRadiusIdx)
                iDOInterlock = sfd(iSCRadiusIdx) + sgi(iSCRadiusIdx)
                iSillOffset = ffs(iSCRadiusIdx) + sgs(iSCRadiusIdx)
                ' The split-side height is where that side meets a circle of radius R′ = major
                ' radius less the head inset, centred major radius below the frame top. The height
                ' is sqrt(R′² − d²) − (major − height) − sill inset, with d = iDOSide for sash 0
                ' and iDOInterlock for sash 1. Example: major 60, height 70, head inset 4, d 4,
                ' sill inset 4 gives sqrt(3120) ≈ 55.86, plus 10, less 4 ≈ 61.86. If d exceeds R′,
                ' Sqrt yields NaN, and CSng narrows the result to Single.
                If iSCRadiusIdx = 0 Then
                    iHeightOfGlass = iShortSide - iSillOffset
                Else
                    iHeightOfGlass = CSng(Sqrt((iMajorRadius - iHeadOffset) ^ 2 - iDOInterlock ^ 2) - (iMajorRadius - iFrameHeight) - iSillOffset)
                End If

                If iSCRadiusIdx = 0 Then
                    iHeightOfGlass1 = CSng(Sqrt((iMajorRadius - iHeadOffset) ^ 2 - iDOSide ^ 2) - (iMajorRadius - iFrameHeight) - iSillOffset)
                Else
                    iHeightOfGlass1 = iShortSide - iSillOffset
                End If
                iWidth = oGs.DOWidth
                ' The angles follow the glass case, but the step off π/2 uses the glass inset plus
                ' half the daylight inset, over the major radius less the head inset. By operator
                ' precedence only the daylight inset is halved: (2 + 2/2)/56 gives asin ≈ 0.054.
                If iSCRadiusIdx = 0 Then
                    StartAngle = PI - fSideAngle
                    SweepAngle = PI
                    iRise = PI / 2 + Asin((sfs(iSCRadiusIdx) + sgd(iSCRadiusIdx) / 2) / (iMajorRadius - iHeadOffset))
                    EndAngle = StartAngle
                Else
                    StartAngle = 0
                    SweepAngle = fSideAngle
                    iRise = SweepAngle
                    EndAngle = PI / 2 - Asin((sfd(iSCRadiusIdx) + sgi(iSCRadiusIdx) / 2) / (iMajorRadius - iHeadOffset))
                End If

                oDR2.AddLine(x, y, x, y + iHeightOfGlass)
                oGs.DOSegments.AddLineSegment(x, y, x, y + iHeightOfGlass)

                If iSCRadiusIdx = 0 Then
                    oDR2.AddArc(x + iMinorRadius - iHeadOffset, y + iShortSide - iSillOffset, _
                      iMinorRadius - iHeadOffset, _
                      StartAngle, SweepAngle - StartAngle)
                    oGs.DOSegments.AddRadiusSegment(iMinorRadius - iHeadOffset, x + iMinorRadius - iHeadOffset, y + iShortSide - iSillOffset, StartAngle, SweepAngle - StartAngle)

                    oDR2.AddArc(x + iFrameWidth / 2 - iHeadOffset, _
                        y + iFrameHeight - iEllipseRadius - iSillOffset, _
                        iEllipseRadius - iHeadOffset, _
                        iRise, EndAngle - iRise)
                    oGs.DOSegments.AddRadiusSegment(iEllipseRadius - iHeadOffset, x + iFrameWidth / 2 - iHeadOffset, y + iFrameHeight - iEllipseRadius - iSillOffset, iRise, EndAngle - iRise)

                Else
                    ' Sash 1's daylight arcs are centred on fixed frame points rather than its own
                    ' daylight corner. The head arc sits at mid-width, Frame Height −
                    ' iEllipseRadius above StartY, and the side arc at the right minor centre.
                    oDR2.AddArc(iStartX + iFrameWidth / 2, _
                        iStartY + iFrameHeight - iEllipseRadius, _
                        iEllipseRadius - iHeadOffset, _
                        iRise, EndAngle - iRise)
                    oGs.DOSegments.AddRadiusSegment(iEllipseRadius - iHeadOffset, iStartX + iFrameWidth / 2, iStartY + iFrameHeight - iEllipseRadius, iRise, EndAngle - iRise)

                    oDR2.AddArc(iStartX + iFrameWidth - iMinorRadius, _
                      y + iShortSide - iSillOffset, _
                      iMinorRadius - iHeadOffset, _
                      StartAngle, SweepAngle - StartAngle)
                    oGs.DOSegments.AddRadiusSegment(iMinorRadius - iHeadOffset, iStartX + iFrameWidth - iMinorRadius, y + iShortSide - iSillOffset, StartAngle, SweepAngle - StartAngle)


                End If
                oDR2.AddLine(x + oGs.DOWidth, y + iHeightOfGlass1, x + oGs.DOWidth, y)
                oGs.DOSegments.AddLineSegment(x + oGs.DOWidth, y + iHeightOfGlass1, x + oGs.DOWidth, y)

                oDR2.AddLine(x + oGs.DOWidth, y, x, y)
                oGs.DOSegments.AddLineSegment(x + oGs.DOWidth, y, x, y)

                'add to layer container
                bPrimeContainerDO.AddPrime(oDR2)
            End If

        Next

        ' bPrimeContainer was created just before the loop, so the Glass and Daylight Opening
        ' layers are always appended, empty when no sash was drawn.
        If Not bPrimeContainer Is Nothing Then
            oALLayers.Add(bPrimeContainer)
            oALLayers.Add(bPrimeContainerDO)
        End If

        ' The operation marker is a two-line chevron through three points. The x11(0) > 0 tests
        ' below decide whether it is drawn, so a chevron starting at x ≤ 0 is not shown.
        ReDim x11(2)
        ReDim y11(2)

        ' The points use x, y, iWidth and iHeightOfGlass as the sash loop last left them, the
        ' daylight box of the last sash drawn. L puts the apex on the left edge, R on the right, A
        ' at the head inset below the frame top, and H draws nothing.
        If sToolType <> "Double Hung" Then

            If InStr(sToolType, "L") > 0 Then
                'Left
                x11(0) = x + iWidth
                y11(0) = y
                x11(1) = x
                y11(1) = y + iHeightOfGlass / 2
                x11(2) = x + iWidth
                y11(2) = y + iHeightOfGlass

            ElseIf InStr(sToolType, "R") > 0 Then
                x11(0) = x
                y11(0) = y
                x11(1) = x + iWidth
                y11(1) = y + iHeightOfGlass / 2
                x11(2) = x
                y11(2) = y + iHeightOfGlass
            ElseIf InStr(sToolType, "A") > 0 Then
                x11(0) = x
                y11(0) = y
                x11(1) = x + iWidth / 2
                y11(1) = iStartY + iFrameHeight - iHeadOffset
                x11(2) = x + iWidth
                y11(2) = y
            ElseIf InStr(sToolType, "H") > 0 Then
            End If
        End If

        'Display left operation - Swing type operated from hinges
        If m_AL("Left Operation") IsNot Nothing Then

            ' Without sash 0 glass, its daylight box is rebuilt from the point x, y and the
            ' interlock values from the detail loop. Those stay 0 when no interlock detail set
            ' them.
            If Not bLogicString3 Then
                iLeftEdgeDO(0) = x
                iTopOfSill(0) = y
                iBT(0) = iInterlockX - iInterlockWidth / 2
                iBC(0) = iInterlockTop
            End If

            ' A value containing Left puts the apex on the daylight left edge, otherwise on the
            ' right edge; this replaces any chevron set from the operation string.
            If InStr(m_AL("Left Operation").sB, "Left") > 0 Then
                x11(0) = iBT(0)
                y11(0) = iTopOfSill(0)
                x11(1) = iLeftEdgeDO(0)
                y11(1) = iTopOfSill(0) + (iBC(0) - iTopOfSill(0)) / 2
                x11(2) = iBT(0)
                y11(2) = iBC(0)
            Else

                x11(0) = iLeftEdgeDO(0)
                y11(0) = iTopOfSill(0)
                x11(1) = iBT(0)
                y11(1) = iTopOfSill(0) + (iBC(0) - iTopOfSill(0)) / 2
                x11(2) = iLeftEdgeDO(0)
                y11(2) = iBC(0)
            End If
        End If

        ' The chevron gets its own Operation layer. Resetting x11(0) means the right-hand block
        ' draws only if it sets fresh points.
        If x11(0) > 0 Then
            Dim oPCL As New DorroTo.RenderControl.Primes.LayerContainer("Operation")
            oPCL.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(x11(0), y11(0), x11(1), y11(1), 0, Color.White, 0))
            oPCL.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(x11(1), y11(1), x11(2), y11(2), 0, Color.White, 0))
            oALLayers.Add(oPCL)
            x11(0) = 0
        End If

        'Display right operation - Swing type operated from hinges
        If m_AL("Right Operation") IsNot Nothing Then

            If Not bLogicString4 Then
                ' The left edge mirrors the interlock about the frame centre, then moves by half
                ' the interlock width: StartX 0, width 100, interlock at 40 and interlock width 4
                ' give 100 − 40 + 2 = 62.
                iLeftEdgeDO(1) = iStartX + iFrameWidth - (iInterlockX - iStartX) + iInterlockWidth / 2
                iTopOfSill(1) = y
                iBT(1) = iInterlockRight
                iBC(1) = iInterlockTop
            End If

            ' Same apex rule as the left operation, applied to sash 1's daylight box.
            If InStr(m_AL("Right Operation").sB, "Left") > 0 Then

                x11(0) = iBT(1)
                y11(0) = iTopOfSill(1)
                x11(1) = iLeftEdgeDO(1)
                y11(1) = iTopOfSill(1) + (iBC(1) - iTopOfSill(1)) / 2
                x11(2) = iBT(1)
                y11(2) = iBC(1)
            Else
                x11(0) = iLeftEdgeDO(1)
                y11(0) = iTopOfSill(1)
                x11(1) = iBT(1)
                y11(1) = iTopOfSill(1) + (iBC(1) - iTopOfSill(1)) / 2
                x11(2) = iLeftEdgeDO(1)
                y11(2) = iBC(1)
            End If
        End If

        ' A second Operation layer is added only if the right-hand block produced a first point
        ' past x = 0.
        If x11(0) > 0 Then
            Dim oPCL As New DorroTo.RenderControl.Primes.LayerContainer("Operation")
            oPCL.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(x11(0), y11(0), x11(1), y11(1), 0, Color.White, 0))
            oPCL.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(x11(1), y11(1), x11(2), y11(2), 0, Color.White, 0))
            oALLayers.Add(oPCL)
        End If

        Return oALReturn

    End Function

End Class
