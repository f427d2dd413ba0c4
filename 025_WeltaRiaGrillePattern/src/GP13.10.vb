' Private helpers for the GP13 grille pattern. Validate_Questions keeps each glass's question set
' in step with the pattern's own questions, snapshotting and restoring answers whenever the two
' differ. CalcNumLites counts lites from the horizontal radius bars inside the DO area and writes
' the counts into hidden, locked glass questions. GetSprBarYLoc derives a height from the glass
' shape, frame dimensions and joinery offsets. GetLineRadiusConnection and CheckforDuplicate are
' geometry helpers that work on plain coordinates and bar lists. Validate_Questions must run
' before any code that reads the Specify, Changed or Gothic Radius questions on a glass.
Imports System.Math
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.WindowClassLibrary
Imports WeltaRia

Partial Public Class GP13
    Inherits clsGrillePattern

#Region " Variables "

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Reports whether any bar in PrevGBlist starts at CheckValue on the chosen axis ("X" or "Y",
    ''' in any case). Values are rounded to 6 and then 5 decimals, so 1.000004 and 1.0 count as
    ''' equal. A Nothing list returns Nothing, which a Boolean function turns into False.
    ''' </summary>
    Private Function CheckforDuplicate(ByVal PrevGBlist As GrilleBarList, ByVal CheckValue As Single, ByVal CheckAxis As String) As Boolean

        Dim GB As GrilleBar
        Dim Value As Single
        Dim GBValue As Single

        'Initalize variables
        If IsNothing(PrevGBlist) Then Return Nothing

        Dim Dup As Boolean = False

        For Each GB In PrevGBlist
            ' With any axis text other than X or Y, Value and GBValue keep their earlier contents.
            ' On the first bar both are 0, so every bar compares equal.
            Select Case UCase(CheckAxis)
                Case "X"
                    Value = CheckValue
                    GBValue = GB.DrawStartX
                Case "Y"
                    Value = CheckValue
                    GBValue = GB.DrawStartY
            End Select
            If System.Math.Round(System.Math.Round(Value, 6), 5) = System.Math.Round(System.Math.Round(GBValue, 6), 5) Then
                Dup = True
                Exit For
            End If
        Next

        Return Dup

    End Function

    ''' <summary>
    ''' Passes a copy of PrevGBList through CustomizePreviousBars and returns the customized list.
    ''' When that result is Nothing or empty, the original PrevGBList comes back unchanged.
    ''' PrevGBList must not be Nothing, because its Count is read first.
    ''' </summary>
    Private Function GetCustomPreviousBars(ByVal oglass As Glass, ByVal PrevGBList As GrilleBarList, ByRef JoineryI As JoineryInfo) As GrilleBarList

        Dim FinalPrevBars As New GrilleBarList
        Dim CustPrevBars As New GrilleBarList
        Dim GBList As New GrilleBarList

        If PrevGBList.Count > 0 Then
            ' CustomizePreviousBars gets a new list holding the same bars, so changes it makes to
            ' the list itself do not reach PrevGBList.
            GBList.AddRange(PrevGBList)
            CustPrevBars = CustomizePreviousBars(oglass, window, GBList, JoineryI)

            ' if CustPrevBars comes back NULL, use PrevGBList
            If (Not IsNothing(CustPrevBars)) AndAlso (CustPrevBars.Count > 0) Then
                FinalPrevBars = CustPrevBars
            End If
        End If
        ' FinalPrevBars is only ever the new empty list or a non-empty customized list, so this
        ' fallback covers both the no-input case and the empty-result case.
        If IsNothing(FinalPrevBars) Or FinalPrevBars.Count = 0 Then FinalPrevBars = PrevGBList
        Return FinalPrevBars

    End Function

    ''' <summary>
    ''' Returns a height measured up from window.StartY, held in ShortFrameSide. It first finds
    ''' where the upper shaped part starts (WindowHeight), then checks whether the radius bars leave
    ''' enough room. If they do not, the height is lowered to where the lower lites end when the DO
    ''' height is shared out.
    ''' </summary>
    Private Function GetSprBarYLoc(ByVal oGlass As Glass, ByVal oWindow As AWindow, ByRef joineryI As JoineryInfo, ByVal numhigh As Single) As Single
        Dim FacingType As FacingTypes
        Dim WindowType As WindowTypes


        GetGlassShape(oGlass, WindowType, FacingType)
        Dim Offset As Single = joineryI.LightSpeedHeightOffset

        Dim RadHeight As Single
        Dim DOHeight As Single
        Dim DOWidth As Single

        Dim DOStartX As Single
        Dim RadiusLeft As Single

        Dim WindowHeight As Single
        Dim StartY As Single

        Dim TempSeg As ISegment
        Dim Line As LineSegment

        Dim EyeBrow As Single
        Dim SingleLineToCut As LineSegment

        Dim Radius As Single
        Dim NumRad As Single
        Dim RadiusSpacing As Single
        Dim MinRadSpacing As Single
        Dim RadiusHeight As Single

        Dim LiteHigh As Single

        Dim ShortFrameSide As Single = 0
        Dim WindowOffsetX As Single = joineryI.LightSpeedWidthOffset

        ' StartY is the top edge of the DO area. The Frame Radius dimension is moved by the same
        ' amount, measured from the window's height.
        StartY = oGlass.DOStartY + oGlass.DOHeight

        GetDOWidth(oGlass, oWindow, DOStartX, DOWidth, joineryI)
        GetDOHeight(oGlass, oWindow, RadHeight, DOHeight, joineryI)

        If Not window.Dimensions.Item("Frame Radius") Is Nothing Then
            Radius = window.Dimensions.Item("Frame Radius").Value - window.Height + StartY
        End If

        If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "Yes" AndAlso Not window.Dimensions.Item("Frame Short Side") Is Nothing Then
            ShortFrameSide = window.Dimensions.Item("Frame Short Side").Value
        End If
        '****For bottom gothic methods calcualte the barspacing from the radius and seegas
        '****For bottom square methods: calcualte .implicit barspacing of radius bars following the vertical bars

        'Calculate the barspacing with the total # of bars 1) vert 2) rad 3) hor
        LiteHigh = numhigh


        ' For gothic shapes the radius and the shortest vertical edge come from the glass outline.
        ' The DO segments are used by default, and the glass segments are used when division
        ' starts at the glass.
        Select Case oGlass.GlassShape
            Case WindowTypes.Gothic, WindowTypes.GothicSash
                Dim Shape As baseGrilleStructure
                Dim Segments As SegmentList
                Segments = oGlass.DOSegments
                If joineryI.DivisionStartPoint = DivisionStartPointEnum.Glass Then
                    Segments = oGlass.GlassSegments
                End If


                Select Case oGlass.GlassShape
                    ' For plain Gothic glass, a cut-length structure is filled with the joinery
                    ' offsets and passed to GetCutLengthGlass. If that supplies a Glass, that
                    ' glass's DO segments replace the segment list.
                    Case WindowTypes.Gothic
                        Shape.DrawToCutLength = True
                        Shape.DrawGrilleBars = True
                        Shape.BarThickness = 0.5
                        Shape.CopingStartPoint = DivisionStartPointEnum.Glass
                        Shape.CopingOffsetHead = joineryI.LightSpeedHeightOffset
                        Shape.CopingOffsetSill = joineryI.LightSpeedHeightOffset
                        Shape.CopingOffsetSide = joineryI.LightSpeedWidthOffset
                        GetCutLengthGlass(oGlass, Shape)

                        If Not IsNothing(Shape.Glass) Then
                            Segments = Shape.Glass.DOSegments
                        End If
                End Select

                For Each TempSeg In Segments
                    Select Case TempSeg.SegmentType
                        Case SegmentTypes.Radius
                            Radius = CType(TempSeg, RadiusSegment).Radius
                        Case SegmentTypes.Line
                            Line = TempSeg
                            ' A line counts as vertical when its angle, rounded to 4 and then 3
                            ' decimals, matches π/2 or 3π/2. This absorbs small floating-point
                            ' differences in the segment ends.
                            If System.Math.Round(System.Math.Round(GetAngle(Line), 4), 3) = System.Math.Round(System.Math.Round((0.5 * PI), 4), 3) Or System.Math.Round(System.Math.Round(GetAngle(Line), 4), 3) = System.Math.Round(System.Math.Round(1.5 * PI, 4), 3) Then
                                If IsNothing(SingleLineToCut) Then
                                    SingleLineToCut = Line
                                End If

                                ' Among the vertical edges, the shortest one is kept. Its end Y
                                ' later sets the gothic WindowHeight.
                                If Line.Length < SingleLineToCut.Length Then
                                    SingleLineToCut = Line
                                End If
                            End If
                    End Select
                Next

                If Radius = 0 And oGlass.GlassShape = WindowTypes.Rectangle Then
                    Radius = (DOWidth / 2) + Offset
                End If
        End Select

        Dim XA As Single
        Dim YA As Single
        ' The XA/YA frame dimensions are used first, with X-Axis/Y-Axis as the fallback. If
        ' neither is present, both stay 0. Only the GothicSash formula uses them.
        If Not oWindow.Dimensions.Item("Frame XA") Is Nothing Then
            XA = oWindow.Dimensions.Item("Frame XA").Value
            YA = oWindow.Dimensions.Item("Frame YA").Value
        ElseIf Not oWindow.Dimensions.Item("Frame X-Axis") Is Nothing Then
            XA = oWindow.Dimensions.Item("Frame X-Axis").Value
            YA = oWindow.Dimensions.Item("Frame Y-Axis").Value
        End If

        Select Case oGlass.GlassShape
            Case WindowTypes.Gothic
                ' The height of the arc at half the DO width is moved by the arc centre's offset,
                ' then the bar thickness is taken off. Example: Radius−Offset = 10 and DOWidth =
                ' 12 give √(100−36) = 8. RadHeight+DOHeight = 14 adds 4, which makes 12. With a
                ' bar of 0.5 the result is 11.5.
                WindowHeight = Sqrt((Radius - Offset) ^ 2 - (DOWidth / 2) ^ 2) - (Radius - Offset - (RadHeight + DOHeight)) - Grilleapp.BarThickness
                ' When a vertical side edge was found, its end Y replaces the arc formula.
                If Not IsNothing(SingleLineToCut) Then WindowHeight = SingleLineToCut.EndY - Grilleapp.BarThickness
            Case WindowTypes.Round
                WindowHeight = window.StartY + ShortFrameSide
            Case WindowTypes.GothicSash
                ' For a sash, the arc height is taken at the horizontal distance set by the window
                ' width, the XA axis and the DO's X offset inside the window. It is then shifted
                ' by YA and reduced by one bar thickness.
                WindowHeight = (window.StartY + Sqrt((Radius - Offset) ^ 2 - (window.Width + XA - (DOStartX - window.StartX)) ^ 2) - YA) - Grilleapp.BarThickness
            Case WindowTypes.Rectangle
                WindowHeight = RadHeight + DOHeight + window.StartY
        End Select

        ' The height becomes relative to window.StartY. Shapes other than Round and RoundSash add
        ' half a bar so the value lands on the bar centreline.
        Select Case oGlass.GlassShape
            Case WindowTypes.Round, WindowTypes.RoundSash
                ShortFrameSide = WindowHeight - window.StartY
            Case Else
                ShortFrameSide = WindowHeight + Grilleapp.BarThickness / 2 - window.StartY
        End Select

        RadiusHeight = RadHeight
        ' This is the even height of each lower lite once the bars between lites are removed.
        ' Example: WindowHeight 20, RadHeight 4, LiteHigh 3 and bar 0.5 give (20−4−1)/3 = 5. If
        ' LiteHigh is 0, Single division gives Infinity or NaN rather than an exception.
        MinRadSpacing = (WindowHeight - RadiusHeight - ((LiteHigh - 1) * Grilleapp.BarThickness)) / LiteHigh

        ' WindowType comes from GetGlassShape, not from oGlass.GlassShape. Shapes outside these
        ' cases leave RadiusSpacing at 0.
        Select Case WindowType
            Case WindowTypes.Gothic, WindowTypes.GothicSash
                RadiusSpacing = joineryI.EyebrowMultiplier
            Case WindowTypes.Round, WindowTypes.RoundSash
                RadiusSpacing = joineryI.EyebrowMultiplier
        End Select

        Select Case WindowType
            Case WindowTypes.Gothic, WindowTypes.GothicSash, WindowTypes.Round
                NumRad = CInt(oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue)
                ' This is the gap left for each radius bar: the height from WindowHeight up to the
                ' top of the DO, less one bar plus one bar per radius bar, split into NumRad+1
                ' equal spaces.
                RadiusLeft = ((window.StartY + RadHeight + DOHeight) - WindowHeight - Grilleapp.BarThickness - (Grilleapp.BarThickness * NumRad)) / (NumRad + 1)

                ' This branch runs when a lite height scaled by EyebrowMultiplier would not fit in
                ' a radius gap. The whole DO height is then shared out: each lite gets one unit,
                ' and each of the NumRad+1 radius gaps gets RadiusSpacing units.
                If (MinRadSpacing * RadiusSpacing) > RadiusLeft Then
                    WindowHeight = RadHeight + DOHeight
                    ' Example: DOHeight 30, NumRad 2, LiteHigh 3, bar 0.5 and RadiusSpacing 1 give
                    ' (30−2.5)/(3+3) ≈ 4.583 per unit.
                    MinRadSpacing = (DOHeight - ((NumRad + LiteHigh) * Grilleapp.BarThickness)) / (LiteHigh + ((NumRad + 1) * RadiusSpacing))
                    ' This is the centreline height of the bar above the lower lites: RadHeight,
                    ' plus the lite heights, plus the bars between them, plus half a bar, relative
                    ' to window.StartY. It replaces the earlier result only when it is lower.
                    EyeBrow = RadHeight + (MinRadSpacing * LiteHigh) + (Grilleapp.BarThickness * (LiteHigh - 1)) + (Grilleapp.BarThickness / 2) - window.StartY
                    If EyeBrow < ShortFrameSide Then
                        ShortFrameSide = EyeBrow
                    End If
                End If
        End Select
        Return ShortFrameSide

    End Function

    ''' <summary>
    ''' When ReDimNum is 0, the array becomes a fresh one-element array and its old values are
    ''' dropped. Otherwise its upper bound becomes ReDimNum and existing elements are kept, which
    ''' truncates them if the array shrinks.
    ''' </summary>
    Private Sub ResetArray(ByRef TempArray As Double(), ByVal ReDimNum As Integer)

        If ReDimNum = 0 Then
            ReDim TempArray(0)
        Else
            ReDim Preserve TempArray(ReDimNum)
        End If

    End Sub

    ''' <summary>
    ''' Adds the hidden helper questions the pattern relies on. Any glass whose question set differs
    ''' from the pattern's is then rebuilt from a clone of the pattern questions, with its previous
    ''' answers carried over by backend name.
    ''' </summary>
    Private Sub Validate_Questions()

        Dim x As Integer
        Dim i As Integer
        Dim BarType As String

        ' The engine steps are set up once, on the first call, when none exist yet.
        If Not grilleEngine Is Nothing AndAlso grilleEngine.Steps.Count = 0 Then
            grilleEngine.SetupSteps()
        End If

        Dim FoundMatch As Boolean
        Dim oAnswer As Answer
        Dim oGlass As Glass
        Dim oQ As Question

        ' A hidden list question, "Standard", is added with the answers Yes and No. Its
        ' StringValue matches its backend name, so callers can test the string directly.
        If Questions.Item("Standard") Is Nothing Then
            oQ = New Question
            oQ.BackendName = "Standard"
            oQ.DisplayName = oQ.BackendName
            oQ.QuestionType = QuestionTypes.List
            oQ.Visible = False

            oAnswer = New Answer
            oAnswer.BackendName = "Yes"
            oAnswer.DisplayName = oAnswer.BackendName
            oAnswer.StringValue = oAnswer.BackendName
            oQ.Answers.Add(oAnswer)

            oAnswer = New Answer
            oAnswer.BackendName = "No"
            oAnswer.DisplayName = oAnswer.BackendName
            oAnswer.StringValue = oAnswer.BackendName
            oQ.Answers.Add(oAnswer)

            Questions.Add(oQ)
        End If

        'Create Standard additional answer
        For x = 0 To 1
            If x = 0 Then
                BarType = "Vertical"
            Else
                BarType = "Horizontal"
            End If

            ' Both the Vertical and the Horizontal questions are numbered from 1 to the answer
            ' count of "Number Wide", so that question must exist. Questions already present are
            ' left as they are, so repeated calls add nothing.
            For i = 1 To Questions.Item("Number Wide").Answers.Count
                'Standard Specify Lite Width/Height Questions
                If Questions.Item(BarType & " Specify " & i) Is Nothing Then
                    oQ = New Question
                    oQ.BackendName = BarType & " Specify " & i
                    oQ.DisplayName = BarType & " Specify " & i
                    oQ.QuestionType = QuestionTypes.Measurement
                    oQ.Visible = False
                    Questions.Add(oQ)
                End If

                'Standard Changed Bar Width/Height Questions
                If Questions.Item(BarType & " Changed " & i) Is Nothing Then
                    oQ = New Question
                    oQ.BackendName = BarType & " Changed " & i
                    oQ.DisplayName = BarType & " Changed " & i
                    oQ.QuestionType = QuestionTypes.String
                    oQ.Visible = False
                    Questions.Add(oQ)
                End If
            Next
        Next

        If Questions.Item("Gothic Radius") Is Nothing Then
            oQ = New Question
            oQ.BackendName = "Gothic Radius"
            oQ.DisplayName = "Gothic Radius"
            oQ.QuestionType = QuestionTypes.Measurement
            oQ.Visible = False

            Questions.Add(oQ)
        End If

        For Each oGlass In glass

            ' Here FoundMatch means a difference was found. Any of four differences marks the
            ' glass for rebuilding: a different question count, a pattern question missing on the
            ' glass, a different answer count, or an answer name missing.
            FoundMatch = False
            If oGlass.Questions.Count <> Questions.Count Then
                FoundMatch = True
            Else
                For Each oQ In Questions
                    If oGlass.Questions.Item(oQ.BackendName) Is Nothing Then
                        FoundMatch = True
                        Exit For
                    Else
                        If oQ.Answers.Count <> oGlass.Questions.Item(oQ.BackendName).Answers.Count Then
                            FoundMatch = True
                            Exit For
                        Else
                            For Each oAnswer In oQ.Answers
                                If oGlass.Questions.Item(oQ.BackendName).Answers.Item(oAnswer.BackendName) Is Nothing Then
                                    FoundMatch = True
                                    Exit For
                                End If
                            Next

                            If FoundMatch = True Then
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If

            If FoundMatch = True Then
                Dim QuestionName() As String
                Dim QuestionValue() As String

                ' Index 0 stays empty because each entry is appended after growing the arrays. The
                ' restore loop skips that entry through its length check.
                ReDim QuestionName(0)
                ReDim QuestionValue(0)

                'Save previous question values
                For Each oQ In oGlass.Questions
                    ReDim Preserve QuestionName(UBound(QuestionName) + 1)
                    ReDim Preserve QuestionValue(UBound(QuestionValue) + 1)

                    QuestionName(UBound(QuestionName)) = oQ.BackendName
                    ' Values are saved as text by question type. Measurements are stored as their
                    ' float value, string questions as their text, and list questions as the
                    ' chosen answer's backend name, or nothing if no answer is chosen.
                    Select Case oQ.QuestionType
                        Case QuestionTypes.Measurement
                            QuestionValue(UBound(QuestionValue)) = CStr(oQ.CurrentFloatValue)
                        Case QuestionTypes.String
                            QuestionValue(UBound(QuestionValue)) = oQ.CurrentStringValue
                        Case Else
                            If Not oQ.CurrentAnswer Is Nothing Then
                                QuestionValue(UBound(QuestionValue)) = oQ.CurrentAnswer.BackendName
                            End If
                    End Select
                Next oQ


                ' The glass gets its own clone of the pattern questions. If its shape has no
                ' value, it takes the window type.
                oGlass.Questions = Me.Questions.Clone
                If oGlass.GlassShape = WindowTypes.NoValue Then oGlass.GlassShape = window.WindowType

                'Set previous question values
                For i = 0 To UBound(QuestionName)
                    ' A saved value is restored only when the same name still exists on the glass.
                    ' Measurements must still parse as numbers, and list answers must still exist
                    ' by backend name. Anything else keeps the clone's default.
                    If Len(QuestionName(i)) > 0 And Len(QuestionValue(i)) > 0 Then
                        If Not oGlass.Questions.Item(QuestionName(i)) Is Nothing Then
                            Select Case oGlass.Questions.Item(QuestionName(i)).QuestionType
                                Case QuestionTypes.Measurement
                                    If IsNumeric(QuestionValue(i)) Then
                                        oGlass.Questions.Item(QuestionName(i)).CurrentFloatValue = CSng(QuestionValue(i))
                                    End If
                                Case QuestionTypes.String
                                    oGlass.Questions.Item(QuestionName(i)).CurrentStringValue = QuestionValue(i)
                                Case Else
                                    If oGlass.Questions.Item(QuestionName(i)).Answers.Count > 0 Then
                                        If Not oGlass.Questions.Item(QuestionName(i)).Answers.Item(QuestionValue(i)) Is Nothing Then
                                            oGlass.Questions.Item(QuestionName(i)).CurrentAnswer = oGlass.Questions.Item(QuestionName(i)).Answers.Item(QuestionValue(i))
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                Next i
            End If
        Next oGlass
    End Sub

    ''' <summary>
    ''' If the current answer, matched by StringValue, is hidden, it is replaced with the first
    ''' visible answer. If no answer is visible, or the current answer is Nothing or not in the
    ''' list, nothing changes.
    ''' </summary>
    Private Sub ValidateCurrentAnswer(ByVal oQ As Question)

        For Each oAnswer As Answer In oQ.Answers
            If Not IsNothing(oQ.CurrentAnswer) AndAlso oQ.CurrentAnswer.StringValue = oAnswer.StringValue Then
                If oAnswer.Visible = True Then
                    Exit For
                Else
                    For Each oVisibleAnswer As Answer In oQ.Answers
                        If oVisibleAnswer.Visible = True Then
                            oQ.CurrentAnswer = oVisibleAnswer
                            Exit For
                        End If
                    Next oVisibleAnswer
                    Exit Sub
                End If
            End If
        Next oAnswer

    End Sub

    ''' <summary>
    ''' Counts gothic lites from crossings between horizontal radius bars inside the DO, and
    ''' rectangle lites from the Number Wide × Number High grid. It writes both counts and their sum
    ''' into hidden, locked questions.
    ''' </summary>
    Private Sub CalcNumLites(ByVal oGlass As Glass)
        Dim LiteHigh As Single
        Dim LiteWide As Single
        Dim NumHigh As Single
        Dim NumWide As Single


        Dim FacingType As FacingTypes
        Dim WindowType As WindowTypes


        GetGlassShape(oGlass, WindowType, FacingType)
        Dim DOGrilleBars As New GrilleBarList


        'Find the DO's left and bottom bar
        Dim BottomBar As GrilleBar
        Dim LeftBar As GrilleBar
        Dim XLoc As Single
        Dim YLoc As Single
        Dim oQ As Question
        oQ = oGlass.Questions.Item("Number Wide")
        If Not IsNothing(oQ) Then
            NumWide = CInt(oQ.CurrentFloatValue)

            'Isolate grillebars inside of the DO
            For Each BottomBar In GrilleBars
                If BottomBar.GrilleBarType = GrilleBarTypes.Horizontal Then
                    XLoc = BottomBar.DrawStartX + (BottomBar.DrawEndX - BottomBar.DrawStartX) / 2
                    YLoc = BottomBar.DrawStartY + (BottomBar.DrawEndY - BottomBar.DrawStartY) / 2
                    If XLoc > oGlass.DOStartX And _
                        XLoc < (oGlass.DOStartX + oGlass.DOWidth) And _
                        YLoc > oGlass.DOStartY And _
                        YLoc < (oGlass.DOStartY + oGlass.DOHeight) Then
                        DOGrilleBars.Add(BottomBar)
                    End If
                End If
            Next
            Dim TheBar As Integer = 0
            ' The base count is 2×NumWide−1 once any bar is inside the DO. For example, 3 wide
            ' gives 5. CornerGothicValid adds 2 more.
            If DOGrilleBars.Count > 0 Then NumHigh = (NumWide * 2) - 1

            If JoineryI.CornerGothicValid = True Then NumHigh = NumHigh + 2

            Dim BarCount() As Integer
            For Each BottomBar In DOGrilleBars
                ReDim Preserve BarCount(TheBar)

                Dim BottomBarSweepStart As Double
                Dim BottomBarSweepAngle As Double
                Dim BottomBarRadAngle As Double = 0
                Dim LeftBarSweepStart As Double
                Dim LeftBarSweepAngle As Double
                Dim Point As Point
                Dim TestBarLocation As Double = 0
                Dim BarLocation As Double = 0
                ' Each pair is checked from both sides, so one crossing between bars A and B adds
                ' 1 to both A's count and B's count.
                For Each LeftBar In DOGrilleBars
                    If Not BottomBar Is LeftBar AndAlso LeftBar.GrilleBarType = GrilleBarTypes.Horizontal Then
                        'Find the radius intersection
                        Point = Nothing
                        Point = GetRadiusRadiusConnection(BottomBar, LeftBar, oGlass)

                        If Not Point Is Nothing Then
                            'Find bar swept angles
                            GetStartSweepAngle(BottomBar, BottomBarSweepStart, BottomBarSweepAngle)
                            GetStartSweepAngle(LeftBar, LeftBarSweepStart, LeftBarSweepAngle)
                            ' This is the angle that one bar thickness covers at this bar's
                            ' radius. A start or sweep of exactly 0 is pushed out by it, so the
                            ' strict comparisons below can still pass.
                            BottomBarRadAngle = System.Math.Asin(Grilleapp.BarThickness / BottomBar.Radius)

                            If BottomBarSweepStart = 0 Then BottomBarSweepStart += BottomBarRadAngle
                            If BottomBarSweepAngle = 0 Then BottomBarSweepAngle += BottomBarRadAngle
                            If LeftBarSweepStart = 0 Then LeftBarSweepStart += BottomBarRadAngle
                            If LeftBarSweepAngle = 0 Then LeftBarSweepAngle += BottomBarRadAngle

                            'Find the angle between the centerline of the Grillebar's and the point on their radius intersections
                            TestBarLocation = GetAngle(BottomBar.CenterX, BottomBar.CenterY, Point.X, Point.Y)
                            BarLocation = GetAngle(LeftBar.CenterX, LeftBar.CenterY, Point.X, Point.Y)

                            ' A crossing is counted only when the intersection point is inside
                            ' both arcs' sweep ranges and inside both bars' X spans. It must also
                            ' be inside their Y spans, each shrunk by half a bar thickness at both
                            ' ends.
                            If TestBarLocation > BottomBarSweepStart And TestBarLocation < (BottomBarSweepStart + BottomBarSweepAngle) Then
                                If ((Point.X <= BottomBar.DrawStartX And Point.X >= BottomBar.DrawEndX) Or (Point.X <= BottomBar.DrawEndX And Point.X >= BottomBar.DrawStartX)) Then
                                    If ((Point.Y < BottomBar.DrawStartY - Grilleapp.BarThickness / 2 And Point.Y > BottomBar.DrawEndY + Grilleapp.BarThickness / 2) Or (Point.Y < BottomBar.DrawEndY - Grilleapp.BarThickness / 2 And Point.Y > BottomBar.DrawStartY + Grilleapp.BarThickness / 2)) Then
                                        If BarLocation > LeftBarSweepStart And BarLocation < (LeftBarSweepStart + LeftBarSweepAngle) Then
                                            If ((Point.X <= LeftBar.DrawStartX And Point.X >= LeftBar.DrawEndX) Or (Point.X <= LeftBar.DrawEndX And Point.X >= LeftBar.DrawStartX)) Then
                                                If ((Point.Y < LeftBar.DrawStartY - Grilleapp.BarThickness / 2 And Point.Y > LeftBar.DrawEndY + Grilleapp.BarThickness / 2) Or (Point.Y < LeftBar.DrawEndY - Grilleapp.BarThickness / 2 And Point.Y > LeftBar.DrawStartY + Grilleapp.BarThickness / 2)) Then
                                                    'Bars cross.
                                                    BarCount(TheBar) += 1
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If
                Next LeftBar

                TheBar += 1
            Next BottomBar

            Dim TotalBarCount As Integer

            ' On each pass, every bar with crossings left is counted and loses one crossing. An
            ' even total adds half of it to NumHigh, and the loop ends once no bar has any left.
            ' Example: counts {1,1} give total 2 and add 1, then stop. Counts {2,1,1} give 3 (odd,
            ' nothing added), then 1, then 0.
            Do
                TotalBarCount = 0
                If Not IsNothing(BarCount) Then
                    For TheBar = 0 To UBound(BarCount)
                        If BarCount(TheBar) >= 1 Then
                            TotalBarCount += 1
                            BarCount(TheBar) -= 1
                        End If
                    Next TheBar

                    If TotalBarCount Mod 2 = 0 Then
                        NumHigh += CInt(TotalBarCount / 2)
                    End If
                End If
            Loop Until TotalBarCount = 0
        End If

        'Find the number of rectangle lites that live in the lower rectanglular section
        Select Case WindowType
            ' Rectangle glass always counts a lower grid. Other shapes do so only when "Lower
            ' Rectangle Pattern" is Yes, which requires that question to exist. LiteWide holds the
            ' grid total: 3 wide × 2 high gives 6.
            Case WindowTypes.Rectangle
                oQ = oGlass.Questions.Item("Number High")
                If Not IsNothing(oQ) Then
                    LiteHigh = CInt(oQ.CurrentFloatValue)
                    LiteWide = NumWide * LiteHigh

                End If

            Case Else
                If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                    oQ = oGlass.Questions.Item("Number High")
                    If Not IsNothing(oQ) Then
                        LiteHigh = CInt(oQ.CurrentFloatValue)
                        LiteWide = NumWide * LiteHigh
                    End If
                End If

        End Select
        ' The counts are stored on the glass, then hidden and locked so the user cannot edit them.
        ' "Number of Lites" is the gothic count plus the rectangle count.
        oQ = oGlass.Questions.Item("Number of Gothic Lites")
        If Not IsNothing(oQ) Then
            oQ.CurrentFloatValue = NumHigh
            oQ.Visible = False
            oQ.Locked = True
        End If
        oQ = oGlass.Questions.Item("Number of Rectangle Lites")
        If Not IsNothing(oQ) Then
            oQ.CurrentFloatValue = LiteWide
            oQ.Visible = False
            oQ.Locked = True
        End If
        oQ = oGlass.Questions.Item("Number of Lites")
        If Not IsNothing(oQ) Then
            oQ.CurrentFloatValue = LiteWide + NumHigh
            oQ.Visible = False
            oQ.Locked = True
        End If

        ' In DebugMode the three count questions are shown again, but they stay locked.
        If DebugMode = True Then
            oQ = oGlass.Questions.Item("Number of Gothic Lites")
            If Not IsNothing(oQ) Then
                oQ.Visible = True
            End If
            oQ = oGlass.Questions.Item("Number of Rectangle Lites")
            If Not IsNothing(oQ) Then
                oQ.Visible = True
            End If
            oQ = oGlass.Questions.Item("Number of Lites")
            If Not IsNothing(oQ) Then
                oQ.Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends Text to the glass's "Pattern Limitations" string, with "::" as a separator. Nothing
    ''' happens if the glass has no such question.
    ''' </summary>
    Private Sub AddPatternLimitation(ByVal oGlass As Glass, ByVal Text As String)

        If Not oGlass.Questions.Item("Pattern Limitations") Is Nothing Then
            Dim oQ As Question
            oQ = oGlass.Questions.Item("Pattern Limitations")

            oQ.CurrentStringValue = oQ.CurrentStringValue & "::" & Text
        End If

    End Sub

    ''' <summary>
    ''' Walks from the line start in direction LinePA (radians) to where it meets the circle. The
    ''' triangle solved has its corners at the line start, the circle centre and the meeting point.
    ''' Side_b runs from the start to the centre, and Side_c is the radius.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByVal LineStartX As Double, _
                                ByVal LineStartY As Double, _
                                ByVal LinePA As Double, _
                                ByVal RadCenterX As Double, _
                                ByVal RadCenterY As Double, _
                                ByVal Radius As Double) As Double()
        'Returns Double(0)=X, Double(1)=Y

        Dim Side_a, Angle_B, Angle_C, Angle_A, Side_b, Side_c As Double
        Dim TempValue As Double
        Dim Point(1) As Double

        Side_c = Radius

        Side_b = Sqrt((LineStartX - RadCenterX) ^ 2 + (LineStartY - RadCenterY) ^ 2)

        ' TempValue is the direction from the line start toward the centre, in the range 0 to 2π.
        ' The cases for being level with, left of or right of the centre keep Atan's
        ' single-quadrant result in the right quadrant.
        If LineStartX = RadCenterX Then
            If LineStartY <= RadCenterY Then
                TempValue = 0.5 * PI
            Else
                TempValue = 1.5 * PI
            End If

        ElseIf LineStartX < RadCenterX Then
            If LineStartY <= RadCenterY Then
                TempValue = Atan(Abs((RadCenterY - LineStartY) / (RadCenterX - LineStartX)))
            Else
                TempValue = (2 * PI) - Atan(Abs((RadCenterY - LineStartY) / (RadCenterX - LineStartX)))
            End If
        Else
            If LineStartY <= RadCenterY Then
                TempValue = PI - Atan(Abs((RadCenterY - LineStartY) / (RadCenterX - LineStartX)))
            Else
                TempValue = PI + Atan(Abs((RadCenterY - LineStartY) / (RadCenterX - LineStartX)))
            End If
        End If

        ' Angle_A is the angle at the line start, between the line and the direction to the
        ' centre.
        Angle_A = Abs(TempValue - LinePA)

        ' A ratio beyond 1 either way means the line never reaches the circle. Angle_C is set to
        ' 0 rather than calling Asin, which would return NaN for it, and a point is still returned.
        If Abs((Side_b * Sin(Angle_A)) / Side_c) > 1 Then
            Angle_C = 0
        Else
            ' By the law of sines this is the angle at the meeting point. Asin returns the acute
            ' value, which fixes which of the two crossings is returned.
            Angle_C = Asin((Side_b * Sin(Angle_A)) / Side_c)
        End If

        Angle_B = PI - Angle_C - Angle_A

        ' The law of cosines at the centre gives the distance along the line. Example: start
        ' (0,0), centre (5,0), radius 3 and LinePA 0 give Angle_A = 0, Angle_C = 0 and Angle_B =
        ' π. Side_a is then √(25+9+30) = 8, so the point (8,0) is returned: the far crossing, not
        ' (2,0).
        Side_a = Sqrt(Side_b ^ 2 + Radius ^ 2 - (2 * Side_b * Radius * Cos(Angle_B)))

        Point(0) = LineStartX + (Side_a * Cos(LinePA))
        Point(1) = LineStartY + (Side_a * Sin(LinePA))

        Return Point
    End Function

#End Region

End Class
