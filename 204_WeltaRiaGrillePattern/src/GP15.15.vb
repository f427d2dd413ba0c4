' Gathers the vertical X positions that the grille bars of one glass pane must line up with: bars
' already drawn in windows that come earlier in the grille engine, mid-gap lines between
' side-by-side panes and between adjacent windows, and small-open-hub positions.
' GetPreviousVerticalGrilleBars builds that list and keeps only one position within each bar
' thickness. It then passes the list to GetAdjustedAlignmentPreviousBars when the joinery asks for
' adjusted alignment, and always to GetCustomPreviousBars. ValidatePreviousGrilleBars rejects a
' list with bars closer than the minimum distance and turns it into counts that must match visible
' answers of the pane's "Number Wide" and "Number of Radius Bars" questions. GetPreviousPoints
' builds the same kind of bars from selected connection points, GetLineRadiusConnection intersects
' a ray with a circle, and the ResetArray overloads resize arrays.
Imports WeltaRia.WindowClassLibrary
Imports Microsoft.VisualBasic
Imports System.Math
Imports WeltaRia.Common
Imports WeltaRia.ClassLibrary
Imports WeltaRia.Interface

Partial Public Class GP15
    Inherits clsGrillePattern
#Region "Bar Removal for Custom Bars--use existing methods to specify a set of Grillebars (GrilleBarList) that need to be moved one bar over"

    ''' <summary>
    ''' Builds the list of vertical bar positions that cross oGlass. Each bar is either a real bar
    ''' taken from an earlier window's pattern or a new bar of type None that carries only its X
    ''' values. If grilleEngine is Nothing, an empty list still passes through
    ''' GetCustomPreviousBars.
    ''' </summary>
    Private Function GetPreviousVerticalGrilleBars(ByVal oGlass As Glass, ByRef Joineryi As JoineryInfo) As GrilleBarList
        'returns a GrilleBarList containing all vertical bars
        Dim BarsExist As Boolean
        Dim GB As GrilleBar
        Dim i, t2 As Integer
        Dim Skip As Boolean
        Dim X As Single
        Dim tempwin As Window
        Dim tempGB As GrilleBar
        ' Every candidate is compared with this list using a tolerance of Grilleapp.BarThickness,
        ' so positions closer together than one bar thickness are added only once.
        Dim returnGBL As New GrilleBarList

        If Not grilleEngine Is Nothing Then
            Dim tempGlass1, tempGlass2, TempGlass As Glass
            Dim k As Integer
            Dim SpaceFound As Boolean
            Dim W1BarX As Single
            Dim W2BarX As Single
            Dim NewBarX As Single
            Dim myGV As AWindow
            Dim NewBarStartX As Single
            Dim tempfGBL() As Single
            Dim xGrillebarList As GrilleBarList
            'Grab any drawn bars from previous Windows that have modules in the prevoious window at the same locations as this window
            For Each tempwin In grilleEngine.Windows
                If Not tempwin.Grillepattern Is Nothing Then
                    For Each TempGlass In tempwin.glass
                        If TempGlass Is oGlass Then
                            Exit For
                        End If
                        W1BarX = tempwin.StartX
                        W2BarX = W1BarX + tempwin.Width
                        For Each tempGB In tempwin.Grillepattern.GrilleBars
                            ' Skip stays True only when the bar's midpoint lies strictly inside
                            ' TempGlass's daylight opening on both axes. A midpoint on or outside
                            ' an edge drops the bar.
                            Skip = True
                            X = tempGB.DrawStartX + (tempGB.DrawEndX - tempGB.DrawStartX) / 2
                            If X > TempGlass.DOStartX And X < TempGlass.DOStartX + TempGlass.DOWidth Then
                                X = tempGB.DrawStartY + ((tempGB.DrawEndY - tempGB.DrawStartY) / 2)
                                If X > TempGlass.DOStartY And X < TempGlass.DOStartY + TempGlass.DOHeight Then
                                Else
                                    Skip = False
                                End If
                            Else
                                Skip = False
                            End If
                            If Skip = True Then
                                'make sure that the bar you are adding is not at location where it connects to the previous window as a whole...If that is the case don't add it
                                If Abs(tempGB.DrawStartX - tempGB.DrawEndX) <= 0.03125 Then
                                    If oGlass.DOStartX < tempGB.DrawStartX And oGlass.DOStartX + oGlass.DOWidth > tempGB.DrawStartX Then

                                        ' Bars of type 2 or 5 never add a position.
                                        Select Case tempGB.GrilleBarType
                                            Case 2, 5 'junction bars and fanlight radius bar, and tall fanlight radius bars
                                            Case Else
                                                BarsExist = False
                                                'if the Tgb has a split mull junction then don't add connection bars --they aren't explicitly drawn 
                                                If tempGB.StartTouch = False And tempGB.EndTouch = True Then
                                                    For Each TempGrilleBar As GrilleBar In tempwin.Grillepattern.GrilleBars
                                                        If TempGrilleBar.GrilleBarType = GrilleBarTypes.RadiusFrame Then
                                                            BarsExist = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    ' The Is Nothing test keeps the two lookups of
                                                    ' "Number of Spokes" that follow from running when
                                                    ' that question is absent.
                                                    If Not BarsExist AndAlso Not (TempGlass.Questions("Number of Spokes") Is Nothing) Then
                                                        If TempGlass.Questions("Number of Spokes").CurrentFloatValue > 0 And TempGlass.Questions("Number of Spokes").Visible = True Then
                                                            BarsExist = True
                                                        End If
                                                    End If
                                                End If
                                                If BarsExist = False Then
                                                    For Each GB In returnGBL
                                                        If Abs(GB.DrawStartX - tempGB.DrawStartX) < Grilleapp.BarThickness Then
                                                            BarsExist = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                                If BarsExist = False Then
                                                    returnGBL.Add(tempGB)
                                                End If
                                        End Select
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
                ' TempGlass still holds oGlass when the inner loop exited on it. This ends the
                ' window scan, so neither the gap bars of oGlass's own window nor any later
                ' window's drawn bars are gathered.
                If TempGlass Is oGlass Then
                    Exit For
                End If
                ' Each pair of panes in the window is tested for a gap between them that no pane
                ' of this pattern's glass collection fills.
                If tempwin.glass.Count > 1 Then
                    For i = 0 To tempwin.glass.Count - 1
                        For t2 = i + 1 To tempwin.glass.Count - 1
                            SpaceFound = False
                            ' Orders the pair left to right. Panes whose X ranges overlap or touch
                            ' set SpaceFound, so no gap bar is made for them.
                            If tempwin.glass(i).DOStartX + tempwin.glass(i).DOWidth < tempwin.glass(t2).DOStartX Then
                                tempGlass1 = tempwin.glass(i)
                                tempGlass2 = tempwin.glass(t2)
                            ElseIf tempwin.glass(t2).DOStartX + tempwin.glass(t2).DOWidth < tempwin.glass(i).DOStartX Then
                                tempGlass1 = tempwin.glass(t2)
                                tempGlass2 = tempwin.glass(i)
                            Else
                                SpaceFound = True
                            End If
                            If SpaceFound = False Then
                                ' When any pane of this pattern's glass lies wholly inside the
                                ' gap, no shared line is added there.
                                For k = 0 To glass.Count - 1
                                    If tempGlass1.DOStartX + tempGlass1.DOWidth < glass(k).DOStartX And glass(k).DOStartX + glass(k).DOWidth < tempGlass2.DOStartX Then
                                        SpaceFound = True
                                    End If
                                Next
                            End If
                            If SpaceFound = False Then
                                'add Line Bar between the two glass panes
                                NewBarX = tempGlass1.DOStartX + tempGlass1.DOWidth + ((tempGlass2.DOStartX - (tempGlass1.DOStartX + tempGlass1.DOWidth)) / 2)
                                If NewBarX > oGlass.DOStartX And NewBarX < oGlass.DOStartX + oGlass.DOWidth Then
                                    BarsExist = False
                                    For Each GB In returnGBL
                                        If Abs(GB.DrawStartX - NewBarX) < Grilleapp.BarThickness Then
                                            BarsExist = True
                                            Exit For
                                        End If
                                    Next
                                    If BarsExist = False Then
                                        ' The added bar is vertical at NewBarX, with type None and
                                        ' no Y values set.
                                        GB = New GrilleBar
                                        GB.DrawStartX = NewBarX
                                        GB.DrawEndX = NewBarX
                                        GB.GrilleBarType = GrilleBarTypes.None
                                        returnGBL.Add(GB)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            Next
            ' Second pass. i runs one index ahead of the For Each, so each window is paired with
            ' the next one in Windows, and the last window has no partner because i then exceeds
            ' Count - 1.
            i = 1
            For Each tempwin In grilleEngine.Windows
                If i <= grilleEngine.Windows.Count - 1 Then
                    myGV = grilleEngine.Windows(i)
                    ' Only windows whose first grid columns differ by exactly one get a bar,
                    ' placed midway between them. For example, StartX 0 with Width 30 followed by
                    ' StartX 32 gives 30 + (32 - 30) / 2 = 31.
                    If tempwin.GridPositions(0).Column + 1 = myGV.GridPositions(0).Column Then
                        NewBarStartX = tempwin.StartX + tempwin.Width + (myGV.StartX - tempwin.StartX - tempwin.Width) / 2
                        If oGlass.DOStartX < NewBarStartX And oGlass.DOStartX + oGlass.DOWidth > NewBarStartX Then
                            BarsExist = False
                            For Each GB In returnGBL
                                If Abs(GB.DrawStartX - NewBarStartX) < Grilleapp.BarThickness Then
                                    BarsExist = True
                                    Exit For
                                End If
                            Next
                            If BarsExist = False Then
                                GB = New GrilleBar
                                GB.DrawStartX = NewBarStartX
                                GB.DrawEndX = NewBarStartX
                                GB.GrilleBarType = GrilleBarTypes.None
                                returnGBL.Add(GB)
                            End If
                        End If
                    End If
                End If
                i += 1
            Next

            ' Hub positions are added only when some bar was already found and the pane's "Hub
            ' Type" answer is exactly "Small Open Hub".
            If returnGBL.Count > 0 AndAlso oGlass.Questions("Hub Type").CurrentStringValue = "Small Open Hub" Then
                tempfGBL = GetSmallOpenHubXLocs(Joineryi, oGlass)
                If Not tempfGBL Is Nothing Then
                    ' Trimming happens only when exactly two hub positions come back. Sorting
                    ' makes index 0 the lower bound of the band.
                    If UBound(tempfGBL) = 1 Then
                        System.Array.Sort(Of Single)(tempfGBL)
                        Select Case window.WindowType
                            Case WindowTypes.Circle, WindowTypes.SingleTriangle, WindowTypes.DoubleSymetricTriangle, WindowTypes.FixedFanlight
                                xGrillebarList = New GrilleBarList
                                For Each GrilleBar As GrilleBar In returnGBL
                                    ' Bars whose X falls inside the hub band widened by
                                    ' MinDistance on each side are collected first and removed
                                    ' afterwards, so returnGBL is not changed while it is being
                                    ' enumerated.
                                    If GrilleBar.DrawStartX > (tempfGBL(0) - Grilleapp.MinDistance) And GrilleBar.DrawStartX < (tempfGBL(1) + Grilleapp.MinDistance) Then
                                        xGrillebarList.Add(GrilleBar)
                                    End If
                                Next
                                If Not xGrillebarList Is Nothing AndAlso xGrillebarList.Count > 0 Then
                                    For Each GrilleBar As GrilleBar In xGrillebarList
                                        returnGBL.Remove(GrilleBar)
                                    Next
                                End If
                        End Select
                    End If
                    ' Every returned hub position is added as a vertical bar, whatever the count,
                    ' offset by window.StartX.
                    For i = 0 To UBound(tempfGBL)
                        GB = New GrilleBar
                        GB.DrawStartX = tempfGBL(i) + window.StartX
                        GB.DrawEndX = tempfGBL(i) + window.StartX
                        GB.GrilleBarType = GrilleBarTypes.None
                        returnGBL.Add(GB)
                    Next
                End If
            End If
            ' With adjusted alignment, the gathered positions are replaced by their symmetric
            ' counterparts about the window centre.
            If Joineryi.VerticalAlignment = VerticalAlignmentOptions.Adjusted_Alignment_For_Non_Symmetrical_Alignment Then
                returnGBL = GetAdjustedAlignmentPreviousBars(oGlass, returnGBL, Joineryi)
            End If
        End If
        ' Customization runs on every path, including the empty list produced when grilleEngine is
        ' Nothing.
        returnGBL = GetCustomPreviousBars(oGlass, returnGBL, Joineryi)

        Return returnGBL
    End Function


    ''' <summary>
    ''' Turns each selected connection point whose X lies strictly inside oGlass's horizontal span
    ''' into a vertical bar of type None. Nothing entries and points on an edge are skipped.
    ''' </summary>
    Private Function GetPreviousPoints(ByVal oGlass As Glass) As GrilleBarList
        'This returns all points from previous grid connections that are within the oGlass
        Dim oConnectionPoint As Point
        Dim oPreviousGBs As New GrilleBarList
        Dim GB As GrilleBar
        For Each oConnectionPoint In SelectedConnectionPoints
            If Not oConnectionPoint Is Nothing Then
                If oConnectionPoint.X > oGlass.DOStartX And oConnectionPoint.X < oGlass.DOStartX + oGlass.DOWidth Then
                    GB = New GrilleBar
                    GB.DrawStartX = oConnectionPoint.X
                    GB.DrawEndX = oConnectionPoint.X
                    GB.GrilleBarType = GrilleBarTypes.None
                    oPreviousGBs.Add(GB)
                End If
            End If
        Next
        Return oPreviousGBs
    End Function


    ''' <summary>
    ''' Returns True only when the bars are at least MinDistance apart and the derived counts match
    ''' available answers. NumWideHigh, NumRad and Hub are ByRef outputs. An empty list returns
    ''' False and leaves all three unchanged.
    ''' </summary>
    Private Function ValidatePreviousGrilleBars(ByVal oGlass As Glass, ByVal oGBs As GrilleBarList, ByRef NumWideHigh As Integer, Optional ByRef NumRad As Integer = 0, Optional ByRef Hub As HubType = HubType.OpenHub) As Boolean
        'The NumWide High has to be counted by searching each point to the right of grid endw with a line XonHub...an alternate way to do this is to pick up on the number of Radius bars in qRad solved earlier
        '      Hub is determined in GetPreviousGrilleBars with resepct to the largest window with GBs that have CJ at this connection
        Dim y1, y2 As Single
        Dim MinDistance, Bar As Single
        Dim OKFlag As Boolean
        Dim PreviousBar, GB As GrilleBar
        Dim yValue As Single
        Dim GlassShape As WindowTypes
        ' The shape returned here chooses the counting rule used for vertical bars below.
        GetGlassShape(oGlass, GlassShape)
        If oGBs.Count > 0 Then
            MinDistance = Grilleapp.MinDistance
            Bar = Grilleapp.BarThickness
            OKFlag = True
            Dim myJoineryi As JoineryInfo = GetJoineryTypeForPattern(oGlass)
            ' The first bar's type decides the orientation for the whole list.
            If oGBs(0).GrilleBarType = GrilleBarTypes.HorizontalBar Then
                'The Number of Bars Wide has to be counted by searching each point to the right of grid endw with a line XonHub...an alternate way to do this is to pick up on the number of Radius bars in qRad solved earlier
                Call GetDOHeight(oGlass, window, y2, y1, myJoineryi)
                'SEE IF THERE ARE TWO BARS AT THE SAME POINT
                For Each GB In oGBs
                    yValue = GB.DrawStartY
                    For Each PreviousBar In oGBs
                        If Not PreviousBar Is GB Then
                            If System.Math.Abs(yValue - PreviousBar.DrawStartY) < MinDistance Then
                                OKFlag = False
                                Exit For
                            End If
                        End If
                    Next
                    If OKFlag = False Then
                        Exit For
                    End If
                Next
                ' In the horizontal case NumWideHigh is the plain bar count, set even when a
                ' too-close pair was found.
                NumWideHigh = oGBs.Count
            Else 'Bars are going out horizontally--search across for vertical lines
                Dim xValue As Single
                Dim GB0X As Single
                Dim i, t, BarCount As Integer
                Dim SplitBar As Boolean
                ' GB0X and y2 are filled by GetDOWidth. Below, GB0X + y2 / 2 serves as the centre
                ' line of the opening.
                Call GetDOWidth(oGlass, window, GB0X, y2, myJoineryi)
                For Each GB In oGBs
                    xValue = GB.DrawStartX
                    For Each PreviousBar In oGBs
                        If Not PreviousBar Is GB Then
                            If System.Math.Abs(xValue - PreviousBar.DrawStartX) < MinDistance Then
                                OKFlag = False
                                Exit For
                            End If
                        End If
                    Next
                    If OKFlag = False Then
                        Exit For
                    End If
                Next
                ' After a too-close pair, no counts are computed and the outputs keep their
                ' incoming values.
                If OKFlag Then
                    BarCount = oGBs.Count
                    'get the location list of prevbars to connect to this grid(The vertical grille bars
                    Select Case GlassShape
                        ' For these shapes, only bars left of the centre are counted, each
                        ' standing for itself and its mirror image.
                        Case WindowTypes.Circle, WindowTypes.SingleTriangle, WindowTypes.DoubleSymetricTriangle, WindowTypes.FixedFanlight, 14, 16, 20, 25, 27
                            i = 0
                            t = 0
                            For Each GB In oGBs
                                Select Case GlassShape
                                    Case WindowTypes.Circle, WindowTypes.DoubleSymetricTriangle, WindowTypes.FixedFanlight, WindowTypes.SingleTriangle
                                        ' A bar inside the left band adds 2 to i and 1 to t. A bar
                                        ' within half a bar thickness of the centre marks a split
                                        ' instead. The band's right limit is pulled in by the
                                        ' pane's offset from the window top for the four named
                                        ' shapes, and by one bar thickness for the numbered ones.
                                        If GB.DrawStartX > GB0X And GB.DrawStartX < (GB0X + (y2 / 2) - (oGlass.DOStartY - window.StartY)) Then
                                            i += 2
                                            t += 1
                                        Else
                                            If GB.DrawStartX - (Bar / 2) < (GB0X + (y2 / 2)) And GB.DrawStartX + (Bar / 2) > (GB0X + (y2 / 2)) Then
                                                SplitBar = True
                                            End If
                                        End If
                                    Case Else
                                        If GB.DrawStartX > GB0X And GB.DrawStartX < (GB0X + (y2 / 2) - (Bar)) Then
                                            i += 2
                                            t += 1
                                        Else
                                            If GB.DrawStartX - (Bar / 2) < (GB0X + (y2 / 2)) And GB.DrawStartX + (Bar / 2) > (GB0X + (y2 / 2)) Then
                                                SplitBar = True
                                            End If
                                        End If
                                End Select
                            Next
                            ' A centre bar adds 2 and otherwise 1 is added. For example, two
                            ' left-band bars with no split give i = 5 and t = 2, and with a split
                            ' bar i = 6.
                            If SplitBar = True Then
                                i += 2
                            Else
                                i += 1
                            End If
                            Select Case GlassShape
                                Case 16, 27
                                    ' t = -1 skips the radius-bar answer check below, so the list
                                    ' then passes that stage only through i >= 2.
                                    If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                                        t = -1
                                    End If
                            End Select
                        Case Else
                            ' For other shapes every bar counts once. For example, 3 bars give i =
                            ' 4 and, unless the shape is Triangle, t = 3. For a Triangle t stays
                            ' 0, so the radius answer is never consulted.
                            If Not GlassShape = WindowTypes.Triangle Then
                                t = BarCount
                            End If

                            i = BarCount + 1
                    End Select

                    ' In the mirrored case, i = 1 means no bar was found left of centre or on it.
                    ' With t not positive, the list fails.
                    If i >= 2 Or t > 0 Then
                        If t > 0 Then
                            ' The answer is looked up with t. A missing answer fails, while
                            ' visibility matters only when the question's current value is nonzero
                            ' and the shape is outside 14, 15, 16, 17, 22, 24 and 27.
                            Dim ans As Answer = oGlass.Questions("Number of Radius Bars").Answers(t)
                            If ans Is Nothing Then
                                OKFlag = False
                            Else
                                Select Case GlassShape
                                    Case 14, 15, 16, 17, 22, 24, 27
                                    Case Else
                                        If oGlass.Questions("Number of Radius Bars").CurrentFloatValue <> 0 Then
                                            If ans.Visible = False Then
                                                OKFlag = False
                                            End If
                                        End If
                                End Select
                            End If
                        End If


                        ' The "Number Wide" answer is checked only while that question is visible.
                        ' A Daylight_Opening reference looks up i, and any other reference looks
                        ' up i - 1.
                        If oGlass.Questions("Number Wide").Visible = True Then
                            myJoineryi = GetJoineryTypeForPattern(oGlass)
                            If myJoineryi.WideHighReference = WideHighReference.Daylight_Opening Then
                                Dim ans As Answer = oGlass.Questions("Number Wide").Answers(i)
                                If ans Is Nothing OrElse ans.Visible = False Then
                                    OKFlag = False
                                End If
                            Else
                                Dim ans As Answer = oGlass.Questions("Number Wide").Answers(i - 1)
                                If ans Is Nothing OrElse ans.Visible = False Then
                                    OKFlag = False
                                End If

                            End If


                        End If
                        ' Outputs are written even when an answer check above has just set OKFlag
                        ' to False. Hub is only ever raised to SplitHub, so otherwise the caller's
                        ' value stands.
                        NumRad = t
                        NumWideHigh = i
                        If SplitBar = True Then
                            Hub = HubType.SplitHub
                        End If
                    Else
                        OKFlag = False
                    End If
                End If
            End If
        End If
        Return OKFlag
    End Function

    ''' <summary>
    ''' Hands a separate list holding the same bars to CustomizePreviousBars and returns its result.
    ''' An empty input returns a new empty list without calling it.
    ''' </summary>
    Private Function GetCustomPreviousBars(ByVal oglass As Glass, PrevGBList As GrilleBarList, ByRef JoineryI As JoineryInfo) As GrilleBarList
        'Custom bars are removed just like stepped bars in GetPrevBars
        Dim retCustomPrevGBL As New GrilleBarList
        Dim tempGBL, CPrevGBL As New GrilleBarList
        If PrevGBList.Count > 0 Then
            tempGBL.AddRange(PrevGBList)
            CPrevGBL = CustomizePreviousBars(oglass, window, tempGBL, JoineryI)
            If Not IsNothing(CPrevGBL) Then
                retCustomPrevGBL = CPrevGBL
            End If
        End If
        If IsNothing(retCustomPrevGBL) Then
            retCustomPrevGBL = PrevGBList
        End If
        Return retCustomPrevGBL
    End Function

    ''' <summary>
    ''' Makes the bar positions symmetric about the window centre. Each bar i and its partner from
    ''' the other end are moved to the average of their distances from the left and right window
    ''' edges. The ByRef list itself is not modified.
    ''' </summary>
    Private Function GetAdjustedAlignmentPreviousBars(ByVal oGlass As Glass, ByRef PrevGBList As GrilleBarList, ByRef JoineryI As JoineryInfo) As GrilleBarList
        If Not PrevGBList Is Nothing AndAlso PrevGBList.Count > 1 Then
            ' Both arrays are sized to the bar count, so tempSingles keeps one slot per input bar.
            Dim tempfGBL((PrevGBList.Count - 1)) As Single
            Dim tempSingles((PrevGBList.Count - 1)) As Single
            For i As Integer = 0 To UBound(tempfGBL)
                tempfGBL(i) = PrevGBList.Item(i).DrawStartX
            Next
            Array.Sort(Of Single)(tempfGBL)
            ' Only the first half of the sorted positions is walked, and each pass writes a
            ' mirrored pair. For an odd count, the middle bar averages its own two edge distances
            ' and lands on the centre.
            For i As Integer = 0 To UBound(tempfGBL) / 2
                ' For example, with window StartX 0 and Width 100 and bars at 20 and 70, the first
                ' bar becomes (20 + (100 - 70)) / 2 = 25, and its mirror becomes 100 - 25 = 75.
                tempSingles(i) = window.StartX + (tempfGBL(i) - window.StartX + (window.StartX + window.Width - tempfGBL(UBound(tempfGBL) - i))) / 2
                tempSingles(UBound(tempSingles) - i) = window.StartX + window.Width - (tempSingles(i) - window.StartX)
            Next
            Dim returnGBL As New GrilleBarList
            Dim GB As GrilleBar
            For i As Integer = 0 To UBound(tempSingles)
                GB = New GrilleBar(GrilleBarTypes.None)
                GB.DrawStartX = tempSingles(i)
                GB.DrawEndX = tempSingles(i)
                returnGBL.Add(GB)
            Next
            Return returnGBL
        End If
        ' Nothing or a single bar is returned as given.
        Return PrevGBList
    End Function

    ''' <summary>
    ''' Finds where a ray from the line start at angle LinePA (radians) meets a circle, using the
    ''' law of sines and then the law of cosines. Returns the X and Y of that point. When the start
    ''' lies inside the circle, the acute Asin angle yields the intersection ahead of the start.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByVal LineStartX As Double, ByVal LineStartY As Double, ByVal LinePA As Double, ByVal RadCenterX As Double, ByVal RadCenterY As Double, ByVal Radius As Double) As Double()
        Dim GBCPoints(1) As Double
        Dim FrameWidth As Double
        Dim LineRadIntersRad As Double
        Dim AngleIntersRadPerp As Double
        Dim AngleBetweenLines As Double
        Dim AngleBetweenLineRad As Double
        Dim AngletoLineRad As Double
        Dim LineRadDistance As Double

        FrameWidth = Radius
        LineRadDistance = Sqrt((LineStartX - RadCenterX) ^ 2 + (LineStartY - RadCenterY) ^ 2)

        ' Direction from the line start to the circle centre, with Y increasing at PI / 2. The
        ' branches cover the quadrants, and the equal-X case avoids dividing by zero in Atan.
        If LineStartX = RadCenterX Then
            If LineStartY <= RadCenterY Then
                AngletoLineRad = PI / 2
            Else
                AngletoLineRad = 3 * PI / 2
            End If
        ElseIf LineStartX < RadCenterX Then
            If LineStartY <= RadCenterY Then
                AngletoLineRad = Atan(Abs((RadCenterY - LineStartY) / (RadCenterX - LineStartX)))
            Else
                AngletoLineRad = (2 * PI) - Atan(Abs((RadCenterY - LineStartY) / (RadCenterX - LineStartX)))
            End If
        Else
            If LineStartY <= RadCenterY Then
                AngletoLineRad = (PI) - Atan(Abs((RadCenterY - LineStartY) / (RadCenterX - LineStartX)))
            Else
                AngletoLineRad = (PI) + Atan(Abs((RadCenterY - LineStartY) / (RadCenterX - LineStartX)))
            End If
        End If
        ' Angle at the line start between the ray and the line to the centre.
        AngleBetweenLineRad = Abs(AngletoLineRad - LinePA)

        ' When the sine ratio exceeds 1 the ray cannot reach the circle. The angle at the
        ' intersection is then set to 0, instead of the NaN that Asin returns.
        If Abs(LineRadDistance * Sin(AngleBetweenLineRad) / FrameWidth) > 1 Then
            AngleIntersRadPerp = 0
        Else
            AngleIntersRadPerp = Asin(LineRadDistance * Sin(AngleBetweenLineRad) / FrameWidth)
        End If

        ' The three angles of the start–centre–intersection triangle sum to PI, which gives the
        ' angle at the centre for the law of cosines.
        AngleBetweenLines = (PI) - AngleIntersRadPerp - AngleBetweenLineRad
        LineRadIntersRad = Sqrt((LineRadDistance) ^ 2 + 0 + (FrameWidth) ^ 2 - (2 * (LineRadDistance) * (FrameWidth) * Cos(AngleBetweenLines)))

        ' For example, with a start at (0, 0), centre at (10, 0), radius 5 and LinePA = 0, the
        ' distance is Sqrt(100 + 25 + 100) = 15, giving the point (15, 0).
        GBCPoints(0) = LineStartX + 0 + (LineRadIntersRad) * Cos(LinePA)
        GBCPoints(1) = LineStartY + 0 + (LineRadIntersRad) * Sin(LinePA)


        Return GBCPoints
    End Function

    ''' <summary>
    ''' A ReDimNum of 0 discards the contents and leaves one element set to 0. Otherwise the array
    ''' is resized to upper bound ReDimNum, keeping existing elements up to that bound.
    ''' </summary>
    Private Sub ResetArray(ByRef TempArray() As Double, ByVal ReDimNum As Integer)
        If ReDimNum = 0 Then
            ReDim TempArray(0)
        Else
            ReDim Preserve TempArray(ReDimNum)
        End If

    End Sub

    ''' <summary>
    ''' Single overload with the same rule: 0 empties the array to one element, and any other value
    ''' preserves contents up to the new upper bound.
    ''' </summary>
    Private Sub ResetArray(ByRef TempArray() As Single, ByVal ReDimNum As Integer)
        If ReDimNum = 0 Then
            ReDim TempArray(0)
        Else
            ReDim Preserve TempArray(ReDimNum)
        End If
    End Sub

#End Region


End Class
