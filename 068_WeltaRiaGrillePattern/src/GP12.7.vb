' Decides which answers a glass's grille questions offer, from the joinery rules for the pattern,
' the company maximums and the opening's size. SetAnswerVisibility first gates the Pattern
' Configuration choices. It then bounds Number Wide and Number High between a floor set by the
' pattern and a ceiling set by the size, and bounds Number of Radius Bars from the current Number
' Wide and Number High. Last, it filters Number of Spokes for Split Hub. The order matters because
' later stages read current answers that earlier stages may have moved, so a Number Wide answer
' changed here changes the radius-bar limit computed below.
Imports System.Math
Imports ZALDETIA.Paradigm.Utility
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.WindowFramework
Imports ZALDETIA.GlazingPlus.Pricing

Partial Public Class GP12
	Inherits clsGrillePattern

#Region " Globals "

#End Region

#Region "Answer Visibility"

	''' <summary>
	''' Changes the questions of oglass in place. It assigns JoineryI before anything else because
	''' every stage below reads its flags.
	''' </summary>
	Private Sub SetAnswerVisibility(ByVal oglass As Glass)
		Dim intMost As Integer
		Dim intLeast As Integer
		Dim answer As Answer
		Dim question As Question
		Dim i As Integer
		Dim iMaxGridW As Single
		Dim iMaxHStart As Single
		Dim lnghStile As Single
		Dim dblMin As Single
		Dim iW As Single
		' The minimum spacing passed to GetMaxNum for every count derived from a width or height.
		Dim dblMinDistance As Single = Grilleapp.MinDistance

		' Supplies iMaxGridW, which caps Number Wide, and lnghStile, which caps radius bars for
		' shapes outside the curved and pentagonal groups; iMaxHStart is not read in this method.
		GetCompanyMaximums(oglass, iMaxGridW, iMaxHStart, lnghStile)

		JoineryI = GetJoineryTypeForPattern(oglass)

		' Set default values
		Dim dblHardMin As Single
		Dim dblLeast As Single

		Select Case oglass.GlassShape
			Case WindowTypes.Circle

			Case WindowTypes.CornerRadius

			Case WindowTypes.DoubleCircleCornerRadius

			Case WindowTypes.DoubleCircleRectangular

			Case WindowTypes.Eyebrow

			Case WindowTypes.HalfCircle

			Case WindowTypes.LHexagon

			Case WindowTypes.LShaped

			Case WindowTypes.Octagonal

			Case WindowTypes.Pentagonal

			Case WindowTypes.Quartercircle

			Case WindowTypes.Radius

			Case WindowTypes.RadiusWithSidelights

			Case WindowTypes.Trapezoid

			Case WindowTypes.Triangle

		End Select

		' Each of the four answers is hidden first and shown again only when its JoineryI flag
		' allows it. A missing answer is skipped, and other answers are left as they were.
		question = oglass.Questions("Pattern Configuration")
		If Not IsNothing(question) Then
			answer = question.Answers("Closed Hub")
			If Not IsNothing(answer) Then
				answer.Visible = False
				If JoineryI.ClosedHubValid Then
					answer.Visible = True
				End If
			End If
			answer = question.Answers("Border")
			If Not IsNothing(answer) Then
				answer.Visible = False
				If JoineryI.BorderValid Then
					answer.Visible = True
				End If
			End If

			answer = question.Answers("Top Horizontal Ladder")
			If Not IsNothing(answer) Then
				answer.Visible = False
				If JoineryI.TopHorizontalLadderValid Then
					answer.Visible = True
				End If
			End If

			answer = question.Answers("Split Hub")
			If Not IsNothing(answer) Then
				answer.Visible = False
				If JoineryI.SplitHubValid Then
					answer.Visible = True
				End If
			End If
		End If

		question = oglass.Questions("Number Wide")

		' Hard floor for Number Wide; for example, Closed Hub on a pentagon with 3 radius bars
		' gives 3 + 2 = 5.
		Select Case oglass.Questions("Pattern Configuration").CurrentStringValue
			Case "Verticals End at Horizontal"
				dblHardMin = 4
				Select Case oglass.GlassShape
					Case WindowTypes.Pentagonal
						dblHardMin = oglass.Questions("Number of Radius Bars").CurrentFloatValue + 2
				End Select
			Case "Closed Hub", "Solid Hub", "Split Hub"
				dblHardMin = 4
				Select Case oglass.GlassShape
					Case WindowTypes.Pentagonal
						dblHardMin = oglass.Questions("Number of Radius Bars").CurrentFloatValue + 2
				End Select
			Case Else
				dblHardMin = 3
				Select Case oglass.GlassShape
					Case WindowTypes.Pentagonal
						dblHardMin = 2
				End Select
		End Select

		' TwoWideVisible lowers only the default floor of 3, giving 2, and never for pentagons.
		If JoineryI.TwoWideVisible And dblHardMin = 3 Then
			Select Case oglass.GlassShape
				Case WindowTypes.Pentagonal
				Case Else
					dblHardMin -= 1
			End Select
		End If

		' A count of bars is one less than a count of daylight spaces, so the floor drops by one;
		' for example, Closed Hub on a rectangle counted in bars gives 4 - 1 = 3.
		If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
			dblHardMin -= 1
		End If

		' dblLeast is the softer floor used by the hub filtering below; on pentagons it is 2, or 1
		' when counting bars.
		dblLeast = dblHardMin
		Select Case oglass.GlassShape
			Case WindowTypes.Pentagonal
				dblLeast = 2
		End Select

		If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars And oglass.GlassShape = WindowTypes.Pentagonal Then
			dblLeast -= 1
		End If

		If question.Visible = True Then
			' The ceiling is the count GetMaxNum returns for the daylight-opening width. It is
			' capped by iMaxGridW only when that value is positive.
			dblMin = GetMaxNum(oglass.DOWidth, dblMinDistance)
			If iMaxGridW > 0 And dblMin > iMaxGridW Then dblMin = iMaxGridW
			Dim iHgt As Single

			' Centred hub patterns may not be wider than the count that fits the height; a width
			' count above it is cut to one less than the height count.
			Select Case JoineryI.HorizontalDivisionReference
				Case HorizontalDivisionReference.NumberHigh_At_Center
					Select Case oglass.Questions("Pattern Configuration").CurrentStringValue
						Case "Closed Hub", "Solid Hub", "Split Hub"
							iHgt = GetMaxNum(oglass.Height, dblMinDistance)
							If dblMin > iHgt Then dblMin = iHgt - 1
					End Select
			End Select

			If Not IsNothing(oglass.Questions("Pattern Configuration")) Then
				Select Case oglass.Questions("Pattern Configuration").CurrentStringValue
					Case "Border"
						' Border fixes the ceiling at 4 whatever the size. The next line still
						' lifts it to dblLeast.
						dblMin = 4
				End Select
			End If

			If dblMin < dblLeast Then dblMin = dblLeast
			If dblMin > 0 Then
				' Answers fall into three bands: above the ceiling (hidden), below the hard floor
				' (hidden), and the rest (shown). A current answer that becomes hidden moves to
				' the boundary answer, looked up by numeric value, and QuestionChangeLogic and
				' DefaultNumSpokes run again so dependent questions follow.
				For Each answer In question.Answers
					If answer.FloatValue > dblMin Then
						answer.Visible = False
						If question.CurrentFloatValue = answer.FloatValue Then
							question.CurrentAnswer = question.Answers(dblMin)
							QuestionChangeLogic(question, question)
							DefaultNumSpokes(oglass, dblMin)
						End If
					ElseIf answer.FloatValue < dblHardMin Then
						answer.Visible = False
						If question.CurrentFloatValue = answer.FloatValue Then
							question.CurrentAnswer = question.Answers(dblHardMin)
							QuestionChangeLogic(question, question)
							DefaultNumSpokes(oglass, dblHardMin)
						End If
					Else
						answer.Visible = True

						Select Case oglass.Questions("Pattern Configuration").CurrentStringValue
							Case "Closed Hub", "Solid Hub", "Split Hub"
								' This parity test reads window.WindowType rather than the glass
								' shape. With daylight openings, 5 gives 2.5 against CInt 2 and is
								' hidden, while 6 stays. Counting bars, 4 gives 2.5 and is hidden,
								' while 5 gives 3 and stays, so both allow only an even number of
								' spaces.
								Select Case window.WindowType
									Case WindowTypes.Pentagonal
										If answer.FloatValue < dblLeast Then answer.Visible = False
									Case Else
										If answer.FloatValue / 2 <> CInt(answer.FloatValue / 2) And _
											JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then

											answer.Visible = False
										ElseIf (answer.FloatValue + 1) / 2 <> CInt((answer.FloatValue + 1) / 2) And _
											JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then

											answer.Visible = False
										ElseIf answer.FloatValue < dblLeast Then
											answer.Visible = False

										End If
								End Select
						End Select
					End If
				Next answer
			End If
		End If

		question = oglass.Questions("Number High")
		If question.Visible = True Then
			Dim dblActualMin As Single
			Dim iHgt As Single

			dblActualMin = 0

			' Floor for Number High by pattern; patterns not listed keep 0.
			Select Case oglass.Questions("Pattern Configuration").CurrentStringValue
				Case "Verticals End at Horizontal"
					dblActualMin = 3
					Select Case JoineryI.HorizontalDivisionReference
						Case HorizontalDivisionReference.NumberHigh_At_Center
							dblActualMin = oglass.Questions("Number of Radius Bars").CurrentFloatValue + 2
					End Select
				Case "Standard", "Ladder", "Border"
					dblActualMin = 2
				Case "Top Horizontal Ladder"
					dblActualMin = 4
				Case "Closed Hub", "Split Hub"
					dblActualMin = 2
					Select Case JoineryI.HorizontalDivisionReference
						Case HorizontalDivisionReference.NumberHigh_At_Center
							dblActualMin = oglass.Questions("Number of Radius Bars").CurrentFloatValue + 1
					End Select
			End Select

			' The side reference lowers the floor by 1 and the rectangle reference by 2, and
			' counting bars lowers it by another 1; for example, Top Horizontal Ladder by
			' rectangle counted in bars gives 4 - 2 - 1 = 1.
			Select Case JoineryI.HorizontalDivisionReference
				Case HorizontalDivisionReference.NumberHigh_At_Center
				Case HorizontalDivisionReference.NumberHigh_At_Side
					dblActualMin -= 1
				Case HorizontalDivisionReference.NumberHighByRectangle
					dblActualMin -= 2
			End Select

			If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
				dblActualMin -= 1
			End If

			' The height comes from Frame Short Side only for the listed shapes. Other shapes
			' leave iHgt at 0, which skips all Number High filtering below.
			If Not IsNothing(window.Dimensions("Frame Short Side")) Then
				Select Case oglass.GlassShape
					Case WindowTypes.Pentagonal
						iHgt = window.Dimensions("Frame Short Side").Value
					Case WindowTypes.Quartercircle, WindowTypes.Rectangle, WindowTypes.HalfCircle, WindowTypes.Cathedral, WindowTypes.Radius, WindowTypes.Trapezoid, WindowTypes.Triangle
						iHgt = window.Dimensions("Frame Short Side").Value
				End Select
			End If

			If iHgt > 0 Then
				' Effective height is the frame short side minus the glass's offset from the
				' window start, half a bar thickness and LightSpeedHeightOffset.
				iHgt = iHgt - (oglass.DOStartY - window.StartY) - _
				Grilleapp.BarThickness / 2 - JoineryI.LightSpeedHeightOffset


				dblMin = GetMaxNum(iHgt, dblMinDistance)
				' The size-based ceiling is never allowed below the pattern floor.
				If dblMin <= dblActualMin Then dblMin = dblActualMin

				If Not IsNothing(oglass.Questions("Pattern Configuration")) Then
					Select Case oglass.Questions("Pattern Configuration").CurrentStringValue
						' Border replaces the ceiling with 3, less 1 for the side reference or 2
						' for the rectangle reference; other patterns lose 1 only for the
						' rectangle reference.
						Case "Border"
							dblMin = 3
							Select Case JoineryI.HorizontalDivisionReference
								Case HorizontalDivisionReference.NumberHigh_At_Center
								Case HorizontalDivisionReference.NumberHigh_At_Side
									dblMin -= 1
								Case HorizontalDivisionReference.NumberHighByRectangle
									dblMin -= 2
							End Select

						Case Else
							Select Case JoineryI.HorizontalDivisionReference
								Case HorizontalDivisionReference.NumberHigh_At_Center
								Case HorizontalDivisionReference.NumberHigh_At_Side
								Case HorizontalDivisionReference.NumberHighByRectangle
									dblMin -= 1
							End Select

					End Select
				End If

				' And binds tighter than Or, so filtering runs when the ceiling is positive, or
				' when ceiling and floor are both zero. Unlike Number Wide, a moved current answer
				' here does not rerun QuestionChangeLogic.
				If dblMin > 0 Or dblMin = 0 And dblActualMin = 0 Then
					For Each answer In question.Answers
						If answer.FloatValue > dblMin Then
							answer.Visible = False
							If question.CurrentFloatValue = answer.FloatValue Then
								question.CurrentAnswer = question.Answers(dblMin)
							End If
						ElseIf answer.FloatValue < dblActualMin Then
							answer.Visible = False
							If question.CurrentFloatValue = answer.FloatValue Then
								question.CurrentAnswer = question.Answers(dblActualMin)
							End If
						Else
							answer.Visible = True
						End If
					Next
				End If
			End If
		End If

		' Do the Radius Bar Number of Answers
		dblMin = GetMaxNum(oglass.DOWidth, dblMinDistance)

		' The value -1 means skip the generic radius-bar block at the end. The curved and
		' pentagonal branches reset it to -1 after doing their own filtering, so only the Case
		' Else branch reaches that block.
		Dim maxnumber As Single = -1
		Select Case oglass.GlassShape
			' Curved shapes: every radius-bar answer is hidden, then answers 1 to maxnumber are
			' shown again.
			Case WindowTypes.DoubleCircleRectangular, WindowTypes.Radius, WindowTypes.RadiusWithSidelights, WindowTypes.DoubleCircleCornerRadius, WindowTypes.Circle, WindowTypes.HalfCircle, WindowTypes.CornerRadius, WindowTypes.Quartercircle
				Dim iHgt As Single

				oglass.Questions("Number of Radius Bars").HideAllAnswers()

				' Figure out the maximum number of radius bars
				If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
					' The limit is about half the Number Wide count. With daylight openings, 6
					' gives 6/2 - 1 = 2 and 7 gives (7 - 1)/2 = 3. Counting bars, 5 gives 6/2 - 1
					' = 2 and 6 gives 6/2 = 3.
					If oglass.Questions("Number Wide").CurrentFloatValue / 2 = CInt(oglass.Questions("Number Wide").CurrentFloatValue / 2) Then
						maxnumber = oglass.Questions("Number Wide").CurrentFloatValue / 2 - 1
					Else
						maxnumber = (oglass.Questions("Number Wide").CurrentFloatValue - 1) / 2
					End If
				Else
					If (oglass.Questions("Number Wide").CurrentFloatValue + 1) / 2 = CInt((oglass.Questions("Number Wide").CurrentFloatValue + 1) / 2) Then
						maxnumber = (oglass.Questions("Number Wide").CurrentFloatValue + 1) / 2 - 1
					Else
						maxnumber = (oglass.Questions("Number Wide").CurrentFloatValue + 1 - 1) / 2
					End If
				End If
				' OK, set a default max if the other stuff didn't set it.
				If JoineryI.MaxNumberOfRadiusBars <= 0 Then
					' For hub patterns a non-positive limit is kept, so the cap below brings
					' maxnumber down to it and no answer is shown.
					Select Case oglass.Questions("Pattern Configuration").CurrentStringValue
						Case "Closed Hub", "Solid Hub", "Split Hub"
							'Do Nothing
						Case Else
							JoineryI.MaxNumberOfRadiusBars = 1
					End Select
				End If

				' Correct for maximums
				If maxnumber > JoineryI.MaxNumberOfRadiusBars Then maxnumber = JoineryI.MaxNumberOfRadiusBars

				' Counting bars, Number High is raised by one so it is compared as a count of
				' spaces.
				If Not IsNothing(oglass.Questions("Number High")) Then
					iHgt = oglass.Questions("Number High").CurrentFloatValue
					If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then iHgt += 1
				End If

				If Not IsNothing(oglass.Questions("Number Wide")) Then
					iW = oglass.Questions("Number Wide").CurrentFloatValue
				End If

				' With the centre reference there are fewer radius bars than Number High spaces.
				Select Case JoineryI.HorizontalDivisionReference
					Case HorizontalDivisionReference.NumberHigh_At_Center
						If maxnumber > iHgt - 1 Then maxnumber = iHgt - 1
				End Select

				' Reset everything
				intLeast = 0
				' Answers are looked up by index, and missing ones are skipped. Fewer than two
				' shown answers lock the question; this method only ever sets Locked to True.
				For i = 1 To maxnumber
					If Not oglass.Questions("Number of Radius Bars").Answers(i) Is Nothing Then
						oglass.Questions("Number of Radius Bars").Answers(i).Visible = True
						intLeast += 1
					End If
				Next i

				If intLeast <= 1 Then
					oglass.Questions("Number of Radius Bars").Locked = True
				End If

				' If the current answer is hidden, each visible answer is assigned in turn, so the
				' last visible one ends up current. With none visible, the current answer stays.
				For Each answer In oglass.Questions("Number of Radius Bars").Answers
					If answer.FloatValue = oglass.Questions("Number of Radius Bars").CurrentFloatValue Then
						If Not answer.Visible Then
							For Each answer2 As Answer In oglass.Questions("Number of Radius Bars").Answers
								If answer2.Visible Then oglass.Questions("Number of Radius Bars").CurrentAnswer = answer2
							Next answer2
						End If
						Exit For
					End If
				Next answer
				' Reset so the generic block below does not hide answers again.
				maxnumber = -1

			Case WindowTypes.Pentagonal
				Dim iHgt As Single

				oglass.Questions("Number of Radius Bars").HideAllAnswers()

				' Figure out the maximum number of radius bars
				If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
					' Pentagons allow one radius bar per space: Number Wide - 1 with daylight
					' openings, or Number Wide itself when counting bars.
					maxnumber = oglass.Questions("Number Wide").CurrentFloatValue - 1
				Else
					maxnumber = oglass.Questions("Number Wide").CurrentFloatValue
				End If

				' Unlike curved shapes, the default limit of 1 applies to every pattern here.
				If JoineryI.MaxNumberOfRadiusBars <= 0 Then JoineryI.MaxNumberOfRadiusBars = 1

				' Reset everything
				intLeast = 0
				If Not IsNothing(oglass.Questions("Number High")) Then iHgt = oglass.Questions("Number High").CurrentFloatValue
				If Not IsNothing(oglass.Questions("Number Wide")) Then iW = oglass.Questions("Number Wide").CurrentFloatValue

				Select Case JoineryI.HorizontalDivisionReference
					Case HorizontalDivisionReference.NumberHigh_At_Center
						If maxnumber > iHgt - 1 Then
							Select Case JoineryI.WideHighReference
								Case WideHighReference.Daylight_Opening
									maxnumber = iHgt - 1
								Case WideHighReference.Number_Of_Bars
									maxnumber = iHgt
							End Select
						End If
				End Select

				' Correct for maximums
				If maxnumber > JoineryI.MaxNumberOfRadiusBars Then maxnumber = JoineryI.MaxNumberOfRadiusBars

				' For hub patterns this overrides the caps above, so their limit is Number Wide
				' itself.
				Select Case oglass.Questions("Pattern Configuration").CurrentStringValue
					Case "Closed Hub", "Solid Hub", "Split Hub"
						maxnumber = oglass.Questions("Number Wide").CurrentFloatValue
					Case "Verticals End at Horizontal"
						Select Case JoineryI.HorizontalDivisionReference
							Case HorizontalDivisionReference.NumberHigh_At_Center
								maxnumber -= 1
						End Select
				End Select

				For i = 1 To maxnumber
					If Not oglass.Questions("Number of Radius Bars").Answers(i) Is Nothing Then
						oglass.Questions("Number of Radius Bars").Answers(i).Visible = True
						intLeast += 1
					End If
				Next i

				If intLeast <= 1 Then oglass.Questions("Number of Radius Bars").Locked = True

				For Each answer In oglass.Questions("Number of Radius Bars").Answers
					If answer.FloatValue = oglass.Questions("Number of Radius Bars").CurrentFloatValue Then
						If Not answer.Visible Then
							For Each answer2 As Answer In oglass.Questions("Number of Radius Bars").Answers
								If answer2.Visible Then oglass.Questions("Number of Radius Bars").CurrentAnswer = answer2
							Next answer2
						End If
						Exit For
					End If
				Next answer
				maxnumber = -1

			Case Else
				' Other shapes allow one less than the count GetMaxNum gives for the width.
				maxnumber = dblMin - 1
		End Select

		intLeast = 0
		If maxnumber >= 0 Then
			' lnghStile caps the limit only when it is non-negative.
			If maxnumber > lnghStile And lnghStile >= 0 Then
				maxnumber = lnghStile
			End If

			If maxnumber >= 0 Then
				For Each answer In oglass.Questions("Number of Radius Bars").Answers
					If answer.FloatValue > maxnumber Then
						answer.Visible = False
						If answer.FloatValue = oglass.Questions("Number of Radius Bars").CurrentFloatValue Then
							' The replacement is looked up by the string form of maxnumber, not by
							' index.
							oglass.Questions("Number of Radius Bars").CurrentAnswer = oglass.Questions("Number of Radius Bars").Answers(CStr(maxnumber))
						End If
					Else
						answer.Visible = True
						intLeast += 1
					End If
				Next answer
			End If

			If intLeast <= 1 Then
				oglass.Questions("Number of Radius Bars").Locked = True
			End If
		End If

		Select Case oglass.Questions("Pattern Configuration").CurrentStringValue

			' Since intMost is 5, spoke counts below 5 and even counts of 5 or more are hidden.
			' Odd counts of 5 or more keep their visibility, so 4 and 6 are hidden while 5 and 7
			' are unchanged.
			Case "Split Hub"
				question = oglass.Questions("Number of Spokes")
				If Not IsNothing(question) Then
					For Each answer In question.Answers
						intMost = 5
						intLeast = answer.FloatValue
						Select Case intLeast
							Case Is >= intMost
								Select Case intLeast Mod 2
									Case 0
										answer.Visible = False
									Case 1

								End Select
							Case Else
								answer.Visible = False
						End Select
					Next answer
				End If
		End Select
	End Sub

#End Region

End Class
