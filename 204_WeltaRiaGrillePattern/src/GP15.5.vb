' Computes custom-specified grille bar centerline positions for one glass and returns them in
' three ByRef arrays: BarXCoords for vertical bars, BarYCoords for horizontal bars in the lower or
' rectangular part, and BarUpperYCoords for horizontal bars in the arched top. It first sizes the
' arrays from the lite counts and an arched-space count. For each direction it then checks the
' "Vertical Changed n" or "Horizontal Changed n" answers and sets the array to Nothing when none
' report a change, unless the joinery's TESTINGCustomSpecify flag is set. Positions come from the
' "Vertical Specify n" and "Horizontal Specify n" answers, read as offsets, running spacings,
' daylight gaps or symmetric hub widths depending on "Custom Specify Type". Each remaining array
' is sorted ascending at the end, so the order in which slots were filled does not reach the
' caller.
Option Explicit On
Imports System.Math

Imports WeltaRia.CommonLibrary
Imports WeltaRia.GrillePattern.enumGlassGroup
Imports WeltaRia.GrillePattern.Grilleapp


Partial Public Class GP15
    Inherits clsGrillePattern


    ''' <summary>
    ''' Fills the three arrays in place; an array that is never re-dimensioned or set to Nothing
    ''' keeps whatever the caller passed in, and a re-dimensioned slot that no branch writes stays
    ''' at zero.
    ''' </summary>
    Private Sub GetSpecifyCoordinates(ByVal oGlass As Glass, ByRef BarXCoords() As Single, ByRef BarYCoords() As Single, ByRef BarUpperYCoords() As Single)

        '*** VARIABLE DECLARATIONS
        Dim dHeight As Single                                      'Daylight opening height (in overall dimensions)
        Dim dWidth As Single                                       'Daylight opening width (in overall dimensions)
        Dim iNumberXBars As Integer                                'Number of vertical lite lines in the lower rectangle
        Dim iNumberCSQsXBars As Integer                            'Number of vertical bars from custom specify questions
        Dim iNumberCSQsYBars As Integer                            'Number of horizontal bars from custom specify questions
        Dim WindowType As WindowTypes                              'Type of window (corresponds to Shape of primary Glass)
        Dim i As Integer                                           'Ubiquitous loop counter
        Dim iQuestionNumber As Integer                             'Number of the question being looked up
        Dim iOffset As Integer                                     'Accounts for the vertical bar questions in arched windows
        Dim fBar As Single                                      'Thickness of the bar
        Dim fXSpecifyOffset As Single                           'Specifies additional distance when type is Hub(s) Width
        Dim sSpecifyDirection As String                            'Specifies bar direction ("Left to Right", "Right to Left", "Bottom to Top", "Top to Bottom"
        Dim fYSpecifyOffset As Single                           'Specifies additional distance when type is Hub(s) Width
        Dim bVMarginalChange As Boolean                         'Identifies if a vertical change is marginal (for Radius, Circle, Gothic)
        Dim iNumberArchedBars As Integer                        'Number of bars in arched portion of Radius, Gothic, and Circle
        Dim dDaylightX As Single                                'Dims for DO adjustments
        Dim dDaylightY As Single
        Dim iNumberXLites As Integer                            'Count of vert lites
        Dim iNumberYLites As Integer                            'Count of horz lites
        Dim bHMarginalChange As Boolean        'Boolean variable used to determine if there is a marginal horizontal change
        Dim sSpecifyType As String             'Current specify type (from Custom Specify question)
        Dim LowerOffset As Integer             'Offset for lower rectangle
        Dim BoolChange As Boolean              'Boolean indicating if there has been a marginal change
        Dim dUBoundUpper As Integer
        Dim dUBoundLower As Integer
        Dim dArchStartY As Single
        Dim JoineryInfo As JoineryInfo
        ' The TESTINGCustomSpecify flag of this joinery info is checked below to keep the arrays
        ' even when no "Changed" answer is set.
        JoineryInfo = GetJoineryTypeForPattern(oGlass)

        GetGlassShape(oGlass, WindowType)
        ' dDaylightX and dDaylightY are used further down as the starting positions for the
        ' daylight-opening specify types, while dWidth and dHeight are not read again here.
        GetDOWidth(oGlass, window, dDaylightX, dWidth, JoineryInfo)
        GetDOHeight(oGlass, window, dDaylightY, dHeight, JoineryInfo)

        ' Minus one means no arched part; only the arched and half shapes below replace it.
        iNumberArchedBars = -1
        ' iNumberXLites sets the vertical bar count (lites wide minus one), and iNumberYLites is
        ' reduced further down by the arched count.
        GetNumberLitesWideHigh(oGlass, iNumberXLites, iNumberYLites)
        GetNumberCSQuestionsVisibleWideHigh(oGlass, iNumberCSQsXBars, iNumberCSQsYBars)

        ' For a rectangle whose Additional Rectangle Options answer contains "Perim" and whose
        ' lower rectangle pattern is on, two more lites wide are counted, so BarXCoords gets two
        ' extra slots.
        If window.WindowType = WindowTypes.Rectangle Then
            If oGlass.Questions("Additional Rectangle Options") IsNot Nothing Then
                If oGlass.Questions("Additional Rectangle Options").Visible Then
                    If InStr(oGlass.Questions("Additional Rectangle Options").CurrentStringValue, "Perim") > 0 Then
                        If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                            iNumberXLites = iNumberXLites + 2
                            iNumberCSQsXBars = iNumberCSQsXBars + 2
                        End If
                    End If
                End If
            End If
        End If
        ' Only the arched and half shapes set iNumberArchedBars here; the other listed shapes keep
        ' the default of -1.
        Select Case WindowType
            Case WindowTypes.OneByOneDIMond, WindowTypes.FourSidePrairie, _
                 WindowTypes.Prairie, WindowTypes.Trapezoid, _
                 WindowTypes.Octagon, WindowTypes.SemiCircle, _
                 WindowTypes.Rectangle

            Case WindowTypes.Gothic, WindowTypes.Radius, WindowTypes.Circle, _
                WindowTypes.Elliptic
                If WindowType = WindowTypes.Radius Or WindowType = WindowTypes.Gothic Then
                    ' Radius and Gothic count one arched space more than the radius bar answer,
                    ' e.g. 2 radius bars give 3.
                    iNumberArchedBars = CInt(oGlass.Questions("Number of Radius Bars").CurrentFloatValue) + 1
                ElseIf WindowType = WindowTypes.Circle Then
                    'Nothing for now
                End If

            Case WindowTypes.TriangleLeft, WindowTypes.TriangleRight, WindowTypes.Pentagon

            Case WindowTypes.GothicHalfLeft, WindowTypes.RadiusHalfLeft, WindowTypes.GothicHalfRight, _
                 WindowTypes.RadiusHalfRight, WindowTypes.CircleHalf
                ' Half shapes start at 1 and add one for each visible "Align Radius i with
                ' Vertical" answered Yes, for i from 1 to lites wide minus one; e.g. 4 lites wide
                ' with two Yes answers gives 3.
                iNumberArchedBars = 1
                For i = 1 To iNumberXLites - 1
                    If oGlass.Questions("Align Radius " & i & " with Vertical") IsNot Nothing Then
                        If oGlass.Questions("Align Radius " & i & " with Vertical").Visible Then
                            If oGlass.Questions("Align Radius " & i & " with Vertical").CurrentStringValue = "Yes" Then
                                iNumberArchedBars = iNumberArchedBars + 1
                            End If
                        End If
                    End If
                Next
        End Select

        ' The arched count is taken out of the lites high so iNumberYLites counts only the lower
        ' part; e.g. 5 high with 2 arched leaves 3. Top-down question numbers later add
        ' iNumberArchedBars back to reach the full count.
        If iNumberArchedBars > 0 Then
            iNumberYLites = iNumberYLites - iNumberArchedBars
        End If
        '''*** SPECIFY
        '*** Calculate Bars (Vertical)
        ReDim BarXCoords(0 To iNumberXLites - 2)
        '*** If there are bars (vertical) stretching the entire height of the window
        If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" And WindowType <> WindowTypes.Circle Then
            ' With a lower rectangle pattern there is one slot per lower lite instead of one
            ' fewer; the guard avoids a negative upper bound.
            If Not iNumberYLites - 1 < 0 Then
                ReDim BarYCoords(0 To iNumberYLites - 1)
            End If
        Else
            If Not iNumberYLites - 2 < 0 Then
                ReDim BarYCoords(0 To iNumberYLites - 2)
            End If
        End If
        ' The arch gets one slot fewer than its arched count, e.g. 3 arched spaces give 2 upper
        ' bars.
        If iNumberArchedBars >= 2 Then
            ReDim BarUpperYCoords(0 To iNumberArchedBars - 2)
        Else
            If WindowType = WindowTypes.Radius Or WindowType = WindowTypes.Gothic Then
            Else
                ' Resetting to 0 (including the -1 default) keeps the top-down numbering
                ' iNumberYLites + iNumberArchedBars from being shifted by one; Radius and Gothic
                ' keep a count of 1 when they have no radius bars.
                iNumberArchedBars = 0
            End If
        End If
        fBar = Grilleapp.BarThickness
        sSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue
        ' Only whether this string contains "Bottom to Top" is tested; any other value makes the
        ' horizontal questions number from the top down.
        sSpecifyDirection = GetSpecifyDirection(oGlass)
        '*** FIRST CHECK TO CONFIRM THAT THERE CHANGES IN THE VERTICAL DIRECTION
        '*** IF THERE ARE NO CHANGES, SET THE VERTICAL BAR COORDINATES TO NULL
        bVMarginalChange = False
        ' The check matches "True" anywhere in the answer. The offset types check one question per
        ' bar, while the continuous and daylight types check one question more than there are
        ' bars.
        Select Case sSpecifyType
            Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                For i = 0 To UBound(BarXCoords)
                    If InStr(oGlass.Questions("Vertical Changed " & i + 1).CurrentStringValue, "True") > 0 Then
                        bVMarginalChange = True
                    End If
                Next

            Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)", _
                "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                For i = 0 To UBound(BarXCoords) + 1
                    If InStr(oGlass.Questions("Vertical Changed " & i + 1).CurrentStringValue, "True") > 0 Then
                        bVMarginalChange = True
                    End If
                Next

            Case "Hub(s) Width", "Outside to Outside"
                For i = 0 To UBound(BarXCoords)
                    If InStr(oGlass.Questions("Vertical Changed " & i + 1).CurrentStringValue, "True") > 0 Then
                        bVMarginalChange = True
                    End If
                Next
        End Select

        ' Nothing here means the vertical bars were not custom specified, and none of the vertical
        ' cases below run.
        If bVMarginalChange = False And JoineryInfo.TESTINGCustomSpecify = False Then
            BarXCoords = Nothing
        Else
            Select Case sSpecifyType
                Case "CL Coordinates from OS Unit"
                    '*** Vertical bars from O.S. Unit
                    For i = 0 To UBound(BarXCoords)
                        ' Adding and then subtracting window.StartX leaves the answer unchanged,
                        ' so the answer is already relative to the window's left side.
                        BarXCoords(i) = oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue + window.StartX
                        BarXCoords(i) -= window.StartX
                    Next
                Case "CL Coordinates from OS Glass (Baseline)"
                    '*** Vertical bars from O.S. Glass
                    For i = 0 To UBound(BarXCoords)
                        ' The answer is measured from the glass edge and moved into window terms,
                        ' e.g. glass StartX 2, window StartX 0.5 and answer 10 give 11.5.
                        BarXCoords(i) = oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue + oGlass.StartX
                        BarXCoords(i) -= window.StartX
                    Next
                Case "CL Coordinates from OS Glass (Continuous)"
                    '*** Vertical bars from O.S. Glass, continuous
                    If UBound(BarXCoords) >= 0 Then
                        ' The first bar is measured from the glass edge; each later answer is a
                        ' spacing added to the previous bar, e.g. answers 10 and 12 give 10 and 22
                        ' plus the glass offset.
                        BarXCoords(0) = oGlass.StartX + oGlass.Questions("Vertical Specify 1").CurrentFloatValue
                        BarXCoords(0) -= window.StartX
                        For i = 1 To UBound(BarXCoords)
                            BarXCoords(i) = BarXCoords(i - 1) + oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue
                        Next
                    End If

                Case "CL Coordinates from OS Unit (Continuous)"
                    '*** Vertical bars from O.S. Unit, continuous
                    If UBound(BarXCoords) >= 0 Then
                        ' Same running sum but from the unit edge, so window.StartX cancels;
                        ' answers 10 and 12 give 10 and 22.
                        BarXCoords(0) = window.StartX + oGlass.Questions("Vertical Specify 1").CurrentFloatValue
                        BarXCoords(0) -= window.StartX
                        For i = 1 To UBound(BarXCoords)
                            BarXCoords(i) = BarXCoords(i - 1) + oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue
                        Next
                    End If


                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                    'Daylight Opening
                    If UBound(BarXCoords) >= 0 Then
                        ' Each answer is a clear gap, so half a bar is added to reach the
                        ' centerline, e.g. daylight start 1, bar 0.5 and gap 10 give 11.25 before
                        ' the window offset is removed.
                        BarXCoords(0) = dDaylightX + oGlass.Questions("Vertical Specify 1").CurrentFloatValue + fBar / 2
                        BarXCoords(0) -= window.StartX
                        For i = 1 To UBound(BarXCoords)
                            ' Between two bars the step is half a bar, the gap, and another half
                            ' bar; with bar 0.5 and gap 10, 11.25 becomes 21.75.
                            BarXCoords(i) = BarXCoords(i - 1) + fBar / 2 + oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue + fBar / 2
                        Next
                    End If
                Case "Hub(s) Width", "Outside to Outside"
                    '*** Hub(s) Thickness
                    If UBound(BarXCoords) >= 1 Then

                        ' Hub(s) Width answers are centerline distances between a bar pair;
                        ' Outside to Outside answers include a full bar thickness, which is taken
                        ' off first.
                        fXSpecifyOffset = 0
                        If sSpecifyType = "Outside to Outside" Then
                            fXSpecifyOffset = fBar
                        End If

                        '*** Set the end bars first (for symmetrical windows), then go further into window
                        Select Case WindowType
                            Case WindowTypes.OneByOneDIMond, WindowTypes.FourSidePrairie, _
                                WindowTypes.Prairie, WindowTypes.Trapezoid, _
                                WindowTypes.Octagon, WindowTypes.SemiCircle
                                ' Bars are placed in pairs symmetric about the window's middle,
                                ' from both ends of the array inward, with "Number of Radius Bars"
                                ' as the pair count. E.g. width 40 and answer 10 give 15 and 25;
                                ' Outside to Outside with bar 1 gives 15.5 and 24.5.
                                For i = 1 To oGlass.Questions("Number of Radius Bars").CurrentFloatValue
                                    BarXCoords(i - 1) = window.StartX + window.Width / 2 - (oGlass.Questions("Vertical Specify " & i).CurrentFloatValue - fXSpecifyOffset) / 2
                                    BarXCoords(i - 1) -= window.StartX
                                    BarXCoords(UBound(BarXCoords) - (i - 1)) = window.StartX + window.Width / 2 + (oGlass.Questions("Vertical Specify " & i).CurrentFloatValue - fXSpecifyOffset) / 2
                                    BarXCoords(UBound(BarXCoords) - (i - 1)) -= window.StartX
                                Next
                            ' Only the listed shapes and Circle and Radius get positions here; for
                            ' any other shape the slots keep the zeros from ReDim.
                            Case WindowTypes.Circle, WindowTypes.Radius
                                ' The lites wide are read again, so this count does not include
                                ' the two extra lites added for a perimeter rectangle.
                                GetNumberLitesWideHigh(oGlass, dUBoundUpper, dUBoundLower)
                                Select Case WindowType
                                    Case WindowTypes.OneByOneDIMond, WindowTypes.FourSidePrairie, WindowTypes.Prairie, _
                                         WindowTypes.Trapezoid, WindowTypes.Octagon, WindowTypes.SemiCircle, _
                                         WindowTypes.Circle, WindowTypes.Radius, WindowTypes.Gothic

                                        ' The pair count is half the bar count rounded down: 4
                                        ' lites wide (3 bars) gives 1 pair and 5 lites wide (4
                                        ' bars) gives 2 pairs.
                                        If (dUBoundUpper - 1) Mod 2 = 1 Then
                                            iNumberXBars = CInt((dUBoundUpper - 2) / 2)
                                        Else
                                            iNumberXBars = CInt((dUBoundUpper - 1) / 2)
                                        End If
                                    Case WindowTypes.GothicHalfLeft
                                        iNumberXBars = dUBoundUpper - 1
                                End Select
                                For i = 1 To iNumberXBars
                                    BarXCoords(i - 1) = window.StartX + window.Width / 2 - (oGlass.Questions("Vertical Specify " & i).CurrentFloatValue - fXSpecifyOffset) / 2
                                    BarXCoords(i - 1) -= window.StartX
                                    BarXCoords(UBound(BarXCoords) - (i - 1)) = window.StartX + window.Width / 2 + (oGlass.Questions("Vertical Specify " & i).CurrentFloatValue - fXSpecifyOffset) / 2
                                    BarXCoords(UBound(BarXCoords) - (i - 1)) -= window.StartX
                                Next
                                '*** Go through the bar coordinates and drop any negative numbers into the center
                                For i = 0 To UBound(BarXCoords)
                                    ' A slot left at zero, such as the middle bar when the bar
                                    ' count is odd, or a position pushed to or past the left side
                                    ' by a wide answer, is moved to the window's middle.
                                    If BarXCoords(i) <= 0 Then
                                        BarXCoords(i) = window.Width / 2
                                    End If
                                Next
                        End Select
                    End If

            End Select
        End If

        '*** Calculate Bars (Horizontal)

        If Not IsNothing(oGlass.Questions("Lower Rectangle Specify Type")) Then
            ' When the lower rectangle has its own specify type and the main type is a hub type,
            ' that answer replaces sSpecifyType for both the horizontal and the arched
            ' calculations below.
            If oGlass.Questions("Lower Rectangle Specify Type").Visible And (sSpecifyType = "Hub(s) Width" Or sSpecifyType = "Outside to Outside") Then
                sSpecifyType = oGlass.Questions("Lower Rectangle Specify Type").CurrentAnswer.StringValue
            End If
        End If
        '*** FIRST CHECK TO CONFIRM THAT THERE CHANGES IN THE HORIZONTAL DIRECTION
        '*** IF THERE ARE NO CHANGES, SET THE HORIZONTAL BAR COORDINATES TO NULL
        bHMarginalChange = False
        ' With no BarYCoords array the horizontal change flag stays False.
        If BarYCoords IsNot Nothing Then
            Select Case sSpecifyType
                Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                    For i = 0 To UBound(BarYCoords)
                        If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                            iQuestionNumber = i + 1
                        Else
                            ' Top-down numbering counts from the full height, e.g. 3 lower lites
                            ' and 2 arched give questions 4 and then 3 for i = 0 and 1.
                            iQuestionNumber = iNumberYLites + iNumberArchedBars - i - 1
                        End If
                        If oGlass.Questions("Horizontal Changed " & iQuestionNumber).CurrentStringValue = "True" Then
                            bHMarginalChange = True
                        End If
                    Next
                Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)", _
                    "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", _
                    "Hub(s) Width", "Outside to Outside"
                    ' These types check one question more than there are bars; unlike the check
                    ' above, missing questions are skipped.
                    For i = 0 To UBound(BarYCoords) + 1
                        If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                            iQuestionNumber = i + 1
                        Else
                            ' Top-down starts one number higher than for the offset types, e.g. 5,
                            ' 4, 3 for 3 lower lites and 2 arched.
                            iQuestionNumber = iNumberYLites + iNumberArchedBars - i
                        End If
                        If Not oGlass.Questions("Horizontal Changed " & iQuestionNumber) Is Nothing Then
                            If oGlass.Questions("Horizontal Changed " & iQuestionNumber).CurrentStringValue = "True" Then
                                bHMarginalChange = True
                            End If
                        End If
                    Next
            End Select
        End If

        If BarUpperYCoords IsNot Nothing Then
            ' LowerOffset is the last index of the lower questions; bottom-up numbering of the
            ' arch starts after them.
            If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                LowerOffset = iNumberYLites - 1
            Else
                LowerOffset = -1
            End If
            BoolChange = False
            ' Checks one question more than there are upper bars and stops at the first exact
            ' "True". Bottom-up with 3 lower lites starts at question 4, without a lower pattern
            ' at 1; top-down starts at 1 because the arch is on top.
            For i = 0 To UBound(BarUpperYCoords) + 1
                '*** Initialize the YOrder Variable.
                If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                    iQuestionNumber = LowerOffset + i + 2
                Else
                    iQuestionNumber = i + 1
                End If

                If Not IsNothing(oGlass.Questions("Horizontal Changed " & iQuestionNumber)) Then
                    If oGlass.Questions("Horizontal Changed " & iQuestionNumber).CurrentStringValue = "True" Then
                        BoolChange = True
                        Exit For
                    End If
                End If
            Next
            ' With no change in the arch and no testing flag, the arch bars are reported as not
            ' specified.
            If Not BoolChange And Not JoineryInfo.TESTINGCustomSpecify Then
                BarUpperYCoords = Nothing
            End If
        End If
        '*/**/*TEST/**/*\*
        If WindowType = WindowTypes.Radius Or WindowType = WindowTypes.Gothic Then
            ' For Radius and Gothic the lower bars are kept when the arch has changes, even if the
            ' lower part has none; other shapes drop them whenever the lower part has no change.
            If Not bHMarginalChange And Not JoineryInfo.TESTINGCustomSpecify And BarUpperYCoords Is Nothing Then
                BarYCoords = Nothing
            End If
        ElseIf Not bHMarginalChange And Not JoineryInfo.TESTINGCustomSpecify Then
            BarYCoords = Nothing
        End If
        '*/**/*END TEST/**/*\*
        If BarYCoords IsNot Nothing Then


            ' The same direction rules as the change check pick the question for each slot, so
            ' slot 0 holds the bottom-most question when counting up and the highest-numbered one
            ' when counting down.
            Select Case sSpecifyType
                Case "CL Coordinates from OS Unit"
                    '*** Horizontal bars from O.S. Unit
                    For i = 0 To UBound(BarYCoords)
                        If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                            iQuestionNumber = i + 1
                        Else
                            iQuestionNumber = iNumberArchedBars + iNumberYLites - i - 1
                        End If
                        BarYCoords(i) = oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue + window.StartY
                        BarYCoords(i) -= window.StartY
                    Next
                Case "CL Coordinates from OS Glass (Baseline)"
                    '*** Horizontal bars from O.S. Glass
                    For i = 0 To UBound(BarYCoords)
                        If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                            iQuestionNumber = i + 1
                        Else
                            iQuestionNumber = iNumberArchedBars + iNumberYLites - i - 1
                        End If
                        ' The answer is measured from the glass bottom and moved into window terms
                        ' by the difference of the StartY values.
                        BarYCoords(i) = oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue + oGlass.StartY
                        BarYCoords(i) -= window.StartY
                    Next
                Case "CL Coordinates from OS Glass (Continuous)"
                    '*** Horizontal bars from O.S. Glass, continuous
                    If UBound(BarYCoords) >= 0 Then
                        If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                            BarYCoords(0) = oGlass.StartY + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue
                        Else
                            ' Top-down, the first slot uses the last question, the spacing nearest
                            ' the bottom; later slots walk down the numbers while adding spacings
                            ' upward.
                            BarYCoords(0) = oGlass.StartY + oGlass.Questions("Horizontal Specify " & iNumberYLites + iNumberArchedBars).CurrentFloatValue
                        End If
                        BarYCoords(0) -= window.StartY
                        For i = 1 To UBound(BarYCoords)
                            If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                                iQuestionNumber = i + 1
                            Else
                                iQuestionNumber = iNumberArchedBars + iNumberYLites - i
                            End If
                            ' Running sum: each bar sits one spacing above the previous one.
                            BarYCoords(i) = BarYCoords(i - 1) + oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue
                        Next
                    End If

                Case "CL Coordinates from OS Unit (Continuous)"
                    '*** Horizontal bars from O.S. Unit, continuous
                    If UBound(BarYCoords) >= 0 Then
                        If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                            BarYCoords(0) = window.StartY + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue
                        Else
                            BarYCoords(0) = window.StartY + oGlass.Questions("Horizontal Specify " & iNumberYLites + iNumberArchedBars).CurrentFloatValue
                        End If
                        BarYCoords(0) -= window.StartY
                        For i = 1 To UBound(BarYCoords)
                            If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                                iQuestionNumber = i + 1
                            Else
                                iQuestionNumber = iNumberArchedBars + iNumberYLites - i
                            End If
                            BarYCoords(i) = BarYCoords(i - 1) + oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue
                        Next
                    End If
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"

                    'Daylight Opening        
                    If UBound(BarYCoords) >= 0 Then
                        If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                            ' As with the vertical bars, the first gap gets half a bar added to
                            ' reach the centerline, and each later step adds a full bar plus its
                            ' gap.
                            BarYCoords(0) = dDaylightY + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue + fBar / 2
                        Else
                            BarYCoords(0) = dDaylightY + oGlass.Questions("Horizontal Specify " & iNumberYLites + iNumberArchedBars).CurrentFloatValue + fBar / 2
                        End If
                        BarYCoords(0) -= window.StartY
                        For i = 1 To UBound(BarYCoords)
                            If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                                iQuestionNumber = i + 1
                            Else
                                iQuestionNumber = iNumberArchedBars + iNumberYLites - i
                            End If
                            BarYCoords(i) = BarYCoords(i - 1) + fBar / 2 + oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue + fBar / 2
                        Next
                    End If
                Case "Hub(s) Width", "Outside to Outside"

                    '*** Hub(s) Thickness
                    fYSpecifyOffset = 0
                    If sSpecifyType = "Outside to Outside" Then
                        fYSpecifyOffset = fBar
                    End If
                    '*** Set the end bars first (for symmetrical windows), then go further into window
                    For i = 1 To oGlass.Questions("Number of Radius Bars").CurrentFloatValue
                        ' Horizontal hub bars are placed in symmetric pairs about window.Height /
                        ' 2, with "Number of Radius Bars" as the pair count and no check against
                        ' the array size here; e.g. height 30 and answer 10 give 10 and 20.
                        BarYCoords(i - 1) = window.StartY + window.Height / 2 - (oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue - fYSpecifyOffset) / 2
                        BarYCoords(i - 1) -= window.StartY
                        BarYCoords(UBound(BarYCoords) - (i - 1)) = window.StartY + window.Height / 2 + (oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue - fYSpecifyOffset) / 2
                        BarYCoords(UBound(BarYCoords) - (i - 1)) -= window.StartY
                    Next
            End Select
        End If

        '*** Calculate Bars (up above, solely for Radius and Gothic)
        If BarUpperYCoords IsNot Nothing Then


            ' iOffset is the last index of the lower spacing questions, or -1 when there is no
            ' lower pattern, so the loops below skip the lower part.
            If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                iOffset = iNumberYLites - 1
            Else
                iOffset = -1
            End If

            If BarUpperYCoords IsNot Nothing Then
                Select Case sSpecifyType
                    ' Bottom-up, the answer is the height above the window bottom; top-down, it is
                    ' measured down from the top, e.g. height 60 and answer 5 give 55.
                    Case "CL Coordinates from OS Unit"
                        '*** Vertical bars from O.S. Unit
                        For i = 0 To UBound(BarUpperYCoords)
                            If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                                iQuestionNumber = iOffset + 2 + i
                                BarUpperYCoords(i) = oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue
                            Else
                                iQuestionNumber = i + 1
                                BarUpperYCoords(i) = window.Height - oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue
                            End If
                        Next
                    Case "CL Coordinates from OS Glass (Baseline)"
                        '*** Vertical bars from O.S. Glass
                        For i = 0 To UBound(BarUpperYCoords)
                            If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                                iQuestionNumber = iOffset + 2 + i
                                BarUpperYCoords(i) = oGlass.StartY - window.StartY + oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue
                            Else
                                iQuestionNumber = i + 1
                                ' Top-down, the answer is measured down from the glass top, which
                                ' is StartY plus Height, then made relative to the window.
                                BarUpperYCoords(i) = oGlass.StartY + oGlass.Height - window.StartY - oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue
                            End If
                        Next
                    Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                        '*** Vertical bars from O.S. Unit, continuous
                        If InStr(sSpecifyType, "Glass") > 0 Then 'IS GLASS
                            ' The running sum starts at the glass bottom in window terms for the
                            ' glass type, and at 0 for the unit type.
                            dArchStartY = oGlass.StartY - window.StartY
                        Else
                            dArchStartY = 0
                        End If
                        ' Adds the iOffset + 1 lower spacings so the arch starts above the last
                        ' lower bar; top-down these are the highest question numbers.
                        For i = 0 To iOffset
                            If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                                iQuestionNumber = i + 1
                            Else
                                iQuestionNumber = iNumberYLites + iNumberArchedBars - i
                            End If
                            dArchStartY = dArchStartY + oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue
                        Next
                        If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                            ' Continues the sum into the arch, e.g. lower spacings 10 and 10 and
                            ' arch spacing 8 from the unit give a first upper bar at 28.
                            BarUpperYCoords(0) = dArchStartY + _
                                oGlass.Questions("Horizontal Specify " & iOffset + 2).CurrentFloatValue
                        Else
                            ' Top-down, the arch questions are 1 to iNumberArchedBars from the
                            ' top, so the bottom-most arch spacing is question iNumberArchedBars
                            ' and later slots count down.
                            BarUpperYCoords(0) = dArchStartY + oGlass.Questions("Horizontal Specify " & iNumberArchedBars).CurrentFloatValue
                        End If
                        For i = 1 To UBound(BarUpperYCoords)
                            If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                                iQuestionNumber = iOffset + i + 2
                            Else
                                iQuestionNumber = iNumberArchedBars - i
                            End If
                            BarUpperYCoords(i) = BarUpperYCoords(i - 1) + oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue
                        Next
                    Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                        '*** Vertical bars from daylight opening
                        dArchStartY = dDaylightY
                        ' dArchStartY tracks the centerline of the last lower bar: the first gap
                        ' adds half a bar and each later gap a full bar, e.g. daylight 0, bar 1
                        ' and gaps 10 and 10 give 10.5 and then 21.5.
                        For i = 0 To iOffset
                            If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                                iQuestionNumber = i + 1
                            Else
                                iQuestionNumber = iNumberYLites + iNumberArchedBars - i
                            End If
                            dArchStartY = dArchStartY + oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue
                            If i = 0 Then
                                dArchStartY = dArchStartY + Grilleapp.BarThickness / 2
                            Else
                                dArchStartY = dArchStartY + Grilleapp.BarThickness
                            End If
                        Next
                        If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                            ' With no lower bars the first arch bar sits half a bar past its gap
                            ' from the daylight edge, otherwise a full bar past the last lower
                            ' centerline; continuing the example, gap 8 gives 30.5.
                            BarUpperYCoords(0) = dArchStartY + oGlass.Questions("Horizontal Specify " & iOffset + 2).CurrentFloatValue + If(iOffset < 0, Grilleapp.BarThickness / 2, Grilleapp.BarThickness)
                        Else
                            BarUpperYCoords(0) = dArchStartY + oGlass.Questions("Horizontal Specify " & iNumberArchedBars).CurrentFloatValue + If(iOffset < 0, Grilleapp.BarThickness / 2, Grilleapp.BarThickness)
                        End If
                        For i = 1 To UBound(BarUpperYCoords)
                            If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                                iQuestionNumber = iOffset + i + 2
                            Else
                                iQuestionNumber = iNumberArchedBars - i
                            End If
                            ' Each further arch bar adds its gap plus one full bar thickness.
                            BarUpperYCoords(i) = BarUpperYCoords(i - 1) + oGlass.Questions("Horizontal Specify " & iQuestionNumber).CurrentFloatValue + Grilleapp.BarThickness
                        Next

                    ' No arch positions are computed for the hub types; the slots keep the zeros
                    ' from ReDim.
                    Case "Hub(s) Width"

                    Case "Outside to Outside"
                End Select
            End If
        End If

        If BarXCoords IsNot Nothing Then
            ' Sorting makes the returned order ascending, whether slots were filled top-down,
            ' bottom-up or in symmetric pairs from both ends.
            Array.Sort(BarXCoords)
        End If
        If BarYCoords IsNot Nothing Then
            Array.Sort(BarYCoords)
        End If
        If BarUpperYCoords IsNot Nothing Then
            Array.Sort(BarUpperYCoords)
        End If
    End Sub

End Class 'GP15
