' Turns the named parameter elements of a four-opening frame into render layers and glass records.
' DrawMeLayers reads the frame size and the per-opening offsets, lays out four glass rectangles
' from left to right with a daylight rectangle inside each, and fills the glass list. It appends
' frame, detail, glass, daylight, pattern-image and operation layers to the caller's list in that
' order. When the "Is Commodity" flag is set, it instead builds four panel outlines as segment
' loops and passes each loop through CalcCompLengths, which uses GetSettings, GetConnectionLoc,
' Fillet and the offset helpers to pull every corner inward by the panel prefit. GetAngle returns
' radians measured from the positive x axis toward positive y, in the range 0 up to 2π, and the
' arc, offset and intersection helpers build on that convention.
Imports System
Imports System.Math
Imports WeltaRia.Cores
Imports WindowClassLibrary
Imports DorroTo
Imports RenderControl = DorroTo.RenderControl
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes

''' <summary>
''' Keeps no fields of its own, so each DrawMeLayers call recomputes the whole layout from the
''' parameter elements. The nested enums and structures at the end carry segment and joint data
''' between the private geometry functions here.
''' </summary>
Public Class QuadDoor
    Inherits Parametric
    'Translates the Parameteric into renderable Primes
    Public Overrides Function DrawMeLayers(ByRef oALLayers As Collections.ArrayList) As Collections.ArrayList
        Dim TColl As New Collections.ArrayList
        Dim IDo_Glass As Glass
        Dim LayerCollection, OpLayerCollection As RenderControl.Primes.LayerContainer
        Dim DrawRegen As RenderControl.Primes.DrawRegion
        Dim TempString, OperationType As String
        Dim Detail As Integer
        Dim FrameWidth, FrameHeight As Single
        Dim FrameStartX, FrameStartY As Single
        Dim StartX, StartY, EndX, EndY As Single
        Dim DayStartX, DayStartY, DayEndX, DayEndY As Single
        Dim i As Integer
        Dim OpeningIndex As Integer
        ' One slot per opening, with index 0 at the left through index 3 at the right. The slots
        ' hold the glass rectangle corners: start is the lower x and y, and end is the upper x and
        ' y.
        Dim OpStartX(3), OpStartY(3), OpEndX(3), OpEndY(3) As Single
        Dim GBarWidth As Single
        ' Daylight rectangles, one per opening, each derived from its glass rectangle by an inset.
        Dim DOStartX(3), DOStartY(3), DOEndX(3), DOEndY(3) As Single
        ' Per-opening insets of the daylight rectangle from its glass. In every one of these
        ' arrays, the Side entry applies to the opening's left edge and the Interlock entry to its
        ' right edge. That is why the keys read for slots 2 and 3 are swapped relative to slots 0
        ' and 1.
        Dim DOSideO(3), DOHeadO(3), DOSillO(3), DOInterlockO(3) As Single
        ' Glass offsets from the frame edge, or from the gap next to a neighbouring opening, with
        ' Side on the left and Interlock on the right as above. All of them stay zero in the
        ' commodity case.
        Dim GlassSideO(3), GlassHeadO(3), GlassSillO(3), GlassInterlockO(3) As Single
        ' The three extra widths are all set equal to GlassWidth below, so the four openings
        ' always come out the same width.
        Dim GlassWidth, LeftCenterGlassWidth, RightCenterGlassWidth, RightGlassWidth As Single
        Dim StileWidth As Single
        ' True means fresh Glass objects are created and appended to a list that was just emptied.
        ' False means the existing list already holds the expected count, and its items are
        ' cleared and refilled in place.
        Dim UseSameGlass As Boolean
        ' GlassNumWide is the expected glass count for a commodity item. GlassLayerCount walks the
        ' existing list when commodity panels reuse their glass records.
        Dim GlassNumWide, GlassLayerCount As Integer

        'Defaults
        GlassLayerCount = 0
        GlassNumWide = 0

        'Check to see if the object is a commodity
        Dim IsCommodity As Boolean = False

        'Get the Astragal Width for the Insert (only used if object is a commodity)
        If Not CType(m_AL("Astragal Thickness"), ParaElement) Is Nothing Then
            ' The "Astragal Thickness" value is used only in the commodity panel positions, where
            ' it is the gap added between successive panels.
            GBarWidth = CType(m_AL("Astragal Thickness"), ParaElement).f
        End If

        ' A missing "Is Commodity" element leaves the flag False. "Glass Num Wide" is read only
        ' when the flag is set, so it must exist in that case.
        If Not CType(m_AL("Is Commodity"), ParaElement) Is Nothing Then IsCommodity = CBool(CType(m_AL("Is Commodity"), ParaElement).sB)
        If IsCommodity Then GlassNumWide = CInt(CType(m_AL("Glass Num Wide"), ParaElement).f)

        'Were done with the default glass
        If GlassNumWide = glass.Count Then
            If glass.Count = 0 Then
                glass = New GlassList
                UseSameGlass = True
            Else
                UseSameGlass = False
            End If
        Else
            glass = New GlassList
            UseSameGlass = True
        End If

        'Get the Width and Height
        FrameWidth = CType(m_AL("Frame Width"), ParaElement).f
        FrameHeight = CType(m_AL("Frame Height"), ParaElement).f

        'Get the Operation
        If Not CType(m_AL("Operation"), ParaElement) Is Nothing Then
            OperationType = CType(m_AL("Operation"), ParaElement).sB
        Else
            OperationType = "XOOX"
        End If

        'Get the Start of the Frame
        FrameStartX = CType(m_AL("StartX"), ParaElement).f
        FrameStartY = CType(m_AL("StartY"), ParaElement).f

        'Get the Glass and Daylight Opening offsets
        If Not IsCommodity Then
            ' Slot 0, the leftmost opening, uses the Fixed keys: its side offset sits on the frame
            ' edge and its interlock offset faces opening 1.
            GlassSillO(0) = CType(m_AL("Glass Fixed Sill Offset"), ParaElement).f
            GlassSideO(0) = CType(m_AL("Glass Fixed Side Offset"), ParaElement).f
            GlassInterlockO(0) = CType(m_AL("Glass Fixed Interlock Offset"), ParaElement).f
            GlassHeadO(0) = CType(m_AL("Glass Fixed Head Offset"), ParaElement).f
            DOSillO(0) = CType(m_AL("Daylight Opening Fixed Sill Offset from Glass"), ParaElement).f
            DOSideO(0) = CType(m_AL("Daylight Opening Fixed Side Offset from Glass"), ParaElement).f
            DOInterlockO(0) = CType(m_AL("Daylight Opening Fixed Interlock Offset from Glass"), ParaElement).f
            DOHeadO(0) = CType(m_AL("Daylight Opening Fixed Head Offset from Glass"), ParaElement).f
            ' Slot 1 uses the Operating keys: its left edge takes the Interlock value, and its
            ' right edge, toward the centre, takes the Astragal value.
            GlassSillO(1) = CType(m_AL("Glass Operating Sill Offset"), ParaElement).f
            GlassSideO(1) = CType(m_AL("Glass Operating Interlock Offset"), ParaElement).f
            GlassInterlockO(1) = CType(m_AL("Glass Operating Astragal Offset"), ParaElement).f
            GlassHeadO(1) = CType(m_AL("Glass Operating Head Offset"), ParaElement).f
            DOSillO(1) = CType(m_AL("Daylight Opening Operating Sill Offset from Glass"), ParaElement).f
            DOSideO(1) = CType(m_AL("Daylight Opening Operating Interlock Offset from Glass"), ParaElement).f
            DOInterlockO(1) = CType(m_AL("Daylight Opening Operating Astragal Offset from Glass"), ParaElement).f
            DOHeadO(1) = CType(m_AL("Daylight Opening Operating Head Offset from Glass"), ParaElement).f
            ' Slot 2 mirrors slot 1, so the Astragal value lands on its left edge toward the
            ' centre and the Interlock value on its right edge.
            GlassSillO(2) = CType(m_AL("Glass Operating Sill Offset"), ParaElement).f
            GlassSideO(2) = CType(m_AL("Glass Operating Astragal Offset"), ParaElement).f
            GlassInterlockO(2) = CType(m_AL("Glass Operating Interlock Offset"), ParaElement).f
            GlassHeadO(2) = CType(m_AL("Glass Operating Head Offset"), ParaElement).f
            DOSillO(2) = CType(m_AL("Daylight Opening Operating Sill Offset from Glass"), ParaElement).f
            DOSideO(2) = CType(m_AL("Daylight Opening Operating Astragal Offset from Glass"), ParaElement).f
            DOInterlockO(2) = CType(m_AL("Daylight Opening Operating Interlock Offset from Glass"), ParaElement).f
            DOHeadO(2) = CType(m_AL("Daylight Opening Operating Head Offset from Glass"), ParaElement).f
            ' Slot 3 mirrors slot 0: the Fixed Interlock value faces opening 2, and the Fixed Side
            ' value lies on the right frame edge.
            GlassSillO(3) = CType(m_AL("Glass Fixed Sill Offset"), ParaElement).f
            GlassSideO(3) = CType(m_AL("Glass Fixed Interlock Offset"), ParaElement).f
            GlassInterlockO(3) = CType(m_AL("Glass Fixed Side Offset"), ParaElement).f
            GlassHeadO(3) = CType(m_AL("Glass Fixed Head Offset"), ParaElement).f
            DOSillO(3) = CType(m_AL("Daylight Opening Fixed Sill Offset from Glass"), ParaElement).f
            DOSideO(3) = CType(m_AL("Daylight Opening Fixed Interlock Offset from Glass"), ParaElement).f
            DOInterlockO(3) = CType(m_AL("Daylight Opening Fixed Side Offset from Glass"), ParaElement).f
            DOHeadO(3) = CType(m_AL("Daylight Opening Fixed Head Offset from Glass"), ParaElement).f
        End If

        'Divide the remaining width evenly among the four openings
        GlassWidth = (FrameWidth - GlassSideO(0) - GlassInterlockO(0) - GlassSideO(1) - GlassInterlockO(1) - GlassSideO(2) - GlassInterlockO(2) - GlassSideO(3) - GlassInterlockO(3)) / 4
        LeftCenterGlassWidth = GlassWidth
        RightCenterGlassWidth = GlassWidth
        RightGlassWidth = GlassWidth

        'Calculate the Glass Openings from left to right
        OpStartX(0) = FrameStartX + GlassSideO(0)
        ' Each opening's bottom sits its sill offset above FrameStartY, and its top sits its head
        ' offset below the frame top, so fixed and operating openings may differ in height.
        OpStartY(0) = FrameStartY + GlassSillO(0)
        OpEndX(0) = OpStartX(0) + GlassWidth
        OpEndY(0) = FrameStartY + FrameHeight - GlassHeadO(0)
        OpStartX(1) = OpEndX(0) + GlassInterlockO(0) + GlassSideO(1)
        OpStartY(1) = FrameStartY + GlassSillO(1)
        OpEndX(1) = OpStartX(1) + LeftCenterGlassWidth
        OpEndY(1) = FrameStartY + FrameHeight - GlassHeadO(1)
        OpStartX(2) = OpEndX(1) + GlassInterlockO(1) + GlassSideO(2)
        OpStartY(2) = FrameStartY + GlassSillO(2)
        OpEndX(2) = OpStartX(2) + RightCenterGlassWidth
        OpEndY(2) = FrameStartY + FrameHeight - GlassHeadO(2)
        ' The last opening is anchored to the right frame edge instead of being chained, here 120
        ' − 1 − 28 = 91 to 119. Because GlassWidth already accounts for every offset, the chained
        ' route would give the same 91 when the arithmetic is exact.
        OpStartX(3) = FrameStartX + FrameWidth - GlassInterlockO(3) - RightGlassWidth
        OpStartY(3) = FrameStartY + GlassSillO(3)
        OpEndX(3) = FrameStartX + FrameWidth - GlassInterlockO(3)
        OpEndY(3) = FrameStartY + FrameHeight - GlassHeadO(3)

        'The Daylight Openings lie inside the Glass
        For i = 0 To UBound(OpStartX)
            DOStartX(i) = OpStartX(i) + DOSideO(i)
            DOStartY(i) = OpStartY(i) + DOSillO(i)
            DOEndX(i) = OpEndX(i) - DOInterlockO(i)
            DOEndY(i) = OpEndY(i) - DOHeadO(i)
        Next

        'Set the backgound of the Door
        OpLayerCollection = New RenderControl.Primes.LayerContainer("Outside Of Frame")
        DrawRegen = DrawRectangleRegen(RenderControl.Primes.PrimeFill.None, FrameStartX, FrameStartY, FrameWidth, FrameHeight)
        OpLayerCollection.AddPrime(DrawRegen)
        oALLayers.Add(OpLayerCollection)

        'Set the Jamb
        OpLayerCollection = New RenderControl.Primes.LayerContainer("Inside Of Frame")
        Detail = 1
        Do While Not IsNothing(CType(m_AL("Additional Detail " & Detail & " Type"), ParaElement))
            'Check to see if it is the Frame
            If InStr(CType(m_AL("Additional Detail " & Detail & " Type"), ParaElement).sB, "Frame") > 0 Then
                ' The frame detail rectangle is inset by the same side offset on the left and
                ' right, by the sill offset at the bottom, and by the head offset at the top. It
                ' also leaves StartY and EndY set, and the line details that follow may reuse
                ' them.
                StartX = FrameStartX + CType(m_AL("Additional Detail " & Detail & " Side Offset"), ParaElement).f
                StartY = FrameStartY + CType(m_AL("Additional Detail " & Detail & " Sill Offset"), ParaElement).f
                EndX = FrameStartX + FrameWidth - CType(m_AL("Additional Detail " & Detail & " Side Offset"), ParaElement).f
                EndY = FrameStartY + FrameHeight - CType(m_AL("Additional Detail " & Detail & " Head Offset"), ParaElement).f
                OpLayerCollection.AddPrime(DrawRectangleRegen(RenderControl.Primes.PrimeFill.None, StartX, StartY, EndX - StartX, EndY - StartY))
            ElseIf InStr(CType(m_AL("Additional Detail " & Detail & " Type"), ParaElement).sB, "Daylight") > 0 Then
                Dim Opening As Integer
                'Get which opening were working with
                For Opening = 1 To 4
                    If InStr(CType(m_AL("Additional Detail " & Detail & " Type"), ParaElement).sB, CStr(Opening)) > 0 Then
                        'Pass the Opening
                        OpeningIndex = Opening - 1
                        Exit For
                    End If
                Next
                ' Unlike the frame detail, this rectangle grows outward from the daylight opening.
                ' With DOStartX 3, DOEndX 27 and a side offset of 0.5, it spans 2.5 to 27.5.
                DayStartX = DOStartX(OpeningIndex) - CType(m_AL("Additional Detail " & Detail & " Side Offset"), ParaElement).f
                DayStartY = DOStartY(OpeningIndex) - CType(m_AL("Additional Detail " & Detail & " Sill Offset"), ParaElement).f
                DayEndX = DOEndX(OpeningIndex) + CType(m_AL("Additional Detail " & Detail & " Side Offset"), ParaElement).f
                DayEndY = DOEndY(OpeningIndex) + CType(m_AL("Additional Detail " & Detail & " Head Offset"), ParaElement).f
                OpLayerCollection.AddPrime(DrawRectangleRegen(RenderControl.Primes.PrimeFill.None, DayStartX, DayStartY, DayEndX - DayStartX, DayEndY - DayStartY))
            ElseIf InStr(CType(m_AL("Additional Detail " & Detail & " Type"), ParaElement).sB, "Interlock") > 0 Then
                ' StartY is still zero unless an earlier frame detail set it, so without a
                ' positive value the line spans the full frame height. After a frame detail with a
                ' positive bottom, the line reuses that detail's vertical extent.
                If Not StartY > 0 Then
                    StartY = FrameStartY
                    EndY = StartY + FrameHeight
                End If
                'We Are to the right of the top door!
                If InStr(CType(m_AL("Additional Detail " & Detail & " Type"), ParaElement).sB, "1") > 0 Then
                    StartX = DOStartX(1) - CType(m_AL("Additional Detail " & Detail & " Interlock Offset from Operating"), ParaElement).f
                Else
                    StartX = DOEndX(2) + CType(m_AL("Additional Detail " & Detail & " Interlock Offset from Operating"), ParaElement).f
                End If
                ' Interlock and astragal details are drawn as white solid lines rather than
                ' regions.
                OpLayerCollection.AddPrime(New RenderControl.Primes.DrawLine(StartX, StartY, StartX, EndY, 0, System.Drawing.Color.White, RenderControl.Primes.LineType.Solid))
            Else
                'Astragals
                If Not StartY > 0 Then
                    StartY = FrameStartY
                    EndY = StartY + FrameHeight
                End If
                ' The second line mirrors the first about the frame centre, FrameStartX +
                ' FrameWidth / 2. With FrameStartX 0, width 120 and offset 1, the pair lands at 59
                ' and 61.
                StartX = FrameStartX + FrameWidth / 2 - CType(m_AL("Additional Detail " & Detail & " Astragal Offset from Center"), ParaElement).f
                OpLayerCollection.AddPrime(New RenderControl.Primes.DrawLine(StartX, StartY, StartX, EndY, 0, System.Drawing.Color.White, RenderControl.Primes.LineType.Solid))
                OpLayerCollection.AddPrime(New RenderControl.Primes.DrawLine(2 * FrameStartX + FrameWidth - StartX, StartY, 2 * FrameStartX + FrameWidth - StartX, EndY, 0, System.Drawing.Color.White, RenderControl.Primes.LineType.Solid))
            End If
            Detail += 1
        Loop
        ' The container was created just before the loop, so this check always passes, and the
        ' layer is added even when no details exist.
        If Not OpLayerCollection Is Nothing Then oALLayers.Add(OpLayerCollection)

        'Create the layercontainers
        LayerCollection = New RenderControl.Primes.LayerContainer("Glass")
        OpLayerCollection = New RenderControl.Primes.LayerContainer("Daylight Opening")

        ' Each of the four openings gets an unfilled glass outline, a solid daylight region, and a
        ' Glass record describing both.
        If Not IsCommodity Then
            'Let's get something going
            For i = 0 To UBound(OpStartX)

                'Create the Layers
                LayerCollection.AddPrime(DrawRectangleRegen(RenderControl.Primes.PrimeFill.None, OpStartX(i), OpStartY(i), OpEndX(i) - OpStartX(i), OpEndY(i) - OpStartY(i)))
                ' The glass outline is unfilled while the daylight region is solid, so each
                ' daylight opening shows as a filled area inside its glass outline.
                OpLayerCollection.AddPrime(DrawRectangleRegen(RenderControl.Primes.PrimeFill.Solid, DOStartX(i), DOStartY(i), DOEndX(i) - DOStartX(i), DOEndY(i) - DOStartY(i)))

                ' When the list was kept, the existing glass entry at the same index is reused;
                ' otherwise a new record is started.
                If UseSameGlass Then
                    IDo_Glass = New Glass
                Else
                    IDo_Glass = CType(glass.Item(i), Glass)
                End If

                'Get rid of any primes
                IDo_Glass.oPC.ClearPrimes()
                IDo_Glass.GlassSegments.Clear()
                IDo_Glass.DOSegments.Clear()

                'We'll make the glass into a rectangle for now
                IDo_Glass.GlassShape = WeltaRia.WindowTypes.Rectangle
                IDo_Glass.StartX = OpStartX(i)
                IDo_Glass.StartY = OpStartY(i)

                ' Width and height are plain corner differences, so they turn negative if the
                ' offsets exceed the frame size.
                IDo_Glass.Width = OpEndX(i) - OpStartX(i)
                IDo_Glass.Height = OpEndY(i) - OpStartY(i)

                IDo_Glass.GlassSegments.AddLineSegment(OpStartX(i), OpStartY(i), OpStartX(i), OpEndY(i))
                IDo_Glass.GlassSegments.AddLineSegment(OpStartX(i), OpEndY(i), OpEndX(i), OpEndY(i))
                IDo_Glass.GlassSegments.AddLineSegment(OpEndX(i), OpEndY(i), OpEndX(i), OpStartY(i))
                IDo_Glass.GlassSegments.AddLineSegment(OpEndX(i), OpStartY(i), OpStartX(i), OpStartY(i))
                'Assign the values of the Daylight Opening
                IDo_Glass.DOStartX = DOStartX(i)
                IDo_Glass.DOStartY = DOStartY(i)
                IDo_Glass.DOWidth = DOEndX(i) - DOStartX(i)
                IDo_Glass.DOHeight = DOEndY(i) - DOStartY(i)

                IDo_Glass.DOSegments.AddLineSegment(DOStartX(i), DOStartY(i), DOStartX(i), DOEndY(i))
                IDo_Glass.DOSegments.AddLineSegment(DOStartX(i), DOEndY(i), DOEndX(i), DOEndY(i))
                IDo_Glass.DOSegments.AddLineSegment(DOEndX(i), DOEndY(i), DOEndX(i), DOStartY(i))
                IDo_Glass.DOSegments.AddLineSegment(DOEndX(i), DOStartY(i), DOStartX(i), DOStartY(i))

                'Add the Glass to the Collection
                If UseSameGlass Then glass.Add(IDo_Glass)
            Next
        End If
        ' LayerCollection is never Nothing at this point, so both layers are always appended, and
        ' they stay empty for a commodity item.
        If Not LayerCollection Is Nothing Then
            oALLayers.Add(LayerCollection)
            oALLayers.Add(OpLayerCollection)
        End If

        Dim StileRail() As StileRail
        Dim StartIndex As Integer
        Dim PanelWidth, PanelHeight, GlassTrim As Single
        Dim GlassDim As String
        Dim CS As CompSettings
        Dim Angle As Double

        ' Builds four panels, each as a loop of segments, trims each loop inward by the panel
        ' prefit, and turns the result into a glass record, a "Glass n" layer and a "Daylight
        ' Opening" layer.
        If IsCommodity Then
            ' Starts with one element; it grows to StartIndex elements below.
            ReDim StileRail(0)

            'Get the information from Para
            StartIndex = 4
            PanelWidth = CSng(CType(m_AL("Panel Width"), ParaElement).f)
            PanelHeight = CSng(CType(m_AL("Panel Height"), ParaElement).f)
            StileWidth = CSng(CType(m_AL("Stile Width"), ParaElement).f)
            GlassDim = CType(m_AL("Glass Shape"), ParaElement).sB
            ' StartX is multiplied by StartIndex here, and every position below is divided by
            ' StartIndex. FrameStartX therefore comes through unscaled, while the stile, gap and
            ' panel widths are scaled down by four.
            StartX = FrameStartX * StartIndex
            ' Panels run from StartY - PanelHeight up to StartY, and StartY is 9 below the frame
            ' top, FrameStartY + FrameHeight. FrameStartY 0, FrameHeight 80 with PanelHeight 30
            ' gives 41 to 71.
            StartY = FrameStartY + FrameHeight - 9

            Dim StileDeduct, j As Integer
            StileDeduct = 0
            'Allocate the needed space in the stilerails to make ourselves more efficient
            ReDim Preserve StileRail(UBound(StileRail) + StartIndex - 1)
            'Create the right startx and y
            For i = 1 To StartIndex
                ' Panel i starts after i − 1 gaps, 2i − 1 stiles and i − 1 panel widths, all
                ' divided by four, and ends a quarter panel width later. Because that span is only
                ' PanelWidth / 4, StileDeduct adds the rounded difference back, half on each side.
                ' With FrameStartX 0, StileWidth 4 and PanelWidth 30, panel 1 first spans 1 to
                ' 8.5. StileDeduct = CInt(22.5) = 22 under banker's rounding, so the panel becomes
                ' −10 to 19.5, which is 29.5 wide.
                If i = 1 Then
                    StileRail(i - 1).StartX = (StartX + StileWidth) / StartIndex
                    StileRail(i - 1).EndX = (StartX + StileWidth + PanelWidth) / StartIndex

                    'Fix it
                    StileDeduct = CInt(PanelWidth - (StileRail(i - 1).EndX - StileRail(i - 1).StartX))
                    StileRail(i - 1).StartX -= CSng(StileDeduct / 2)
                    StileRail(i - 1).EndX += CSng(StileDeduct / 2)
                ElseIf i = 2 Then
                    StileRail(i - 1).StartX = (StartX + GBarWidth + StileWidth * 3 + PanelWidth) / StartIndex
                    StileRail(i - 1).EndX = (StartX + GBarWidth + StileWidth * 3 + PanelWidth * 2) / StartIndex

                    'Fix it
                    StileDeduct = CInt(PanelWidth - (StileRail(i - 1).EndX - StileRail(i - 1).StartX))
                    StileRail(i - 1).StartX -= CSng(StileDeduct / 2)
                    StileRail(i - 1).EndX += CSng(StileDeduct / 2)
                ElseIf i = 3 Then
                    StileRail(i - 1).StartX = (StartX + GBarWidth * 2 + StileWidth * 5 + PanelWidth * 2) / StartIndex
                    StileRail(i - 1).EndX = (StartX + GBarWidth * 2 + StileWidth * 5 + PanelWidth * 3) / StartIndex

                    'Fix it
                    StileDeduct = CInt(PanelWidth - (StileRail(i - 1).EndX - StileRail(i - 1).StartX))
                    StileRail(i - 1).StartX -= CSng(StileDeduct / 2)
                    StileRail(i - 1).EndX += CSng(StileDeduct / 2)
                Else
                    StileRail(i - 1).StartX = (StartX + GBarWidth * 3 + StileWidth * 7 + PanelWidth * 3) / StartIndex
                    StileRail(i - 1).EndX = (StartX + GBarWidth * 3 + StileWidth * 7 + PanelWidth * 4) / StartIndex

                    'Fix it
                    StileDeduct = CInt(PanelWidth - (StileRail(i - 1).EndX - StileRail(i - 1).StartX))
                    StileRail(i - 1).StartX -= CSng(StileDeduct / 2)
                    StileRail(i - 1).EndX += CSng(StileDeduct / 2)
                End If
                ' Every panel has the same vertical extent: PanelHeight tall, ending at StartY.
                StileRail(i - 1).StartY = StartY - PanelHeight
                StileRail(i - 1).EndY = StartY
                ' A panel wider than it is tall becomes an arc above a bottom line; otherwise it
                ' becomes a four-sided loop.
                If PanelWidth > PanelHeight Then
                    'Redim the points to 2
                    ReDim StileRail(i - 1).oSegs(1)
                    ' The arc has radius PanelWidth / 2, is centred horizontally on the panel, and
                    ' is placed PanelWidth / 2 below the panel top; it is built with the angles π
                    ' and 0. Elsewhere in this class an arc's end is read as StartAngle +
                    ' EndAngle. The radius uses PanelWidth rather than the corrected span, so the
                    ' two can differ slightly, for example 15 against half of 29.5.
                    StileRail(i - 1).oSegs(0).Seg = New RadiusSegment(PanelWidth / 2, StileRail(i - 1).StartX + (StileRail(i - 1).EndX - StileRail(i - 1).StartX) / 2, StileRail(i - 1).EndY - (PanelWidth / 2), PI, 0)
                    'Instead of a radius segment we will now have a line segment
                    StileRail(i - 1).oSegs(1).Seg = New LineSegment(StileRail(i - 1).EndX, StileRail(i - 1).StartY, StileRail(i - 1).StartX, StileRail(i - 1).StartY)
                Else
                    ' Builds four line segments in order: up the left side, across the top, down
                    ' the right side, and back along the bottom. Each segment starts where the
                    ' previous one ends, and the last closes onto the first, which CalcCompLengths
                    ' relies on when it pairs each segment with its neighbours.
                    ReDim StileRail(i - 1).oSegs(3)
                    StileRail(i - 1).oSegs(0).Seg = New LineSegment(StileRail(i - 1).StartX, StileRail(i - 1).StartY, StileRail(i - 1).StartX, StileRail(i - 1).EndY)
                    StileRail(i - 1).oSegs(1).Seg = New LineSegment(StileRail(i - 1).StartX, StileRail(i - 1).EndY, StileRail(i - 1).EndX, StileRail(i - 1).EndY)
                    StileRail(i - 1).oSegs(2).Seg = New LineSegment(StileRail(i - 1).EndX, StileRail(i - 1).EndY, StileRail(i - 1).EndX, StileRail(i - 1).StartY)
                    StileRail(i - 1).oSegs(3).Seg = New LineSegment(StileRail(i - 1).EndX, StileRail(i - 1).StartY, StileRail(i - 1).StartX, StileRail(i - 1).StartY)
                End If
            Next
            ' Panel Prefit is the amount each outline is pulled inward; its negation is stored in
            ' the O settings below.
            GlassTrim = CType(m_AL("Panel Prefit"), ParaElement).f
            For i = 1 To UBound(StileRail) + 1
                ' Each panel gets its own layer, named "Glass 1" through "Glass 4".
                LayerCollection = New RenderControl.Primes.LayerContainer("Glass " & i)

                ' Existing records are taken in list order through GlassLayerCount. Once the list
                ' runs out, or when the list was replaced, a new record is made.
                If UseSameGlass Or glass.Count <= GlassLayerCount Then
                    IDo_Glass = New Glass
                Else
                    IDo_Glass = CType(glass.Item(GlassLayerCount), Glass)
                    GlassLayerCount = GlassLayerCount + 1
                End If

                'Get rid of any primes
                IDo_Glass.oPC.ClearPrimes()
                IDo_Glass.DOSegments.Clear()
                IDo_Glass.GlassSegments.Clear()

                ' j always reaches 0 here, so the three O settings are all set to −GlassTrim. CS
                ' is declared once and only these three fields are ever assigned, so its T values
                ' stay 0 and every ConstructionType field stays 0, which is Miter.
                j = -1

                j = j + 1
                If j = 0 Then
                    CS.HeadO = -GlassTrim
                    CS.SideO = -GlassTrim
                    CS.SillO = -GlassTrim
                Else
                    CS.HeadO = -(CType(m_AL("Row " & StileRail(i).Row & " Panel Detail " & j), ParaElement).f) - GlassTrim
                    CS.SideO = -(CType(m_AL("Row " & StileRail(i).Row & " Panel Detail " & j), ParaElement).f) - GlassTrim
                    CS.SillO = -(CType(m_AL("Row " & StileRail(i).Row & " Panel Detail " & j), ParaElement).f) - GlassTrim
                End If

                'Calculate Glass Length
                StileRail(i - 1).oSegs = CalcCompLengths(StileRail(i - 1).oSegs, CS)

                'Draw the region for the rail
                Dim oPrimeFill As PrimeFill
                oPrimeFill = PrimeFill.None
                DrawRegen = New DrawRegion(oPrimeFill)
                For k = 0 To UBound(StileRail(i - 1).oSegs)
                    ' OSRadius is set only for radius segments, so a positive value marks an arc.
                    ' An arc whose trimmed radius is zero or less is drawn as a line between its
                    ' points.
                    If StileRail(i - 1).oSegs(k).OSRadius > 0 Then 'Check for an arc
                        Dim EndAngle, StartAngle As Double
                        With StileRail(i - 1).oSegs(k)
                            ' The sweep is the absolute difference between the angles of the two
                            ' trimmed end points as seen from the centre, and the arc is passed as
                            ' starting at the end point's angle. Equal angles mean a closed
                            ' circle, so a sweep of 0 becomes 2π. For example, end points at π and
                            ' 0 give a sweep of π starting at 0.
                            EndAngle = GetAngle(.RadSeg.CenterX, .RadSeg.CenterY, .EndPoint.X, .EndPoint.Y)
                            StartAngle = GetAngle(.RadSeg.CenterX, .RadSeg.CenterY, .StartPoint.X, .StartPoint.Y)
                        End With
                        If StartAngle > EndAngle Then
                            Angle = StartAngle - EndAngle
                        Else
                            Angle = EndAngle - StartAngle
                        End If
                        If Angle = 0 Then Angle = 2 * PI
                        DrawRegen.AddArc(StileRail(i - 1).oSegs(k).RadSeg.CenterX, StileRail(i - 1).oSegs(k).RadSeg.CenterY, StileRail(i - 1).oSegs(k).OSRadius, CSng(EndAngle), CSng(Angle))
                        'Add the segments to the glass
                        IDo_Glass.GlassSegments.AddRadiusSegment(StileRail(i - 1).oSegs(k).OSRadius, StileRail(i - 1).oSegs(k).RadSeg.CenterX, StileRail(i - 1).oSegs(k).RadSeg.CenterY, CSng(EndAngle), CSng(Angle))
                        IDo_Glass.DOSegments.AddRadiusSegment(StileRail(i - 1).oSegs(k).OSRadius, StileRail(i - 1).oSegs(k).RadSeg.CenterX, StileRail(i - 1).oSegs(k).RadSeg.CenterY, CSng(EndAngle), CSng(Angle))
                    Else
                        DrawRegen.AddLine(StileRail(i - 1).oSegs(k).StartPoint.X, StileRail(i - 1).oSegs(k).StartPoint.Y, StileRail(i - 1).oSegs(k).EndPoint.X, StileRail(i - 1).oSegs(k).EndPoint.Y)
                        'Add the segments to the glass
                        IDo_Glass.GlassSegments.AddLineSegment(StileRail(i - 1).oSegs(k).StartPoint.X, StileRail(i - 1).oSegs(k).StartPoint.Y, StileRail(i - 1).oSegs(k).EndPoint.X, StileRail(i - 1).oSegs(k).EndPoint.Y)
                        IDo_Glass.DOSegments.AddLineSegment(StileRail(i - 1).oSegs(k).StartPoint.X, StileRail(i - 1).oSegs(k).StartPoint.Y, StileRail(i - 1).oSegs(k).EndPoint.X, StileRail(i - 1).oSegs(k).EndPoint.Y)
                    End If
                    ' GlassDim does not change inside the loop, so every pass sets the same shape.
                    If GlassDim = "Half Round" Then
                        'The Half Round Case
                        IDo_Glass.GlassShape = WeltaRia.WindowTypes.HalfRound
                    Else
                        IDo_Glass.GlassShape = WeltaRia.WindowTypes.Rectangle
                    End If
                Next
                ' CalcCompLengths stores the overall width and height only on element 0, so the
                ' record's size is read from there. The position is the first segment's trimmed
                ' start point, which is the lower-left corner for a rectangular panel.
                IDo_Glass.StartX = StileRail(i - 1).oSegs(0).StartPoint.X
                IDo_Glass.StartY = StileRail(i - 1).oSegs(0).StartPoint.Y
                IDo_Glass.Width = StileRail(i - 1).oSegs(0).OAWidth
                ' A half-round record takes its height from the first segment's arc radius rather
                ' than from the outline height.
                If IDo_Glass.GlassShape = WeltaRia.WindowTypes.HalfRound Then
                    IDo_Glass.Height = StileRail(i - 1).oSegs(0).OSRadius
                Else
                    IDo_Glass.Height = StileRail(i - 1).oSegs(0).OAHeight
                End If
                IDo_Glass.DOStartX = StileRail(i - 1).oSegs(0).StartPoint.X
                IDo_Glass.DOStartY = StileRail(i - 1).oSegs(0).StartPoint.Y
                IDo_Glass.DOWidth = StileRail(i - 1).oSegs(0).OAWidth
                'The Half Round Case
                If IDo_Glass.GlassShape = WeltaRia.WindowTypes.HalfRound Then
                    IDo_Glass.DOHeight = StileRail(i - 1).oSegs(0).OSRadius
                Else
                    IDo_Glass.DOHeight = StileRail(i - 1).oSegs(0).OAHeight
                End If


                'Add the rail to the layer
                LayerCollection.AddPrime(DrawRegen)
                oALLayers.Add(LayerCollection)

                'Add the Glass to the Collection and Draw the DO
                If Not IDo_Glass Is Nothing Then
                    If UseSameGlass Then glass.Add(IDo_Glass)

                    'Draw the Daylight Opening
                    Dim FirstDORegen As Primes.DrawRegion
                    Dim FirstDOLayerContainer As Primes.LayerContainer
                    ' The daylight region is rebuilt from the record's daylight segments, which
                    ' here equal the glass segments. It is filled solid and placed in its own
                    ' layer after the panel's glass layer.
                    FirstDORegen = New Primes.DrawRegion(Primes.PrimeFill.Solid)
                    Dim oSeg As ISegment
                    For Each oSeg In IDo_Glass.DOSegments
                        ' Any segment that is not a line is cast to RadiusSegment and drawn as an
                        ' arc from its centre, its radius and its two angles.
                        If oSeg.SegmentType = SegmentTypes.LINE Then
                            Dim tempLS As LineSegment = CType(oSeg, LineSegment)
                            FirstDORegen.AddLine(tempLS.StartX, tempLS.StartY, tempLS.EndX, tempLS.EndY)
                        Else
                            Dim tempRS As RadiusSegment = CType(oSeg, RadiusSegment)
                            FirstDORegen.AddArc(tempRS.CenterX, tempRS.CenterY, tempRS.Radius, tempRS.StartAngle, tempRS.EndAngle)
                        End If
                    Next

                    FirstDOLayerContainer = New Primes.LayerContainer("Daylight Opening")
                    FirstDOLayerContainer.AddPrime(FirstDORegen)
                    oALLayers.Add(FirstDOLayerContainer)

                    'Destroy this Pointer
                    IDo_Glass = Nothing
                End If

            Next
        End If

        'Now that the daylight opening is drawn, lets draw the pattern images on the beastie
        For i = 0 To UBound(OpStartX)
            If Not IsNothing(CType(m_AL("Pattern Image Name"), ParaElement)) Then
                DrawRegen = New RenderControl.Primes.DrawRegion
                DrawRegen.AddLine(OpStartX(i), OpStartY(i), OpStartX(i), OpEndY(i))
                DrawRegen.AddLine(OpStartX(i), OpEndY(i), OpEndX(i), OpEndY(i))
                DrawRegen.AddLine(OpEndX(i), OpEndY(i), OpEndX(i), OpStartY(i))
                DrawRegen.AddLine(OpEndX(i), OpStartY(i), OpStartX(i), OpStartY(i))
                DrawRegen.SetImage(CType(m_AL("Pattern Image Name"), ParaElement).sB)
                LayerCollection = New RenderControl.Primes.LayerContainer
                ' Layer names follow the slot index from left to right.
                Select Case i
                    Case 0
                        LayerCollection.sLayerName = "Left Pattern Images"
                    Case 1
                        LayerCollection.sLayerName = "Left Center Pattern Images"
                    Case 2
                        LayerCollection.sLayerName = "Right Center Pattern Images"
                    Case 3
                        LayerCollection.sLayerName = "Right Pattern Images"
                End Select
                LayerCollection.AddPrime(DrawRegen)
                oALLayers.Add(LayerCollection)
            End If
        Next

        'Now lets draw the operation 
        OpLayerCollection = New RenderControl.Primes.LayerContainer("Operation")
        ' The slot index maps to a key prefix; for example, slot 1 reads "Center Left Operation".
        ' A missing key draws nothing for that opening.
        For i = 0 To 3
            If i = 0 Then
                TempString = "Left"
            ElseIf i = 1 Then
                TempString = "Center Left"
            ElseIf i = 2 Then
                TempString = "Center Right"
            Else
                TempString = "Right"
            End If
            If Not CType(m_AL(TempString & " Operation"), ParaElement) Is Nothing Then
                ' "Arrow" is tested first, so "Arrow Right" draws a right arrow, and any arrow
                ' text without "Right" points left.
                If InStr(CType(m_AL(TempString & " Operation"), ParaElement).sB, "Arrow") > 0 Then
                    If InStr(CType(m_AL(TempString & " Operation"), ParaElement).sB, "Right") > 0 Then
                        OpLayerCollection.AddPrime(DrawArrow(RenderControl.Primes.PrimeFill.Solid_Hatch, DOStartX(i), DOStartY(i), DOEndX(i) - DOStartX(i), DOEndY(i) - DOStartY(i), "Right"))
                    Else
                        OpLayerCollection.AddPrime(DrawArrow(RenderControl.Primes.PrimeFill.Solid_Hatch, DOStartX(i), DOStartY(i), DOEndX(i) - DOStartX(i), DOEndY(i) - DOStartY(i), "Left"))
                    End If
                ElseIf InStr(CType(m_AL(TempString & " Operation"), ParaElement).sB, "Left") > 0 Then
                    ' Without "Arrow", text containing "Left" draws two lines from the right
                    ' corners that meet at the middle of the left edge.
                    OpLayerCollection.AddPrime(New RenderControl.Primes.DrawLine(DOEndX(i), DOStartY(i), DOStartX(i), DOStartY(i) + (DOEndY(i) - DOStartY(i)) / 2, 0, System.Drawing.Color.White, RenderControl.Primes.LineType.Solid))
                    OpLayerCollection.AddPrime(New RenderControl.Primes.DrawLine(DOEndX(i), DOEndY(i), DOStartX(i), DOStartY(i) + (DOEndY(i) - DOStartY(i)) / 2, 0, System.Drawing.Color.White, RenderControl.Primes.LineType.Solid))
                Else
                    ' Any other text draws the mirror image: two lines from the left corners that
                    ' meet at the middle of the right edge.
                    OpLayerCollection.AddPrime(New RenderControl.Primes.DrawLine(DOStartX(i), DOStartY(i), DOEndX(i), DOStartY(i) + (DOEndY(i) - DOStartY(i)) / 2, 0, System.Drawing.Color.White, RenderControl.Primes.LineType.Solid))
                    OpLayerCollection.AddPrime(New RenderControl.Primes.DrawLine(DOStartX(i), DOEndY(i), DOEndX(i), DOStartY(i) + (DOEndY(i) - DOStartY(i)) / 2, 0, System.Drawing.Color.White, RenderControl.Primes.LineType.Solid))

                End If

            End If
        Next
        If Not OpLayerCollection Is Nothing Then oALLayers.Add(OpLayerCollection)
        Return TColl

    End Function
    ''' <summary>
    ''' Builds a region from four lines that form a closed loop: from (x, y) to (x, y + h), then to
    ''' (x + w, y + h), then to (x + w, y), and back to the start. Width and height are not checked,
    ''' so negative values trace the rectangle on the other side of the start point.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal oFill As PrimeFill, ByVal RStartX As Single, ByVal RStartY As Single, _
        ByVal RWidth As Single, ByVal RHeight As Single) As Primes.DrawRegion
        Dim tDR As Primes.DrawRegion

        tDR = New DrawRegion(oFill)
        tDR.AddLine(RStartX, RStartY, RStartX, RStartY + RHeight)
        tDR.AddLine(RStartX, RStartY + RHeight, RStartX + RWidth, RStartY + RHeight)
        tDR.AddLine(RStartX + RWidth, RStartY + RHeight, RStartX + RWidth, RStartY)
        tDR.AddLine(RStartX + RWidth, RStartY, RStartX, RStartY)
        DrawRectangleRegen = tDR
    End Function
    ''' <summary>
    ''' Builds a seven-line arrow region centred in a daylight rectangle. A Direction containing "L"
    ''' points left and anything else points right; the callers here pass "Left" or "Right".
    ''' </summary>
    Private Function DrawArrow(ByVal oFill As RenderControl.Primes.PrimeFill, ByVal DOStartX As Single, ByVal DOStartY As Single, _
        ByVal DOWidth As Single, ByVal DOHeight As Single, ByVal Direction As String) As RenderControl.Primes.DrawRegion
        Dim AHeight As Single
        Dim Width As Single
        Dim StartX As Single
        Dim StartY As Single
        Dim tDR As New RenderControl.Primes.DrawRegion(oFill)

        'ARROW START AT THE CENTER
        'TOP < TAPER < SIDE < BOTTOM
        'Center Arrow on Dimensions of the Daylight Opening
        Width = DOWidth * 0.5F
        AHeight = Width * 2 / 3
        If AHeight >= DOHeight * 0.5F Then
            AHeight = DOHeight * 0.5F
            Width = AHeight * 3 / 2
        End If
        ' StartX centres the arrow horizontally, and StartY is the vertical middle. The shape
        ' itself is drawn from Width alone: the head reaches Width / 3 either side of the middle
        ' and the shaft Width / 6. Its total height is therefore two thirds of Width, which equals
        ' AHeight in both branches above.
        StartX = DOStartX + (DOWidth - Width) / 2
        StartY = DOStartY + DOHeight / 2

        ' The tip is at StartX, the head base a third of the way along, and the shaft runs to the
        ' far end, all traced as one closed loop.
        If InStr(Direction, "L") > 0 Then
            'Point the arrow left
            tDR.AddLine(StartX, StartY, StartX + Width / 3, StartY + Width / 3)
            tDR.AddLine(StartX + Width / 3, StartY + Width / 3, StartX + Width / 3, StartY + Width / 6)
            tDR.AddLine(StartX + Width / 3, StartY + Width / 6, StartX + Width, StartY + Width / 6)
            tDR.AddLine(StartX + Width, StartY + Width / 6, StartX + Width, StartY - Width / 6)
            tDR.AddLine(StartX + Width, StartY - Width / 6, StartX + Width / 3, StartY - Width / 6)
            tDR.AddLine(StartX + Width / 3, StartY - Width / 6, StartX + Width / 3, StartY - Width / 3)
            tDR.AddLine(StartX + Width / 3, StartY - Width / 3, StartX, StartY)
        Else
            'Point the arrow right
            tDR.AddLine(StartX, StartY - Width / 6, StartX, StartY + Width / 6)
            tDR.AddLine(StartX, StartY + Width / 6, StartX + Width * 2 / 3, StartY + Width / 6)
            tDR.AddLine(StartX + Width * 2 / 3, StartY + Width / 6, StartX + Width * 2 / 3, StartY + Width / 3)
            tDR.AddLine(StartX + Width * 2 / 3, StartY + Width / 3, StartX + Width, StartY)
            tDR.AddLine(StartX + Width, StartY, StartX + Width * 2 / 3, StartY - Width / 3)
            tDR.AddLine(StartX + Width * 2 / 3, StartY - Width / 3, StartX + Width * 2 / 3, StartY - Width / 6)
            tDR.AddLine(StartX + Width * 2 / 3, StartY - Width / 6, StartX, StartY - Width / 6)
        End If
        Return tDR
    End Function
    ''' <summary>
    ''' Takes a closed loop of segments, each joined to its neighbours in array order with the last
    ''' wrapping round to the first. Returns the loop with corner angles, trimmed start and end
    ''' points, lengths and arc radii filled in, plus the overall width and height on element 0. CS
    ''' decides how far each side moves. The array is passed ByVal, but as with any array argument,
    ''' its elements are still changed in the caller's array.
    ''' </summary>
    Private Function CalcCompLengths(ByVal oSegs() As CompSegment, ByVal CS As CompSettings) As CompSegment()
        Dim i As Integer
        Dim A, B, C, AlphaA As Double
        Dim Lines(1) As LineSegment
        Dim tempP As Point
        Dim Arcs(1) As RadiusSegment
        Dim tPS As CompSegment
        Dim tAdj As CompSegment
        Dim LocationAngle As Double
        Dim tArray(1) As Single
        Dim PMnX, PMnY, PMxX, PMxY As Single
        Dim SCnt As Integer
        Dim MnX, MnY, MxX, MxY As Single
        'Figure out if it is a complex corner
        For i = 0 To UBound(oSegs)
            'Initialize the angles
            oSegs(i).StartCutAngle = -1
            oSegs(i).EndCutAngle = -1
            If oSegs(i).Seg.SegmentType = SegmentTypes.LINE Then
                oSegs(i).LineSeg = CType(oSegs(i).Seg, LineSegment)
            Else
                oSegs(i).RadSeg = CType(oSegs(i).Seg, RadiusSegment)
                ' An arc's OSRadius adds both HeadO and HeadT to its radius, while ISRadius adds
                ' only HeadO. With HeadO −0.25 and HeadT 0, both become the radius minus 0.25.
                oSegs(i).OSRadius = oSegs(i).RadSeg.Radius + CS.HeadO + CS.HeadT
                oSegs(i).ISRadius = oSegs(i).RadSeg.Radius + CS.HeadO
            End If
            ' The segment before the first one is the last one, so the loop treats the array as
            ' closed.
            If i = 0 Then
                SCnt = UBound(oSegs)
            Else
                SCnt = i - 1
            End If
            tAdj = oSegs(SCnt)
            'Check to see if the Two Segments are connected
            If oSegs(i).Seg.SegmentType = SegmentTypes.LINE And tAdj.Seg.SegmentType = SegmentTypes.LINE Then

                'Assign the variables
                Lines(0) = CType(tAdj.Seg, LineSegment)
                Lines(1) = oSegs(i).LineSeg

                'Calculate the side lengths
                A = Sqrt((Lines(0).StartX - Lines(0).EndX) ^ 2 + (Lines(0).StartY - Lines(0).EndY) ^ 2)
                B = Sqrt((Lines(1).StartX - Lines(1).EndX) ^ 2 + (Lines(1).StartY - Lines(1).EndY) ^ 2)
                C = Sqrt((Lines(0).StartX - Lines(1).EndX) ^ 2 + (Lines(0).StartY - Lines(1).EndY) ^ 2)

                'Calculate the Angles of the triangle
                AlphaA = Acos((A ^ 2 + B ^ 2 - C ^ 2) / (2 * A * B))
                'The inside Miter angle is identically the Angle the lines as to each other
                oSegs(i).StartAngle = AlphaA
                oSegs(SCnt).EndAngle = AlphaA
            ElseIf oSegs(i).Seg.SegmentType = SegmentTypes.LINE Or tAdj.Seg.SegmentType = SegmentTypes.LINE Then
                If oSegs(i).Seg.SegmentType = SegmentTypes.RADIUS Then
                    'Radius is first
                    'Assign the variables
                    Arcs(0) = CType(oSegs(i).Seg, RadiusSegment)
                    Lines(0) = CType(tAdj.Seg, LineSegment)
                Else
                    'Line is first
                    'Assign the variables
                    Arcs(0) = CType(tAdj.Seg, RadiusSegment)
                    Lines(0) = CType(oSegs(i).Seg, LineSegment)
                End If
                'This is the Line Segment
                A = Sqrt((Lines(0).StartX - Lines(0).EndX) ^ 2 + (Lines(0).StartY - Lines(0).EndY) ^ 2)
                'Measure the line ends from the center of the circle
                If oSegs(i).Seg.SegmentType = SegmentTypes.RADIUS Then
                    B = Sqrt((Arcs(0).CenterX - Lines(0).EndX) ^ 2 + (Arcs(0).CenterY - Lines(0).EndY) ^ 2)
                    C = Sqrt((Arcs(0).CenterX - Lines(0).StartX) ^ 2 + (Arcs(0).CenterY - Lines(0).StartY) ^ 2)
                    'Calculate the Angles of the triangle
                    AlphaA = Acos((A ^ 2 + B ^ 2 - C ^ 2) / (2 * A * B))
                    LocationAngle = GetAngle(Arcs(0).CenterX, Arcs(0).CenterY, Lines(0).EndX, Lines(0).EndY)
                    If LocationAngle > PI / 2 Then
                        AlphaA = PI / 2 + AlphaA
                    Else
                        AlphaA = PI / 2 - AlphaA
                    End If
                Else
                    B = Sqrt((Arcs(0).CenterX - Lines(0).StartX) ^ 2 + (Arcs(0).CenterY - Lines(0).StartY) ^ 2)
                    C = Sqrt((Arcs(0).CenterX - Lines(0).EndX) ^ 2 + (Arcs(0).CenterY - Lines(0).EndY) ^ 2)
                    'Calculate the Angles of the triangle
                    AlphaA = Acos((A ^ 2 + B ^ 2 - C ^ 2) / (2 * A * B))
                    LocationAngle = GetAngle(Arcs(0).CenterX, Arcs(0).CenterY, Lines(0).StartX, Lines(0).StartY)
                    If LocationAngle > PI / 2 Then
                        AlphaA = PI / 2 - AlphaA
                    Else
                        AlphaA = PI / 2 + AlphaA
                    End If
                End If
                'The inside Miter angle is identically the Angle the lines as to each other
                oSegs(i).StartAngle = AlphaA
                oSegs(SCnt).EndAngle = AlphaA
            End If
        Next

        'O.K. we can calculate the lengths of the now
        'Lets modify the sections
        For i = 0 To UBound(oSegs)

            'Get the I
            tPS = oSegs(i)

            If i = 0 Then
                tAdj = oSegs(UBound(oSegs))
            Else
                tAdj = oSegs(i - 1)
            End If

            'Get the Setbacks
            tArray = GetSettings(tPS, tAdj, CS, False)

            tArray = GetConnectionLoc(tAdj, tPS, tArray(1), tArray(0))
            tempP = New Point
            tempP.X = tArray(0)
            tempP.Y = tArray(1)
            tPS.StartPoint = tempP

            If i = UBound(oSegs) Then
                tAdj = oSegs(0)
            Else
                tAdj = oSegs(i + 1)
            End If

            'Get the Setbacks
            tArray = GetSettings(tPS, tAdj, CS, True)

            tArray = GetConnectionLoc(tPS, tAdj, tArray(0), tArray(1))
            tempP = New Point
            tempP.X = tArray(0)
            tempP.Y = tArray(1)
            tPS.EndPoint = tempP

            'Calculate the Component's length
            If tPS.Seg.SegmentType = SegmentTypes.LINE Then
                'Angle the segment
                AlphaA = GetAngle(tPS.LineSeg)
                'Get the Connection's ending length
                B = Sqrt((tPS.EndPoint.X - tPS.StartPoint.X) ^ 2 + (tPS.EndPoint.Y - tPS.StartPoint.Y) ^ 2)
                LocationAngle = Abs(GetAngle(tPS.StartPoint.X, tPS.StartPoint.Y, tPS.EndPoint.X, tPS.EndPoint.Y) - AlphaA)
                tPS.CompLength = B * Cos(LocationAngle)
            Else
                'Calculate the real length of the circle segment
                B = Sqrt((tPS.EndPoint.X - tPS.StartPoint.X) ^ 2 + (tPS.EndPoint.Y - tPS.StartPoint.Y) ^ 2)
                ' For an arc, the chord between the trimmed points gives the arc length
                ' 2r·asin(chord / 2r). The chord is clamped to the diameter so that Asin stays
                ' defined. A radius of 10 with a chord of 10 gives 20·asin(0.5) ≈ 10.47, and a
                ' clamped chord gives the half circle, 10π.
                If B / 2 > tPS.OSRadius Then B = tPS.OSRadius * 2
                tPS.CompLength = (tPS.OSRadius * 2) * Asin(B / 2 / tPS.OSRadius)
                ' The arc's bounding box uses the trimmed radius together with the untrimmed
                ' centre and angles.
                tPS.RadiusBox = GetArcWidthHeight(tPS.RadSeg.CenterX, tPS.RadSeg.CenterY, tPS.OSRadius, tPS.RadSeg.StartAngle, tPS.RadSeg.EndAngle)
            End If

            'Save to Parent Composite Structure
            oSegs(i) = tPS

        Next

        'Assign the Orientation Variable
        For i = 0 To UBound(oSegs)
            If oSegs(i).Seg.SegmentType = SegmentTypes.LINE AndAlso _
            oSegs(i).Orientation = Orientation.Head AndAlso _
            (oSegs(i).LineSeg.StartX + 0.03125F > oSegs(i).LineSeg.EndX And oSegs(i).LineSeg.StartX - 0.03125F < oSegs(i).LineSeg.EndX) Then
                'Use the Y to see which way it goes
                If oSegs(i).LineSeg.StartY < oSegs(i).LineSeg.EndY Then
                    oSegs(i).Orientation = Orientation.LeftSide
                Else
                    oSegs(i).Orientation = Orientation.RightSide
                End If
            End If
        Next

        'Create the ObjectArea
        For i = 0 To UBound(oSegs)
            If oSegs(i).OSRadius > 0 Then
                PMnX = oSegs(i).RadiusBox.StartPoint.X
                PMnY = oSegs(i).RadiusBox.StartPoint.Y
                PMxX = oSegs(i).RadiusBox.EndPoint.X
                PMxY = oSegs(i).RadiusBox.EndPoint.Y
            Else
                PMnX = oSegs(i).StartPoint.X
                PMnY = oSegs(i).StartPoint.Y
                PMxX = oSegs(i).EndPoint.X
                PMxY = oSegs(i).EndPoint.Y
            End If
            ' The first segment seeds the box; the comparisons after this then run for every
            ' segment, including the first.
            If i = 0 Then
                MnX = PMnX
                MnY = PMnY
                MxX = PMxX
                MxY = PMxY
            End If
            If MnX > PMnX Then MnX = PMnX
            If MnX > PMxX Then MnX = PMxX
            If MxY < PMnY Then MxY = PMnY
            If MxY < PMxY Then MxY = PMxY
            If MxX < PMnX Then MxX = PMnX
            If MxX < PMxX Then MxX = PMxX
            If MnY > PMnY Then MnY = PMnY
            If MnY > PMxY Then MnY = PMxY
        Next

        ' Only element 0 carries the overall width and height.
        oSegs(0).OAWidth = MxX - MnX
        oSegs(0).OAHeight = MxY - MnY

        Return oSegs
    End Function
    ''' <summary>
    ''' Gives the angle of a line from its start to its end, through the Single overload.
    ''' </summary>
    Private Function GetAngle(ByVal oLine As LineSegment) As Double
        Dim AAngle As Double
        AAngle = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
        Return AAngle
    End Function
    ''' <summary>
    ''' Widens the coordinates to Double and defers to the main overload.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
        Dim AAngle As Double
        AAngle = GetAngle(CDbl(TempStartX), CDbl(TempStartY), CDbl(TempEndX), CDbl(TempEndY))
        Return AAngle
    End Function
    ''' <summary>
    ''' Returns the direction from the start point to the end point in radians, with 0 along
    ''' positive x and π/2 along positive y. Points whose x values agree to 8 decimals are treated
    ''' as vertical: the result is π/2 when y increases and 3π/2 otherwise, including for two
    ''' identical points.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Double, ByVal TempStartY As Double, ByVal TempEndX As Double, ByVal TempEndY As Double) As Double

        Dim A As Double

        If Math.Round(TempStartX, 8) = Math.Round(TempEndX, 8) Then
            If TempStartY < TempEndY Then
                A = PI / 2
            Else
                A = 3 * PI / 2
            End If
        Else
            ' The acute angle from Atan of the absolute slope is placed in its quadrant by the
            ' signs of the x and y changes. From (0, 0) to (−1, −1), the acute angle is π/4, and
            ' since both coordinates fall, the result is π + π/4 = 5π/4.
            A = Atan(Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))

            If TempStartX < TempEndX Then
                If TempStartY < TempEndY Then
                    A = A
                Else
                    A = 2 * PI - A
                End If
            Else
                If TempStartY < TempEndY Then
                    A = PI - A
                Else
                    A = PI + A
                End If
            End If
        End If

        ' A horizontal line to the right gives 2π − 0 in the branch above, and this loop turns it
        ' back into 0.
        Do While A >= 2 * PI
            A = A - 2 * PI
        Loop

        GetAngle = A

    End Function
    ''' <summary>
    ''' Returns the axis-aligned box around an arc, given its centre, radius, start angle and sweep,
    ''' as the minimum corner and the maximum corner. For each side, it checks whether the arc
    ''' passes the matching axis direction: π for the left, 0 for the right, 3π/2 for the bottom,
    ''' π/2 for the top. If the arc passes it, that side is the centre plus or minus the radius;
    ''' otherwise the side comes from whichever end angle lies nearer that direction.
    ''' </summary>
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox

        Dim Angle As Double
        Dim EndX, EndY, StartX, StartY As Double
        Dim A As Double
        Dim ASide, BSide As Double
        Dim tPoint As Point
        Dim oRectangle As RadiusBox

        ' Angle is the arc's end. It is computed before StartAngle is normalised and wrapped once
        ' if it passes 2π.
        Angle = StartAngle + ArcAngle

        If StartAngle < 0 Then StartAngle = (2 * PI) + StartAngle
        'STARTANGLE is never less than zero.
        If Angle > 2 * PI Then Angle = Angle - 2 * PI
        'ANGLE is never more than 2pi (360 degrees).

        'CoordinateX Calculation for the StartX and EndX.
        If StartAngle <= PI And Angle >= PI Then
            StartX = CenterX - Radius
        Else
            If Math.Abs(PI - StartAngle) < Math.Abs(PI - Angle) Then
                A = Math.Abs(PI - StartAngle)
            Else
                A = Math.Abs(PI - Angle)
            End If
            StartX = CenterX - (Radius * Math.Cos(A))
        End If

        If StartAngle >= Angle Then
            EndX = CenterX + Radius
        Else
            If StartAngle > PI Then
                BSide = (2 * PI) - StartAngle
            Else
                BSide = StartAngle
            End If

            If Angle > PI Then
                ASide = (2 * PI) - Angle
            Else
                ASide = Angle
            End If

            If BSide < ASide Then
                A = BSide
            Else
                A = ASide
            End If
            EndX = CenterX + (Radius * Math.Cos(A))
        End If

        If StartAngle <= Math.PI * (3 / 2) And (Angle > Math.PI * (3 / 2) Or Angle < StartAngle) Then
            StartY = CenterY - Radius
        Else
            If StartAngle < PI / 2 Then
                BSide = PI / 2 + StartAngle
            ElseIf StartAngle > (PI * 3) / 2 Then
                BSide = StartAngle - (3 * PI) / 2
            Else
                BSide = (2 * PI) - (StartAngle - PI / 2)
            End If

            If Angle < PI / 2 Then
                ASide = PI / 2 + Angle
            ElseIf Angle > (PI * 3) / 2 Then
                ASide = Angle - (3 * PI) / 2
            Else
                ASide = (3 * PI) / 2 - Angle
            End If

            If BSide < ASide Then
                A = BSide
            Else
                A = ASide
            End If
            StartY = CenterY - (Radius * Math.Cos(A))
        End If

        If (StartAngle <= PI / 2 Or StartAngle > Angle) And Angle >= PI / 2 Then
            EndY = CenterY + Radius
        Else

            If StartAngle <= PI / 2 Then
                BSide = PI / 2 - StartAngle
            ElseIf StartAngle >= (3 * PI) / 2 Then
                BSide = (5 * PI) / 2 - StartAngle
            Else
                BSide = StartAngle - PI / 2
            End If

            If Angle <= PI / 2 Then
                ASide = PI / 2 - Angle
            ElseIf Angle >= (3 * PI) / 2 Then
                ASide = (5 * PI) / 2 - Angle
            Else
                ASide = Angle - PI / 2
            End If

            If BSide < ASide Then
                A = BSide
            Else
                A = ASide
            End If
            EndY = CenterY + (Radius * Math.Cos(A))
        End If

        'Create the PointArray
        tPoint = New Point
        tPoint.X = CSng(StartX)
        tPoint.Y = CSng(StartY)
        oRectangle.StartPoint = tPoint
        tPoint = New Point
        tPoint.X = CSng(EndX)
        tPoint.Y = CSng(EndY)
        oRectangle.EndPoint = tPoint

        Return oRectangle

    End Function
    ''' <summary>
    ''' Offsets both segments, makes them meet with Fillet, and returns the x and y of the shared
    ''' corner, on the basis that the first segment runs into the second. The cached LineSeg and
    ''' RadSeg fields are filled only on the local copies, since CompSegment arguments arrive by
    ''' value.
    ''' </summary>
    Private Function GetConnectionLoc(ByVal oCompSeg1 As CompSegment, ByVal oCompSeg2 As CompSegment, ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Single()
        Dim Line As LineSegment
        Dim Cl(1) As LineSegment
        Dim Cr(1) As RadiusSegment
        Dim Cs(1) As ISegment
        Dim GetConn(1) As Single
        'Figure out if it is a complex corner
        If oCompSeg1.Seg.SegmentType = SegmentTypes.LINE Then
            If oCompSeg1.LineSeg Is Nothing Then
                oCompSeg1.LineSeg = CType(oCompSeg1.Seg, LineSegment)
            End If
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Then
            If oCompSeg1.RadSeg Is Nothing Then
                oCompSeg1.RadSeg = CType(oCompSeg1.Seg, RadiusSegment)
            End If
        End If
        If oCompSeg2.Seg.SegmentType = SegmentTypes.LINE Then
            If oCompSeg2.LineSeg Is Nothing Then
                oCompSeg2.LineSeg = CType(oCompSeg2.Seg, LineSegment)
            End If
        ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
            If oCompSeg2.RadSeg Is Nothing Then
                oCompSeg2.RadSeg = CType(oCompSeg2.Seg, RadiusSegment)
            End If
        End If

        ' The offsets are negated before OffsetLine and OffsetRadius, so a negative setting moves
        ' a line to the right of its direction and shrinks an arc. With the O settings at −0.25,
        ' the loop DrawMeLayers builds loses 0.25 on every side.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.LINE Then
            'Do the connection
            Cl(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
            Cs(0) = New LineSegment(Cl(0).StartX, Cl(0).StartY, Cl(0).EndX, Cl(0).EndY)
        Else
            Cr(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            Cs(0) = New RadiusSegment(Cr(0).Radius, Cr(0).CenterX, Cr(0).CenterY, Cr(0).StartAngle, Cr(0).EndAngle)
        End If
        If oCompSeg2.Seg.SegmentType = SegmentTypes.LINE Then
            'Do the connection
            Cl(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            Cs(1) = New LineSegment(Cl(1).StartX, Cl(1).StartY, Cl(1).EndX, Cl(1).EndY)
        Else
            Cr(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            Cs(1) = New RadiusSegment(Cr(1).Radius, Cr(1).CenterX, Cr(1).CenterY, Cr(1).StartAngle, Cr(1).EndAngle)
        End If
        'Yank out the Connection Point
        Fillet(Cs(0), Cs(1))
        'GetConnectionCoordinate Points:
        If Cs(0).SegmentType = SegmentTypes.LINE Then
            Line = CType(Cs(0), LineSegment)
            GetConn(0) = Line.EndX
            GetConn(1) = Line.EndY
        ElseIf Cs(1).SegmentType = SegmentTypes.LINE Then
            Line = CType(Cs(1), LineSegment)
            GetConn(0) = Line.StartX
            GetConn(1) = Line.StartY
        Else
            'if the fillet/connection does not occurs, 
            'check the radiuses for a connectionpoint
            'if everything fails, default connection point
            'to the centerpoint of the first circle, even
            'through this cas e should never happen
            If Cr(0).CenterX = Cr(1).CenterX And _
               Cr(0).CenterY = Cr(1).CenterY Then
                GetConn(0) = Cr(0).CenterX + Cr(0).Radius * Cos(Cr(0).StartAngle)
                GetConn(1) = Cr(0).CenterY + Cr(0).Radius * Sin(Cr(0).StartAngle)
            ElseIf Cr(0).StartAngle + Cr(0).EndAngle + _
                   0.03125F > Cr(1).StartAngle And _
                   Cr(0).StartAngle + Cr(0).EndAngle - _
                   0.03125F < Cr(1).StartAngle Then
                GetConn(0) = Cr(0).CenterX + Cr(0).Radius * _
                             Cos(Cr(0).StartAngle + Cr(0).EndAngle)
                GetConn(1) = Cr(0).CenterY + Cr(0).Radius * _
                             Sin(Cr(0).StartAngle + Cr(0).EndAngle)
            ElseIf Cr(1).StartAngle + Cr(1).EndAngle + _
                   0.03125F > Cr(0).StartAngle And _
                   Cr(1).StartAngle + Cr(1).EndAngle - _
                   0.03125F < Cr(0).StartAngle Then
                GetConn(0) = Cr(0).CenterX + Cr(0).Radius * _
                             Cos(Cr(0).StartAngle)
                GetConn(1) = Cr(0).CenterY + Cr(0).Radius * _
                             Sin(Cr(0).StartAngle)
            Else
                Cr(0) = CType(Cs(0), RadiusSegment)
                Cr(1) = CType(Cs(1), RadiusSegment)
                GetConn(0) = Cr(0).CenterX + Cr(0).Radius * Cos(Cr(0).StartAngle)
                GetConn(1) = Cr(0).CenterY + Cr(0).Radius * Sin(Cr(0).StartAngle)
            End If
        End If
        Return GetConn
    End Function
    ''' <summary>
    ''' Picks the two offsets used to trim the joint between oCompSeg1 and oCompSeg2: Settings(0)
    ''' for the first and Settings(1) for the second. The choice depends on the pair of orientations
    ''' and the construction type chosen in CSettings. Cut angles are recorded on the segments
    ''' through the ByRef parameters. Cases that assign nothing return 0 for both settings.
    ''' </summary>
    Private Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByVal CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()
        Dim A, ConnLength, LoX, HiX, LoY, HiY As Double
        Dim Settings(1) As Single
        Dim ConnType As ConstructionType

        ' When a line is involved, A becomes a corner angle stored by CalcCompLengths. A point of
        ' the first segment (a line's start, or an arc's end) is compared with a point of the
        ' second (a line's end, or an arc's start). If they lie within 0.03125 of each other, the
        ' first segment's StartAngle is used; otherwise its EndAngle is. For two arcs, A stays 0.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.LINE Or oCompSeg2.Seg.SegmentType = SegmentTypes.LINE Then
            If oCompSeg1.Seg.SegmentType = SegmentTypes.LINE Then
                LoX = oCompSeg1.LineSeg.StartX
                LoY = oCompSeg1.LineSeg.StartY
            Else
                A = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                LoX = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Cos(A)
                LoY = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Sin(A)
            End If
            If oCompSeg2.Seg.SegmentType = SegmentTypes.LINE Then
                HiX = oCompSeg2.LineSeg.EndX
                HiY = oCompSeg2.LineSeg.EndY
            Else
                A = oCompSeg2.RadSeg.StartAngle
                HiX = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Cos(A)
                HiY = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Sin(A)
            End If
            If LoX + 0.03125 > HiX And LoX - 0.03125 < HiX And _
                LoY + 0.03125 > HiY And LoY - 0.03125 < HiY Then
                'SG Continues with point
                A = oCompSeg1.StartAngle
            Else
                A = oCompSeg1.EndAngle
            End If
        End If

        'Find which setting to assign
        Select Case oCompSeg1.Orientation

            ' Orientation None, the value on every segment DrawMeLayers builds, gives a miter with
            ' both settings equal to SillO, so the panel prefit applies evenly on every side.
            Case Orientation.None
                ConnType = ConstructionType.Miter
                Settings(0) = CSettings.SillO
                Settings(1) = CSettings.SillO
                '*************************************************************
                'O.K. lets do this, C1 = Sill
                '*************************************************************
            Case Orientation.Sill
                'Instance Vertical Connection
                Select Case oCompSeg2.Orientation
                    Case Orientation.Sill
                        'You Never get a Connection here, so we don't have to
                        'Worry About the way it is....
                        'Lets check to see if C2 = Vertical,  Single Case
                    Case Orientation.LeftSide, Orientation.RightSide
                        '*************************************************************
                        'O.K. Here we go, C2 = Vertical...  The Easiest Case--JK!
                        '*************************************************************
                        'Instance Horizontal Connection
                        'Check to see ...
                        If A + 0.03125 > PI / 2 And A - 0.03125 < PI / 2 Then
                            ' A sill meeting a side at a square corner uses the RectSill choice.
                            ' The sill takes SillO, and the side takes SideO, plus SideT unless
                            ' the side laps through.
                            ConnType = CSettings.RectSill
                            Settings(0) = CSettings.SillO
                            'A conflict arrises if you put a Lap Side through with a 
                            'Lap Sill through... ?????
                            Select Case ConnType

                                Case ConstructionType.LapSideThrough
                                    Settings(1) = CSettings.SideO

                                Case ConstructionType.Miter, ConstructionType.LapSillThrough

                                    'Jamb Width modified
                                    Settings(1) = CSettings.SideO + CSettings.SideT

                                Case ConstructionType.LapHeadThrough

                            End Select
                            'O.K. we do have to worry about a rectangular connection
                            'Because the head part can be shaped any~~way.....
                            'Hopefully the Manufacturer will write in a .ini file in
                            'which way the rectangular connection is done.
                        ElseIf A > PI / 2 Then
                            ' An obtuse sill-to-side corner uses the PolyParaSill choice, and only
                            ' a miter adds SillT to the sill.
                            ConnType = CSettings.PolyParaSill
                            Select Case ConnType

                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.SillO
                                    Settings(1) = CSettings.SideO

                                Case ConstructionType.LapSillThrough

                                    Settings(0) = CSettings.SillO
                                    Settings(1) = CSettings.SideO + CSettings.SideT

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.SillO + CSettings.SillT
                                    Settings(1) = CSettings.SideO + CSettings.SideT

                            End Select

                        Else
                            ' An acute sill-to-side corner uses PolyPointSill, and the sill takes
                            ' SillO plus SillT for every listed type.
                            ConnType = CSettings.PolyPointSill

                            Select Case ConnType

                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.SillO + CSettings.SillT
                                    Settings(1) = CSettings.SideO

                                Case ConstructionType.LapSillThrough

                                    Settings(0) = CSettings.SillO + CSettings.SillT
                                    Settings(1) = CSettings.SideO + CSettings.SideT

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.SillO + CSettings.SillT
                                    Settings(1) = CSettings.SideO + CSettings.SideT


                            End Select


                        End If
                    Case Orientation.LeftStepHead
                        'This is not a valid connection
                    Case Orientation.RightStepHead
                        'This is not a valid connection
                    Case Orientation.Head
                        'What Type of Connection Joins it?
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.LINE And _
                                oCompSeg2.Seg.SegmentType = SegmentTypes.LINE Then
                            ' For a sill meeting a head, two lines use PolyPointSill, while a
                            ' joint involving an arc uses RadEyeSill. The sill always adds SillT,
                            ' and the head adds HeadT except under a head lap.
                            ConnType = CSettings.PolyPointSill
                        Else
                            ConnType = CSettings.RadEyeSill
                        End If
                        Select Case ConnType

                            Case ConstructionType.LapHeadThrough

                                Settings(0) = CSettings.SillO + CSettings.SillT
                                Settings(1) = CSettings.HeadO

                            Case ConstructionType.LapSillThrough

                                Settings(0) = CSettings.SillO + CSettings.SillT
                                Settings(1) = CSettings.HeadO + CSettings.HeadT

                            Case ConstructionType.Miter

                                Settings(0) = CSettings.SillO + CSettings.SillT
                                Settings(1) = CSettings.HeadO + CSettings.HeadT

                        End Select
                End Select
                '***************************************************************************
                'Okie Dokie lets see what we have here, C1 = Vertical
            Case Orientation.LeftSide, Orientation.RightSide
                'Instance Vertical Connection
                Select Case oCompSeg2.Orientation
                    Case Orientation.Sill
                        ' A side meeting a sill follows the sill-to-side rules with the order of
                        ' the two settings swapped, so the side value comes first.
                        If A + 0.03125 > PI / 2 And A - 0.03125 < PI / 2 Then
                            ConnType = CSettings.RectSill
                            Select Case ConnType

                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.SillO + CSettings.SillT

                                Case ConstructionType.LapSillThrough

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO + CSettings.SillT

                            End Select
                        ElseIf A > PI / 2 Then

                            ConnType = CSettings.PolyParaSill

                            Select Case ConnType

                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.SillO + CSettings.SillT

                                Case ConstructionType.LapSillThrough

                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.SillO

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO + CSettings.SillT

                            End Select
                        Else
                            ConnType = CSettings.PolyPointSill

                            Select Case ConnType

                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO + CSettings.SillT

                                Case ConstructionType.LapSillThrough

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO + CSettings.SillT

                            End Select
                        End If
                        'You Never get a Connection here, so we don't have to
                        'Worry About the way it is....
                    Case Orientation.LeftSide, Orientation.RightSide
                        'Two Case Scenarios, if the connection is
                        '1)  Between two Side Segments and there is a little polygonic
                        '    effect or Skylight effect in which case an eye connection or
                        '    a polygonic Trapezoid cases.
                        '2)  Between a normal and a valley... in which case a Miter is the
                        '    only option.... all other options are not feasible at all.  
                    Case Orientation.LeftStepHead
                        '-----------------------------------------------------------------------
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                            oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            '-----------------------------------------------------------------------
                            ConnType = ConstructionType.Miter
                            ' Side-to-step-head joints compare the first line's start with the
                            ' second line's end exactly. A shared point gives a plain miter of the
                            ' O values; otherwise RectHead decides.
                            Settings(0) = CSettings.SideO
                            Settings(1) = CSettings.HeadO
                        Else
                            '----------------------------------------------------------------------
                            ConnType = CSettings.RectHead
                            Select Case ConnType

                                Case ConstructionType.LapHeadThrough

                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.HeadO

                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT

                            End Select
                            '------------------------------------------------------------------------
                        End If
                    Case Orientation.RightStepHead
                        '   SideO, HeadO, SideT, HeadT
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                            oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            ConnType = CSettings.RectHead

                            Select Case ConnType

                                Case ConstructionType.LapHeadThrough

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO

                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT

                                Case ConstructionType.LapSillThrough

                            End Select
                        Else
                            ConnType = ConstructionType.Miter
                            Settings(0) = CSettings.SideO
                            Settings(1) = CSettings.HeadO
                        End If
                    Case Orientation.Head
                        'Instance Horizontal Connection
                        If (A + 0.03125 > PI / 2 And A - 0.03125 < PI / 2) And _
                           (oCompSeg1.Seg.SegmentType = SegmentTypes.LINE And _
                            oCompSeg2.Seg.SegmentType = SegmentTypes.LINE) Then
                            'Check to see if a 90 degree angle exists
                            ConnType = CSettings.RectHead
                            Select Case ConnType


                                Case ConstructionType.LapHeadThrough

                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.HeadO
                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT

                                Case ConstructionType.LapSillThrough

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT


                            End Select
                        ElseIf A > PI / 2 Then
                            ' Obtuse side-to-head corners use RadExtEyeSide when an arc is
                            ' involved and PolyTrapSSide for two lines. The test that follows
                            ' reads as: the first segment is an arc, or the second is an arc with
                            ' A within 0.03125 of π; when it holds, both settings become HeadO
                            ' plus HeadT.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Or _
                               oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
                                'We include this opening trapezoid with the parabolas here
                                ConnType = CSettings.RadExtEyeSide
                            Else
                                'All line segement connections are treated with this
                                'polygonic trapezoidic sill clip
                                ConnType = CSettings.PolyTrapSSide
                            End If


                            'Chek to see if it is an eye instance
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Or _
                                oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS And _
                                A + 0.03125 > PI And A - 0.03125 < PI Then
                                'Gothic eye is different
                                ConnType = ConstructionType.Miter
                                'This is the connection for the miter in the gothic eye
                                'Which miter actual goes through!
                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                'This is the proper treatment for the first contour
                                'On the inside, or the connection of Eye Segment to
                                'Line Segment
                                Select Case ConnType

                                    Case ConstructionType.LapHeadThrough

                                        Settings(0) = CSettings.SideO
                                        Settings(1) = CSettings.HeadO

                                    Case ConstructionType.LapSideThrough

                                        'This is the Side of the eye connection to the side line
                                        Settings(0) = CSettings.SideO
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT

                                    Case ConstructionType.LapSillThrough
                                        'This is the top of the eye or something connection
                                    Case ConstructionType.Miter

                                        Settings(0) = CSettings.SideO + CSettings.SideT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT

                                End Select
                            End If

                        Else

                            ' Acute side-to-head corners use RadQEyeTSide when an arc is involved
                            ' and PolyTrapTSide for two lines, and the side always adds SideT.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Or _
                               oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
                                'We do not include the trapezoid case here becuase
                                'It will never happen
                                ConnType = CSettings.RadQEyeTSide
                            Else
                                'We have to include all Line cases here
                                ConnType = CSettings.PolyTrapTSide
                            End If

                            Select Case ConnType

                                Case ConstructionType.LapHeadThrough

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO

                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT

                                Case ConstructionType.LapSillThrough

                                Case ConstructionType.Miter
                                    'If it is a Skylight connection and therefore always are
                                    'Miter, we have to bypass it.  See the eye connection
                                    'That always have a lap sill so shall the Skylight connection
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT

                            End Select
                        End If
                End Select
            Case Orientation.Head
                Select Case oCompSeg2.Orientation
                    Case Orientation.Sill
                        '------------------------------------------------------------
                        'Three Case Scenarios, it can be a Rectangular Connection,
                        'An Arc Connection and a Polygonic connection, the latter
                        'being treated as a Rectangular Connection as related to the
                        'Connection Settings loaded from the Manufacturer Settings
                        'Initialization file.
                        '------------------------------------------------------------
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Or _
                            oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
                            ' For a head meeting a sill, an arc on either side selects RadEyeSill,
                            ' a square line corner selects RectSill, and anything else selects
                            ' PolyPointSill. The head always takes HeadO plus HeadT, and only a
                            ' sill lap leaves SillT out.
                            ConnType = CSettings.RadEyeSill
                        ElseIf A + 0.03125 > PI / 2 And A - 0.03125 < PI / 2 Then
                            'Instance Horizontal Connection
                            ConnType = CSettings.RectSill
                        Else
                            ConnType = CSettings.PolyPointSill
                        End If

                        Select Case ConnType

                            Case ConstructionType.LapHeadThrough

                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.SillO + CSettings.SillT

                            Case ConstructionType.LapSideThrough

                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.SillO + CSettings.SillT

                            Case ConstructionType.LapSillThrough

                                'SillO Only because the SillT
                                'Is bypassed and notincluded in
                                'Chord Length as it is only relieved
                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.SillO

                            Case ConstructionType.Miter

                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.SillO + CSettings.SillT

                        End Select
                    Case Orientation.LeftSide, Orientation.RightSide
                        'Two Case Scenarios, if the connection is
                        '1)  Between two Side Segments and there is a little polygonic
                        '    effect or Skylight effect in which case an eye connection or
                        '    a polygonic Trapezoid cases.
                        '2)  Between a normal and a valley... in which case a Miter is the
                        '    only option.... all other options are not feasible at all.  
                        If A + 0.03125 > PI / 2 And A - 0.03125 < PI / 2 And _
                           oCompSeg1.Seg.SegmentType = SegmentTypes.LINE And _
                           oCompSeg2.Seg.SegmentType = SegmentTypes.LINE Then
                            'Check to see if a 90 degree angle exists
                            ConnType = CSettings.RectHead
                            Select Case ConnType

                                Case ConstructionType.LapHeadThrough

                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.SideO

                                Case ConstructionType.LapSillThrough
                                    'LapSillThrough NOT ALLOWED IN RECTANGULAR CUTOWN CONNECTIONS!!!!!!!!

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO + CSettings.SideT


                            End Select
                        ElseIf A > PI / 2 Then
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Or _
                               oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
                                ConnType = CSettings.RadExtEyeSide
                            Else
                                ConnType = CSettings.PolyTrapSSide
                            End If

                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Or _
                               oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
                                Select Case ConnType

                                    Case ConstructionType.LapHeadThrough

                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SideO + CSettings.SideT

                                    Case ConstructionType.LapSideThrough
                                        'This is the Side of the eye connection to the side line
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SideO


                                    Case ConstructionType.LapSillThrough
                                        'This is the top of the eye or something connection
                                    Case ConstructionType.Miter
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SideO + CSettings.SideT


                                End Select
                                'Chek to see if it is an eye instance
                                If A = PI Then
                                    'Gothic eye is different
                                    ConnType = ConstructionType.Miter
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                End If
                            Else
                                Select Case ConnType

                                    Case ConstructionType.LapHeadThrough

                                        Settings(0) = CSettings.HeadO
                                        Settings(1) = CSettings.SideO + CSettings.SideT

                                    Case ConstructionType.LapSideThrough

                                        Settings(0) = CSettings.HeadO
                                        Settings(1) = CSettings.SideO


                                    Case ConstructionType.LapSillThrough
                                        'This is the top of the eye or something connection
                                    Case ConstructionType.Miter
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SideO + CSettings.SideT

                                End Select
                            End If
                        Else
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Or _
                               oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
                                ConnType = CSettings.RadQEyeTSide
                            Else
                                ConnType = CSettings.PolyTrapTSide
                            End If
                            Select Case ConnType

                                Case ConstructionType.LapHeadThrough

                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO + CSettings.SideT

                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO

                                Case ConstructionType.LapSillThrough
                                    'LAPSillThrough not allowed here
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO + CSettings.SideT

                            End Select
                        End If
                    Case Orientation.LeftStepHead
                        'The left stephead is a jamb-width so-
                        ConnType = ConstructionType.Miter
                        ' A head meeting a step head is always a miter, with both sides taking
                        ' HeadO, plus HeadT when an arc is involved.
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Or _
                           oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            Settings(0) = CSettings.HeadO
                            Settings(1) = CSettings.HeadO
                        End If
                    Case Orientation.RightStepHead
                        'The right stephead is a jamb-width so-
                        ConnType = ConstructionType.Miter
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Or _
                           oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            Settings(0) = CSettings.HeadO
                            Settings(1) = CSettings.HeadO
                        End If

                    Case Orientation.Head
                        ' For two head arcs that meet end to start exactly, both sides take HeadO
                        ' plus HeadT. Overlapping arcs use RadGothicHead; under a head lap, the
                        ' second arc takes only HeadO unless the first arc's centre lies to the
                        ' right of the second's.
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS And _
                           oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
                            'We are deailing with two radius segments here!
                            If oCompSeg1.RadSeg.StartAngle = _
                                oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle Or _
                                oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = _
                                oCompSeg2.RadSeg.StartAngle Then
                                'Tangent Arc Case (we take off 2 minus the tangent on both ends)
                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                'We are most likely overlapping something here
                                ConnType = CSettings.RadGothicHead
                                Select Case ConnType

                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.RadSeg.CenterX > _
                                            oCompSeg2.RadSeg.CenterX Then
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                        Else
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.HeadO
                                        End If


                                    Case ConstructionType.Miter
                                        'We are dealing with a gothic eye connection
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT

                                End Select


                            End If
                        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS Or _
                            oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
                            'Some kind of eye connection
                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                        ElseIf oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY _
                                Or oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            ' When either line of a head-to-head joint is horizontal, the joint
                            ' uses PolyClipHead, with HeadO plus HeadT on both sides.
                            ConnType = CSettings.PolyClipHead
                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            'Hereunder we are just making sure we have a valid connection
                            ConnType = CSettings.PolyPointHead
                            Select Case ConnType

                                Case ConstructionType.LapHeadThrough
                                    ' When the first line starts left of the second, its EndAngle
                                    ' decides: π/2 or more gives HeadO then HeadO plus HeadT, and
                                    ' less gives HeadO plus HeadT on both. Otherwise its
                                    ' StartAngle decides between HeadO on both and HeadO plus
                                    ' HeadT followed by HeadO.
                                    If oCompSeg1.LineSeg.StartX < _
                                        oCompSeg2.LineSeg.StartX Then
                                        'This is for now the inside case with an exterior contour
                                        'O.K. here C1 is the outside contour (left typically)
                                        If oCompSeg1.EndAngle >= PI / 2 Then
                                            'Bending Outwards
                                            Settings(0) = CSettings.HeadO
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                        Else
                                            'Bending Inwards
                                            'This is a clip of some kind
                                            'The connection is automatically dealt with
                                            'a HeadT takeoff
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                        End If
                                    Else
                                        'This is for now the inside case with an exterior contour
                                        'O.K. here C1 is the outside contour (left typically)
                                        If oCompSeg1.StartAngle >= PI / 2 Then
                                            'Bending Outwards
                                            Settings(0) = CSettings.HeadO
                                            Settings(1) = CSettings.HeadO
                                        Else
                                            'Bending Inwards
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.HeadO
                                        End If
                                    End If


                                Case ConstructionType.LapSideThrough

                                Case ConstructionType.LapSillThrough

                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT

                            End Select
                        End If

                End Select

            Case Orientation.LeftStepHead
                Select Case oCompSeg2.Orientation
                    Case Orientation.Sill
                    Case Orientation.LeftSide
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                            oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            ' A left step head meeting a left side that shares an exact point uses
                            ' RectHead; otherwise it is a miter of HeadO and SideO.
                            ConnType = CSettings.RectHead
                            Select Case ConnType

                                Case ConstructionType.LapHeadThrough

                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.SideO + CSettings.SideT


                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO + CSettings.SideT


                                Case ConstructionType.LapSillThrough

                            End Select
                        Else
                            ConnType = ConstructionType.Miter
                            Settings(0) = CSettings.HeadO
                            Settings(1) = CSettings.SideO
                        End If
                    Case Orientation.RightSide
                    Case Orientation.LeftStepHead
                    Case Orientation.RightStepHead
                        'We don't have to worry about this case
                    Case Orientation.Head
                        'Left and Right Case
                        ConnType = ConstructionType.Miter
                        ' A step head meeting a head is a miter with plain HeadO on both sides.
                        Settings(0) = CSettings.HeadO
                        Settings(1) = CSettings.HeadO

                End Select


            Case Orientation.RightStepHead
                Select Case oCompSeg2.Orientation
                    Case Orientation.Sill
                    Case Orientation.LeftSide
                    Case Orientation.RightSide
                        ' A right step head reverses the left rule: an exact shared point gives a
                        ' miter of HeadO and SideO, and otherwise RectHead decides.
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                            oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            ConnType = ConstructionType.Miter
                            Settings(0) = CSettings.HeadO
                            Settings(1) = CSettings.SideO
                        Else
                            ConnType = CSettings.RectHead
                            Select Case ConnType

                                Case ConstructionType.LapHeadThrough

                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.SideO + CSettings.SideT


                                Case ConstructionType.LapSideThrough

                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.SideO

                                Case ConstructionType.Miter

                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO + CSettings.SideT


                            End Select
                        End If
                    Case Orientation.LeftStepHead
                    Case Orientation.RightStepHead
                        'We don't have to worry about this case
                    Case Orientation.Head
                        'Left and Right Case
                        ConnType = ConstructionType.Miter
                        Settings(0) = CSettings.HeadO
                        Settings(1) = CSettings.HeadO
                End Select
            Case Orientation.OctagonHead
                'This is only for points
                'This is the HeadT and HeadO part for octagons
                ConnType = ConstructionType.Miter
                ' Octagon heads always miter, with HeadO plus HeadT on both sides.
                Settings(0) = CSettings.HeadO + CSettings.HeadT
                Settings(1) = CSettings.HeadO + CSettings.HeadT
        End Select
        'Assign the connections for Tangent, Arc stuff if any
        If oCompSeg1.Seg.SegmentType = SegmentTypes.LINE And _
            oCompSeg2.Seg.SegmentType = SegmentTypes.LINE Then
            'Assign the connection angle for the cutting feathers
            If ConnType = ConstructionType.Miter Then
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And _
                    oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And _
                    oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And _
                    oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = PI / 2 - (A / 2)
                    oCompSeg2.EndCutAngle = PI / 2 - (A / 2)
                Else
                    oCompSeg2.StartCutAngle = PI / 2 - (A / 2)
                    oCompSeg1.EndCutAngle = PI / 2 - (A / 2)
                End If
            Else
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And _
                    oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And _
                    oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And _
                    oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    'Recevies the cut
                    oCompSeg1.StartCutAngle = Math.Abs(A - PI / 2)
                    oCompSeg2.EndCutAngle = Math.Abs(A - PI / 2)
                Else
                    oCompSeg2.StartCutAngle = Math.Abs(A - PI / 2)
                    oCompSeg1.EndCutAngle = Math.Abs(A - PI / 2)
                End If
            End If
            '******************************************************************************
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.RADIUS And _
            oCompSeg2.Seg.SegmentType = SegmentTypes.RADIUS Then
            'Tangent Arc Case (we take off 2 minus the tangent on both ends)
            If oCompSeg1.StartCutAngle >= 0 Then
                ' For two arcs, only the first segment is touched: its end cut angle is set to 0
                ' if its start was already set, otherwise its start cut angle is.
                oCompSeg1.EndCutAngle = 0
            Else
                oCompSeg1.StartCutAngle = 0
            End If
        Else
            'Treat the Radius no matter where it is and
            'Assign the parameters for the angle
            'First the ConnectionLength to the Endpoint
            'Creates a Connection length, calculates the miter angle
            'and goes from there
            Dim RadSideSeq As Integer
            ' For a line meeting an arc, the line is copied into StComp. It is reversed when it
            ' does not lead into the joint, with RadSideSeq set to −1 to flip the sign of the
            ' line's offset. Two connection points are then found, one with the inner offsets and
            ' one with the outer offsets.
            Dim LineSeg As LineSegment
            Dim StComp As CompSegment
            Dim RadSeg As RadiusSegment
            Dim StRadComp As CompSegment
            Dim BestConStart(1), BestConEnd(1) As Single
            RadSideSeq = 1
            If oCompSeg1.Seg.SegmentType = SegmentTypes.LINE Then
                StComp = oCompSeg1
                StRadComp = oCompSeg2
                If oCompSeg1First = False Then
                    'Assign the lineconnect
                    StComp.Seg = New LineSegment(StComp.LineSeg.EndX, StComp.LineSeg.EndY, StComp.LineSeg.StartX, StComp.LineSeg.StartY)
                    StComp.LineSeg = CType(StComp.Seg, LineSegment)
                    RadSideSeq = -1
                End If
            Else
                StRadComp = oCompSeg1
                StComp = oCompSeg2
                If oCompSeg1First = True Then
                    'Assign the lineconnect
                    StComp.Seg = New LineSegment(StComp.LineSeg.EndX, StComp.LineSeg.EndY, StComp.LineSeg.StartX, StComp.LineSeg.StartY)
                    StComp.LineSeg = CType(StComp.Seg, LineSegment)
                    RadSideSeq = -1
                End If
            End If
            LineSeg = StComp.LineSeg
            RadSeg = StRadComp.RadSeg

            'Calculate the Connection
            Select Case StComp.Orientation

                ' For a side or head line meeting an arc, the two points use the O offsets and the
                ' O plus T offsets, in an order set by the lap style. For a miter with A exactly
                ' π, the points are fixed at (0, 0) and (SideT, 0), so their distance is SideT.
                Case Orientation.LeftSide, Orientation.Head, Orientation.RightSide
                    'Calculate what the lenght is
                    Select Case ConnType

                        Case ConstructionType.LapHeadThrough

                            'The offsets are correct
                            BestConStart = GetConnectionLoc(StComp, StRadComp, RadSideSeq * CSettings.SideO, _
                                                          CSettings.HeadO)
                            BestConEnd = GetConnectionLoc(StComp, StRadComp, RadSideSeq * (CSettings.SideO + CSettings.SideT), _
                                                          CSettings.HeadO)


                        Case ConstructionType.LapSideThrough

                            BestConStart = GetConnectionLoc(StComp, StRadComp, RadSideSeq * _
                                                            CSettings.SideO, _
                                                            CSettings.HeadO + CSettings.HeadT)
                            BestConEnd = GetConnectionLoc(StComp, StRadComp, RadSideSeq * _
                                                          (CSettings.SideO + CSettings.SideT), _
                                                          CSettings.HeadO + CSettings.HeadT)

                        Case ConstructionType.LapSillThrough
                            'This does not occur!?!?

                        Case ConstructionType.Miter
                            'For The Interior of the radius, check this out it migh have a problem
                            If A = PI Then
                                'Problem Exists when the radius goes 90 degrees
                                BestConStart = New Single() {0, 0}
                                BestConEnd = New Single() {CSettings.SideT, 0}
                            Else
                                BestConStart = GetConnectionLoc(StComp, StRadComp, RadSideSeq * (CSettings.SideO + CSettings.SideT), _
                                                                CSettings.HeadO + CSettings.HeadT)
                                BestConEnd = GetConnectionLoc(StComp, StRadComp, RadSideSeq * CSettings.SideO, _
                                                              CSettings.HeadO)
                            End If

                    End Select
                ' Step heads use HeadO, and HeadO plus HeadT, for both segments.
                Case Orientation.LeftStepHead, Orientation.RightStepHead

                    BestConStart = GetConnectionLoc(StComp, StRadComp, RadSideSeq * CSettings.HeadO, _
                                                    CSettings.HeadO)
                    BestConEnd = GetConnectionLoc(StComp, StRadComp, RadSideSeq * (CSettings.HeadO + CSettings.HeadT), _
                                                  CSettings.HeadO + CSettings.HeadT)
                ' A sill line pairs SillO, and SillO plus SillT, with the arc's HeadO or HeadO
                ' plus HeadT. A side lap leaves both points at zero, which produces an A of 0
                ' below.
                Case Orientation.Sill
                    Select Case ConnType

                        Case ConstructionType.LapHeadThrough

                            BestConStart = GetConnectionLoc(StComp, StRadComp, RadSideSeq * CSettings.SillO, _
                                                            CSettings.HeadO)
                            BestConEnd = GetConnectionLoc(StComp, StRadComp, RadSideSeq * _
                                                          (CSettings.SillO + CSettings.SillT), _
                                                          CSettings.HeadO)

                        Case ConstructionType.LapSideThrough

                            'Does not make sense

                        Case ConstructionType.LapSillThrough

                            BestConStart = GetConnectionLoc(StComp, StRadComp, RadSideSeq * CSettings.SillO, _
                                                            CSettings.HeadO + CSettings.HeadT)
                            BestConEnd = GetConnectionLoc(StComp, StRadComp, RadSideSeq * (CSettings.SillO + CSettings.SillT), _
                                                          CSettings.HeadO + CSettings.HeadT)

                        Case ConstructionType.Miter

                            BestConStart = GetConnectionLoc(StComp, StRadComp, RadSideSeq * _
                                                            (CSettings.SillO + CSettings.SillT), _
                                                            CSettings.HeadO + CSettings.HeadT)
                            BestConEnd = GetConnectionLoc(StComp, StRadComp, RadSideSeq * CSettings.SillO, _
                                                          CSettings.HeadO)


                    End Select
            End Select
            'Calculate the Best Angle if any
            ConnLength = Sqrt((BestConStart(0) - BestConEnd(0)) ^ 2 + (BestConStart(1) - BestConEnd(1)) ^ 2)
            ' The cut angle is Acos(T / the distance between the two points), using the T that
            ' matches the line's orientation; a distance of 2 with a T of 1 gives Acos(0.5) = π/3.
            ' A zero distance gives 0. The angle lands on the first segment's end if its start is
            ' already set, and otherwise on its start.
            If ConnLength > 0 Then
                'Calculate the Angle of Attack
                Select Case StComp.Orientation
                    Case Orientation.Head, Orientation.LeftStepHead, Orientation.RightStepHead
                        A = Acos(CSettings.HeadT / ConnLength)
                    Case Orientation.LeftSide, Orientation.RightSide
                        A = Acos(CSettings.SideT / ConnLength)
                    Case Orientation.Sill
                        A = Acos(CSettings.SillT / ConnLength)
                End Select
            Else
                'The setting is infinite set to 90 degrees
                A = 0
            End If
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = A
            Else
                oCompSeg1.StartCutAngle = A
            End If
        End If

        Return Settings
    End Function
    ''' <summary>
    ''' Makes two offset segments meet, rewriting them in place or through the ByRef parameters. Two
    ''' lines are joined at their intersection, a line and an arc by sliding the line's end onto the
    ''' circle, and two arcs at their circle intersection.
    ''' </summary>
    Private Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment) As Boolean
        Dim LinSeg1, LinSeg2 As LineSegment
        Dim RadSeg(1) As RadiusSegment
        Dim XCoord As Double
        Dim YCoord As Double
        Dim rVal As Boolean

        'First we have a traffic cop that will
        'dispatch us to the correct function:
        'ei Line -Line function, Line Arc function...
        If ISeg1.SegmentType = SegmentTypes.LINE And _
           ISeg2.SegmentType = SegmentTypes.LINE Then
            LinSeg1 = CType(ISeg1, LineSegment)
            LinSeg2 = CType(ISeg2, LineSegment)
            'Get the connection point
            rVal = GetConnectionPoint(LinSeg1, LinSeg2, XCoord, YCoord)
            'Make the lines connect
            If rVal Then
                LinSeg1.EndX = CSng(XCoord)
                LinSeg1.EndY = CSng(YCoord)
                LinSeg2.StartX = CSng(XCoord)
                LinSeg2.StartY = CSng(YCoord)
            End If
        ElseIf (ISeg1.SegmentType = SegmentTypes.LINE And _
            ISeg2.SegmentType = SegmentTypes.RADIUS) Or _
            (ISeg1.SegmentType = SegmentTypes.RADIUS And _
             ISeg2.SegmentType = SegmentTypes.LINE) Then
            If ISeg1.SegmentType = SegmentTypes.LINE Then
                GetLineRadiusConnection(CType(ISeg1, LineSegment), _
                                        CType(ISeg2, RadiusSegment))
            Else
                ' With the arc first, the line is reversed into a temporary so that
                ' GetLineRadiusConnection can move its end, and then reversed back, which places
                ' the meeting point at the line's start.
                LinSeg2 = CType(ISeg2, LineSegment)
                LinSeg1 = New LineSegment
                LinSeg1.StartX = LinSeg2.EndX
                LinSeg1.StartY = LinSeg2.EndY
                LinSeg1.EndX = LinSeg2.StartX
                LinSeg1.EndY = LinSeg2.StartY
                GetLineRadiusConnection(LinSeg1, CType(ISeg1, RadiusSegment))
                LinSeg2.StartX = LinSeg1.EndX
                LinSeg2.StartY = LinSeg1.EndY
                LinSeg2.EndX = LinSeg1.StartX
                LinSeg2.EndY = LinSeg1.StartY
                ISeg2 = LinSeg2
            End If
        Else
            '***  Calculating the intersection of two given circles  ****
            ' given two circles how many intersections can there be:
            ' no radius intersection, one intersection (exactly tangent)or two intersections...
            ' This area provides us with the intersection point of two circles
            Dim c As Double
            Dim k As Double
            Dim l2 As Double
            Dim c1 As Double
            Dim c2 As Double
            Dim X As Double
            Dim Y As Double
            Dim Angle1, Angle2 As Double

            'Assign the radius elements
            RadSeg(0) = CType(ISeg1, RadiusSegment)
            RadSeg(1) = CType(ISeg2, RadiusSegment)
            'Both these radiuses have to be adjacent two me!
            If RadSeg(0).StartAngle + RadSeg(0).EndAngle = RadSeg(1).StartAngle Then Exit Function
            If RadSeg(1).StartAngle + RadSeg(1).EndAngle = RadSeg(0).StartAngle Then Exit Function
            'calculate center point distance (c)
            c = Sqrt((RadSeg(0).CenterX - RadSeg(1).CenterX) ^ 2 + _
                     (RadSeg(0).CenterY - RadSeg(1).CenterY) ^ 2)
            'calculate (k) intersection distance into radius 1
            k = (RadSeg(0).Radius ^ 2 - RadSeg(1).Radius ^ 2 + c ^ 2) / (2 * c)
            'calculate (l2) intersection distance from perpindicular line between the intersection points
            l2 = RadSeg(0).Radius ^ 2 - k ^ 2
            'calculate intersection point
            c1 = RadSeg(0).CenterX + (k * (RadSeg(1).CenterX - RadSeg(0).CenterX) / c)
            c2 = RadSeg(0).CenterY + (k * (RadSeg(1).CenterY - RadSeg(0).CenterY) / c)
            X = c1 + Sqrt(l2) * (RadSeg(1).CenterY - RadSeg(0).CenterY) / c
            Y = c2 - Sqrt(l2) * (RadSeg(1).CenterX - RadSeg(0).CenterX) / c
            'identify the angle of the point to the first circle centerpoint
            Angle1 = GetAngle(RadSeg(0).CenterX, RadSeg(0).CenterY, X, Y)
            'Redefine the angles of the first segment according to the new angle....
            RadSeg(0).EndAngle = CSng(RadSeg(0).EndAngle + (RadSeg(0).StartAngle - Angle1))
            RadSeg(0).StartAngle = Angle1
            'identify the angle of the point to the second circle centerpoint
            Angle2 = GetAngle(RadSeg(1).CenterX, RadSeg(1).CenterY, X, Y)
            'Redefine the angle of the second segment according to the new angle....
            RadSeg(1).EndAngle = CSng(Angle2 - RadSeg(1).StartAngle)
            'Assign the segments
            ISeg1 = New RadiusSegment(RadSeg(0).Radius, _
                                      RadSeg(0).CenterX, RadSeg(0).CenterY, _
                                      RadSeg(0).StartAngle, RadSeg(0).EndAngle)
            ISeg2 = New RadiusSegment(RadSeg(1).Radius, _
                                      RadSeg(1).CenterX, RadSeg(1).CenterY, _
                                      RadSeg(1).StartAngle, RadSeg(1).EndAngle)
        End If
    End Function
    ''' <summary>
    ''' Moves both ends by oDist along (sin a, −cos a), where a is the line's direction; that offset
    ''' lies to the right of the direction of travel. A line from (0, 0) to (0, 10) offset by 2
    ''' becomes (2, 0) to (2, 10), and a negative distance moves it left.
    ''' </summary>
    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim AngXY As Double
        Dim tL As New LineSegment
        AngXY = GetAngle(oLine)
        tL.StartX = CSng(oLine.StartX + oDist * Sin(AngXY))
        tL.StartY = CSng(oLine.StartY - oDist * Cos(AngXY))
        tL.EndX = CSng(oLine.EndX + oDist * Sin(AngXY))
        tL.EndY = CSng(oLine.EndY - oDist * Cos(AngXY))
        OffsetLine = tL
    End Function
    ''' <summary>
    ''' Keeps the same centre and angles and reduces the radius by Dist, so a positive distance
    ''' shrinks the arc and a negative one enlarges it.
    ''' </summary>
    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim TempR As New RadiusSegment

        'Offset the segment
        TempR.CenterX = oRadius.CenterX
        TempR.CenterY = oRadius.CenterY
        TempR.EndAngle = oRadius.EndAngle
        TempR.Radius = oRadius.Radius - Dist
        TempR.StartAngle = oRadius.StartAngle

        OffsetRadius = TempR


    End Function
    ''' <summary>
    ''' Intersects the infinite lines through two segments, writes the point to XCoord and YCoord,
    ''' and returns True. For parallel lines, including two vertical ones, it returns False and
    ''' leaves the coordinates as they were.
    ''' </summary>
    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, ByRef XCoord As Double, _
        ByRef YCoord As Double) As Boolean
        'Returns a boolean value if the output is valid or not, (true or false)
        'Checks for parallel lines and vertical lines
        Dim Slope1, Slope2 As Double
        Dim Intercept1, Intercept2 As Double
        Dim Check As Boolean
        Dim Result As Boolean

        'This lines are devided by 0 so we have to do what we in programming define as a
        'conditional (where) to pass through
        If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then
            If Line1.StartX = Line1.EndX And Line2.StartX = Line2.EndX Then
                'Both lines are vertical, so no connection can be made
            Else  'Only ONE is vertical
                Dim LineA As LineSegment
                Dim LineB As LineSegment

                If Line1.StartX = Line1.EndX Then
                    'Assign the line definitions
                    LineA = Line1
                    LineB = Line2
                Else
                    'Assign the line definitions
                    LineA = Line2
                    LineB = Line1
                End If
                'Get the Line Angle
                Slope1 = GetAngle(LineB)
                Check = True
                XCoord = LineA.StartX
                YCoord = LineB.StartY + (XCoord - LineB.StartX) * Tan(Slope1)
            End If
        Else
            ' Otherwise both slopes are finite, and equal slopes give no point. For y = x and y =
            ' −x + 4, the intercepts are 0 and 4, so x = (4 − 0) / (1 − (−1)) = 2 and y = 2.
            Slope1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            Slope2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)
            'Let's compare the slope
            If Slope1 = Slope2 Then
                'Noconnection....
            Else
                'O.K. here we come up with the connection
                'Y=mX+b   for the first line
                'Y=nX+d   for the second line
                Intercept1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX) * (0 - Line1.StartX) + Line1.StartY
                Intercept2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX) * (0 - Line2.StartX) + Line2.StartY
                If Line1.EndX = Line1.StartX Then
                    'The Line is vertical
                    XCoord = Line1.StartX
                ElseIf Line2.EndX = Line2.StartX Then
                    XCoord = Line2.StartX
                Else
                    XCoord = ((Intercept2 - Intercept1) / (Slope1 - Slope2))
                End If
                If Line1.EndX = Line1.StartX Then
                    YCoord = Slope2 * XCoord + Intercept2
                Else
                    YCoord = Slope1 * XCoord + Intercept1
                End If
                Check = True
            End If
        End If
        If Check = True Then
            Result = True
        Else
            Result = Result
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Slides the line's end along its own direction until it lies on the circle, by solving the
    ''' triangle formed by the line's start, the centre and the meeting point. The line is changed
    ''' in place.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment) As LineSegment
        Dim InnerAngle, CenterLength As Double
        Dim TangentLoc(1) As Single
        Dim TempConnectionLength() As Double
        Dim t_Line As LineSegment
        Dim Angle As Double
        Dim A As Double
        Dim OneDegree As Double = 0.017453292519943295
        Dim ALX, ALY As Single
        Dim RADX, RADY As Single
        Dim RADADJ As Single
        Dim TempXY(1) As Single
        Dim Radius As Double
        Dim ConnectionLength(1) As Double
        Dim LineAngle As Double
        Dim TangentAngle As Double

        ReDim TempConnectionLength(1)

        'Calculate the Connection length considered as
        'The tangent length between the radius own circle
        'And the connection point
        'The basic triangle, both first radiuses go right
        'into the centerpoint and the tangent length
        ALX = LineSeg.StartX
        ALY = LineSeg.StartY

        ' LineAngle is measured from the line's own start, so the line's current end matters only
        ' when choosing between the two solutions.
        LineAngle = GetAngle(LineSeg)
        RADX = RadiusSeg.CenterX
        RADY = RadiusSeg.CenterY
        Radius = RadiusSeg.Radius
        RADADJ = Radius

        'Calculate the angle of the tangent between the Line Starting Point and the Circle
        CenterLength = Sqrt((ALX - RADX) ^ 2 + (ALY - RADY) ^ 2)
        TangentAngle = GetAngle(ALX, ALY, RADX, RADY)

        'Calculate the inner connection angle between the two main lines, the connection and the radius,
        'there are two possibilities
        InnerAngle = Abs(TangentAngle - LineAngle)
        If InnerAngle > PI Then
            InnerAngle = (2 * PI) - InnerAngle
        End If
        ' By the law of sines, the angle at the meeting point has a sine of
        ' CenterLength·sin(InnerAngle)/r. A ratio within OneDegree of 1, or beyond 1, is treated
        ' as a tangent: the angle is taken as π/2 and a single distance results.
        If CenterLength * Sin(InnerAngle) / RADADJ + OneDegree >= 1 Then
            Angle = PI / 2
            'This gives me the full sine A/Sin(A)=B/Sin(B)=C/Sin(C)
            A = PI - Angle - InnerAngle
            TempConnectionLength(0) = Sqrt(CenterLength ^ 2 + RADADJ ^ 2 - 2 * CenterLength * _
            RADADJ * Cos(A))
        Else
            ' Otherwise the acute solution and its obtuse partner are both found, each giving a
            ' distance along the line by the law of cosines, and the one landing nearer the line's
            ' current end is kept. A start at (0, 0) heading along x, with centre (10, 0) and
            ' radius 5, gives distances 15 and 5, so a line ending at (6, 0) is moved to end at
            ' (5, 0).
            Angle = Asin(CenterLength * Sin(InnerAngle) / RADADJ)
            A = PI - Angle - InnerAngle
            TempConnectionLength(0) = Sqrt(CenterLength ^ 2 + RADADJ ^ 2 - 2 * CenterLength * _
            RADADJ * Cos(A))
            TempXY(0) = ALX + TempConnectionLength(0) * Cos(LineAngle)
            TempXY(1) = ALY + TempConnectionLength(0) * Sin(LineAngle)
            ConnectionLength(0) = Sqrt((TempXY(0) - LineSeg.EndX) ^ 2 + (TempXY(1) - LineSeg.EndY) ^ 2)
            'This is for the obtuse angle or the one greater than 90 degrees
            Angle = PI - Angle
            A = PI - Angle - InnerAngle
            TempConnectionLength(1) = Sqrt(CenterLength ^ 2 + RADADJ ^ 2 - 2 * CenterLength * _
            RADADJ * Cos(A))
            TangentLoc(0) = ALX + TempConnectionLength(1) * Cos(LineAngle)
            TangentLoc(1) = ALY + TempConnectionLength(1) * Sin(LineAngle)
            ConnectionLength(1) = Sqrt((TangentLoc(0) - LineSeg.EndX) ^ 2 + (TangentLoc(1) - LineSeg.EndY) ^ 2)
            If ConnectionLength(1) < ConnectionLength(0) Then
                TempConnectionLength(0) = TempConnectionLength(1)
            End If

        End If
        TempXY(0) = ALX + TempConnectionLength(0) * Cos(LineAngle)
        TempXY(1) = ALY + TempConnectionLength(0) * Sin(LineAngle)

        LineSeg.EndX = TempXY(0)
        LineSeg.EndY = TempXY(1)
        Return t_Line

    End Function
    ''' <summary>
    ''' Joint styles. 0 is Miter, the value every field of a fresh CompSettings holds.
    ''' </summary>
    Public Enum ConstructionType
        Miter = 0
        LapSillThrough = 1
        LapHeadThrough = 2
        LapSideThrough = 3
    End Enum
    ''' <summary>
    ''' A segment's place within its loop. 0, None, is what every new CompSegment holds.
    ''' </summary>
    Public Enum Orientation
        None = 0
        Sill = 1
        LeftSide = 2
        Head = 3
        RightSide = 4
        LeftStepHead = 5
        RightStepHead = 6
        OctagonHead = 7
    End Enum
    ''' <summary>
    ''' Corners of an arc's bounding box from GetArcWidthHeight: StartPoint holds the minimum x and
    ''' y, and EndPoint the maximum.
    ''' </summary>
    Public Structure RadiusBox
        Dim StartPoint As Point
        Dim EndPoint As Point
    End Structure
    ''' <summary>
    ''' One commodity panel: its rectangle from StartX to EndY, and its outline loop in oSegs.
    ''' </summary>
    Public Structure StileRail
        Dim StartX, StartY As Single
        Dim EndX, EndY As Single
        Dim Width, Height As Single
        Dim oSegs() As CompSegment
        Dim PanelType As String
        Dim Row As Integer
    End Structure
    ''' <summary>
    ''' Joint amounts and construction choices read by GetSettings. The three O values are the base
    ''' amounts for sill, side and head, each T value is added when a joint calls for it, and the
    ''' remaining fields choose the ConstructionType for each kind of joint.
    ''' </summary>
    Public Structure CompSettings
        Dim SillO As Single
        Dim SideO As Single
        Dim HeadO As Single
        Dim SillT As Single
        Dim SideT As Single
        Dim HeadT As Single
        Dim RectSill As ConstructionType
        Dim RectHead As ConstructionType
        Dim PolyPointHead As ConstructionType
        Dim PolyPointSill As ConstructionType
        Dim PolyTrapSSide As ConstructionType
        Dim PolyTrapTSide As ConstructionType
        Dim PolyClipHead As ConstructionType
        Dim PolyParaSill As ConstructionType
        Dim PolyParaHead As ConstructionType
        Dim RadSill As ConstructionType
        Dim RadEyeSill As ConstructionType
        Dim RadQEyeTSide As ConstructionType
        Dim RadExtEyeSide As ConstructionType
        Dim RadGothicHead As ConstructionType
    End Structure
    ''' <summary>
    ''' One segment of a closed loop, together with everything CalcCompLengths and GetSettings
    ''' derive for it.
    ''' </summary>
    Public Structure CompSegment
        Dim SegList As SegmentList
        Dim Seg As ISegment
        Dim Orientation As Orientation
        Dim LineSeg As LineSegment
        Dim RadSeg As RadiusSegment
        ''' <summary>
        ''' Corner angles at the start and end joints, set in the first pass of CalcCompLengths.
        ''' </summary>
        Dim StartAngle As Double
        Dim EndAngle As Double
        ''' <summary>
        ''' Cut angles at each end, −1 until GetSettings sets them.
        ''' </summary>
        Dim StartCutAngle As Double
        Dim EndCutAngle As Double
        ''' <summary>
        ''' Trimmed corner points, shared with the neighbouring segments.
        ''' </summary>
        Dim StartPoint As Point
        Dim EndPoint As Point
        ''' <summary>
        ''' The projected length for a line, or the arc length for an arc.
        ''' </summary>
        Dim CompLength As Double
        ''' <summary>
        ''' For arcs, the radius including HeadO and HeadT, and the radius including only HeadO;
        ''' both are zero for lines.
        ''' </summary>
        Dim OSRadius As Single
        Dim ISRadius As Single
        ''' <summary>
        ''' Overall width and height of the whole loop, stored only on element 0.
        ''' </summary>
        Dim OAWidth, OAHeight As Single
        ''' <summary>
        ''' Bounding box of the trimmed arc.
        ''' </summary>
        Dim RadiusBox As RadiusBox
    End Structure

End Class
