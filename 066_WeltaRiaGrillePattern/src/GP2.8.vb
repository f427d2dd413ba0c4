' Builds, for one glass, the list of grille bar positions that it should line up with, and checks
' and sizes bar layouts for that glass. GetPreviousHorizontalGrilleBars and
' GetPreviousVerticalGrilleBars walk the steps of grilleEngine in order until they reach the
' glass. Along the way they gather bars from earlier patterns, midlines of gaps between glasses
' and, for the vertical case, midlines between side-by-side windows. Both results then pass
' through GetCustomPreviousBars, which lets CustomizePreviousBars replace them using this class's
' Window and JoineryI. BarThickness and MinDistance from grilleapp set every tolerance and spacing
' rule used here, including ValidatePreviousGrilleBars and GetMaxNum.
Imports System.Math
Imports WeltaRia.CommonLibrary
Imports WeltaRia.RenderControl
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary
Imports WeltaRia.WindowClassLibrary

Partial Public Class GP2
    Inherits clsGrillePattern

    ''' <summary>
    ''' Customizes the Previous H or V Bars by type, pattern, and bar position
    ''' </summary>
    ''' <returns>GrilleBarList</returns>
    ''' <remarks></remarks>
    Private Function GetPreviousHorizontalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        ' Collects horizontal levels for oGlass from three sources: level bars of glasses met
        ' before oGlass, levels taken from jag arcs in shaped glasses, and midlines of vertical
        ' gaps between glasses. The result then goes through GetCustomPreviousBars. Walking ends
        ' at the window where oGlass is found, so steps after it add nothing.
        Dim i As Integer, j As Integer, k As Integer
        Dim oGB As GrilleBar, TmpGB As GrilleBar, bIgnore As Boolean
        Dim Bar As GrilleBar, tmpMinDist As Single
        Dim tmpGlass As Glass, DOStartY As Single
        Dim FirstGlass As Glass, SecondGlass As Glass
        Dim DOHeight As Single, TmpBarHeight As Single
        'Added variables for validating previous (East and West) glass bars
        Dim tmpCNT As Integer
        Dim bValid As Boolean
        Dim TmpYPos As Single, PrevSTYPos As Single
        PrevSTYPos = 0

        'initialization of the variables
        tmpMinDist = 999
        Dim DOEndY As Single
        ' PreviousBars holds, in the order found, both bars taken by reference from other patterns
        ' and new bars built in this method.
        Dim PreviousBars As New GrilleBarList
        bValid = True
        oGB = New GrilleBar
        oGB.DrawStartY = 0
        Dim TmpTH As Single
        TmpTH = 0.015625
        ' With no grilleEngine the empty list still goes to GetCustomPreviousBars, which hands an
        ' empty input straight back.
        If grilleEngine Is Nothing = False Then
            ' Bar thickness and minimum distance set every tolerance below: three quarters of a
            ' thickness decides "level" and "same position", and half a thickness plus the minimum
            ' distance is the margin kept from the far end of the range.
            TmpBarHeight = grilleapp.BarThickness
            tmpMinDist = grilleapp.MinDistance
            For Each oStep As [Step] In grilleEngine.Steps
                Dim oWindow As AWindow = oStep.Window
                If oWindow.Grillepattern Is Nothing = False Then

                    ' Glasses are visited in collection order and the walk stops at oGlass itself,
                    ' so only the glasses before it in its own window, and every glass of earlier
                    ' windows, contribute.
                    For Each tmpGlass In oWindow.Glass
                        'Ignore Adjacent Glasses from calculations
                        If tmpGlass Is oGlass = True Then
                            Exit For
                        End If

                        ' GetDOHeight is called for oGlass with this class's Window; DOStartY and
                        ' DOHeight then give the vertical range of oGlass that every candidate
                        ' level below is tested against.
                        GetDOHeight(oGlass, Window, DOStartY, DOHeight, JoineryI)

                        'Finding out horizontal grillebars which cross the given glass, irrespective of arcs
                        For Each Bar In oWindow.Grillepattern.GrilleBars
                            ' Perimeter bars are never carried over into another glass.
                            If Bar.GrilleBarType = GrilleBarTypes.Perimeter Then
                                Continue For
                            End If
                            ' A bar counts as level when its end Y values differ by less than
                            ' three quarters of a thickness, and arcs (Radius above zero) are left
                            ' out. With thickness 0.75 the ends must lie within 0.5625 of each
                            ' other.
                            If Bar.DrawStartY + TmpBarHeight * 3 / 4 > Bar.DrawEndY And Bar.DrawStartY - TmpBarHeight * 3 / 4 < Bar.DrawEndY And Bar.Radius <= 0 Then
                                Dim tmpBarCenterX As Single
                                tmpBarCenterX = Bar.DrawStartX + (Bar.DrawEndX - Bar.DrawStartX) / 2
                                If tmpBarCenterX > tmpGlass.DOStartX And tmpBarCenterX < tmpGlass.DOStartX + tmpGlass.DOWidth Then
                                    'Finding out top rail position
                                    If Bar.DrawStartY > tmpGlass.DOStartY And Bar.DrawStartY < tmpGlass.DOStartY + tmpGlass.DOHeight Then
                                        ' The start Y must lie above DOStartY and below the far
                                        ' end, less half a bar and the minimum distance, so a bar
                                        ' too near that end of oGlass is not carried over. For
                                        ' example, DOStartY 0, DOHeight 20, thickness 0.75 and
                                        ' minimum distance 1 give a limit of 20 - 1.375 + 0.015625
                                        ' = 18.640625.
                                        If Bar.DrawStartY > DOStartY And Bar.DrawStartY < (DOStartY + DOHeight) - (TmpBarHeight / 2 + tmpMinDist) + TmpTH Then
                                            Dim bIsDupe As Boolean = False
                                            For Each tmpBar As GrilleBar In PreviousBars
                                                ' A candidate within three quarters of a thickness
                                                ' of a level already collected counts as a
                                                ' duplicate, so the first bar found at a level is
                                                ' the one kept.
                                                If tmpBar.DrawStartY + TmpBarHeight * 3 / 4 > Bar.DrawStartY And tmpBar.DrawStartY - TmpBarHeight * 3 / 4 < Bar.DrawStartY Then
                                                    bIsDupe = True
                                                    Exit For
                                                End If
                                            Next
                                            If bIsDupe = False Then
                                                PreviousBars.Add(Bar)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            'putting out previous horizontal bars which is touching given glass
                            Dim NewYPos As Single = 0
                            Dim bHorzArc As Boolean
                            If Bar.DrawStartY + TmpBarHeight / 2 > Bar.DrawEndY And Bar.DrawStartY - TmpBarHeight / 2 < Bar.DrawEndY Then
                                NewYPos = Bar.DrawStartY
                            ElseIf Bar.GrilleBarType = GrilleBarTypes.JagArc Then
                                Select Case tmpGlass.GlassShape
                                    Case WindowTypes.Arch, WindowTypes.Ellipse, WindowTypes.TriangleArch, WindowTypes.TriangleTransom
                                        'find out the top or bottom
                                        bHorzArc = False
                                        ' bHorzArc becomes True as soon as one arc segment has a
                                        ' centre at least 0.03125 away from the bar's own centre
                                        ' in X or Y. The arc's end level is used only when every
                                        ' arc segment shares the bar's centre, or when there is no
                                        ' arc segment at all.
                                        For Each oSeg As ISegment In Bar.GrilleBarSegments
                                            If oSeg.SegmentType = SegmentTypes.Arc Then
                                                bHorzArc = True
                                                If Abs(Bar.CenterX - CType(oSeg, RadiusSegment).CenterX) < 0.03125 AndAlso Abs(Bar.CenterY - CType(oSeg, RadiusSegment).CenterY) < 0.03125 Then
                                                    bHorzArc = False
                                                End If
                                                If bHorzArc = True Then Exit For
                                            End If
                                        Next
                                        ' NewYPos takes the larger end Y, so an arc running from Y
                                        ' 40 to Y 46 gives 46.
                                        If bHorzArc = False Then
                                            If Bar.DrawStartY > Bar.DrawEndY Then
                                                NewYPos = Bar.DrawStartY
                                            Else
                                                NewYPos = Bar.DrawEndY
                                            End If
                                        End If
                                End Select
                            End If
                            ' Unlike the first pass, the bar's midpoint must lie inside tmpGlass
                            ' in both X and Y, and NewYPos only has to fall strictly inside the
                            ' range of oGlass, with no end margin. A bar at exactly Y 0 is never
                            ' taken here.
                            If NewYPos > 0 And Not Bar.GrilleBarType = GrilleBarTypes.Perimeter Then
                                Dim BarCenterX As Single, BarCenterY As Single
                                BarCenterX = Bar.DrawStartX + (Bar.DrawEndX - Bar.DrawStartX) / 2
                                BarCenterY = Bar.DrawStartY + (Bar.DrawEndY - Bar.DrawStartY) / 2
                                If BarCenterX > tmpGlass.DOStartX And BarCenterX < tmpGlass.DOStartX + tmpGlass.DOWidth Then
                                    If BarCenterY > tmpGlass.DOStartY And BarCenterY < tmpGlass.DOStartY + tmpGlass.DOHeight Then
                                        If NewYPos > DOStartY And NewYPos < DOStartY + DOHeight Then
                                            Dim bIsDupe As Boolean = False
                                            For Each tmpBar As GrilleBar In PreviousBars
                                                ' Duplicates are matched by level rounded to two
                                                ' decimals plus the same bar type. For a JagArc they
                                                ' are also matched by equal type, radius and centre,
                                                ' so one arc is added only once even when several
                                                ' glasses reach it.
                                                If Round(tmpBar.DrawStartY, 2) = Round(NewYPos, 2) AndAlso tmpBar.GrilleBarType = Bar.GrilleBarType Then
                                                    bIsDupe = True
                                                    Exit For
                                                ElseIf Bar.GrilleBarType = GrilleBarTypes.JagArc Then
                                                    If tmpBar.GrilleBarType = Bar.GrilleBarType AndAlso Bar.Radius = tmpBar.Radius AndAlso _
                                                       Bar.CenterX = tmpBar.CenterX AndAlso Bar.CenterY = tmpBar.CenterY Then
                                                        bIsDupe = True
                                                    End If
                                                End If
                                            Next
                                            If bIsDupe = False Then
                                                ' A HorizontalBar is added as it stands; if the
                                                ' first pass already holds it, the rounded-level
                                                ' test above catches it. Other bar types are turned
                                                ' into a new bar instead of being added.
                                                If Bar.GrilleBarType <> GrilleBarTypes.HorizontalBar Then
                                                    ' Only sloped bars, or level bars that touch at both
                                                    ' ends, are converted.
                                                    If Not Bar.DrawEndY = Bar.DrawStartY Or (Bar.StartTouch = True And Bar.EndTouch = True And Bar.DrawEndY = Bar.DrawStartY) Then
                                                        Dim tmpBoolv As Boolean = False
                                                        ' tmpBoolv chooses the form of the new bar. For
                                                        ' ellipse, triangle transom and triangle glasses it
                                                        ' is True when tmpGlass and oGlass have the same
                                                        ' shape. For an arch it is True when an arc segment
                                                        ' of oGlass has exactly the bar's centre, and it
                                                        ' falls back to the shape test if reading the
                                                        ' segments throws.
                                                        Select Case tmpGlass.GlassShape
                                                            Case WindowTypes.Ellipse, WindowTypes.TriangleTransom
                                                                If tmpGlass.GlassShape = oGlass.GlassShape Then
                                                                    tmpBoolv = True
                                                                End If
                                                            Case WindowTypes.Arch

                                                                Try
                                                                    For Each oSeg As ISegment In oGlass.GlassSegments
                                                                        Select Case oSeg.SegmentType
                                                                            Case SegmentTypes.Arc
                                                                                Dim tmpArcSeg As RadiusSegment
                                                                                tmpArcSeg = oSeg
                                                                                If tmpArcSeg.CenterX = Bar.CenterX And tmpArcSeg.CenterY = Bar.CenterY Then

                                                                                    tmpBoolv = True
                                                                                End If
                                                                        End Select
                                                                    Next
                                                                Catch
                                                                    If tmpGlass.GlassShape = oGlass.GlassShape Then
                                                                        tmpBoolv = True
                                                                    End If

                                                                End Try
                                                            Case WindowTypes.Triangle
                                                                If tmpGlass.GlassShape = oGlass.GlassShape Then
                                                                    tmpBoolv = True
                                                                End If
                                                        End Select
                                                        Dim NewBar As New GrilleBar
                                                        ' When tmpBoolv is False the arc becomes a level
                                                        ' HorizontalBar at NewYPos that touches both sides,
                                                        ' so oGlass continues only its height.
                                                        If tmpBoolv = False Then
                                                            NewBar.DrawStartY = NewYPos
                                                            NewBar.DrawEndY = NewYPos
                                                            NewBar.GrilleBarType = GrilleBarTypes.HorizontalBar
                                                            NewBar.StartTouch = True
                                                            NewBar.EndTouch = True
                                                        Else
                                                            ' Otherwise the bar is mirrored about tmpValA, the
                                                            ' midpoint between the right edge of oWindow and the
                                                            ' StartX of this Window. X values are reflected and
                                                            ' swapped, the touch flags swap with them and the
                                                            ' radius is copied. With tmpValA 50, a bar from X 30
                                                            ' to 45 gives a new bar from 55 to 70.
                                                            Dim tmpValA As Single

                                                            tmpValA = (oWindow.StartX + oWindow.Width + Window.StartX) / 2

                                                            NewBar.CenterX = tmpValA + (tmpValA - Bar.CenterX)
                                                            NewBar.CenterX = tmpValA * 2 - Bar.CenterX

                                                            'LHS, Y
                                                            NewBar.CenterX = Bar.CenterX
                                                            NewBar.CenterY = Bar.CenterY

                                                            NewBar.DrawStartX = 2 * tmpValA - Bar.DrawEndX
                                                            NewBar.DrawStartY = Bar.DrawEndY
                                                            NewBar.DrawEndX = 2 * tmpValA - Bar.DrawStartX
                                                            NewBar.DrawEndY = Bar.DrawStartY
                                                            NewBar.StartTouch = Bar.EndTouch
                                                            NewBar.EndTouch = Bar.StartTouch
                                                            NewBar.Radius = Bar.Radius

                                                            NewBar.GrilleBarType = GrilleBarTypes.JagArc
                                                        End If
                                                        ' The built bar is added in place of Bar, so no bar
                                                        ' of the source pattern goes into the list on this
                                                        ' path.
                                                        PreviousBars.Add(NewBar)

                                                    End If
                                                Else
                                                    PreviousBars.Add(Bar)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
                'if gap between two adjacent glasses is greater than barthickness then adding those horizontal previous Bars
                'breaking the loop based on glass pointer
                If oWindow.glass.Count > 1 Then
                    ' Every pair of glasses in oWindow that do not overlap vertically is
                    ' considered; FirstGlass is the one ending before the gap and SecondGlass the
                    ' one starting after it.
                    For i = 0 To oWindow.glass.Count - 1
                        For j = i + 1 To oWindow.glass.Count - 1
                            bIgnore = False
                            If oWindow.glass(i).DOStartY + oWindow.glass(i).DOHeight < oWindow.glass(j).DOStartY Then
                                FirstGlass = oWindow.glass(i)
                                SecondGlass = oWindow.glass(j)
                            ElseIf oWindow.glass(j).DOStartY + oWindow.glass(j).DOHeight < oWindow.glass(i).DOStartY Then
                                FirstGlass = oWindow.glass(j)
                                SecondGlass = oWindow.glass(i)
                            Else
                                bIgnore = True
                            End If
                            If bIgnore = False Then
                                ' The gap is dropped when any glass of this class's own glass
                                ' collection lies wholly inside it.
                                For k = 0 To glass.Count - 1
                                    If FirstGlass.DOStartY + FirstGlass.DOHeight < glass(k).DOStartY And _
                                       glass(k).DOStartY + glass(k).DOHeight < SecondGlass.DOStartY Then
                                        bIgnore = True
                                    End If
                                Next
                            End If
                            If bIgnore = False Then

                                ' The bar goes on the middle of the gap. For example, FirstGlass
                                ' from Y 10 to 30 and SecondGlass starting at Y 32 give TmpYPos
                                ' 31.
                                TmpYPos = FirstGlass.DOStartY + FirstGlass.DOHeight + (SecondGlass.DOStartY - (FirstGlass.DOStartY + FirstGlass.DOHeight)) / 2


                                If TmpYPos > oGlass.DOStartY And TmpYPos < oGlass.DOStartY + oGlass.DOHeight Then
                                    bValid = False

                                    For Each Bar In PreviousBars
                                        ' A gap midline is not added when a collected bar already
                                        ' lies within three quarters of a thickness of it; the new
                                        ' bar gets only its Y values and type.
                                        If Bar.DrawStartY + TmpBarHeight * 3 / 4 > TmpYPos And _
                                            Bar.DrawStartY - TmpBarHeight * 3 / 4 < TmpYPos Then
                                            bValid = True
                                            Exit For
                                        End If
                                    Next
                                    If bValid = False Then
                                        oGB = New GrilleBar
                                        oGB.GrilleBarType = GrilleBarTypes.HorizontalBar
                                        oGB.DrawStartY = TmpYPos
                                        oGB.DrawEndY = TmpYPos
                                        PreviousBars.Add(oGB)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
                ' Once the glass walk has stopped at oGlass no later steps are examined, though
                ' the gap midlines of the window holding oGlass have already been added above.
                If tmpGlass Is oGlass Then Exit For
            Next
        End If
        ' Custom joinery may replace the whole list that was built here.
        PreviousBars = GetCustomPreviousBars(oGlass, PreviousBars, JoineryI)


        Return PreviousBars

    End Function
    ''' <summary>
    ''' Customizes the Previous H or V Bars by type, pattern, and bar position
    ''' </summary>
    ''' <returns>GrilleBarList</returns>
    ''' <remarks></remarks>
    Private Function GetPreviousVerticalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        ' Collects vertical X positions for oGlass from three sources: near-vertical bars of
        ' glasses met before oGlass, midlines of horizontal gaps between glasses in earlier
        ' windows, and midlines between side-by-side windows. The result then goes through
        ' GetCustomPreviousBars.
        Dim i As Integer, j As Integer, k As Integer, bIgnore As Boolean
        Dim FirstGlass As Glass, SecondGlass As Glass
        Dim Bar As GrilleBar
        Dim tmpBar As GrilleBar
        Dim tmpGlass As Glass
        Dim NewBar As New GrilleBarList
        Dim PreviousBars As New GrilleBarList
        If grilleEngine Is Nothing = False Then
            Dim TmpBarWidth As Single

            TmpBarWidth = grilleapp.BarThickness
            Dim AWPos As Single, TmpYPos As Single
            Dim tmpSW As Single

            For Each oStep As [Step] In grilleEngine.Steps
                Dim oWindow As AWindow = oStep.Window
                If oWindow.Grillepattern Is Nothing = False Then
                    For Each tmpGlass In oWindow.Glass
                        'Ignore Adjacent Glasses from calculations
                        If tmpGlass Is oGlass Then Exit For
                        tmpSW = oWindow.StartX
                        AWPos = tmpSW + oWindow.Width
                        For Each Bar In oWindow.Grillepattern.GrilleBars
                            ' Perimeter bars are never carried over.
                            If Bar.GrilleBarType = GrilleBarTypes.Perimeter Then
                                Continue For
                            End If
                            Dim IsInGlass As Boolean = True
                            Dim bTmpCenX As Single
                            ' bTmpCenX first holds the bar's midpoint in X and is then reused for
                            ' its midpoint in Y; the bar must lie inside tmpGlass on both axes.
                            bTmpCenX = Bar.DrawStartX + (Bar.DrawEndX - Bar.DrawStartX) / 2
                            If Not (bTmpCenX > tmpGlass.DOStartX And bTmpCenX < tmpGlass.DOStartX + tmpGlass.DOWidth) Then
                                IsInGlass = False
                            Else
                                bTmpCenX = Bar.DrawStartY + (Bar.DrawEndY - Bar.DrawStartY) / 2
                                If Not (bTmpCenX > tmpGlass.DOStartY And bTmpCenX < tmpGlass.DOStartY + tmpGlass.DOHeight) Then
                                    IsInGlass = False
                                End If
                            End If
                            ' A bar counts as vertical when its end X values differ by less than
                            ' three quarters of a thickness, and its start X must fall strictly
                            ' inside the X range of oGlass. With thickness 0.75 and oGlass from X
                            ' 10 to 30, a bar at X 12 is accepted but a bar at X 30 is not.
                            If IsInGlass AndAlso Bar.DrawStartX + TmpBarWidth * 3 / 4 > Bar.DrawEndX And Bar.DrawStartX - TmpBarWidth * 3 / 4 < Bar.DrawEndX And (oGlass.DOStartX < Bar.DrawStartX) And (oGlass.DOStartX + oGlass.DOWidth > Bar.DrawStartX) Then
                                Dim bIsDupe As Boolean = False
                                For Each tmpBar2 As GrilleBar In PreviousBars
                                    ' A bar within three quarters of a thickness in X of one
                                    ' already kept is a duplicate; the first one found stays.
                                    If tmpBar2.DrawStartX + TmpBarWidth * 3 / 4 > Bar.DrawStartX And tmpBar2.DrawStartX - TmpBarWidth * 3 / 4 < Bar.DrawStartX Then
                                        bIsDupe = True
                                        Exit For
                                    End If
                                Next
                                If bIsDupe = False Then
                                    PreviousBars.Add(Bar)
                                End If
                            End If
                        Next
                    Next
                End If
                ' Unlike the horizontal search, this exit comes before the gap handling, so the
                ' window holding oGlass contributes no gap midlines.
                If tmpGlass Is oGlass Then Exit For
                ' Gap midlines are added only once at least one real vertical bar has been found.
                If PreviousBars.Count > 0 AndAlso oWindow.glass.Count > 1 Then
                    For i = 0 To oWindow.glass.Count - 1
                        For j = i + 1 To oWindow.glass.Count - 1
                            bIgnore = False
                            ' Pairs that overlap in X are skipped; otherwise FirstGlass is the one
                            ' ending before the gap.
                            If oWindow.glass(i).DOStartX + oWindow.glass(i).DOWidth < oWindow.glass(j).DOStartX Then
                                FirstGlass = oWindow.glass(i)
                                SecondGlass = oWindow.glass(j)
                            ElseIf oWindow.glass(j).DOStartX + oWindow.glass(j).DOWidth < oWindow.glass(i).DOStartX Then
                                FirstGlass = oWindow.glass(j)
                                SecondGlass = oWindow.glass(i)
                            Else
                                bIgnore = True
                            End If
                            'Ignore the gap between adjacent glasses having other glasses inside it
                            If bIgnore = False Then
                                ' The gap is dropped when a glass of this class's glass collection
                                ' sits wholly between the two glasses.
                                For k = 0 To glass.Count - 1
                                    If FirstGlass.DOStartX + FirstGlass.DOWidth < glass(k).DOStartX And _
                                       glass(k).DOStartX + glass(k).DOWidth < SecondGlass.DOStartX Then
                                        bIgnore = True
                                    End If
                                Next
                            End If
                            If bIgnore = False Then
                                ' AWPos is the middle of the gap. For example, FirstGlass ending
                                ' at X 24 and SecondGlass starting at X 26 give 25.
                                AWPos = FirstGlass.DOStartX + FirstGlass.DOWidth + (SecondGlass.DOStartX - (FirstGlass.DOStartX + FirstGlass.DOWidth)) / 2

                                'Ignore glass containing previous Bar height
                                For Each oGlassTemp As Glass In oWindow.glass
                                    ' The midline is dropped if it falls inside any glass of
                                    ' oWindow (start inclusive, end exclusive), which happens when
                                    ' a third glass spans the gap.
                                    If AWPos >= oGlassTemp.DOStartX And AWPos < oGlassTemp.DOStartX + oGlassTemp.DOWidth Then
                                        bIgnore = True
                                    End If
                                Next

                                If bIgnore = False Then
                                    ' The midline must lie strictly inside oGlass and not within
                                    ' three quarters of a thickness of a bar already kept.
                                    If AWPos > oGlass.DOStartX And AWPos < oGlass.DOStartX + oGlass.DOWidth Then
                                        Dim IsDupe As Boolean = False
                                        For Each oGBS As GrilleBar In PreviousBars
                                            If oGBS.DrawStartX + TmpBarWidth * 3 / 4 > AWPos And oGBS.DrawStartX - TmpBarWidth * 3 / 4 < AWPos Then
                                                IsDupe = True
                                                Exit For
                                            End If
                                        Next
                                        If IsDupe = False Then
                                            tmpBar = New GrilleBar
                                            tmpBar.DrawStartX = AWPos
                                            tmpBar.DrawEndX = AWPos
                                            tmpBar.GrilleBarType = GrilleBarTypes.VerticalBar
                                            PreviousBars.Add(tmpBar)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            Next


            ' The list is copied into NewBar so that window-to-window midlines can be added beside
            ' the bars already found.
            If PreviousBars.Count > 0 Then
                For Each oGBS As GrilleBar In PreviousBars
                    NewBar.Add(oGBS)
                Next
            End If
            ' Each window in grilleEngine.Windows is paired with the next one in list order. When
            ' the next window's first grid position is one column further, the midpoint of the gap
            ' between them is used. A window from X 0 to 36 and a next one starting at 37 give
            ' 36.5, which is added if it lies strictly inside oGlass and no bar is within three
            ' quarters of a thickness of it.
            If NewBar.Count > 0 Then
                Dim Indx As Integer
                Indx = 1
                For Each oWindow As AWindow In grilleEngine.Windows
                    ' The last window has no successor, so Indx guards the lookup.
                    If Indx <= grilleEngine.Windows.Count - 1 Then
                        Dim NewWindow As AWindow = grilleEngine.Windows(Indx)
                        If oWindow.GridPositions(0).Column + 1 = NewWindow.GridPositions(0).Column Then
                            Dim tmpVar As Single
                            tmpVar = oWindow.StartX + oWindow.Width + (NewWindow.StartX - oWindow.StartX - oWindow.Width) / 2
                            If (oGlass.DOStartX < tmpVar And oGlass.DOStartX + oGlass.DOWidth > tmpVar) Then
                                Dim IsDupe As Boolean = False
                                For Each oGBS As GrilleBar In NewBar
                                    If oGBS.DrawStartX + TmpBarWidth * 3 / 4 > tmpVar And oGBS.DrawStartX - TmpBarWidth * 3 / 4 < tmpVar Then
                                        IsDupe = True
                                        Exit For
                                    End If
                                Next
                                If IsDupe = False Then

                                    tmpBar = New GrilleBar
                                    tmpBar.DrawStartX = tmpVar
                                    tmpBar.DrawEndX = tmpVar
                                    tmpBar.GrilleBarType = GrilleBarTypes.VerticalBar
                                    NewBar.Add(tmpBar)
                                End If
                            End If
                        End If
                    End If
                    Indx = Indx + 1
                Next
            End If
        End If
        ' CustomizePreviousBars may replace the combined list through GetCustomPreviousBars.
        PreviousBars = GetCustomPreviousBars(oGlass, NewBar, JoineryI)


        Return PreviousBars
    End Function
    ''' <summary>
    ''' Validates the Previous Grille Bars (H or V)
    ''' in a Custom Grille Pattern
    ''' </summary>
    ''' <returns>Boolean (False is Invalid)</returns>
    ''' <remarks></remarks>
    Private Function ValidatePreviousGrilleBars(ByVal oGlass As Glass, ByVal oGBs As GrilleBarList) As Boolean
        ' Returns False when the list breaks a spacing rule, and also when it is empty, since
        ' bValid becomes True only when there is at least one bar. The first bar's type picks the
        ' axis: HorizontalBar means Y positions are checked, and any other type means X positions.
        Dim TmpStartYPos As Single
        Dim TmpDOHeight As Single, TmpEndYPos As Single, TmpDOWidth As Single
        Dim BarWidth As Single
        Dim bValid As Boolean
        If oGBs.Count > 0 Then
            Dim minDist As Single = grilleapp.MinDistance
            Dim barThk As Single = grilleapp.BarThickness
            bValid = True
            'Validate the first previous bar for a 2 strip pattern and override all previous bars if it fails
            If oGBs(0).GrilleBarType = GrilleBarTypes.HorizontalBar Then
                ' For Horizontal window types each bar must also stand at least half a bar plus
                ' the minimum distance from both ends of the range from GetDOHeight. With a range
                ' of 0 to 20, thickness 0.75 and minimum 1, Y values from 1.375 to 18.625 pass.
                GetDOHeight(oGlass, Window, TmpStartYPos, TmpDOHeight, JoineryI)
                For Each oGB1 As GrilleBar In oGBs
                    Dim TmpNum1 As Single
                    TmpNum1 = oGB1.DrawStartY
                    If Window.WindowType = WindowTypes.Horizontal Then
                        If (TmpNum1 - TmpStartYPos - barThk * 1 / 2 < minDist Or TmpStartYPos + TmpDOHeight - TmpNum1 - barThk * 1 / 2 < minDist) Then
                            bValid = False
                        End If
                    End If
                    ' Every pair of bars must be at least MinDistance apart, measured between
                    ' start positions, and the first failure ends both loops. With minimum 1, bars
                    ' at 5 and 5.8 fail.
                    For Each oGBTmp As GrilleBar In oGBs
                        If oGBTmp Is oGB1 = False Then
                            If Abs(TmpNum1 - oGBTmp.DrawStartY) < minDist Then
                                bValid = False
                                Exit For
                            End If
                        End If
                    Next
                    If bValid = False Then
                        Exit For
                    End If
                Next
            Else
                GetDOWidth(oGlass, Window, TmpStartYPos, TmpDOHeight, JoineryI)
                For Each oGB1 As GrilleBar In oGBs
                    Dim TmpNum1 As Single
                    TmpNum1 = oGB1.DrawStartX
                    ' The vertical case applies only the pairwise X spacing test, with no margin
                    ' from the ends of the range.
                    For Each oGBTmp As GrilleBar In oGBs
                        If oGBTmp Is oGB1 = False Then
                            If Abs(TmpNum1 - oGBTmp.DrawStartX) < minDist Then
                                bValid = False
                                Exit For
                            End If
                        End If
                    Next
                    If bValid = False Then Exit For
                Next

                If bValid = True Then
                    Dim tmpNum As Integer
                    tmpNum = oGBs.Count + 1
                End If
            End If

        End If
        Return bValid

    End Function
    ''' <summary>
    '''  Sets the previous bar at the Connection Points
    '''  Used in Express (simple) Patterns
    '''  and other Center Divisions
    ''' </summary>
    ''' <returns>GrilleBarList</returns>
    ''' <remarks></remarks>
    Private Function GetPreviousPoints(ByVal oGlass As Glass) As GrilleBarList
        Dim oBar As GrilleBar
        Dim PreviousPoints As New GrilleBarList
        Dim tmpPoint As Point
        ' Each connection point strictly inside the X range of oGlass becomes a VerticalBar at its
        ' X. Y is not used, Nothing entries are skipped, and points exactly on a glass edge give
        ' no bar.
        For Each tmpPoint In SelectedConnectionPoints
            If tmpPoint Is Nothing = False Then
                If tmpPoint.X > oGlass.DOStartX And tmpPoint.X < oGlass.DOStartX + oGlass.DOWidth Then
                    oBar = New GrilleBar
                    oBar.DrawStartX = tmpPoint.X
                    oBar.DrawEndX = tmpPoint.X
                    oBar.GrilleBarType = GrilleBarTypes.VerticalBar
                    PreviousPoints.Add(oBar)
                End If
            End If
        Next
        Return PreviousPoints
    End Function
    ''' <summary>
    ''' Checks for Custom Joinery for Previous Bars on the Glass
    ''' then verifies and validates the grillebar positions
    ''' </summary>
    ''' <param name="oglass"></param>
    ''' <param name="PrevGBList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCustomPreviousBars(ByVal oglass As Glass, ByVal PrevGBList As GrilleBarList, ByRef JoineryI As JoineryInfo) As GrilleBarList
        ' Returns the list from CustomizePreviousBars when it gives one. Otherwise, or when the
        ' input is empty, the original PrevGBList object comes back as passed in.
        Dim PreviousBars As New GrilleBarList
        Dim CustomBars As GrilleBarList
        Dim ReturnedBars As GrilleBarList

        If PrevGBList.Count > 0 Then
            ' CustomizePreviousBars receives a separate list holding the same bars rather than the
            ' caller's list object.
            PreviousBars.AddRange(PrevGBList)
            'Check for Custom Joinery
            CustomBars = CustomizePreviousBars(oglass, Window, PreviousBars, JoineryI)
            If Not IsNothing(CustomBars) Then
                ReturnedBars = CustomBars
            End If
        End If
        'Return a default grillebarlist if no  custom bars returned
        If IsNothing(ReturnedBars) Then
            ReturnedBars = PrevGBList
        End If
        Return ReturnedBars
    End Function
    ''' <summary>
    ''' sets the DO questions visibility
    ''' </summary>
    ''' <param name="DOSizing"></param>
    ''' <remarks></remarks>
    Private Sub SetDOSizeVisibility(ByVal DOSizing As Boolean)
        ' The sizing questions are shown only when some glass has a division type whose text
        ' contains "Custom".
        Dim tmpGlass As Glass, bCustom As Boolean, bLast As Boolean
        For Each tmpGlass In glass
            If InStr(tmpGlass.Questions("Grille Division Type").CurrentStringValue, "Custom") > 0 Then
                bCustom = True
                Exit For
            End If
        Next
        For Each tmpGlass In glass
            ' bLast turns on at the first glass whose StartX and StartY match the last glass in
            ' the collection and is never reset, so that glass and every glass after it may show
            ' questions.
            If (tmpGlass.StartX = glass(glass.Count - 1).StartX) And (tmpGlass.StartY = glass(glass.Count - 1).StartY) Then bLast = True
            ' The questions are hidden first, so any glass failing the test below ends with them
            ' hidden.
            tmpGlass.Questions("Vertical Bar Daylight Opening").Visible = False
            tmpGlass.Questions("Horizontal Bar Daylight Opening").Visible = False
            If Not tmpGlass.Questions("Grille Bar Spacing") Is Nothing Then
                tmpGlass.Questions("Grille Bar Spacing").Visible = False
            End If
            If (bLast) And (bCustom) And (tmpGlass.Questions("Grille Division Type").CurrentStringValue <> "None") Then

                ' DOSizing chooses between showing the two daylight opening questions and showing
                ' the spacing question.
                If DOSizing = True Then
                    tmpGlass.Questions("Vertical Bar Daylight Opening").Visible = True
                    tmpGlass.Questions("Horizontal Bar Daylight Opening").Visible = True

                Else
                    If Not tmpGlass.Questions("Grille Bar Spacing") Is Nothing Then
                        tmpGlass.Questions("Grille Bar Spacing").Visible = True

                    End If
                End If

                ' For DblPrairie and Ladder patterns in JoineryI the spacing question is shown
                ' even when DOSizing is True.
                Select Case JoineryI.PatternType
                    Case PatternTypes.DblPrairie, PatternTypes.Ladder
                        If Not tmpGlass.Questions("Grille Bar Spacing") Is Nothing Then
                            tmpGlass.Questions("Grille Bar Spacing").Visible = True

                        End If
                End Select
            End If
        Next
    End Sub
    ''' <summary>
    ''' Gets the maximum number of bars with in the allowed spacing in the direction working on
    ''' </summary>
    ''' <param name="DOLength"></param>
    ''' <param name="MinLength"></param>
    ''' <returns>Maximum number of bars needed</returns>
    ''' <remarks></remarks>
    Private Function GetMaxNum(ByVal DOLength As Single, ByVal MinLength As Single) As Integer
        ' Returns how many bars fit across DOLength while keeping at least MinLength between them.
        ' For example, DOLength 10, MinLength 3 and thickness 1 give 11 / 4 = 2.75, stored as 3.
        ' The check (10 - 1 * 2) / 3 = 2.67 is below 3, so the result drops to 2. Only one step
        ' down is ever taken.
        Dim TmpBarHeight As Single
        TmpBarHeight = grilleapp.BarThickness

        ' Storing the Single quotient in the Integer result rounds it to the nearest whole number
        ' instead of truncating it, which is why the check below may need to reduce it.
        GetMaxNum = (DOLength + TmpBarHeight) / (MinLength + TmpBarHeight)
        If (DOLength - TmpBarHeight * (GetMaxNum - 1)) / GetMaxNum < MinLength Then
            GetMaxNum = GetMaxNum - 1
        End If
    End Function

End Class
