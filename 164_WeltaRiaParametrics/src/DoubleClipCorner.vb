' Draws a frame outline whose two upper corners are cut by straight clips, then nests inset copies
' of the same six-sided shape inside it: any numbered additional details, then the glass, then the
' daylight opening. Each shape goes on its own named layer, which is appended to the caller's
' layer list. All sizes and offsets come from the inherited m_AL parameter table. The glass and
' daylight-opening outlines are also stored as line segments on Glass objects in the inherited
' glass list, and later calls reuse those objects. For a double-hung operation a rectangular lower
' sash, sized by a proportion value, is drawn below the clipped upper glass; for other operation
' types an arrow-like marker may show the operating side.
Imports System.Math
Imports DorroTo
''' <summary>
''' A Parametric whose drawing logic is all in DrawMeLayers; it declares no fields of its own.
''' </summary>
Public Class DoubleClipCorner
    Inherits Parametric
#Region "Methods"
    ''' <summary>
    ''' Builds one outline per pass of the loop below and appends its layer to oALLayers, so the
    ''' caller receives the shapes through that list; the list returned is the one created at the
    ''' start of this method.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As Collections.ArrayList) As Collections.ArrayList
        'This method calculates the geometry for this Parametric that will be returned to the caller.

        'Initialize returns
        Dim oMainReturnAL As New Collections.ArrayList()

        ' These two flags drive the loop. Once the glass is done, the next pass without an
        ' additional detail draws the daylight opening, and finishing the daylight opening ends
        ' the loop.
        Dim bDaylightOpeningDone As Boolean
        Dim bGlassDone As Boolean
        Dim saAdditionalDetailOffsetSill() As Single
        Dim saAdditionalDetailOffsetTop() As Single
        Dim saAdditionalDetailOffsetSide() As Single
        Dim fFrameHeadLength As Single
        Dim fFrameWidth As Single
        Dim fFrameHeight As Single
        Dim fFrameShortSide As Single
        Dim saGlassOffsetSill() As Single
        Dim saGlassOffsetHead() As Single
        Dim saGlassOffsetSide() As Single
        Dim faDOOffsetSill() As Single
        Dim faDOOffsetHead() As Single
        Dim faDOOffsetSide() As Single
        Dim fWidth As Single
        Dim nAdditionalDetailIndex As Integer
        Dim sAngleType As String
        Dim bAddGlass As Boolean
        Dim oDrawRegion As DorroTo.RenderControl.Primes.DrawRegion
        Dim oPT As DorroTo.RenderControl.Primes.PrimeFill
        Dim myGlass As Glass
        Dim myGlass2 As Glass
        Dim nTotWindows As Integer
        Dim sOperationType As String

        ' New Glass objects are created and stored only when the list is missing or empty.
        ' Otherwise the existing ones are reused and cleared below, so repeated calls do not grow
        ' the list.
        If IsNothing(glass) Then
            glass = New GlassList
            bAddGlass = True
        Else
            If glass.Count > 0 Then
                bAddGlass = False
            Else
                bAddGlass = True
            End If
        End If

        ' If there is no "Operation" entry, sOperationType stays Nothing, which compares unequal
        ' to "DoubleHung", so the single-glass path is taken.
        If Not IsNothing(m_AL("Operation")) Then
            sOperationType = m_AL("Operation").sB
        End If

        If sOperationType = "DoubleHung" Then
            nTotWindows = 2
        Else
            nTotWindows = 1
        End If
        Dim fProportion As Single
        Dim sProportionType As String
        ' If there is no "Proportion" entry, sProportionType stays Nothing and InStr finds none of
        ' the keywords, so the last branch below turns fProportion from 0 into fFrameShortSide.
        If Not IsNothing(m_AL("Proportion")) Then
            fProportion = m_AL("Proportion").f
            sProportionType = m_AL("Proportion Type").sB
        End If

        fFrameWidth = m_AL("Frame Width").f
        fFrameHeight = m_AL("Frame Height").f
        fFrameShortSide = m_AL("Frame Short Side").f
        fFrameHeadLength = m_AL("Frame Head Length").f

        Dim fAngleClip As Single
        ' fXClip is the horizontal run of each corner clip and fAngleClip is its rise over run.
        ' Example: width 40, head length 20, height 30 and short side 20 give a run of 10, a slope
        ' of 1 and an angle of about 0.785 (45 degrees). If the head length equals the width, the
        ' run is 0 and the Single division gives an infinite or NaN slope.
        Dim fXClip As Single = (fFrameWidth - fFrameHeadLength) / 2
        fAngleClip = ((fFrameHeight - fFrameShortSide) / (fXClip))
        Dim fAngleDegree As Single
        ' Atan returns radians, which is what Tan and Cos expect below.
        fAngleDegree = Atan(fAngleClip)
        Dim fAngleTan As Single

        fAngleTan = (fFrameHeight - fFrameShortSide) / (fXClip)

        Dim fStartX As Single = m_AL("StartX").f
        Dim fStartY As Single = m_AL("StartY").f
        Dim golY As Single
        Dim golX As Single
        Dim gowY As Single
        Dim gowX As Single

        ' Index 0 holds the lower sash of a double-hung unit and index 1 the upper or only glass.
        ' With a single glass, index 0 stays zero from ReDim, so the shared formulas below work
        ' for both cases.
        ReDim saGlassOffsetSill(1)
        ReDim saGlassOffsetSide(1)
        ReDim saGlassOffsetHead(1)
        If sOperationType = "DoubleHung" Then
            saGlassOffsetSill(0) = m_AL("Lower Glass Sill Offset").f
            saGlassOffsetSide(0) = m_AL("Lower Glass Left Side Offset").f
            saGlassOffsetHead(0) = m_AL("Lower Glass Head Offset").f
            saGlassOffsetSill(1) = m_AL("Upper Glass Sill Offset").f
            saGlassOffsetSide(1) = m_AL("Upper Glass Left Side Offset").f
            saGlassOffsetHead(1) = m_AL("Upper Glass Head Offset").f
        Else
            ' Single-glass values go into slot 1 so the glass and daylight-opening code can read
            ' slot 1 for either operation.
            saGlassOffsetSill(1) = m_AL("Glass Sill Offset").f
            saGlassOffsetSide(1) = m_AL("Glass Side Offset").f
            saGlassOffsetHead(1) = m_AL("Glass Head Offset").f
        End If

        'Get daylight opening offsets
        ReDim faDOOffsetSill(1)
        ReDim faDOOffsetSide(1)
        ReDim faDOOffsetHead(1)
        If sOperationType = "DoubleHung" Then
            faDOOffsetSill(0) = m_AL("Daylight Opening Lower Sill Offset from Glass").f
            faDOOffsetSide(0) = m_AL("Daylight Opening Lower Right Side Offset from Glass").f
            faDOOffsetHead(0) = m_AL("Daylight Opening Lower Head Offset from Glass").f
            faDOOffsetSill(1) = m_AL("Daylight Opening Upper Sill Offset from Glass").f
            faDOOffsetSide(1) = m_AL("Daylight Opening Upper Left Side Offset from Glass").f
            faDOOffsetHead(1) = m_AL("Daylight Opening Upper Head Offset from Glass").f
        Else
            faDOOffsetSill(1) = m_AL("Daylight Opening Sill Offset from Glass").f
            faDOOffsetSide(1) = m_AL("Daylight Opening Side Offset from Glass").f
            faDOOffsetHead(1) = m_AL("Daylight Opening Head Offset from Glass").f
        End If

        'Need to convert Glass Height to Height between Glass Sill Offset and Glass Head Offset.
        'Need to convert Daylight Opening height to height between Daylight Opening sill and head offsets.
        If InStr(sProportionType, "Percent") > 0 Then
            If InStr(sProportionType, "Glass") > 0 Then
                ' Percent of glass: the usable height is the short side minus all four glass
                ' offsets. Example: short side 60, every offset 1 and a proportion of 0.5 give (60
                ' - 4) * 0.5 = 28; adding the lower sill and head offsets gives 30.
                fProportion = (fFrameShortSide - saGlassOffsetSill(0) - saGlassOffsetHead(0) - saGlassOffsetSill(1) - saGlassOffsetHead(1)) * fProportion
                fProportion = fProportion + saGlassOffsetSill(0) + saGlassOffsetHead(0)


            Else
                ' The same, but all four daylight-opening offsets are removed too. With the same
                ' numbers, (60 - 8) * 0.5 = 26, and adding the four lower offsets gives 30.
                fProportion = (fFrameShortSide - saGlassOffsetSill(0) - saGlassOffsetHead(0) - saGlassOffsetSill(1) - saGlassOffsetHead(1) - faDOOffsetSill(0) - faDOOffsetHead(0) - faDOOffsetSill(1) - faDOOffsetHead(1)) * fProportion
                fProportion = fProportion + saGlassOffsetSill(0) + faDOOffsetSill(0) + faDOOffsetHead(0) + saGlassOffsetHead(0)

            End If
        Else
            ' Absolute heights. A bottom measurement gets the lower offsets added. A top
            ' measurement becomes a bottom one by subtracting it, plus the upper offsets, from the
            ' short side, so fProportion always counts up from the bottom.
            If InStr(sProportionType, "Glass Height") > 0 Then
                If InStr(sProportionType, "Bottom") > 0 Then
                    fProportion = fProportion + saGlassOffsetSill(0) + faDOOffsetSill(0) + faDOOffsetHead(0) + saGlassOffsetHead(0)
                Else
                    fProportion = fFrameShortSide - (fProportion + saGlassOffsetSill(1) + faDOOffsetSill(1) + faDOOffsetHead(1) + saGlassOffsetHead(1))
                End If
            Else
                ' A plain bottom value is kept as it is; a plain top value is mirrored against the
                ' short side.
                If InStr(sProportionType, "Bottom") > 0 Then
                Else
                    fProportion = fFrameShortSide - fProportion
                End If
            End If
        End If

        ReDim saAdditionalDetailOffsetSill(1)
        ReDim saAdditionalDetailOffsetSide(1)
        ReDim saAdditionalDetailOffsetTop(1)

        ' The lower sash (myGlass2) is list index 0 and the upper glass is index 1, matching the
        ' order they are added when the loop ends.
        If bAddGlass Then
            myGlass = New Glass
            If sOperationType = "DoubleHung" Then
                myGlass2 = New Glass
            End If
        Else
            If sOperationType = "DoubleHung" Then
                myGlass = glass.Item(1)
                myGlass2 = glass.Item(0)
            Else
                myGlass = glass.Item(0)
            End If
        End If

        ' Clearing first makes the segments written below replace those from earlier calls instead
        ' of adding to them.
        myGlass.oPC.ClearPrimes()
        myGlass.GlassSegments.Clear()
        myGlass.DOSegments.Clear()

        If sOperationType = "DoubleHung" Then
            myGlass2.oPC.ClearPrimes()
            myGlass2.GlassSegments.Clear()
            myGlass2.DOSegments.Clear()
        End If
        'glass variables
        Dim nMax As Integer = 0
        Dim bKeepGoing As Boolean = True
        Dim fX As Single
        Dim fY As Single
        Dim fSideSegment As Single

        ' nMax 0 draws the outer frame with no offsets. Passes 1, 2 and so on read "Additional
        ' Detail n" entries until one is missing. The next pass draws the glass and the one after
        ' it the daylight opening.
        While bKeepGoing

            'Common glass variables
            If nMax = 0 Then
                golY = 0
                golX = 0
                gowY = 0
                sAngleType = "Outside Frame"
            Else
                If Not IsNothing(m_AL("Additional Detail " & nMax & " Sill Offset")) Then
                    golY = m_AL("Additional Detail " & nMax & " Sill Offset").f
                    golX = m_AL("Additional Detail " & nMax & " Side Offset").f
                    gowY = m_AL("Additional Detail " & nMax & " Head Offset").f
                    sAngleType = "Inside Frame"
                Else
                    If Not bGlassDone Then
                        If sOperationType = "DoubleHung" Then
                            ' For double-hung, the upper glass starts above the lower sash stack:
                            ' the lower sill offset, fProportion, the lower head offset, then the
                            ' upper sill offset.
                            golY = saGlassOffsetSill(0) + fProportion + saGlassOffsetHead(0) + saGlassOffsetSill(1)
                        Else
                            golY = saGlassOffsetSill(1)
                        End If
                        golX = saGlassOffsetSide(1)
                        gowY = saGlassOffsetHead(1)
                        bGlassDone = True
                        sAngleType = "Glass"
                    Else
                        If Not bDaylightOpeningDone Then
                            If sOperationType = "DoubleHung" Then
                                golY = saGlassOffsetSill(0) + fProportion + saGlassOffsetHead(0) + saGlassOffsetSill(1) + faDOOffsetSill(1)
                            Else
                                golY = saGlassOffsetSill(1) + faDOOffsetSill(1)
                            End If

                            golX = saGlassOffsetSide(1) + faDOOffsetSide(1)
                            gowY = saGlassOffsetHead(1) + faDOOffsetHead(1)
                            bDaylightOpeningDone = True
                            sAngleType = "Daylight Opening"
                        End If
                    End If

                End If
            End If
            ' golX insets both sides, golY raises the sill, and gowY moves the head and both clip
            ' lines inward.
            fX = fStartX + golX
            fY = fStartY + golY
            'For all 4 Angle Types, the first segment is the inside frame width minus 2 X (glass/DO side offset).
            fWidth = fFrameWidth - (2 * golX)

            'For all 4 Angle Types, the second segment is the frame Depth minus the sill/butt offset minus the head/step offset.
            Dim fHeight As Single = fFrameHeight - golY - gowY

            ' This is the height of the vertical sides. Shifting a clip line inward by gowY,
            ' perpendicular to itself, lowers it by gowY / Cos. Moving in by golX raises the point
            ' where it meets the side by golX * Tan. Example at 45 degrees with short side 20 and
            ' all offsets 1: 20 - 1 + 1 - 1.414 = 18.586.
            fSideSegment = fFrameShortSide - golY + (golX * Tan(fAngleDegree)) - (gowY / Cos(fAngleDegree))

            Dim fJointLength As Single
            ' The head segment is shortened at each end where the head offset and the clip offset
            ' meet, at half the clip angle. Example: head 20, gowY 1 and 45 degrees give 20 - 2 *
            ' 0.414 = 19.17.
            fJointLength = fFrameHeadLength - (2 * gowY * Tan(fAngleDegree / 2))


            Dim oLS As LineSegment

            Dim oActiveLayer As Controls.RenderControl.Primes.LayerContainer

            'Initialize the 5 segments
            If bDaylightOpeningDone Then 'This is a Daylight Opening
                oPT = DorroTo.RenderControl.Primes.PrimeFill.Hatch1 'Always hatch the DO's
            Else 'This is an Additional Detail or the Glass.
                oPT = DorroTo.RenderControl.Primes.PrimeFill.Solid
            End If
            oDrawRegion = New DorroTo.RenderControl.Primes.DrawRegion(oPT)

            'Set the shape based on Start and End X and Y
            If bDaylightOpeningDone Then
                If sOperationType = "DoubleHung" Then
                    myGlass2.DOStartX = fStartX + saGlassOffsetSide(0) + faDOOffsetSide(0)
                    myGlass2.DOStartY = fStartY + saGlassOffsetSill(0) + faDOOffsetSill(0)
                    myGlass2.DOWidth = fFrameWidth - (2 * saGlassOffsetSide(0)) - (2 * faDOOffsetSide(0))
                    myGlass2.DOHeight = fProportion - faDOOffsetSill(0) - faDOOffsetHead(0)
                    myGlass2.DOSegments.AddLineSegment(myGlass2.DOStartX, myGlass2.DOStartY, myGlass2.DOStartX, myGlass2.DOStartY + myGlass2.DOHeight)
                    myGlass2.DOSegments.AddLineSegment(myGlass2.DOStartX, myGlass2.DOStartY + myGlass2.DOHeight, myGlass2.DOStartX + myGlass2.DOWidth, myGlass2.DOStartY + myGlass2.DOHeight)
                    myGlass2.DOSegments.AddLineSegment(myGlass2.DOStartX + myGlass2.DOWidth, myGlass2.DOStartY + myGlass2.DOHeight, myGlass2.DOStartX + myGlass2.DOWidth, myGlass2.DOStartY)
                    myGlass2.DOSegments.AddLineSegment(myGlass2.DOStartX + myGlass2.DOWidth, myGlass2.DOStartY, myGlass2.DOStartX, myGlass2.DOStartY)
                End If
                myGlass.DOStartX = fStartX + golX
                myGlass.DOStartY = fStartY + golY
                myGlass.DOWidth = fWidth
                If sOperationType = "DoubleHung" Then
                    ' For double-hung, the upper daylight opening's height is measured against the
                    ' short side, not the full frame height.
                    myGlass.DOHeight = fFrameShortSide - golY - gowY

                Else
                    myGlass.DOHeight = fHeight

                End If
            ElseIf bGlassDone Then
                If sOperationType = "DoubleHung" Then
                    myGlass2.StartX = fStartX + saGlassOffsetSide(0)
                    myGlass2.StartY = fStartY + saGlassOffsetSill(0)
                    myGlass2.Width = fFrameWidth - (2 * saGlassOffsetSide(0))
                    myGlass2.Height = fProportion
                    myGlass2.GlassSegments.AddLineSegment(myGlass2.StartX, myGlass2.StartY, myGlass2.StartX, myGlass2.StartY + myGlass2.Height)
                    myGlass2.GlassSegments.AddLineSegment(myGlass2.StartX, myGlass2.StartY + myGlass2.Height, myGlass2.StartX + myGlass2.Width, myGlass2.StartY + myGlass2.Height)
                    myGlass2.GlassSegments.AddLineSegment(myGlass2.StartX + myGlass2.Width, myGlass2.StartY + myGlass2.Height, myGlass2.StartX + myGlass2.Width, myGlass2.StartY)
                    myGlass2.GlassSegments.AddLineSegment(myGlass2.StartX + myGlass2.Width, myGlass2.StartY, myGlass2.StartX, myGlass2.StartY)
                End If

                myGlass.StartX = fStartX + golX
                myGlass.StartY = fStartY + golY
                myGlass.Width = fWidth
                If sOperationType = "DoubleHung" Then
                    ' The upper glass height is the short side minus the lower sash stack (sill
                    ' offset, fProportion, head offset) and its own two offsets.
                    myGlass.Height = fFrameShortSide - saGlassOffsetSill(0) - fProportion - saGlassOffsetHead(0) - saGlassOffsetSill(1) - saGlassOffsetHead(1)
                Else
                    myGlass.Height = fHeight
                End If
            End If

            ' Six lines trace the closed outline: up the left side, along the left clip, across
            ' the head, down the right clip, down the right side and back along the sill. The
            ' glass and daylight-opening passes copy each line to their Glass object. The
            ' daylight-opening test comes first because bGlassDone is still true during that pass.
            oDrawRegion.AddLine(fX, fY, fX, fY + fSideSegment)
            If bDaylightOpeningDone Then
                myGlass.DOSegments.AddLineSegment(fX, fY, fX, fY + fSideSegment)
            ElseIf bGlassDone Then
                myGlass.GlassSegments.AddLineSegment(fX, fY, fX, fY + fSideSegment)
            End If
            oDrawRegion.AddLine(fX, fY + fSideSegment, fX + ((fWidth - fJointLength) / 2), fY + fHeight)
            If bDaylightOpeningDone Then
                myGlass.DOSegments.AddLineSegment(fX, fY + fSideSegment, fX + ((fWidth - fJointLength) / 2), fY + fHeight)
            ElseIf bGlassDone Then
                myGlass.GlassSegments.AddLineSegment(fX, fY + fSideSegment, fX + ((fWidth - fJointLength) / 2), fY + fHeight)

            End If
            oDrawRegion.AddLine(fX + ((fWidth - fJointLength) / 2), fY + fHeight, fX + fWidth - ((fWidth - fJointLength) / 2), fY + fHeight)
            If bDaylightOpeningDone Then
                myGlass.DOSegments.AddLineSegment(fX + ((fWidth - fJointLength) / 2), fY + fHeight, fX + fWidth - ((fWidth - fJointLength) / 2), fY + fHeight)
            ElseIf bGlassDone Then
                myGlass.GlassSegments.AddLineSegment(fX + ((fWidth - fJointLength) / 2), fY + fHeight, fX + fWidth - ((fWidth - fJointLength) / 2), fY + fHeight)
            End If

            oDrawRegion.AddLine(fX + fWidth - ((fWidth - fJointLength) / 2), fY + fHeight, fX + fWidth, fY + fSideSegment)
            If bDaylightOpeningDone Then
                myGlass.DOSegments.AddLineSegment(fX + fWidth - ((fWidth - fJointLength) / 2), fY + fHeight, fX + fWidth, fY + fSideSegment)
            ElseIf bGlassDone Then
                myGlass.GlassSegments.AddLineSegment(fX + fWidth - ((fWidth - fJointLength) / 2), fY + fHeight, fX + fWidth, fY + fSideSegment)
            End If

            oDrawRegion.AddLine(fX + fWidth, fY + fSideSegment, fX + fWidth, fY)
            If bDaylightOpeningDone Then
                myGlass.DOSegments.AddLineSegment(fX + fWidth, fY + fSideSegment, fX + fWidth, fY)
            ElseIf bGlassDone Then
                myGlass.GlassSegments.AddLineSegment(fX + fWidth, fY + fSideSegment, fX + fWidth, fY)
            End If

            oDrawRegion.AddLine(fX + fWidth, fY, fX, fY)
            If bDaylightOpeningDone Then
                myGlass.DOSegments.AddLineSegment(fX + fWidth, fY, fX, fY)
            ElseIf bGlassDone Then
                myGlass.GlassSegments.AddLineSegment(fX + fWidth, fY, fX, fY)
            End If

            ' The layer is named after the pass: Outside Frame, Inside Frame, Glass or Daylight
            ' Opening.
            oActiveLayer = New DorroTo.RenderControl.Primes.LayerContainer(sAngleType)

            oActiveLayer.AddPrime(oDrawRegion)

            oALLayers.Add(oActiveLayer)

            If sOperationType = "DoubleHung" Then
                If bDaylightOpeningDone Then
                    ' The lower sash outline comes from segments built earlier in this same pass.
                    ' It is drawn hatched or solid to match the upper shape and goes on the same
                    ' layer.
                    oDrawRegion = New DorroTo.RenderControl.Primes.DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.Hatch1)
                    'Bottom Glass
                    For Each oLS In myGlass2.DOSegments
                        oDrawRegion.AddLine(oLS.StartX, oLS.StartY, oLS.EndX, oLS.EndY)
                    Next
                    oActiveLayer.AddPrime(oDrawRegion)
                ElseIf bGlassDone Then
                    oDrawRegion = New DorroTo.RenderControl.Primes.DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.Solid)
                    For Each oLS In myGlass2.GlassSegments
                        oDrawRegion.AddLine(oLS.StartX, oLS.StartY, oLS.EndX, oLS.EndY)
                    Next
                    oActiveLayer.AddPrime(oDrawRegion)
                End If
                ' With nAdditionalDetailIndex at its default 0, this tests for an "Additional
                ' Detail 1 Type" entry. When that entry exists, a white line is drawn across this
                ' pass's width at the top of the lower daylight opening: the lower sill offset
                ' plus fProportion minus the lower head offset.
                If Not IsNothing(m_AL("Additional Detail " & nAdditionalDetailIndex + 1 & " Type")) Then
                    Dim fClipLine As Single
                    fClipLine = fStartY + saGlassOffsetSill(0) + fProportion - faDOOffsetHead(0)
                    oActiveLayer.AddPrime(New Controls.RenderControl.Primes.DrawLine(fX, fClipLine, fX + fWidth, fClipLine, 0, System.Drawing.Color.White, 0))

                End If
            End If

            'Increment loop
            If bDaylightOpeningDone Then
                bKeepGoing = False

                If bAddGlass Then
                    If sOperationType = "DoubleHung" Then
                        glass.Add(myGlass2)
                    End If
                    glass.Add(myGlass)
                End If
            End If
            nMax += 1
        End While

        Dim myXL() As Single
        Dim myYL() As Single

        ReDim myXL(2)
        ReDim myYL(2)

        ' After the loop, fX, fY, fWidth and fSideSegment still hold the daylight opening's
        ' values, so the marker is sized to it.
        If Not sOperationType = "Double Hung" Then
            ' An "L" type puts the marker's point at the left side's mid-height, with both ends on
            ' the right side; an "R" type mirrors it.
            If InStr(sOperationType, "L") > 0 Then
                myXL(0) = fX + fWidth
                myYL(0) = fY
                myXL(1) = fX
                myYL(1) = fY + (fSideSegment / 2)
                myXL(2) = fX + fWidth
                myYL(2) = fY + fSideSegment
            ElseIf InStr(sOperationType, "R") > 0 Then
                myXL(0) = fX
                myYL(0) = fY
                myXL(1) = fX + fWidth
                myYL(1) = fY + (fSideSegment / 2)
                myXL(2) = fX
                myYL(2) = fY + fSideSegment
            ElseIf InStr(sOperationType, "H") > 0 Then

            End If
        End If

        Dim oLayer As DorroTo.RenderControl.Primes.LayerContainer
        ' myXL(0) stays 0 when no branch above sets it, so no Operation layer is added. A marker
        ' whose first x is not above 0 is skipped the same way.
        If myXL(0) > 0 Then
            oLayer = New DorroTo.RenderControl.Primes.LayerContainer("Operation")
            oLayer.AddPrime(New Controls.RenderControl.Primes.DrawLine(myXL(0), myYL(0), myXL(1), myYL(1), 0, System.Drawing.Color.White, 1))
            oLayer.AddPrime(New Controls.RenderControl.Primes.DrawLine(myXL(1), myYL(1), myXL(2), myYL(2), 0, System.Drawing.Color.White, 1))
            oALLayers.Add(oLayer)
        End If


        Return oMainReturnAL

    End Function
#End Region 'Methods
#Region "Constructors"
    Public Sub New()

    End Sub
#End Region 'Constructors
End Class
