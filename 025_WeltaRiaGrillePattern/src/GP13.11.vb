' Builds grille-bar geometry and pane labels for the GP13 pattern from window, glass and joinery
' settings. Arc bars are joined by finding where their circles meet, end to start or by crossing.
' Straight bars are built once per layer: the main glass gives the base bar, and surround, spacer
' and exterior-layer glass may then replace its main, internal and airspace segment lists. Joinery
' settings are loaded, given defaults and filled from older internal-layer fields, so the
' JoineryInfo returned carries the thicknesses and flags that bar building reads. Pane labels come
' from a pane's position in its layer's glass list and are written into question display names.
Imports System.Math
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.WindowObjects
Imports ZALDETIA.Utilities

Partial Public Class GP13
    Inherits clsGrillePattern

#Region "Determine Radius to Radius Bar Points"
    ''' <summary>
    ''' Returns the point where two arc bars meet, or a default Point when none is found or the
    ''' point falls outside the glass daylight opening. Side effect: both bars get StartRad set to
    ''' their start angle and EndRad set to their sweep, so later code sees angles, not end points.
    ''' </summary>
    Private Function GetRadiusRadiusConnection(ByVal oGB1 As GrilleBar, ByVal oGB2 As GrilleBar, ByVal oGlass As Glass) As Point

        Dim pReturn As New Point
        Dim pReturnEmpty As Point
        Dim dEa As Double
        Dim dSa As Double
        ' Angular tolerance in radians, used both for matching one arc's end to the other's start
        ' and as a distance slack when circles only just miss each other.
        Dim xError As Single = 0.017453292

        dSa = GetAngle(oGB1.CenterX, oGB1.CenterY, oGB1.DrawStartX, oGB1.DrawStartY)
        dEa = GetAngle(oGB1.CenterX, oGB1.CenterY, oGB1.DrawEndX, oGB1.DrawEndY)
        ' EndRad stores the sweep (end minus start), not the end angle. Example: start 0.5, end
        ' 2.0 gives EndRad 1.5.
        oGB1.StartRad = dSa : oGB1.EndRad = dEa - dSa

        dSa = GetAngle(oGB2.CenterX, oGB2.CenterY, oGB2.DrawStartX, oGB2.DrawStartY)
        dEa = GetAngle(oGB2.CenterX, oGB2.CenterY, oGB2.DrawEndX, oGB2.DrawEndY)
        oGB2.StartRad = dSa : oGB2.EndRad = dEa - dSa

        ' Concentric bars share a circle, so their meeting point is taken as bar 1's start point
        ' on its own radius.
        If oGB1.CenterX = oGB2.CenterX And oGB1.CenterY = oGB2.CenterY Then
            pReturn.X = oGB1.CenterX + oGB1.Radius * Cos(oGB1.StartRad)
            pReturn.Y = oGB1.CenterY + oGB1.Radius * Sin(oGB1.StartRad)
        Else
            ' Three passes handle wrap-around at zero: as given, with bar 1's start raised by 2π,
            ' then with bar 2's start raised by 2π. Example: bar 1 starts at 5.8 with sweep 0.6
            ' (end 6.4) and bar 2 starts at 0.117; only pass 2 matches, since 0.117 + 2π ≈ 6.400.
            For ix As Integer = 0 To 2
                Dim oGB1SA As Double = oGB1.StartRad
                If ix = 1 Then oGB1SA += 2 * PI
                Dim oGB2SA As Double = oGB2.StartRad
                If ix = 2 Then oGB2SA += 2 * PI

                ' The shifted starts are used only for matching; the point itself uses the
                ' unshifted angles, since sine and cosine repeat every 2π.
                If oGB1SA + oGB1.EndRad + xError > oGB2SA And oGB1SA + oGB1.EndRad - xError < oGB2SA Then
                    'end 1 touches start 2
                    pReturn.X = oGB1.CenterX + oGB1.Radius * Cos(oGB1.StartRad + oGB1.EndRad)
                    pReturn.Y = oGB1.CenterY + oGB1.Radius * Sin(oGB1.StartRad + oGB1.EndRad)
                ElseIf oGB2SA + oGB2.EndRad + xError > oGB1SA And oGB2SA + oGB2.EndRad - xError < oGB1SA Then
                    'end 2 touches start 1
                    pReturn.X = oGB1.CenterX + oGB1.Radius * Cos(oGB1.StartRad)
                    pReturn.Y = oGB1.CenterY + oGB1.Radius * Sin(oGB1.StartRad)
                Else
                    'have crossing radius arcs
                    Dim Center_Distance As Double = Sqrt((oGB1.CenterX - oGB2.CenterX) ^ 2 + (oGB1.CenterY - oGB2.CenterY) ^ 2)

                    ' Centres are farther apart than the two radii added together, so the circles
                    ' do not cross. Within the tolerance they are treated as touching, and the
                    ' point lies on bar 1's circle toward bar 2's centre. Example: radii 3 and 2
                    ' with centres 5.01 apart gives a point 3 from bar 1's centre along that line;
                    ' beyond the tolerance pReturn is left as it was.
                    If Center_Distance > oGB1.Radius + oGB2.Radius Then
                        'two bars are next to each other but not touching
                        If Not Center_Distance > oGB1.Radius + oGB2.Radius + xError Then
                            Dim theta As Double = GetAngle(oGB1.CenterX, oGB1.CenterY, oGB2.CenterX, oGB2.CenterY)
                            pReturn.X = oGB1.CenterX + oGB1.Radius * Cos(theta)
                            pReturn.Y = oGB1.CenterY + oGB1.Radius * Sin(theta)
                        End If
                    ElseIf Center_Distance < Abs(oGB1.Radius - oGB2.Radius) Then
                        ' One circle lies inside the other, so there is no crossing on this pass.
                        Continue For
                    Else
                        'two bars are overlapping
                        Dim L1 As Double = ((oGB1.Radius ^ 2) - (oGB2.Radius ^ 2) + Center_Distance ^ 2) / (2 * Center_Distance)
                        Dim patXintsec As New Point
                        patXintsec.X = oGB1.CenterX + L1 * (oGB2.CenterX - oGB1.CenterX) / Center_Distance
                        patXintsec.Y = oGB1.CenterY + L1 * (oGB2.CenterY - oGB1.CenterY) / Center_Distance
                        Dim N1 As Double = Sqrt((oGB1.Radius ^ 2) - (L1 ^ 2))

                        Dim patXintsec1 As New Point
                        Dim patXintsec2 As New Point
                        ' The two crossings lie either side of the midpoint, at right angles to
                        ' the centre line. With the example above, patXintsec1 is (2, -2.236) and
                        ' patXintsec2 is (2, 2.236).
                        patXintsec1.X = patXintsec.X + N1 * (oGB2.CenterY - oGB1.CenterY) / Center_Distance
                        patXintsec1.Y = patXintsec.Y - N1 * (oGB2.CenterX - oGB1.CenterX) / Center_Distance

                        patXintsec2.X = patXintsec.X - N1 * (oGB2.CenterY - oGB1.CenterY) / Center_Distance
                        patXintsec2.Y = patXintsec.Y + N1 * (oGB2.CenterX - oGB1.CenterX) / Center_Distance

                        ' Of the two crossings, the one nearer bar 1's start point wins. Distances
                        ' are compared to three decimals, and a tie goes to the crossing with the
                        ' larger Y.
                        Dim pStart As New Point
                        pStart.X = oGB1.CenterX + oGB1.Radius * Cos(oGB1.StartRad)
                        pStart.Y = oGB1.CenterY + oGB1.Radius * Sin(oGB1.StartRad)
                        Dim DistanceP1 As Double = Sqrt(((patXintsec1.X - pStart.X) ^ 2) + ((patXintsec1.Y - pStart.Y) ^ 2))
                        Dim DistanceP2 As Double = Sqrt(((patXintsec2.X - pStart.X) ^ 2) + ((patXintsec2.Y - pStart.Y) ^ 2))

                        If Math.Round(DistanceP1, 3) < Math.Round(DistanceP2, 3) Then
                            pReturn.X = patXintsec1.X
                            pReturn.Y = patXintsec1.Y
                        ElseIf Math.Round(DistanceP1, 3) = Math.Round(DistanceP2, 3) Then
                            If patXintsec1.Y >= patXintsec2.Y Then
                                pReturn.X = patXintsec1.X
                                pReturn.Y = patXintsec1.Y
                            Else
                                pReturn.X = patXintsec2.X
                                pReturn.Y = patXintsec2.Y
                            End If
                        Else
                            pReturn.X = patXintsec2.X
                            pReturn.Y = patXintsec2.Y
                        End If
                    End If
                End If

                ' A result with both coordinates positive ends the passes. Otherwise a later pass
                ' may overwrite it, or leave an earlier partial value in place.
                If pReturn.X > 0 And pReturn.Y > 0 Then
                    Exit For
                End If
            Next
        End If

        ' A zero in either coordinate counts as no result. A found point must lie inside the
        ' daylight opening rectangle widened by 0.00001 on each side.
        If Not pReturn.X = 0.0 And Not pReturn.Y = 0.0 Then
            If pReturn.X >= oGlass.DOStartX - 0.00001 And _
                pReturn.X <= oGlass.DOStartX + oGlass.DOWidth + 0.00001 And _
                pReturn.Y >= oGlass.DOStartY - 0.00001 And _
                pReturn.Y <= oGlass.DOStartY + oGlass.DOHeight + 0.00001 Then
                Return pReturn
            Else
                Return pReturnEmpty
            End If
        Else
            Return pReturnEmpty
        End If

    End Function
#End Region

#Region "Get Bar Starting Angle and Sweep Angle"
    ''' <summary>
    ''' Returns an arc bar's start angle and sweep, both in radians. It defaults to the bar's
    ''' StartRad and EndRad, but prefers the largest-radius radius segment that shares the bar's
    ''' centre. Ties in radius keep the first segment found.
    ''' </summary>
    Private Sub GetStartSweepAngle(ByVal ogb As GrilleBar, ByRef StartA As Double, ByRef SweepA As Double)
        Dim dSa As Double = ogb.StartRad
        Dim dEa As Double = ogb.EndRad
        'find the start of the bar lines that have the same start point and is not a circle
        Dim XRadSegments As RadiusSegment = Nothing
        Dim dettaA As Double = 0.0
        Dim xError As Single = 0.008726646 '0.5 degrees

        ' The first concentric radius segment is taken outright. Later ones replace it only when
        ' their radius is larger and they are also concentric.
        For Each ogbs As ISegment In ogb.GrilleBarSegments
            If ogbs.SegmentType = SegmentTypes.Radius Then
                Dim RadS As RadiusSegment = CType(ogbs, RadiusSegment)
                If IsNothing(XRadSegments) Then
                    If RadS.CenterX = ogb.CenterX And RadS.CenterY = ogb.CenterY Then
                        XRadSegments = RadS
                    End If
                ElseIf Not IsNothing(XRadSegments) Then
                    If XRadSegments.Radius < RadS.Radius Then
                        If RadS.CenterX = ogb.CenterX And RadS.CenterY = ogb.CenterY Then
                            XRadSegments = RadS
                        End If
                    End If
                End If
            End If

        Next

        If Not IsNothing(XRadSegments) Then
            dSa = XRadSegments.StartAngle
            dEa = XRadSegments.EndAngle
            ' A segment whose end (start + sweep) is at or below half a degree, or whose sweep is
            ' negative, is flipped so it starts at its end with a positive sweep. Example: start
            ' 1.0, sweep -0.5 becomes start 0.5, sweep 0.5.
            If XRadSegments.StartAngle + XRadSegments.EndAngle <= xError Or XRadSegments.EndAngle < 0 Then
                dSa = XRadSegments.StartAngle + XRadSegments.EndAngle
                dEa = Math.Abs(dEa)
            End If
        End If

        StartA = dSa
        SweepA = dEa
    End Sub
#End Region

    ''' <summary>
    ''' Loads the JoineryInfo for a glass and prepares it for bar building. It copies answer labels
    ''' between two questions, limits the corner gothic flag to gothic shapes, fills defaults, and
    ''' runs the internal-layer sync last.
    ''' </summary>
    Private Function GetJoineryTypeForPattern(ByVal oGlass As Glass) As JoineryInfo
        Dim xJoineryI As JoineryInfo = Nothing
        xJoineryI.InternalGrilles.BarThickness = -99.0F

        xJoineryI = GetJoineryType(oGlass)

        ' Each answer of "Custom Specify Type" lends its display name and visibility to the answer
        ' with the same BackendName in "Lower Rectangle Specify Type". Answers with no match are
        ' skipped.
        If Not IsNothing(oGlass.Questions("Lower Rectangle Specify Type")) Then
            Dim oQ As Question = oGlass.Questions("Lower Rectangle Specify Type")
            Dim oAns As Answer
            For Each oAns In oGlass.Questions("Custom Specify Type").Answers
                If Not IsNothing(oQ.Answers(oAns.BackendName)) Then
                    oQ.Answers(oAns.BackendName).DisplayName = oAns.DisplayName
                    oQ.Answers(oAns.BackendName).Visible = oAns.Visible
                End If
            Next
        End If

#Region "validate Gothic shape"
        ' CornerGothicValid survives only for SingleGothic and DDGothic; every other shape clears
        ' it.
        Select Case oGlass.GlassShape
            Case WindowTypes.SingleGothic, WindowTypes.DDGothic
            Case Else
                xJoineryI.CornerGothicValid = False
        End Select
#End Region

        If DebugMode = False Then
            xJoineryI.TESTINGCustomSpecify = False
        End If

#Region "Set default values"

        ' A division ratio of zero or less falls back to 1.0.
        If xJoineryI.GothicDivisionRatio <= 0.0 Then xJoineryI.GothicDivisionRatio = 1.0

        ' A single interior coping offset is spread to head, sill and side only when all three are
        ' still zero, so offsets already set per side are kept. Example: CopingOffset 0.25 with
        ' the three at 0 gives 0.25 on each.
        If xJoineryI.InteriorGrilles.CopingOffset <> 0.0 And _
            xJoineryI.InteriorGrilles.CopingOffsetHead = 0.0 And _
            xJoineryI.InteriorGrilles.CopingOffsetSill = 0.0 And _
            xJoineryI.InteriorGrilles.CopingOffsetSide = 0.0 Then
            xJoineryI.InteriorGrilles.CopingOffsetHead = xJoineryI.InteriorGrilles.CopingOffset
            xJoineryI.InteriorGrilles.CopingOffsetSill = xJoineryI.InteriorGrilles.CopingOffset
            xJoineryI.InteriorGrilles.CopingOffsetSide = xJoineryI.InteriorGrilles.CopingOffset
        End If

        ' Interior bar thickness always comes from Grilleapp.BarThickness, whatever GetJoineryType
        ' returned.
        xJoineryI.InteriorGrilles.BarThickness = Grilleapp.BarThickness
#End Region

        ' Runs after the defaults, so its internal-layer values and its copy of surround settings
        ' into the interior layer are what the caller receives.
        SyncLayerSettings(xJoineryI)

        Return xJoineryI
    End Function

#Region "Get Glass Shape for Custom"
    ''' <summary>
    ''' Resolves the shape and, for split multi-panel shapes, which side a pane faces. An undefined
    ''' glass shape falls back to the window's type, and a rectangle can be recast by the number
    ''' held in its "Rectangle Shape Type" answer.
    ''' </summary>
    Private Sub GetGlassShape(ByVal oGlass As Glass, ByRef Shape As WindowTypes, Optional ByRef Facing As FacingTypes = FacingTypes.Undefined)
        If oGlass.GlassShape = WindowTypes.Undefined Then
            Shape = window.WindowType
        Else
            Shape = oGlass.GlassShape
        End If

        If Shape = WindowTypes.Rectangle Then
            If Not IsNothing(oGlass.Questions("Rectangle Shape Type")) Then
                If Not IsNothing(oGlass.Questions("Rectangle Shape Type").CurrentAnswer) Then
                    ' The answer's FloatValue is converted to an integer and used as the
                    ' WindowTypes value.
                    Shape = CInt(oGlass.Questions("Rectangle Shape Type").CurrentAnswer.FloatValue)
                End If
            End If
        End If

        Select Case Shape
            Case WindowTypes.DP, WindowTypes.TP, WindowTypes.DDOutswingCasement, WindowTypes.DDInswingCasement, _
                WindowTypes.TripletOutswingCasement, WindowTypes.TripletInswingCasement, WindowTypes.DPGothic, _
                WindowTypes.DDGothic, WindowTypes.NarrowDP, WindowTypes.NarrowTripletInswing, WindowTypes.NarrowTripletOutswing, _
                WindowTypes.NarrowTP, WindowTypes.NarrowDDOutswingCasement, WindowTypes.NarrowDDInswingCasement, WindowTypes.TPGothic
                ' With no window facing set, a pane whose StartX is left of the window's
                ' horizontal middle faces Left. Example: window StartX 0, width 60: StartX 29
                ' gives Left, and StartX 30 gives Right because 30 < 30 is false.
                If window.Facing = FacingTypes.Undefined Then
                    If oGlass.StartX < window.StartX + (window.Width / 2) Then
                        Facing = FacingTypes.Left
                    Else
                        Facing = FacingTypes.Right
                    End If
                Else
                    Facing = window.Facing
                End If
            Case Else
                ' Shapes outside the split list always report Undefined facing.
                Facing = FacingTypes.Undefined
        End Select

    End Sub
#End Region

#Region "Debug"

    ''' <summary>
    ''' Appends one line to a fixed text file, opening and closing the writer on each call. Any
    ''' exception is caught and dropped, so a failed write stays silent.
    ''' </summary>
    Private Sub WriteText(ByVal text As String)
        Try
            Dim file As IO.StreamWriter
            file = New IO.StreamWriter("c:\test\DLOSize.txt", True)
            file.WriteLine(text)
            file.Close()
        Catch
        End Try
    End Sub

#End Region

#Region "Set Glass Question Descriptions"
    ''' <summary>
    ''' Returns a position label for a pane within its layer list: Lower/Upper or Left/Right for two
    ''' panes, three-row or three-column names for three, Left to Right for four, and "DLO n" beyond
    ''' that. A single pane, or a pane not matched by any branch, gets Nothing.
    ''' </summary>
    Private Function GetGlassDescription(ByVal oglass As Glass, ByVal FullGlassList As GlassList, ByVal oWindow As AWindow, ByRef Joinery As JoineryInfo) As String
        Dim sReturn As String

        ' Reordering rebinds only the ByVal parameter, so the caller's list reference is
        ' unchanged.
        If Joinery.ReorderGlass Then FullGlassList = ReorderGlass(FullGlassList, True)

        ' 1-based position of the pane in the list, found by reference. If the pane is absent the
        ' loop ends at Count + 1.
        Dim indexStart As Integer = 1
        For Each xglass As Glass In FullGlassList
            If GlassCompare(oglass, xglass) Then Exit For
            indexStart += 1
        Next

        Select Case FullGlassList.Count
            Case 1 'This glass is the only glass on this layer
            Case 2
                ' Panes count as stacked when the first pane's vertical middle is below the second
                ' pane's start. The pane with the smaller Y is labelled Lower. Example: first pane
                ' DOStartY 0, height 20 (middle 10) and second pane start 22 gives first Lower,
                ' second Upper.
                If FullGlassList.Item(0).DOStartY + (FullGlassList.Item(0).DOHeight / 2) < FullGlassList.Item(1).DOStartY Then
                    'Horizontally Divided with 2 glass
                    If GlassCompare(oglass, FullGlassList.Item(0)) Then
                        sReturn = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) Then
                        sReturn = "Upper"
                    End If
                ElseIf FullGlassList.Item(1).DOStartY + (FullGlassList.Item(1).DOHeight / 2) < FullGlassList.Item(0).DOStartY Then
                    'Horizontally Divided with 2 glass
                    If GlassCompare(oglass, FullGlassList.Item(1)) Then
                        sReturn = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(0)) Then
                        sReturn = "Upper"
                    End If
                ElseIf FullGlassList.Item(0).DOStartX + (FullGlassList.Item(0).DOWidth / 2) < FullGlassList.Item(1).DOStartX Then
                    'Vertically Divided with 2 glass
                    If GlassCompare(oglass, FullGlassList.Item(0)) Then
                        sReturn = "Left"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) Then
                        sReturn = "Right"
                    End If
                ElseIf FullGlassList.Item(1).DOStartX + _
                       (FullGlassList.Item(1).DOWidth / 2) < _
                       FullGlassList.Item(0).DOStartX Then
                    'Vertically Divided with 2 glass
                    If GlassCompare(oglass, FullGlassList.Item(1)) Then
                        sReturn = "Left"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(0)) Then
                        sReturn = "Right"
                    End If
                End If
            ' Columns are chosen only when the first two panes are side by side. Otherwise the
            ' labels are Lower, Center and Upper. Labels follow list order, not coordinates,
            ' except that columns listed right to left have Left and Right swapped.
            Case 3
                Dim bThreeColumn As Boolean
                Dim bRightToLeft As Boolean = False
                If FullGlassList.Item(0).DOStartY + (FullGlassList.Item(0).DOHeight / 2) < FullGlassList.Item(1).DOStartY Then
                    'Do Nothing
                ElseIf FullGlassList.Item(1).DOStartY + (FullGlassList.Item(1).DOHeight / 2) < FullGlassList.Item(0).DOStartY Then
                    'Do Nothing
                ElseIf FullGlassList.Item(0).DOStartX + (FullGlassList.Item(0).DOWidth / 2) < FullGlassList.Item(1).DOStartX Then
                    'Three Columns
                    bThreeColumn = True
                ElseIf FullGlassList.Item(1).DOStartX + _
                       (FullGlassList.Item(1).DOWidth / 2) < _
                       FullGlassList.Item(0).DOStartX Then
                    'Three Columns
                    bThreeColumn = True
                    bRightToLeft = True
                End If
                If bThreeColumn = True Then
                    If GlassCompare(oglass, FullGlassList.Item(0)) Then
                        sReturn = IIf(bRightToLeft, "Right", "Left")
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) Then
                        sReturn = "Center"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(2)) Then
                        sReturn = IIf(bRightToLeft, "Left", "Right")
                    End If
                Else
                    If GlassCompare(oglass, FullGlassList.Item(0)) Then
                        sReturn = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) Then
                        sReturn = "Center"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(2)) Then
                        sReturn = "Upper"
                    End If
                End If
            ' Four panes are labelled purely by list order, with no coordinate test.
            Case 4
                If GlassCompare(oglass, FullGlassList.Item(0)) Then
                    sReturn = "Left"
                ElseIf GlassCompare(oglass, FullGlassList.Item(1)) Then
                    sReturn = "Left Center"
                ElseIf GlassCompare(oglass, FullGlassList.Item(2)) Then
                    sReturn = "Right Center"
                ElseIf GlassCompare(oglass, FullGlassList.Item(3)) Then
                    sReturn = "Right"
                End If
            Case Else
                ' Example: the fifth pane of six becomes "DLO 5".
                sReturn = "DLO " & indexStart
        End Select
        Return sReturn
    End Function

    ''' <summary>
    ''' Prefixes the display names of the division-type and count questions with the pane label, and
    ''' sets their visibility. Each name is rebuilt from the question's BackendName, so repeated
    ''' calls do not stack prefixes.
    ''' </summary>
    Private Sub SetGlassQuestionDescriptions(ByVal oGlass As Glass, ByVal GlassDescription As String, ByVal qVisible As Boolean)
        Dim sDisplayNameM As String
        Dim xQ As Question
        Dim qlistM As String
        Dim qlist1 As String = "Grille Division Type,Number Wide,Number High"
        Dim qlist2 As String = "Grille Division Type,Number Wide,Number High"
        Dim arrQ1(-1) As String
        Dim arrQ2(-1) As String
        arrQ1 = Split(qlist1, ",")
        arrQ2 = Split(qlist2, ",")


        ' A trailing space separates label and name, giving for example "Upper " followed by the
        ' backend name.
        If Len(GlassDescription) > 0 Then GlassDescription.Trim() : GlassDescription = GlassDescription & " "
        ' With an empty label and qVisible True, names are reset to the bare backend name. With an
        ' empty label and qVisible False, names are left unchanged.
        If Len(GlassDescription) > 0 Or qVisible Then
            'Give the description a name
            For Each qlistM In arrQ1
                xQ = oGlass.Questions(qlistM)

                If Not IsNothing(xQ) Then
                    sDisplayNameM = xQ.BackendName
                    xQ.DisplayName = GlassDescription & sDisplayNameM
                End If
            Next
        End If
        ' Visibility is applied to every listed question that exists, whatever the label.
        For Each qlistM In arrQ2
            xQ = oGlass.Questions(qlistM)
            If Not IsNothing(xQ) Then xQ.Visible = qVisible
        Next
    End Sub

#End Region

#Region "Glass Compare"
    ''' <summary>
    ''' Reference identity only: two distinct Glass objects with equal coordinates compare as
    ''' different.
    ''' </summary>
    Private Function GlassCompare(ByVal Glass1 As Glass, ByVal Glass2 As Glass) As Boolean
        Dim bRet As Boolean = False
        If Glass1 Is Glass2 Then bRet = True
        Return bRet
    End Function
#End Region

    ''' <summary>
    ''' Returns True unless a spacer glass is given. In that case the spacer's edge is tested with
    ''' the radius reduced by half a bar width: the internal bar thickness when positive, otherwise
    ''' Grilleapp.BarThickness. Example: internal thickness 0.5 and radius 10 test a radius of 9.75.
    ''' </summary>
    Private Function ValidateCornerGothic(ByVal barCenterX As Single, ByVal BarCenterY As Single, _
                                          ByVal BarRadius As Single, ByVal CheckStart As Boolean, _
                                          ByVal oGlass As Glass, ByVal oSpacerGlass As Glass, _
                                          ByVal oSurroundGlass As Glass, ByRef JoineryType As JoineryInfo) As Boolean
        Dim DW As Single = Grilleapp.BarThickness / 2
        Dim vR As Boolean = True
        If vR And Not IsNothing(oSpacerGlass) Then
            If JoineryType.InternalBarThickness > 0.0 Then DW = JoineryType.InternalBarThickness / 2
            vR = ValidateCornerGothic(barCenterX, BarCenterY, BarRadius - DW, CheckStart, oSpacerGlass)
        End If
        Return vR
    End Function


    ''' <summary>
    ''' Tests whether a full circle of the given radius around the bar centre cuts a vertical edge
    ''' of the daylight opening. CheckStart picks the left edge (DOStartX), otherwise the right edge
    ''' (DOStartX + DOWidth). The result stays False when no glass is given.
    ''' </summary>
    Private Function ValidateCornerGothic(ByVal barCenterX As Single, ByVal BarCenterY As Single, _
                                          ByVal BarRadius As Single, ByVal CheckStart As Boolean, _
                                          ByVal oGlass As Glass) As Boolean
        Dim vR As Boolean
        Dim oLine As LineSegment
        Dim oRS As RadiusSegment
        Dim Lp1 As Point
        Dim Lp2 As Point
        If Not IsNothing(oGlass) Then
            If CheckStart Then
                'check the start point
                oLine = New LineSegment(oGlass.DOStartX, oGlass.DOStartY, oGlass.DOStartX, oGlass.DOStartY + oGlass.DOHeight)
                oRS = New RadiusSegment(BarRadius, barCenterX, BarCenterY, 0, PI * 2)
                ' GetLineRadiusConnectionPoints fills Lp1 and Lp2 by reference. The check passes
                ' only when neither is Nothing.
                GetLineRadiusConnectionPoints(oLine, oRS, Lp1, Lp2)
                If Not IsNothing(Lp1) And Not IsNothing(Lp2) Then
                    vR = True
                End If
            Else
                'check the end point
                oLine = New LineSegment(oGlass.DOStartX + oGlass.DOWidth, oGlass.DOStartY, oGlass.DOStartX + oGlass.DOWidth, oGlass.DOStartY + oGlass.DOHeight)
                oRS = New RadiusSegment(BarRadius, barCenterX, BarCenterY, 0, PI * 2)
                GetLineRadiusConnectionPoints(oLine, oRS, Lp1, Lp2)
                If Not IsNothing(Lp1) And Not IsNothing(Lp2) Then
                    vR = True
                End If
            End If
        End If
        Return vR
    End Function
    ''' <summary>
    ''' True when any of the interior, exterior or internal layers has a surround.
    ''' </summary>
    Private Function UnitHasSurround(ByRef JoineryI As JoineryInfo) As Boolean
        Dim vR As Boolean
        If JoineryI.InteriorGrilles.SurroundSettings.HasSurround Then vR = True
        If JoineryI.ExteriorGrilles.SurroundSettings.HasSurround Then vR = True
        If JoineryI.InternalGrilles.SurroundSettings.HasSurround Then vR = True
        Return vR
    End Function

#Region "Sync Through Layers"
    ' this code will sync the old starting and ending point data
    ' so the old patterns that have not been converted will work
    ' with the new code.
    Private Sub SyncLayerSettings(ByRef CustomerJoinery As JoineryInfo)
        ' Migration from the older internal fields runs only while the internal layer has no bar
        ' thickness and no coping offsets. The parentheses group the Or, and VB's And binds
        ' tighter than Or, so head, side and sill all unset count as one alternative.
        If CustomerJoinery.InternalGrilles.BarThickness <= 0.0 And _
            (CustomerJoinery.InternalGrilles.CopingOffset <= 0.0 Or _
             CustomerJoinery.InternalGrilles.CopingOffsetHead <= 0.0 And _
             CustomerJoinery.InternalGrilles.CopingOffsetSide <= 0.0 And _
             CustomerJoinery.InternalGrilles.CopingOffsetSill <= 0.0) Then

            ' Thickness is copied only when the older value is positive. The draw-to-cut-length
            ' flag is copied from the older field in every case.
            If CustomerJoinery.InternalBarThickness > 0.0 Then CustomerJoinery.InternalGrilles.BarThickness = CustomerJoinery.InternalBarThickness
            CustomerJoinery.InternalGrilles.DrawToCutLength = CustomerJoinery.InternalDrawn2InsideSpacer

            If CustomerJoinery.InternalInsideSpacerOffset > 0.0 Then
                CustomerJoinery.InternalGrilles.CopingOffset = CustomerJoinery.InternalInsideSpacerOffset
                ' Same head/sill/side fan-out rule as the interior layer in
                ' GetJoineryTypeForPattern.
                If CustomerJoinery.InternalGrilles.CopingOffset <> 0.0 And _
                    CustomerJoinery.InternalGrilles.CopingOffsetHead = 0.0 And _
                    CustomerJoinery.InternalGrilles.CopingOffsetSill = 0.0 And _
                    CustomerJoinery.InternalGrilles.CopingOffsetSide = 0.0 Then
                    CustomerJoinery.InternalGrilles.CopingOffsetHead = CustomerJoinery.InternalGrilles.CopingOffset
                    CustomerJoinery.InternalGrilles.CopingOffsetSill = CustomerJoinery.InternalGrilles.CopingOffset
                    CustomerJoinery.InternalGrilles.CopingOffsetSide = CustomerJoinery.InternalGrilles.CopingOffset
                End If
            End If
            ' Older start-point values map one to one. Any other value leaves CopingStartPoint as
            ' it was.
            Select Case CustomerJoinery.InternalSpacerOffsetPoint
                Case InternalStartPointEnum.Daylight_Opening
                    CustomerJoinery.InternalGrilles.CopingStartPoint = DivisionStartPointEnum.Daylight_Opening
                Case InternalStartPointEnum.Glass
                    CustomerJoinery.InternalGrilles.CopingStartPoint = DivisionStartPointEnum.Glass
            End Select
            If CustomerJoinery.InternalBarThickness_Checkrail > 0.0 Then
                CustomerJoinery.InternalGrilles.CheckRailBarThickness = CustomerJoinery.InternalBarThickness_Checkrail
            End If

        End If

        ' Outside the migration block: top-level surround settings overwrite the interior layer's
        ' surround whenever HasSurround is set.
        If CustomerJoinery.SurroundSettings.HasSurround Then
            CustomerJoinery.InteriorGrilles.SurroundSettings = CustomerJoinery.SurroundSettings
        End If

    End Sub
#End Region

#Region "Grille Bar -- Line"
    ''' <summary>
    ''' Builds a straight bar through a point at an angle, then layers in segments from other glass.
    ''' Surround glass may replace the main segments, spacer glass the internal segments, and the
    ''' exterior layer supplies the airspace segments. Type and draw points stay those from the main
    ''' glass.
    ''' </summary>
    Public Overloads Function GetLineGrilleBar(ByVal xPoint As Single, _
                                               ByVal yPoint As Single, _
                                               ByVal angle As Single, _
                                               ByVal BarThickness As Single, _
                                               ByVal oGlass As Glass, _
                                               ByVal oSurroundGlass As Glass, _
                                               ByVal oSpacerGlass As Glass, _
                                               ByRef JoineryType As JoineryInfo) As GrilleBar

        Dim gBar As GrilleBar
        Dim gR As GrilleBar
        Dim IB As Single = -1.0

        ' IB is the internal bar thickness, or -1 when unset. A bar whose thickness matches the
        ' checkrail thickness within 0.0001 uses the checkrail internal thickness instead.
        ' Example: checkrail 1.25, bar 1.25, checkrail internal 0.75 gives IB 0.75; a 1.0 bar gets
        ' the plain internal thickness.
        If JoineryType.InternalGrilles.BarThickness > 0.0 Then
            IB = JoineryType.InternalGrilles.BarThickness
            If JoineryType.HasCheckrail And Math.Abs(BarThickness - _
                JoineryType.CheckrailThickness) < 0.0001 And _
                JoineryType.InternalGrilles.CheckRailBarThickness > 0.0 Then
                IB = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If


        If IB > 0.0 Then
            gBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, IB)
        Else
            gBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
        End If

        ' Surround segments replace the main list only when the surround glass yields at least
        ' one.
        If Not IsNothing(oSurroundGlass) Then
            gR = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
            If gR.GrilleBarSegments.Count > 0 Then
                gBar.GrilleBarSegments = gR.GrilleBarSegments
            End If
            gR = Nothing
        End If

        ' Internal segments come from the spacer glass only when an internal thickness is set,
        ' drawing to cut length is on and a spacer glass exists. Otherwise they stay as the
        ' main-glass call produced them.
        If IB > 0.0 And JoineryType.InternalGrilles.DrawToCutLength And Not IsNothing(oSpacerGlass) Then
            gR = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, IB)
            If gR.GrilleBarSegmentsInternal.Count > 0 Then
                gBar.GrilleBarSegmentsInternal = gR.GrilleBarSegmentsInternal
            End If
            gR = Nothing
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            ' Exterior bars use the exterior layer's own glass when drawing to cut length and that
            ' glass is set, otherwise the main glass. Either way, their main segments are stored
            ' as the airspace list.
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                gR = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                gR = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            End If

            If gR.GrilleBarSegments.Count > 0 Then
                gBar.GrilleBarSegmentsAirSpace = gR.GrilleBarSegments
            End If
        End If

        Return gBar
    End Function
    ''' <summary>
    ''' Same layering as the other overload, for a bar that starts or ends against TouchObj. Each
    ''' layer can be cut against the matching segment list of the touched bar, and the touch flags
    ''' and bar type are set afterward.
    ''' </summary>
    Public Overloads Function GetLineGrilleBar(ByVal xPoint As Single, _
                                               ByVal yPoint As Single, _
                                               ByVal angle As Single, _
                                               ByVal BarThickness As Single, _
                                               ByVal startTouch As Boolean, _
                                               ByVal TouchObj As Object, _
                                               ByVal oGlass As Glass, _
                                               ByVal oSurroundGlass As Glass, _
                                               ByVal oSpacerGlass As Glass, _
                                               ByRef JoineryType As JoineryInfo) As GrilleBar

        Dim gBar As GrilleBar
        Dim gR As GrilleBar
        Dim IB As Single = -1.0

        If JoineryType.InternalGrilles.BarThickness > 0.0 Then
            IB = JoineryType.InternalGrilles.BarThickness
            If JoineryType.HasCheckrail And Math.Abs(BarThickness - _
                JoineryType.CheckrailThickness) < 0.0001 And _
                JoineryType.InternalGrilles.CheckRailBarThickness > 0.0 Then
                IB = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If

        If IB > 0.0 Then
            ' The first call trims against TouchObj as given. If TouchObj is a GrilleBar, a clone
            ' with its internal segments in place of its main ones replaces that result, so the
            ' internal bar stops at the touched bar's internal profile.
            gBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, IB)
            Dim b As New GrilleBar
            Try
                b = (CType(TouchObj, GrilleBar)).CloneMe
                b.GrilleBarSegments = (CType(TouchObj, GrilleBar)).GrilleBarSegmentsInternal
            Catch
                ' TouchObj of another type fails the cast, and Nothing fails at CloneMe. Either
                ' exception leaves b as Nothing and keeps the first result.
                b = Nothing
            End Try

            If Not IsNothing(b) Then
                gBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, b, IB)
            End If
        Else
            gBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
        End If

        ' Exactly one of StartTouch and EndTouch is set, following startTouch.
        If startTouch Then
            gBar.StartTouch = True
            gBar.EndTouch = False
        Else
            gBar.StartTouch = False
            gBar.EndTouch = True
        End If

        ' A bar typed Vertical or Horizontal whose draw points are not aligned within 0.0001 is
        ' reclassified from its angle. VB's And binds tighter than Or, so each line forms one
        ' type-and-offset pair.
        If gBar.GrilleBarType = GrilleBarTypes.Vertical And Math.Abs(gBar.DrawStartX - gBar.DrawEndX) > 0.0001 Or _
           gBar.GrilleBarType = GrilleBarTypes.Horizontal And Math.Abs(gBar.DrawStartY - gBar.DrawEndY) > 0.0001 Then
            Dim xError As Single = 0.017453292
            ' Angles are read in radians over 0 to 2π. Near 0, π or 2π gives Horizontal, near π/2
            ' or 3π/2 gives Vertical, and anything else, including values outside that range,
            ' gives CheckRail. Example: 0.01 gives Horizontal and 0.8 gives CheckRail.
            If angle >= 0 And angle < xError Or _
               angle < PI + xError And angle > PI - xError Or _
               angle > (PI * 2) - xError And angle <= PI * 2 Then
                gBar.GrilleBarType = GrilleBarTypes.Horizontal
            ElseIf angle > ((PI / 2) - xError) And angle < ((PI / 2) + xError) Or _
                   angle < ((PI * 3) / 2) + xError And angle > ((PI * 3) / 2) - xError Then
                gBar.GrilleBarType = GrilleBarTypes.Vertical
            Else
                gBar.GrilleBarType = GrilleBarTypes.CheckRail
            End If
        End If

        ' The surround layer is trimmed against the original TouchObj, with no segment swap.
        If Not IsNothing(oSurroundGlass) Then
            gR = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
            If gR.GrilleBarSegments.Count > 0 Then
                gBar.GrilleBarSegments = gR.GrilleBarSegments
            End If
        End If

        ' The spacer layer uses the same internal-segment swap as the main layer, so both internal
        ' results stop at the touched bar's internal profile.
        If IB > 0.0 And JoineryType.InternalGrilles.DrawToCutLength And Not IsNothing(oSpacerGlass) Then
            gR = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, IB)
            Dim b As New GrilleBar
            Try
                b = (CType(TouchObj, GrilleBar)).CloneMe
                b.GrilleBarSegments = (CType(TouchObj, GrilleBar)).GrilleBarSegmentsInternal
            Catch
                b = Nothing
            End Try

            If Not IsNothing(b) Then
                gR = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, b, IB)
            End If

            If gR.GrilleBarSegmentsInternal.Count > 0 Then
                gBar.GrilleBarSegmentsInternal = gR.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                ' With the exterior layer's own glass, trimming is against a clone carrying the
                ' touched bar's airspace segments. The main-glass branch trims against the
                ' original TouchObj.
                gR = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)
                Dim b As New GrilleBar
                Try
                    b = (CType(TouchObj, GrilleBar)).CloneMe
                    b.GrilleBarSegments = (CType(TouchObj, GrilleBar)).GrilleBarSegmentsAirSpace
                Catch
                    b = Nothing
                End Try

                If Not IsNothing(b) Then
                    gR = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, b)
                End If
            Else
                gR = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)
            End If

            If gR.GrilleBarSegments.Count > 0 Then
                gBar.GrilleBarSegmentsAirSpace = gR.GrilleBarSegments
            End If
        End If

        Return gBar
    End Function
#End Region

End Class
