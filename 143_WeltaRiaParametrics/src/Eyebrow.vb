' Builds the drawing layers for an arched window whose head is a circular arc, either with
' straight sides or, when the arc meets the sill line first, as a pure eyebrow. DrawMeLayers reads
' dimensions and offsets from m_AL by key name, works out the lower sash height for a double hung
' unit, then loops over a sequence of inset outlines: an optional outside frame outline, the frame
' itself, each numbered additional detail, the glass and the daylight opening. Each pass appends
' one LayerContainer to the caller's list. The glass and daylight passes also fill the Glass
' objects held in glass, which persist and are refilled on later calls. A final Operation layer
' draws an opening indicator for single sash units.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections
Imports System.Drawing
Imports System.Math
Imports DorroTo
Imports WeltaRia.ClassLibrary

''' <summary>
''' Supplies the DrawMeLayers override. For double hung units the Glass objects kept in glass are
''' ordered with the lower fixed sash first and the upper open sash second.
''' </summary>
Public Class Eyebrow
    Inherits Parametric

    ''' <summary>
    ''' Output goes into oALLayers, not the return value. Keys looked up without an Is Nothing check
    ''' must exist in m_AL, because .f or .sB is read straight off the lookup.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
        ' These are the per-pass insets: fSideSillOffset raises the sill line, fSideDist pulls
        ' both sides in, and fMidSillOffset shrinks the arc radius. An additional detail without a
        ' side offset keeps the previous pass's fSideDist.
        Dim fMidSillOffset, fSideSillOffset As Single
        Dim fSideDist As Single
        Dim fRadWidth, fRadHeight As Double
        Dim fGlassWidths As Single()
        Dim fUpperWidths As Single()
        Dim fLowerWidths As Single()
        Dim fLowerFixedOffsets As Single()
        Dim fUpperFixedOffsets As Single()
        Dim fLowerDOOffsets As Single()
        Dim bFirstFixedSash, bSecondFixedSash As Boolean
        Dim bFirstDOSash, bSecondDOSash As Boolean
        Dim fFrameWidth, fFrameHeight, fFrameRadius As Double
        Dim fEyebrowShortSideLength As Double
        Dim fFrameHeightDiffFromRadius, fFrameWidthDiffFromStartX, fFrameWidthDiffFromStartY As Double
        Dim fCurveStartX As Double
        Dim fCurveStartY, fAngle, fAngle2 As Double
        Dim sOperation As String
        Dim sLayerName As String
        Dim sProportionType As String
        Dim dProportion As Single
        Dim oRegion As RenderControl.Primes.DrawRegion
        Dim fVerticalLocs, fHorizontalLocs As Single()
        Dim aReturn As ArrayList = New ArrayList
        Dim oOpenGlass, oFixedGlass As Glass
        Dim bCreatingGlass As Boolean

        ' bCreatingGlass is true only when there are no Glass objects to reuse. New ones are
        ' appended to glass only in that case, so repeated calls refill the same objects rather
        ' than growing the list.
        If glass Is Nothing Then
            glass = New GlassList
            bCreatingGlass = True
        Else
            If DirectCast(glass, System.Collections.ArrayList).Count > 0 Then
                bCreatingGlass = False
            Else
                bCreatingGlass = True
            End If
        End If

        fFrameWidth = m_AL("Frame Width").f
        fFrameHeight = m_AL("Frame Height").f
        fFrameRadius = m_AL("Frame Radius").f
        ' Frame Short Side is optional. Without it the value stays 0, which only the Percent
        ' proportion types read.
        If Not m_AL("Frame Short Side") Is Nothing Then fEyebrowShortSideLength = m_AL("Frame Short Side").f


        ' This is the distance the circle centre sits below StartY, so the arc top lands at StartY
        ' plus Frame Height. Example: radius 50 and height 40 give 10.
        fFrameHeightDiffFromRadius = fFrameRadius - fFrameHeight
        fFrameWidthDiffFromStartX = m_AL("StartX").f
        fFrameWidthDiffFromStartY = m_AL("StartY").f

        ' Any operation containing Hung is normalised to Double Hung, the only value later tests
        ' compare against for the two-sash layout. The proportion keys are read only in that case.
        If Not m_AL("Operation") Is Nothing Then sOperation = m_AL("Operation").sB
        If InStr(sOperation, "Hung") > 0 Then
            sOperation = "Double Hung"
            dProportion = m_AL("Proportion").f
            sProportionType = m_AL("Proportion Type").sB
        End If


        ' Index 0 holds the lower fixed sash of a double hung unit and index 1 the upper or only
        ' sash. fGlassWidths holds glass sill offsets, fHorizontalLocs side offsets and
        ' fVerticalLocs head offsets. The daylight arrays hold the opening's sill
        ' (fLowerFixedOffsets), side (fLowerDOOffsets) and head (fUpperFixedOffsets) insets from
        ' the glass.
        fHorizontalLocs = New Single(1) {}
        fVerticalLocs = New Single(1) {}
        fGlassWidths = New Single(1) {}
        fLowerFixedOffsets = New Single(1) {}
        fUpperFixedOffsets = New Single(1) {}
        fLowerDOOffsets = New Single(1) {}


        ' Double hung reads separate lower and upper values. The upper ones fall back to the
        ' unprefixed keys when the Upper keys are absent, and the optional side offsets then stay
        ' 0.
        If sOperation = "Double Hung" Then
            fGlassWidths(0) = m_AL("Glass Lower Sill Offset").f
            fHorizontalLocs(0) = m_AL("Glass Lower Side Offset").f
            fVerticalLocs(0) = m_AL("Glass Lower Head Offset").f
            If Not m_AL("Glass Upper Sill Offset") Is Nothing Then
                fGlassWidths(1) = m_AL("Glass Upper Sill Offset").f
                fHorizontalLocs(1) = m_AL("Glass Upper Side Offset").f
                fVerticalLocs(1) = m_AL("Glass Upper Head Offset").f
            Else
                fGlassWidths(1) = m_AL("Glass Sill Offset").f
                If Not m_AL("Glass Side Offset") Is Nothing Then fHorizontalLocs(1) = m_AL("Glass Side Offset").f
                fVerticalLocs(1) = m_AL("Glass Head Offset").f
            End If

            fLowerFixedOffsets(0) = m_AL("Daylight Opening Lower Sill Offset from Glass").f
            fLowerDOOffsets(0) = m_AL("Daylight Opening Lower Side Offset from Glass").f
            fUpperFixedOffsets(0) = m_AL("Daylight Opening Lower Head Offset from Glass").f
            If Not m_AL("Daylight Opening Upper Sill Offset from Glass") Is Nothing Then
                fLowerFixedOffsets(1) = m_AL("Daylight Opening Upper Sill Offset from Glass").f
                fLowerDOOffsets(1) = m_AL("Daylight Opening Upper Side Offset from Glass").f
                fUpperFixedOffsets(1) = m_AL("Daylight Opening Upper Head Offset from Glass").f
            Else
                fLowerFixedOffsets(1) = m_AL("Daylight Opening Sill Offset from Glass").f
                If Not m_AL("Daylight Opening Side Offset from Glass") Is Nothing Then fLowerDOOffsets(1) = m_AL("Daylight Opening Side Offset from Glass").f
                fUpperFixedOffsets(1) = m_AL("Daylight Opening Head Offset from Glass").f
            End If
        Else
            ' A single sash fills only index 1 from the unprefixed keys, and index 0 stays zero.
            fGlassWidths(1) = m_AL("Glass Sill Offset").f
            If Not m_AL("Glass Side Offset") Is Nothing Then fHorizontalLocs(1) = m_AL("Glass Side Offset").f
            fVerticalLocs(1) = m_AL("Glass Head Offset").f
            fLowerFixedOffsets(1) = m_AL("Daylight Opening Sill Offset from Glass").f
            If Not m_AL("Daylight Opening Side Offset from Glass") Is Nothing Then fLowerDOOffsets(1) = m_AL("Daylight Opening Side Offset from Glass").f
            fUpperFixedOffsets(1) = m_AL("Daylight Opening Head Offset from Glass").f
        End If

        ' This step turns the entered proportion into dProportion, the lower glass height. Percent
        ' types scale the short side left after the glass offsets (and, without Glass in the type,
        ' the daylight offsets too), then add back the lower sash's own offsets. Example with
        ' Glass: short side 60, four glass offsets of 2 and proportion 0.5 give (60 - 8) * 0.5 + 4
        ' = 30.
        If InStr(sProportionType, "Percent") > 0 Then
            If InStr(sProportionType, "Glass") > 0 Then
                dProportion = (fEyebrowShortSideLength - fGlassWidths(0) - fVerticalLocs(0) - fGlassWidths(1) - fVerticalLocs(1)) * dProportion
                dProportion = dProportion + fGlassWidths(0) + fVerticalLocs(0)
            Else
                dProportion = (fEyebrowShortSideLength - fGlassWidths(0) - fVerticalLocs(0) - fGlassWidths(1) - fVerticalLocs(1) - fLowerFixedOffsets(0) - fUpperFixedOffsets(0) - fLowerFixedOffsets(1) - fUpperFixedOffsets(1)) * dProportion
                dProportion = dProportion + fGlassWidths(0) + fLowerFixedOffsets(0) + fUpperFixedOffsets(0) + fVerticalLocs(0)
            End If
        ElseIf InStr(sProportionType, "Glass Height") > 0 Then
            If InStr(sProportionType, "Bottom") > 0 Or InStr(sProportionType, "Lower") > 0 Then
            Else
                dProportion = fFrameHeight - (dProportion + fGlassWidths(1) + fLowerFixedOffsets(1) + fUpperFixedOffsets(1) + fVerticalLocs(1))
            End If
        Else
            ' Any other type is read as measured from the top unless it names Bottom, so frame
            ' height 50 and value 20 give 30. A single sash has no proportion type and also lands
            ' here, but dProportion is only read on double hung paths.
            If InStr(sProportionType, "Bottom") <= 0 Then dProportion = fFrameHeight - dProportion
        End If

        ' The flags drive the loop. bSecondFixedSash marks the glass pass, bSecondDOSash marks the
        ' daylight opening pass, and bFirstDOSash keeps the loop running until that last pass has
        ' finished.
        bFirstFixedSash = True ' First time around is for OS frame
        bFirstDOSash = True
        bSecondFixedSash = False
        bSecondDOSash = False
        ' When reusing, double hung expects glass(0) to be the lower fixed sash and glass(1) the
        ' open upper one, which is the order they are added in when first created.
        If bCreatingGlass Then
            oOpenGlass = New Glass
            If sOperation = "Double Hung" Then
                oFixedGlass = New Glass
            End If
        Else
            If sOperation = "Double Hung" Then
                oOpenGlass = glass(1)
                oFixedGlass = glass(0)
            Else
                oOpenGlass = glass(0)
            End If
        End If
        ' Clearing primes and segments first keeps reused Glass objects from collecting outlines
        ' from earlier calls.
        oOpenGlass.oPC.ClearPrimes()
        DirectCast(oOpenGlass.GlassSegments, System.Collections.ArrayList).Clear()
        DirectCast(oOpenGlass.DOSegments, System.Collections.ArrayList).Clear()
        If sOperation = "Double Hung" Then
            oFixedGlass.oPC.ClearPrimes()
            DirectCast(oFixedGlass.GlassSegments, System.Collections.ArrayList).Clear()
            DirectCast(oFixedGlass.DOSegments, System.Collections.ArrayList).Clear()
        End If
        Dim iCount As Int32 = 0


        ' Each pass picks one set of insets, builds one closed outline from them and stores it as
        ' a layer. The order is the outside frame if configured, the frame, Additional Detail 1, 2
        ' and so on up to the first missing number, the glass, and finally the daylight opening.
        While bFirstDOSash
            If iCount = 0 Then
                ' With an OS frame configured, the first pass uses its offsets and drops iCount to
                ' -1. After the increment at the end of the pass, iCount is 0 again, so the next
                ' pass draws the plain frame with zero insets. Because iCount is -1 when the layer
                ' is named, the OS frame outline goes into an Additional Detail layer.
                If Not IsNothing(m_AL("OS Frame Sill Offset")) And bFirstFixedSash Then
                    fSideSillOffset = m_AL("OS Frame Sill Offset").f
                    fSideDist = m_AL("OS Frame Side Offset").f
                    fMidSillOffset = m_AL("OS Frame Head Offset").f
                    bFirstFixedSash = False
                    iCount -= 1
                Else
                    fSideSillOffset = 0
                    fSideDist = 0
                    fMidSillOffset = 0
                End If
            ElseIf Not IsNothing(m_AL("Additional Detail " & CStr(iCount) & " Sill Offset")) Then
                fSideSillOffset = m_AL("Additional Detail " & CStr(iCount) & " Sill Offset").f
                If Not IsNothing(m_AL("Additional Detail " & CStr(iCount) & " Side Offset")) Then
                    fSideDist = m_AL("Additional Detail " & CStr(iCount) & " Side Offset").f
                End If
                fMidSillOffset = m_AL("Additional Detail " & CStr(iCount) & " Head Offset").f
            ElseIf Not bSecondFixedSash Then
                ' On the glass pass of a double hung unit, the upper glass sits above the lower
                ' glass sill offset, the lower glass height, the lower head offset and its own
                ' sill offset.
                If sOperation = "Double Hung" Then
                    fSideSillOffset = fGlassWidths(0) + dProportion + fVerticalLocs(0) + fGlassWidths(1)
                Else
                    fSideSillOffset = fGlassWidths(1)
                End If
                fSideDist = fHorizontalLocs(1)
                fMidSillOffset = fVerticalLocs(1)
                bSecondFixedSash = True
            Else
                ' The daylight pass adds the opening's own insets to the glass insets. Setting
                ' bSecondDOSash makes this the final pass.
                If sOperation = "Double Hung" Then
                    fSideSillOffset = fGlassWidths(0) + dProportion + fVerticalLocs(0) + fGlassWidths(1) + fLowerFixedOffsets(1)
                Else
                    fSideSillOffset = fGlassWidths(1) + fLowerFixedOffsets(1)
                End If
                fSideDist = fHorizontalLocs(1) + fLowerDOOffsets(1)
                fMidSillOffset = fVerticalLocs(1) + fUpperFixedOffsets(1)
                bSecondDOSash = True
            End If

            ' The daylight opening outline is filled opaque; every other outline is left unfilled.
            If bSecondDOSash Then
                oRegion = New RenderControl.Primes.DrawRegion(RenderControl.Primes.PrimeFill.Opaque)
            Else
                oRegion = New RenderControl.Primes.DrawRegion(RenderControl.Primes.PrimeFill.None)
            End If
            ' fRadHeight is the length of each straight side: the height at which a side inset by
            ' fSideDist meets the arc of radius R - fMidSillOffset, measured above the raised
            ' sill. Example: width 80, height 40, radius 50 and zero insets give sqrt(2500 - 1600)
            ' - 10 - 0 = 20. If the result is not positive, the arc crosses the sill line before
            ' reaching the sides. The Sqrt argument must not be negative.
            fRadHeight = Sqrt((fFrameRadius - fMidSillOffset) ^ 2 - (fFrameWidth / 2 - fSideDist) ^ 2) - fFrameHeightDiffFromRadius - fSideSillOffset
            ' With straight sides the outline keeps the inset width. Otherwise its width is the
            ' chord where the arc crosses the sill line. Example: width 100, height 40, radius 50
            ' and zero insets give 2 * sqrt(2500 - 100), about 97.98.
            If fRadHeight > 0 Then
                fRadWidth = fFrameWidth - 2 * fSideDist
            Else
                fRadWidth = 2 * Sqrt((fFrameRadius - fMidSillOffset) ^ 2 - (fFrameHeightDiffFromRadius + fSideSillOffset) ^ 2)
            End If

            ' The outline starts at the left end of the sill line, centred on the frame.
            fCurveStartX = fFrameWidthDiffFromStartX + fFrameWidth / 2 - fRadWidth / 2
            fCurveStartY = fFrameWidthDiffFromStartY + fSideSillOffset

            ' fAngle is where the outline leaves the arc, measured from the horizontal through the
            ' circle centre. It is the top of a side when there are straight sides (acos(40/50),
            ' about 0.64 rad, in the first example) or the sill crossing for an eyebrow
            ' (asin(10/50), about 0.20 rad, in the second). The arc is symmetric and sweeps PI - 2
            ' * fAngle.
            If fRadHeight > 0 Then
                fAngle = Acos((fFrameWidth / 2 - fSideDist) / (fFrameRadius - fMidSillOffset))
            Else
                fAngle = Asin((fFrameHeightDiffFromRadius + fSideSillOffset) / (fFrameRadius - fMidSillOffset))
            End If
            fAngle2 = PI - fAngle


            ' On the daylight pass, the lower fixed opening is a rectangle inset from the lower
            ' glass by the lower daylight offsets. The open sash opening takes the arched outline
            ' built below.
            If bSecondDOSash Then
                If sOperation = "Double Hung" Then
                    oFixedGlass.DOStartX = fFrameWidthDiffFromStartX + fHorizontalLocs(0) + fLowerDOOffsets(0)
                    oFixedGlass.DOStartY = fFrameWidthDiffFromStartY + fGlassWidths(0) + fLowerFixedOffsets(0)
                    oFixedGlass.DOWidth = fFrameWidth - 2 * fHorizontalLocs(0) - 2 * fLowerDOOffsets(0)
                    ' The lower opening's height is the lower glass height less its daylight sill
                    ' and head insets.
                    oFixedGlass.DOHeight = dProportion - fLowerFixedOffsets(0) - fUpperFixedOffsets(0)
                    ' The segments run up the left side, across the top, down the right side and
                    ' back along the bottom. The glass rectangle uses the same order.
                    oFixedGlass.DOSegments.AddLineSegment(oFixedGlass.DOStartX, oFixedGlass.DOStartY, oFixedGlass.DOStartX, oFixedGlass.DOStartY + oFixedGlass.DOHeight)
                    oFixedGlass.DOSegments.AddLineSegment(oFixedGlass.DOStartX, oFixedGlass.DOStartY + oFixedGlass.DOHeight, oFixedGlass.DOStartX + oFixedGlass.DOWidth, oFixedGlass.DOStartY + oFixedGlass.DOHeight)
                    oFixedGlass.DOSegments.AddLineSegment(oFixedGlass.DOStartX + oFixedGlass.DOWidth, oFixedGlass.DOStartY + oFixedGlass.DOHeight, oFixedGlass.DOStartX + oFixedGlass.DOWidth, oFixedGlass.DOStartY)
                    oFixedGlass.DOSegments.AddLineSegment(oFixedGlass.DOStartX + oFixedGlass.DOWidth, oFixedGlass.DOStartY, oFixedGlass.DOStartX, oFixedGlass.DOStartY)
                End If
                oOpenGlass.DOStartX = fCurveStartX
                oOpenGlass.DOStartY = fCurveStartY
                oOpenGlass.DOWidth = fRadWidth
                If sOperation = "Double Hung" Then
                    ' The open sash height is the frame height less everything stacked below and
                    ' above it, so it follows the frame height rather than fRadHeight.
                    oOpenGlass.DOHeight = fFrameHeight - fGlassWidths(0) - dProportion - fVerticalLocs(0) - fGlassWidths(1) - fVerticalLocs(1) - fLowerFixedOffsets(1) - fUpperFixedOffsets(1)
                Else
                    oOpenGlass.DOHeight = fFrameHeight - fGlassWidths(1) - fVerticalLocs(1) - fLowerFixedOffsets(1) - fUpperFixedOffsets(1)
                End If
            ElseIf bSecondFixedSash Then
                ' On the glass pass, this sets the lower rectangle's position and size along with
                ' the upper sash's bounding box.
                If sOperation = "Double Hung" Then
                    oFixedGlass.StartX = fFrameWidthDiffFromStartX + fHorizontalLocs(0)
                    oFixedGlass.StartY = fFrameWidthDiffFromStartY + fGlassWidths(0)
                    oFixedGlass.Width = fFrameWidth - 2 * fHorizontalLocs(0)
                    oFixedGlass.Height = dProportion
                    oFixedGlass.GlassShape = WindowTypes.Rectangle
                    oFixedGlass.GlassSegments.AddLineSegment(oFixedGlass.StartX, oFixedGlass.StartY, oFixedGlass.StartX, oFixedGlass.StartY + oFixedGlass.Height)
                    oFixedGlass.GlassSegments.AddLineSegment(oFixedGlass.StartX, oFixedGlass.StartY + oFixedGlass.Height, oFixedGlass.StartX + oFixedGlass.Width, oFixedGlass.StartY + oFixedGlass.Height)
                    oFixedGlass.GlassSegments.AddLineSegment(oFixedGlass.StartX + oFixedGlass.Width, oFixedGlass.StartY + oFixedGlass.Height, oFixedGlass.StartX + oFixedGlass.Width, oFixedGlass.StartY)
                    oFixedGlass.GlassSegments.AddLineSegment(oFixedGlass.StartX + oFixedGlass.Width, oFixedGlass.StartY, oFixedGlass.StartX, oFixedGlass.StartY)
                End If
                oOpenGlass.StartX = fCurveStartX
                oOpenGlass.StartY = fCurveStartY
                oOpenGlass.Width = fRadWidth
                If sOperation = "Double Hung" Then
                    oOpenGlass.Height = fFrameHeight - fGlassWidths(0) - dProportion - fVerticalLocs(0) - fGlassWidths(1) - fVerticalLocs(1)
                Else
                    oOpenGlass.Height = fFrameHeight - fGlassWidths(1) - fVerticalLocs(1)
                End If
                ' The shape uses the same fRadHeight test as the geometry: straight sides give
                ' ArchFixed_Single, and a sill crossing gives Eyebrow.
                If fRadHeight > 0 Then
                    oOpenGlass.GlassShape = WindowTypes.ArchFixed_Single
                Else
                    oOpenGlass.GlassShape = WindowTypes.Eyebrow
                End If
            End If
            ' The left side, the arc, the right side and the sill line are added to the region in
            ' that order. They are copied as segments into the open glass only on the glass or
            ' daylight pass; earlier passes only draw. Both sides are skipped for an eyebrow.
            If fRadHeight > 0 Then
                oRegion.AddLine(fCurveStartX, fCurveStartY, fCurveStartX, fCurveStartY + fRadHeight)
                If bSecondDOSash Then
                    oOpenGlass.DOSegments.AddLineSegment(fCurveStartX, fCurveStartY, fCurveStartX, fCurveStartY + fRadHeight)
                ElseIf bSecondFixedSash Then
                    oOpenGlass.GlassSegments.AddLineSegment(fCurveStartX, fCurveStartY, fCurveStartX, fCurveStartY + fRadHeight)
                End If
            End If
            ' The arc is centred horizontally on the frame and fFrameHeightDiffFromRadius below
            ' StartY, with the radius reduced by the head inset.
            oRegion.AddArc(fFrameWidthDiffFromStartX + fFrameWidth / 2, fFrameWidthDiffFromStartY - fFrameHeightDiffFromRadius, fFrameRadius - fMidSillOffset, fAngle, fAngle2 - fAngle)
            If bSecondDOSash Then
                oOpenGlass.DOSegments.AddRadiusSegment(fFrameRadius - fMidSillOffset, fFrameWidthDiffFromStartX + fFrameWidth / 2, fFrameWidthDiffFromStartY - fFrameHeightDiffFromRadius, fAngle, fAngle2 - fAngle)
            ElseIf bSecondFixedSash Then
                oOpenGlass.GlassSegments.AddRadiusSegment(fFrameRadius - fMidSillOffset, fFrameWidthDiffFromStartX + fFrameWidth / 2, fFrameWidthDiffFromStartY - fFrameHeightDiffFromRadius, fAngle, fAngle2 - fAngle)
            End If
            If fRadHeight > 0 Then
                oRegion.AddLine(fCurveStartX + fRadWidth, fCurveStartY + fRadHeight, fCurveStartX + fRadWidth, fCurveStartY)
                If bSecondDOSash Then
                    oOpenGlass.DOSegments.AddLineSegment(fCurveStartX + fRadWidth, fCurveStartY + fRadHeight, fCurveStartX + fRadWidth, fCurveStartY)
                ElseIf bSecondFixedSash Then
                    oOpenGlass.GlassSegments.AddLineSegment(fCurveStartX + fRadWidth, fCurveStartY + fRadHeight, fCurveStartX + fRadWidth, fCurveStartY)
                End If
            End If
            oRegion.AddLine(fCurveStartX + fRadWidth, fCurveStartY, fCurveStartX, fCurveStartY)
            If bSecondDOSash Then
                oOpenGlass.DOSegments.AddLineSegment(fCurveStartX + fRadWidth, fCurveStartY, fCurveStartX, fCurveStartY)
            ElseIf bSecondFixedSash Then
                oOpenGlass.GlassSegments.AddLineSegment(fCurveStartX + fRadWidth, fCurveStartY, fCurveStartX, fCurveStartY)
            End If

            ' The pass at iCount 0 is named Outside Frame, and the glass and daylight passes are
            ' named for themselves. Every other pass, including the OS frame pass at iCount -1, is
            ' named Additional Detail.
            If iCount = 0 Then
                sLayerName = "Outside Frame"
            ElseIf bSecondFixedSash Then
                If bSecondDOSash Then
                    sLayerName = "Daylight Opening"
                Else
                    sLayerName = "Glass"
                End If
            Else
                sLayerName = "Additional Detail"
            End If
            Dim oLC As New RenderControl.Primes.LayerContainer(sLayerName)
            oLC.AddPrime(oRegion)

            ' For double hung units, the lower sash rectangle is copied from the fixed glass
            ' segments into the same layer as a second region. It is opaque on the daylight pass
            ' and unfilled on the glass pass, and earlier passes add none.
            If sOperation = "Double Hung" Then
                If bSecondDOSash Then
                    oRegion = New RenderControl.Primes.DrawRegion(RenderControl.Primes.PrimeFill.Opaque)
                    For Each oLine As LineSegment In oFixedGlass.DOSegments
                        oRegion.AddLine(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
                    Next
                    oLC.AddPrime(oRegion)

                ElseIf bSecondFixedSash Then
                    oRegion = New RenderControl.Primes.DrawRegion(RenderControl.Primes.PrimeFill.None)
                    For Each oLine As LineSegment In oFixedGlass.GlassSegments
                        oRegion.AddLine(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
                    Next
                    oLC.AddPrime(oRegion)
                End If

                ' When the next numbered detail has a Type key, a white line is drawn across this
                ' outline's width at the top of the lower daylight opening. That height is the
                ' lower glass start plus dProportion, less the lower daylight head inset.
                ' fCurveStartY is overwritten here, but the next pass recomputes it.
                If Not IsNothing(m_AL("Additional Detail " & CStr(iCount + 1) & " Type")) Then
                    fCurveStartY = fFrameWidthDiffFromStartY + fGlassWidths(0) + dProportion - fUpperFixedOffsets(0)
                    oLC.AddPrime(New RenderControl.Primes.DrawLine(fCurveStartX, fCurveStartY, fCurveStartX + fRadWidth, fCurveStartY, 0, Color.White, 0))
                End If
            End If

            oALLayers.Add(oLC)

            ' Only the daylight pass ends the loop. Newly created Glass objects are appended at
            ' that point, fixed before open, which gives the glass(0) and glass(1) order expected
            ' on reuse.
            iCount += 1
            If bSecondDOSash Then
                bFirstDOSash = False
                If bCreatingGlass Then
                    If sOperation = "Double Hung" Then
                        DirectCast(glass, System.Collections.ArrayList).Add(oFixedGlass)
                    End If
                    DirectCast(glass, System.Collections.ArrayList).Add(oOpenGlass)
                End If
            End If
        End While
        ' These hold the three points of the opening indicator: x values in fUpperWidths and y
        ' values in fLowerWidths, taken from the daylight pass, the last one run. The letters are
        ' tested in the order L, R, A, H, so the first match wins.
        fLowerWidths = New Single(2) {}
        fUpperWidths = New Single(2) {}

        If sOperation <> "Double Hung" Then
            If InStr(sOperation, "L") > 0 Then
                ' For L, the line runs from the right end of the sill to the left side at half the
                ' straight side height, then back to the top of the right side. R is the mirror
                ' image.
                fUpperWidths(0) = fCurveStartX + fRadWidth
                fLowerWidths(0) = fCurveStartY
                fUpperWidths(1) = fCurveStartX
                fLowerWidths(1) = fCurveStartY + fRadHeight / 2
                fUpperWidths(2) = fCurveStartX + fRadWidth
                fLowerWidths(2) = fCurveStartY + fRadHeight
            ElseIf InStr(sOperation, "R") > 0 Then
                fUpperWidths(0) = fCurveStartX
                fLowerWidths(0) = fCurveStartY
                fUpperWidths(1) = fCurveStartX + fRadWidth
                fLowerWidths(1) = fCurveStartY + fRadHeight / 2
                fUpperWidths(2) = fCurveStartX
                fLowerWidths(2) = fCurveStartY + fRadHeight
            ElseIf InStr(sOperation, "A") > 0 Then
                fUpperWidths(0) = fCurveStartX
                fLowerWidths(0) = fCurveStartY
                fUpperWidths(1) = fCurveStartX + fRadWidth / 2
                ' For A, the apex is the top of the arc: the frame top less the last pass's head
                ' inset.
                fLowerWidths(1) = fFrameWidthDiffFromStartY + fFrameHeight - fMidSillOffset
                fUpperWidths(2) = fCurveStartX + fRadWidth
                fLowerWidths(2) = fCurveStartY
            ElseIf InStr(sOperation, "H") > 0 Then
                ' For H, the lines run from the tops of both sides down to the middle of the sill
                ' line.
                fUpperWidths(0) = fCurveStartX
                fLowerWidths(0) = fCurveStartY + fRadHeight
                fUpperWidths(1) = fCurveStartX + fRadWidth / 2
                fLowerWidths(1) = fCurveStartY
                fUpperWidths(2) = fCurveStartX + fRadWidth
                fLowerWidths(2) = fCurveStartY + fRadHeight
            End If
        End If

        ' The arrays start at zero, so double hung units and operations with none of the letters
        ' leave the first x at 0 and get no Operation layer.
        If fUpperWidths(0) > 0 Then
            Dim oLC As New RenderControl.Primes.LayerContainer("Operation")
            ' Two white Exterior-style lines join point 0 to point 1 and point 1 to point 2.
            oLC.AddPrime(New RenderControl.Primes.DrawLine(fUpperWidths(0), fLowerWidths(0), fUpperWidths(1), fLowerWidths(1), 0, Color.White, RenderControl.Primes.LineStyles.Exterior))
            oLC.AddPrime(New RenderControl.Primes.DrawLine(fUpperWidths(1), fLowerWidths(1), fUpperWidths(2), fLowerWidths(2), 0, Color.White, RenderControl.Primes.LineStyles.Exterior))
            oALLayers.Add(oLC)
        End If

        ' The layers have already been added to oALLayers, and the list returned here is the empty
        ' one created at the start.
        Return aReturn

    End Function


End Class
