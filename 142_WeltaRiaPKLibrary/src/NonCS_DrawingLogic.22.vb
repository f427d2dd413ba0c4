' Builds the dimension lines for unit drawings: per-row overall widths for corner units, pocket
' and leaf widths for sliding doors, tip-to-tip label text, and the settings object that controls
' all of them. The drawing routines with bodies append DrawDimensionClass entries to
' caller-supplied lists through AddDrawDimension, with the distance text made by
' ConvertDistanceForDisplay. The Position routines then flip and offset a group of those lines
' through SetDimensionLineCoordinates. They write the next free coordinate back through ByRef
' parameters, so later groups stack further out on the same side. Several Overridable members here
' are empty hooks or return their default argument unchanged.
Option Strict On
Option Explicit On
Imports System.Drawing
Imports System.Runtime.InteropServices.Marshal
Imports WeltaRia.PKLibrary.LibraryObject
Imports WeltaRia.PKLibrary.PKRenderControl

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' For each windowset, adds window and mull widths to a "side 1" or "side 2" total, merges
    ''' windowsets that share the same StartY, and then emits two overall lines per row. The side 1
    ''' line starts at Side1StartX and runs rightward. The side 2 line ends at Side2EndX and runs
    ''' leftward by its width.
    ''' </summary>
    Protected Overridable Sub DrawDimensionLinesMain_CornerUnit(ByVal Sourcewrap As WeltaRia.MIREVELWrapping, ByRef sText As String, ByRef oDrawingSettings As NonCS_DrawingLogic.DimensionDrawingSettings,
                                           ByRef lHLinesAll As List(Of DrawDimensionClass), ByRef lWidthLinesOA As List(Of DrawDimensionClass))

        ' Keyed by windowset StartY, so windowsets on the same row combine into one pair of lines
        ' instead of one pair each.
        Dim dict As New Dictionary(Of Single, CornerUnitOverallDimensionLineDetails)
        Dim nSideNumber As Integer
        Dim sidedim As WeltaRia.Dimension
        Dim mc As CornerUnitOverallDimensionLineDetails


        ' Declared outside both loops, so the side survives into later windows and later
        ' windowsets. It changes only when a corner unit window answers "Corner Unit Location"
        ' differently. Windows seen before any corner unit count toward side 1.
        Dim sSide As String = "Side 1"
        ' Decides which side mull widths go to. It becomes 2 at the first "Angled Mull" and is
        ' never reset, not even for the next windowset.
        nSideNumber = 1

        For Each win As WeltaRia.AWindowset In Sourcewrap.WindowSets
            mc = New CornerUnitOverallDimensionLineDetails
            For Each win1 As WeltaRia.AWindow In win.Windows
                If win1.ProductConfiguration = ProductConfigurations.CornerUnit Then
                    sidedim = win1.Dimensions("Corner Unit Location")
                    If sidedim IsNot Nothing AndAlso sidedim.CurrentAnswer IsNot Nothing Then
                        If Not sidedim.CurrentAnswerBackendName = sSide Then
                            sSide = sidedim.CurrentAnswerBackendName
                        End If
                    End If
                End If
                ' Every window adds its width to the current side, not only corner unit windows.
                ' Side 1 keeps the smallest StartX and side 2 keeps the largest EndX. Any other
                ' location answer adds the window to neither side.
                Select Case sSide
                    Case "Side 1"
                        If win1.StartX < mc.Side1StartX Then mc.Side1StartX = win1.StartX
                        mc.Side1Width += win1.Width
                    Case "Side 2"
                        If win1.EndX > mc.Side2EndX Then mc.Side2EndX = win1.EndX
                        mc.Side2Width += win1.Width
                End Select
            Next win1

            ' An angled mull contributes the mitered frame offset to both sides instead of its own
            ' width. For example, an offset of 1.5 turns side widths of 30 and 40 into 31.5 and
            ' 41.5. Other mulls add their width to the side chosen by nSideNumber.
            For Each w As WeltaRia.Mull In win.mulls


                ' The lookup can yield Nothing when the mull has no such question; the next line
                ' checks for it.
                Dim m As ExtensibleMullQuestion = w.Questions.Item("Mull Angle Type")
                If m IsNot Nothing AndAlso m.CurrentAnswerBackendName = "Angled Mull" Then
                    nSideNumber = 2
                    Dim offset As Single = GetMiteredCornerOverallFrameOffset(win)
                    mc.Side1Width += offset
                    mc.Side2Width += offset
                ElseIf nSideNumber = 1 Then
                    mc.Side1Width += w.Width
                Else
                    mc.Side2Width += w.Width
                End If
            Next w
            ' maxSideWidth ends up holding the largest right mull width, and only that one
            ' width is added, once, to the current side.
            If win.RightMulls IsNot Nothing AndAlso win.RightMulls.Count > 0 Then
                ' Starting at Single.MinValue lets any real width replace it, so the check below
                ' is true whenever at least one right mull was read.
                Dim maxSideWidth As Single = Single.MinValue
                For Each m As WeltaRia.Mull In win.RightMulls
                    If m.Width > maxSideWidth Then
                        maxSideWidth = m.Width
                    End If
                Next m
                If maxSideWidth > Single.MinValue Then
                    ' nSideNumber is only ever 1 or 2 here, so the empty Case Else never adds
                    ' anything.
                    Select Case nSideNumber
                        Case 1
                            mc.Side1Width += maxSideWidth
                        Case 2
                            mc.Side2Width += maxSideWidth
                        Case Else
                    End Select
                End If
            End If
            ' A later windowset on an existing row is folded into that row's details with Merge
            ' rather than replacing them.
            If dict.ContainsKey(win.StartY) Then
                dict.Item(win.StartY).Merge(mc)
            Else
                dict.Add(win.StartY, mc)
            End If
        Next win

        ' Example: Side1StartX 0 and Side1Width 48 give a line from 0 to 48. Side2EndX 120 and
        ' Side2Width 36 give a line from 84 to 120. Both lines sit at 10000 - StartY, so a row
        ' with StartY 20 is drawn at 9980.
        For Each c As KeyValuePair(Of Single, CornerUnitOverallDimensionLineDetails) In dict
            ' sText is ByRef, so after the loop the caller holds the text of the last side 2 line.
            sText = ConvertDistanceForDisplay(c.Value.Side1Width, oDrawingSettings)
            AddDrawDimension(lHLinesAll, lWidthLinesOA, c.Value.Side1StartX, c.Value.Side1StartX + c.Value.Side1Width, 10000 - c.Key, sText,
                             oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)
            sText = ConvertDistanceForDisplay(c.Value.Side2Width, oDrawingSettings)
            AddDrawDimension(lHLinesAll, lWidthLinesOA, c.Value.Side2EndX - c.Value.Side2Width, c.Value.Side2EndX, 10000 - c.Key, sText,
                             oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)
        Next

    End Sub

    ''' <summary>
    ''' Turns relative locations (next to or opposite the short side) into Left or Right, flips the
    ''' group's direction when the facing rules call for it, and places it at the next free X on
    ''' that side. Left moves outward with a negative gap and right with a positive one. The new
    ''' next-free X is returned through the ByRef argument.
    ''' </summary>
    Private Sub PositionVerticalDimensionLines(ByVal drawingSettings As DimensionDrawingSettings, ByVal detailSettings As DimensionDrawingDetail, ByVal dimensionLines As List(Of DrawDimensionClass),
                                               ByVal shortSideOnLeft As Boolean, ByVal gap As Single, ByRef leftNextX As Single, ByRef rightNextX As Single)

        Dim place As VerticalDimensionLocations = detailSettings.HeightLocation
        ' Example: NextToUnitShortSide with shortSideOnLeft True becomes Left, and
        ' OppositeUnitShortSide becomes Right. Left and Right pass through unchanged.
        Select Case place
            Case VerticalDimensionLocations.NextToUnitShortSide
                If shortSideOnLeft Then
                    place = VerticalDimensionLocations.Left
                Else
                    place = VerticalDimensionLocations.Right
                End If
            Case VerticalDimensionLocations.OppositeUnitShortSide
                If shortSideOnLeft Then
                    place = VerticalDimensionLocations.Right
                Else
                    place = VerticalDimensionLocations.Left
                End If
        End Select

        ' Right-side lines flip when either the global setting or the detail faces outward.
        ' Left-side lines flip only when the global setting is not outward and the detail faces
        ' inward.
        If (place = VerticalDimensionLocations.Right AndAlso (drawingSettings.FaceDimensionsOutward OrElse detailSettings.HeightFacingDirection = DimensionFacingDirections.Outward)) OrElse _
           (place = VerticalDimensionLocations.Left AndAlso (Not drawingSettings.FaceDimensionsOutward) AndAlso (detailSettings.HeightFacingDirection = DimensionFacingDirections.Inward)) Then
            For Each l As DrawDimensionClass In dimensionLines
                l.SwapStartEndCoordindates()
            Next l
        End If

        ' Any location other than Left, including values the Select above did not resolve, is
        ' placed on the right.
        If place = VerticalDimensionLocations.Left Then
            leftNextX = SetDimensionLineCoordinates(dimensionLines, leftNextX, -gap, drawingSettings.RoundingTolerance)
        Else
            rightNextX = SetDimensionLineCoordinates(dimensionLines, rightNextX, gap, drawingSettings.RoundingTolerance)
        End If

    End Sub

    ''' <summary>
    ''' Horizontal counterpart of the vertical placement, without short-side resolution. Top stacks
    ''' with a positive gap and bottom with a negative gap, and the facing-flip rule mirrors the one
    ''' used for Right and Left.
    ''' </summary>
    Private Sub PositionHorizontalDimensionLines(ByVal drawingSettings As DimensionDrawingSettings, ByVal detailSettings As DimensionDrawingDetail,
                                                 ByVal dimensionLines As List(Of DrawDimensionClass), ByVal gap As Single, ByRef topNextY As Single, ByRef bottomNextY As Single)

        Dim place As HorizontalDimensionLocations = detailSettings.WidthLocation

        If (place = HorizontalDimensionLocations.Top AndAlso (drawingSettings.FaceDimensionsOutward OrElse detailSettings.WidthFacingDirection = DimensionFacingDirections.Outward)) OrElse _
           (place = HorizontalDimensionLocations.Bottom AndAlso Not drawingSettings.FaceDimensionsOutward AndAlso detailSettings.WidthFacingDirection = DimensionFacingDirections.Inward) Then
            For Each l As DrawDimensionClass In dimensionLines
                l.SwapStartEndCoordindates()
            Next l
        End If

        ' Any location other than Top is treated as bottom.
        If place = HorizontalDimensionLocations.Top Then
            topNextY = SetDimensionLineCoordinates(dimensionLines, topNextY, gap, drawingSettings.RoundingTolerance)
        Else
            bottomNextY = SetDimensionLineCoordinates(dimensionLines, bottomNextY, -gap, drawingSettings.RoundingTolerance)
        End If

    End Sub

    ''' <summary>
    ''' Overridable entry point that by default just applies the shared horizontal placement to
    ''' individual-detail lines.
    ''' </summary>
    Protected Overridable Sub PositionHorizontalDimensionLinesForIndividualDetails(ByVal DrawingSettings As DimensionDrawingSettings, ByVal DetailSettings As DimensionDrawingDetail, ByVal DimensionLines As List(Of DrawDimensionClass), ByVal Gap As Single, ByRef TopNextY As Single, ByRef BottomNextY As Single)

        PositionHorizontalDimensionLines(DrawingSettings, DetailSettings, DimensionLines, Gap, TopNextY, BottomNextY)

    End Sub

    ''' <summary>
    ''' Orders radius lines by start coordinate and shifts every second one (the 2nd, 4th, and so
    ''' on) by fGap, so neighbouring labels alternate between two offsets. Example: starts 10, 10
    ''' and 25 become keys 10, 11 and 25, and only the line at key 11 is moved.
    ''' </summary>
    Private Sub PositionRadiusDimensionLines(ByVal radiusLines As List(Of DrawDimensionClass), ByVal fGap As Single)

        'first sort the radius dimensions by coordinate
        Dim dict As New SortedDictionary(Of Single, DrawDimensionClass)
        For Each a As DrawDimensionClass In radiusLines
            If dict.ContainsKey(a.StartCoordinate) Then
                ' A duplicate start gets the next free key one unit higher. This only affects
                ' ordering; the line's own StartCoordinate is left as it was.
                dict.Add(GetNextStartCoord(dict, a.StartCoordinate), a)
            Else
                dict.Add(a.StartCoordinate, a)
            End If
        Next a

        ' Starting at -1 leaves the first line in sorted order unmoved, and the sign flips after
        ' each line.
        Dim sign = -1

        For Each nStartCoord As Single In dict.Keys
            Dim d As DrawDimensionClass = dict.Item(nStartCoord)
            If sign = 1 Then
                d.LineCoordindate += fGap
            End If
            sign = sign * -1
        Next nStartCoord
    End Sub

    ''' <summary>
    ''' Recursively adds 1 until the key is unused. Example: with keys 5 and 6 present and 5 passed
    ''' in, it tries 6 and then returns 7.
    ''' </summary>
    Private Function GetNextStartCoord(ByVal keys As SortedDictionary(Of Single, DrawDimensionClass), ByVal currentPosition As Single) As Single
        currentPosition += 1
        If keys.ContainsKey(currentPosition) Then
            currentPosition = GetNextStartCoord(keys, currentPosition)
        End If
        Return currentPosition
    End Function

    ''' <summary>
    ''' When any windowset is a sliding door type, turns off the overall, tip-to-tip and individual
    ''' width details in oDrawingSettings. It then draws track, pocket and leaf widths for each
    ''' windowset that has an "Overall Track Length" dimension. Overall track lines go to
    ''' lWidthLinesOA, and pocket and leaf lines go to lWidthLinesWin.
    ''' </summary>
    Protected Sub DrawMultiPanelSlidingDoorDimensionLines(ByVal SourceWrap As WeltaRia.MIREVELWrapping, ByVal oDrawingSettings As NonCS_DrawingLogic.DimensionDrawingSettings,
                                                          ByVal lHLinesAll As List(Of DrawDimensionClass), ByVal lWidthLinesOA As List(Of DrawDimensionClass), ByVal lWidthLinesWin As List(Of DrawDimensionClass),
                                                          ByVal fOAWidth As Single, ByVal fOAStartX As Single, ByVal fOAEndX As Single)

        Dim bHasPocketDoors As Boolean = False
        Dim DesignerProductType As ProductTypes
        Dim FinalOverallDim As WeltaRia.Dimension
        Dim pocketLengthDim As WeltaRia.Dimension
        Dim pocketLocationQuestion As WeltaRia.Question
        Dim sPocketLocation As String
        Dim sDisplay As String = String.Empty

        ' Stops at the first sliding door type found; one is enough to switch the section over.
        For Each oSrcWindowset As WeltaRia.AWindowset In SourceWrap.WindowSets
            DesignerProductType = GetDrawingProductType(oSrcWindowset)
            Select Case DesignerProductType
                Case ProductTypes.SlidingDoor, ProductTypes.MultiPanelSlidingDoor, ProductTypes.SlidingDoorInSwing
                    bHasPocketDoors = True
                    Exit For
            End Select
        Next oSrcWindowset

        If bHasPocketDoors = True Then
            'Remove the overall width and the individual details from the section
            sDisplay = String.Empty
            oDrawingSettings.OverallDetails.Draw = False
            oDrawingSettings.TipToTipDetails.Draw = False
            oDrawingSettings.IndividualDetails.ShowWidth = False
            For Each oSrcWindowset As WeltaRia.Windowset In SourceWrap.WindowSets
                FinalOverallDim = oSrcWindowset.Dimensions("Overall Track Length")
                ' Windowsets without an "Overall Track Length" dimension add no lines at all.
                If Not FinalOverallDim Is Nothing Then
                    DesignerProductType = GetDrawingProductType(oSrcWindowset)
                    Select Case DesignerProductType
                        Case ProductTypes.SlidingDoor
                            pocketLengthDim = oSrcWindowset.Dimensions("Pocket Length")
                            pocketLocationQuestion = oSrcWindowset.LayoutQuestions("Pocket Location")

                            sDisplay = ConvertDistanceForDisplay(FinalOverallDim.Value, oDrawingSettings)
                            AddDrawDimension(lHLinesAll, lWidthLinesOA, fOAStartX, FinalOverallDim.Value, Single.MaxValue, sDisplay,
                                                                 oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)

                            ' Without both the pocket length and the pocket location, only the
                            ' overall track line is drawn. A location answer other than "Left" or
                            ' "Right" also draws nothing more.
                            If pocketLengthDim IsNot Nothing AndAlso pocketLocationQuestion IsNot Nothing Then
                                sPocketLocation = pocketLocationQuestion.CurrentAnswerBackendName

                                Select Case sPocketLocation
                                    ' Pocket first, then the leaf right after it. Example: pocket
                                    ' 40 and fOAWidth 36 give a leaf line from 40 to 76.
                                    Case "Left"
                                        'Draw Pocket Length Dimension

                                        sDisplay = ConvertDistanceForDisplay(pocketLengthDim.Value, oDrawingSettings)
                                        AddDrawDimension(lHLinesAll, lWidthLinesWin, fOAStartX, pocketLengthDim.Value, Single.MaxValue, sDisplay,
                                                         oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)

                                        'Draw Leaf Length Dimensions 
                                        sDisplay = ConvertDistanceForDisplay(fOAWidth, oDrawingSettings)
                                        AddDrawDimension(lHLinesAll, lWidthLinesWin, pocketLengthDim.Value, pocketLengthDim.Value + fOAWidth, Single.MaxValue, sDisplay,
                                                         oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)

                                    ' Leaf first from the start, then the pocket beyond the
                                    ' overall end. Example: fOAEndX 100 and pocket 40 give a
                                    ' pocket line from 100 to 140.
                                    Case "Right"
                                        'Draw Leaf Length Dimension
                                        sDisplay = ConvertDistanceForDisplay(fOAWidth, oDrawingSettings)
                                        AddDrawDimension(lHLinesAll, lWidthLinesWin, fOAStartX, fOAWidth, Single.MaxValue, sDisplay,
                                                         oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)

                                        'Draw Pocket Length Dimension
                                        sDisplay = ConvertDistanceForDisplay(pocketLengthDim.Value, oDrawingSettings)
                                        AddDrawDimension(lHLinesAll, lWidthLinesWin, fOAEndX, fOAEndX + pocketLengthDim.Value, Single.MaxValue, sDisplay,
                                                                 oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)
                                End Select
                            End If
                        ' Pockets at both ends of the track. Example: track 160, pocket 40 and
                        ' fOAWidth 80 give a leaf line from 40 to 120 and a closing pocket line
                        ' from 120 to 160.
                        Case ProductTypes.MultiPanelSlidingDoor
                            pocketLengthDim = oSrcWindowset.Dimensions("Pocket Length")
                            sDisplay = ConvertDistanceForDisplay(FinalOverallDim.Value, oDrawingSettings)
                            AddDrawDimension(lHLinesAll, lWidthLinesOA, fOAStartX, FinalOverallDim.Value, Single.MaxValue, sDisplay,
                                                                 oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)
                            If pocketLengthDim IsNot Nothing Then

                                'Draw Pocket Length Dimension
                                sDisplay = ConvertDistanceForDisplay(pocketLengthDim.Value, oDrawingSettings)
                                AddDrawDimension(lHLinesAll, lWidthLinesWin, fOAStartX, pocketLengthDim.Value, Single.MaxValue, sDisplay,
                                                                     oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)
                                'Draw Leaf Length Dimensions 
                                sDisplay = ConvertDistanceForDisplay(fOAWidth, oDrawingSettings)
                                AddDrawDimension(lHLinesAll, lWidthLinesWin, pocketLengthDim.Value, pocketLengthDim.Value + fOAWidth, Single.MaxValue, sDisplay,
                                                                     oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)
                                'Draw Pocket Length Dimensions 
                                sDisplay = ConvertDistanceForDisplay(pocketLengthDim.Value, oDrawingSettings)
                                AddDrawDimension(lHLinesAll, lWidthLinesWin, FinalOverallDim.Value - pocketLengthDim.Value, FinalOverallDim.Value, Single.MaxValue, sDisplay,
                                                                     oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)
                            End If
                        ' Only the leaf line is drawn here, with no overall track line, even
                        ' though the overall details were switched off above.
                        Case ProductTypes.SlidingDoorInSwing
                            'Draw Leaf Length Dimension
                            sDisplay = ConvertDistanceForDisplay(fOAWidth, oDrawingSettings)
                            AddDrawDimension(lHLinesAll, lWidthLinesWin, fOAStartX, fOAWidth, Single.MaxValue, sDisplay,
                                                         oDrawingSettings.OverallDetails.FontSize, oDrawingSettings.OverallDetails.FontFamily, oDrawingSettings.OverallDetails.Color)
                    End Select
                End If
            Next oSrcWindowset
        End If

    End Sub

    ''' <summary>
    ''' Overridable hook for extra window dimension lines; it adds nothing by default.
    ''' </summary>
    Protected Overridable Sub DrawMiscWindowDimensionLines(ByVal SourceWrap As WeltaRia.MIREVELWrapping, ByVal SectionToDraw As WeltaRia.DrawingSection, ByVal DrawingSettings As DimensionDrawingSettings,
                                                    ByVal WidthDetailLines As List(Of DrawDimensionClass), ByVal HeightDetailLines As List(Of DrawDimensionClass), ByVal ExistingVerticaLines As List(Of DrawDimensionClass),
                                                    ByVal ExistingHorizontalLines As List(Of DrawDimensionClass))

    End Sub

    ''' <summary>
    ''' Overridable hook for additional dimension lines; it adds nothing by default.
    ''' </summary>
    Protected Overridable Sub DrawAdpDimensionLines(ByVal sourceWrap As WeltaRia.MIREVELWrapping, ByVal sectionToDraw As WeltaRia.DrawingSection, ByVal drawingSettings As DimensionDrawingSettings,
                                                    ByVal widthLines As List(Of DrawDimensionClass), ByVal heightLines As List(Of DrawDimensionClass), ByVal existingVerticaLines As List(Of DrawDimensionClass),
                                                    ByVal existingHorizontalLines As List(Of DrawDimensionClass))

    End Sub

    ''' <summary>
    ''' Overridable hook for tip-to-tip lines; it adds nothing by default, and the label text comes
    ''' from GetTipToTipDimensionLineText.
    ''' </summary>
    Protected Overridable Sub DrawTipToTipDimensionLines(ByVal SourceWrap As WeltaRia.MIREVELWrapping, ByVal SectionToDraw As WeltaRia.DrawingSection, ByVal DrawingSettings As DimensionDrawingSettings,
                                                    ByVal WidthDetailLines As List(Of DrawDimensionClass), ByVal HeightDetailLines As List(Of DrawDimensionClass), ByVal ExistingVerticalLines As List(Of DrawDimensionClass),
                                                    ByVal ExistingHorizontalLines As List(Of DrawDimensionClass))

    End Sub

    ''' <summary>
    ''' Delegates to the library function of the same name in "WindowDimensionLogic", passing the
    ''' windowset as the only parameter. The corner unit routine adds the result to both side widths
    ''' for each angled mull.
    ''' </summary>
    Public Overridable Function GetMiteredCornerOverallFrameOffset(ByVal CornerUnit As AWindowset) As Single
        Const FUNCTIONNAME As String = "GetMiteredCornerOverallFrameOffset"
        Dim Params(0) As Object
        Params(0) = CornerUnit
        Dim nReturnValue As Single = 0
        ' Convert.ToSingle turns a Nothing result into 0, so a missing value adds no offset.
        nReturnValue = System.Convert.ToSingle(LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", FUNCTIONNAME, Params))
        Return nReturnValue
    End Function

    <Obsolete("New function DataAccess.GetStandardPKMessageTranslation should be used instead")>
    Public Overridable Function GetStandardPkIlbraryStringsMessage(ByVal param As String) As String
        Return DataAccess.TranslateMessage(param, WeltaRia.TranslationTables.StandardPklibraryStrings)
    End Function

    ''' <summary>
    ''' Builds a label from a translated prefix for the measurement type, a " - " separator and the
    ''' display distance. Example: FixedGlass with 30 yields the glass prefix, then " - ", then the
    ''' converted 30. The bay/bow transom and sill types and any unlisted type get the distance
    ''' only.
    ''' </summary>
    Public Overridable Function GetTipToTipDimensionLineText(ByVal Value As Single, ByVal MeasurementType As WeltaRia.TipToTipTypes,
                                                             ByVal DrawingSettings As DimensionDrawingSettings) As String
        Dim sText As String = String.Empty
        Select Case MeasurementType
            Case WeltaRia.TipToTipTypes.BayBowTransomToSill, WeltaRia.TipToTipTypes.BayBowSillToTransom
            Case WeltaRia.TipToTipTypes.BayBowCap
                sText = DataAccess.GetStandardPKMessageTranslation(2001, "BM")
            Case WeltaRia.TipToTipTypes.FixedGlass
                sText = DataAccess.GetStandardPKMessageTranslation(2002, "Glass")
            Case WeltaRia.TipToTipTypes.SingleDoubleHungBalanced
                sText = DataAccess.GetStandardPKMessageTranslation(2003, "Inside Jamb")
            Case WeltaRia.TipToTipTypes.SingleHungMeeting
                sText = DataAccess.GetStandardPKMessageTranslation(2004, "MO")
            Case WeltaRia.TipToTipTypes.SingleHungRainScreen
                sText = DataAccess.GetStandardPKMessageTranslation(2005, "RO")
        End Select
        ' The separator is added only when a prefix exists, so an empty translation leaves just
        ' the distance with no dangling dash.
        If Not String.IsNullOrEmpty(sText) Then
            sText &= " - "
        End If

        sText &= ConvertDistanceForDisplay(Value, DrawingSettings)

        Return sText
    End Function


    ''' <summary>
    ''' Order matters: the bay/bow defaults are set first, then the Q&amp;A settings run, so any
    ''' value they set for these flags takes precedence. Suffix defaults come next, and the
    ''' dimension-detail colour is forced last.
    ''' </summary>
    Protected Overridable Function GetDimensionDrawingSettings(ByVal SourceWrap As WeltaRia.MIREVELWrapping, Optional ByVal SectionToDraw As WeltaRia.DrawingSection = Nothing) As DimensionDrawingSettings
        Dim oReturnValue As New DimensionDrawingSettings
        'turn off individual and overall widths for bay/bows
        If SourceWrap.WindowSets.Count > 0 AndAlso UseNewBayBowDimensionLineLogic(SourceWrap.WindowSets(0).ProductConfiguration) Then
            ' Only the first windowset's product configuration decides whether widths are hidden
            ' for the whole drawing.
            oReturnValue.IndividualDetails.ShowWidth = False
            oReturnValue.OverallDetails.ShowWidth = False
        End If


        'load in settings based on Q&A values
        oReturnValue.UpdateSettingFromQA(SourceWrap)

        'Set defaults for suffixes
        oReturnValue.DefaultTextSuffix(DataAccess)

        If Not SectionToDraw Is Nothing AndAlso DrawMeNumberIsDimensionDetail(SectionToDraw) Then
            oReturnValue.DimensionDetails.Draw = True
            oReturnValue.DimensionDetails.Color = Color.FromName("Blue")
            ' Color.FromName gives a colour whose ToArgb is 0 for an unrecognised name, so this
            ' falls back to the built-in Blue.
            If oReturnValue.DimensionDetails.Color.ToArgb = 0 Then
                oReturnValue.DimensionDetails.Color = Color.Blue
            End If
        End If

        Return oReturnValue

    End Function

    ''' <summary>
    ''' Overridable hook for per-window colouring; by default it keeps the colour passed in.
    ''' </summary>
    Protected Overridable Function GetColorForWindowDimension(ByVal DefaultColor As Drawing.Color, ByVal SourceWindow As WeltaRia.AWindow,
                                                              ByVal DimensionType As WeltaRia.MeasurementTypes, ByVal SectionToDraw As WeltaRia.DrawingSection) As System.Drawing.Color

        Return DefaultColor

    End Function

    ''' <summary>
    ''' Overridable hook for per-windowset colouring; by default it keeps the colour passed in.
    ''' </summary>
    Protected Overridable Function GetColorForWindowsetDimension(ByVal DefaultColor As Drawing.Color, ByVal SourceWindowset As WeltaRia.AWindowset,
                                                              ByVal DimensionType As WeltaRia.MeasurementTypes, ByVal SectionToDraw As WeltaRia.DrawingSection) As System.Drawing.Color

        Return DefaultColor

    End Function


    ''' <summary>
    ''' Convenience overload that uses a rounding tolerance of 0. The Position routines instead call
    ''' the four-argument form with the tolerance from the drawing settings.
    ''' </summary>
    Protected Function SetDimensionLineCoordinates(ByVal lines As List(Of DrawDimensionClass), ByVal firstLineCoord As Single, ByVal gap As Single) As Single

        Return SetDimensionLineCoordinates(lines, firstLineCoord, gap, 0)

    End Function

End Class
