' Builds the drawing layers for an eyebrow-shaped frame whose head is one large arc joined by two
' small reverse arcs to vertical sides, reading every size from the inherited m_AL property
' lookup. DrawMeLayers repeats one outline construction at growing insets: an optional OS-offset
' outline, the outside frame, each numbered additional detail, then the glass and the daylight
' opening, appending one LayerContainer per pass to the caller's oALLayers. The glass and daylight
' passes also copy their segments and sizes into Glass entries of the class's glass list, which
' persists across calls and is extended when short. French units add interlock lines and a
' separate left and right leaf, and operation arrows and an optional image pattern come last,
' built from the Glass sizes already set.
Imports WeltaRia.FrameLibrary
Imports ZALDETIA.Constants
Imports ZALDETIA.ExtensionMethods
Imports System.Drawing.Drawing2D
Imports System.Math
Imports DorroTo.RenderControl.Primes
Imports WeltaRia
Imports [Interface]
Public Class OgeeEyebrow
    Inherits Parametric

    ''' <summary>
    ''' Results reach the caller only through oALLayers, which is extended in place; the returned
    ''' ArrayList is created empty and nothing here adds to it. Calling it again on the same object
    ''' clears and refills the same Glass entries instead of making new ones.
    ''' </summary>
    Public Overloads Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
        Dim bDrawLayer As Boolean
        Dim GlassIndex As Integer
        Dim bDrawFrame As Boolean
        Dim bDrawGlass As Boolean
        Dim bDrawSecondGlass As Boolean
        Dim fRadius As Single
        Dim fFrameWidth, fFrameHeight, fArcHeight As Single
        Dim fFrameRadius, OffsetY As Single
        Dim fSillOffset As Single
        Dim fSideOffset As Single
        Dim FrameLinearOffset As Single
        Dim sSection As String
        Dim sDiv As String
        Dim sProportionType As String
        Dim fMullion As Single
        Dim OSStartX As Single
        Dim OSStartY As Single
        Dim OSAddDtlLength As Double
        Dim OSWidth As Double
        Dim ToSideOffset As Double
        Dim OSStartAngle As Double
        Dim oPTempArray As New ArrayList
        Dim iFLoop As Integer
        Dim FSO As Single
        Dim fSashCloseOffset As Single
        Dim fSideHeight As Single
        Dim GlassType As String
        Dim frmswp As PrimeFill
        Dim oGlass() As Glass
        Dim oPLN As DrawRegion
        Dim oPDO As LayerContainer
        Dim OffsetOuterPoints As Boolean
        Dim TotalRadius As Double
        Dim AngleDiff As Double
        Dim SlopeAngleBigRadius As Double
        Dim TopCurveCenterX As Double
        Dim TopCurveCenterY As Double
        Dim dTLength As Double
        Dim OSCenterTOSGX As Double
        Dim AngleBR As Double
        Dim OSAngleSR As Double 'angle on small radius
        Dim dOAngle As Double
        Dim mTLength As Double 'length of line along big radius angle
        ' True when the glass list had no entries on arrival; it decides whether Glass objects
        ' stay local until their daylight pass and are then appended, or are taken from the
        ' existing list by index.
        Dim GlassListEmpty As Boolean
        '***make a component if you dont already have one.
        If glass Is Nothing Then
            glass = New GlassList
            GlassListEmpty = True
        ElseIf glass.Count > 0 Then
            GlassListEmpty = False
        Else
            GlassListEmpty = True
        End If
        '------------------------------------------------------
        '-------GET PROPERTY VALUES------------------------------
        fFrameWidth = MyBase.m_AL("Frame Width").f
        If MyBase.m_AL("Frame Radius") Is Nothing Then
            fFrameRadius = fFrameWidth / 2
        Else
            fFrameRadius = MyBase.m_AL("Frame Radius").f
        End If
        fFrameHeight = MyBase.m_AL("Frame Height").f
        ' Frame Major Radius is the big head arc, centred that distance below the frame top, and
        ' Frame Minor Radius is the radius of the two reverse arcs at its ends.
        fArcHeight = MyBase.m_AL("Frame Major Radius").f
        fRadius = MyBase.m_AL("Frame Minor Radius").f
        Dim iLineStyle As Short
        iLineStyle = 0
        ' Any Line Type other than Dashed, or none, leaves style 0; the value is applied to every
        ' DrawRegion built below.
        If Not (MyBase.m_AL("Line Type") Is Nothing) Then
            If MyBase.m_AL("Line Type").sB = "Dashed" Then
                iLineStyle = 1
            End If
        End If

        ' OffsetY is the height above StartY where the small arcs meet the frame sides; Radius
        ' Point Offset wins over Frame Short Side, and with neither key it stays 0.
        If IsNothing(m_AL("Radius Point Offset")) Then
            If Not IsNothing(m_AL("Frame Short Side")) Then
                OffsetY = m_AL("Frame Short Side").f
            End If
        Else
            OffsetY = m_AL("Radius Point Offset").f
        End If
        OSStartX = MyBase.m_AL("StartX").f
        OSStartY = MyBase.m_AL("StartY").f

        ' With no Operation key sDiv stays Nothing, which InStr and the string comparisons treat
        ' as empty, so the single-glass branches below apply.
        If (Not MyBase.m_AL("Operation") Is Nothing) Then
            sDiv = MyBase.m_AL("Operation").sB
        End If

        If (Not MyBase.m_AL("Product Type") Is Nothing) Then
            ' A Product Type containing French overrides the Operation text entirely, leaving sDiv
            ' exactly "French".
            If InStr(MyBase.m_AL("Product Type").sB, "French") > 0 Then
                sDiv = "French"
            End If
        End If

        ' Any text containing Hung is normalised to "Double Hung", which later branches test by
        ' equality; Proportion is read as fMullion and is added below as a vertical span between
        ' the lower and upper sash offsets.
        If Not (InStr(sDiv, "Hung") <= 0) Then
            sDiv = "Double Hung"
            fMullion = MyBase.m_AL("Proportion").f
            sProportionType = MyBase.m_AL("Proportion Type").sB
        End If

        '***GLASS
        Dim GlassSillOffset(1) As Single
        ' Index 0 holds the lower sash or left leaf, index 1 the upper sash, right leaf or only
        ' glass; the main loop takes its side and head offsets from index 1 only.
        Dim GlassSideOffset(1) As Single
        Dim GlassHeadOffset(1) As Single
        '***DAYLIGHT OPENING OFFSET
        Dim DOSillOffset(1) As Single
        Dim DOSideOffset(1) As Single
        Dim DOHeadOffset(1) As Single
        '***FRENCH GLASS AND DAYLIGHT OPENING OFFSETS
        Dim GlassFrenchSideOffset(1) As Single
        Dim GlassInterlockOffset(1) As Single
        Dim DOFrenchSideOffset(1) As Single
        Dim DOInterlockOffset(1) As Single

        ' Double Hung reads Lower keys into index 0 and Upper keys into index 1, falling back to
        ' the unprefixed keys for the upper sash; the side offsets under those fallback keys are
        ' optional and stay 0 when absent.
        If sDiv = "Double Hung" Then
            GlassSillOffset(0) = m_AL("Glass Lower Sill Offset").f
            GlassSideOffset(0) = m_AL("Glass Lower Side Offset").f
            GlassHeadOffset(0) = m_AL("Glass Lower Head Offset").f
            If Not (m_AL("Glass Upper Sill Offset") Is Nothing) Then
                GlassSillOffset(1) = m_AL("Glass Upper Sill Offset").f
                GlassSideOffset(1) = m_AL("Glass Upper Side Offset").f
                GlassHeadOffset(1) = m_AL("Glass Upper Head Offset").f
            Else
                GlassSillOffset(1) = m_AL("Glass Sill Offset").f
                If Not (m_AL("Glass Side Offset") Is Nothing) Then
                    GlassSideOffset(1) = m_AL("Glass Side Offset").f
                End If
                GlassHeadOffset(1) = m_AL("Glass Head Offset").f
            End If
            DOSillOffset(0) = m_AL("Daylight Opening Lower Sill Offset from Glass").f
            DOSideOffset(0) = m_AL("Daylight Opening Lower Side Offset from Glass").f
            DOHeadOffset(0) = m_AL("Daylight Opening Lower Head Offset from Glass").f
            If Not (m_AL("Daylight Opening Upper Sill Offset from Glass") Is Nothing) Then
                DOSillOffset(1) = m_AL("Daylight Opening Upper Sill Offset from Glass").f
                DOSideOffset(1) = m_AL("Daylight Opening Upper Side Offset from Glass").f
                DOHeadOffset(1) = m_AL("Daylight Opening Upper Head Offset from Glass").f
            Else
                DOSillOffset(1) = m_AL("Daylight Opening Sill Offset from Glass").f
                If Not (m_AL("Daylight Opening Side Offset from Glass") Is Nothing) Then
                    DOSideOffset(1) = m_AL("Daylight Opening Side Offset from Glass").f
                End If
                DOHeadOffset(1) = m_AL("Daylight Opening Head Offset from Glass").f
            End If
        ElseIf Not (InStr(sDiv, "French") <= 0) Then 'v8.0
            ' When Product Type forced sDiv to "French", its first two characters are F and r, so
            ' both leaves read the Fixed keys.
            Dim sType As String
            ' Only a first character of "O" selects the Operating keys for the left leaf, and a
            ' second character of "O" for the right leaf. Anything else reads the Fixed keys.
            If Not InStr(1, Mid(sDiv, 1, 1), "O") <= 0 Then
                sType = "Operating"
            Else
                sType = "Fixed"
            End If
            Dim bGlassDefined As Boolean = True
            Dim bDODefined As Boolean = True
            ' If the Sill Offset key for this leaf type is missing, none of the left leaf's keys
            ' are read and its index 0 offsets stay 0.
            If Not (m_AL("Glass " & sType & " Sill Offset") Is Nothing) Then ' v9.0.1.13
                GlassSillOffset(0) = m_AL("Glass " & sType & " Sill Offset").f
                GlassFrenchSideOffset(0) = m_AL("Glass " & sType & " Side Offset").f
                GlassInterlockOffset(0) = m_AL("Glass " & sType & " Interlock Offset").f 'v8.0
                GlassHeadOffset(0) = m_AL("Glass " & sType & " Head Offset").f
                DOSillOffset(0) = m_AL("Daylight Opening " & sType & " Sill Offset from Glass").f
                DOFrenchSideOffset(0) = m_AL("Daylight Opening " & sType & " Side Offset from Glass").f
                DOInterlockOffset(0) = m_AL("Daylight Opening " & sType & " Interlock Offset from Glass").f
                DOHeadOffset(0) = m_AL("Daylight Opening " & sType & " Head Offset from Glass").f
            Else
                bGlassDefined = False
            End If
            If Not InStr(1, Mid(sDiv, 2, 1), "O") <= 0 Then
                sType = "Operating"
            Else
                sType = "Fixed"
            End If
            If Not (m_AL("Glass " & sType & " Sill Offset") Is Nothing) Then ' v9.0.1.13
                GlassSillOffset(1) = m_AL("Glass " & sType & " Sill Offset").f
                ' The right leaf stores the Interlock keys in the FrenchSide arrays and the Side
                ' keys in the Interlock arrays, because the per-leaf drawing below measures FSO
                ' from a leaf's left edge, which for the right leaf is the interlock at the
                ' centre, and fSashCloseOffset from its right edge, which for the right leaf is
                ' the outer jamb.
                GlassFrenchSideOffset(1) = m_AL("Glass " & sType & " Interlock Offset").f 'v8.0
                GlassInterlockOffset(1) = m_AL("Glass " & sType & " Side Offset").f
                GlassHeadOffset(1) = m_AL("Glass " & sType & " Head Offset").f
                DOSillOffset(1) = m_AL("Daylight Opening " & sType & " Sill Offset from Glass").f
                DOFrenchSideOffset(1) = m_AL("Daylight Opening " & sType & " Interlock Offset from Glass").f
                DOInterlockOffset(1) = m_AL("Daylight Opening " & sType & " Side Offset from Glass").f
                DOHeadOffset(1) = m_AL("Daylight Opening " & sType & " Head Offset from Glass").f
            Else
                bDODefined = False
            End If
        Else
            ' Single-glass units fill only index 1, the slot the main loop reads; index 0 stays 0.
            GlassSillOffset(1) = m_AL("Glass Sill Offset").f
            GlassSideOffset(1) = m_AL("Glass Side Offset").f
            GlassHeadOffset(1) = m_AL("Glass Head Offset").f
            DOSillOffset(1) = m_AL("Daylight Opening Sill Offset from Glass").f
            DOSideOffset(1) = m_AL("Daylight Opening Side Offset from Glass").f
            DOHeadOffset(1) = m_AL("Daylight Opening Head Offset from Glass").f
        End If

        ' OffsetOuterPoints lets the optional OS Frame offsets be used for exactly one pass;
        ' bDrawGlass and bDrawSecondGlass move the loop from details to glass to daylight opening.
        OffsetOuterPoints = True
        bDrawFrame = True
        bDrawGlass = False
        bDrawSecondGlass = False

        ' Two Glass entries for Double Hung and French, one otherwise, so UBound(oGlass) is the
        ' entry the main loop writes to.
        If sDiv = "Double Hung" Then
            ReDim oGlass(1)
        ElseIf Not (InStr(sDiv, "French") <= 0) Then
            ReDim oGlass(1)
        Else
            ReDim oGlass(0)
        End If
        ' An empty list gets fresh Glass objects that are appended only after the daylight pass;
        ' an existing list lends its entries by index, and any missing index is created and
        ' appended at once.
        If GlassListEmpty Then
            For iFLoop = 0 To UBound(oGlass)
                oGlass(iFLoop) = New Glass()
            Next
        Else
            For iFLoop = 0 To UBound(oGlass)
                If glass.Count > iFLoop Then
                    oGlass(iFLoop) = glass.Item(iFLoop)
                Else
                    oGlass(iFLoop) = New Glass()
                    glass.Add(oGlass(iFLoop))
                End If
            Next
        End If

        ' Reused entries still carry the previous drawing's primes and segments, so they are
        ' cleared before any Add call; otherwise each redraw would append a second outline to
        ' them.
        For iFLoop = 0 To UBound(oGlass)
            oGlass(iFLoop).oPC.ClearPrimes()
            oGlass(iFLoop).GlassSegments.Clear()
            oGlass(iFLoop).DOSegments.Clear()
        Next
        '----------------
        Dim oPL As New LayerContainer("")
        ' j numbers the passes: 0 is the outside frame, 1 onward the Additional Detail keys, and
        ' it keeps counting through the glass, daylight and French leaf passes, so only the
        ' outside frame is named Outside Frame.
        Dim j As Integer = 0
        ' Each iteration picks one set of sill, side and head offsets and, unless bDrawLayer is
        ' cleared, draws the same outline inset by them; the loop ends after the daylight opening
        ' pass, or for French at the first number that is neither a defined detail nor an
        ' interlock.
        While bDrawFrame
            bDrawLayer = True
            If j = 0 Then
                ' When OS Frame offsets exist, the first pass uses them and sets j to -1, so after
                ' the j + 1 at the end of that pass j is 0 again and the next pass draws the
                ' zero-offset outside frame; since j is -1 while the first outline is named, it is
                ' labelled Additional Detail.
                If Not IsNothing(m_AL("OS Frame Sill Offset")) And OffsetOuterPoints Then
                    fSillOffset = m_AL("OS Frame Sill Offset").f
                    fSideOffset = m_AL("OS Frame Side Offset").f
                    FrameLinearOffset = m_AL("OS Frame Head Offset").f
                    OffsetOuterPoints = False
                    j = j - 1
                Else
                    fSillOffset = 0
                    fSideOffset = 0
                    FrameLinearOffset = 0
                End If
            ElseIf Not IsNothing(m_AL("Additional Detail " & j & " Sill Offset")) Then
                fSillOffset = m_AL("Additional Detail " & j & " Sill Offset").f
                ' A missing side offset leaves fSideOffset at the previous pass's value rather
                ' than 0.
                If Not IsNothing(m_AL("Additional Detail " & j & " Side Offset")) Then
                    fSideOffset = m_AL("Additional Detail " & j & " Side Offset").f
                End If
                FrameLinearOffset = m_AL("Additional Detail " & j & " Head Offset").f
                sSection = "Inside Frame"
            ElseIf InStr(sDiv, "French") > 0 Then
                If Not IsNothing(m_AL("Additional Detail " & j & " Type")) AndAlso m_AL("Additional Detail " & j & " Type").sB = "Interlock" AndAlso Not (m_AL("Additional Detail " & j & " Interlock Offset from Center of Interlock") Is Nothing) Then 'v8.0.1
                    Dim fInterlockX As Single
                    Dim fInterlockWidth As Single
                    Dim fInterlockY As Single

                    ' The two interlock lines sit half the detail's width either side of the frame
                    ' centre and start at StartY plus the sill offset left by the previous pass.
                    fInterlockX = OSStartX + fFrameWidth / 2
                    fInterlockWidth = m_AL("Additional Detail " & j & " Interlock Offset from Center of Interlock").f 'v8.0
                    oPDO = New LayerContainer("Additional Detail")
                    OSStartAngle = OSStartY + fSillOffset
                    ' The tops of the interlock lines lie on a circle of radius Frame Major Radius
                    ' minus the current head offset, centred Frame Major Radius below the frame top.
                    ' Half the interlock width must not exceed that radius, or Sqrt yields NaN.
                    fInterlockY = OSStartY + fFrameHeight - fArcHeight + Sqrt((fArcHeight - FrameLinearOffset) ^ 2 - (fInterlockWidth / 2) ^ 2)
                    oPDO.AddPrime(New DrawLine(fInterlockX - fInterlockWidth / 2, OSStartAngle, fInterlockX - fInterlockWidth / 2, fInterlockY, 0, Color.White, 0))
                    oPDO.AddPrime(New DrawLine(fInterlockX + fInterlockWidth / 2, OSStartAngle, fInterlockX + fInterlockWidth / 2, fInterlockY, 0, Color.White, 0))
                    oALLayers.Add(oPDO)
                    ' The interlock adds its own layer, so bDrawLayer is cleared to skip the
                    ' outline code and the loop tries the next detail number.
                    bDrawLayer = False
                    j = j + 1
                End If
                ' French never reaches the glass and daylight passes here; those are drawn per
                ' leaf after the loop.
                If bDrawLayer Then
                    Exit While
                End If
            ElseIf bDrawGlass = False Then
                If sDiv = "Double Hung" Then
                    ' For Double Hung the upper glass starts above the whole lower sash: with
                    ' lower sill offset 1, Proportion 30, lower head offset 1 and upper sill
                    ' offset 0.5, fSillOffset is 32.5.
                    fSillOffset = GlassSillOffset(0) + fMullion + GlassHeadOffset(0) + GlassSillOffset(1)
                Else
                    fSillOffset = GlassSillOffset(1)
                End If

                fSideOffset = GlassSideOffset(1)
                FrameLinearOffset = GlassHeadOffset(1)
                'draw glass
                bDrawGlass = True
            Else
                If sDiv = "Double Hung" Then
                    ' The daylight opening inset is the glass offsets plus the daylight offsets
                    ' measured from the glass.
                    fSillOffset = GlassSillOffset(0) + fMullion + GlassHeadOffset(0) + GlassSillOffset(1) + DOSillOffset(1)
                Else
                    fSillOffset = GlassSillOffset(1) + DOSillOffset(1)
                End If

                fSideOffset = GlassSideOffset(1) + DOSideOffset(1)
                FrameLinearOffset = GlassHeadOffset(1) + DOHeadOffset(1)

                'draw daylight opening
                bDrawSecondGlass = True
            End If

            ' Only the daylight opening region uses PrimeFill.DrawBoth; every other outline is
            ' HatchOnly.
            If bDrawLayer Then
                '***construct the frame
                If bDrawSecondGlass Then
                    frmswp = PrimeFill.DrawBoth
                Else
                    frmswp = PrimeFill.HatchOnly
                End If

                oPLN = New DrawRegion(frmswp)
                oPLN.LineStyle = iLineStyle

                ' TotalRadius is the distance from the big arc centre to the side point OffsetY
                ' above StartY, and AngleDiff, by the law of cosines on sides TotalRadius, Major
                ' plus Minor and Minor, turns that direction so a Minor-radius circle through the
                ' side point touches the big arc. It needs TotalRadius between Major and Major
                ' plus twice Minor, or Acos yields NaN. Example at StartX = StartY = 0, width 40,
                ' height 25, Major 20, Minor 5, OffsetY 20: big centre (20, 5), TotalRadius 25,
                ' AngleDiff about 0.200 rad.
                TotalRadius = Sqrt((fFrameWidth / 2) ^ 2 + (fArcHeight - (fFrameHeight - OffsetY)) ^ 2)
                AngleDiff = Acos((TotalRadius ^ 2 + (fArcHeight + fRadius) ^ 2 - fRadius ^ 2) / (2 * TotalRadius * (fArcHeight + fRadius)))
                ' The side point's angle above the horizontal from the big centre plus AngleDiff
                ' gives the direction from the big centre to the left small-arc centre; in the
                ' example asin(0.6) = 0.644, so about 0.844 rad.
                SlopeAngleBigRadius = AngleDiff + Asin((fArcHeight - (fFrameHeight - OffsetY)) / TotalRadius)
                ' The left small-arc centre lies Major plus Minor from the big centre along that
                ' angle, up and to the left; in the example about (3.38, 23.68), which is 5 from
                ' the side point (0, 20). The right arc uses its mirror about the frame centre.
                TopCurveCenterX = OSStartX + fFrameWidth / 2 - (fArcHeight + fRadius) * Cos(SlopeAngleBigRadius)
                TopCurveCenterY = OSStartY + fFrameHeight - fArcHeight + (fArcHeight + fRadius) * Sin(SlopeAngleBigRadius)
                OSAddDtlLength = 0
                ' A vertical side line exists only if the inset small circle reaches the line x =
                ' StartX plus side offset; its length runs from the sill up to the lower crossing.
                ' In the example with zero offsets, 5 > 3.38 and the length is 23.68 - sqrt(25 -
                ' 3.38²) ≈ 20, ending at OffsetY.
                If fRadius + FrameLinearOffset > TopCurveCenterX - OSStartX - fSideOffset Then
                    OSAddDtlLength = TopCurveCenterY - OSStartY - fSillOffset - Sqrt((fRadius + FrameLinearOffset) ^ 2 - (TopCurveCenterX _
                    - OSStartX - fSideOffset) ^ 2)
                End If

                ' A zero or negative length, when the circle misses the side line or meets it
                ' below the sill, draws no side lines and the sill line is trimmed to the circles
                ' instead.
                If OSAddDtlLength > 0 Then
                    oPLN.AddLine(OSStartX + fSideOffset, OSStartY + fSillOffset, OSStartX + fSideOffset, OSStartY + fSillOffset + OSAddDtlLength)
                    If bDrawSecondGlass Then
                        oGlass(UBound(oGlass)).DOSegments.AddLineSegment(OSStartX + fSideOffset, OSStartY + fSillOffset, OSStartX + fSideOffset, OSStartY + fSillOffset + _
                        OSAddDtlLength)
                    ElseIf bDrawGlass Then
                        oGlass(UBound(oGlass)).GlassSegments.AddLineSegment(OSStartX + fSideOffset, OSStartY + fSillOffset, OSStartX + fSideOffset, OSStartY + fSillOffset + _
                        OSAddDtlLength)
                    End If

                End If

                ' dTLength is the clockwise sweep of the small arc from its tangent point with the
                ' big arc, at angle 2π minus SlopeAngleBigRadius, to where it ends: on the side
                ' line when there is one, with OSCenterTOSGX negative, otherwise on the sill line
                ' right of the centre, with OSCenterTOSGX the positive horizontal distance. In the
                ' example it is 1.571 - 0.844 + asin(0.676) ≈ 1.470 rad.
                If OSAddDtlLength > 0 Then
                    OSCenterTOSGX = OSStartX - TopCurveCenterX + fSideOffset
                    dTLength = 0.5 * PI - SlopeAngleBigRadius - Asin(OSCenterTOSGX / (fRadius + FrameLinearOffset))
                Else
                    ' Without side lines the sill must lie no further than the inset small radius
                    ' below its centre, or Sqrt yields NaN.
                    OSCenterTOSGX = Sqrt((fRadius + FrameLinearOffset) ^ 2 - (TopCurveCenterY - OSStartY - fSillOffset) ^ 2)
                    dTLength = 0.5 * PI - SlopeAngleBigRadius - Asin(OSCenterTOSGX / (fRadius + FrameLinearOffset))
                End If

                ' Each outline piece is also copied to the last oGlass entry, into DOSegments on
                ' the daylight pass or GlassSegments on the glass pass; frame and detail passes
                ' copy nothing.
                oPLN.AddArc(TopCurveCenterX, TopCurveCenterY, fRadius + FrameLinearOffset, 2 * PI - SlopeAngleBigRadius, -dTLength)
                If bDrawSecondGlass Then
                    oGlass(UBound(oGlass)).DOSegments.AddRadiusSegment(fRadius + FrameLinearOffset, TopCurveCenterX, TopCurveCenterY, 2 * PI - SlopeAngleBigRadius, -dTLength)
                ElseIf bDrawGlass Then
                    oGlass(UBound(oGlass)).GlassSegments.AddRadiusSegment(fRadius + FrameLinearOffset, TopCurveCenterX, TopCurveCenterY, 2 * PI - SlopeAngleBigRadius, -dTLength)
                End If

                ' The big arc's radius shrinks by the head offset and it sweeps counter-clockwise
                ' from SlopeAngleBigRadius to π minus that angle, between the two tangent points,
                ' topping out at the frame height less the head offset.
                oPLN.AddArc(OSStartX + fFrameWidth / 2, OSStartY + fFrameHeight - fArcHeight, fArcHeight - FrameLinearOffset, SlopeAngleBigRadius, PI - 2 * SlopeAngleBigRadius)
                If bDrawSecondGlass Then
                    oGlass(UBound(oGlass)).DOSegments.AddRadiusSegment(fArcHeight - FrameLinearOffset, OSStartX + fFrameWidth / 2, OSStartY + fFrameHeight - fArcHeight, SlopeAngleBigRadius, PI - 2 * SlopeAngleBigRadius)
                ElseIf bDrawGlass Then
                    oGlass(UBound(oGlass)).GlassSegments.AddRadiusSegment(fArcHeight - FrameLinearOffset, OSStartX + fFrameWidth / 2, OSStartY + fFrameHeight - fArcHeight, SlopeAngleBigRadius, PI - 2 * SlopeAngleBigRadius)
                End If

                ' The right small arc is centred at the mirrored x, 36.62 in the example, and
                ' covers the mirrored sweep, starting at the side and ending at the tangent point.
                oPLN.AddArc(OSStartX - (TopCurveCenterX - OSStartX - fFrameWidth), TopCurveCenterY, fRadius + FrameLinearOffset, PI + SlopeAngleBigRadius + dTLength, -dTLength)
                If bDrawSecondGlass Then
                    oGlass(UBound(oGlass)).DOSegments.AddRadiusSegment(fRadius + FrameLinearOffset, OSStartX - (TopCurveCenterX - OSStartX - fFrameWidth), TopCurveCenterY, PI + SlopeAngleBigRadius + dTLength, -dTLength)
                ElseIf bDrawGlass Then
                    oGlass(UBound(oGlass)).GlassSegments.AddRadiusSegment(fRadius + FrameLinearOffset, OSStartX - (TopCurveCenterX - OSStartX - fFrameWidth), TopCurveCenterY, PI + SlopeAngleBigRadius + dTLength, -dTLength)
                End If

                If OSAddDtlLength > 0 Then
                    ' The right side line runs down at StartX plus width less the side offset.
                    oPLN.AddLine(OSStartX + fFrameWidth - fSideOffset, OSStartY + fSillOffset + OSAddDtlLength, OSStartX + fFrameWidth - fSideOffset, OSStartY + fSillOffset)
                    ' Includes StartY. The arrow code below reads it as it is.
                    OSStartAngle = OSStartY + fSillOffset
                    If bDrawSecondGlass Then
                        oGlass(UBound(oGlass)).DOSegments.AddLineSegment(OSStartX + fFrameWidth - fSideOffset, OSStartY + fSillOffset + OSAddDtlLength, OSStartX + fFrameWidth - fSideOffset, OSStartY + fSillOffset)
                    ElseIf bDrawGlass Then
                        oGlass(UBound(oGlass)).GlassSegments.AddLineSegment(OSStartX + fFrameWidth - fSideOffset, OSStartY + fSillOffset + OSAddDtlLength, OSStartX + fFrameWidth - fSideOffset, OSStartY + fSillOffset)
                    End If

                End If
                If OSAddDtlLength > 0 Then
                    ' With side lines the opening spans between them, so width 40 and side offset
                    ' 2 give 36.
                    OSWidth = fFrameWidth - 2 * fSideOffset
                    ToSideOffset = OSStartX + fSideOffset
                    oPLN.AddLine(OSStartX + fFrameWidth - fSideOffset, OSStartY + fSillOffset, OSStartX + fSideOffset, OSStartY + fSillOffset)
                    If bDrawSecondGlass Then
                        oGlass(UBound(oGlass)).DOSegments.AddLineSegment(OSStartX + fFrameWidth - fSideOffset, OSStartY + fSillOffset, OSStartX + fSideOffset, OSStartY + fSillOffset)
                    ElseIf bDrawGlass Then
                        oGlass(UBound(oGlass)).GlassSegments.AddLineSegment(OSStartX + fFrameWidth - fSideOffset, OSStartY + fSillOffset, OSStartX + fSideOffset, OSStartY + fSillOffset)
                    End If

                Else
                    ' Without side lines the sill line and width run between the two points where
                    ' the small circles cross the sill: cx plus OSCenterTOSGX on the left and its
                    ' mirror on the right.
                    OSWidth = fFrameWidth - 2 * (TopCurveCenterX - OSStartX + OSCenterTOSGX)
                    oPLN.AddLine(OSStartX + fFrameWidth - (TopCurveCenterX - OSStartX) - OSCenterTOSGX, OSStartY + fSillOffset, OSStartX + (TopCurveCenterX - OSStartX) + OSCenterTOSGX, OSStartY + fSillOffset)
                    If bDrawSecondGlass Then
                        oGlass(UBound(oGlass)).DOSegments.AddLineSegment(OSStartX + fFrameWidth - (TopCurveCenterX - OSStartX) - OSCenterTOSGX, OSStartY + fSillOffset, OSStartX + (TopCurveCenterX - OSStartX) + _
                        OSCenterTOSGX, OSStartY + fSillOffset)
                    ElseIf bDrawGlass Then
                        oGlass(UBound(oGlass)).GlassSegments.AddLineSegment(OSStartX + fFrameWidth - (TopCurveCenterX - OSStartX) - OSCenterTOSGX, OSStartY + fSillOffset, OSStartX + (TopCurveCenterX - OSStartX) + _
                        OSCenterTOSGX, OSStartY + fSillOffset)
                    End If

                End If
                ' Sizes are stored centred on the frame: StartX is the centre less half OSWidth,
                ' and the height is the frame height minus the sill and head offsets, measured to
                ' the top of the arc.
                If bDrawSecondGlass Then
                    oGlass(UBound(oGlass)).DOStartX = OSStartX + (fFrameWidth / 2) - (OSWidth / 2)
                    oGlass(UBound(oGlass)).DOStartY = OSStartY + fSillOffset
                    oGlass(UBound(oGlass)).DOWidth = OSWidth
                    oGlass(UBound(oGlass)).DOHeight = fFrameHeight - fSillOffset - FrameLinearOffset
                ElseIf bDrawGlass Then
                    oGlass(UBound(oGlass)).StartX = OSStartX + (fFrameWidth / 2) - (OSWidth / 2)
                    oGlass(UBound(oGlass)).StartY = OSStartY + fSillOffset
                    oGlass(UBound(oGlass)).Width = OSWidth
                    oGlass(UBound(oGlass)).Height = fFrameHeight - fSillOffset - FrameLinearOffset
                End If
                ' Only j = 0 is Outside Frame; later non-glass passes, including the OS offset
                ' pass at j = -1, are Additional Detail.
                If j = 0 Then
                    sSection = "Outside Frame"
                ElseIf bDrawGlass Then
                    If bDrawSecondGlass = True Then
                        sSection = "Daylight Opening"
                    Else
                        sSection = "Glass"
                    End If
                Else
                    sSection = "Additional Detail"
                End If
                oPL = New LayerContainer(sSection)
                oPL.AddPrime(oPLN)
                oALLayers.Add(oPL)
                j = j + 1
                ' The daylight pass is the last; when the list started empty, the local Glass
                ' objects are handed to it now, so it is populated only once they are fully drawn.
                If bDrawSecondGlass Then
                    bDrawFrame = False
                    'these go to the CP
                    If GlassListEmpty Then
                        For GlassIndex = 0 To UBound(oGlass)
                            ' Entries that are Nothing are skipped here.
                            If oGlass(GlassIndex) IsNot Nothing Then
                                glass.Add(oGlass(GlassIndex))
                            End If
                        Next
                    End If
                End If
            End If
        End While

        ' Each French leaf gets a glass pass and a daylight pass of its own, recomputing the same
        ' tangent geometry as the main loop and using j only for section names.
        If InStr(sDiv, "French") > 0 Then
            For GlassIndex = 0 To 1
                If GlassIndex = 0 Then
                    GlassType = "Left"
                Else
                    GlassType = "Right"
                End If
                bDrawGlass = False
                bDrawSecondGlass = False
                bDrawFrame = True
                While bDrawFrame
                    If bDrawGlass = False Then
                        ' FSO is the leaf's offset at its left edge and fSashCloseOffset at its
                        ' right edge; for the right leaf the arrays already hold them swapped, as
                        ' loaded above.
                        fSillOffset = GlassSillOffset(GlassIndex)
                        FSO = GlassFrenchSideOffset(GlassIndex)
                        fSashCloseOffset = GlassInterlockOffset(GlassIndex) 'v8.0
                        FrameLinearOffset = GlassHeadOffset(GlassIndex)
                        bDrawGlass = True
                    Else
                        fSillOffset = GlassSillOffset(GlassIndex) + DOSillOffset(GlassIndex)
                        FSO = GlassFrenchSideOffset(GlassIndex) + DOFrenchSideOffset(GlassIndex)
                        fSashCloseOffset = GlassInterlockOffset(GlassIndex) + DOInterlockOffset(GlassIndex) 'v8.0
                        FrameLinearOffset = GlassHeadOffset(GlassIndex) + DOHeadOffset(GlassIndex)
                        bDrawSecondGlass = True
                    End If
                    If bDrawSecondGlass Then
                        frmswp = PrimeFill.DrawBoth
                    Else
                        frmswp = PrimeFill.HatchOnly
                    End If
                    oPLN = New DrawRegion(frmswp)
                    oPLN.LineStyle = iLineStyle

                    TotalRadius = Sqrt((fFrameWidth / 2) ^ 2 + (fArcHeight - (fFrameHeight - OffsetY)) ^ 2)
                    AngleDiff = Acos((TotalRadius ^ 2 + (fArcHeight + fRadius) ^ 2 - fRadius ^ 2) / (2 * TotalRadius * (fArcHeight + fRadius)))
                    AngleBR = AngleDiff + Asin((fArcHeight - (fFrameHeight - OffsetY)) / TotalRadius)
                    TopCurveCenterX = OSStartX + fFrameWidth / 2 - (fArcHeight + fRadius) * Cos(AngleBR)
                    TopCurveCenterY = OSStartY + fFrameHeight - fArcHeight + (fArcHeight + fRadius) * Sin(AngleBR)
                    ' The left leaf starts FSO in from the left jamb and the right leaf FSO to the
                    ' right of the frame centre; OSWidth is half the frame width less both edge
                    ' offsets.
                    If GlassType = "Left" Then
                        ToSideOffset = OSStartX + FSO
                    Else
                        ToSideOffset = OSStartX + fFrameWidth / 2 + FSO
                    End If
                    OSStartAngle = OSStartY + fSillOffset
                    OSWidth = fFrameWidth / 2 - FSO - fSashCloseOffset 'V8.0
                    mTLength = 0
                    If GlassType = "Left" Then
                        ' fSideHeight is the height of the leaf's centre-side vertical line up to
                        ' the inset big arc. With the big centre 5 above StartY, Major 20, head
                        ' offset 1, centre-side offset 2 and sill offset 1: 5 + sqrt(19² - 2²) - 1
                        ' ≈ 22.89. The offset must not exceed the inset radius.
                        fSideHeight = OSStartY + fFrameHeight - fArcHeight + Sqrt((fArcHeight - FrameLinearOffset) ^ 2 - fSashCloseOffset ^ 2) - OSStartY - fSillOffset
                        If fRadius + FrameLinearOffset > TopCurveCenterX - OSStartX - FSO Then
                            ' mTLength is the jamb-side line height, found like OSAddDtlLength
                            ' from the left small circle; the right leaf can reuse that circle
                            ' because its jamb offset is measured from the mirrored right jamb.
                            mTLength = TopCurveCenterY - OSStartY - fSillOffset - Sqrt((fRadius + FrameLinearOffset) ^ 2 - (TopCurveCenterX - OSStartX - FSO) ^ 2)
                        End If
                    ElseIf GlassType = "Right" Then
                        fSideHeight = OSStartY + fFrameHeight - fArcHeight + Sqrt((fArcHeight - FrameLinearOffset) ^ 2 - FSO ^ 2) - OSStartY - fSillOffset
                        If fRadius + FrameLinearOffset > TopCurveCenterX - OSStartX - fSashCloseOffset Then
                            mTLength = TopCurveCenterY - OSStartY - fSillOffset - Sqrt((fRadius + FrameLinearOffset) ^ 2 - (TopCurveCenterX - OSStartX - fSashCloseOffset) ^ 2)
                        End If
                    End If

                    If GlassType = "Left" Then
                        OSCenterTOSGX = OSStartX - TopCurveCenterX + FSO
                    Else
                        OSCenterTOSGX = OSStartX - TopCurveCenterX + fSashCloseOffset
                    End If
                    ' dOAngle is the small-arc sweep down to the jamb line, computed as dTLength
                    ' is when side lines exist; there is no sill-line case here, so the jamb
                    ' offset must keep that line within the small circle's reach or Asin yields
                    ' NaN.
                    dOAngle = 0.5 * PI - AngleBR - Asin(OSCenterTOSGX / (fRadius + FrameLinearOffset))
                    If GlassType = "Left" Then
                        ' OSAngleSR is the angle from vertical, at the big centre, of the point
                        ' where the centre-side line meets the inset big arc, so each leaf's
                        ' big-arc piece stops at that line instead of crossing the centre.
                        OSAngleSR = Asin(fSashCloseOffset / (fArcHeight - FrameLinearOffset))
                    Else
                        OSAngleSR = Asin(FSO / (fArcHeight - FrameLinearOffset))
                    End If

                    ' Unlike the main loop, French leaves write to their own index, 0 for left and
                    ' 1 for right, with StartY at the sill and the height of the centre-side line.
                    If bDrawSecondGlass Then
                        oGlass(GlassIndex).DOStartX = ToSideOffset
                        oGlass(GlassIndex).DOStartY = OSStartAngle
                        oGlass(GlassIndex).DOWidth = OSWidth
                        oGlass(GlassIndex).DOHeight = fSideHeight
                    ElseIf bDrawGlass Then
                        oGlass(GlassIndex).StartX = ToSideOffset
                        oGlass(GlassIndex).StartY = OSStartAngle
                        oGlass(GlassIndex).Width = OSWidth
                        oGlass(GlassIndex).Height = fSideHeight
                    End If

                    ' The left leaf outline is the jamb line if any, the left small arc, the big
                    ' arc from the centre side to the tangent point, the centre-side line downward
                    ' and the sill line.
                    If GlassType = "Left" Then
                        If mTLength > 0 Then
                            oPLN.AddLine(ToSideOffset, OSStartAngle, ToSideOffset, OSStartAngle + mTLength)
                            If bDrawSecondGlass Then
                                oGlass(GlassIndex).DOSegments.AddLineSegment(ToSideOffset, OSStartAngle, ToSideOffset, _
                                OSStartAngle + mTLength)
                            ElseIf bDrawGlass Then
                                oGlass(GlassIndex).GlassSegments.AddLineSegment(ToSideOffset, OSStartAngle, ToSideOffset, _
                                OSStartAngle + mTLength)
                            End If
                        End If
                        oPLN.AddArc(TopCurveCenterX, TopCurveCenterY, fRadius + FrameLinearOffset, _
                        2 * PI - AngleBR, -dOAngle)
                        If bDrawSecondGlass Then
                            oGlass(GlassIndex).DOSegments.AddRadiusSegment(fRadius + FrameLinearOffset, TopCurveCenterX, _
                            TopCurveCenterY, 2 * PI - AngleBR, -dOAngle)
                        ElseIf bDrawGlass Then
                            oGlass(GlassIndex).GlassSegments.AddRadiusSegment(fRadius + FrameLinearOffset, TopCurveCenterX, _
                            TopCurveCenterY, 2 * PI - AngleBR, -dOAngle)
                        End If

                        ' Starts OSAngleSR left of the top and sweeps 0.5π - OSAngleSR - AngleBR,
                        ' ending at π - AngleBR where the left small arc touches.
                        oPLN.AddArc(OSStartX + fFrameWidth / 2, OSStartY + fFrameHeight - fArcHeight, fArcHeight - FrameLinearOffset, 0.5 * PI + OSAngleSR, 0.5 * PI - OSAngleSR - AngleBR)
                        If bDrawSecondGlass Then
                            oGlass(GlassIndex).DOSegments.AddRadiusSegment(fArcHeight - FrameLinearOffset, _
                            OSStartX + fFrameWidth / 2, OSStartY + fFrameHeight - fArcHeight, 0.5 * PI + OSAngleSR, 0.5 * PI - OSAngleSR - AngleBR)
                        ElseIf bDrawGlass Then
                            oGlass(GlassIndex).GlassSegments.AddRadiusSegment(fArcHeight - FrameLinearOffset, _
                            OSStartX + fFrameWidth / 2, OSStartY + fFrameHeight - fArcHeight, 0.5 * PI + OSAngleSR, 0.5 * PI - OSAngleSR - AngleBR)
                        End If

                        oPLN.AddLine(ToSideOffset + OSWidth, OSStartAngle + fSideHeight, ToSideOffset + OSWidth, OSStartAngle)
                        If bDrawSecondGlass Then
                            oGlass(GlassIndex).DOSegments.AddLineSegment(ToSideOffset + OSWidth, OSStartAngle + fSideHeight, _
                            ToSideOffset + OSWidth, OSStartAngle)
                        ElseIf bDrawGlass Then
                            oGlass(GlassIndex).GlassSegments.AddLineSegment(ToSideOffset + OSWidth, OSStartAngle + fSideHeight, _
                            ToSideOffset + OSWidth, OSStartAngle)
                        End If

                        oPLN.AddLine(ToSideOffset + OSWidth, OSStartAngle, ToSideOffset, OSStartAngle)
                        If bDrawSecondGlass Then
                            oGlass(GlassIndex).DOSegments.AddLineSegment(ToSideOffset + OSWidth, OSStartAngle, ToSideOffset, OSStartAngle)
                        ElseIf bDrawGlass Then
                            oGlass(GlassIndex).GlassSegments.AddLineSegment(ToSideOffset + OSWidth, OSStartAngle, ToSideOffset, OSStartAngle)
                        End If
                    Else
                        ' The right leaf mirrors it: centre-side line up, big arc from AngleBR to
                        ' 0.5π - OSAngleSR, right small arc, jamb line down if any, then the sill
                        ' line.
                        oPLN.AddLine(ToSideOffset, OSStartAngle, ToSideOffset, OSStartAngle + fSideHeight)
                        If bDrawSecondGlass Then
                            oGlass(GlassIndex).DOSegments.AddLineSegment(ToSideOffset, OSStartAngle, ToSideOffset, _
                            OSStartAngle + fSideHeight)
                        ElseIf bDrawGlass Then
                            oGlass(GlassIndex).GlassSegments.AddLineSegment(ToSideOffset, OSStartAngle, ToSideOffset, _
                            OSStartAngle + fSideHeight)
                        End If

                        oPLN.AddArc(OSStartX + fFrameWidth / 2, OSStartY + fFrameHeight - fArcHeight, fArcHeight - FrameLinearOffset, AngleBR, 0.5 * PI - OSAngleSR - AngleBR)
                        If bDrawSecondGlass Then
                            oGlass(GlassIndex).DOSegments.AddRadiusSegment(fArcHeight - FrameLinearOffset, _
                            OSStartX + fFrameWidth / 2, OSStartY + fFrameHeight - fArcHeight, AngleBR, 0.5 * PI - OSAngleSR - AngleBR)
                        ElseIf bDrawGlass Then
                            oGlass(GlassIndex).GlassSegments.AddRadiusSegment(fArcHeight - FrameLinearOffset, _
                            OSStartX + fFrameWidth / 2, OSStartY + fFrameHeight - fArcHeight, AngleBR, 0.5 * PI - OSAngleSR - AngleBR)
                        End If

                        oPLN.AddArc(OSStartX - (TopCurveCenterX - OSStartX - fFrameWidth), TopCurveCenterY, fRadius + FrameLinearOffset, PI + AngleBR + dOAngle, _
                        -dOAngle)
                        If bDrawSecondGlass Then
                            ' The segment list gets the same right small arc as the region,
                            ' described from the tangent point forward instead of from the jamb
                            ' backward.
                            oGlass(GlassIndex).DOSegments.AddRadiusSegment(fRadius + FrameLinearOffset, _
                            OSStartX - (TopCurveCenterX - OSStartX - fFrameWidth), TopCurveCenterY, PI + AngleBR, dOAngle)
                        ElseIf bDrawGlass Then
                            oGlass(GlassIndex).GlassSegments.AddRadiusSegment(fRadius + FrameLinearOffset, _
                            OSStartX - (TopCurveCenterX - OSStartX - fFrameWidth), TopCurveCenterY, PI + AngleBR, dOAngle)
                        End If

                        If mTLength > 0 Then
                            oPLN.AddLine(ToSideOffset + OSWidth, OSStartAngle + mTLength, ToSideOffset + OSWidth, OSStartAngle)
                            If bDrawSecondGlass Then
                                oGlass(GlassIndex).DOSegments.AddLineSegment(ToSideOffset + OSWidth, OSStartAngle + mTLength, _
                                ToSideOffset + OSWidth, OSStartAngle)
                            ElseIf bDrawGlass Then
                                oGlass(GlassIndex).GlassSegments.AddLineSegment(ToSideOffset + OSWidth, OSStartAngle + mTLength, _
                                ToSideOffset + OSWidth, OSStartAngle)
                            End If
                        End If

                        oPLN.AddLine(ToSideOffset + OSWidth, OSStartAngle, ToSideOffset, OSStartAngle)
                        If bDrawSecondGlass Then
                            oGlass(GlassIndex).DOSegments.AddLineSegment(ToSideOffset + OSWidth, OSStartAngle, ToSideOffset, OSStartAngle)
                        ElseIf bDrawGlass Then
                            oGlass(GlassIndex).GlassSegments.AddLineSegment(ToSideOffset + OSWidth, OSStartAngle, ToSideOffset, OSStartAngle)
                        End If
                    End If

                    ' By now j is past 0 and bDrawGlass is set, so leaves are named Glass or
                    ' Daylight Opening.
                    If j = 0 Then
                        sSection = "Outside Frame"
                    ElseIf bDrawGlass Then
                        If bDrawSecondGlass = True Then
                            sSection = "Daylight Opening"
                        Else
                            sSection = "Glass"
                        End If
                    Else
                        sSection = "Additional Detail"
                    End If
                    oPL = New LayerContainer(sSection)
                    oPL.AddPrime(oPLN)
                    oALLayers.Add(oPL)
                    j = j + 1
                    If bDrawSecondGlass Then
                        bDrawFrame = False
                        ' As in the main loop, leaves join the glass list only when it started
                        ' empty, each after its own daylight pass and marked with GlassShape
                        ' TopRadius.
                        If GlassListEmpty Then
                            oGlass(GlassIndex).GlassShape = WindowTypes.TopRadius
                            glass.Add(oGlass(GlassIndex))
                        End If
                    End If
                End While
            Next 'GlassIndex
        End If
        ' LineAngle and LineLength hold the x and y of three arrow points; left at zero they
        ' suppress the arrow.
        Dim LineAngle(2) As Single
        Dim LineLength(2) As Single
        ' French draws a V in each leaf's daylight opening from the two centre-side corners to the
        ' middle of the jamb side, so the apex sits on the jamb.
        If InStr(sDiv, "French") > 0 Then 'French
            If (UBound(oGlass) = 1) Then
                'ops is swinging arrow
                oPDO = New LayerContainer("Operation")
                oPDO.AddPrime(New DrawLine(oGlass(0).DOStartX + oGlass(0).DOWidth, oGlass(0).DOStartY, oGlass(0).DOStartX, oGlass(0).DOStartY + oGlass(0).DOHeight / 2, 0, Color.White, 1))
                oPDO.AddPrime(New DrawLine(oGlass(0).DOStartX, oGlass(0).DOStartY + oGlass(0).DOHeight / 2, oGlass(0).DOStartX + oGlass(0).DOWidth, oGlass(0).DOStartY + oGlass(0).DOHeight, 0, Color.White, 1))
                oPDO.AddPrime(New DrawLine(oGlass(1).DOStartX, oGlass(1).DOStartY, oGlass(1).DOStartX + oGlass(1).DOWidth, oGlass(1).DOStartY + oGlass(1).DOHeight / 2, 0, Color.White, 1))
                oPDO.AddPrime(New DrawLine(oGlass(1).DOStartX + oGlass(1).DOWidth, oGlass(1).DOStartY + oGlass(1).DOHeight / 2, oGlass(1).DOStartX, oGlass(1).DOStartY + oGlass(1).DOHeight, 0, Color.White, 1))
                oALLayers.Add(oPDO)
            End If 'end French
        ElseIf sDiv <> "Double Hung" Then
            ' These read values left by the main loop's last pass, the daylight opening:
            ' ToSideOffset and OSStartAngle are only set there when side lines exist, OSWidth and
            ' OSAddDtlLength always. L puts the apex midway up the left side line and R on the
            ' right; L is tested first, and H or neither leaves the points at zero.
            If InStr(sDiv, "L") > 0 Then
                LineAngle(0) = ToSideOffset + OSWidth
                LineLength(0) = OSStartAngle
                LineAngle(1) = ToSideOffset
                LineLength(1) = OSStartAngle + OSAddDtlLength / 2
                LineAngle(2) = ToSideOffset + OSWidth
                LineLength(2) = OSStartAngle + OSAddDtlLength
            ElseIf InStr(sDiv, "R") > 0 Then
                LineAngle(0) = ToSideOffset
                LineLength(0) = OSStartAngle
                LineAngle(1) = ToSideOffset + OSWidth
                LineLength(1) = OSStartAngle + OSAddDtlLength / 2
                LineAngle(2) = ToSideOffset
                LineLength(2) = OSStartAngle + OSAddDtlLength
            ElseIf InStr(sDiv, "H") > 0 Then
            End If
            ' Skips the arrow when the first x was never set or is not positive, which includes
            ' frames placed at or left of x = 0.
            If LineAngle(0) > 0 Then
                oPDO = New LayerContainer("Operation")
                oPDO.AddPrime(New DrawLine(LineAngle(0), LineLength(0), LineAngle(1), LineLength(1), 0, Color.White, 1))
                oPDO.AddPrime(New DrawLine(LineAngle(1), LineLength(1), LineAngle(2), LineLength(2), 0, Color.White, 1))
                oALLayers.Add(oPDO)
            End If
        End If
        ' The pattern is placed at the inherited X and Y with half the first glass entry's width,
        ' negated, and its full height, so the glass list must hold an entry by this point.
        If Not (MyBase.m_AL("Pattern Image Name") Is Nothing) Then
            oALLayers.Add(DrawImagePattern(MyBase.X, MyBase.Y, glass(0).Width / 2 * -1, glass(0).Height, MyBase.m_AL("Pattern Image Name").sB))
        End If
        Return oPTempArray
    End Function
    ''' <summary>
    ''' Builds a layer holding one rectangle from (p1x, p1y) extending pWidth and pHeight, with the
    ''' named image set on it; a negative width runs the rectangle leftward. When both sizes are 0 a
    ''' 25 by 25 square is used, and with no ImageName the layer is returned empty.
    ''' </summary>
    Private Function DrawImagePattern(Optional p1x As Single = 0.0, _
Optional p1y As Single = 0.0, _
Optional pWidth As Single = 0.0, _
Optional pHeight As Single = 0.0, _
Optional ImageName As String = Nothing) As LayerContainer

        Dim oPLN As DrawRegion
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim Width As Single
        Dim Height As Single
        Dim Layer As New LayerContainer("Pattern Images")
        oPLN = New DrawRegion
        Dim iPW As Single
        Dim iPH As Single
        If pWidth = 0 And pHeight = 0 Then
            iPW = 25
            iPH = 25
        Else
            iPW = pWidth
            iPH = pHeight
        End If

        Dim LocalOrgX As Single = p1x
        Dim LocalOrgy As Single = p1y
        x1 = LocalOrgX
        x2 = LocalOrgX + iPW
        y1 = LocalOrgy
        y2 = LocalOrgy + iPH
        Width = x2 - x1
        Height = y2 - y1

        'create Img
        If Not IsNothing(ImageName) Then
            oPLN.AddLine(x1, y1, x1, y2)
            oPLN.AddLine(x1, y2, x2, y2)
            oPLN.AddLine(x2, y2, x2, y1)
            oPLN.AddLine(x2, y1, x1, y1)
            oPLN.SetImage(ImageName)
            Layer.AddPrime(oPLN)
        End If
        Return Layer
    End Function
End Class
