' Builds the drawing layers for a window whose frame has one top corner cut off by a sloped rake,
' reading every dimension from the m_AL parameter table. DrawMeLayers first turns the proportion
' setting into a lower-sash height. It then walks a fixed sequence of nested outlines: outside
' frame, any numbered additional details, glass, then daylight opening. Each outline is drawn as a
' closed region on its own named layer and appended to the caller's list. The glass and
' daylight-opening passes also record their outlines and sizes in Glass objects held in the
' inherited glass list, which is filled on the first call and cleared and reused on later calls. A
' final step may add a two-line operation arrow layer.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Interfaces
Imports WindowClassLibrary

Public Class ClipCorner
    Inherits Parametric

    Sub New()

    End Sub

    ''' <summary>
    ''' All drawing output goes into oALLayers, which the caller supplies; it receives one layer per
    ''' outline plus an optional arrow layer. Option Strict Off lets m_AL entries be read late bound
    ''' through .f and .sB.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        ''This is a routine which draws the 
        ''secondary lines of a window

        Dim oReturn As New ArrayList
        Dim x As Single
        Dim z As Single
        Dim LeftLine As Boolean
        Dim RightLine As Boolean
        Dim bDrawing As Boolean
        Dim oSegment As LineSegment
        Dim bNewDraw As Boolean
        Dim i As Integer
        Dim pFill As DorroTo.RenderControl.Primes.PrimeFill

        ' bNewDraw decides between two paths. An absent or empty glass list gets fresh Glass
        ' objects, which are appended at the end of the loop. A non-empty list has its existing
        ' objects reused and overwritten.
        If glass Is Nothing Then
            glass = New GlassList
            bNewDraw = True
        Else
            If glass.Count > 0 Then
                bNewDraw = False
            Else
                bNewDraw = True  'First time drawing glass
            End If
        End If

        Dim oGlass As Glass
        Dim oGlass2 As Glass

        Dim obrr As DorroTo.RenderControl.Primes.DrawRegion

        Dim Operation As String
        Dim iNumSashes As Integer
        Dim iSash As Integer

        Dim SideOffset As Single
        Dim RakeHeight As Single

        If Not m_AL("Operation") Is Nothing Then
            Operation = m_AL("Operation").sB
        End If

        ' Only the exact string "DoubleHung" gives two sashes; any other or missing operation
        ' draws one.
        If Operation = "DoubleHung" Then
            iNumSashes = 2
        Else
            iNumSashes = 1
        End If
        Dim LewisTan As Single

        Dim ProportionValue As Single
        Dim ProportionType As String
        ' With no Proportion entry, ProportionValue stays 0 and ProportionType stays Nothing.
        ' InStr then returns 0 in every test below, so the default branch sets ProportionValue to
        ' FrameShortSide.
        If Not IsNothing(m_AL("Proportion")) Then
            ProportionValue = CSng(m_AL("Proportion").f)
            ProportionType = m_AL("Proportion Type").sB
        End If

        Dim FrameWidth As Single = m_AL("Frame Width").f
        Dim FrameHeight As Single = m_AL("Frame Height").f
        Dim FrameShortSide As Single = m_AL("Frame Short Side").f
        Dim FrameHeadLength As Single = m_AL("Frame Head Length").f

        Dim LagRakeAngle As Single
        Dim TotalLagAdj As Single

        ' The rake runs horizontally over TotalLagAdj (width minus head length) and rises
        ' FrameHeight minus FrameShortSide. Example: width 40, head length 10, height 50 and short
        ' side 35 give a run of 30, a rise of 15, LewisTan 0.5 and an angle of about 26.6 degrees.
        TotalLagAdj = FrameWidth - FrameHeadLength
        LagRakeAngle = CSng(Math.Atan((FrameHeight - FrameShortSide) / TotalLagAdj))
        LewisTan = (FrameHeight - FrameShortSide) / TotalLagAdj

        Dim Facing = m_AL("Facing").sB
        Dim FrameSill As Single
        Dim FrameLeftSide As Single
        Dim FrameRightSide As Single
        Dim FrameHead As Single
        Dim sHead As Single
        Dim sWidth As Single
        Dim sLeftRakeHeight As Single
        Dim sRightRakeHeight As Single
        Dim LeftRakeWidth As Single
        Dim CurX As Single
        Dim sLayerName As String
        Dim Layer As DorroTo.RenderControl.Primes.LayerContainer
        Dim Start_X As Single
        Dim Start_Y As Single

        Dim FSGlassSill() As Single
        Dim FSGlassLeftSide() As Single
        Dim FSGlassRightSide() As Single
        Dim FSGlassHead() As Single
        Dim DOSill() As Single
        Dim DOLeftSide() As Single
        Dim DORightSide() As Single
        Dim DOHead() As Single
        Dim StartX() As Single
        Dim StartY() As Single
        Dim RightLineStartX() As Single
        Dim RightLineStartY() As Single
        Dim DOLeftLineStartX() As Single
        Dim DOLeftLineStartY() As Single
        Dim DORightLineEndX() As Single
        Dim DORightLineEndY() As Single

        Start_X = m_AL("StartX").f
        Start_Y = m_AL("StartY").f

        ' Index 0 holds the lower sash and index 1 the upper one. A single-sash window fills only
        ' index 1, so every index 0 offset stays 0 and the lower-sash terms in later sums drop
        ' out.
        ReDim FSGlassSill(1)
        ReDim FSGlassLeftSide(1)
        ReDim FSGlassRightSide(1)
        ReDim FSGlassHead(1)

        If Operation = "DoubleHung" Then
            FSGlassSill(0) = m_AL("Lower Glass Sill Offset").f
            FSGlassLeftSide(0) = m_AL("Lower Glass Left Side Offset").f
            FSGlassRightSide(0) = m_AL("Lower Glass Right Side Offset").f
            FSGlassHead(0) = m_AL("Lower Glass Head Offset").f

            FSGlassSill(1) = m_AL("Upper Glass Sill Offset").f
            FSGlassLeftSide(1) = m_AL("Upper Glass Left Side Offset").f
            FSGlassRightSide(1) = m_AL("Upper Glass Right Side Offset").f
            FSGlassHead(1) = m_AL("Upper Glass Head Offset").f
        Else
            FSGlassSill(1) = m_AL("Glass Sill Offset").f
            FSGlassLeftSide(1) = m_AL("Glass Left Side Offset").f
            FSGlassRightSide(1) = m_AL("Glass Right Side Offset").f
            FSGlassHead(1) = m_AL("Glass Head Offset").f
        End If

        ' Daylight-opening offsets use the same indexing and are measured inward from the glass
        ' edges, not from the frame.
        ReDim DOSill(1)
        ReDim DOLeftSide(1)
        ReDim DORightSide(1)
        ReDim DOHead(1)

        If Operation = "DoubleHung" Then
            DOSill(0) = m_AL("Daylight Opening Lower Sill Offset from Glass").f
            DOLeftSide(0) = m_AL("Daylight Opening Lower Left Side Offset from Glass").f
            DORightSide(0) = m_AL("Daylight Opening Lower Right Side Offset from Glass").f
            DOHead(0) = m_AL("Daylight Opening Lower Head Offset from Glass").f

            DOSill(1) = m_AL("Daylight Opening Upper Sill Offset from Glass").f
            DOLeftSide(1) = m_AL("Daylight Opening Upper Left Side Offset from Glass").f
            DORightSide(1) = m_AL("Daylight Opening Upper Right Side Offset from Glass").f
            DOHead(1) = m_AL("Daylight Opening Upper Head Offset from Glass").f
        Else
            DOSill(1) = m_AL("Daylight Opening Sill Offset from Glass").f
            DOLeftSide(1) = m_AL("Daylight Opening Left Side Offset from Glass").f
            DORightSide(1) = m_AL("Daylight Opening Right Side Offset from Glass").f
            DOHead(1) = m_AL("Daylight Opening Head Offset from Glass").f
        End If

        ' The proportion setting becomes ProportionValue. Later steps use it as the lower sash's
        ' height and as the base on which the upper sash is stacked.
        If InStr(ProportionType, "Percent") > 0 Then
            If InStr(ProportionType, "Glass") > 0 Then
                'the proportion percentage is on glass size
                ProportionValue = (FrameShortSide - FSGlassSill(0) - FSGlassHead(0) - FSGlassSill(1) - FSGlassHead(1)) * ProportionValue
                ' Example: short side 35, all four glass offsets 1 and a value of 0.5 give (35 -
                ' 4) * 0.5 = 15.5, then 15.5 + 2 = 17.5.
                ProportionValue = ProportionValue + FSGlassSill(0) + FSGlassHead(0)
            Else
                'the proportion is calculated based on DO height percentage, the value must be casted to
                'glass height in order to add to FSGlassSill and FSGlassHead. Then it casted back to DO proportion
                ProportionValue = (FrameShortSide - FSGlassSill(0) - FSGlassHead(0) - FSGlassSill(1) - FSGlassHead(1) - DOSill(0) - DOHead(0) - DOSill(1) - DOHead(1)) * ProportionValue
                ' Here the available height also excludes the four daylight-opening offsets. The
                ' lower glass and opening offsets are added back only after scaling.
                ProportionValue = ProportionValue + FSGlassSill(0) + DOSill(0) + DOHead(0) + FSGlassHead(0)
            End If
        Else
            If InStr(ProportionType, "Glass Height") > 0 Then
                ' For a top-measured glass height, the given value plus the upper sash's four
                ' offsets is subtracted from the short side, so ProportionValue is still measured
                ' from the bottom.
                If InStr(ProportionType, "Bottom") > 0 Then
                    'don't need to calculate Proportion
                    ProportionValue = ProportionValue + FSGlassSill(0) + DOSill(0) + DOHead(0) + FSGlassHead(0)
                Else
                    'proportion is in Head side, need to chnage to sill side
                    ProportionValue = FrameShortSide - (ProportionValue + FSGlassSill(1) + DOSill(1) + DOHead(1) + FSGlassHead(1))
                End If
            Else     'default is bottom prop 	    
                ' Any other type is an absolute value. Unless it names Bottom it is taken from the
                ' top and flipped, so 10 on a short side of 35 becomes 25.
                If InStr(ProportionType, "Bottom") <= 0 Then
                    ProportionValue = FrameShortSide - ProportionValue
                End If
            End If
        End If

        ReDim StartX(1)
        ReDim StartY(1)
        ReDim RightLineStartX(1)
        ReDim RightLineStartY(1)
        ReDim DOLeftLineStartX(1)
        ReDim DOLeftLineStartY(1)
        ReDim DORightLineEndX(1)
        ReDim DORightLineEndY(1)

        ' StartX/StartY and RightLineStartX/RightLineStartY are the lower-left and upper-right
        ' glass corners of each sash. In the double-hung case, the lower sash's top and the upper
        ' sash's bottom both come from ProportionValue.
        If Operation = "DoubleHung" Then
            StartX(0) = Start_X + FSGlassLeftSide(0)
            StartY(0) = Start_Y + FSGlassSill(0)
            RightLineStartX(0) = Start_X + FrameWidth - FSGlassRightSide(0)
            RightLineStartY(0) = Start_Y + ProportionValue - FSGlassHead(0)
            StartX(1) = Start_X + FSGlassLeftSide(1)
            StartY(1) = Start_Y + ProportionValue + FSGlassSill(1)
            RightLineStartX(1) = Start_X + FrameWidth - FSGlassRightSide(1)
            RightLineStartY(1) = Start_Y + FrameHeight - FSGlassHead(1)
        Else
            StartX(1) = Start_X + FSGlassLeftSide(1)
            StartY(1) = Start_Y + FSGlassSill(1)
            RightLineStartX(1) = Start_X + FrameWidth - FSGlassRightSide(1)
            RightLineStartY(1) = Start_Y + FrameHeight - FSGlassHead(1)
        End If

        ' Each daylight-opening corner is inset from its glass corner by that sash's opening
        ' offsets. With one sash, only index 0 is computed here, from the zero-filled lower
        ' entries.
        For i = 0 To iNumSashes - 1
            DOLeftLineStartX(i) = StartX(i) + DOLeftSide(i)
            DOLeftLineStartY(i) = StartY(i) + DOSill(i)
            DORightLineEndX(i) = RightLineStartX(i) - DORightSide(i)
            DORightLineEndY(i) = RightLineStartY(i) - DOHead(i)
        Next

        If bNewDraw = True Then
            'Create the new regions - on the layers
            oGlass = New Glass
            If Operation = "DoubleHung" Then
                oGlass2 = New Glass
            End If
        Else
            ' Reuse matches the order in which the loop appends the objects: lower sash at index
            ' 0, upper at index 1.
            If Operation = "DoubleHung" Then
                oGlass = glass(1)
                oGlass2 = glass(0)
            Else
                oGlass = glass(0)
            End If
        End If
        ' Clearing the primes and both segment lists lets a redraw rebuild them from scratch
        ' instead of appending to the previous call's outlines.
        oGlass.oPC.ClearPrimes()
        oGlass.GlassSegments.Clear()
        oGlass.DOSegments.Clear()
        If Operation = "DoubleHung" Then
            oGlass2.oPC.ClearPrimes()
            oGlass2.GlassSegments.Clear()
            oGlass2.DOSegments.Clear()
        End If

        ' Each loop pass draws one nested outline, and iSash both counts passes and numbers the
        ' additional-detail keys. The order is outside frame, then details 1, 2, ... while their
        ' keys exist, then glass, then daylight opening, after which the loop stops.
        iSash = 0
        bDrawing = True
        Do While bDrawing

            If iSash = 0 Then
                ' The outside frame uses zero insets, and SideOffset keeps its initial 0 on this
                ' pass, so the outline follows the frame edge exactly.
                FrameSill = 0
                FrameLeftSide = 0
                FrameRightSide = 0
                FrameHead = 0
                sLayerName = "Outside Frame"

            ElseIf Not IsNothing(m_AL("Additional Detail " & iSash & " Sill Offset")) Then
                ' Details are read by consecutive number; the first missing Sill Offset key moves
                ' on to the glass pass.
                FrameSill = m_AL("Additional Detail " & iSash & " Sill Offset").f
                FrameLeftSide = m_AL("Additional Detail " & iSash & " Left Side Offset").f
                FrameRightSide = m_AL("Additional Detail " & iSash & " Right Side Offset").f
                FrameHead = m_AL("Additional Detail " & iSash & " Head Offset").f
                sLayerName = "Inside Frame"

            ElseIf Not LeftLine Then
                If Operation = "DoubleHung" Then
                    ' In a double-hung window this pass outlines the upper glass, whose sill sits
                    ' above the lower sash's offsets and ProportionValue.
                    FrameSill = FSGlassSill(0) + ProportionValue + FSGlassHead(0) + FSGlassSill(1)
                Else
                    FrameSill = FSGlassSill(1)
                End If
                FrameLeftSide = FSGlassLeftSide(1)
                FrameRightSide = FSGlassRightSide(1)
                FrameHead = FSGlassHead(1)
                LeftLine = True

                sLayerName = "Glass"

            ElseIf Not RightLine Then
                If Operation = "DoubleHung" Then
                    ' The daylight-opening pass adds the opening offsets to the upper (or only)
                    ' glass offsets, giving the innermost outline.
                    FrameSill = FSGlassSill(0) + ProportionValue + FSGlassHead(0) + FSGlassSill(1) + DOSill(1)
                Else
                    FrameSill = FSGlassSill(1) + DOSill(1)
                End If
                FrameLeftSide = FSGlassLeftSide(1) + DOLeftSide(1)
                FrameRightSide = FSGlassRightSide(1) + DORightSide(1)
                FrameHead = FSGlassHead(1) + DOHead(1)
                RightLine = True

                sLayerName = "Daylight Opening"

            End If

            CurX = 0

            'Jamb Line
            '------------------------------------------------------------
            'Left and Right Offset.
            sWidth = FrameWidth - FrameLeftSide - FrameRightSide
            ' Facing "Left" puts the short side on the left; any other value mirrors the shape to
            ' the right.
            If Facing = "Left" Then
                If iSash <> 0 Then
                    ' SideOffset is how far the rake drops at this outline's short jamb. Insetting
                    ' perpendicular to the rake by FrameHead lowers the sloped line by FrameHead /
                    ' cos(angle). Moving the jamb inward by FrameLeftSide raises it by
                    ' FrameLeftSide * tan(angle).
                    SideOffset = FrameHead / Math.Cos(LagRakeAngle) - FrameLeftSide * Math.Tan(LagRakeAngle)
                End If

                sLeftRakeHeight = FrameShortSide - SideOffset - FrameSill
                sRightRakeHeight = FrameHeight - FrameHead - FrameSill
                RakeHeight = sRightRakeHeight - sLeftRakeHeight
                ' LeftRakeWidth is the horizontal run of this outline's rake. For the outside
                ' frame with the numbers above: left 35, right 50, RakeHeight 15, and 15 / 0.5 =
                ' 30, matching TotalLagAdj.
                LeftRakeWidth = RakeHeight / LewisTan
            Else
                If iSash <> 0 Then
                    ' Same inset, measured inward from the right jamb. RakeHeight is again tall
                    ' side minus short side, so it stays positive.
                    SideOffset = FrameHead / Math.Cos(LagRakeAngle) - FrameRightSide * Math.Tan(LagRakeAngle)
                End If

                sRightRakeHeight = FrameShortSide - SideOffset - FrameSill
                sLeftRakeHeight = FrameHeight - FrameHead - FrameSill
                RakeHeight = sLeftRakeHeight - sRightRakeHeight
                LeftRakeWidth = RakeHeight / LewisTan
            End If
            CurX = Start_X + FrameLeftSide
            '-----------------------------------------------------------

            If RightLine Then
                ' The daylight-opening region uses fill value 2 and every other region uses 0.
                pFill = 2
            Else
                pFill = 0
            End If
            obrr = New DorroTo.RenderControl.Primes.DrawRegion(pFill)
            ' LeftLine is still True during the daylight-opening pass, so RightLine must be tested
            ' first to tell the two passes apart.
            If RightLine Then
                If Operation = "DoubleHung" Then
                    '+-------------------------+
                    '|      glass area         |
                    '| +---------------------+ |
                    '| | daylight opening    | |
                    '| |                     | |
                    '| |                     | |
                    '| +---------------------+ |
                    '+-------------------------+
                    oGlass2.DOStartX = Start_X + FSGlassLeftSide(0) + DOLeftSide(0)
                    ' The lower sash's opening is a plain rectangle inset from its glass by the
                    ' index 0 offsets. Its height is ProportionValue less the lower opening's sill
                    ' and head offsets, and its four segments go around from the lower-left
                    ' corner.
                    oGlass2.DOStartY = Start_Y + FSGlassSill(0) + DOSill(0)
                    oGlass2.DOWidth = FrameWidth - FSGlassRightSide(0) - FSGlassLeftSide(0) - DORightSide(0) - DOLeftSide(0)
                    oGlass2.DOHeight = ProportionValue - DOSill(0) - DOHead(0)
                    oGlass2.DOSegments.AddLineSegment(oGlass2.DOStartX, oGlass2.DOStartY, oGlass2.DOStartX, oGlass2.DOStartY + oGlass2.DOHeight)
                    oGlass2.DOSegments.AddLineSegment(oGlass2.DOStartX, oGlass2.DOStartY + oGlass2.DOHeight, oGlass2.DOStartX + oGlass2.DOWidth, oGlass2.DOStartY + oGlass2.DOHeight)
                    oGlass2.DOSegments.AddLineSegment(oGlass2.DOStartX + oGlass2.DOWidth, oGlass2.DOStartY + oGlass2.DOHeight, oGlass2.DOStartX + oGlass2.DOWidth, oGlass2.DOStartY)
                    oGlass2.DOSegments.AddLineSegment(oGlass2.DOStartX + oGlass2.DOWidth, oGlass2.DOStartY, oGlass2.DOStartX, oGlass2.DOStartY)
                End If
                oGlass.DOStartX = Start_X + FrameLeftSide
                oGlass.DOStartY = Start_Y + FrameSill
                oGlass.DOWidth = sWidth
                If Operation = "DoubleHung" Then
                    ' A double-hung upper opening is measured up to the short-side height. A
                    ' single sash takes the taller jamb's height, because the raked top makes the
                    ' height vary across the width.
                    oGlass.DOHeight = FrameShortSide - FrameSill - FrameHead
                Else
                    If (Facing = "Left") Then
                        oGlass.DOHeight = sRightRakeHeight
                    Else
                        oGlass.DOHeight = sLeftRakeHeight
                    End If
                End If
            Else
                If LeftLine Then
                    If Operation = "DoubleHung" Then
                        ' The lower sash's glass is also a rectangle, ProportionValue tall,
                        ' starting at the lower glass offsets.
                        oGlass2.StartX = Start_X + FSGlassLeftSide(0)
                        oGlass2.StartY = Start_Y + FSGlassSill(0)
                        oGlass2.Width = FrameWidth - FSGlassRightSide(0) - FSGlassLeftSide(0)
                        oGlass2.Height = ProportionValue
                        oGlass2.GlassSegments.AddLineSegment(oGlass2.StartX, oGlass2.StartY, oGlass2.StartX, oGlass2.StartY + oGlass2.Height)
                        oGlass2.GlassSegments.AddLineSegment(oGlass2.StartX, oGlass2.StartY + oGlass2.Height, oGlass2.StartX + oGlass2.Width, oGlass2.StartY + oGlass2.Height)
                        oGlass2.GlassSegments.AddLineSegment(oGlass2.StartX + oGlass2.Width, oGlass2.StartY + oGlass2.Height, oGlass2.StartX + oGlass2.Width, oGlass2.StartY)
                        oGlass2.GlassSegments.AddLineSegment(oGlass2.StartX + oGlass2.Width, oGlass2.StartY, oGlass2.StartX, oGlass2.StartY)
                    End If
                    oGlass.StartX = Start_X + FrameLeftSide
                    oGlass.StartY = Start_Y + FrameSill
                    oGlass.Width = sWidth

                    If Operation = "DoubleHung" Then
                        ' The upper glass height is what remains of the short side after the lower
                        ' offsets, ProportionValue and the upper offsets are removed.
                        oGlass.Height = FrameShortSide - FSGlassSill(0) - ProportionValue - FSGlassHead(0) - FSGlassSill(1) - FSGlassHead(1)
                    Else
                        If Facing = "Left" Then
                            oGlass.Height = sRightRakeHeight
                        Else
                            oGlass.Height = sLeftRakeHeight
                        End If
                    End If
                End If
            End If

            ' The outline is traced as a closed loop from the lower-left corner: up the left jamb,
            ' across the top, down the right jamb, then back along the sill. Each edge goes into
            ' the region and, on the glass or opening pass, into oGlass's matching segment list.
            sHead = Start_Y + FrameSill
            z = sHead + sLeftRakeHeight
            obrr.AddLine(CurX, sHead, CurX, z)
            If RightLine Then
                oGlass.DOSegments.AddLineSegment(CurX, sHead, CurX, z)
            Else
                If LeftLine Then
                    oGlass.GlassSegments.AddLineSegment(CurX, sHead, CurX, z)
                End If
            End If

            ' With the short side on the left, the rake comes first, rising RakeHeight over
            ' LeftRakeWidth. The flat head follows over the remaining width.
            If Facing = "Left" Then
                sHead = z
                z = sHead + RakeHeight
                x = CurX + LeftRakeWidth
                obrr.AddLine(CurX, sHead, x, z)
                If RightLine Then
                    oGlass.DOSegments.AddLineSegment(CurX, sHead, x, z)
                Else
                    If LeftLine Then
                        oGlass.GlassSegments.AddLineSegment(CurX, sHead, x, z)
                    End If
                End If

                sHead = z
                CurX = x
                x = CurX + (sWidth - LeftRakeWidth)
                obrr.AddLine(CurX, sHead, x, sHead)
                If RightLine Then
                    oGlass.DOSegments.AddLineSegment(CurX, sHead, x, sHead)
                Else
                    If LeftLine Then
                        oGlass.GlassSegments.AddLineSegment(CurX, sHead, x, sHead)
                    End If
                End If
            Else
                ' With the short side on the right, the flat head comes first at the left jamb's
                ' height. The rake then falls RakeHeight to the top of the right jamb.
                sHead = z
                z = sHead
                x = CurX + (sWidth - LeftRakeWidth)
                obrr.AddLine(CurX, sHead, x, sHead)
                If RightLine Then
                    oGlass.DOSegments.AddLineSegment(CurX, sHead, x, sHead)
                Else
                    If LeftLine Then
                        oGlass.GlassSegments.AddLineSegment(CurX, sHead, x, sHead)
                    End If
                End If

                sHead = z
                z = sHead - RakeHeight
                CurX = x
                x = CurX + LeftRakeWidth
                obrr.AddLine(CurX, sHead, x, z)
                If RightLine Then
                    oGlass.DOSegments.AddLineSegment(CurX, sHead, x, z)
                Else
                    If LeftLine Then
                        oGlass.GlassSegments.AddLineSegment(CurX, sHead, x, z)
                    End If
                End If

            End If

            ' Both branches leave CurX at the right jamb and z at its top.
            CurX = x
            sHead = z
            z = sHead - sRightRakeHeight
            obrr.AddLine(CurX, sHead, CurX, z)
            If RightLine Then
                oGlass.DOSegments.AddLineSegment(CurX, sHead, CurX, z)
            Else
                If LeftLine Then
                    oGlass.GlassSegments.AddLineSegment(CurX, sHead, CurX, z)
                End If
            End If

            ' The sill edge runs back by sWidth, closing the loop at the starting corner. CurX
            ' stays on the right jamb and sHead on the sill, which the arrow code after the loop
            ' relies on.
            x = CurX - sWidth
            sHead = z
            obrr.AddLine(CurX, sHead, x, sHead)
            If RightLine Then
                oGlass.DOSegments.AddLineSegment(CurX, sHead, x, sHead)
            Else
                If LeftLine Then
                    oGlass.GlassSegments.AddLineSegment(CurX, sHead, x, sHead)
                End If
            End If
            ' Each pass gets its own layer named for its outline, so one Inside Frame layer
            ' appears per additional detail.
            Layer = New DorroTo.RenderControl.Primes.LayerContainer(sLayerName)
            Layer.AddPrime(obrr)
            oALLayers.Add(Layer)


            '*********************Deal with DoubleHung's inside of glass Detail*******************
            If Operation = "DoubleHung" Then

                '+-------------------------+
                '|      glass area         |
                '| +---------------------+ |
                '| | daylight opening    | |
                '| |                     | |
                '| |                     | |
                '| +---------------------+ |
                '+-------------------------+
                If RightLine Then
                    ' The lower sash's rectangle, built earlier in this pass, is copied into a
                    ' second region on the same layer, so the glass and opening layers show both
                    ' sashes.
                    obrr = New DorroTo.RenderControl.Primes.DrawRegion(2)
                    For Each oSegment In oGlass2.DOSegments
                        obrr.AddLine(oSegment.StartX, oSegment.StartY, oSegment.EndX, oSegment.EndY)
                    Next oSegment
                    Layer.AddPrime(obrr)
                Else
                    If LeftLine Then
                        obrr = New DorroTo.RenderControl.Primes.DrawRegion(0)
                        For Each oSegment In oGlass2.GlassSegments
                            obrr.AddLine(oSegment.StartX, oSegment.StartY, oSegment.EndX, oSegment.EndY)
                        Next oSegment
                        Layer.AddPrime(obrr)
                    End If
                End If

                ' After the For loop above, i equals iNumSashes, which is 2 here, so this looks up
                ' "Additional Detail 3 Type". When present, a white line is added at the lower
                ' opening's head: ProportionValue above the lower glass sill, less DOHead(0).
                If Not IsNothing(m_AL("Additional Detail " & i + 1 & " Type")) Then
                    sHead = Start_Y + FSGlassSill(0) + ProportionValue - DOHead(0)
                    Layer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(CurX, sHead, CurX + sWidth, sHead, 0, Color.White, 0))

                End If
            End If
            ' The daylight-opening pass is always last. Only a first draw appends the Glass
            ' objects, lower sash before upper, which fixes the indexes used on reuse.
            If RightLine Then
                bDrawing = False
                If bNewDraw = True Then

                    'Add
                    If Operation = "DoubleHung" Then
                        glass.Add(oGlass2)
                    End If
                    glass.Add(oGlass)
                End If
            End If
            iSash = iSash + 1
        Loop

        Dim X1(2) As Single
        Dim Y1(2) As Single

        'left or right pointing arrow
        If InStr(Operation, "L") > 0 Then

            ' After the loop, CurX is the daylight opening's right jamb and sHead its sill, so the
            ' arrow is drawn inside the innermost outline. A capital L in Operation puts the tip
            ' on the left jamb, with both ends on the right jamb at its bottom and top.
            X1(0) = CurX
            Y1(0) = sHead

            X1(1) = CurX - sWidth

            ' The tip sits halfway up the right jamb but no higher than the top of the left jamb.
            ' Example: right 48 and left 33 give 24, under 33, so the tip is 24 above the sill.
            If (sRightRakeHeight / 2) < sLeftRakeHeight Then
                Y1(1) = sHead + sRightRakeHeight / 2
            Else
                Y1(1) = sHead + sLeftRakeHeight
            End If
            X1(2) = CurX
            Y1(2) = sHead + sRightRakeHeight
        ElseIf InStr(Operation, "R") > 0 Then
            ' R mirrors this, with the tip on the right jamb and the ends on the left jamb; it is
            ' tested only when Operation has no L.
            X1(0) = CurX - sWidth
            Y1(0) = sHead

            X1(1) = CurX

            If (sLeftRakeHeight / 2) < sRightRakeHeight Then
                Y1(1) = sHead + sLeftRakeHeight / 2
            Else
                Y1(1) = sHead + sRightRakeHeight
            End If

            X1(2) = CurX - sWidth
            Y1(2) = sHead + sLeftRakeHeight
        End If

        ' X1 starts at 0, so with neither letter nothing is drawn. An arrow whose first point lies
        ' at x 0 or below is also skipped.
        If X1(0) > 0 Then
            Dim linelayer As New DorroTo.RenderControl.Primes.LayerContainer("Operation")
            linelayer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(X1(0), Y1(0), X1(1), Y1(1), 0, Color.White, 1))

            linelayer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(X1(1), Y1(1), X1(2), Y1(2), 0, Color.White, 1))
            oALLayers.Add(linelayer)

        End If

        ' This is always the empty list created at the start; the layers reach the caller through
        ' oALLayers.
        Return oReturn
    End Function

End Class
