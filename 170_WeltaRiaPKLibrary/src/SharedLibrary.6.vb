Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports DorroTo
Imports ZALDETIA.CommonLibrary.DatabaseLibrary
Imports DorroTo.RenderControl.Primes
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows.Forms


Partial Public Class SharedLibrary

    Inherits VSAPKLibrary
#Region "Computer Utils"

#Region "Calculate Compartment Segments"
    Partial Public Class CalcComLengthHelpers
        Inherits VSACommon

        ' This function is used to populate a MOL array of computer segments 
        ' for use in CalcComLengths below..  The purpose of this array is to 
        ' get a list of either lines or arcs (like in CHIPS) which represent
        ' the list of segments which will later be run through CalcCompLengths..
        ' This function also calls the new (hopefully improved) version of
        ' GetOuterSegments.. the old one sometimes returns an incorrect list
        ' of primes.. in any case, this routine does what the CHIPS guys do.. they
        ' create a mull for the inside of the "selected" windows.. then, they
        ' create a list of segments based on that mull (consisting only of line- and
        ' radius-segments).. 

        Public Overloads Shared Function GetConfigurationsCompSegs(ByVal oWindows As WindowList, ByVal SortClockwise As Boolean, ByVal UseADPIfAvailable As Boolean) As CompSegment()
            Dim i As Integer   ' Used as a loop control variable
            Dim CalcCL As CompSettings
            Dim TempComp() As CompSegment
            Dim EndXLine, EndYLine, StartXLine, StartYLine As Single  ' Used to find the beginning and ending coordinates of a primitive
            Dim cLinePrime As Integer
            Dim sIgnores() As Boolean
            Dim CombinedSegment() As CompSegment

            ' The window list is copied into an ArrayList because GetOuterSegments takes one.
            Dim oAWindow As New System.Collections.ArrayList
            For Each wnd As Window In oWindows
                oAWindow.Add(wnd)
            Next
            Dim oSegments As System.Collections.ArrayList = GetOuterSegments(oAWindow, False, SortClockwise, UseADPIfAvailable)
            ' Primes are joined before the clockwise sort, both with the same 0.126 tolerance.
            ' GetOuterSegments was given False for CombinePrimes, leaving the join to this call.
            Call Controls.RenderControl.Primes.PrimeHelper.CombinePrimes(oSegments, 0.126F)
            Call Controls.RenderControl.Primes.PrimeHelper.SortPrimesClockWise(oSegments, True, 0.126F)

            ReDim TempComp(oSegments.Count - 1)

            For i = 0 To oSegments.Count - 1
                Try
                    ' The casts serve as the type test: a failed DrawLine cast lands in the catch,
                    ' which tries DrawArc.
                    Dim tmpLine As Controls.RenderControl.Primes.DrawLine = oSegments.Item(i)
                    TempComp(i).Seg = New WeltaRia.LineSegment(tmpLine.X1, tmpLine.Y1, tmpLine.X2, tmpLine.Y2)
                    ' Ends within 1/64 in X give Bottom when Y1 < Y2 and Top otherwise. Ends
                    ' within 1/64 in Y give Left when X1 < X2 and Right otherwise.
                    If Math.Abs(tmpLine.X1 - tmpLine.X2) <= 0.015625 Then ' THIS IS A HORIZONTAL LINE
                        If tmpLine.Y1 < tmpLine.Y2 Then
                            ' The bottom of the line is d.Y1
                            TempComp(i).Orientation = Orientation.Bottom
                        Else
                            ' The bottom of the line is d.Y2
                            TempComp(i).Orientation = Orientation.Top
                        End If

                    ElseIf Math.Abs(tmpLine.Y1 - tmpLine.Y2) <= 0.015625 Then
                        If tmpLine.X1 < tmpLine.X2 Then
                            TempComp(i).Orientation = Orientation.Left
                        Else
                            TempComp(i).Orientation = Orientation.Right
                        End If
                    Else
                        'this is a angled line.. we'll not choose an orientation... right now, we always favor the left orientation..
                        'if the startpoint is on the right side of the line, we'll reverse its orientation....
                        TempComp(i).Orientation = Orientation.Left
                    End If
                Catch
                    Try
                        Dim tmpArc As Controls.RenderControl.Primes.DrawArc = oSegments.Item(i)
                        'this is an arc
                        Dim fRadius As Single = tmpArc.Width / 2.0
                        Dim sAngle As Single
                        Dim eAngle As Single
                        'NOTE: for a group -1 segment, since much of the code is based on the algorithm where each
                        'segment tracks moving clockwise throught the compartment... we flip the arc.. 
                        'NOTE: the 0.015625 fudge factor is to accomodate for "unicode" drawing differences between 9.3 and 9.4. (like if the
                        ' center of one arc is at 0.375 and the center of the next arc is 0.38 (CHIPS), then when all the adjacent arcs are
                        ' overdrawn, the draw members creates very slightly different arcs (radomly adjusting the center point and radius.. that
                        ' is how the CHIPS folks do it.. and they have been doing it for a very long time.. that is why the algorithm accomodates
                        ' small differences in the radius during comparisons for adjacency -- so that means that teh calculated compartment segments
                        ' can cause differnt things to be sorted when the same geometry is calculated in versions that were compiled later than 9.3
                        If tmpArc.Group < 0 Then
                            ' A negative group reverses the arc. The start moves to the old end
                            ' (raw degrees to radians, plus the sweep) and the sweep is negated,
                            ' so a 30 degree start with a 0.5 rad sweep becomes 0.5236 + 0.5 with
                            ' -0.5.
                            sAngle = tmpArc.StartAngleRaw * Math.PI / 180 + tmpArc.EndAngleR
                            eAngle = -tmpArc.EndAngleR
                        Else
                            sAngle = tmpArc.StartAngleRaw * Math.PI / 180
                            eAngle = tmpArc.EndAngleR
                        End If
                        Dim myNewArc As New WeltaRia.RadiusSegment(fRadius, tmpArc.CenterX, tmpArc.CenterY, sAngle, eAngle)
                        Try
                            ' This cast fails when the previous entry is an arc, which hands the
                            ' same end-point test to the RadiusSegment branch below.
                            Dim myPrevLine As WeltaRia.LineSegment = TempComp(i - 1).Seg
                            ' When the previous line ends within 1/8 of where this arc ends, the
                            ' arc runs against the outline. It is rebuilt to start at its old end
                            ' angle with the sweep negated. At i = 0 the lookup of i - 1 throws,
                            ' and both catches leave the arc as it was built.
                            If ZALDETIA.CommonLibrary.Geometry.Distance(myPrevLine.GetEndPoint, myNewArc.GetEndPoint) < 0.125 Then
                                myNewArc = New WeltaRia.RadiusSegment(fRadius, tmpArc.CenterX, tmpArc.CenterY, myNewArc.StartAngle + myNewArc.EndAngle, -myNewArc.EndAngle)

                            End If
                        Catch
                            Try
                                Dim myPrevArc As WeltaRia.RadiusSegment = TempComp(i - 1).Seg
                                If ZALDETIA.CommonLibrary.Geometry.Distance(myPrevArc.GetEndPoint, myNewArc.GetEndPoint) < 0.125 Then
                                    myNewArc = New WeltaRia.RadiusSegment(fRadius, tmpArc.CenterX, tmpArc.CenterY, myNewArc.StartAngle + myNewArc.EndAngle, -myNewArc.EndAngle)

                                End If
                            Catch
                            End Try
                        End Try
                        TempComp(i).Seg = myNewArc
                        ' Since this segment is in the clockwise direction the outside is to the left.
                        TempComp(i).Orientation = Orientation.Left
                    Catch ex As Exception
                        ' Neither a line nor an arc: Seg stays Nothing and the entry is dropped below.
                    End Try
                End Try
            Next i

            Dim cKept As Integer = 0
            For i = 0 To UBound(TempComp)
                If Not TempComp(i).Seg Is Nothing Then
                    TempComp(cKept) = TempComp(i)
                    cKept += 1
                End If
            Next i
            ReDim Preserve TempComp(cKept - 1)

            Dim TPrime(1) As LineSegment
            Dim TAngle(1) As Double

            ' Now we have Primes(), which is the outline of the window, for configuration purposes, we want the 
            ' primitive to flow in the clockwise direction...  of all the mulls in CHIPS
            ReDim sIgnores(UBound(TempComp))

            'computer ilnes and arcs need to match.. if they don't we apply a
            'fudge factore here..
            For i = 0 To UBound(TempComp)
                ' The outline is closed, so segment 0's predecessor is the last segment.
                If i = 0 Then
                    cLinePrime = UBound(TempComp)
                Else
                    cLinePrime = i - 1
                End If


                If TempComp(cLinePrime).Seg.SegmentType = 0 Then
                    EndXLine = CType(TempComp(cLinePrime).Seg, WeltaRia.LineSegment).EndX
                    EndYLine = CType(TempComp(cLinePrime).Seg, WeltaRia.LineSegment).EndY
                Else
                    ' -1 marks an arc end for the test below, so an arc on either side skips the
                    ' gap check.
                    EndXLine = -1 : EndYLine = -1
                End If
                If TempComp(i).Seg.SegmentType = 0 Then
                    StartXLine = CType(TempComp(i).Seg, WeltaRia.LineSegment).StartX
                    StartYLine = CType(TempComp(i).Seg, WeltaRia.LineSegment).StartY
                Else
                    StartXLine = -1 : StartYLine = -1
                End If

                ' Now we see if it's an arc....
                sIgnores(i) = True
                ' The flag stays True whenever either neighbour is an arc. Only line-to-line joins
                ' that miss by 1/64 or more in X or Y are set False.
                If EndXLine <> -1 And EndYLine <> -1 And StartXLine <> -1 And StartYLine <> -1 Then
                    ' If the start point of the line and the end point of the Arc are the same then the beginning of the arc
                    ' is the same as the end of the line....
                    If Math.Abs(StartXLine - EndXLine) < 0.015625 And Math.Abs(StartYLine - EndYLine) < 0.015625 Then
                        ' The Arc can be deleted....
                    Else
                        ' The arc CANNOT be deleted....
                        sIgnores(i) = False
                    End If
                End If
            Next i

            For i = 0 To UBound(sIgnores)
                If i = UBound(sIgnores) Then cLinePrime = 0 Else cLinePrime = i + 1
                ' Both flags False means line i neither starts where its predecessor ends nor ends
                ' where its successor starts, so its ends are swapped. The flags come from the
                ' pass above and are not recomputed after a swap.
                If sIgnores(i) = False And sIgnores(cLinePrime) = False Then
                    If TempComp(i).Seg.SegmentType = 0 Then
                        TempComp(i).Seg = New WeltaRia.LineSegment( _
                            CType(TempComp(i).Seg, WeltaRia.LineSegment).EndX, _
                            CType(TempComp(i).Seg, WeltaRia.LineSegment).EndY, _
                            CType(TempComp(i).Seg, WeltaRia.LineSegment).StartX, _
                            CType(TempComp(i).Seg, WeltaRia.LineSegment).StartY)
                    End If
                End If
            Next i


            ' At this point, the outline of the mull is calculated... now we simply need to combine any two lines that have
            ' the same angle...
            Dim deleteWasMade As Boolean
            Do
                deleteWasMade = False
                For i = 0 To UBound(TempComp)
                    ' The wrap lets the last and first segments merge; the merged segment then
                    ' stays at the end and entry 0 is dropped.
                    If i = UBound(TempComp) Then cLinePrime = 0 Else cLinePrime = i + 1

                    If TempComp(i).Seg.SegmentType = 0 And TempComp(cLinePrime).Seg.SegmentType = 0 Then
                        ' Now we have 2 primitives which are both lines...
                        TPrime(0) = CType(TempComp(i).Seg, WeltaRia.LineSegment)
                        TPrime(1) = CType(TempComp(cLinePrime).Seg, WeltaRia.LineSegment)
                        TAngle(0) = DrawingHelpers.GetAngle(TPrime(0))
                        TAngle(1) = DrawingHelpers.GetAngle(TPrime(1))

                        ' 0.017453292519943295 is one degree in radians. Neighbouring lines that
                        ' are parallel or opposed within a degree are merged, keeping the first
                        ' line's start and the second line's end.
                        If Math.Abs(TAngle(0) - TAngle(1)) < 0.017453292519943295 Or Math.Abs(Math.Abs(TAngle(0) - TAngle(1)) - Math.PI) < 0.017453292519943295 Then
                            ' They have the same angle, so, we'll merge them...
                            TempComp(i).Seg = New WeltaRia.LineSegment(TPrime(0).StartX, TPrime(0).StartY, TPrime(1).EndX, TPrime(1).EndY)
                            ' The zeroed line is a placeholder that the compaction below removes.
                            ' Exiting after one merge keeps the indices valid and restarts the
                            ' scan, and each pass removes exactly one entry, so the loop ends.
                            TempComp(cLinePrime).Seg = New WeltaRia.LineSegment(0, 0, 0, 0)
                            ' We'll toss out the 2nd line...
                            deleteWasMade = True
                            Exit For

                        End If
                    ElseIf TempComp(i).Seg.SegmentType = 1 And TempComp(cLinePrime).Seg.SegmentType = 1 Then
                        ' Two arcs cannot be merged because at this point, the arcs are convex in a clockwise direction...
                    End If
                Next i
                If deleteWasMade = True Then
                    'Delete all the points in Segments which have zero length....
                    'had to do it this way because the array helper would create a compsegment of all zeros and choke aftr three times
                    ReDim CombinedSegment(UBound(TempComp) - 1)
                    cLinePrime = 0
                    For i = 0 To UBound(TempComp)
                        If TempComp(i).Seg.SegmentType = 0 Then

                            If CType(TempComp(i).Seg, WeltaRia.LineSegment).StartX = 0 And CType(TempComp(i).Seg, WeltaRia.LineSegment).StartY = 0 And CType(TempComp(i).Seg, WeltaRia.LineSegment).EndX = 0 And CType(TempComp(i).Seg, WeltaRia.LineSegment).EndY = 0 Then

                            Else
                                CombinedSegment(cLinePrime) = TempComp(i)
                                cLinePrime += 1
                            End If
                        Else
                            CombinedSegment(cLinePrime) = TempComp(i)
                            cLinePrime += 1
                        End If

                    Next
                    TempComp = CombinedSegment

                End If

            Loop Until deleteWasMade = False

            Dim rvalTemp() As CompSegment = Nothing

            ' An empty outline returns Nothing, not an empty array.
            If UBound(TempComp) >= 0 Then
                rvalTemp = CalcCompLengths(TempComp, CalcCL)
            End If

            Return rvalTemp


        End Function
       

        Public Overloads Shared Function GetOuterSegments(ByVal ListOfWindows As System.Collections.ArrayList) As System.Collections.ArrayList
            ' The defaults are no combining, no clockwise sort and no ADP layers.
            Return GetOuterSegments(ListOfWindows, False, False, False)
        End Function
        ''' <summary>
        ''' Returns an arraylist of oPrimeContainers with all detectible outer segments
        ''' </summary>
        ''' <param name="ListOfWindows">list of dwWindows to find outer segements of</param>
        ''' <returns>arraylist of oPrimeContainers (each prime container contains 1 segment for not window segments or all the segments of 1 window</returns>
        ''' <remarks>closely tied to PrimeHelper.GetOuterPrimes function</remarks>
        Public Overloads Shared Function GetOuterSegments(ByVal ListOfWindows As System.Collections.ArrayList, ByVal CombinePrimes As Boolean, ByVal SortClockwise As Boolean, ByVal UseADPIfAvailable As Boolean) As System.Collections.ArrayList

            Dim oPrimeContainers As New System.Collections.ArrayList


            ' Any exception skips the rest of the current window silently. If it is raised while
            ' reading mulls, the window's own container has already been added.
            For i As Integer = 0 To ListOfWindows.Count - 1
                Try
                    Dim oRootWindow As AWindow = CType(ListOfWindows.Item(i), AWindow)
                    Dim oPrimes As New PrimeContainer()
                    If UseADPIfAvailable And Not (oRootWindow.ADP Is Nothing) Then
                        For Each oLayer As LayerContainer In CType(oRootWindow.ADP, AAdvacnedDrawingParametric).DrawMeLayers(Nothing)
                            oPrimes.AddLayer(oLayer)
                        Next
                    Else
                        Dim reFrame As New System.Text.RegularExpressions.Regex("frame", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace)
                        Dim wFrameLayer As Controls.RenderControl.Primes.LayerContainer
                        Dim oWindow As AWindow = ListOfWindows(i)
                        Dim iWframes As Integer = 0
                        For j As Integer = 0 To oWindow.oPC.oLayers.Count - 1
                            wFrameLayer = oWindow.oPC.oLayers.Item(j)
                            ' IsMatch finds "frame" anywhere in the layer name, ignoring case.
                            If reFrame.IsMatch(wFrameLayer.sLayerName) Then
                                oPrimes.AddLayer(wFrameLayer)
                                iWframes += 1
                            End If
                        Next j
                        'hmm, kludge for .... if there is more than one native Frame, then we'll use the native Outside instead...
                        If iWframes > 1 Then
                            ' With more than one frame layer, all of them are dropped and the
                            ' layers whose name contains "outside" are used instead. If none
                            ' match, the window contributes an empty container.
                            oPrimes = New PrimeContainer
                            reFrame = New System.Text.RegularExpressions.Regex("outside", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace)
                            For j As Integer = 0 To oWindow.oPC.oLayers.Count - 1
                                wFrameLayer = oWindow.oPC.oLayers.Item(j)
                                If reFrame.IsMatch(wFrameLayer.sLayerName) Then
                                    oPrimes.AddLayer(wFrameLayer)
                                End If
                            Next j
                        End If
                    End If
                    oPrimeContainers.Add(oPrimes)
                    ' ADP-drawn mull layers for this window share one container, which is added
                    ' after the four sides only when it has layers. Mulls without ADP add their
                    ' own container directly.
                    Dim oMullPrimes As New PrimeContainer
                    ' Note:  given a set of windows... determine which mulls to build...
                    ' we have to look into the mulls and not to build the inside or outside of sets of mulls...
                    Dim oMull As Mull
                    For j As Integer = 0 To CType(ListOfWindows.Item(i), WeltaRia.AWindow).LeftMulls.Count - 1
                        oMull = CType(ListOfWindows.Item(i), WeltaRia.AWindow).LeftMulls.Item(j)
                        If IncludeMullInOuterSegment(ListOfWindows, oMull) = True Then
                            If UseADPIfAvailable And Not (oMull.ADP Is Nothing) Then
                                For Each oLayer As LayerContainer In CType(oMull.ADP, AAdvacnedDrawingParametric).DrawMeLayers(Nothing)
                                    oMullPrimes.AddLayer(oLayer)
                                Next
                            Else
                                ' A mull listed by two selected windows passes the test from each
                                ' one and is added once per window.
                                oPrimeContainers.Add(oMull.oPC)
                            End If
                        End If
                    Next
                    For j As Integer = 0 To CType(ListOfWindows.Item(i), WeltaRia.AWindow).RightMulls.Count - 1
                        oMull = CType(ListOfWindows.Item(i), WeltaRia.AWindow).RightMulls.Item(j)
                        If IncludeMullInOuterSegment(ListOfWindows, oMull) = True Then
                            If UseADPIfAvailable And Not (oMull.ADP Is Nothing) Then
                                For Each oLayer As LayerContainer In CType(oMull.ADP, AAdvacnedDrawingParametric).DrawMeLayers(Nothing)
                                    oMullPrimes.AddLayer(oLayer)
                                Next
                            Else
                                oPrimeContainers.Add(oMull.oPC)
                            End If

                        End If
                    Next
                    For j As Integer = 0 To CType(ListOfWindows.Item(i), WeltaRia.AWindow).TopMulls.Count - 1
                        oMull = CType(ListOfWindows.Item(i), WeltaRia.AWindow).TopMulls.Item(j)
                        If IncludeMullInOuterSegment(ListOfWindows, oMull) = True Then
                            If UseADPIfAvailable And Not (oMull.ADP Is Nothing) Then
                                For Each oLayer As LayerContainer In CType(oMull.ADP, AAdvacnedDrawingParametric).DrawMeLayers(Nothing)
                                    oMullPrimes.AddLayer(oLayer)

                                Next
                            Else
                                oPrimeContainers.Add(oMull.oPC)
                            End If

                        End If
                    Next
                    For j As Integer = 0 To CType(ListOfWindows.Item(i), WeltaRia.AWindow).BottomMulls.Count - 1
                        oMull = CType(ListOfWindows.Item(i), WeltaRia.AWindow).BottomMulls.Item(j)
                        If IncludeMullInOuterSegment(ListOfWindows, oMull) = True Then
                            If UseADPIfAvailable And Not (oMull.ADP Is Nothing) Then
                                For Each oLayer As LayerContainer In CType(oMull.ADP, AAdvacnedDrawingParametric).DrawMeLayers(Nothing)
                                    oMullPrimes.AddLayer(oLayer)

                                Next
                            Else
                                oPrimeContainers.Add(oMull.oPC)
                            End If

                        End If
                    Next
                    If oMullPrimes.oLayers.Count > 0 Then
                        oPrimeContainers.Add(oMullPrimes)
                    End If
                Catch ex As Exception
                End Try
            Next

            ' 0.02 is the tolerance handed to GetOuterPrimes for this set of containers.
            Dim rvalTemp As System.Collections.ArrayList = PrimeHelper.GetOuterPrimes(oPrimeContainers, CombinePrimes, SortClockwise, 0.02F)
            Return rvalTemp
        End Function
        
        ''' <summary>
        ''' This returns True only when the mull sits on opposite sides of selected windows: left of
        ''' one and right of another, or top of one and bottom of another. A mull touched by only
        ''' one selected window returns False, as does a Nothing or empty list.
        ''' </summary>
        Public Shared Function IncludeMullInOuterSegment(ByVal ListOfWindows As System.Collections.ArrayList, ByVal oMull As Mull) As Boolean
            If ListOfWindows Is Nothing Then Return False
            If ListOfWindows.Count = 0 Then Return False

            Dim TotalBottomYes As Integer
            Dim TotalTopYes As Integer
            Dim TotalLeftYes As Integer
            Dim TotalRightYes As Integer
            Dim oWindow As AWindow

            For j As Integer = 0 To ListOfWindows.Count - 1
                oWindow = CType(ListOfWindows.Item(j), AWindow)
                ' Entries that are Nothing are skipped; entries of another type make the CType
                ' above throw.
                If oWindow Is Nothing Then Continue For

                Dim bTestValue As Boolean = True

                ' Each window counts on one side only, checked in left, right, top, bottom order.
                ' A single window that lists the mull on two sides cannot make the result True by
                ' itself.
                If bTestValue = oWindow.LeftMulls.Contains(oMull) Then
                    TotalLeftYes += 1
                ElseIf bTestValue = oWindow.RightMulls.Contains(oMull) Then
                    TotalRightYes += 1
                ElseIf bTestValue = oWindow.TopMulls.Contains(oMull) Then
                    TotalTopYes += 1
                ElseIf bTestValue = oWindow.BottomMulls.Contains(oMull) Then
                    TotalBottomYes += 1
                End If

                If TotalLeftYes >= 1 AndAlso TotalRightYes >= 1 Then Return True
                If TotalTopYes >= 1 AndAlso TotalBottomYes >= 1 Then Return True
            Next
            Return False
        End Function
        
    End Class
#End Region

#End Region
End Class
