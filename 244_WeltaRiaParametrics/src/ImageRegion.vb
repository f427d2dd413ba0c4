' Builds an "Image Regions" drawing layer that places up to four configured images around a window
' group and draws a thin black rail beside them. DrawMeLayers reads several settings from m_AL:
' the window group's size and start, the image region bounds, a buffer, and each image's file and
' sizing option. It then decides which images appear and computes each rectangle.
' DrawRectangleRegen builds each rectangle, and FormatImageFileString builds the image path
' attached to it. Image 3 sits centred below the bottom bound, image 4 beside the right bound, and
' images 1 and 2 further right, stacked when both appear; the layer goes into the caller's list.
Option Strict Off
Option Explicit On
Imports System
Imports System.Collections.Generic
Imports System.Collections
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports ZALDETIA.Workspacing
Imports ZALDETIA.ComponentLibrary
Imports WeltaRia.DataAccess
Imports ZALDETIA.Graphing
Imports System.Text.RegularExpressions
Imports DorroTo.RenderControl.Primes
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class ImageRegion : Inherits Parametric

#Region "Shared DrawMeLayers"

    ''' <summary>
    ''' Adds exactly one LayerContainer to oALLayers on every call, even when no image is enabled;
    ''' the returned oAL is a new list that is never filled. Every absent setting falls back to 0
    ''' for numbers or "" for strings.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As System.Collections.ArrayList

        Dim oAL As ArrayList = New ArrayList

        Dim oLayer As LayerContainer
        Dim oRegen As DrawRegion
        Dim oLine As DrawRegion.RegionLine
        Dim bImage1 As Boolean
        Dim bImage2 As Boolean
        Dim bImage3 As Boolean
        Dim bImage4 As Boolean
        Dim fBuffer As Single
        Dim fRight As Single
        Dim fTop As Single
        Dim fLeft As Single
        Dim fBottom As Single

        Dim fWWidth As Single
        Dim fWHeight As Single
        Dim fWStartx As Single
        Dim fWStarty As Single


        oLayer = New LayerContainer("Image Regions")


        ' The window group is the reference rectangle for all sizing; with its entries absent,
        ' "MatchWidth" and "MatchUnit" images come out 0 by 0.
        fWWidth = 0
        If Not m_AL("Window Group Width") Is Nothing Then
            fWWidth = m_AL("Window Group Width").f
        End If

        fWHeight = 0
        If Not m_AL("Window Group Height") Is Nothing Then
            fWHeight = m_AL("Window Group Height").f
        End If

        fWStartx = 0
        If Not m_AL("Window Group StartX") Is Nothing Then
            fWStartx = m_AL("Window Group StartX").f
        End If
        fWStarty = 0
        If Not m_AL("Window Group StartY") Is Nothing Then
            fWStarty = m_AL("Window Group StartY").f
        End If


        fLeft = 0
        If Not m_AL("Image Region Left Bound") Is Nothing Then
            fLeft = m_AL("Image Region Left Bound").f
        End If
        fRight = 0
        If Not m_AL("Image Region Right Bound") Is Nothing Then
            fRight = m_AL("Image Region Right Bound").f
        End If
        fTop = 0
        If Not m_AL("Image Region Top Bound") Is Nothing Then
            fTop = m_AL("Image Region Top Bound").f
        End If
        fBottom = 0
        If Not m_AL("Image Region Bottom Bound") Is Nothing Then
            fBottom = m_AL("Image Region Bottom Bound").f
        End If

        Dim sImageSize3 As String = ""
        If Not m_AL("Image Region 3 Sizing Option") Is Nothing Then
            sImageSize3 = m_AL("Image Region 3 Sizing Option").sB
        End If
        Dim sImageSize4 As String = ""
        If Not m_AL("Image Region 4 Sizing Option") Is Nothing Then
            sImageSize4 = m_AL("Image Region 4 Sizing Option").sB
        End If
        Dim sImageSize1 As String = ""
        If Not m_AL("Image Region 1 Sizing Option") Is Nothing Then
            sImageSize1 = m_AL("Image Region 1 Sizing Option").sB
        End If
        Dim sImageSize2 As String = ""
        If Not m_AL("Image Region 2 Sizing Option") Is Nothing Then
            sImageSize2 = m_AL("Image Region 2 Sizing Option").sB
        End If


        ' An image counts as requested as soon as its entry exists, whatever its text; the stored
        ' name is joined to the configurator images folder by FormatImageFileString.
        Dim sImage1 As String = ""
        If Not m_AL("Image Region 1 Image") Is Nothing Then
            sImage1 = FormatImageFileString(m_AL("Image Region 1 Image").sB, _
                                            LibraryObject.DataAccess.ConfiguratorImagesRelativePath)
            bImage1 = True
        End If

        Dim sImage2 As String = ""
        If Not m_AL("Image Region 2 Image") Is Nothing Then
            sImage2 = FormatImageFileString(m_AL("Image Region 2 Image").sB, _
                                            LibraryObject.DataAccess.ConfiguratorImagesRelativePath)
            bImage2 = True
        End If


        Dim sImage3 As String = ""
        If Not m_AL("Image Region 3 Image") Is Nothing Then
            sImage3 = FormatImageFileString(m_AL("Image Region 3 Image").sB, _
                                            LibraryObject.DataAccess.ConfiguratorImagesRelativePath)
            bImage3 = True
        End If

        Dim sImage4 As String = ""
        If Not m_AL("Image Region 4 Image") Is Nothing Then
            sImage4 = FormatImageFileString(m_AL("Image Region 4 Image").sB, _
                                            LibraryObject.DataAccess.ConfiguratorImagesRelativePath)
            bImage4 = True
        End If

        ' Image 4 gives way to images 1 and 2. It returns below only if "Image Region Allow All"
        ' holds text other than "No" and image 4 has a non-empty path.
        If bImage1 Or bImage2 Then
            bImage4 = False
        End If

        If Not m_AL("Image Region Allow All") Is Nothing Then
            If m_AL("Image Region Allow All").sB <> String.Empty AndAlso m_AL("Image Region Allow All").sB <> "No" AndAlso sImage4 <> String.Empty Then
                bImage4 = True
            End If
        End If


        ' A sizing option containing a dash hides its image outright; these checks run last, so
        ' they also override Allow All.
        If sImageSize1.Contains("-") Then
            bImage1 = False
        End If
        If sImageSize2.Contains("-") Then
            bImage2 = False
        End If
        If sImageSize3.Contains("-") Then
            bImage3 = False
        End If
        If sImageSize4.Contains("-") Then
            bImage4 = False
        End If

        ' The buffer defaults to a tenth of the window width (width 36 gives 3.6) unless an
        ' explicit buffer is set.
        fBuffer = fWWidth * 0.1F
        If Not m_AL("Image Region Buffer") Is Nothing Then
            fBuffer = m_AL("Image Region Buffer").f
        End If

        ' Each bound is pushed outward by the buffer: left and bottom go down, right and top go
        ' up. So right 36 with buffer 3.6 becomes 39.6, which then anchors images 1, 2, 4 and the
        ' rail.
        fLeft -= fBuffer
        fRight += fBuffer
        fTop += fBuffer
        fBottom -= fBuffer

        Dim fMidHeight As Single
        Dim fLeftImageWidth As Single
        Dim fStartY As Single
        Dim sSplit As String()
        Dim xLeftPosition As Single
        Dim yTopPosition As Single
        Dim railwidth As Single
        Dim xRightPosition As Single

        ' Thickness of the black rail drawn at the right bound.
        railwidth = 0.3

        Dim fImage2Height As Single
        Dim fImage2Width As Single
        Dim fImage25Height As Single
        Dim fImage25Width As Single
        Dim fImage3Height As Single
        Dim fImage3Width As Single

        ' Image 3 sizing has several forms. "MatchWidth" makes a square of window width, and
        ' "MatchUnit" copies the window's width and height. Any other option without a comma
        ' leaves 0 by 0, a zero-size region.
        If bImage3 Then
            fMidHeight = fBottom

            'if sizing option is fixed use this
            'Else stack along the bottom
            Select Case sImageSize3
                Case "MatchWidth"
                    fImage3Width = fWWidth
                    fImage3Height = fWWidth
                Case "MatchUnit"
                    fImage3Width = fWWidth
                    fImage3Height = fWHeight
            End Select

            ' The "w,h" form needs exactly two comma-separated parts, so "20,10,5" is ignored. A
            ' non-numeric half falls back to the window width or height. Option Strict Off lets
            ' the String "," serve as the Char separator.
            If sImageSize3.Contains(",") Then
                sSplit = sImageSize3.Split(",")
                If sSplit.Length = 2 Then
                    'set width
                    If IsNumeric(sSplit(0)) Then
                        fImage3Width = Convert.ToSingle(sSplit(0))
                    Else
                        fImage3Width = fWWidth
                    End If
                    'set height
                    If IsNumeric(sSplit(1)) Then
                        fImage3Height = Convert.ToSingle(sSplit(1))
                    Else
                        fImage3Height = fWHeight
                    End If
                End If
            End If

            'set the x to centered
            xLeftPosition = fWWidth / 2 - (fImage3Width / 2)
            'set the y to on top of the previous
            yTopPosition = fMidHeight - (fImage3Height)

            ' Centred on the window width and ending at the buffered bottom bound. For example,
            ' window width 36, image 20 by 10 and bottom -3.6 give x 8 and y -13.6.
            oRegen = DrawRectangleRegen(xLeftPosition, yTopPosition, fImage3Width, fImage3Height, Color.Transparent, 0, 0, 0)
            oRegen.SetImage(sImage3)
            oLayer.AddPrime(oRegen)
        End If 'bImage3

        ' Despite its name, this is a horizontal offset. When image 4 is shown, images 1 and 2
        ' move right by the window width plus buffer so they clear it.
        fStartY = 0 'we don't use the startY, only the width
        If bImage4 Then
            'the next image should go to the right of the group, not the start of the image
            fStartY = fWWidth + fBuffer
        End If

        'if an overlapping image is first, adjust the right chart scale to that point
        If fImage3Width > fWWidth Then
            ' An image 3 wider than the group overhangs on the right, so the right bound moves
            ' past its edge plus a buffer. Without image 3, its width and xLeftPosition both stay
            ' 0.
            fRight = xLeftPosition + fImage3Width + fBuffer
        End If

        ' Image 4's x sits one buffer right of the buffered bound: 39.6 + 3.6 = 43.2.
        fLeftImageWidth = fRight + fBuffer
        Dim fLeftImageHeight As Single

        ' Unlike the other images, image 4 starts at the window's own size, so an empty or
        ' unrecognised option still draws it at that size.
        fImage2Width = fWWidth
        fImage2Height = fWHeight
        Select Case sImageSize4
            Case "MatchWidth"
                fImage2Height = fWWidth
                fImage2Width = fWWidth
            Case "MatchUnit"
                fImage2Height = fWHeight
                fImage2Width = fWWidth
        End Select

        If sImageSize4.Contains(",") Then
            sSplit = sImageSize4.Split(",")
            If sSplit.Length = 2 Then
                'set width
                If IsNumeric(sSplit(0)) Then
                    fImage2Width = Convert.ToSingle(sSplit(0))
                Else
                    fImage2Width = fWWidth
                End If
                'set height
                If IsNumeric(sSplit(1)) Then
                    fImage2Height = Convert.ToSingle(sSplit(1))
                Else
                    fImage2Height = fWHeight
                End If
            End If
        End If
        ' Centred on the window height measured from 0, not from StartY: height 60 and image
        ' height 40 give y 10.
        fLeftImageHeight = fWHeight / 2 - (fImage2Height / 2)

        If bImage4 Then
            oRegen = DrawRectangleRegen(fLeftImageWidth, fLeftImageHeight, fImage2Width, fImage2Height, Color.Transparent, 0, 0, 0)
            oRegen.SetImage(sImage4)
            oLayer.AddPrime(oRegen)
        End If

        ' Images 2 and 1 share one x column; their vertical placement depends on whether the other
        ' is also shown.
        If bImage2 Then
            'Else Stack Images Next to each other at full width

            Select Case sImageSize2
                Case "MatchWidth"
                    fImage25Width = fWWidth
                    fImage25Height = fWWidth
                Case "MatchUnit"
                    fImage25Width = fWWidth
                    fImage25Height = fWHeight
            End Select

            If sImageSize2.Contains(",") Then
                sSplit = sImageSize2.Split(",")
                If sSplit.Length = 2 Then
                    'set width
                    If IsNumeric(sSplit(0)) Then
                        fImage25Width = Convert.ToSingle(sSplit(0))
                    Else
                        fImage25Width = fWWidth
                    End If
                    'set height
                    If IsNumeric(sSplit(1)) Then
                        fImage25Height = Convert.ToSingle(sSplit(1))
                    Else
                        fImage25Height = fWHeight
                    End If
                End If
            End If

            ' Image 2 is centred on the window height. It is instead pinned to the window's StartY
            ' when image 1 also shows, so image 1 can stack beneath it.
            fMidHeight = fWHeight / 2 - (fImage25Height / 2)
            If bImage1 Then
                fMidHeight = fWStarty                     'if top image is in use, stack under that
            End If

            'if sizing option is fixed use this
            'Else stack on the right
            xRightPosition = fRight + fBuffer + fStartY
            ' x is the right bound plus buffer plus offset. That gives 39.6 + 3.6 + 0 = 43.2
            ' without image 4, or 43.2 + 39.6 = 82.8 with it.
            oRegen = DrawRectangleRegen(xRightPosition, fMidHeight, fImage25Width, fImage25Height, Color.Transparent, 0, 0, 0)
            oRegen.SetImage(sImage2)
            oLayer.AddPrime(oRegen)
        End If 'bimage2

        If bImage1 Then
            'Else stack them on the right
            Dim fImage1Width As Single
            Dim fImage1Height As Single
            ' Same sizing rules as image 3, including the 0 by 0 result for an unrecognised option
            ' without a comma.
            Select Case sImageSize1
                Case "MatchWidth"
                    fImage1Height = fWWidth
                    fImage1Width = fWWidth
                Case "MatchUnit"
                    fImage1Height = fWHeight
                    fImage1Width = fWWidth
            End Select


            If sImageSize1.Contains(",") Then
                sSplit = sImageSize1.Split(",")
                If sSplit.Length = 2 Then
                    'set width
                    If IsNumeric(sSplit(0)) Then
                        fImage1Width = Convert.ToSingle(sSplit(0))
                    Else
                        fImage1Width = fWWidth
                    End If
                    'set height
                    If IsNumeric(sSplit(1)) Then
                        fImage1Height = Convert.ToSingle(sSplit(1))
                    Else
                        fImage1Height = fWHeight
                    End If
                End If
            End If

            yTopPosition = fWHeight / 2 - (fImage1Height / 2)
            If bImage2 Then
                ' With image 2 present, image 1 starts one buffer past image 2's far edge. For
                ' example, StartY 0, image 2 height 20 and buffer 3.6 give y 23.6.
                yTopPosition = fWStarty + fImage25Height + fBuffer
            End If

            xRightPosition = fRight + fBuffer + fStartY
            oRegen = DrawRectangleRegen(xRightPosition, yTopPosition, fImage1Width, fImage1Height, Color.Transparent, 0, 0, 0)
            oRegen.SetImage(sImage1)
            oLayer.AddPrime(oRegen)
        End If

        'call the railroad tracks, right side
        'draw railroad tracks on the right side
        If bImage1 Or bImage2 Or bImage4 Then
            ' The rail's vertical extent comes from scanning every line of every region already in
            ' the layer, image 3 included. The lowest Y1 and highest Y2 span all rectangles
            ' because each one's first edge runs from y to y plus height. The extreme starting
            ' values ensure the first line always replaces them.
            Dim iH As Single = Single.MinValue
            Dim iL As Single = Single.MaxValue
            Dim fY2 As Single
            Dim fY1 As Single
            For Each MyRegen As DrawRegion In oLayer.oPrimes
                For Each regionitem As DrawRegion.RegionItem In MyRegen.RegionItems
                    ' Only line items carry coordinates; anything else is passed over.
                    If regionitem.Item Is Nothing Then
                        Continue For
                    End If
                    If regionitem.Type <> DrawRegion.RegionType.Line Then
                        Continue For
                    End If
                    oLine = regionitem.Item
                    If oLine.Y1 < iL Then
                        iL = oLine.Y1
                    End If
                    If oLine.Y2 > iH Then
                        iH = oLine.Y2
                    End If
                Next
            Next
            fY1 = iL
            fY2 = iH
            ' The span is widened to at least the window's own range, StartY to StartY plus
            ' Height. For example, images covering 10 to 50 in a window from 0 to 60 give a rail
            ' from 0 to 60.
            If iL > fWStarty Then
                fY1 = fWStarty
            End If
            If iH < fWStarty + fWHeight Then
                fY2 = fWStarty + fWHeight
            End If
            ' The rail sits at the buffered right bound, 0.3 wide, outlined in black, with no
            ' image attached.
            Dim tral As DrawRegion = DrawRectangleRegen(fRight, fY1, railwidth, fY2 - fY1, Color.Black, 0, 0, 0)
            oLayer.AddPrime(tral)
        End If

        ' The layer is appended even when it holds no regions.
        oALLayers.Add(oLayer)

        Return oAL
    End Function

    ''' <summary>
    ''' Doubled backslashes are first collapsed and then every backslash is doubled, so single or
    ''' doubled separators both end up doubled. A leading doubled separator is forced, and a
    ''' non-empty RelativePath is prefixed unchanged. For example, "img\a.png" with "Images" becomes
    ''' "\\Images\\img\\a.png".
    ''' </summary>
    Private Function FormatImageFileString(ByVal FileName As String, ByVal RelativePath As String) As String
        FileName = FileName.Replace("\\", "\")
        FileName = FileName.Replace("\", "\\")
        If Not FileName.StartsWith("\\") Then
            FileName = "\\" & FileName
        End If
        If String.IsNullOrEmpty(RelativePath) Then
            Return FileName
        End If

        FileName = "\\" & RelativePath & FileName
        Return FileName
    End Function

    ''' <summary>
    ''' Copies the four coordinates into a new LineSegment, start point then end point.
    ''' </summary>
    Private Function AddLineSegment(ByVal LSStartX As Single, ByVal LSStartY As Single, ByVal LSEndX As Single, ByVal LSEndY As Single) As LineSegment
        Dim newObj As New LineSegment
        newObj.StartX = LSStartX
        newObj.StartY = LSStartY
        newObj.EndX = LSEndX
        newObj.EndY = LSEndY
        Return newObj
    End Function

    ''' <summary>
    ''' Outlines a rectangle with four lines traced from (p1x, p1y). It runs along the first side to
    ''' p1y plus pHeight, across, back, and along the starting edge to close it. The rail scan in
    ''' DrawMeLayers relies on this order of Y1 and Y2. Only the fill and line colour are passed to
    ''' the region.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal p1x As Single, ByVal p1y As Single, ByVal pWidth As Single, ByVal pHeight As Single, ByVal linecolor As Color, ByVal linestyle As Short, ByVal linewidth As Single, ByVal eFill As DorroTo.RenderControl.Primes.PrimeFill) As DrawRegion

        Dim oRegen As New DrawRegion(eFill)
        oRegen.LineColor = linecolor

        oRegen.AddLine(p1x, p1y, p1x, p1y + pHeight)
        oRegen.AddLine(p1x, p1y + pHeight, p1x + pWidth, p1y + pHeight)
        oRegen.AddLine(p1x + pWidth, p1y + pHeight, p1x + pWidth, p1y)
        oRegen.AddLine(p1x + pWidth, p1y, p1x, p1y)

        Return oRegen
    End Function

#End Region

End Class
