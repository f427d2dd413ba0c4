' Supplies two private helpers of the GP13 grille pattern: one finds the base X and arch-top X
' used for gothic arcs, the other decides which custom "specify" questions and answers a glass
' shows. GetGothicPoints works from window-relative bar X locations and daylight-opening edges and
' returns both results through ByRef parameters, shifted to absolute coordinates at the end.
' SetSpecifyVisibility reads the glass's current answers, hides every numbered specify input
' first, then re-shows only what fits the glass shape, the division type, the lower rectangle and
' the joinery's direction rule.
Imports System.Drawing
Imports ZALDETIA.CommonLibrary
Imports WindowClassLibrary
Imports WindowClassLibrary.Constants

Partial Public Class GP13
    Inherits clsGrillePattern
    ''' <summary>
    ''' A Basex of zero or less means not yet chosen and gets a default, while a positive incoming
    ''' Basex is kept. Because window.StartX is added to it at the end, a caller's Basex must
    ''' already be window-relative. BarXLoc must hold at least one entry on every path that reads
    ''' it.
    ''' </summary>
    Private Sub GetGothicPoints(ByVal oglass As Glass, ByVal BarXLoc() As Double, ByVal Cross As Boolean, ByRef Basex As Single, ByRef BaseTop As PointF, ByVal DistanceBetweenBaseX As Single, ByVal LeftArc As RadiusSegment, ByVal RightArc As RadiusSegment)
        Dim CurrentArc As RadiusSegment
        Dim BarThick As Single = Grilleapp.BarThickness
        Dim Divisions As Single
        If Cross Then
            CurrentArc = RightArc
            Divisions = 2
            If (UBound(BarXLoc) + 1) >= 5 Then Divisions += 1
            ' Left facing defaults the base to the right edge of the daylight opening in window
            ' coordinates, and BaseTop moves leftward from it by the offset plus one bar
            ' thickness.
            If window.Facing = FacingTypes.Left Then
                If Basex <= 0 Then
                    Basex = oglass.DOStartX + oglass.DOWidth - window.StartX
                End If
                BaseTop.X = Basex - DistanceBetweenBaseX - BarThick
            ElseIf window.Facing = FacingTypes.Right Then
                ' Right facing mirrors this: the base is the left daylight edge and BaseTop moves
                ' rightward.
                If Basex <= 0 Then
                    Basex = oglass.DOStartX - window.StartX
                End If
                BaseTop.X = Basex + DistanceBetweenBaseX + BarThick
            Else
                If Basex <= 0 Then
                    ' An odd upper bound means an even bar count, so the base is the last bar of
                    ' the left half. For example, four bars (UBound 3) give index (3 - 1) / 2 = 1.
                    If UBound(BarXLoc) Mod 2 = 1 Then
                        Basex = BarXLoc(CInt((UBound(BarXLoc) - 1) / 2))
                    Else
                        ' An even upper bound means an odd bar count: three bars give index 2 / 2
                        ' - 1 = 0 and five bars give 1. A single bar gives -1, so that bar is used
                        ' and the offset is halved. The halving stays local because
                        ' DistanceBetweenBaseX is passed ByVal.
                        If CInt((UBound(BarXLoc) / 2) - 1) < 0 Then
                            Basex = BarXLoc(0)
                            DistanceBetweenBaseX = DistanceBetweenBaseX / 2
                        Else
                            Basex = BarXLoc(CInt((UBound(BarXLoc) / 2) - 1))
                        End If

                    End If
                End If
                BaseTop.X = Basex + DistanceBetweenBaseX + BarThick
            End If
        Else
            CurrentArc = LeftArc
            ' With one bar, BaseTop lies past the bar by half the bar's distance from the left
            ' daylight edge. For example, an edge at 10 and a bar at 30 give 30 + (30 - 10) / 2 =
            ' 40.
            If UBound(BarXLoc) = 0 Then
                If Basex <= 0 Then
                    Basex = BarXLoc(0)
                End If
                BaseTop.X = BarXLoc(0) + (BarXLoc(0) - (oglass.DOStartX - window.StartX)) / 2
            Else
                ' Index floor(count / 2) - 1 picks the left one of the middle pair. Four bars give
                ' 1 and three bars give floor(1.5) - 1 = 0, and BaseTop is the midpoint of that
                ' bar and the next one, so bars at 20 and 40 give 30.
                Dim index As Integer = CInt(Math.Floor((UBound(BarXLoc) + 1) / 2) - 1)
                If Basex <= 0 Then
                    Basex = BarXLoc(index)
                End If
                BaseTop.X = BarXLoc(index) + (BarXLoc(index + 1) - BarXLoc(index)) / 2
            End If
        End If

        ' Both outputs become absolute by adding window.StartX, and BaseTop.Y is left as the
        ' caller passed it.
        Basex += window.StartX
        BaseTop.X += window.StartX
    End Sub
    ''' <summary>
    ''' Works in a fixed order: hide all numbered specify questions, show or hide the answers of the
    ''' specify types, validate the chosen type, set up the lower-rectangle type and the direction,
    ''' then re-show as many numbered inputs as GetCSNumVisible reports.
    ''' </summary>
    Private Sub SetSpecifyVisibility(ByVal oGlass As Glass)
        Dim BarType As WindowTypes
        Dim FacingDir As FacingTypes
        Dim PhantomLower As Boolean
        Dim CustomSpecifyType As String
        Dim CSNumVert, CSNumHoriz As Integer
        Dim loopvar As Integer
        Dim GBL As New GrilleBarList
        Dim DiminishingDistance As Single
        Dim RectQuestion As Question

        'Get the primary type of this glass
        GetGlassShape(oGlass, BarType, FacingDir)

        DiminishingDistance = Grilleapp.BarThickness

        '***Set the visibility of the Specify values based on the number
        '***of bars that may be needed
        'Hide all Custom Specify Answers
        loopvar = 1
        ' Probing starts at 1 and stops at the first missing number, so questions after a gap in
        ' the numbering are not hidden.
        Do While oGlass.Questions("Vertical Specify " & loopvar) IsNot Nothing
            oGlass.Questions("Vertical Specify " & loopvar).Visible = False
            loopvar += 1
        Loop
        loopvar = 1
        Do While oGlass.Questions("Horizontal Specify " & loopvar) IsNot Nothing
            oGlass.Questions("Horizontal Specify " & loopvar).Visible = False
            loopvar += 1
        Loop

        'Get whether there is a lower rectangle and if it's phantom (for side tapers)
        'Added Check for nothing.visible, am getting an error that i cannot reproduce. I believe I have corrected it.
        RectQuestion = oGlass.Questions("Lower Rectangle Pattern")
        ' A phantom lower rectangle must be visible and have "Phantom" in its answer, and later it
        ' counts the same as a "Yes" lower rectangle.
        If ((Not IsNothing(RectQuestion))) AndAlso _
                    ((RectQuestion.Visible) AndAlso _
                    (InStr(RectQuestion.CurrentStringValue, "Phantom") > 0)) Then PhantomLower = True
        'Hide all the custom specify boxes first because the custom specify type might not be visible till here
        If oGlass.Questions("Custom Specify Type") IsNot Nothing Then
            ' Everything from here on runs only when a Custom Specify Type question exists.
            ' Without it, the specify questions stay hidden by the loops above.
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                oGlass.Questions("Custom Specify Type").Visible = True
            Else
                oGlass.Questions("Custom Specify Type").Visible = False
            End If
            ' Answers are reset to visible and the two hub-based answers are hidden. Only gothic,
            ' diamond and circle-top shapes show them again, plus trapezoids in the filter below.
            oGlass.Questions("Custom Specify Type").Answers.ShowAllAnswers()
            If Not IsNothing(oGlass.Questions("Custom Specify Type").Answers("Hub(s) Width")) Then oGlass.Questions("Custom Specify Type").Answers("Hub(s) Width").Visible = False
            If Not IsNothing(oGlass.Questions("Custom Specify Type").Answers("Outside to Outside")) Then oGlass.Questions("Custom Specify Type").Answers("Outside to Outside").Visible = False
            Select Case BarType
                Case WindowTypes.Trapezoid, WindowTypes.Triangle

                    'Hide the tapered rectangle pieces
                    Dim VertCPW As Answer, HorizCPW As Answer
                    ' For trapezoids and triangles only coordinate answers and the top-to-bottom
                    ' daylight answer keep their visibility. Hub answers return only when the
                    ' glass's own GlassShape is a trapezoid, so triangles keep them hidden.
                    For Each VertCPW In oGlass.Questions("Custom Specify Type").Answers
                        Select Case VertCPW.BackendName
                            Case "CL Coordinates from OS Glass (Baseline)" 'No Slope Answers Needed
                            Case "CL Coordinates from OS Unit" 'No Slope Answers Needed
                            Case "CL Coordinates from OS Glass (Continuous)" 'No Slope Answers Needed
                            Case "CL Coordinates from OS Unit (Continuous)" 'No Slope Answers Needed
                            Case "Daylight Opening (Left to Right, Top to Bottom)" 'No Slope Answers Needed
                            Case "Hub(s) Width", "Outside to Outside"
                                If oGlass.GlassShape = WindowTypes.Trapezoid Then VertCPW.Visible = True
                            Case Else
                                VertCPW.Visible = False
                        End Select
                    Next
                    If oGlass.Questions("Lower Rectangle Specify Type") IsNot Nothing Then
                    ' The lower rectangle answers get the same filter, except that the daylight
                    ' answer falls to Case Else and is hidden. These answers are not reset first,
                    ' so kept ones retain whatever visibility they already had.
                    For Each HorizCPW In oGlass.Questions("Lower Rectangle Specify Type").Answers
                        Select Case HorizCPW.BackendName
                            Case "CL Coordinates from OS Glass (Baseline)" 'No Slope Answers Needed
                            Case "CL Coordinates from OS Unit" 'No Slope Answers Needed
                            Case "CL Coordinates from OS Glass (Continuous)" 'No Slope Answers Needed
                            Case "CL Coordinates from OS Unit (Continuous)" 'No Slope Answers Needed
                            Case "Hub(s) Width", "Outside to Outside"
                                If oGlass.GlassShape = WindowTypes.Trapezoid Then HorizCPW.Visible = True
                            Case Else
                                HorizCPW.Visible = False
                        End Select
                    Next
                    End If
                Case WindowTypes.GothicGrille, WindowTypes.Diamond, WindowTypes.CircleTop
                    If Not IsNothing(oGlass.Questions("Custom Specify Type").Answers("Hub(s) Width")) Then oGlass.Questions("Custom Specify Type").Answers("Hub(s) Width").Visible = True
                    If Not IsNothing(oGlass.Questions("Custom Specify Type").Answers("Outside to Outside")) Then oGlass.Questions("Custom Specify Type").Answers("Outside to Outside").Visible = True
            End Select

            ' Validation runs only after all answer visibility is settled, so it sees the final
            ' set of shown answers.
            ValidateCurrentAnswer(oGlass.Questions("Custom Specify Type"))
            ' CustomSpecifyType stays Nothing unless the division type contains "Specify", and
            ' Nothing matches none of the named cases below.
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                CustomSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue
            End If


            'Set the visibulity of the lower rectangle specify type as well
            'Lower Rectangle Specify Type
            RectQuestion = oGlass.Questions("Lower Rectangle Specify Type")
            If Not IsNothing(RectQuestion) Then
                RectQuestion.Visible = False
                ' Lower Rectangle Pattern is read without a check, so it must exist whenever Lower
                ' Rectangle Specify Type does. The lower type is offered only for hub-based main
                ' types with a real or phantom lower rectangle.
                If (oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes") Or (PhantomLower) Then
                    Select Case CustomSpecifyType
                        Case "Hub(s) Width", "Outside to Outside"
                            RectQuestion.Visible = True
                    End Select
                End If
            End If

            'Fixes issue where the type is answered afterwards and it doesn't show the direction question
            If oGlass.Questions("Custom Specify Direction") IsNot Nothing Then
                If oGlass.Questions("Custom Specify Type").Visible Then
                    ' For hub-based types the direction follows the lower rectangle's type. For
                    ' example, "Hub(s) Width" on top with "CL Coordinates from OS Unit" below goes
                    ' through the joinery rule in the first case.
                    If (CustomSpecifyType = "Hub(s) Width" Or CustomSpecifyType = "Outside to Outside") And oGlass.Questions("Lower Rectangle Specify Type") IsNot Nothing Then
                        CustomSpecifyType = oGlass.Questions("Lower Rectangle Specify Type").CurrentStringValue
                    End If
                    ' A phantom answer is not "No", so phantom lower rectangles still reach the
                    ' direction logic.
                    If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "No" Then
                        oGlass.Questions("Custom Specify Direction").Visible = False
                    Else

                        Select Case CustomSpecifyType
                            Case "Daylight Opening", "CL Coordinates from OS Unit (Continuous)", "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)", _
                                 "CL Coordinates from OS Glass (Continuous)"
                                oGlass.Questions("Custom Specify Direction").Answers.ShowAllAnswers()
                                ' When the joinery allows only one direction, that answer is
                                ' forced and the question hidden. Otherwise the user picks a
                                ' direction.
                                Select Case JoineryI.CustomSpecifyDirectionApplicable
                                    Case CustomSpecifyDirections.LeftToRight_BottomToTop_Only
                                        oGlass.Questions("Custom Specify Direction").Visible = False
                                        oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Bottom to Top")
                                    Case CustomSpecifyDirections.LeftToRight_TopToBottom_Only
                                        oGlass.Questions("Custom Specify Direction").Visible = False
                                        oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom")
                                    Case Else
                                        oGlass.Questions("Custom Specify Direction").Visible = True
                                End Select
                            ' This type already fixes the direction, so the matching answer is
                            ' shown, selected and the question hidden.
                            Case "Daylight Opening (Left to Right, Top to Bottom)" 'Anytime this value can come to LTRTTB from current
                                oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom").Visible = True
                                oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom")
                                oGlass.Questions("Custom Specify Direction").Visible = False
                            ' Any other type, including a hub-based one left unchanged because no
                            ' lower type question exists, forces bottom-to-top and hides the
                            ' question.
                            Case Else
                                oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Bottom to Top")
                                oGlass.Questions("Custom Specify Direction").Visible = False
                        End Select
                    End If
                Else
                    oGlass.Questions("Custom Specify Direction").Visible = False
                End If
            End If
            ' The counts used by both loops come from GetCSNumVisible. Only numbers 1 to N that
            ' exist are shown, and missing ones are skipped.
            GetCSNumVisible(oGlass, CSNumVert, CSNumHoriz, JoineryI)
            'Vertical specify
            Dim bar_through As Boolean = False
            ' When vertical bars are brought through, the shown vertical values are locked against
            ' editing.
            If oGlass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Yes" Then
                bar_through = True
            End If
            For loopvar = 1 To CSNumVert
                If oGlass.Questions("Vertical Specify " & loopvar) IsNot Nothing Then
                    oGlass.Questions("Vertical Specify " & loopvar).Visible = True
                    If bar_through Then
                        oGlass.Questions("Vertical Specify " & loopvar).Locked = True
                    End If
                End If
            Next
            'Horizontal specify
            bar_through = False
            ' The horizontal inputs follow the same rule as the vertical ones, with their own
            ' bars-through answer.
            If oGlass.Questions("Bring Horizontal Bars Through").CurrentStringValue = "Yes" Then
                bar_through = True
            End If
            For loopvar = 1 To CSNumHoriz
                If oGlass.Questions("Horizontal Specify " & loopvar) IsNot Nothing Then
                    oGlass.Questions("Horizontal Specify " & loopvar).Visible = True
                    If bar_through Then
                        oGlass.Questions("Horizontal Specify " & loopvar).Locked = True
                    End If
                End If
            Next
        End If
    End Sub
End Class
