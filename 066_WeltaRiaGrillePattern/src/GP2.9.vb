' Sets up the grille questions on each glass of a window from the standard settings held in
' JoineryI, as part of the GP2 grille pattern class. SetStandardOptions drives one glass. It shows
' or hides the Typical Perimeter division answer, asks GetPerimeterBarConfig for the perimeter bar
' sides, and then writes the bar, spoke, panel, ladder and frank answers. GetPerimeterBarConfig
' derives the bar sides from the division type's display name. For perimeter around units, it
' trims them with the CompareBarOptions overloads wherever a mullion touches the window.
' SetStandardPrairieNum writes daylight opening and bar spacing values to every glass, and
' ValidateGAIandGlass forces None onto glass that may not carry a grille and unlocks the rest.
Imports System.Windows.Forms
Imports WeltaRia.WindowClassLibrary
Imports ZALDETIAUtility = WeltaRia.Interface.ZALDETIAUtility
Imports WeltaRia.ClassLibrary
Imports clsWindow = WeltaRia.WindowClassLibrary.AWindow
Imports clsFrnt = WeltaRia.WindowClassLibrary.CFrontFrame
Imports clsFMnt = WeltaRia.WindowClassLibrary.CFramerMaintained
Imports clsQuestion = WeltaRia.ClassLibrary.Question
Imports clsmat = WeltaRia.WindowClassLibrary.CMaterial
Imports clsfrttk = WeltaRia.WindowClassLibrary.CTrakFrTrk
Imports clsparttk = WeltaRia.WindowClassLibrary.CMatlTrkClipEx
Imports clsend = WeltaRia.WindowClassLibrary.CEndMember
Imports clsframe = WeltaRia.WindowClassLibrary.CFramer
Imports clstrak = WeltaRia.WindowClassLibrary.CTrakDivFrTrk
Imports clshor = WeltaRia.WindowClassLibrary.CHDivFrTrk
Imports clscheck = WeltaRia.DocumentChecking.Document_Data_Check
Imports clsmullion = WeltaRia.WindowClassLibrary.CMullion
Imports clsloc = WeltaRia.WindowClassLibrary.CLockMullion
Imports clsWt = WeltaRia.WindowClassLibrary.CStopWeather
Imports clsec = WeltaRia.WindowClassLibrary.CEndClip
Imports clsLM = WeltaRia.WindowClassLibrary.CLslidMnt
Imports clsfrank = WeltaRia.WindowClassLibrary.CFrankAdapter
Imports clssubc = WeltaRia.WindowClassLibrary.CSubClip
Imports clsSWF = WeltaRia.WindowClassLibrary.CSweep_Weather_Strip
Imports RC2 = WeltaRia.RenderControl.RWindowFrame
Imports WeltaRia.DataTable

Partial Public Class GP2
    Inherits clsGrillePattern

    'private sub to set the standard questions and private variables based on standard type/ standard questions based off standard type
    ' also see if the installer wants us to try and set them 
    Private Sub SetStandardOptions(ByVal oGlass As Glass, ByRef HorizontalBars As GP2.HorizontalBarOptions, _
            ByRef VerticalBars As GP2.VerticalBarOptions, Optional ByVal SetQuestions As Boolean = True)

        Dim GeneralQuestion As Question

        ' The division type question is used without a check for Nothing, so every glass passed in
        ' must carry it; the same variable is reused below for each of the other questions.
        GeneralQuestion = oGlass.Questions("Grille Division Type")
        If Not GeneralQuestion.Answers("Typical Perimeter") Is Nothing Then
            If JoineryI.PerimeterValid Then
                GeneralQuestion.Answers("Typical Perimeter").Visible = True
            Else
                GeneralQuestion.Answers("Typical Perimeter").Visible = False
                ' Only a glass already on Typical Perimeter is moved to Typical when perimeter
                ' bars are not valid; other answers stay as they are, and nothing is moved when
                ' SetQuestions is False.
                If GeneralQuestion.CurrentStringValue = "Typical Perimeter" And SetQuestions Then ' only in the event it is already set as Typ Perim do we force it to typical
                    GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("Typical")
                End If
            End If
        End If

        ' Only the two perimeter standard types replace the bar options passed in; for every other
        ' type the caller's values are kept and written to the questions unchanged.
        Select Case JoineryI.StandardType
            Case StandardOptions.Perimeter, StandardOptions.PerimeterAroundUnits
                ' GetPerimeterBarConfig stores its result on JoineryI itself, so the two ByRef
                ' arguments are filled from there straight after the call.
                GetPerimeterBarConfig(Window, oGlass, JoineryI)
                VerticalBars = JoineryI.StandardVertBars
                HorizontalBars = JoineryI.StandardHorzBars
        End Select
        ' When no side gets a bar, the division type is switched to None, provided a visible None
        ' answer exists; this step runs even when SetQuestions is False.
        If VerticalBars = VerticalBarOptions.None And HorizontalBars = HorizontalBarOptions.None Then
            If Not GeneralQuestion.Answers("None") Is Nothing Then
                If GeneralQuestion.Answers("None").Visible Then
                    GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("None")
                End If
            End If
        End If

        ' The remaining steps only write question answers, so with SetQuestions False the caller
        ' gets the bar options back and nothing below touches the glass.
        If SetQuestions Then

            GeneralQuestion = oGlass.Questions("Vertical Bars")
            ' Each enum value is matched to an answer by its display text, so the answer names
            ' here must match the ones the question carries.
            Select Case VerticalBars
                Case VerticalBarOptions.Left_And_Right
                    GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("Left & Right")
            
                Case VerticalBarOptions.Left_Only
                    GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("Left Only")
            
                Case VerticalBarOptions.Right_Only
                    GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("Right Only")
               
                Case VerticalBarOptions.None
                    GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("None")
            End Select


            'figure out what the horizontal bars are from the standard type and the previous window position based upon the
            'values passed in

            GeneralQuestion = oGlass.Questions("Horizontal Bars")

            Select Case HorizontalBars
                Case HorizontalBarOptions.Top_And_Bottom
                    GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("Top & Bottom")
                Case HorizontalBarOptions.Top_Only
                    GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("Top Only")
                Case HorizontalBarOptions.Bottom_Only
                    GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("Bottom Only")
                Case HorizontalBarOptions.None
                    GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("None")
                ' Any other value leaves the horizontal bar question on its current answer.
                Case Else
            End Select

            ' The spoke count is written only when the question exists, the standard allows spoke
            ' selection, and an answer named by the number exists; for example, a
            ' StandardNumberOfSpokes of 4 looks up the answer "4".
            If (Not oGlass.Questions("Number of Spokes") Is Nothing) AndAlso JoineryI.SpokeOptions = SpokeOptionsEnum.AllowSpokeSelection AndAlso Not oGlass.Questions("Number of Spokes").Answers(CStr(JoineryI.StandardNumberOfSpokes)) Is Nothing Then oGlass.Questions("Number of Spokes").CurrentAnswer = oGlass.Questions("Number of Spokes").Answers(CStr(JoineryI.StandardNumberOfSpokes))


            'see if the installer logic desired any panel related options set
            If JoineryI.FrankSettings.StandardNumWide > 0 Then
                ' The standard width count is matched to an answer by its text, so a
                ' StandardNumWide of 3 selects the answer "3"; a value of zero or less leaves the
                ' question untouched.
                GeneralQuestion = oGlass.Questions("Number Wide")
                If Not GeneralQuestion Is Nothing Then GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers(JoineryI.FrankSettings.StandardNumWide.ToString)
            End If

            ' Any exception in this block is swallowed and ends the block, so a failure on one
            ' ladder question leaves every later ladder question unset.
            Try
                GeneralQuestion = oGlass.Questions("Ladder Count")

                If Not IsNothing(GeneralQuestion) Then GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers(JoineryI.standardLadders.LadderCount.ToString)

                GeneralQuestion = oGlass.Questions("Ladder Count Head")

                If Not IsNothing(GeneralQuestion) Then GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers(JoineryI.standardLadders.Head.ToString)

                GeneralQuestion = oGlass.Questions("Ladder Count Sill")

                If Not IsNothing(GeneralQuestion) Then GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers(JoineryI.standardLadders.Sill.ToString)

                GeneralQuestion = oGlass.Questions("Ladder Count Left")
                If Not IsNothing(GeneralQuestion) Then GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers(JoineryI.standardLadders.LeftSide.ToString)

                GeneralQuestion = oGlass.Questions("Ladder Count Right")

                If Not IsNothing(GeneralQuestion) Then GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers(JoineryI.standardLadders.RightSide.ToString)
            Catch
            End Try

            ' The frank lite size is a float question, so the value is written directly instead of
            ' being picked from the answers; a size of zero or less is skipped.
            If JoineryI.FrankSettings.StandardFrankSize > 0 Then
                GeneralQuestion = oGlass.Questions("Frank Lite Size")
                If Not IsNothing(GeneralQuestion) Then GeneralQuestion.CurrentFloatValue = JoineryI.FrankSettings.StandardFrankSize
            End If

            Select Case JoineryI.FrankSettings.StandardFrankType
                ' LitePattern12 always turns on the full vertical bar, without looking at
                ' StandardFullVerticalBar or StandardFullHorizontalBar.
                Case GP2.FLWType.LitePattern12
                    GeneralQuestion = oGlass.Questions("Full Vertical Bar")
                    If Not IsNothing(GeneralQuestion) Then GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("Yes")

                ' For other frank types the two flags can only set Yes; a False flag leaves the
                ' current answer in place rather than clearing it.
                Case Else
                    If JoineryI.FrankSettings.StandardFullVerticalBar Then
                        GeneralQuestion = oGlass.Questions("Full Vertical Bar")
                        If Not IsNothing(GeneralQuestion) Then GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("Yes")
                    End If
                    If JoineryI.FrankSettings.StandardFullHorizontalBar Then
                        GeneralQuestion = oGlass.Questions("Full Horizontal Bar")
                        If Not IsNothing(GeneralQuestion) Then GeneralQuestion.CurrentAnswer = GeneralQuestion.Answers("Yes")
                    End If

            End Select

        End If
    End Sub
    ''' <summary>
    ''' Works out which sides get perimeter bars and stores them on TempJI. It starts from bars on
    ''' all four sides and keeps that default when the division type question is absent.
    ''' </summary>
    Private Sub GetPerimeterBarConfig(ByVal oWindow As AWindow, ByVal oglass As Glass, ByRef TempJI As JoineryInfo)

        Dim TempHorz As HorizontalBarOptions = HorizontalBarOptions.Top_And_Bottom
        Dim TempVert As VerticalBarOptions = VerticalBarOptions.Left_And_Right
        Dim GeneralQuestion As Question

        GeneralQuestion = oglass.Questions("Grille Division Type")
        If Not GeneralQuestion Is Nothing Then
            ' The display name is tested for Lower, Upper, Left, Right and Center in that order,
            ' ignoring case, and the first match wins. For example, a name containing both Upper
            ' and Left gives Left & Right vertical bars with a top bar only.
            If InStr(GeneralQuestion.DisplayName, "Lower", CompareMethod.Text) > 0 Then
                TempVert = VerticalBarOptions.Left_And_Right
                TempHorz = HorizontalBarOptions.Bottom_Only
            ElseIf InStr(GeneralQuestion.DisplayName, "Upper", CompareMethod.Text) > 0 Then
                TempVert = VerticalBarOptions.Left_And_Right
                TempHorz = HorizontalBarOptions.Top_Only
            ElseIf InStr(GeneralQuestion.DisplayName, "Left", CompareMethod.Text) > 0 Then
                TempVert = VerticalBarOptions.Left_Only
                TempHorz = HorizontalBarOptions.Top_And_Bottom
            ElseIf InStr(GeneralQuestion.DisplayName, "Right", CompareMethod.Text) > 0 Then
                TempVert = VerticalBarOptions.Right_Only
                TempHorz = HorizontalBarOptions.Top_And_Bottom
            ElseIf InStr(GeneralQuestion.DisplayName, "Center", CompareMethod.Text) > 0 Then
                TempVert = VerticalBarOptions.None
                TempHorz = HorizontalBarOptions.Top_And_Bottom
            Else
                TempVert = VerticalBarOptions.Left_And_Right
                TempHorz = HorizontalBarOptions.Top_And_Bottom
            End If
        End If

        ' For perimeter around units, a side where the window has a mullion loses its bar. The
        ' mullion layout gives the sides still open, and CompareBarOptions keeps only the sides
        ' present in both. For example, a Left name gives Left_Only; with only a left mullion the
        ' open side is Right_Only, and the result is None.
        If TempJI.StandardType = StandardOptions.PerimeterAroundUnits Then
            If oWindow.LeftMull Is Nothing AndAlso oWindow.RightMull Is Nothing Then
                CompareBarOptions(TempVert, VerticalBarOptions.Left_And_Right)
            ElseIf oWindow.LeftMull Is Nothing AndAlso Not oWindow.RightMull Is Nothing Then
                CompareBarOptions(TempVert, VerticalBarOptions.Left_Only)
            ElseIf Not oWindow.LeftMull Is Nothing AndAlso oWindow.RightMull Is Nothing Then
                CompareBarOptions(TempVert, VerticalBarOptions.Right_Only)
            ElseIf Not oWindow.LeftMull Is Nothing AndAlso Not oWindow.RightMull Is Nothing Then
                CompareBarOptions(TempVert, VerticalBarOptions.None)
            End If

            If oWindow.TopMull Is Nothing AndAlso oWindow.BottomMull Is Nothing Then
                CompareBarOptions(TempHorz, HorizontalBarOptions.Top_And_Bottom)
            ElseIf oWindow.TopMull Is Nothing AndAlso Not oWindow.BottomMull Is Nothing Then
                CompareBarOptions(TempHorz, HorizontalBarOptions.Top_Only)
            ElseIf Not oWindow.TopMull Is Nothing AndAlso oWindow.BottomMull Is Nothing Then
                CompareBarOptions(TempHorz, HorizontalBarOptions.Bottom_Only)
            ElseIf Not oWindow.TopMull Is Nothing AndAlso Not oWindow.BottomMull Is Nothing Then
                CompareBarOptions(TempHorz, HorizontalBarOptions.None)
            End If
        End If

        ' Results go onto TempJI, which SetStandardOptions passes as JoineryI, instead of being
        ' returned.
        TempJI.StandardHorzBars = TempHorz
        TempJI.StandardVertBars = TempVert
    End Sub
    ''' <summary>
    ''' Narrows BaseBarOption in place to the sides it shares with NewBarOption. For example, base
    ''' Top_And_Bottom with new Bottom_Only gives Bottom_Only, while base Bottom_Only with new
    ''' Top_Only shares no side and gives None.
    ''' </summary>
    Private Sub CompareBarOptions(ByRef BaseBarOption As HorizontalBarOptions, ByVal NewBarOption As HorizontalBarOptions)
        'compare horizontal bars
        Dim TempNewBarOption As HorizontalBarOptions

        ' None is set up front because none of the nested cases below handle a new value of None;
        ' without this step, such a pair would leave the variable at its default value instead of
        ' an explicit None.
        Select Case NewBarOption
            Case HorizontalBarOptions.None
                TempNewBarOption = HorizontalBarOptions.None
        End Select

        ' A base of None stays None whatever the new value is, since no bar can be added back.
        Select Case BaseBarOption
            Case HorizontalBarOptions.Top_And_Bottom
                Select Case NewBarOption
                    Case HorizontalBarOptions.Top_And_Bottom
                        TempNewBarOption = HorizontalBarOptions.Top_And_Bottom
                    Case HorizontalBarOptions.Bottom_Only
                        TempNewBarOption = HorizontalBarOptions.Bottom_Only
                    Case HorizontalBarOptions.Top_Only
                        TempNewBarOption = HorizontalBarOptions.Top_Only

                End Select
            Case HorizontalBarOptions.Bottom_Only
                Select Case NewBarOption
                    Case HorizontalBarOptions.Top_And_Bottom
                        TempNewBarOption = HorizontalBarOptions.Bottom_Only
                    Case HorizontalBarOptions.Bottom_Only
                        TempNewBarOption = HorizontalBarOptions.Bottom_Only
                    Case HorizontalBarOptions.Top_Only
                        TempNewBarOption = HorizontalBarOptions.None
                End Select
            Case HorizontalBarOptions.Top_Only
                Select Case NewBarOption
                    Case HorizontalBarOptions.Top_And_Bottom
                        TempNewBarOption = HorizontalBarOptions.Top_Only
                    Case HorizontalBarOptions.Bottom_Only
                        TempNewBarOption = HorizontalBarOptions.None
                    Case HorizontalBarOptions.Top_Only
                        TempNewBarOption = HorizontalBarOptions.Top_Only
                End Select
            Case HorizontalBarOptions.None
                TempNewBarOption = HorizontalBarOptions.None
            Case Else
        End Select

        BaseBarOption = TempNewBarOption
    End Sub
    ''' <summary>
    ''' Vertical counterpart of the overload above, working on the left and right sides; for
    ''' example, base Right_Only with new Left_Only gives None, and base Left_And_Right with new
    ''' Right_Only gives Right_Only.
    ''' </summary>
    Private Sub CompareBarOptions(ByRef BaseBarOption As VerticalBarOptions, ByVal NewBarOption As VerticalBarOptions)
        Dim TempNewBarOption As VerticalBarOptions

        Select Case NewBarOption
            Case VerticalBarOptions.None
                TempNewBarOption = VerticalBarOptions.None
        End Select

        Select Case BaseBarOption
            Case VerticalBarOptions.Left_And_Right
                Select Case NewBarOption
                    Case VerticalBarOptions.Left_And_Right
                        TempNewBarOption = VerticalBarOptions.Left_And_Right
                    Case VerticalBarOptions.Left_Only
                        TempNewBarOption = VerticalBarOptions.Left_Only
                    Case VerticalBarOptions.Right_Only
                        TempNewBarOption = VerticalBarOptions.Right_Only
                End Select
            Case VerticalBarOptions.Right_Only
                Select Case NewBarOption
                    Case VerticalBarOptions.Left_And_Right
                        TempNewBarOption = VerticalBarOptions.Right_Only
                    Case VerticalBarOptions.Left_Only
                        TempNewBarOption = VerticalBarOptions.None
                    Case VerticalBarOptions.Right_Only
                        TempNewBarOption = VerticalBarOptions.Right_Only
                End Select
            Case VerticalBarOptions.Left_Only
                Select Case NewBarOption
                    Case VerticalBarOptions.Left_And_Right
                        TempNewBarOption = VerticalBarOptions.Left_Only
                    Case VerticalBarOptions.Left_Only
                        TempNewBarOption = VerticalBarOptions.Left_Only
                    Case VerticalBarOptions.Right_Only
                        TempNewBarOption = VerticalBarOptions.None
                End Select
            Case VerticalBarOptions.None
                TempNewBarOption = VerticalBarOptions.None
        End Select
        BaseBarOption = TempNewBarOption
    End Sub
    ''' <summary>
    ''' Derives the prairie bar spacing from the standard daylight opening size, never letting it
    ''' fall below the minimum daylight opening, and writes it to every glass.
    ''' </summary>
    Private Sub SetStandardPrairieNum()
        Dim DOSize As Single
        Dim ConvertedDOSize As Single
        Dim ConvertFromOpening As Boolean
        Dim SpacingAmount As Single
        Dim g As Glass

        ConvertedDOSize = JoineryI.MinDaylightOpening

        ' The loop body reads only JoineryI, so each pass assigns the same values; with no glass,
        ' DOSize stays 0 and ConvertFromOpening stays False.
        For Each g In glass
            If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Based_From_OS_Frame Then
                ConvertFromOpening = False
            Else
                ConvertFromOpening = True
            End If
            DOSize = JoineryI.StandardDOSize
        Next
        ' SpacingAmount is the larger of the two sizes; for example, a StandardDOSize of 3 against
        ' a minimum of 4 gives 4.
        If DOSize > ConvertedDOSize Then
            SpacingAmount = DOSize
        Else
            SpacingAmount = ConvertedDOSize
        End If

        ' For any start point other than the frame, the spacing also goes into both daylight
        ' opening questions. The bar spacing is then shifted by the distance from the window's
        ' StartY to the point where division starts.
        If ConvertFromOpening Then
            For Each g In glass
                g.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = SpacingAmount
                g.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = SpacingAmount
                If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Based_From_DaylightOpening Then
                    ' For example, a spacing of 4 with DOStartY 12.5 and window StartY 10 gives a
                    ' Grille Bar Spacing of 6.5; any other start point leaves the question
                    ' unchanged here.
                    g.Questions("Grille Bar Spacing").CurrentFloatValue = SpacingAmount + g.DOStartY - window.StartY
                ElseIf (JoineryI.DivisionStartPoint = DivisionStartPointEnum.Based_From_Glass) Then
                    g.Questions("Grille Bar Spacing").CurrentFloatValue = SpacingAmount + g.StartY - window.StartY
                End If
            Next
        Else
            For Each g In glass
                g.Questions("Grille Bar Spacing").CurrentFloatValue = SpacingAmount
                g.Questions("Grille Bar Spacing").CurrentFloatValue = SpacingAmount
            Next
        End If


        ' A bar-to-bar spacing of zero or less is replaced by 2 and saved back onto JoineryI, so
        ' later readers of JoineryI also see 2.
        If JoineryI.StandardBarToBarSpacing <= 0 Then JoineryI.StandardBarToBarSpacing = 2

        Select Case JoineryI.PatternType
            ' For Ladder and DblPrairie, the bar-to-bar spacing overwrites the Grille Bar Spacing
            ' set above on every glass.
            Case PatternTypes.Ladder, PatternTypes.DblPrairie
                For Each g In glass
                    g.Questions("Grille Bar Spacing").CurrentFloatValue = JoineryI.StandardBarToBarSpacing
                Next
        End Select

    End Sub

    ' get the glass's division type question. if any of the glass should not have a grille
    ' validate the rest for standard subdivision type
    ' every glass with default typical
    Private Sub ValidateGAIandGlass()
        Dim i As Integer
        Dim bFoundTypicalAnswer As Boolean
        Dim answer As Answer
        Dim question As Question
        ' Holds one flag per glass; with no glass the array is empty, with an upper bound of -1,
        ' and both loops below are skipped.
        Dim bAllGlassValid(glass.Count - 1) As Boolean

        ' default all glass to allow grille
        For i = 0 To UBound(bAllGlassValid)
            bAllGlassValid(i) = True
        Next

        ' The overload receives the array and can clear the flags of glass that may not carry a
        ' grille; arrays are reference types, so its changes are seen here.
        ValidateGAIandGlass(bAllGlassValid)

        For i = 0 To glass.Count - 1
            'if it is not a valid glass i.e. empty or glass for zone
            question = glass(i).Questions("Grille Division Type")
            ' A valid glass that was locked gets a new answer. If the Typical answer is visible
            ' and some backend name contains Typical, it moves to Typical. If Typical is hidden
            ' and no backend name contains Typical, it moves to Custom.
            If bAllGlassValid(i) Then
                If question.Locked Then
                    ' The flag is reset for each glass, so a match found on an earlier glass does
                    ' not carry over.
                    bFoundTypicalAnswer = False
                    If question.Answers("Typical").Visible Then
                        For Each answer In question.Answers
                            If InStr(answer.BackendName, "Typical") > 0 Then
                                bFoundTypicalAnswer = True
                                Exit For
                            End If
                        Next

                        If bFoundTypicalAnswer Then question.CurrentAnswer = question.Answers("Typical")
                    Else
                        For Each answer In question.Answers
                            If InStr(answer.BackendName, "Typical") > 0 Then
                                bFoundTypicalAnswer = True
                                Exit For
                            End If
                        Next

                        If Not bFoundTypicalAnswer Then question.CurrentAnswer = question.Answers("Custom")
                    End If
                End If
                ' Every valid glass ends up unlocked, whether it was locked before or not.
                question.Locked = False
            Else
                ' Glass that may not carry a grille is forced to None and locked; a later call
                ' with the glass valid undoes this through the locked branch above.
                question.CurrentAnswer = question.Answers("None")
                question.Locked = True
            End If
        Next
    End Sub
End Class
