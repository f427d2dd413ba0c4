' Turns grille bars on a glass into bill-of-materials rows. GetNotchLocations fills a bar row's
' Notches list with a default entry plus one entry for each other bar that crosses or ends on it,
' and counts its joints by kind. ParseGrilleBars then walks those entries to cut the bars picked
' by the settings into pieces between crossings. It also merges rows of matching length, radius
' and cut angles into one row with a summed quantity. GetRadiusGrilleBarBOMType, through
' IsRadiusScallop, tells a plain radius bar from a scallop, which gets only the default notch
' entry, so Notches must be filled before ParseGrilleBars reads them.
Option Explicit On
Option Strict Off
Imports System.Collections.Generic
Imports ZALDETIA.Debug.SysDebugger
Imports Microsoft.VisualBasic.ControlChars
Imports WeltaRia.TemplateMember.Attributes
Imports Microsoft.VisualBasic

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

#Region "Collect Grille Bars"
    ''' <summary>
    ''' Returns GBArrList itself after adding to it, clearing it and refilling it, so the caller's
    ''' list is changed in place. Each GBBomList entry with a GrilleBar is listed, and entries
    ''' without one are left out. Bars of the chosen stretch direction, or of either direction under
    ''' ParseBothHorzAndVertBars, are replaced by one piece per notch entry when those pieces have
    ''' length.
    ''' </summary>
    Public Function ParseGrilleBars(ByVal ow As Window, ByRef GBBomList() As GrilleBarBom, ByVal Settings As BillOfMaterials.GrilleBOMSettings, ByVal GBArrList As List(Of GrilleBarBom), ByVal oGlass As WeltaRia.Glass) As List(Of GrilleBarBom)
        Dim j As Integer
        ' Left at the enum default for ParseBoth and ParseNoBars; ParseBoth bypasses the direction
        ' test and ShowGrille blocks splitting, so neither case depends on it.
        Dim GrilleBarStretchType As GrilleBarTypes '0 = Horizontal GrilleBarTypes.Horizonal or 1 = Vertical GrilleBarTypes.Vertical
        Dim NewGBBom As GrilleBarBom = New GrilleBarBom
        Dim tmpGBBom As GrilleBarBom = New GrilleBarBom
        Dim CntChars As Single() = New Single(1) {}
        Dim ParseBoth As Boolean = False
        Dim ShowGrille As Boolean
        Dim StartXonGlass As Single
        Dim StartYonGlass As Single
        Dim C As Integer
        Dim CC As Integer
        Dim IgnoreThisGrille As Boolean

        ' Splitting is on unless ParseNoBars is chosen; even then the bars are still listed whole.
        ShowGrille = True
        If Settings.ParseSettings = BillOfMaterials.ParseSettings.ExtendHorizontalThruVertical Then
            GrilleBarStretchType = GrilleBarTypes.Horizonal
        ElseIf Settings.ParseSettings = BillOfMaterials.ParseSettings.ExtendVerticalThruHorizontal Then
            GrilleBarStretchType = GrilleBarTypes.Vertical
        ElseIf Settings.ParseSettings = BillOfMaterials.ParseSettings.ParseBothHorzAndVertBars Then
            ParseBoth = True
        ElseIf Settings.ParseSettings = BillOfMaterials.ParseSettings.ParseNoBars Then
            ShowGrille = False
        End If
        ' A bar touching at both ends gets straight work at both, one touching only at its start
        ' gets straight then fish, and the reverse for only its end; a bar touching at neither end
        ' keeps the end work it already had.
        For Each tmpGBBom In GBBomList
            If Not tmpGBBom.GrilleBar Is Nothing Then
                If tmpGBBom.GrilleBar.StartTouch AndAlso tmpGBBom.GrilleBar.EndTouch Then
                    tmpGBBom.EndWorkType.StartW = "straight"
                    tmpGBBom.EndWorkType.EndW = "straight"
                ElseIf tmpGBBom.GrilleBar.StartTouch AndAlso Not tmpGBBom.GrilleBar.EndTouch Then
                    tmpGBBom.EndWorkType.StartW = "straight"
                    tmpGBBom.EndWorkType.EndW = "fish"
                ElseIf Not tmpGBBom.GrilleBar.StartTouch AndAlso tmpGBBom.GrilleBar.EndTouch Then
                    tmpGBBom.EndWorkType.StartW = "fish"
                    tmpGBBom.EndWorkType.EndW = "straight"
                End If
                ' The whole bar is listed first and is removed only after splitting produces a
                ' piece with length.
                GBArrList.Add(tmpGBBom)
                ' Entry j marks where piece j starts and entry j+1 where it ends, with the last
                ' piece running to the bar's Length. Example with Length 30, notch lengths 0, 10,
                ' 20 and Stem_Thickness_X_Intersection 0.5: the pieces are 10, 20-10-0.5 = 9.5 and
                ' 30-20-0.5 = 9.5.
                If tmpGBBom.BarType = GrilleBarStretchType Or ParseBoth Then
                    If ShowGrille Then
                        For j = 0 To tmpGBBom.Notches.Count - 1
                            ' A fresh row for each piece, each counting once before the merge
                            ' below.
                            NewGBBom = New GrilleBarBom
                            NewGBBom.Quantity = 1
                            NewGBBom.BarCutAngle = tmpGBBom.BarCutAngle
                            NewGBBom.BarType = tmpGBBom.BarType
                            ' Select Case takes the first matching case, so with a single notch
                            ' entry j = 0 goes to Case 0 and not to the last-piece case.
                            Select Case j
                                Case 0
                                    ' With only one notch entry Notches(1) is out of range; the
                                    ' exception is swallowed and the row is kept only if its
                                    ' Length passes the test below.
                                    Try
                                        NewGBBom.Length = tmpGBBom.Notches(j + 1).Length
                                        ' Glass_Based measures pieces from the glass
                                        ' StartX/StartY, otherwise from DOStartX/DOStartY.
                                        If Settings.Glass_Based Then
                                            StartXonGlass = oGlass.StartX
                                            StartYonGlass = oGlass.StartY
                                        Else
                                            StartXonGlass = oGlass.DOStartX
                                            StartYonGlass = oGlass.DOStartY
                                        End If
                                        ' The first piece starts at the chosen origin plus
                                        ' Coping_Offset_4_Sides, along X for vertical bars and
                                        ' along Y for horizontal ones, and keeps the whole bar's
                                        ' other pair of coordinates.
                                        Select Case tmpGBBom.BarType
                                            Case GrilleBarTypes.Vertical
                                                NewGBBom.StartX = StartXonGlass + Settings.Coping_Offset_4_Sides
                                                NewGBBom.EndX = NewGBBom.StartX + NewGBBom.Length
                                                NewGBBom.StartY = tmpGBBom.StartY
                                                NewGBBom.EndY = tmpGBBom.EndY
                                            Case GrilleBarTypes.Horizonal
                                                NewGBBom.StartX = tmpGBBom.StartX
                                                NewGBBom.EndX = tmpGBBom.EndX
                                                NewGBBom.StartY = StartYonGlass + Settings.Coping_Offset_4_Sides
                                                NewGBBom.EndY = NewGBBom.StartY + NewGBBom.Length
                                        End Select
                                        ' First piece: straight at its outer end, fish where the
                                        ' first crossing cuts it.
                                        NewGBBom.EndWorkType.StartW = "straight"
                                        NewGBBom.EndWorkType.EndW = "fish"
                                    Catch ex As Exception
                                    End Try
                                ' Last piece runs from past the last notch and one stem thickness
                                ' to the bar's end; in the example above it starts at origin +
                                ' offset + 20 + 0.5 with length 9.5, fish at the notch and
                                ' straight at the end.
                                Case tmpGBBom.Notches.Count - 1
                                    NewGBBom.Length = tmpGBBom.Length - tmpGBBom.Notches(tmpGBBom.Notches.Count - 1).Length - Settings.Stem_Thickness_X_Intersection
                                    If Settings.Glass_Based Then
                                        StartXonGlass = oGlass.StartX
                                        StartYonGlass = oGlass.StartY
                                    Else
                                        StartXonGlass = oGlass.DOStartX
                                        StartYonGlass = oGlass.DOStartY
                                    End If
                                    Select Case tmpGBBom.BarType
                                        Case GrilleBarTypes.Vertical
                                            NewGBBom.StartX = StartXonGlass + Settings.Coping_Offset_4_Sides + tmpGBBom.Notches(tmpGBBom.Notches.Count - 1).Length + Settings.Stem_Thickness_X_Intersection
                                            NewGBBom.EndX = NewGBBom.StartX + NewGBBom.Length
                                            NewGBBom.StartY = tmpGBBom.StartY
                                            NewGBBom.EndY = tmpGBBom.EndY
                                        Case GrilleBarTypes.Horizonal
                                            NewGBBom.StartX = tmpGBBom.StartX
                                            NewGBBom.EndX = tmpGBBom.EndX
                                            NewGBBom.StartY = StartYonGlass + Settings.Coping_Offset_4_Sides + tmpGBBom.Notches(tmpGBBom.Notches.Count - 1).Length + Settings.Stem_Thickness_X_Intersection
                                            NewGBBom.EndY = NewGBBom.StartY + NewGBBom.Length
                                    End Select
                                    NewGBBom.EndWorkType.StartW = "fish"
                                    NewGBBom.EndWorkType.EndW = "straight"
                                ' Middle piece between two notches, shortened by one stem
                                ' thickness where the crossing bar passes and fish at both ends;
                                ' notches at 10 and 20 with stem 0.5 give length 9.5 starting at
                                ' origin + offset + 10.5.
                                Case Else
                                    NewGBBom.Length = tmpGBBom.Notches(j + 1).Length - tmpGBBom.Notches(j).Length - Settings.Stem_Thickness_X_Intersection
                                    If Settings.Glass_Based Then
                                        StartXonGlass = oGlass.StartX
                                        StartYonGlass = oGlass.StartY
                                    Else
                                        StartXonGlass = oGlass.DOStartX
                                        StartYonGlass = oGlass.DOStartY
                                    End If
                                    Select Case tmpGBBom.BarType
                                        Case GrilleBarTypes.Vertical
                                            NewGBBom.StartX = tmpGBBom.Notches(j).Length + Settings.Stem_Thickness_X_Intersection + StartXonGlass + Settings.Coping_Offset_4_Sides
                                            NewGBBom.EndX = NewGBBom.StartX + NewGBBom.Length
                                            NewGBBom.StartY = tmpGBBom.StartY
                                            NewGBBom.EndY = tmpGBBom.EndY
                                        Case GrilleBarTypes.Horizonal
                                            NewGBBom.StartX = tmpGBBom.StartX
                                            NewGBBom.EndX = tmpGBBom.EndX
                                            NewGBBom.StartY = tmpGBBom.Notches(j).Length + Settings.Stem_Thickness_X_Intersection + StartYonGlass + Settings.Coping_Offset_4_Sides
                                            NewGBBom.EndY = NewGBBom.StartY + NewGBBom.Length
                                    End Select
                                    NewGBBom.EndWorkType.StartW = "fish"
                                    NewGBBom.EndWorkType.EndW = "fish"
                            End Select
                            ' Zero or negative lengths, such as where two notches sit closer than
                            ' the stem thickness, are not listed.
                            If NewGBBom.Length > 0 Then
                                GBArrList.Add(NewGBBom)
                            End If
                        Next
                        ' Only the last piece built is tested, so the whole bar is removed
                        ' whenever that piece has positive length.
                        If NewGBBom.Length > 0 Then
                            GBArrList.Remove(tmpGBBom)
                        End If
                    End If
                End If
            End If
        Next

        ' Copies the list into an array for index-based merging; an empty list gives bound -1, an
        ' empty array and no loop passes.
        Dim GBArr(GBArrList.Count - 1) As GrilleBarBom
        For C = 0 To UBound(GBArr)
            GBArr(C) = GBArrList(C)
        Next
        ' Every pair of rows that still have quantity is compared; a match adds row j's quantity
        ' to row CC and zeroes row j, so row j is not compared again.
        For CC = 0 To UBound(GBArr)
            If GBArr(CC).Quantity > 0 Then
                For j = 0 To UBound(GBArr)
                    If GBArr(j).Quantity > 0 Then
                        IgnoreThisGrille = False
                        If CC <> j Then
                            ' The empty branch skips a pair made of one vertical and one
                            ' horizontal bar; every other pair, radius bars included, goes on to
                            ' the size checks.
                            If (GBArr(CC).BarType = GrilleBarTypes.Vertical And GBArr(j).BarType = GrilleBarTypes.Horizonal Or GBArr(CC).BarType = GrilleBarTypes.Horizonal And GBArr(j).BarType = GrilleBarTypes.Vertical) Then
                            Else
                                If GBArr(CC).OSRadius = GBArr(j).OSRadius Then
                                    ' Lengths are compared after rounding to three decimals, so
                                    ' 12.3454 and 12.3449 both give 12.345 and match.
                                    If Math.Round(GBArr(CC).Length, 3) = Math.Round(GBArr(j).Length, 3) Then
                                        ' Radius and both BarCutAngle entries, indexes 0 and 1,
                                        ' must also lie within 0.03125 of each other.
                                        If (GBArr(CC).OSRadius + 0.03125F > GBArr(j).OSRadius And GBArr(CC).OSRadius - 0.03125F < GBArr(j).OSRadius) Then
                                            If GBArr(CC).BarCutAngle(0) + 0.03125F > GBArr(j).BarCutAngle(0) And GBArr(CC).BarCutAngle(0) - 0.03125F < GBArr(j).BarCutAngle(0) Then
                                                'the are the same length
                                                If GBArr(CC).BarCutAngle(1) + 0.03125F > GBArr(j).BarCutAngle(1) And GBArr(CC).BarCutAngle(1) - 0.03125F < GBArr(j).BarCutAngle(1) Then
                                                    'and same cut angles
                                                    IgnoreThisGrille = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' The merged quantity stays on row CC, so totals are kept while row j
                            ' drops out of the count.
                            If IgnoreThisGrille Then
                                GBArr(CC).Quantity += GBArr(j).Quantity
                                GBArr(j).Quantity = 0
                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' The list is rebuilt from the array in the same order; merged-away rows remain with
        ' Quantity 0, so consumers must skip them.
        GBArrList.Clear()

        For CC = 0 To UBound(GBArr)
            GBArrList.Add(GBArr(CC))
        Next

        Return GBArrList
    End Function

    ''' <summary>
    ''' Fills GBBom.Notches and bumps GBBom.NumberOfNotches by joint kind for each other bar in
    ''' oGBBomList that meets this one away from its ends. BarT sets every distance tolerance.
    ''' StemT, StemTAtWideCR and StemT_Dead_End go to GetConnectionLoc for ordinary, wide-checkrail
    ''' and dead-end crossings, with RStemT passed along each time.
    ''' </summary>
    Private Sub GetNotchLocations(ByRef GBBom As GrilleBarBom, ByVal oGBBomList() As GrilleBarBom, ByVal BarT As Single, ByVal StemT As Single, ByVal RStemT As Single, ByVal StemT_Dead_End As Single, ByVal StemTAtWideCR As Single)
        Dim AngleDif As Double
        Dim ConLoc() As Single
        Dim x2group As Single
        Dim GB As GrilleBar

        Dim LineStart2Notch As Double
        Dim LineEnd2Notch As Double
        Dim Notches As New List(Of NotchLocation)
        ' The default entry is added before anything else, scallops included, so the list is never
        ' empty.
        Notches.Add(New NotchLocation)

        If GBBom.BarType = GrilleBarTypes.Radius And GBBom.BarType_Radius = RadiusGrilleBarBOMType.Scallop Then
            'radius scallop grilles have no notches
        Else
            GB = GBBom.GrilleBar
            Dim j As Integer
            For j = 0 To UBound(oGBBomList)
                ' Reference comparison skips the bar itself, and pairs where either row has no
                ' GrilleBar are skipped.
                If Not GBBom.GrilleBar Is oGBBomList(j).GrilleBar Then
                    If Not GBBom.GrilleBar Is Nothing AndAlso Not oGBBomList(j).GrilleBar Is Nothing Then
                        ' Wide checkrails use StemTAtWideCR unless it is 0, in which case the
                        ' ordinary StemT applies.
                        If oGBBomList(j).BarIsWideCheckrail And StemTAtWideCR <> 0 Then
                            ConLoc = GetConnectionLoc(GB, oGBBomList(j).GrilleBar, BarT, StemTAtWideCR, RStemT)
                        Else
                            ConLoc = GetConnectionLoc(GB, oGBBomList(j).GrilleBar, BarT, StemT, RStemT)
                        End If

                        ' Both coordinates must be positive for a connection to count; a result at
                        ' 0 or below on either axis is treated as no connection.
                        If ConLoc(0) > 0 And ConLoc(1) > 0 Then
                            'False Alarm just because these two lines intersect doesn't mean there is a connection between them
                            'such as a stile and a half dead end rail.
                            Dim DistFromStartX2L2Intersection As Double = Math.Sqrt((ConLoc(0) - oGBBomList(j).GrilleBar.DrawStartX) ^ 2 + (ConLoc(1) - oGBBomList(j).GrilleBar.DrawStartY) ^ 2)
                            Dim DistFromEndX2L2Intersection As Double = Math.Sqrt((ConLoc(0) - oGBBomList(j).GrilleBar.DrawEndX) ^ 2 + (ConLoc(1) - oGBBomList(j).GrilleBar.DrawEndY) ^ 2)
                            ' A crossing within a quarter of BarT of either end of the other bar
                            ' means that bar dead-ends here, so the location is recomputed with
                            ' StemT_Dead_End and tested again.
                            If DistFromStartX2L2Intersection < BarT / 4 Or DistFromEndX2L2Intersection < BarT / 4 Then
                                ConLoc = GetConnectionLoc(GB, oGBBomList(j).GrilleBar, BarT, StemT_Dead_End, RStemT)
                            End If
                            If ConLoc(0) > 0 And ConLoc(1) > 0 Then
                                ' On a radius bar the distance along the bar is an arc: chord c
                                ' from the bar start gives 2R·asin(c/2R), and when the point is
                                ' not above CenterY the longer arc 2πR minus that is used. With R
                                ' = 10 and c = 10, asin(0.5) = π/6, giving 10.47 above the centre
                                ' and 62.83 − 10.47 = 52.36 otherwise.
                                If GB.GrilleBarType = GrilleBarTypes.Radius Then
                                    Dim ArcLen2Notch As Double = Math.Sqrt((GBBom.StartX - ConLoc(0)) ^ 2 + (GBBom.StartY - ConLoc(1)) ^ 2)
                                    If ConLoc(1) > GB.CenterY Then
                                        x2group = 2 * GBBom.OSRadius * Math.Asin((ArcLen2Notch / 2) / GBBom.OSRadius)
                                    Else
                                        x2group = GBBom.OSRadius * (2 * Math.PI - 2 * Math.Asin((ArcLen2Notch / 2) / GBBom.OSRadius))
                                    End If

                                    ' Compares the X of the lower-Y end of each bar; ends within
                                    ' half of BarT of each other mark the butt joint handled
                                    ' below.
                                    Dim MaybeThisOneX As Single
                                    If GB.DrawStartY > GB.DrawEndY Then
                                        MaybeThisOneX = GB.DrawEndX
                                    Else
                                        MaybeThisOneX = GB.DrawStartX
                                    End If
                                    Dim NotchThickX As Single
                                    If oGBBomList(j).GrilleBar.DrawStartY > oGBBomList(j).GrilleBar.DrawEndY Then
                                        NotchThickX = oGBBomList(j).GrilleBar.DrawEndX
                                    Else
                                        NotchThickX = oGBBomList(j).GrilleBar.DrawStartX
                                    End If
                                    If Math.Abs(MaybeThisOneX - NotchThickX) < BarT / 2 Then
                                        'then this is a butt joint connection with 2 notches
                                        'These are added by the calling methods
                                        x2group = -1
                                    End If
                                Else
                                    ' A straight bar uses the projection of the
                                    ' start-to-connection distance on the bar, Lc·cos(AngleDif);
                                    ' with Lc ≈ 10.2 and AngleDif ≈ 0.197 rad, x2group ≈ 10.
                                    Dim La As Double = GetAngle(GBBom.StartX, GBBom.StartY, GBBom.EndX, GBBom.EndY)
                                    Dim Lc As Double = Math.Sqrt(((ConLoc(0) - GBBom.StartX) ^ 2) + ((ConLoc(1) - GBBom.StartY) ^ 2))
                                    AngleDif = Math.Abs(GetAngle(GBBom.StartX, GBBom.StartY, ConLoc(0), ConLoc(1)) - La)
                                    x2group = Lc * Math.Cos(AngleDif)
                                End If
                                ' Notches within a quarter of BarT of either end of this bar are
                                ' not recorded, and x2group = -1 fails for any positive BarT; with
                                ' BarT 1 and Length 30 only 0.25 < x2group < 29.75 is kept.
                                If x2group > BarT / 4 And x2group < GBBom.Length - BarT / 4 Then
                                    Dim newNotch As NotchLocation = New NotchLocation
                                    newNotch = New NotchLocation
                                    ' x, y and NotchCenterP are offsets from the bar start, so
                                    ' they stay valid wherever the bar is placed.
                                    newNotch.x = ConLoc(0) - GBBom.StartX
                                    newNotch.y = ConLoc(1) - GBBom.StartY
                                    If oGBBomList(j).BarIsWideCheckrail Then
                                        newNotch.BarIsWideCheckrail = True
                                    End If
                                    newNotch.NotchBarThickness = oGBBomList(j).BarThickness
                                    ' Zero stem thicknesses give the bare crossing point, used as
                                    ' the notch centre.
                                    Dim Loc() As Single = GetConnectionLoc(GB, oGBBomList(j).GrilleBar, BarT, 0, 0)
                                    newNotch.NotchCenterP = New Point(Loc(0) - GBBom.StartX, Loc(1) - GBBom.StartY)
                                    ' Length is measured the same way as x2group: arc length on a
                                    ' radius bar, straight distance otherwise.
                                    If GB.GrilleBarType = GrilleBarTypes.Radius Then
                                        Dim ArcLen2Notch As Double = Math.Sqrt((GBBom.StartX - ConLoc(0)) ^ 2 + (GBBom.StartY - ConLoc(1)) ^ 2)
                                        If ConLoc(1) > GB.CenterY Then
                                            newNotch.Length = 2 * GBBom.OSRadius * Math.Asin((ArcLen2Notch / 2) / GBBom.OSRadius)
                                        Else
                                            newNotch.Length = GBBom.OSRadius * (2 * Math.PI - 2 * Math.Asin((ArcLen2Notch / 2) / GBBom.OSRadius))
                                        End If
                                    Else
                                        newNotch.Length = Math.Sqrt((newNotch.x) ^ 2 + newNotch.y ^ 2)
                                    End If
                                    ' For a straight row the width is twice the gap between the
                                    ' centre distance and the stem-adjusted Length, so a centre at
                                    ' 10 and a Length of 9.75 give 0.5; radius rows take BarT.
                                    With newNotch
                                        If GBBom.BarType = GrilleBarTypes.Radius Then
                                            .NotchWidth = BarT
                                        Else
                                            .NotchWidth = 2 * Math.Abs(Math.Sqrt(.NotchCenterP.X ^ 2 + .NotchCenterP.Y ^ 2) - newNotch.Length)
                                        End If
                                    End With

                                    ' For two straight bars CutAngle is 90° less the angle between
                                    ' their Atan2 directions, made positive: perpendicular bars
                                    ' give 0 and bars 60° apart give 30. Any pair with a radius
                                    ' bar leaves CutAngle unset here.
                                    If GB.GrilleBarType <> GrilleBarTypes.Radius And oGBBomList(j).GrilleBar.GrilleBarType <> GrilleBarTypes.Radius Then
                                        Dim Ca As Single = (GB.DrawEndY - GB.DrawStartY) / (GB.DrawEndX - GB.DrawStartX)
                                        Dim Cb As Single = (oGBBomList(j).GrilleBar.DrawEndY - oGBBomList(j).GrilleBar.DrawStartY) / (oGBBomList(j).GrilleBar.DrawEndX - oGBBomList(j).GrilleBar.DrawStartX)
                                        Dim LA1 As Double = Math.Atan2(GB.DrawEndY - GB.DrawStartY, GB.DrawEndX - GB.DrawStartX)
                                        Dim LA2 As Double = Math.Atan2(oGBBomList(j).GrilleBar.DrawEndY - oGBBomList(j).GrilleBar.DrawStartY, oGBBomList(j).GrilleBar.DrawEndX - oGBBomList(j).GrilleBar.DrawStartX)

                                        If LA1 > LA2 Then
                                            newNotch.CutAngle = (Math.PI / 2 - (LA1 - LA2)) * 180 / Math.PI
                                        Else
                                            newNotch.CutAngle = (Math.PI / 2 - (LA2 - LA1)) * 180 / Math.PI
                                        End If

                                        newNotch.CutAngle = Math.Abs(newNotch.CutAngle)
                                    End If
                                    'Added below to see if the grille Notch line connected to the Rail line
                                    LineStart2Notch = Math.Sqrt(((oGBBomList(j).GrilleBar.DrawStartX - ConLoc(0)) ^ 2) + ((oGBBomList(j).GrilleBar.DrawStartY - ConLoc(1)) ^ 2))
                                    LineEnd2Notch = Math.Sqrt(((oGBBomList(j).GrilleBar.DrawEndX - ConLoc(0)) ^ 2) + ((oGBBomList(j).GrilleBar.DrawEndY - ConLoc(1)) ^ 2))
                                    ' A notch stays full unless the other bar's start or end lies
                                    ' within BarT of the connection, that is, the other bar ends
                                    ' on this one.
                                    newNotch.NotchType = NotchTypes.FullNotch
                                    If LineStart2Notch > BarT And LineEnd2Notch > BarT Then
                                        newNotch.NotchType = NotchTypes.FullNotch
                                    Else
                                        Dim PointLineEnd As WeltaRia.Point
                                        ' A straight bar's midpoint is used to tell which side of
                                        ' a radius bar it lies on; for a radius row PointLineEnd
                                        ' stays Nothing.
                                        If GBBom.BarType <> GrilleBarTypes.Radius Then
                                            PointLineEnd = New WeltaRia.Point((GBBom.StartX + ((GBBom.EndX - GBBom.StartX) / 2)), (GBBom.StartY + ((GBBom.EndY - GBBom.StartY) / 2)))
                                        End If

                                        ' Against a radius bar, a midpoint farther than its Radius
                                        ' from the centre gives a right half notch and a nearer
                                        ' one a left half notch; when both bars are radius the
                                        ' notch stays full.
                                        If oGBBomList(j).GrilleBar.GrilleBarType = GrilleBarTypes.Radius Then
                                            If Not PointLineEnd Is Nothing Then
                                                LineEnd2Notch = Math.Sqrt((PointLineEnd.X - oGBBomList(j).GrilleBar.CenterX) ^ 2 + (PointLineEnd.Y - oGBBomList(j).GrilleBar.CenterY) ^ 2)
                                                If LineEnd2Notch > oGBBomList(j).GrilleBar.Radius Then
                                                    newNotch.NotchType = NotchTypes.HalfNotchRight
                                                Else
                                                    newNotch.NotchType = NotchTypes.HalfNotchLeft
                                                End If
                                            End If

                                        ElseIf GBBom.GrilleBar.GrilleBarType = GrilleBarTypes.Radius Then
                                            ' A radius bar meeting a straight bar that ends on it
                                            ' gets a left half notch.
                                            newNotch.NotchType = NotchTypes.HalfNotchLeft
                                        Else
                                            ' The other bar's direction is taken pointing away
                                            ' from the connection: its own angle when its start is
                                            ' the near end, reversed otherwise.
                                            Dim BarAngle As Double = GetAngle(GBBom.GrilleBar)
                                            Dim NotchBarAngle As Double
                                            If LineStart2Notch <= BarT Then
                                                NotchBarAngle = GetAngle(oGBBomList(j).GrilleBar)
                                            Else
                                                NotchBarAngle = GetAngle(oGBBomList(j).GrilleBar.DrawEndX, oGBBomList(j).GrilleBar.DrawEndY _
                                                        , oGBBomList(j).GrilleBar.DrawStartX, oGBBomList(j).GrilleBar.DrawStartY)
                                            End If
                                            ' Steps NotchBarAngle by 2π until it is within π of
                                            ' BarAngle, so the comparison below sees the nearer
                                            ' difference.
                                            If NotchBarAngle > BarAngle Then
                                                Do Until NotchBarAngle - BarAngle <= Math.PI
                                                    NotchBarAngle -= 2 * Math.PI
                                                Loop
                                            Else
                                                Do Until BarAngle - NotchBarAngle <= Math.PI
                                                    NotchBarAngle += 2 * Math.PI
                                                Loop
                                            End If
                                            ' After the 2π steps a larger angle gives a left half
                                            ' notch; with BarAngle 0 and NotchBarAngle 3π/2, the
                                            ' angle becomes −π/2, which is smaller, giving
                                            ' HalfNotchRight.
                                            If NotchBarAngle > BarAngle Then
                                                newNotch.NotchType = NotchTypes.HalfNotchLeft
                                            Else
                                                newNotch.NotchType = NotchTypes.HalfNotchRight
                                            End If
                                        End If
                                    End If
                                    newNotch.GrilleBar = oGBBomList(j).GrilleBar

                                    Notches.Add(newNotch)

                                    ' Distances from the connection to all four bar ends; any
                                    ' under BarT marks a butt joint, which only selects which
                                    ' counter is bumped.
                                    Dim tmpLengths(3) As Double
                                    tmpLengths(0) = Math.Sqrt(((GB.DrawStartX - ConLoc(0)) ^ 2) + ((GB.DrawStartY - ConLoc(1)) ^ 2))
                                    tmpLengths(1) = Math.Sqrt(((GB.DrawEndX - ConLoc(0)) ^ 2) + ((GB.DrawEndY - ConLoc(1)) ^ 2))
                                    tmpLengths(2) = Math.Sqrt(((oGBBomList(j).GrilleBar.DrawStartX - ConLoc(0)) ^ 2) + ((oGBBomList(j).GrilleBar.DrawStartY - ConLoc(1)) ^ 2))
                                    tmpLengths(3) = Math.Sqrt(((oGBBomList(j).GrilleBar.DrawEndX - ConLoc(0)) ^ 2) + ((oGBBomList(j).GrilleBar.DrawEndY - ConLoc(1)) ^ 2))
                                    Dim ButtJoint As Boolean = False
                                    If tmpLengths(0) < BarT Or tmpLengths(1) < BarT Or tmpLengths(2) < BarT Or tmpLengths(3) < BarT Then ButtJoint = True

                                    If GB.GrilleBarType <> GrilleBarTypes.Radius _
                                                And oGBBomList(j).GrilleBar.GrilleBarType <> GrilleBarTypes.Radius Then
                                        Dim LA1 As Double = GetAngle(GB) * 180 / Math.PI
                                        Dim LA2 As Double = GetAngle(oGBBomList(j).GrilleBar) * 180 / Math.PI
                                        ' The angle counts as 90° when within 1° of a multiple of
                                        ' 90: 89.5° gives CInt(0.994) = 1 and passes both bounds
                                        ' (1.006 ≥ 1, 0.983 ≤ 1), while 45° and 60° fail; 0° and
                                        ' 180° also pass.
                                        If ((Math.Abs(LA1 - LA2) + 1) / 90) >= CInt(Math.Abs(LA1 - LA2) / 90) _
                                            And ((Math.Abs(LA1 - LA2) - 1) / 90) <= CInt(Math.Abs(LA1 - LA2) / 90) Then
                                            If ButtJoint Then
                                                GBBom.NumberOfNotches.StraightStraight90ButtJoint += 1
                                            Else
                                                GBBom.NumberOfNotches.StraightStraight90 += 1
                                            End If
                                        Else
                                            If ButtJoint Then
                                                GBBom.NumberOfNotches.StraightStraightNon90ButtJoint += 1
                                            Else
                                                GBBom.NumberOfNotches.StraightStraightNon90 += 1
                                            End If
                                        End If

                                    ElseIf GB.GrilleBarType <> GrilleBarTypes.Radius Or oGBBomList(j).GrilleBar.GrilleBarType <> GrilleBarTypes.Radius Then
                                        ' Reached when exactly one bar is radius; when both are
                                        ' radius the RadiusRadius counter is bumped instead.
                                        If ButtJoint Then
                                            GBBom.NumberOfNotches.StraightRadiusButtJoint += 1
                                        Else
                                            GBBom.NumberOfNotches.StraightRadius += 1
                                        End If
                                    Else
                                        GBBom.NumberOfNotches.RadiusRadius += 1
                                    End If
                                End If 'Not close to an end
                            End If 'Connection found
                        End If
                    End If
                End If
            Next
        End If
        ' The default entry is always present, so the sort always runs; ParseGrilleBars subtracts
        ' consecutive Length values, so its pieces depend on this order.
        If Not Notches Is Nothing AndAlso Notches.Count > 0 Then
            Notches.Sort(New NotchCompare(eSortOrder.Ascending))
        End If
        ' Replaces any Notches the row already had, so repeat calls do not duplicate notches, but
        ' NumberOfNotches counters are incremented again on each call.
        GBBom.Notches = Notches
    End Sub

    ''' <summary>
    ''' True when a radius bar has a radius segment concentric, within 0.001, with a radius glass
    ''' segment while the bar's own CenterX/CenterY differ from that segment's centre. A Nothing
    ''' bar, a non-radius bar, Nothing glass or glass with no segments gives False.
    ''' </summary>
    Private Function IsRadiusScallop(ByVal oGB As GrilleBar, ByVal oGlass As Glass) As Boolean
        Dim dPrecision As Double = 0.001
        If Not oGB Is Nothing Then
            If oGB.GrilleBarType = GrilleBarTypes.Radius Then
                If Not oGlass Is Nothing AndAlso oGlass.GlassSegments.Count > 0 Then
                    For Each oGS As ISegment In oGlass.GlassSegments
                        If oGS.SegmentType = SegmentTypes.Radius Then
                            ' Option Strict Off lets the ISegment be assigned to RadiusSegment
                            ' without a cast; the SegmentType test is what makes the conversion
                            ' hold.
                            Dim oRS1 As RadiusSegment = oGS
                            For Each oGBS As ISegment In oGB.GrilleBarSegments
                                If oGBS.SegmentType = SegmentTypes.Radius Then
                                    Dim oRS2 As RadiusSegment = oGBS
                                    If Math.Abs(oRS1.CenterX - oRS2.CenterX) <= dPrecision And Math.Abs(oRS1.CenterY - oRS2.CenterY) <= dPrecision Then
                                        If Math.Abs(oGB.CenterX - oRS2.CenterX) <= dPrecision And Math.Abs(oGB.CenterY - oRS2.CenterY) <= dPrecision Then
                                            'This is the same radius segment; skip checking it
                                        Else
                                            Return True
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Gives NA for any non-radius bar, otherwise Radius or Scallop. oGB must not be Nothing
    ''' because its type is read before any check, while Nothing oGlass yields Radius.
    ''' </summary>
    Private Function GetRadiusGrilleBarBOMType(ByVal oGB As GrilleBar, ByVal oGlass As Glass) As RadiusGrilleBarBOMType
        Dim rgbToBeReturned As RadiusGrilleBarBOMType = RadiusGrilleBarBOMType.NA
        If oGB.GrilleBarType = GrilleBarTypes.Radius Then
            rgbToBeReturned = RadiusGrilleBarBOMType.Radius
            If IsRadiusScallop(oGB, oGlass) Then rgbToBeReturned = RadiusGrilleBarBOMType.Scallop
        End If
        Return rgbToBeReturned
    End Function
#End Region
End Class
