' Draws a top-down section strip for a window assembly and provides the geometry and cached-query
' helpers it uses. DrawOperationSection builds one rectangle per window along a baseline and
' centres the row on the windows' combined width. It then adds the outline, hinge swing lines and
' mull dividers for each window to a layer on that window. DrawRectangleSegments, MoveSegmentList
' and RotateSegmentList each return a new SegmentList rather than changing their input, so the
' drawing code chains them by reassigning the array slot. FillAttributeDataset and GetDataSet
' share PropertyBag as a cache of query results keyed by the SQL text.
Imports WeltaRia.Interface.PKComponents
Imports ZALDETIA.Utilities.StringUtilities
Imports PK.PKFactory
Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

    ''' <summary>
    ''' Draws the section only if at least one window in oCommon has a qualifying product type. Each
    ''' window without bottom mulls gets a "Top Down Section" layer containing its outline
    ''' rectangle, which is sBaseWidth deep. Where its answers allow, the layer also gets up to two
    ''' hinge swing lines and up to three mull dividers. sYOffset sets the baseline Y of the first
    ''' rectangle, and sBaseWidth is both the rectangle depth and the length of each mull line.
    ''' </summary>
    Private Sub DrawOperationSection(ByVal oCommon As VSACommon, ByVal sBaseWidth As Single, ByVal sYOffset As Single)
        Dim dPosX As Single
        Dim dPosY As Single
        Dim dMaxX As Single
        Dim dMaxY As Single
        Dim dMinX As Single
        Dim dMinY As Single
        Dim dX As Single
        Dim dY As Single
        Dim dHeight As Single
        Dim dWidth As Single
        Dim dTotalWidth As Single

        ' Rotation angle in radians passed to RotateSegmentList; it starts at 0 and the loop adds
        ' 0 each pass, so every rectangle is rotated by zero.
        Dim dOffset As Double

        Dim i As Integer
        Dim oLS As LineSegment
        Dim oSegLists() As SegmentList
        Dim oSeg As ISegment

        Dim bOperationSection As Boolean

        ' A single qualifying window is enough to switch the section on for the whole assembly;
        ' Exit For stops at the first match.
        For Each oWindow As Window In oCommon.Windows
            Select Case oWindow.ProductType
                Case ProductTypes.csOSMulledSpecialtyShape, ProductTypes.csOSMulledFALSpecialtyShape, _
                    ProductTypes.csOSFixedWindow, ProductTypes.csOSOptional, ProductTypes.csOSMulled, _
                    ProductTypes.csFOSMulled, ProductTypes.csFOSOptional, ProductTypes.csFALOSFixedWindow

                    bOperationSection = True
                    Exit For
            End Select
        Next

        If bOperationSection Then
            Dim oWindows As WindowList

            oWindows = New WindowList
            ' Only windows with no bottom mulls are drawn, so stacked units contribute just their
            ' lowest member to the row.
            For Each oWindow As Window In oCommon.Windows
                If oWindow.BottomMulls Is Nothing OrElse oWindow.BottomMulls.Count = 0 Then
                    oWindows.Add(oWindow)
                End If
            Next

            dPosX = 0
            dPosY = sYOffset

            ' If every window has bottom mulls, Count - 1 is -1 and ReDim gives an empty array.
            ' Every later loop then runs zero times and no layer is added.
            ReDim oSegLists(oWindows.Count - 1)

            For i = 0 To oWindows.Count - 1
                ' Builds the outline and moves it down by sBaseWidth, so it spans Y from
                ' -sBaseWidth to 0 with its top edge on the baseline. For example, width 36 and
                ' base 4 give a box from (0,-4) to (36,0) before it is placed at (dPosX, dPosY).
                oSegLists(i) = DrawRectangleSegments(0, 0, oWindows(i).Width, sBaseWidth)
                oSegLists(i) = MoveSegmentList(0, -sBaseWidth, oSegLists(i))

                oSegLists(i) = RotateSegmentList(0, 0, dOffset, oSegLists(i))
                oSegLists(i) = MoveSegmentList(dPosX - 0, dPosY - 0, oSegLists(i))

                ' The end point of the segment at index 1 becomes the placement origin for the
                ' next window's rectangle, which chains the rectangles one after another. This
                ' relies on the fixed segment order produced by DrawRectangleSegments.
                oSeg = oSegLists(i).Item(1)
                If oSeg.SegmentType = SegmentTypes.Line Then
                    oLS = oSeg
                    If Not oLS Is Nothing Then
                        dPosX = oLS.EndX
                        dPosY = oLS.EndY
                    End If
                End If

                dOffset += 0
            Next

            ' The minimums start at the largest Single and the maximums at their default of 0, so
            ' the combined box always reaches at least to the maximum seed values.
            dMinX = Single.MaxValue
            dMinY = Single.MaxValue

            ' GetOAValues fills in the box of each rectangle, and the loop grows a single box
            ' around all of them.
            For i = 0 To UBound(oSegLists)
                GetOAValues(oSegLists(i), dX, dY, dWidth, dHeight)

                If dMinX > dX Then
                    dMinX = dX
                End If

                If dMinY > dY Then
                    dMinY = dY
                End If

                If dMaxX < dX + dWidth Then
                    dMaxX = dX + dWidth
                End If

                If dMaxY < dY + dHeight Then
                    dMaxY = dY + dHeight
                End If
            Next

            ' dX, dY, dWidth and dHeight now describe the combined box. dY is reused below as the
            ' Y of the top-down lines for every window.
            dX = dMinX
            dY = dMinY
            dWidth = dMaxX - dMinX
            dHeight = dMaxY - dMinY

            ' Sums the widths of the drawn windows only, because windows with bottom mulls were
            ' left out of oWindows.
            For Each oWin As Window In oWindows
                dTotalWidth += oWin.Width
            Next

            For i = 0 To UBound(oSegLists)
                ' Shifts every rectangle horizontally so the combined box's left edge sits at
                ' dTotalWidth/2 - dWidth/2, centring the box on half the total width. For example,
                ' dX = 10, dWidth = 100 and dTotalWidth = 100 give a shift of -10, so the box
                ' starts at 0.
                oSegLists(i) = MoveSegmentList(-((dX) - (dTotalWidth / 2 - dWidth / 2)), 0, oSegLists(i))
            Next

            Dim oLC As DorroTo.RenderControl.Primes.LayerContainer
            Dim oDS As DorroTo.RenderControl.Primes.DrawRegion
            Dim oQG As WeltaRia.QuestionGroup
            Dim oQ As WeltaRia.Question
            Dim oOSOrientQ As WeltaRia.Question

            Dim dAngle As Single
            Dim dPX As Single
            Dim dPY As Single
            Dim dAngleMult As Single

            Dim PanelWidth As Single
            Dim iNumMulls As Integer
            Dim S As Integer


            For i = 0 To oWindows.Count - 1
                ' Each window gets its own new layer, so primitives added here belong to that
                ' window only.
                oLC = New DorroTo.RenderControl.Primes.LayerContainer("Top Down Section")

                oDS = New DorroTo.RenderControl.Primes.DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.None)
                For Each oSeg In oSegLists(i)
                    If oSeg.SegmentType = SegmentTypes.Line Then
                        oLS = oSeg
                        oDS.AddLine(oLS.StartX, oLS.StartY, oLS.EndX, oLS.EndY)
                    End If
                Next
                oLC.AddPrime(oDS)

                ' Swing and mull lines are drawn only when the unit-type group holds both the
                ' orientation question and the operation question. The outline layer is still
                ' attached to the window at the end of the loop either way.
                oQG = oWindows(i).QuestionGroups(qgUNITTYPE)
                If Not oQG Is Nothing Then
                    oOSOrientQ = oQG.Questions("Swing Orientation")
                    oQ = oQG.Questions("Operation / Venting")

                    If Not oOSOrientQ Is Nothing AndAlso Not oQ Is Nothing Then
                        ' Inswing starts the swing lines at the bottom of the box (dY +
                        ' sBaseWidth); any other answer starts them at dY.
                        If oOSOrientQ.CurrentAnswerBackendName = "Inswing" Then
                            dPY = dY + sBaseWidth
                        Else
                            dPY = dY
                        End If

                        ' dPX = -1 means "no hinge on this side"; any answer that no Case matches
                        ' leaves it there and no line is drawn. 15 is the opening angle in
                        ' degrees.
                        dPX = -1
                        dAngleMult = 15

                        ' The first pass handles hinges on the left side of a panel. The hinge X
                        ' is the window's StartX plus whole panel widths, where PanelWidth is the
                        ' window width divided by the panel count. Cases that halve dAngleMult to
                        ' 7.5 degrees draw that leaf opened less.
                        Select Case oQ.CurrentAnswerBackendName
                            '
                            '****************************************************************************** ONE Panel **************************************************** 
                            '
                            Case "Left Hinged"
                                dPX = oWindows(i).StartX
                                PanelWidth = oWindows(i).Width
                            Case "Left Venting Sidelite"
                                dPX = oWindows(i).StartX
                                PanelWidth = oWindows(i).Width
                                dAngleMult = dAngleMult / 2
                            ' A left swing is drawn here only when nothing is mulled to the left
                            ' of the window. Otherwise dPX stays -1 and no left line is added.
                            Case "Semi Operational Sidelite"
                                If oWindows(i).LeftMulls Is Nothing OrElse oWindows(i).LeftMulls.Count = 0 Then
                                    PanelWidth = oWindows(i).Width
                                    dPX = oWindows(i).StartX
                                End If

                            '
                            '****************************************************************************** TWO Panels ****************************************************
                            '
                            Case "Active / Fixed", "Left / Fixed", "Active / Passive", "Left / Passive"
                                dPX = oWindows(i).StartX
                                PanelWidth = oWindows(i).Width / 2
                            Case "Passive / Active", "Passive / Right"
                                dPX = oWindows(i).StartX
                                PanelWidth = oWindows(i).Width / 2
                                dAngleMult = dAngleMult / 2
                            Case "Fixed / Active", "Fixed / Left"
                                dPX = oWindows(i).StartX + oWindows(i).Width / 2
                                PanelWidth = oWindows(i).Width / 2

                            '
                            '****************************************************************************** THREE Panels **************************************************
                            '
                            Case "Left / Fixed / Fixed", "Active / Passive / Fixed"
                                dPX = oWindows(i).StartX
                                PanelWidth = oWindows(i).Width / 3
                            Case "Passive / Active / Fixed", "Passive / Active / Right Vent SL"
                                dPX = oWindows(i).StartX
                                PanelWidth = oWindows(i).Width / 3
                                dAngleMult = dAngleMult / 2
                            Case "Fixed / Active / Passive", "Fixed / Left / Fixed", "Fixed / Left / Right Vent SL", _
                                "Left Vent SL / Active / Passive", "Left Vent SL / Left / Fixed", "Left Vent SL / Left / Right Vent SL"
                                PanelWidth = oWindows(i).Width / 3
                                dPX = oWindows(i).StartX + PanelWidth
                            Case "Fixed / Passive / Active"
                                PanelWidth = oWindows(i).Width / 3
                                dPX = oWindows(i).StartX + PanelWidth
                                dAngleMult = dAngleMult / 2
                            Case "Fixed / Fixed / Left"
                                PanelWidth = oWindows(i).Width / 3
                                dPX = oWindows(i).StartX + 2 * PanelWidth
                            Case "Left / Fixed / Right"
                                PanelWidth = oWindows(i).Width / 3
                                dPX = oWindows(i).StartX

                            '
                            '****************************************************************************** FOUR Panels ***************************************************
                            '
                            Case "Left / Fixed / Fixed / Fixed", "Active / Passive / Fixed / Fixed"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX
                            Case "Passive / Active / Fixed / Fixed"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX
                                dAngleMult = dAngleMult / 2
                            Case "Fixed / Active / Passive / Fixed", "Fixed / Left / Fixed / Fixed", _
                                "Left Vent SL / Active/Passive / Right Vent SL", "Left Vent SL / Left / Fixed / Right Vent SL"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + PanelWidth
                            Case "Fixed / Passive / Active / Fixed", "Left Vent SL / Passive/Active / Right Vent SL"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + PanelWidth
                                dAngleMult = dAngleMult / 2
                            Case "Fixed / Fixed / Active / Passive", "Fixed / Fixed / Left / Fixed", "Left Vent SL / Fixed / Left / Right Vent SL"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + 2 * PanelWidth
                            Case "Fixed / Fixed / Passive / Active"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + 2 * PanelWidth
                                dAngleMult = dAngleMult / 2
                            Case "Fixed / Fixed / Fixed / Left"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + 3 * PanelWidth
                            Case "Left / Fixed / Fixed / Right"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX
                        End Select

                        ' Converts degrees to radians; inswing opens toward positive Y, and
                        ' outswing uses the negative angle to open toward negative Y.
                        If oOSOrientQ.CurrentAnswerBackendName = "Inswing" Then
                            dAngle = dAngleMult / 180 * Math.PI
                        Else
                            dAngle = -dAngleMult / 180 * Math.PI
                        End If

                        ' Draws the swing as a line of length PanelWidth from the hinge. For
                        ' example, PanelWidth 30 at 15 degrees ends about 28.98 to the right and
                        ' 7.76 away in Y. PanelWidth carries over from earlier windows but is only
                        ' used when a Case set dPX.
                        If dPX >= 0 Then
                            oDS = New DorroTo.RenderControl.Primes.DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.None)
                            oDS.AddLine(dPX, dPY, dPX + PanelWidth * Math.Cos(dAngle), dPY + PanelWidth * Math.Sin(dAngle))
                            oLC.AddPrime(oDS)
                        End If

                        ' Resets the sentinel and the angle so that nothing from the left-hinge
                        ' pass leaks into the right-hinge pass.
                        dPX = -1
                        dAngleMult = 15

                        ' The second pass handles hinges on the right side of a panel; the hinge X
                        ' is the right edge of the opening panel. A two-sided answer such as "Left
                        ' / Fixed / Right" matches in both passes and so gets two lines.
                        Select Case oQ.CurrentAnswerBackendName
                            '
                            '****************************************************************************** ONE Panel **************************************************** 
                            '
                            Case "Right Hinged"
                                dPX = oWindows(i).StartX + oWindows(i).Width
                                PanelWidth = oWindows(i).Width
                            ' Mirrors the left-side rule: a right swing is drawn only when nothing
                            ' is mulled to the right of the window.
                            Case "Semi Operational Sidelite"
                                If oWindows(i).RightMulls Is Nothing OrElse oWindows(i).RightMulls.Count = 0 Then
                                    PanelWidth = oWindows(i).Width
                                    dPX = oWindows(i).StartX + oWindows(i).Width
                                End If

                            '
                            '****************************************************************************** TWO Panels ****************************************************
                            '
                            Case "Active / Fixed", "Right / Fixed"
                                dPX = oWindows(i).StartX + oWindows(i).Width / 2
                                PanelWidth = oWindows(i).Width / 2
                            Case "Passive / Active", "Passive / Right", "Fixed / Active", "Fixed / Right"
                                dPX = oWindows(i).StartX + oWindows(i).Width
                                PanelWidth = oWindows(i).Width / 2
                            Case "Active / Passive", "Left / Passive"
                                dPX = oWindows(i).StartX + oWindows(i).Width
                                PanelWidth = oWindows(i).Width / 2
                                dAngleMult = dAngleMult / 2

                            '
                            '****************************************************************************** THREE Panels **************************************************
                            '
                            Case "Right / Fixed / Fixed"
                                PanelWidth = oWindows(i).Width / 3
                                dPX = oWindows(i).StartX + PanelWidth
                            Case "Fixed / Right / Fixed", "Fixed / Right / Right Vent SL", "Left Vent SL / Right / Fixed", _
                                "Left Vent SL / Right / Right Vent SL", "Passive / Active / Fixed", "Passive / Active / Right Vent SL"
                                PanelWidth = oWindows(i).Width / 3
                                dPX = oWindows(i).StartX + 2 * PanelWidth
                            Case "Active / Passive / Fixed"
                                PanelWidth = oWindows(i).Width / 3
                                dPX = oWindows(i).StartX + 2 * PanelWidth
                                dAngleMult = dAngleMult / 2
                            Case "Fixed / Fixed / Right", "Fixed / Passive / Active"
                                PanelWidth = oWindows(i).Width / 3
                                dPX = oWindows(i).StartX + oWindows(i).Width
                            Case "Fixed / Active / Passive", "Left Vent SL / Active / Passive"
                                PanelWidth = oWindows(i).Width / 3
                                dPX = oWindows(i).StartX + oWindows(i).Width
                                dAngleMult = dAngleMult / 2
                            Case "Left / Fixed / Right"
                                PanelWidth = oWindows(i).Width / 3
                                dPX = oWindows(i).StartX + oWindows(i).Width

                            '
                            '****************************************************************************** FOUR Panels ***************************************************
                            '
                            Case "Right / Fixed / Fixed / Fixed"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + PanelWidth
                            Case "Fixed / Right / Fixed / Fixed", "Left Vent SL / Right / Fixed / Right Vent SL", "Passive / Active / Fixed / Fixed"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + 2 * PanelWidth
                            Case "Active / Passive / Fixed / Fixed"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + 2 * PanelWidth
                                dAngleMult = dAngleMult / 2
                            Case "Fixed / Fixed / Right / Fixed", "Fixed / Passive / Active / Fixed", _
                                "Left Vent SL / Fixed / Right / Right Vent SL", "Left Vent SL / Passive/Active / Right Vent SL"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + 3 * PanelWidth
                            Case "Fixed / Active / Passive / Fixed", "Left Vent SL / Active/Passive / Right Vent SL"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + 3 * PanelWidth
                                dAngleMult = dAngleMult / 2
                            Case "Fixed / Fixed / Fixed / Right", "Fixed / Fixed / Passive / Active"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + oWindows(i).Width
                            Case "Fixed / Fixed / Active / Passive"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + oWindows(i).Width
                                dAngleMult = dAngleMult / 2
                            Case "Left / Fixed / Fixed / Right"
                                PanelWidth = oWindows(i).Width / 4
                                dPX = oWindows(i).StartX + oWindows(i).Width
                        End Select

                        ' Mirrors the left-side angles about the vertical so the line points back
                        ' toward the window's start. Inswing at 15 degrees gives 165 degrees (cos
                        ' ≈ -0.966, sin ≈ 0.259), and outswing gives 195 degrees.
                        If oOSOrientQ.CurrentAnswerBackendName = "Inswing" Then
                            dAngle = (180 - dAngleMult) / 180 * Math.PI
                        Else
                            dAngle = (180 + dAngleMult) / 180 * Math.PI
                        End If

                        If dPX >= 0 Then
                            oDS = New DorroTo.RenderControl.Primes.DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.None)
                            oDS.AddLine(dPX, dPY, dPX + PanelWidth * Math.Cos(dAngle), dPY + PanelWidth * Math.Sin(dAngle))
                            oLC.AddPrime(oDS)
                        End If

                        ' Sets the number of evenly spaced mull dividers from the product type.
                        ' Specialty shapes and any type not listed get none.
                        iNumMulls = 0

                        Select Case oWindows(i).ProductType
                            Case ProductTypes.csOSMulledSpecialtyShape, ProductTypes.csOSMulledFALSpecialtyShape

                            Case ProductTypes.csOSMulled, ProductTypes.csOSOptional, ProductTypes.csOSFixedWindow
                                iNumMulls = 1

                            Case ProductTypes.csFOSMulled
                                iNumMulls = 2

                            Case ProductTypes.csFOSOptional
                                iNumMulls = 3
                        End Select

                        For S = 1 To iNumMulls
                            oDS = New DorroTo.RenderControl.Primes.DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.None)

                            ' Dividers split the window width into iNumMulls + 1 equal parts and
                            ' run the section depth from dY. For example, width 90 with two mulls
                            ' puts lines at StartX + 30 and StartX + 60.
                            oDS.AddLine(oWindows(i).StartX + S * oWindows(i).Width / (iNumMulls + 1), dY, oWindows(i).StartX + S * oWindows(i).Width / (iNumMulls + 1), dY + sBaseWidth)

                            oLC.AddPrime(oDS)
                        Next
                    End If
                End If

                ' Attaches the layer to this window even when no swing or mull lines were added.
                oWindows(i).oPC.AddLayer(oLC)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns a closed rectangle as four lines in a fixed order: left edge upward, top edge, right
    ''' edge downward, then bottom edge back to the start. Callers read the segment at index 1, so
    ''' the order must stay as it is.
    ''' </summary>
    Private Function DrawRectangleSegments(ByVal s1x As Single, ByVal s1y As Single, ByVal sWidth As Single, ByVal sHeight As Single) As SegmentList
        DrawRectangleSegments = New SegmentList

        DrawRectangleSegments.AddLineSegment(s1x, s1y, s1x, s1y + sHeight)
        DrawRectangleSegments.AddLineSegment(s1x, s1y + sHeight, s1x + sWidth, s1y + sHeight)
        DrawRectangleSegments.AddLineSegment(s1x + sWidth, s1y + sHeight, s1x + sWidth, s1y)
        DrawRectangleSegments.AddLineSegment(s1x + sWidth, s1y, s1x, s1y)
    End Function

    ''' <summary>
    ''' Returns a new list in which each line's endpoints are rotated about (0,0) by dRadians.
    ''' Segments that are not lines are dropped.
    ''' </summary>
    Private Function RotateSegmentList(ByVal sRotateX As Single, ByVal sRotateY As Single, ByVal dRadians As Double, ByVal oSegList As SegmentList) As SegmentList
        Dim oSeg As ISegment
        Dim oLine As LineSegment

        RotateSegmentList = New SegmentList

        Dim oP1 As Point
        Dim oP2 As Point

        For Each oSeg In oSegList
            If oSeg.SegmentType = SegmentTypes.Line Then
                oLine = oSeg
                ' Each endpoint is rotated on its own, so the start and end of every line move
                ' consistently and the shape is kept.
                oP1 = RotatePoint(New Point(0, 0), New Point(oLine.StartX, oLine.StartY), dRadians)
                oP2 = RotatePoint(New Point(0, 0), New Point(oLine.EndX, oLine.EndY), dRadians)
                RotateSegmentList.AddLineSegment(oP1.X, oP1.Y, oP2.X, oP2.Y)
            End If
        Next

    End Function

    ''' <summary>
    ''' Rotates a point by converting it to a distance and angle from pOrigin, adding dRadians, and
    ''' converting back to X and Y.
    ''' </summary>
    Private Function RotatePoint(ByVal pOrigin As Point, ByVal oPoint As Point, ByVal dRadians As Double) As Point
        Dim dHypot As Double

        RotatePoint = New Point

        dHypot = Math.Sqrt(Math.Pow(pOrigin.X - oPoint.X, 2) + Math.Pow(pOrigin.Y - oPoint.Y, 2))

        Dim dAngle As Double

        ' Uses floating-point division, so a zero X difference gives ±infinity and Atan returns
        ' ±π/2. For example, (0,-4) from the origin gives an angle of -π/2, and with zero rotation
        ' it comes back as (0,-4).
        dAngle = Math.Atan((oPoint.Y - pOrigin.Y) / (oPoint.X - pOrigin.X))

        ' 0/0 gives NaN when the point is on the origin; the hypotenuse is then 0, so an angle of
        ' 0 keeps the result on the origin.
        If Double.IsNaN(dAngle) Then
            If dHypot = 0 Then
                dAngle = 0
            ElseIf oPoint.Y > pOrigin.Y Then
                dAngle = Math.PI / 2
            Else
                dAngle = Math.PI * 3 / 2
            End If
        End If

        dAngle += dRadians

        ' Converts the new angle and the original distance back to coordinates relative to
        ' pOrigin.
        RotatePoint.X = pOrigin.X + dHypot * Math.Cos(dAngle)
        RotatePoint.Y = pOrigin.Y + dHypot * Math.Sin(dAngle)
    End Function

    ''' <summary>
    ''' Returns a new list with each line shifted by (xDif, yDif). Segments that are not lines are
    ''' dropped, and the input list is left unchanged.
    ''' </summary>
    Private Function MoveSegmentList(ByVal xDif As Single, ByVal yDif As Single, ByVal oSegList As SegmentList) As SegmentList
        Dim oSeg As ISegment
        Dim oLine As LineSegment

        MoveSegmentList = New SegmentList
        For Each oSeg In oSegList
            If oSeg.SegmentType = SegmentTypes.Line Then
                oLine = oSeg
                MoveSegmentList.AddLineSegment(oLine.StartX + xDif, oLine.StartY + yDif, oLine.EndX + xDif, oLine.EndY + yDif)
            End If
        Next
    End Function

    ''' <summary>
    ''' Fills oDT with the result of strSQL. It first looks in PropertyBag for a result cached under
    ''' that SQL text, and otherwise runs the query and caches what it got.
    ''' </summary>
    Private Sub FillAttributeDataset(ByVal strSQL As String, ByRef oDT As DataTable)
        Dim bDTNeedsFilled As Boolean = True ' we are basically trying to cast this to bypass the 2nd query, just to save the roundtrip
        ' The cache key is the SQL text itself, so two queries share an entry only if their text
        ' is identical.
        Dim oData As Object = GetDataSet(strSQL)
        If IsNothing(oData) = False Then
            Try
                ' If the cached object cannot be assigned to a DataTable, the exception is
                ' swallowed and bDTNeedsFilled stays True, so the query runs instead.
                oDT = oData
                bDTNeedsFilled = False
            Catch e As Exception
            End Try
        End If
        If bDTNeedsFilled = True Then
            Dim pkDA As New PKDataAccess(Me)
            ' Only the first table of the result is used. If the query returns nothing or no
            ' tables, oDT keeps whatever the caller passed in.
            Dim ds As DataSet = pkDA.ExecuteQuery(strSQL)
            If Not ds Is Nothing Then
                If ds.Tables.Count > 0 Then
                    oDT = ds.Tables(0)
                End If
            End If
            ' Stores oDT under the SQL text, so a later call with the same SQL finds it through
            ' GetDataSet and skips the query.
            AddToPropertyBag(PropertyBag, strSQL, oDT)
        End If
    End Sub

    ''' <summary>
    ''' Looks up the cached entry whose key equals Model, which FillAttributeDataset passes as the
    ''' SQL text; the result is returned as an untyped Object.
    ''' </summary>
    Private Function GetDataSet(ByVal Model As String) As Object
        Return FindProperty(PropertyBag, Model)
    End Function

End Class
