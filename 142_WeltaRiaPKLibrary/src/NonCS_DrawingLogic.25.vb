' Draws a top-down outline for an angled window set (angled unit, add-to angled unit or outside
' corner unit) and then adds width dimension lines to that outline. For each window,
' DrawAngledUnitTopDownView builds a rectangle of line segments, rotates it by that window's angle
' and moves it so it starts where the previous window's rectangle ended. It then shifts the whole
' outline into place and stores each window's piece as a named layer on the window's drawing.
' DrawNewAngledDimensionLines runs afterwards and finds those layers by the same names ("Top Down
' View" or "Bow Bay Section"), so the drawing step must come first. RotateSegmentList and
' MoveSegmentList return new lists and do not change their input.
Imports WeltaRia.Extensions_PKLibraries
Imports ZALDETIA.Utilities_1_0
Imports WeltaRia
Imports DorroTo.RenderControl.Primes

Partial Public Class NonCS_DrawingLogic : Inherits VSAPKLibrary


#Region " Angled Unit Drawing Procedures "

    ''' <summary>
    ''' Builds one outline layer per window of the first angled window set, using an angle taken
    ''' from the window or window-set dimensions, and then calls the dimension-line drawing for the
    ''' three angled configurations.
    ''' </summary>
    Protected Overridable Sub DrawAngledUnitTopDownView(ByVal SourceCommon As WeltaRia.MIREVELCommon)

        StatusLogging.WriteSimpleLogMessage("<CommonDrawMe -> DrawBowBaySection>  Drawing Angled Unit Top Down View")

        ' The first window set is the default, and the loop below replaces it with the first set
        ' whose configuration is one of the three angled ones.
        Dim oWindowset As AWindowset = SourceCommon.WindowSets(0)

        Dim yAngle As Double
        Dim blnInvertedCorner, blnMiteredCornerUnit As Boolean

        Dim m_ProdConfig As ProductConfigurations

        Dim intWindowCounter As Integer

        Dim oSearchWindowset As AWindowset

        'Rectangle dimensions
        Dim dimminx, dimminy, dimmaxx, dimmaxy, RectWidth, RectHeight As Single

        Dim sAngleName As String
        Dim sCustomAngleName As String

        Dim x As Single
        Dim y As Single
        Dim AngledSegmentsWidth As Single

        Dim oSegment As ISegment
        Dim oSegmentList() As SegmentList
        Dim oLine As LineSegment

        Dim dblDeltaX, dblDeltaY As Single

        Dim dblTotalBayWidth, dblTotalAngles, dblStacksNumWide, dblLotsOfAngles As Single

        Dim oLayer As LayerContainer
        Dim oRegion As DrawRegion

        Dim fWindowset As WeltaRia.AWindowset
        ' Distinct StartY values across all window sets; their count later scales how far an
        ' outside corner unit is pushed down to clear the dimension lines.
        Dim hsDimensionLineLoc As New HashSet(Of Single)
        Dim oWindowsetFound As Boolean = False

        'Find the angled window set
        For Each fWindowset In SourceCommon.WindowSets
            ' Only the first matching set is kept, but the loop keeps running so that StartY is
            ' collected from every set.
            If oWindowsetFound = False Then
                Select Case fWindowset.ProductConfiguration
                    Case ProductConfigurations.AngledUnitTopDown,
                         ProductConfigurations.AngledUnitTopDown_AddTo,
                         ProductConfigurations.OutsideCornerUnitTopDown
                        oWindowset = fWindowset
                        oWindowsetFound = True
                    Case Else
                End Select
            End If

            'List of dimension start y 
            If Not hsDimensionLineLoc.Contains(fWindowset.StartY) Then
                hsDimensionLineLoc.Add(fWindowset.StartY)
            End If

        Next

        m_ProdConfig = oWindowset.ProductConfiguration
        sAngleName = SharedLibrary.GetAngleName(oWindowset)
        sCustomAngleName = SharedLibrary.GetCustomAngleName(oWindowset)
        blnInvertedCorner = IsInvertedCornerUnit(oWindowset)

        Dim oWindow As AWindow
        Dim vndAngle As Double


        'Get the entire angle value by finding the first angle that is positive in the list of windows
        'Outside Corner Units will have their angle value saved for each angled window within the angled window set
        'The vendor angle can be found as a dimension of the angled window
        For Each oWindow In SourceCommon.Windows
            If Not oWindow.Dimensions(sAngleName) Is Nothing Then
                If oWindow.Dimensions(sAngleName).Value > 0 Then

                    vndAngle = oWindow.Dimensions(sAngleName).Value
                    vndAngle = (vndAngle * Math.PI) / 180.0
                    Exit For
                ElseIf Not oWindow.Dimensions(sCustomAngleName) Is Nothing Then
                    If oWindow.Dimensions(sCustomAngleName).Value > 0 Then
                        vndAngle = oWindow.Dimensions(sCustomAngleName).Value
                        vndAngle = (vndAngle * Math.PI) / 180.0
                        Exit For
                    End If
                End If
            End If
        Next

        'If no window contained the entire angle value, find the first angle that is positive in the list of window sets
        If Not (vndAngle > 0) Then
            For Each oSearchWindowset In SourceCommon.WindowSets
                If Not oSearchWindowset.Dimensions(sAngleName) Is Nothing Then
                    If oSearchWindowset.Dimensions(sAngleName).Value > 0 Then

                        vndAngle = oSearchWindowset.Dimensions(sAngleName).Value
                        vndAngle = (vndAngle * Math.PI) / 180.0
                        Exit For
                    ElseIf Not oSearchWindowset.Dimensions(sCustomAngleName) Is Nothing Then
                        If oSearchWindowset.Dimensions(sCustomAngleName).Value > 0 Then
                            vndAngle = oSearchWindowset.Dimensions(sCustomAngleName).Value
                            vndAngle = (vndAngle * Math.PI) / 180.0
                            Exit For
                        End If
                    End If
                End If
            Next

        End If

        'Only draw the unit if an angle was found
        If vndAngle > 0 Then

            ' (x, y) is the pen position where the next window's rectangle starts, and
            ' AngledSegmentsWidth is the depth of each rectangle. For any other configuration, y
            ' and the depth stay 0.
            x = 0.0
            Select Case m_ProdConfig
                Case ProductConfigurations.AngledUnitTopDown, ProductConfigurations.AngledUnitTopDown_AddTo
                    y = -5
                    AngledSegmentsWidth = 5
                Case ProductConfigurations.OutsideCornerUnitTopDown
                    y = -5
                    AngledSegmentsWidth = 5
            End Select

            Dim intNumWindows As Integer = 0
            If SourceCommon IsNot Nothing AndAlso SourceCommon.WindowSets.Count > 0 Then
                intNumWindows = oWindowset.Windows.Count
            End If

            ' With zero windows this makes an empty array, so UBound is -1 and every later loop
            ' over it is skipped.
            ReDim oSegmentList(intNumWindows - 1)

            'Determine how many windows to expect on the first side by looking at the width section wide value
            Dim bow_bay_num_wide_answer As Integer = -1
            Dim oNumWideQuestion As WeltaRia.Question = oWindowset.LayoutQuestions("Side 1 Number Wide")
            If oNumWideQuestion IsNot Nothing AndAlso oNumWideQuestion.CurrentAnswer IsNot Nothing Then
                If oNumWideQuestion.CurrentAnswer.FloatValue > 0 Then
                    bow_bay_num_wide_answer = CInt(oNumWideQuestion.CurrentAnswer.FloatValue)
                End If
            End If

            ' For outside corner units, dblTotalAngles sums the widths of "Start" windows and
            ' dblLotsOfAngles sums the widths of "End" windows. Both feed the divisor used for
            ' horizontal centering.
            dblTotalAngles = 0
            dblLotsOfAngles = 0

            'Loop through each window in the windowset to calculate the angle for the window
            For intWindowCounter = 0 To intNumWindows - 1
                oWindow = oWindowset.Windows(intWindowCounter)

                Select Case m_ProdConfig
                    ' Only the second and third windows are tilted, in opposite directions; every
                    ' other window stays flat at angle 0.
                    Case ProductConfigurations.AngledUnitTopDown

                        Select Case oWindow.WindowLocation
                            Case StandardWindowLocations.SecondWindow
                                yAngle = -(vndAngle)
                            Case StandardWindowLocations.ThirdWindow
                                yAngle = (vndAngle)
                            Case Else
                                yAngle = 0.0
                        End Select
                    ' Only the first window sets the starting angle, and each later window adds
                    ' vndAngle at the end of the loop. With 10° and 4 windows the angles are -15,
                    ' -5, 5, 15; with 3 windows they are -10, 0, 10, so the run is symmetric about
                    ' 0.
                    Case ProductConfigurations.AngledUnitTopDown_AddTo
                        'For Each column of windows, get angle for all windows except first

                        If intWindowCounter = 0 Then
                            'For even number windows, set 1st window (Row 1) halfway the angle - required to line up the broken outline system for add to windows
                            If intNumWindows Mod 2 = 0 Then
                                yAngle = CSng((-(vndAngle) * ((intNumWindows) / 2)) + (((vndAngle)) / 2))
                            Else
                                yAngle = CSng(-(vndAngle) * ((intNumWindows - 1) / 2))
                            End If
                        End If
                    ' Start windows turn by angle/2 - π/2 and End windows by the opposite amount.
                    ' For a 90° corner that gives -45° and +45°. An inverted corner flips both
                    ' signs.
                    Case ProductConfigurations.OutsideCornerUnitTopDown

                        Dim oCornerUnitTypeAnwser As WeltaRia.Answer = Nothing
                        If Not oWindow.Dimensions("Corner Unit Location") Is Nothing Then
                            oCornerUnitTypeAnwser = oWindow.Dimensions("Corner Unit Location").CurrentAnswer
                        End If

                        If Not oCornerUnitTypeAnwser Is Nothing Then
                            Select Case oCornerUnitTypeAnwser.FloatValue
                                Case 1 'Start

                                    yAngle = (vndAngle / 2) - (Math.PI / 2)
                                    dblTotalAngles = dblTotalAngles + oWindow.Width

                                Case 2 'End
                                    yAngle = -(vndAngle / 2) + (Math.PI / 2)
                                    dblLotsOfAngles = dblLotsOfAngles + oWindow.Width
                                Case Else
                                    yAngle = 0.0
                            End Select
                        Else
                            yAngle = 0
                        End If

                        If blnInvertedCorner = True Then
                            yAngle = yAngle * -1
                        End If
                End Select

                ''--
                blnMiteredCornerUnit = IsMiteredCornerUnit(oWindowset)
                ' Each rectangle is built at the origin with the window width as its length and
                ' the set depth as its height. The code below relies on the segment order
                ' DrawRectangleSegments returns, through Item indices 0 to 3.
                oSegmentList(intWindowCounter) = DrawRectangleSegments(0.0, 0.0, oWindow.Width, AngledSegmentsWidth)
                'If something goes wrong with the mitered corner unit for the angled windowsetes, check on this line of code!!!
                If blnInvertedCorner = False Then

                    ' A non-inverted unit hangs below the pen line, so it is shifted down by the
                    ' depth before rotating. An inverted unit stays above the line.
                    oSegmentList(intWindowCounter) = MoveSegmentList(0.0, -AngledSegmentsWidth, oSegmentList(intWindowCounter))

                End If
                ' The rotation is about the origin, so the rectangle keeps its corner at (0,0)
                ' until it is moved to the pen position below.
                oSegmentList(intWindowCounter) = RotateSegmentList(0.0, 0.0, yAngle, oSegmentList(intWindowCounter))
                If blnMiteredCornerUnit = True Then
                    ' Length of a cut across the depth at this window's angle: depth 5 at ±45°
                    ' gives about 7.07.
                    Dim MiteredCornerLength As Single = CSng(GetMiteredCornerYLength(yAngle, AngledSegmentsWidth))

                    ' On the last side-1 window, two edges are replaced by a vertical edge of the
                    ' miter length plus a line that reconnects to the old corner, which squares
                    ' off the end that meets the corner.
                    If intWindowCounter = bow_bay_num_wide_answer - 1 Then 'Next window is right and both the top and bottom need adjusted since a corner unit is next to this window
                        If blnInvertedCorner = True Then
                            Dim oBottomLine As ISegment = oSegmentList(intWindowCounter).Item(2)
                            Dim oLeftLine As ISegment = oSegmentList(intWindowCounter).Item(3)

                            Dim newBottom As New LineSegment(oBottomLine.GetStartPoint.X, oBottomLine.GetStartPoint.Y, oBottomLine.GetStartPoint.X, oBottomLine.GetStartPoint.Y - MiteredCornerLength)
                            Dim newLeft As New LineSegment(newBottom.GetEndPoint.X, newBottom.GetEndPoint.Y, oLeftLine.GetEndPoint.X, oLeftLine.GetEndPoint.Y)

                            oSegmentList(intWindowCounter).Item(2) = newBottom
                            oSegmentList(intWindowCounter).Item(3) = newLeft

                        Else
                            Dim oLeftLine As ISegment = oSegmentList(intWindowCounter).Item(1)
                            Dim oBottomLine As ISegment = oSegmentList(intWindowCounter).Item(2)
                            Dim newLeft As New LineSegment(oLeftLine.GetStartPoint.X, oLeftLine.GetStartPoint.Y, oBottomLine.GetEndPoint.X, oBottomLine.GetEndPoint.Y + MiteredCornerLength)
                            Dim newBottom As New LineSegment(newLeft.GetEndPoint.X, newLeft.GetEndPoint.Y, oBottomLine.GetEndPoint.X, oBottomLine.GetEndPoint.Y)
                            oSegmentList(intWindowCounter).Item(1) = newLeft
                            oSegmentList(intWindowCounter).Item(2) = newBottom

                        End If
                    ElseIf intWindowCounter = bow_bay_num_wide_answer Then 'Current is on the right - might only need to adjust the bottom if there is a corner unit next to this window
                        If blnInvertedCorner = True Then
                            Dim oTopLine As ISegment = oSegmentList(intWindowCounter).Item(0)
                            Dim oRightLine As ISegment = oSegmentList(intWindowCounter).Item(3)
                            Dim newTop As New LineSegment(oTopLine.GetEndPoint.X, oTopLine.GetEndPoint.Y - MiteredCornerLength, oTopLine.GetEndPoint.X, oTopLine.GetEndPoint.Y)
                            Dim newRight As New LineSegment(oRightLine.GetStartPoint.X, oRightLine.GetStartPoint.Y, newTop.GetStartPoint.X, newTop.GetStartPoint.Y)
                            oSegmentList(intWindowCounter).Item(0) = newTop
                            oSegmentList(intWindowCounter).Item(3) = newRight
                        Else
                            Dim oTopLine As ISegment = oSegmentList(intWindowCounter).Item(0)
                            Dim oLeftLine As ISegment = oSegmentList(intWindowCounter).Item(1)
                            Dim newTop As New LineSegment(oTopLine.GetStartPoint.X, oTopLine.GetStartPoint.Y, oTopLine.GetStartPoint.X, oTopLine.GetStartPoint.Y + MiteredCornerLength)
                            Dim newLeft As New LineSegment(newTop.GetEndPoint.X, newTop.GetEndPoint.Y, oLeftLine.GetEndPoint.X, oLeftLine.GetEndPoint.Y)
                            oSegmentList(intWindowCounter).Item(0) = newTop
                            oSegmentList(intWindowCounter).Item(1) = newLeft
                        End If
                    End If
                End If


                dblDeltaX = 0.0
                dblDeltaY = 0.0

                If blnMiteredCornerUnit = True Then
                    ' For that first window after side 1, the offset is chosen so that the move
                    ' below places the chosen endpoint of Item(0) exactly on the pen position.
                    ' This makes the mitered cuts join, where otherwise the rectangle's origin
                    ' corner would be placed there.
                    If intWindowCounter = bow_bay_num_wide_answer Then 'Currently in a window position where fixes need to be made
                        If blnInvertedCorner = True Then
                            Dim oRightBottom As ISegment = oSegmentList(intWindowCounter).Item(0)
                            dblDeltaX = -oRightBottom.GetStartPoint.X
                            dblDeltaY = -oRightBottom.GetStartPoint.Y
                        Else

                            Dim oRightBottom As ISegment = oSegmentList(intWindowCounter).Item(0)
                            dblDeltaX = -oRightBottom.GetEndPoint.X
                            dblDeltaY = -oRightBottom.GetEndPoint.Y
                        End If
                    End If


                End If

                oSegmentList(intWindowCounter) = MoveSegmentList(x + dblDeltaX, y + dblDeltaY, oSegmentList(intWindowCounter))
                ' The pen moves to the end of this rectangle's edge, Item(1) or Item(2) when
                ' inverted, so the next window starts where this one ends.
                If blnInvertedCorner = False Then
                    oSegment = oSegmentList(intWindowCounter).Item(1)
                Else
                    oSegment = oSegmentList(intWindowCounter).Item(2)
                End If
                If oSegment.SegmentType = SegmentTypes.Line Then
                    oLine = oSegment
                    If Not oLine Is Nothing Then
                        x = oLine.EndX
                        y = oLine.EndY
                    End If
                End If
                ' Advances the add-to angle by one step for the next window, as set up when the
                ' counter was 0.
                If m_ProdConfig = ProductConfigurations.AngledUnitTopDown_AddTo Then
                    yAngle = yAngle + vndAngle
                End If
            Next
            Dim dblDrawnMinX As Single
            Dim dblDrawnMinY As Single
            Dim dblDrawnMaxX As Single
            Dim dblDrawnMaxY As Single

            ' Seeds for the overall bounding box; each window's extents, taken from GetOAValues
            ' through the passed variables, lower the minimums and raise the maximums.
            dblDrawnMinX = 100.0F
            dblDrawnMinY = 100.0F
            dblDrawnMaxX = -100.0F
            dblDrawnMaxY = -100.0F


            For intWindowCounter = 0 To UBound(oSegmentList)

                SharedLibrary.CalcComLengthHelpers.GetOAValues(oSegmentList(intWindowCounter), dimminx, dimminy, dimmaxx, dimmaxy, RectWidth, RectHeight)

                If dblDrawnMinX > dimminx Then
                    dblDrawnMinX = dimminx
                End If

                If dblDrawnMinY > dimminy Then
                    dblDrawnMinY = dimminy
                End If

                If dblDrawnMaxX < dimmaxx Then
                    dblDrawnMaxX = dimmaxx
                End If

                If dblDrawnMaxY < dimmaxy Then
                    dblDrawnMaxY = dimmaxy
                End If
            Next

            dimminx = dblDrawnMinX
            dimminy = dblDrawnMinY
            dimmaxx = dblDrawnMaxX
            dimmaxy = dblDrawnMaxY

            ' RectWidth and RectHeight now describe the whole drawn outline, not the last window.
            RectWidth = dblDrawnMaxX - dblDrawnMinX
            RectHeight = dblDrawnMaxY - dblDrawnMinY

            If SourceCommon IsNot Nothing AndAlso SourceCommon.WindowSets.Count > 0 Then
                'Add up each window's width to get overall bay width
                For Each oWindow In oWindowset.Windows
                    dblTotalBayWidth = dblTotalBayWidth + oWindow.Width
                Next
            End If

            ''Adjust outside corner unit to fit next to an angled section
            Dim gap As Single = 0.0

            ' Moves an outside corner unit vertically so its top edge sits at minus the depth, or
            ' minus twice the depth when inverted. With max Y 3 and depth 5, the gap is -8 and the
            ' top ends at -5.
            If m_ProdConfig = ProductConfigurations.OutsideCornerUnitTopDown Then
                If blnInvertedCorner = True Then
                    gap = -dimmaxy - (2 * AngledSegmentsWidth)
                Else
                    gap = -dimmaxy - AngledSegmentsWidth
                End If
            End If


            ' The divisor defaults to 2 and is (start + end widths) / start widths when both are
            ' non-zero. For example, 20 and 40 give 3.
            dblStacksNumWide = 2
            If dblTotalAngles <> 0 AndAlso dblLotsOfAngles <> 0 Then
                dblStacksNumWide = (dblTotalAngles + dblLotsOfAngles) / dblTotalAngles
                If dblStacksNumWide = 0 Then
                    dblStacksNumWide = 2
                End If
            End If

            For intWindowCounter = 0 To UBound(oSegmentList)
                ' Moves the outline so its left edge lands at StartX + (bay width - outline width)
                ' / divisor. With StartX 0, bay width 60, outline width 50 and divisor 2, the left
                ' edge moves to 5.
                oSegmentList(intWindowCounter) = MoveSegmentList(oWindowset.StartX - (dimminx - (dblTotalBayWidth / dblStacksNumWide - RectWidth / dblStacksNumWide)), gap, oSegmentList(intWindowCounter))
            Next
            Dim ysubtractiongap As Single = 0.0
            Dim DimensionLineValue As Single = 0
            If m_ProdConfig = ProductConfigurations.OutsideCornerUnitTopDown Then

                'As it is moved in the drawing, the dimension line comming down must go with it, so the dimension lines are acounted for and then the drawing of the unit is moved the dimension lines amount.
                DimensionLineValue = SharedLibrary.GetDimensionLineGapValue(SourceCommon.Windows, New System.Drawing.PointF, New System.Drawing.PointF)
                'Account for the number of lines being drawn.
                DimensionLineValue = DimensionLineValue * ((2 + hsDimensionLineLoc.Count))

            End If
            ' Each window gets its own layer holding one unfilled region of its lines, shifted
            ' down by the dimension-line amount. The layer name is what the dimension-line step
            ' searches for.
            For intWindowCounter = 0 To intNumWindows - 1
                If m_ProdConfig = ProductConfigurations.OutsideCornerUnitTopDown Then
                    oLayer = New LayerContainer("Top Down View")
                Else
                    oLayer = New LayerContainer("Bow Bay Section")
                End If
                oRegion = New DrawRegion(PrimeFill.None)
                For Each oSegment In oSegmentList(intWindowCounter)
                    If oSegment.SegmentType = SegmentTypes.Line Then
                        oLine = oSegment

                        oRegion.AddLine(oLine.StartX, oLine.StartY - DimensionLineValue - ysubtractiongap, oLine.EndX, oLine.EndY - DimensionLineValue - ysubtractiongap)

                    End If
                Next
                oLayer.AddPrime(oRegion)
                oWindowset.Windows(intWindowCounter).oPC.AddLayer(oLayer)

            Next

        End If

        'Dimension line logic for ADDO - This should show all drawing elements of a angled window set condition
        If UseNewBayBowDimensionLineLogic(m_ProdConfig) OrElse m_ProdConfig = ProductConfigurations.OutsideCornerUnitTopDown Then
            Me.DrawNewAngledDimensionLines(SourceCommon)
        End If

    End Sub
    ''' <summary>
    ''' Returns True only when the "Corner Unit Type" dimension exists and its Value is exactly 1; a
    ''' missing dimension means not inverted.
    ''' </summary>
    Protected Function IsInvertedCornerUnit(ByVal windowset As AWindowset) As Boolean
        Dim blnAns As Boolean = False

        Dim vndType As Dimension
        vndType = windowset.Dimensions("Corner Unit Type")

        If Not vndType Is Nothing Then
            If vndType.Value = 1.0 Then 'Inverted Corner Unit
                blnAns = True
            End If
        End If


        Return blnAns
    End Function

    ''' <summary>
    ''' Returns True only when the "Mitered Unit" dimension has a current answer whose FloatValue is
    ''' exactly 1, reading the answer rather than Value.
    ''' </summary>
    Protected Function IsMiteredCornerUnit(ByVal windowset As AWindowset) As Boolean
        Dim blnAns As Boolean = False

        Dim dimCornerType As Dimension = windowset.Dimensions("Mitered Unit")
        If Not dimCornerType Is Nothing Then
            If dimCornerType.CurrentAnswer IsNot Nothing Then
                If dimCornerType.CurrentAnswer.FloatValue = 1.0 Then 'MiteredUnit
                    blnAns = True
                End If
            End If
        End If

        Return blnAns
    End Function

    ''' <summary>
    ''' Divides the depth by the cosine of the angle. At 0 this returns the depth itself, and at 60°
    ''' it returns twice the depth.
    ''' </summary>
    Protected Function GetMiteredCornerYLength(ByVal radians As Double, ByVal depth As Double) As Double
        Dim retAmount As Double = 0.0

        retAmount = depth / System.Math.Cos(radians)
        Return retAmount
    End Function

    Protected Function DrawRectangleSegments(ByVal s1x As Single, ByVal s1y As Single, ByVal sWidth As Single, ByVal sHeight As Single) As SegmentList
        Return SharedLibrary.DrawingHelpers.DrawRectangleSegments(s1x, s1y, sWidth, sHeight)
    End Function

    ''' <summary>
    ''' Rotates each line's endpoints about the origin (0,0) and returns them in a new list;
    ''' segments that are not lines are left out.
    ''' </summary>
    Protected Function RotateSegmentList(ByVal sRotateX As Single, ByVal sRotateY As Single, ByVal dRadians As Double, ByVal oSegList As SegmentList) As SegmentList
        Dim oReturnSegList As New SegmentList
        Dim oSegment As ISegment
        Dim oLine As LineSegment
        Dim oRotatedStart As Point
        Dim oRotatedEnd As Point


        For Each oSegment In oSegList
            If oSegment.SegmentType = SegmentTypes.Line Then
                oLine = oSegment
                oRotatedStart = RotatePoint(New Point(0.0, 0.0), New Point(oLine.StartX, oLine.StartY), dRadians)
                oRotatedEnd = RotatePoint(New Point(0.0, 0.0), New Point(oLine.EndX, oLine.EndY), dRadians)
                oReturnSegList.AddLineSegment(oRotatedStart.X, oRotatedStart.Y, oRotatedEnd.X, oRotatedEnd.Y)
            End If
        Next
        Return oReturnSegList
    End Function

    ''' <summary>
    ''' Converts the point to a distance and an angle from the origin, adds dRadians, and converts
    ''' back with cos and sin.
    ''' </summary>
    Protected Function RotatePoint(ByVal pOrigin As Point, ByVal oPoint As Point, ByVal dRadians As Double) As Point
        Dim oReturnPoint As New Point
        Dim dStartRadians As Double
        Dim dLen As Double

        dLen = Math.Sqrt(((pOrigin.X - oPoint.X) ^ 2) + ((pOrigin.Y - oPoint.Y) ^ 2))
        ' Atan of the slope; a point straight above or below the origin divides by zero, which in
        ' Double arithmetic gives ±Infinity, and Atan returns ±π/2.
        dStartRadians = Math.Atan((oPoint.Y - pOrigin.Y) / (oPoint.X - pOrigin.X))

        ' NaN comes from 0/0, which happens when the point equals the origin; the length is then
        ' 0, so the angle chosen has no effect.
        If Double.IsNaN(dStartRadians) Then
            If dLen = 0.0 Then
                dStartRadians = 0.0
            ElseIf oPoint.Y > pOrigin.Y Then
                dStartRadians = Math.PI / 2
            Else
                dStartRadians = (3 * Math.PI) / 2
            End If
        End If

        dStartRadians = dStartRadians + dRadians
        oReturnPoint.X = pOrigin.X + (dLen * Math.Cos(dStartRadians))
        oReturnPoint.Y = pOrigin.Y + (dLen * Math.Sin(dStartRadians))

        Return oReturnPoint
    End Function

    ''' <summary>
    ''' Translates every line by (xDif, yDif) into a new list; segments that are not lines are left
    ''' out.
    ''' </summary>
    Protected Function MoveSegmentList(ByVal xDif As Single, ByVal yDif As Single, ByVal oSegList As SegmentList) As SegmentList
        Dim oReturnSegList As New SegmentList
        Dim oSegment As ISegment
        Dim oLine As LineSegment


        For Each oSegment In oSegList
            If oSegment.SegmentType = SegmentTypes.Line Then
                oLine = oSegment
                oReturnSegList.AddLineSegment(oLine.StartX + xDif, oLine.StartY + yDif, oLine.EndX + xDif, oLine.EndY + yDif)
            End If
        Next


        Return oReturnSegList
    End Function

#End Region

End Class


#Region "New Angle Dimension Line Logic for DrawingLogic"

Partial Public Class NonCS_DrawingLogic
    ''' <summary>
    ''' For each angled window set, finds the outline layer of every window, adds a width dimension
    ''' line offset from one edge of the outline, and then draws the overall frame width.
    ''' </summary>
    Private Sub DrawNewAngledDimensionLines(ByRef SourceCommon As WeltaRia.MIREVELCommon)
        Dim dSettings As New DimensionDrawingSettings

        ' The settings come from the first window only; with no windows the defaults from the
        ' constructor are used.
        If SourceCommon.Windows.Count > 0 Then
            'Pull dimension line drawing information from any window in the list
            dSettings = GetDimensionDrawingSettings(SourceCommon.Windows(0).ParentWrapping, Nothing)
        End If

        'Going to loop through window sets so the drawing properties can be found
        For Each WinSet As AWindowset In SourceCommon.WindowSets
            If WinSet.ProductConfiguration = ProductConfigurations.AngledUnitTopDown _
                OrElse WinSet.ProductConfiguration = ProductConfigurations.AngledUnitTopDown_AddTo _
                OrElse WinSet.ProductConfiguration = ProductConfigurations.OutsideCornerUnitTopDown Then
                ' 5 matches the outline depth used when drawing. It is both the cutoff for
                ' skipping the short depth edges and the distance the dimension line is offset.
                Dim dMaxHeight As Double
                If WinSet.ProductConfiguration = ProductConfigurations.OutsideCornerUnitTopDown Then
                    dMaxHeight = 5.0
                Else
                    dMaxHeight = 5.0
                End If

                'Determine if this is an inverted corner unit or not
                Dim blnIsInvertedCornerUnit As Boolean = IsInvertedCornerUnit(WinSet)

                'Determine how many windows to expect in window set by looking at the width section wide value
                Dim m_BayBowNumWide As Integer = -1
                Dim BayBowNumWide As WeltaRia.Question = WinSet.LayoutQuestions("Side 1 Number Wide")
                If BayBowNumWide IsNot Nothing AndAlso BayBowNumWide.CurrentAnswer IsNot Nothing Then
                    If BayBowNumWide.CurrentAnswer.FloatValue > 0 Then
                        m_BayBowNumWide = CInt(BayBowNumWide.CurrentAnswer.FloatValue)
                    End If
                End If

                'Get the angle
                Dim intAngle As Single
                Dim m_BayBowStartOfAngle As Single
                Dim oLayer As LayerContainer
                ' For outside corner units the starting edge angle is corner/2 - π/2, the same
                ' turn the drawing gives Start windows. Other configurations get both values from
                ' the shared library.
                If WinSet.ProductConfiguration = ProductConfigurations.OutsideCornerUnitTopDown Then
                    intAngle = SharedLibrary.GetCornerAngle(WinSet, True)
                    m_BayBowStartOfAngle = CSng((intAngle / 2) - (Math.PI / 2))
                Else
                    intAngle = SharedLibrary.GetAngleofDeflection(WinSet, True)
                    m_BayBowStartOfAngle = SharedLibrary.GetBayBowEdgeAngle(WinSet, True)
                End If

                'Loop through windows of window set and draw dimension lines for each window
                For i As Integer = 0 To WinSet.Windows.Count - 1
                    Dim oWindow As AWindow = WinSet.Windows(i)

                    If WinSet.ProductConfiguration = ProductConfigurations.OutsideCornerUnitTopDown Then
                        oLayer = SharedLibrary.GetLayerByName(oWindow.oPC.oLayers, "Top Down View")
                    Else
                        oLayer = SharedLibrary.GetLayerByName(oWindow.oPC.oLayers, "Bow Bay Section")
                    End If

                    If Not oLayer Is Nothing Then

                        ' The layer is taken out while its geometry is read and put back in
                        ' Finally, so it returns to the window even if an exception is rethrown.
                        Try
                            'See further down in code for information on how to place this layer back within the window
                            'Temporarily remove the layer that holds the bow bay drawn section
                            '  This is so draw prime calculations which look for geometry to draw lines on bottom will not be thrown off
                            oWindow.oPC.oLayers.Remove(oLayer)

                            'For window being processed, find dimension line location
                            For Each oRegionPrime As Object In oLayer.oPrimes
                                Dim oAngledRegion As DrawRegion = TryCast(oRegionPrime, DrawRegion)
                                If oAngledRegion IsNot Nothing Then
                                    'Get x,y location for dimension line - find the lowest point
                                    Dim corX As Single = 0.0
                                    Dim oLine As DrawRegion.RegionLine = Nothing

                                    ' Outside corner units use a fixed edge by index, which
                                    ' depends on the order lines were added to the region when it
                                    ' was drawn.
                                    If WinSet.ProductConfiguration = ProductConfigurations.OutsideCornerUnitTopDown Then
                                        'Get top bottom item for transfering
                                        If blnIsInvertedCornerUnit Then
                                            oLine = TryCast(CType(oAngledRegion.RegionItems(1), DrawRegion.RegionItem).Item, DrawRegion.RegionLine)
                                        Else

                                            oLine = TryCast(CType(oAngledRegion.RegionItems(3), DrawRegion.RegionItem).Item, DrawRegion.RegionLine)
                                        End If

                                    Else

                                        ' Lines no longer than the depth (plus 0.001) are skipped.
                                        ' Among the rest, the line with the lowest endpoint Y
                                        ' wins, ties go to the later line, and only endpoints at
                                        ' or below 0 can win because the tracker starts at 0.
                                        For Each oRegionItem As DrawRegion.RegionItem In oAngledRegion.RegionItems
                                            Dim oRegionLine As DrawRegion.RegionLine = TryCast(oRegionItem.Item, DrawRegion.RegionLine)
                                            'Don't want to grab the bowbay backing - too small of a tube
                                            If Me.Distance(oRegionLine) > dMaxHeight + 0.001 Then
                                                If oRegionLine.Y1 <= corX Then
                                                    corX = oRegionLine.Y1
                                                    oLine = oRegionLine
                                                End If

                                                If oRegionLine.Y2 <= corX Then
                                                    corX = oRegionLine.Y2
                                                    oLine = oRegionLine
                                                End If
                                            End If
                                        Next


                                    End If

                                    ' The offset pushes the dimension line away from the chosen
                                    ' edge by the depth along the edge angle. At angle 0 the sine
                                    ' term is 0 and the cosine term is 5, so the line moves 5 down
                                    ' in Y.
                                    Dim intOffsetXOnAngle As Single
                                    Dim intOffsetYOnAngle As Single
                                    ' For outside corner units the sine term is negated, and the
                                    ' cosine term's sign follows whether the corner is inverted.
                                    If WinSet.ProductConfiguration = ProductConfigurations.OutsideCornerUnitTopDown Then
                                        intOffsetYOnAngle = CSng(-dMaxHeight * Math.Sin(m_BayBowStartOfAngle))
                                        If blnIsInvertedCornerUnit Then
                                            intOffsetXOnAngle = CSng(-dMaxHeight * Math.Cos(m_BayBowStartOfAngle))
                                        Else
                                            intOffsetXOnAngle = CSng(dMaxHeight * Math.Cos(m_BayBowStartOfAngle))

                                        End If
                                    Else
                                        intOffsetYOnAngle = CSng(dMaxHeight * Math.Sin(m_BayBowStartOfAngle))
                                        intOffsetXOnAngle = CSng(dMaxHeight * Math.Cos(m_BayBowStartOfAngle))
                                    End If

                                    If Not oLine Is Nothing Then
                                        ' The sine term shifts X and the cosine term shifts Y, and
                                        ' the label is the window's width.
                                        Dim oDimensionLine As New DrawDimensionLine(oLine.X1 - intOffsetYOnAngle, oLine.Y1 - intOffsetXOnAngle, oLine.X2 - intOffsetYOnAngle, oLine.Y2 - intOffsetXOnAngle, 0.0, oWindow.Width.ToString, 10.0, dSettings.IndividualDetails.Color, "Arial", 0, DimensionOrientation.Horizontal)
                                        oLayer.AddPrime(oDimensionLine)
                                    End If

                                    ' Only the first region in the layer is dimensioned.
                                    Exit For
                                End If
                            Next
                        Catch ex As Exception
                            Throw
                        Finally
                            'Place layer back within the window
                            '  Have a finally and not an else so that if something errors out in the above code it will get placed back in window
                            oWindow.oPC.AddLayer(oLayer)
                        End Try
                    End If

                    ' Add-to sets lower the edge angle by one deflection step per window.
                    If WinSet.ProductConfiguration = ProductConfigurations.AngledUnitTopDown_AddTo Then 'The first window in the set starts at the angle of deflection, then the additional windows reduce that angle an equal amount
                        m_BayBowStartOfAngle = m_BayBowStartOfAngle - intAngle
                    ElseIf WinSet.ProductConfiguration = ProductConfigurations.OutsideCornerUnitTopDown Then
                        If i = (m_BayBowNumWide - 1) Then
                            m_BayBowStartOfAngle = CSng(-(intAngle / 2) + (Math.PI / 2))
                        End If

                    Else 'The first window starts at the angle of deflection
                        ' Other sets lower the angle after the first window and after the
                        ' second-to-last window. With 4 windows that happens after windows 0 and
                        ' 2.
                        If oWindow.Equals(WinSet.Windows(0)) OrElse oWindow.Equals(WinSet.Windows(WinSet.Windows.Count - 2)) Then
                            m_BayBowStartOfAngle = m_BayBowStartOfAngle - intAngle
                        End If
                    End If
                Next

                'Draw window width dimensions
                DrawBayBowOverallFrameWidth(WinSet, SourceCommon)

            End If

        Next

    End Sub

End Class

#End Region
