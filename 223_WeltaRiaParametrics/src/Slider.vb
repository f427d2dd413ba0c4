' Builds the drawing layers for a two-pane sliding unit from the named parameters held in m_AL.
' DrawMeLayers reads the frame size, operation code and proportion, and works out the x position
' where the left pane ends. It then computes the glass and daylight rectangles for each pane. It
' appends layer containers to the caller's list in a fixed order: outside frame, inner frame
' details, left and right glass and daylight openings, pattern images, operation symbols and a
' text overlay. Along the way it fills or refreshes the inherited glass list with one Glass per
' drawn pane. DrawRectangleRegen, DrawArrow and the text helpers each turn coordinates into a
' single prime for those layers.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing
Imports DorroTo.RenderControl.Primes
Imports DorroTo.RenderControl

''' <summary>
''' Overrides DrawMeLayers from Parametric and reads all of its per-instance input from the
''' inherited members m_AL and glass.
''' </summary>
Public Class Slider
    Inherits Parametric
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Output goes only into oALLayers, which the caller must supply; the returned ArrayList is
    ''' always new and empty. All coordinates are absolute, offset from StartX and StartY. The
    ''' StartY edge is the sill side and StartY plus Frame Height is the head side.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As ArrayList
        Dim ReturnStatus As New System.Collections.ArrayList
        Dim aBaseColor As Drawing.Color
        Dim aAddText As String
        Dim aTextSize As Integer
        Dim aFrameHeight As Single
        Dim aFrameWidth As Single
        Dim aOperation As String
        Dim aProportionType As String
        Dim aProportion As Single
        Dim iFrame As Integer
        Dim aStartX As Single
        Dim aStartY As Single
        Dim aEndY As Single
        Dim aEndX As Single
        Dim aTemp As Single
        Dim aTemp2 As Single
        Dim aDOTemp As Single
        Dim aDOTemp2 As Single
        Dim aDOTemp3 As Single
        Dim aDOTemp4 As Single
        Dim aDimValue As String
        Dim aSillOffset As Single()
        Dim aHeadOffset As Single()
        Dim aSideOffset As Single()
        Dim aInterlockOffset As Single()
        Dim aDOSillOffset As Single()
        Dim aDOSideOffset As Single()
        Dim aDOHeadOffset As Single()
        Dim aDOInterlockOffset As Single()
        Dim iGlassR As Integer
        Dim bOpGlassR As Boolean
        Dim bGlassR As Boolean
        Dim aStartXR As Single()
        Dim aStartYR As Single()
        Dim aEndXR As Single()
        Dim aEndYR As Single()
        Dim aDOStartXR As Single()
        Dim aDOStartYR As Single()
        Dim aDOEndXR As Single()
        Dim aDOEndYR As Single()
        Dim lDI As Integer
        Dim bIsOperating As Boolean
        Dim aOffset As Single
        Dim aRegion As Primes.DrawRegion
        Dim pl As Primes.LayerContainer
        Dim aGlass As Glass
        Dim bRecreateGlassList As Boolean

        ' A missing or empty glass list is rebuilt from scratch below. A non-empty list is reused,
        ' so existing Glass objects keep their identity and only their geometry is rewritten.
        bRecreateGlassList = False
        If (Me.glass Is Nothing) Then
            Me.glass = New WeltaRia.GlassList
            bRecreateGlassList = True
        Else
            If (Me.glass.Count > 0) Then
                bRecreateGlassList = False
            Else
                bRecreateGlassList = True
            End If
        End If

        ' Defaults are no caption, text size 100 and a white base colour. White stays in force for
        ' any BaseColor value not matched below.
        aAddText = ""
        aTextSize = 100
        aBaseColor = Color.White

        ' The colour name is upper-cased before matching, so "Tan" and "TAN" pick the same RGB
        ' value.
        If Not Me.m_AL.Item("BaseColor") Is Nothing Then
            Select Case Me.m_AL.Item("BaseColor").sB.ToString.ToUpper
                Case "CREAM" : aBaseColor = Color.Ivory
                Case "TAN" : aBaseColor = Color.FromArgb(183, 174, 159)
                Case "KAKI" : aBaseColor = Color.FromArgb(169, 159, 147)
                Case "COMMERCIALBROWN" : aBaseColor = Color.FromArgb(96, 90, 83)
                Case "BLACK" : aBaseColor = Color.Black
            End Select
        End If
        If Not Me.m_AL.Item("ADDDISPLAYTEXT") Is Nothing Then aAddText = Me.m_AL.Item("ADDDISPLAYTEXT").sB

        ' These seven keys are read without a Nothing check, so every parameter set must provide
        ' them. What Proportion means depends on Proportion Type and Operation, which are resolved
        ' further down.
        aFrameWidth = (Me.m_AL.Item("Frame Width").f)
        aFrameHeight = (Me.m_AL.Item("Frame Height").f)
        aOperation = Me.m_AL.Item("Operation").sB
        aProportionType = Me.m_AL.Item("Proportion Type").sB
        aProportion = Me.m_AL.Item("Proportion").f
        aStartX = Me.m_AL.Item("StartX").f
        aStartY = Me.m_AL.Item("StartY").f


        ' In each offset array, slot 0 is the left pane and slot 1 the right pane; a slot that is
        ' never read stays 0.
        ReDim aSillOffset(1)
        ReDim aSideOffset(1)
        ReDim aInterlockOffset(1)
        ReDim aHeadOffset(1)
        ReDim aDOSillOffset(1)
        ReDim aDOSideOffset(1)
        ReDim aDOInterlockOffset(1)
        ReDim aDOHeadOffset(1)

        ' The first letter of Operation describes the left pane: "X" selects the Operating key
        ' family and anything else selects Fixed, so "XO" reads Operating offsets for the left
        ' pane and Fixed for the right. The comparison is case-sensitive, so a lowercase "x"
        ' counts as fixed.
        If InStr(1, Mid(aOperation, 1, 1), "X", CompareMethod.Binary) > 0 Then
            aDimValue = "Operating"
        Else
            aDimValue = "Fixed"
        End If
        ' bGlassR and bOpGlassR record whether the left and right pane offsets exist. A pane whose
        ' Sill Offset key is missing keeps zero offsets and is not drawn later.
        bGlassR = True
        bOpGlassR = True
        ' Only the Sill Offset key is tested; the other seven keys of the same family are then
        ' expected to be present.
        If Not Me.m_AL.Item("Glass " & aDimValue & " Sill Offset") Is Nothing Then
            aSillOffset(0) = Me.m_AL.Item("Glass " & aDimValue & " Sill Offset").f
            aSideOffset(0) = Me.m_AL.Item("Glass " & aDimValue & " Side Offset").f
            aInterlockOffset(0) = Me.m_AL.Item("Glass " & aDimValue & " Interlock Offset").f
            aHeadOffset(0) = Me.m_AL.Item("Glass " & aDimValue & " Head Offset").f
            aDOSillOffset(0) = Me.m_AL.Item("Daylight Opening " & aDimValue & " Sill Offset from Glass").f
            aDOSideOffset(0) = Me.m_AL.Item("Daylight Opening " & aDimValue & " Side Offset from Glass").f
            aDOInterlockOffset(0) = Me.m_AL.Item("Daylight Opening " & aDimValue & " Interlock Offset from Glass").f
            aDOHeadOffset(0) = Me.m_AL.Item("Daylight Opening " & aDimValue & " Head Offset from Glass").f
        Else
            bGlassR = False
        End If

        ' The second letter of Operation picks the key family for the right pane in the same way.
        If InStr(1, Mid(aOperation, 2, 1), "X", CompareMethod.Binary) > 0 Then
            aDimValue = "Operating"
        Else
            aDimValue = "Fixed"
        End If
        ' Side and Interlock keys are read into swapped slots here. In every array the Side slot
        ' holds the offset at a pane's left edge and the Interlock slot holds the offset at its
        ' right edge. For the right pane, the left edge is the interlock and the right edge is the
        ' frame side, so the rectangle formulas below treat both panes alike.
        If Not Me.m_AL.Item("Glass " & aDimValue & " Sill Offset") Is Nothing Then
            aSillOffset(1) = Me.m_AL.Item("Glass " & aDimValue & " Sill Offset").f
            aSideOffset(1) = Me.m_AL.Item("Glass " & aDimValue & " Interlock Offset").f
            aInterlockOffset(1) = Me.m_AL.Item("Glass " & aDimValue & " Side Offset").f
            aHeadOffset(1) = Me.m_AL.Item("Glass " & aDimValue & " Head Offset").f
            aDOSillOffset(1) = Me.m_AL.Item("Daylight Opening " & aDimValue & " Sill Offset from Glass").f
            aDOSideOffset(1) = Me.m_AL.Item("Daylight Opening " & aDimValue & " Interlock Offset from Glass").f
            aDOInterlockOffset(1) = Me.m_AL.Item("Daylight Opening " & aDimValue & " Side Offset from Glass").f
            aDOHeadOffset(1) = Me.m_AL.Item("Daylight Opening " & aDimValue & " Head Offset from Glass").f
        Else
            bOpGlassR = False
        End If

        ' Converts aProportion into the distance from StartX to the dividing line, where the left
        ' glass ends before its interlock offset is subtracted. A type containing "Proportion"
        ' takes the value as that distance measured from the left if "Left" appears, and from the
        ' right otherwise. For example, width 100, Proportion 40 and type "Proportion" give 60.
        If InStr(aProportionType, "Proportion", CompareMethod.Binary) > 0 Then
            If InStr(aProportionType, "Left", CompareMethod.Binary) <= 0 Then
                aProportion = aFrameWidth - aProportion
            End If
        ElseIf InStr(aProportionType, "Percent", CompareMethod.Binary) > 0 Then
            ' For percent of glass, the fraction applies to the total glass width: frame width
            ' minus the four edge offsets. Take width 100, left side 2, left interlock 1, right
            ' interlock 1, right side 2 and fraction 0.5. Glass width is 94 and the left pane gets
            ' 47. The step after adds 3 to give 50, so the left glass spans 2 to 49 and the right
            ' spans 51 to 98. Without "Left", the fraction is the right pane's share and the left
            ' pane gets the remainder.
            If InStr(aProportionType, "Glass", CompareMethod.Binary) > 0 Then
                aProportion = (aFrameWidth - aSideOffset(0) - aInterlockOffset(0) - aSideOffset(1) - aInterlockOffset(1)) * aProportion
                If InStr(aProportionType, "Left", CompareMethod.Binary) <= 0 Then
                    aProportion = aFrameWidth - aSideOffset(0) - aInterlockOffset(0) - aSideOffset(1) - aInterlockOffset(1) - aProportion
                End If
            Else
                ' For percent of daylight, the four daylight offsets are also subtracted, so the
                ' fraction applies to the total daylight width. Without "Left", the left pane
                ' again gets one minus the fraction.
                If InStr(aProportionType, "Left", CompareMethod.Binary) > 0 Then
                    aProportion = (aFrameWidth - aSideOffset(0) - aInterlockOffset(0) - aSideOffset(1) - aInterlockOffset(1) - aDOSideOffset(0) - aDOInterlockOffset(0) - aDOSideOffset(1) - aDOInterlockOffset(1)) * aProportion
                Else
                    ' For non-Left daylight types the left pane gets the rest of the daylight
                    ' width after the given fraction.
                    aProportion = (aFrameWidth - aSideOffset(0) - aInterlockOffset(0) - aSideOffset(1) - aInterlockOffset(1) - aDOSideOffset(0) - aDOInterlockOffset(0) - aDOSideOffset(1) - aDOInterlockOffset(1)) * (1 - aProportion)
                End If
                ' Adding the left pane's daylight offsets turns the left daylight width into the
                ' left glass width.
                aProportion = aProportion + aDOSideOffset(0) + aDOInterlockOffset(0)
            End If
            ' Both percent branches share this step: adding the left pane's side and interlock
            ' offsets turns the left glass width into the divider position.
            aProportion = aProportion + aSideOffset(0) + aInterlockOffset(0)
        ElseIf aOperation = "OX" Then
            ' For "OX" and "XO" with no recognised type, Proportion is a glass width. For OX it is
            ' the left pane's width; for XO it is the right pane's width, measured back from the
            ' frame's right edge. For example, XO with width 100, right interlock 1, side 2 and
            ' Proportion 40 gives 100 - 43 = 57. Any other operation code uses the raw value as
            ' the divider position.
            aProportion = aSideOffset(0) + aProportion + aInterlockOffset(0)
        ElseIf aOperation = "XO" Then
            aProportion = aFrameWidth - (aSideOffset(1) + aProportion + aInterlockOffset(1))
        End If
        ReDim aStartXR(1)
        ReDim aStartYR(1)
        ReDim aEndXR(1)
        ReDim aEndYR(1)
        ReDim aDOStartXR(1)
        ReDim aDOStartYR(1)
        ReDim aDOEndXR(1)
        ReDim aDOEndYR(1)
        ' The left glass runs from its side offset to the divider minus its interlock offset. The
        ' right glass runs from the divider plus its interlock-side offset to the frame's right
        ' edge minus its side offset. Vertically, each pane runs from its sill offset above StartY
        ' to its head offset below the frame's head.
        aStartXR(0) = aStartX + aSideOffset(0)
        aStartYR(0) = aStartY + aSillOffset(0)
        aEndXR(0) = aStartX + aProportion - aInterlockOffset(0)
        aEndYR(0) = aStartY + aFrameHeight - aHeadOffset(0)

        aStartXR(1) = aStartX + aProportion + aSideOffset(1)
        aStartYR(1) = aStartY + aSillOffset(1)
        aEndXR(1) = aStartX + aFrameWidth - aInterlockOffset(1)
        aEndYR(1) = aStartY + aFrameHeight - aHeadOffset(1)

        ' Each daylight opening is its glass rectangle shrunk inward by the matching daylight
        ' offsets on all four edges.
        For iGlassR = 0 To 1
            aDOStartXR(iGlassR) = aStartXR(iGlassR) + aDOSideOffset(iGlassR)
            aDOStartYR(iGlassR) = aStartYR(iGlassR) + aDOSillOffset(iGlassR)
            aDOEndXR(iGlassR) = aEndXR(iGlassR) - aDOInterlockOffset(iGlassR)
            aDOEndYR(iGlassR) = aEndYR(iGlassR) - aDOHeadOffset(iGlassR)
        Next

        ' The outside frame is one solid rectangle of the full frame size in the base colour, and
        ' it is the first layer appended.
        pl = New Primes.LayerContainer("Outside Of Frame")
        pl.AddPrime(DrawRectangleRegen(Primes.PrimeFill.Solid, aStartX, aStartY, aFrameWidth, aFrameHeight, aBaseColor))
        oALLayers.Add(pl)
        pl = New Primes.LayerContainer("Inside Of Frame")

        ' Additional details are numbered from 1 and read until the first missing Type key, so a
        ' gap in the numbering ends the loop.
        iFrame = 1

        While (Not IsNothing(Me.m_AL.Item("Additional Detail " & iFrame & " Type")))
            ' A type containing "Frame" draws an inner frame rectangle inset by the detail's side,
            ' sill and head offsets, with the side offset applied at both left and right. aTemp,
            ' aTemp2, aEndX and aEndY keep their values after the loop and are reused by the
            ' operation section.
            If InStr(Me.m_AL.Item("Additional Detail " & iFrame & " Type").sB, "Frame", CompareMethod.Binary) > 0 Then
                aTemp = aStartX + Me.m_AL.Item("Additional Detail " & iFrame & " Side Offset").f
                aTemp2 = aStartY + Me.m_AL.Item("Additional Detail " & iFrame & " Sill Offset").f
                aEndX = aStartX + aFrameWidth - Me.m_AL.Item("Additional Detail " & iFrame & " Side Offset").f
                aEndY = aStartY + aFrameHeight - Me.m_AL.Item("Additional Detail " & iFrame & " Head Offset").f
                pl.AddPrime(DrawRectangleRegen(Primes.PrimeFill.Solid, aTemp, aTemp2, aEndX - aTemp, aEndY - aTemp2, aBaseColor))
            ElseIf InStr(Me.m_AL.Item("Additional Detail " & iFrame & " Type").sB, "Day", CompareMethod.Binary) > 0 Then
                ' A "Day" type containing "1" expands the left daylight opening outward by the
                ' detail's offsets; otherwise it expands the right one. The side offset is used on
                ' both vertical edges.
                If InStr(Me.m_AL.Item("Additional Detail " & iFrame & " Type").sB, "1") > 0 Then
                    lDI = 0
                Else
                    lDI = 1
                End If
                aDOTemp = aDOStartXR(lDI) - Me.m_AL.Item("Additional Detail " & iFrame & " Side Offset").f
                aDOTemp2 = aDOStartYR(lDI) - Me.m_AL.Item("Additional Detail " & iFrame & " Sill Offset").f
                aDOTemp3 = aDOEndXR(lDI) + Me.m_AL.Item("Additional Detail " & iFrame & " Side Offset").f
                aDOTemp4 = aDOEndYR(lDI) + Me.m_AL.Item("Additional Detail " & iFrame & " Head Offset").f
                pl.AddPrime(DrawRectangleRegen(Primes.PrimeFill.Solid, aDOTemp, aDOTemp2, aDOTemp3 - aDOTemp, aDOTemp4 - aDOTemp2, aBaseColor))
            Else
                ' Any other type draws interlock lines. If no earlier Frame detail has set a
                ' positive bottom edge (aTemp2 starts at 0), the lines span the full frame height.
                If aTemp2 <= 0 Then
                    aTemp2 = aStartY
                    aEndY = aTemp2 + aFrameHeight
                End If
                ' When an offset from Operating is given, one tan line is placed that distance
                ' from a daylight edge. If Operation starts with "O", it is measured from the left
                ' pane's daylight right edge; otherwise it is measured from the right pane's
                ' daylight left edge.
                If Not IsNothing(Me.m_AL.Item("Additional Detail " & iFrame & " Interlock Offset from Operating")) Then
                    If InStr(1, Mid(aOperation, 1, 1), "O", CompareMethod.Binary) > 0 Then
                        aDOTemp = aDOEndXR(0) + Me.m_AL.Item("Additional Detail " & iFrame & " Interlock Offset from Operating").f
                    Else
                        aDOTemp = aDOStartXR(1) - Me.m_AL.Item("Additional Detail " & iFrame & " Interlock Offset from Operating").f
                    End If
                    pl.AddPrime(New Primes.DrawLine(aDOTemp, aTemp2, aDOTemp, aEndY, 0, Color.Tan, 0))
                Else
                    ' Otherwise, two white lines are centred on the gap between the two daylight
                    ' openings, aOffset apart. For example, if the left opening ends at 47, the
                    ' right starts at 53 and the offset is 4, the centre is 50 and the lines fall
                    ' at 48 and 52.
                    aDOTemp = aDOEndXR(0) + (aDOStartXR(1) - aDOEndXR(0)) / 2
                    aOffset = Me.m_AL.Item("Additional Detail " & iFrame & " Interlock Offset from Center of Interlock").f
                    pl.AddPrime(New Primes.DrawLine(aDOTemp - aOffset / 2, aTemp2, aDOTemp - aOffset / 2, aEndY, 0, Color.White, 0))
                    pl.AddPrime(New Primes.DrawLine(aDOTemp + aOffset / 2, aTemp2, aDOTemp + aOffset / 2, aEndY, 0, Color.White, 0))
                End If
            End If
            iFrame = iFrame + 1
        End While
        ' pl was created before the loop, so the inner-frame layer is appended even when it holds
        ' no primes.
        If Not IsNothing(pl) Then oALLayers.Add(pl)


        ' All four pane layers are created and appended whether or not a pane is drawn, which
        ' keeps the layer order stable.
        Dim plLeft, plLeftDO, plRight, plRightDO As Primes.LayerContainer
        plLeft = New Primes.LayerContainer("Left Glass")
        plLeftDO = New Primes.LayerContainer("Left Daylight Opening")
        plRight = New Primes.LayerContainer("Right Glass")
        plRightDO = New Primes.LayerContainer("Right Daylight Opening")

        For iGlassR = 0 To 1
            ' bIsOperating ends up True only when this pane's offset keys were missing (bGlassR
            ' for the left, bOpGlassR for the right). Such a pane gets no rectangles and no Glass
            ' entry.
            If iGlassR = 0 And bGlassR Then
                bIsOperating = False
            ElseIf iGlassR = 1 And bOpGlassR Then
                bIsOperating = False
            Else
                bIsOperating = True
            End If
            ' The glass is drawn solid in the base colour. The daylight opening is drawn as an
            ' unfilled region of the inward-shrunk rectangle.
            If Not bIsOperating Then
                If iGlassR = 0 Then
                    plLeft.AddPrime(DrawRectangleRegen(Primes.PrimeFill.Solid, _
                        aStartXR(iGlassR), aStartYR(iGlassR), aEndXR(iGlassR) - aStartXR(iGlassR), _
                        aEndYR(iGlassR) - aStartYR(iGlassR), aBaseColor))
                    plLeftDO.AddPrime(DrawRectangleRegen(Primes.PrimeFill.None, _
                        aDOStartXR(iGlassR), aDOStartYR(iGlassR), aDOEndXR(iGlassR) - aDOStartXR(iGlassR), _
                        aDOEndYR(iGlassR) - aDOStartYR(iGlassR), aBaseColor))
                Else
                    plRight.AddPrime(DrawRectangleRegen(Primes.PrimeFill.Solid, _
                        aStartXR(iGlassR), aStartYR(iGlassR), aEndXR(iGlassR) - aStartXR(iGlassR), _
                        aEndYR(iGlassR) - aStartYR(iGlassR), aBaseColor))
                    plRightDO.AddPrime(DrawRectangleRegen(Primes.PrimeFill.None, _
                        aDOStartXR(iGlassR), aDOStartYR(iGlassR), aDOEndXR(iGlassR) - aDOStartXR(iGlassR), _
                        aDOEndYR(iGlassR) - aDOStartYR(iGlassR), aBaseColor))
                End If

                ' An existing non-empty list is updated in place. It must already hold one
                ' entry per drawn pane in left-right order.
                If bRecreateGlassList Then
                    aGlass = New Glass
                ElseIf bGlassR Then
                    ' A reused list is indexed by pane when the left pane exists. If only the
                    ' right pane is drawn, it updates entry 0, matching a list built with just one
                    ' entry.
                    aGlass = Me.glass.Item(iGlassR)
                Else
                    aGlass = Me.glass.Item(0)
                End If
                ' Clearing the prime container and both segment lists first means a reused Glass
                ' carries nothing over from an earlier draw.
                With aGlass
                    .oPC.ClearPrimes()
                    .GlassSegments.Clear()
                    .DOSegments.Clear()

                    .StartX = aStartXR(iGlassR)
                    .StartY = aStartYR(iGlassR)
                    .Width = aEndXR(iGlassR) - aStartXR(iGlassR)
                    .Height = aEndYR(iGlassR) - aStartYR(iGlassR)
                    ' Both outlines are stored as four segments in this order: left edge upward,
                    ' head, right edge downward, then sill. DrawRectangleRegen uses the same
                    ' order.
                    .GlassSegments.AddLineSegment(aStartXR(iGlassR), aStartYR(iGlassR), aStartXR(iGlassR), aEndYR(iGlassR))
                    .GlassSegments.AddLineSegment(aStartXR(iGlassR), aEndYR(iGlassR), aEndXR(iGlassR), aEndYR(iGlassR))
                    .GlassSegments.AddLineSegment(aEndXR(iGlassR), aEndYR(iGlassR), aEndXR(iGlassR), aStartYR(iGlassR))
                    .GlassSegments.AddLineSegment(aEndXR(iGlassR), aStartYR(iGlassR), aStartXR(iGlassR), aStartYR(iGlassR))

                    .DOStartX = aDOStartXR(iGlassR)
                    .DOStartY = aDOStartYR(iGlassR)
                    .DOWidth = aDOEndXR(iGlassR) - aDOStartXR(iGlassR)
                    .DOHeight = aDOEndYR(iGlassR) - aDOStartYR(iGlassR)
                    .DOSegments.AddLineSegment(aDOStartXR(iGlassR), aDOStartYR(iGlassR), aDOStartXR(iGlassR), aDOEndYR(iGlassR))
                    .DOSegments.AddLineSegment(aDOStartXR(iGlassR), aDOEndYR(iGlassR), aDOEndXR(iGlassR), aDOEndYR(iGlassR))
                    .DOSegments.AddLineSegment(aDOEndXR(iGlassR), aDOEndYR(iGlassR), aDOEndXR(iGlassR), aDOStartYR(iGlassR))
                    .DOSegments.AddLineSegment(aDOEndXR(iGlassR), aDOStartYR(iGlassR), aDOStartXR(iGlassR), aDOStartYR(iGlassR))
                End With
                ' Only newly built Glass objects are added, so a rebuilt list holds one entry per
                ' drawn pane, left first.
                If bRecreateGlassList Then
                    Me.glass.Add(aGlass)
                End If
            End If
        Next

        ' These checks always pass because each layer was created above, so all four layers are
        ' appended.
        If Not plLeft Is Nothing Then oALLayers.Add(plLeft)
        If Not plLeftDO Is Nothing Then oALLayers.Add(plLeftDO)
        If Not plRight Is Nothing Then oALLayers.Add(plRight)
        If Not plRightDO Is Nothing Then oALLayers.Add(plRightDO)

        ' Patterns
        For iGlassR = 0 To 1
            ' When Pattern Image Name is set, each pane's glass rectangle gets its own region
            ' carrying the image, in a separate left or right layer. This happens for both panes,
            ' even one that was not drawn, using its computed rectangle.
            If Not IsNothing(Me.m_AL.Item("Pattern Image Name")) Then
                aRegion = New Primes.DrawRegion()
                aRegion.AddLine(aStartXR(iGlassR), aStartYR(iGlassR), aStartXR(iGlassR), aEndYR(iGlassR))
                aRegion.AddLine(aStartXR(iGlassR), aEndYR(iGlassR), aEndXR(iGlassR), aEndYR(iGlassR))
                aRegion.AddLine(aEndXR(iGlassR), aEndYR(iGlassR), aEndXR(iGlassR), aStartYR(iGlassR))
                aRegion.AddLine(aEndXR(iGlassR), aStartYR(iGlassR), aStartXR(iGlassR), aStartYR(iGlassR))
                aRegion.SetImage(Me.m_AL.Item("Pattern Image Name").sB)
                ' The pattern layer is created without a name and named by pane index.
                pl = New Primes.LayerContainer
                Select Case iGlassR
                    Case 0 : pl.sLayerName = "Left Pattern Images"
                    Case 1 : pl.sLayerName = "Right Pattern Images"
                End Select
                pl.AddPrime(aRegion)
                oALLayers.Add(pl)
            End If
        Next iGlassR

        ' Operation
        pl = New Primes.LayerContainer("Operation")
        'Left Operation
        If Not (Me.m_AL.Item("Left Operation") Is Nothing) Then
            ' A missing left pane has no daylight rectangle, so the symbol box falls back on
            ' values left by the detail loop. The box starts at the inner frame's left and bottom
            ' edges and reaches up to the last interlock line position, less half of aOffset, and
            ' up to the inner frame top. These values are 0 if the loop never set them.
            If Not bGlassR Then
                aDOStartXR(0) = aTemp
                aDOStartYR(0) = aTemp2
                aDOEndXR(0) = aDOTemp - aOffset / 2
                aDOEndYR(0) = aEndY
            End If
            ' "Arrow" draws a filled arrow pointing right. "Left" draws two white lines from the
            ' right corners meeting at the left mid-height, a chevron pointing left. Any other
            ' value mirrors that chevron to point right.
            If InStr(Me.m_AL.Item("Left Operation").sB, "Arrow", CompareMethod.Binary) > 0 Then
                pl.AddPrime(DrawArrow(Primes.PrimeFill.Region, aDOStartXR(0), aDOStartYR(0), _
                    aDOEndXR(0) - aDOStartXR(0), aDOEndYR(0) - aDOStartYR(0), "Right"))
            ElseIf InStr(Me.m_AL.Item("Left Operation").sB, "Left", CompareMethod.Binary) > 0 Then
                pl.AddPrime(New Primes.DrawLine(aDOEndXR(0), aDOStartYR(0), aDOStartXR(0), aDOStartYR(0) + (aDOEndYR(0) - aDOStartYR(0)) / 2, 0, Color.White, 0))
                pl.AddPrime(New Primes.DrawLine(aDOEndXR(0), aDOEndYR(0), aDOStartXR(0), aDOStartYR(0) + (aDOEndYR(0) - aDOStartYR(0)) / 2, 0, Color.White, 0))
            Else
                pl.AddPrime(New Primes.DrawLine(aDOStartXR(0), aDOStartYR(0), aDOEndXR(0), aDOStartYR(0) + (aDOEndYR(0) - aDOStartYR(0)) / 2, 0, Color.White, 0))
                pl.AddPrime(New Primes.DrawLine(aDOStartXR(0), aDOEndYR(0), aDOEndXR(0), aDOStartYR(0) + (aDOEndYR(0) - aDOStartYR(0)) / 2, 0, Color.White, 0))
            End If
        End If

        'Right Operation
        If Not (Me.m_AL.Item("Right Operation") Is Nothing) Then
            ' A missing right pane takes its left edge by mirroring the interlock position across
            ' the frame centre. For example, StartX 0, width 100, aDOTemp 48 and aOffset 4 give
            ' 100 - 48 + 2 = 54. Its right and top edges come from the inner frame values.
            If Not bOpGlassR Then
                aDOStartXR(1) = aStartX + aFrameWidth - (aDOTemp - aStartX) + aOffset / 2
                aDOStartYR(1) = aTemp2
                aDOEndXR(1) = aEndX
                aDOEndYR(1) = aEndY
            End If
            ' The right pane's arrow points left; otherwise its chevrons follow the same "Left"
            ' and default rule as the left pane.
            If InStr(Me.m_AL.Item("Right Operation").sB, "Arrow", CompareMethod.Binary) > 0 Then
                pl.AddPrime(DrawArrow(Primes.PrimeFill.Region, aDOStartXR(1), aDOStartYR(1), _
                    aDOEndXR(1) - aDOStartXR(1), aDOEndYR(1) - aDOStartYR(1), "Left"))
            ElseIf InStr(Me.m_AL.Item("Right Operation").sB, "Left", CompareMethod.Binary) > 0 Then
                pl.AddPrime(New Primes.DrawLine(aDOEndXR(1), aDOStartYR(1), aDOStartXR(1), aDOStartYR(1) + (aDOEndYR(1) - aDOStartYR(1)) / 2, 0, Color.White, 0))
                pl.AddPrime(New Primes.DrawLine(aDOStartXR(1), aDOStartYR(1) + (aDOEndYR(1) - aDOStartYR(1)) / 2, aDOEndXR(1), aDOEndYR(1), 0, Color.White, 0))
            Else
                pl.AddPrime(New Primes.DrawLine(aDOStartXR(1), aDOStartYR(1), aDOEndXR(1), aDOStartYR(1) + (aDOEndYR(1) - aDOStartYR(1)) / 2, 0, Color.White, 0))
                pl.AddPrime(New Primes.DrawLine(aDOStartXR(1), aDOEndYR(1), aDOEndXR(1), aDOStartYR(1) + (aDOEndYR(1) - aDOStartYR(1)) / 2, 0, Color.White, 0))
            End If
        End If
        ' pl always holds the Operation layer at this point, so it is appended even when no
        ' operation keys exist.
        If Not IsNothing(pl) Then oALLayers.Add(pl)


        Dim plText As Primes.LayerContainer

        plText = New Primes.LayerContainer("Text Overlay")
        ' The caption appears only when both frame dimensions are positive and text was given. It
        ' spans x 0 to Frame Width, measured from 0 rather than StartX, and y Frame Height + 5 to
        ' + 10, in bold at size 100.
        If (aFrameHeight > 0 And aFrameWidth > 0 AndAlso (aAddText <> "")) Then
            AddTextWithFontStyle(0, aFrameHeight + 5, aFrameWidth, aFrameHeight + 10, aAddText, aTextSize, FontStyle.Bold, plText)
            oALLayers.Add(plText)
        End If
        Return ReturnStatus
    End Function
    ''' <summary>
    ''' Wraps the text in a DrawDimensionLine between the two points, in white Arial at size 14 with
    ''' vertical orientation and font style 0.
    ''' </summary>
    Private Sub AddText(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, _
            ByVal PartCode As String, ByRef x As Primes.LayerContainer)
        x.AddPrime(New Primes.DrawDimensionLine( _
            StartX, StartY, _
            EndX, EndY, 0, _
            PartCode, 14, Color.White, "Arial", 0, Primes.DimensionOrientation.Vertical, False))
    End Sub
    ''' <summary>
    ''' Same as the other AddText, except the caller chooses the text size.
    ''' </summary>
    Private Sub AddText(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, _
            ByVal Text As String, ByVal TextSize As Integer, _
            ByRef x As Primes.LayerContainer)
        x.AddPrime(New Primes.DrawDimensionLine( _
            StartX, StartY, _
            EndX, EndY, 0, _
            Text, TextSize, Color.White, "Arial", 0, Primes.DimensionOrientation.Vertical, False))
    End Sub
    ''' <summary>
    ''' Like the sized AddText, but passes a caller-chosen FontStyle instead of 0; DrawMeLayers uses
    ''' it for the caption overlay.
    ''' </summary>
    Private Sub AddTextWithFontStyle(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, _
       ByVal Text As String, ByVal TextSize As Integer, ByVal aFontStyle As FontStyle, _
       ByRef x As Primes.LayerContainer)
        x.AddPrime(New Primes.DrawDimensionLine( _
            StartX, StartY, _
            EndX, EndY, 0, _
            Text, TextSize, Color.White, "Arial", aFontStyle, Primes.DimensionOrientation.Vertical, False))
    End Sub

    ''' <summary>
    ''' Builds a closed four-line region for the rectangle with corner (RStartX, RStartY) and the
    ''' given size. It walks up the left edge, along the far edge, down the right edge and back
    ''' along the starting edge. Fill is set to BaseColor whatever oFill is.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal oFill As Primes.PrimeFill, ByVal RStartX As Single, ByVal RStartY As Single, _
            ByVal RWidth As Single, ByVal RHeight As Single, ByVal BaseColor As Color) As Primes.DrawRegion
        Dim aRegion As New Primes.DrawRegion(oFill)
        aRegion.Fill = BaseColor
        aRegion.AddLine(RStartX, RStartY, RStartX, RStartY + RHeight)
        aRegion.AddLine(RStartX, RStartY + RHeight, RStartX + RWidth, RStartY + RHeight)
        aRegion.AddLine(RStartX + RWidth, RStartY + RHeight, RStartX + RWidth, RStartY)
        aRegion.AddLine(RStartX + RWidth, RStartY, RStartX, RStartY)

        Return aRegion
    End Function

    ''' <summary>
    ''' Builds a closed seven-segment arrow centred in the daylight box. It points left when
    ''' Direction contains a capital "L" (as in "Left") and right otherwise.
    ''' </summary>
    Private Function DrawArrow(ByVal oFill As Primes.PrimeFill, ByVal DOStartX As Single, ByVal DOStartY As Single, _
     ByVal DOWidth As Single, ByVal DOHeight As Single, ByVal Direction As String) As Primes.DrawRegion
        Dim aRegion As New Primes.DrawRegion(oFill)
        Dim aHalfWidth As Single
        Dim aDX As Single
        Dim aDY As Single
        Dim aHalfHeight As Single

        ' The arrow's length is a third of the box width and its height two thirds of that. If
        ' that height reaches a third of the box height, the height is clamped there and the
        ' length set to 1.5 times it. For example, a 90 by 30 box gives length 30 and height 20;
        ' since 20 is at least 10, height becomes 10 and length 15.
        aHalfWidth = DOWidth * (1.0F / 3.0F)
        aHalfHeight = aHalfWidth * 2 / 3
        If aHalfHeight >= DOHeight * (1.0F / 3.0F) Then
            aHalfHeight = DOHeight * (1.0F / 3.0F)
            aHalfWidth = aHalfHeight * 3 / 2
        End If
        ' aDX is the arrow's left end, which centres the length horizontally (37.5 in the example,
        ' for a box starting at 0); aDY is the box's mid-height. Only aHalfWidth shapes the
        ' outline: the head spans plus and minus a third of it vertically and the shaft a sixth.
        aDX = DOStartX + (DOWidth - aHalfWidth) / 2
        aDY = DOStartY + DOHeight / 2

        ' For the left arrow, the tip sits at aDX, the head takes one third of the length, and the
        ' shaft runs on to aDX plus the length.
        If InStr(Direction, "L") > 0 Then
            aRegion.AddLine(aDX, aDY, aDX + aHalfWidth / 3, aDY + aHalfWidth / 3)
            aRegion.AddLine(aDX + aHalfWidth / 3, aDY + aHalfWidth / 3, aDX + aHalfWidth / 3, aDY + aHalfWidth / 6)
            aRegion.AddLine(aDX + aHalfWidth / 3, aDY + aHalfWidth / 6, aDX + aHalfWidth, aDY + aHalfWidth / 6)
            aRegion.AddLine(aDX + aHalfWidth, aDY + aHalfWidth / 6, aDX + aHalfWidth, aDY - aHalfWidth / 6)
            aRegion.AddLine(aDX + aHalfWidth, aDY - aHalfWidth / 6, aDX + aHalfWidth / 3, aDY - aHalfWidth / 6)
            aRegion.AddLine(aDX + aHalfWidth / 3, aDY - aHalfWidth / 6, aDX + aHalfWidth / 3, aDY - aHalfWidth / 3)
            aRegion.AddLine(aDX + aHalfWidth / 3, aDY - aHalfWidth / 3, aDX, aDY)
        Else
            ' For the right arrow, the shaft runs from aDX for two thirds of the length, and the
            ' head ends at the tip at aDX plus the length.
            aRegion.AddLine(aDX, aDY - aHalfWidth / 6, aDX, aDY + aHalfWidth / 6)
            aRegion.AddLine(aDX, aDY + aHalfWidth / 6, aDX + aHalfWidth * 2 / 3, aDY + aHalfWidth / 6)
            aRegion.AddLine(aDX + aHalfWidth * 2 / 3, aDY + aHalfWidth / 6, aDX + aHalfWidth * 2 / 3, aDY + aHalfWidth / 3)
            aRegion.AddLine(aDX + aHalfWidth * 2 / 3, aDY + aHalfWidth / 3, aDX + aHalfWidth, aDY)
            aRegion.AddLine(aDX + aHalfWidth, aDY, aDX + aHalfWidth * 2 / 3, aDY - aHalfWidth / 3)
            aRegion.AddLine(aDX + aHalfWidth * 2 / 3, aDY - aHalfWidth / 3, aDX + aHalfWidth * 2 / 3, aDY - aHalfWidth / 6)
            aRegion.AddLine(aDX + aHalfWidth * 2 / 3, aDY - aHalfWidth / 6, aDX, aDY - aHalfWidth / 6)
        End If
        ' The region is returned unattached; the caller adds it to the Operation layer.
        Return aRegion
    End Function


End Class
