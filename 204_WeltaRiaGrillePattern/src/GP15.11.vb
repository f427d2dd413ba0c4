' Decides, for one glass pane of this grille pattern, which questions and answers are visible and
' locked, and which answers are forced. It does this from the pane's shape family (GetGlassShape),
' the joinery settings (GetJoineryTypeForPattern) and the answers already chosen. The steps run in
' a fixed order, because later steps read the Visible and CurrentStringValue state that earlier
' steps set. For example, Hub Type depends on Number of Spokes and Springline Type, and Solid Hub
' Radius depends on Hub Type. The class-level glass collection, window and Questions are shared
' with the helper calls. The last steps are prairie and ladder overrides, then
' SetSpecifyVisibility, SetAnswerVisibility and SetBringThroughVisibility.
Option Explicit On 
Imports System
Imports System.Math
Imports ZALDETIA.Utilities
Imports ZALDETIA.CommonLibrary
Partial Public Class GP15
	Inherits clsGrillePattern

	''' <summary>
	''' oGlass is compared against the class's glass collection, so it should be one of its panes.
	''' Questions such as "Number Wide", "Number High", "Lower Rectangle Pattern" and "Hub Type" are
	''' used without a Nothing check, so the pane must carry them. Others, such as "Radius Bar
	''' Type", "Solid Hub Radius" and "Distance to Scallop", are checked first.
	''' </summary>
	Private Sub SetVisibility(ByVal oGlass As Glass)
		Dim shapefamily As WindowTypes 'This is the shape family number
		Dim shapeNum As FacingTypes 'This is the shape number
		Dim bIsFirstGlass As Boolean
		' Scratch counts. HighHorz is the Number Wide value, plus 1 when counting bars. WideVert
		' is the column count derived from it.
		Dim WideVert As Single
		Dim HighHorz As Single

		Dim votAns As Answer
		Dim votGlassQuest As Question
		Dim votAns2 As Answer
		Dim joinInfo As JoineryInfo
		Dim i As Integer

		Dim kMaxBars As Integer
		' Filled by GetCompanyMaximums. Zero hides Number of Radius Bars, and a non-negative value
		' caps how many bars can be chosen.
		Dim iMaxRadials As Integer
		Dim kMaxArchs As Integer
		' True only for rectangle and the shape families listed below. False forces the division
		' type to "None" and locked, and that lock is kept later when other questions are
		' unlocked.
		Dim bSolidHubValid As Boolean
		Dim bShowCloseHub As Boolean
		Dim bShowSplitHub As Boolean
		Dim prairieSize As Single
		Dim sSpecifyHubDimension As Single
		Dim sSpecifyHubWidthOrHeight As Single

		'Determine the window shape
		GetGlassShape(oGlass, shapefamily, shapeNum)

		' Families not listed here cannot take a grille division, so the next block pins the
		' answer to "None".
		Select Case shapefamily
			Case WindowTypes.rectangle
				bSolidHubValid = True
			Case 12, 13, WindowTypes.MinnLoadBearingArch, 15, _
			16, 18, 20, WindowTypes.Circle, 21, 22, 26, 27, _
			17, 19, 23, 24, WindowTypes.StraightTopArch, 29
				bSolidHubValid = True
			Case Else
				bSolidHubValid = False
		End Select
		' "None" is made visible before it is selected, so the forced answer can be shown even
		' when the multi-pane rule below would hide it.
		If bSolidHubValid = False Then
			votGlassQuest = oGlass.Questions("Grille Division Type")
			votAns = votGlassQuest.Answers("None")
            votAns.Visible = True
            votGlassQuest.CurrentAnswer = votAns
			votGlassQuest.Locked = True
		End If

		' Stays True for a single pane. With two or more panes it is False for any pane other than
		' glass(0). It only matters for locking the division type under a "Typical" division.
		bIsFirstGlass = True
		If glass.Count >= 2 Then

			If oGlass Is glass(0) Then
				'This is the center glass
				bIsFirstGlass = True
			Else
				bIsFirstGlass = False
			End If
		End If

		If glass.Count > 1 Then

			'show "None" if the current and the first glass do not share the same start x and y OR
			'another glass earlier in the array has a division type (i.e. the first glass to have
			'the same start point has a division type).
			Dim bShowNoneAnswer As Boolean = True
			' The reference pane here is the last pane in the collection. Example with three panes
			' where panes 0 and 2 share a start point: for pane 2 the match sets the flag False,
			' and the loop stops at index 0 because that pane has the same start. So "None" stays
			' hidden. If pane 0 had a different start and a division other than "None", the flag
			' would flip back to True.
			If (oGlass.StartX = glass(glass.Count - 1).StartX) And (oGlass.StartY = glass(glass.Count - 1).StartY) Then
				bShowNoneAnswer = False
				For intIndex As Integer = 0 To glass.Count - 1
					If (oGlass.StartX = glass(intIndex).StartX) And (oGlass.StartY = glass(intIndex).StartY) Then
						Exit For
					End If
					If glass(intIndex).Questions("Grille Division Type").CurrentStringValue <> "None" Then
						bShowNoneAnswer = True
						Exit For
					End If
				Next

			End If
			' Only the "None" answer is touched here. The division type question itself is made
			' visible further down.
			oGlass.Questions("Grille Division Type").Answers("None").Visible = bShowNoneAnswer

		Else

			' A single pane is never offered "None".
			oGlass.Questions("Grille Division Type").Answers("None").Visible = False

		End If
		' The later steps read joinery flags from joinInfo. One of them, CustomSpecifyValid, is
		' cleared below for shape families that do not support Custom Specify.
		joinInfo = GetJoineryTypeForPattern(oGlass)
		' Set the "Number Style" description
		If (oGlass.StartX = glass(0).StartX) And (oGlass.StartY = glass(0).StartY) Then
			Dim bIsFirstGlassWithSameStartPoint As Boolean = False
			Dim glas As Glass
			Dim intGlassCount As Integer
			For Each glas In glass
				Dim strGlassDESCRIPTION As String
				strGlassDESCRIPTION = GetGlassDescription(glas, window.glass, window, joinInfo)

				' The flag is True when the pane's description is non-empty, or when the counter
				' is 1 (the second pane). It is reset after each call, so it applies to one pane
				' at a time.
				If Len(strGlassDESCRIPTION) > 0 Or intGlassCount = 1 Then
					bIsFirstGlassWithSameStartPoint = True
				End If

				SetGlassQuestionDescriptions(glas, strGlassDESCRIPTION, bIsFirstGlassWithSameStartPoint)
				bIsFirstGlassWithSameStartPoint = False

				strGlassDESCRIPTION = Nothing

				intGlassCount = intGlassCount + 1
			Next
		End If
		' Always shown, even when the shape family forced it to "None".
		oGlass.Questions("Grille Division Type").Visible = True

		' The empty cases deliberately keep the joinery's CustomSpecifyValid. Every other family
		' loses the "Custom Specify" answer.
		Select Case shapefamily
			Case 12, 13, WindowTypes.MinnLoadBearingArch, 15, _
			   18, 20, 21, WindowTypes.Circle, 27
				'do nothing
			Case 16, 22
			Case 19, 23
			Case WindowTypes.StraightTopArch
			Case Else
				joinInfo.CustomSpecifyValid = False

		End Select

		If joinInfo.CustomSpecifyValid = True Then
			oGlass.Questions("Grille Division Type").Answers("Custom Specify").Visible = True
		Else
			oGlass.Questions("Grille Division Type").Answers("Custom Specify").Visible = False
		End If

		' A "Typical" division locks every other question on this pane. The division type itself
		' is locked only on a pane that is not first, and only when the joinery asks for it. Any
		' other division unlocks every question, and the division type too unless the shape
		' family forced it to "None".
		If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then

			For Each votGlassQuest In oGlass.Questions

				' Backend names are compared without regard to case.
				If UCase(votGlassQuest.BackendName) <> UCase("Grille Division Type") Then
					votGlassQuest.Locked = True
				Else
					If bIsFirstGlass = False Then
						If joinInfo.LockMultiDLODivisionType = True Then
							votGlassQuest.Locked = True
						End If
					End If
				End If

			Next

		Else
			'Division type is not typical so unlock all questions
			For Each votGlassQuest In oGlass.Questions

				' When bSolidHubValid is False, the division type keeps the lock set when it was
				' forced to "None". Only the other questions are released.
				If bSolidHubValid = True Or UCase(votGlassQuest.BackendName) <> UCase("Grille Division Type") Then
					votGlassQuest.Locked = False
				End If

			Next
		End If

		' Everything up to the matching Else applies only to a real division. A "None" division
		' hides every question except the division type.
		If UCase(oGlass.Questions("Grille Division Type").CurrentStringValue) <> "NONE" Then


			' rectangle shape type
			If (oGlass.Questions("Rectangle Shape Type") Is Nothing) = False Then
				If (oGlass.GlassShape = WindowTypes.rectangle) Or (oGlass.GlassShape = WindowTypes.GrillePattern And window.WindowType = WindowTypes.rectangle) Then
					If joinInfo.RectangleAppliedasSunburst = False Then
						oGlass.Questions("Rectangle Shape Type").Visible = False
						oGlass.Questions("Rectangle Shape Type").CurrentAnswer = oGlass.Questions("Rectangle Shape Type").Answers("Rectangle")
					Else
						oGlass.Questions("Rectangle Shape Type").Answers.HideAllAnswers()
						If window.glass.Count <> 1 Then
							oGlass.Questions("Rectangle Shape Type").Answers("Rectangle").Visible = True
						End If

						oGlass.Questions("Rectangle Shape Type").Answers("Symmetrical").Visible = True

						Try
						Catch
						End Try

						'answer visibility
						If oGlass.Questions("Rectangle Shape Type").VisibleAnswerCount >= 1 Then
							oGlass.Questions("Rectangle Shape Type").Visible = True
						Else
							oGlass.Questions("Rectangle Shape Type").Visible = False
						End If
						'check if the current answer selected is visible
						ValidateCurrentAnswer(oGlass.Questions("Rectangle Shape Type"))
						' The shape is read again after the answer is validated, so the later
						' branches use the shape family that the current Rectangle Shape Type
						' answer produces.
						GetGlassShape(oGlass, shapefamily, shapeNum)
					End If
				Else
					oGlass.Questions("Rectangle Shape Type").Visible = False
				End If
			End If


			'No additional options for rectangular grille patterns
			If (oGlass.Questions("Additional Rectangle Options") Is Nothing) = False Then
				' Hidden by default. It is shown only when a rectangular pane reports a shape
				' family other than rectangle, which means Rectangle Shape Type turned it into
				' another shape.
				oGlass.Questions("Additional Rectangle Options").Visible = False
				If (oGlass.GlassShape = WindowTypes.rectangle) Or (oGlass.GlassShape = WindowTypes.GrillePattern And window.WindowType = WindowTypes.rectangle) Then
					If shapefamily <> WindowTypes.rectangle Then
						oGlass.Questions("Additional Rectangle Options").Visible = True
					End If
				End If
			End If

			' Hidden by default, then decided per shape. Example for family 15: if window StartY
			' is 0 and Frame Short Side is 20, a pane starting at Y = 20 is forced to "No", locked
			' and hidden.
			oGlass.Questions("Lower Rectangle Pattern").Visible = False
			If (oGlass.GlassShape = WindowTypes.rectangle) And (shapefamily <> WindowTypes.rectangle) Then
				If (oGlass.Questions("Rectangle Shape Type") Is Nothing) = False Then
					If oGlass.Questions("Rectangle Shape Type").CurrentStringValue = "Symmetrical" Then
						oGlass.Questions("Lower Rectangle Pattern").Visible = True
					End If
				End If
			Else
				' The rectangle family always gets "Yes" and the catch-all always gets "No", both
				' hidden. This lets the Number High/Wide logic below read a definite answer.
				Select Case shapefamily
					Case 16, 22, 27
						oGlass.Questions("Lower Rectangle Pattern").Visible = True
					Case WindowTypes.MinnLoadBearingArch, 15
						If joinInfo.LowerRectangleYes_NoValid = True Then
							If shapefamily = WindowTypes.MinnLoadBearingArch Then
								oGlass.Questions("Lower Rectangle Pattern").Visible = True
							Else
								oGlass.Questions("Lower Rectangle Pattern").Visible = True
								If oGlass.StartY >= window.StartY + window.Dimensions("Frame Short Side").Value Then
									oGlass.Questions("Lower Rectangle Pattern").CurrentAnswer = oGlass.Questions("Lower Rectangle Pattern").Answers("No")
									oGlass.Questions("Lower Rectangle Pattern").Locked = True
									oGlass.Questions("Lower Rectangle Pattern").Visible = False
								End If
							End If

						End If
					Case 17, 24
						oGlass.Questions("Lower Rectangle Pattern").Visible = True
					Case WindowTypes.rectangle
						oGlass.Questions("Lower Rectangle Pattern").Visible = False
						oGlass.Questions("Lower Rectangle Pattern").CurrentAnswer = oGlass.Questions("Lower Rectangle Pattern").Answers("Yes")
					Case Else
						oGlass.Questions("Lower Rectangle Pattern").Visible = False
						oGlass.Questions("Lower Rectangle Pattern").CurrentAnswer = oGlass.Questions("Lower Rectangle Pattern").Answers("No")
				End Select
			End If


			' For the first group, the counts are hidden only when Lower Rectangle Pattern is both
			' visible and "No". For families 16, 22 and 27 a "No" hides them whether or not the
			' question is visible. All other families never show them.
			Select Case shapefamily
				Case WindowTypes.rectangle, WindowTypes.MinnLoadBearingArch, 15, 17, 24
					If UCase(oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue) = UCase("No") And oGlass.Questions("Lower Rectangle Pattern").Visible = True Then
						oGlass.Questions("Number High").Visible = False
						oGlass.Questions("Number Wide").Visible = False
					Else
						oGlass.Questions("Number High").Visible = True
						oGlass.Questions("Number Wide").Visible = True
					End If
				Case 16, 22, 27
					If UCase(oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue) = UCase("No") Then
						oGlass.Questions("Number High").Visible = False
						oGlass.Questions("Number Wide").Visible = False
					Else
						oGlass.Questions("Number High").Visible = True
						oGlass.Questions("Number Wide").Visible = True
					End If


				Case Else 'the rest are for arches
					oGlass.Questions("Number High").Visible = False
					oGlass.Questions("Number Wide").Visible = False
			End Select
			' Number High is only unlocked here, never locked. It needs a visible "Yes" lower
			' pattern and joinery that allows it.
			If UCase(oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue) = UCase("yes") And oGlass.Questions("Lower Rectangle Pattern").Visible = True Then
				If joinInfo.UnlockLowerPattern = True Then
					oGlass.Questions("Number High").Locked = False
				End If
			End If


			'get the max bars (i.e. the max number of radial bars in the DLO of the wide side of the window)
			' and get the max number of radial bars in the DLO of the short side of the window or "deep" direction
			GetCompanyMaximums(oGlass, kMaxArchs, kMaxBars, iMaxRadials)

			' Every arched family shows the bar count, but an iMaxRadials of 0 hides it again.
			Select Case shapefamily
				Case WindowTypes.StraightTopArch, 12, 13, 19, 20, WindowTypes.Circle
					oGlass.Questions("Number of Radius Bars").Visible = True
					If iMaxRadials = 0 Then
						oGlass.Questions("Number of Radius Bars").Visible = False
					End If
				Case 18, 21, 23
					oGlass.Questions("Number of Radius Bars").Visible = True
					If iMaxRadials = 0 Then
						oGlass.Questions("Number of Radius Bars").Visible = False
					End If
				Case WindowTypes.MinnLoadBearingArch
					'Needs to show radial bars
					oGlass.Questions("Number of Radius Bars").Visible = True
					If iMaxRadials = 0 Then
						oGlass.Questions("Number of Radius Bars").Visible = False
					End If
					If UCase(oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue) = UCase("No") And oGlass.Questions("Lower Rectangle Pattern").Visible = True Then
					Else
						' In mullion mode Number Wide counts bars, so 1 is added to get openings.
						' Example: 4 bars gives HighHorz 5, which is odd, so WideVert = (5 - 1) /
						' 2 = 2. In daylight-opening mode 4 stays 4, which is even, so WideVert =
						' 4 / 2 - 1 = 1.
						If joinInfo.WideHighReference = WideHighReference.Daylight_Opening Then
							HighHorz = oGlass.Questions("Number Wide").CurrentFloatValue
						Else
							'Mullion horz mode - add 1 to the number mullions
							HighHorz = oGlass.Questions("Number Wide").CurrentFloatValue + 1
						End If
						' For a whole number x, x / 2 equals CInt(x / 2) only when x is even. For
						' example, 5 / 2 = 2.5 against CInt = 2.
						If (HighHorz) / 2 = CInt(HighHorz / 2) Then 'even number of horz mullions
							WideVert = HighHorz / 2 - 1
						Else
							WideVert = (HighHorz - 1) / 2
						End If
						' WideVert is capped at iMaxRadials. Example: WideVert 3 with a maximum of
						' 2 becomes 2. A negative maximum leaves it uncapped.
						If (iMaxRadials < WideVert) And (iMaxRadials >= 0) Then
							WideVert = iMaxRadials
						End If
					End If

					' With Custom Specify the radius bar count is locked rather than hidden.
					If oGlass.Questions("Grille Division Type").CurrentStringValue = "Custom Specify" Then
						oGlass.Questions("Number of Radius Bars").Locked = True
					End If

				Case 15, 17, 24
					'needs to show radial bars
					oGlass.Questions("Number of Radius Bars").Visible = True
					If iMaxRadials = 0 Then
						oGlass.Questions("Number of Radius Bars").Visible = False
					End If
					If UCase(oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue) = UCase("No") And oGlass.Questions("Lower Rectangle Pattern").Visible = True Then
					Else
						If joinInfo.WideHighReference = WideHighReference.Daylight_Opening Then
							HighHorz = oGlass.Questions("Number Wide").CurrentFloatValue
						Else
							'Mullion horz mode - add 1 to the number mullions
							HighHorz = oGlass.Questions("Number Wide").CurrentFloatValue + 1
						End If
					End If
					If oGlass.Questions("Grille Division Type").CurrentStringValue = "Custom Specify" Then
						oGlass.Questions("Number of Radius Bars").Locked = True
					End If
				Case 16, 22
					'Needs to show radial bars
					oGlass.Questions("Number of Radius Bars").Visible = True
					If iMaxRadials = 0 Then
						oGlass.Questions("Number of Radius Bars").Visible = False
					End If
					' Clamps an answer that is too large. Example: iMaxRadials 2 with 4 bars
					' chosen switches to Answers(2).
					If oGlass.Questions("Number of Radius Bars").CurrentFloatValue > iMaxRadials And iMaxRadials >= 0 Then
						oGlass.Questions("Number of Radius Bars").CurrentAnswer = oGlass.Questions("Number of Radius Bars").Answers(iMaxRadials)
					End If

				Case Else
					'Not an arch type so don't show spokes
					oGlass.Questions("Number of Radius Bars").Visible = False

			End Select

			' The cases are split only for readability. Every listed family shows spokes, and any
			' other family hides them.
			Select Case shapefamily
				Case 12, 13, WindowTypes.MinnLoadBearingArch, 15
					oGlass.Questions("Number of Spokes").Visible = True
				Case 21, 22
					oGlass.Questions("Number of Spokes").Visible = True

				Case 16, 18
					oGlass.Questions("Number of Spokes").Visible = True
				Case 20, WindowTypes.Circle
					oGlass.Questions("Number of Spokes").Visible = True
				Case 26, 27
					oGlass.Questions("Number of Spokes").Visible = True
				Case 19
					oGlass.Questions("Number of Spokes").Visible = True
				Case 17
					oGlass.Questions("Number of Spokes").Visible = True
				Case 23, 24
					oGlass.Questions("Number of Spokes").Visible = True
				Case WindowTypes.StraightTopArch, 29
					oGlass.Questions("Number of Spokes").Visible = True
				Case Else
					oGlass.Questions("Number of Spokes").Visible = False
			End Select

			'get the springline type question
			votGlassQuest = oGlass.Questions("Springline Type")
			' This reads as "question exists". The check uses the pane's GlassShape, not the shape
			' family, and only MinnLoadBearingArch can show it, and only when the joinery allows
			' it.
			If IsNothing(votGlassQuest) = Not True Then
				votGlassQuest.Visible = False
				Select Case oGlass.GlassShape
					Case WindowTypes.MinnLoadBearingArch
						If joinInfo.SprLineTypesVisible = True Then
							votGlassQuest.Visible = True
						End If
				End Select
			End If


			'get the hub type question
			votGlassQuest = oGlass.Questions("Hub Type")

			' Hub Type exists only alongside visible spokes. Otherwise it is pinned to "Closed
			' Hub" and hidden.
			If oGlass.Questions("Number of Spokes").Visible = True Then
				votGlassQuest.Visible = True
				votAns2 = votGlassQuest.Answers("Closed Hub")
				' With no radius bars (zero, or the question hidden), the open-hub answers are
				' dropped. Only "Closed Hub" and, if the joinery allows, "Solid Hub" remain. A
				' "Ladder Bar" springline removes both.
				If oGlass.Questions("Number of Radius Bars").CurrentFloatValue = 0 Or oGlass.Questions("Number of Radius Bars").Visible = False Then
					If IsNothing(votGlassQuest.Answers("Solid Hub")) = False Then
						'always have a solid hub (any size)
						'remove the possibility of open hubs since arched shape has arched spokes only
						votGlassQuest.HideAllAnswers()
						votAns2.Visible = True
						If oGlass.Questions("Springline Type").Visible = True Then
							If oGlass.Questions("Springline Type").CurrentStringValue = "Ladder Bar" Then
								votAns2.Visible = False
							End If
						End If
						If joinInfo.SolidhubSettings.SolidHubValid = True Then
							votGlassQuest.Answers("Solid Hub").Visible = True
						End If

						If oGlass.Questions("Springline Type").Visible = True Then
							If oGlass.Questions("Springline Type").CurrentStringValue = "Ladder Bar" Then
								votGlassQuest.Answers("Solid Hub").Visible = False
							End If
						End If

						' Finds the current answer. If it was just hidden, "Solid Hub" becomes the
						' answer.
						For Each votAns In votGlassQuest.Answers

							If votAns.StringValue = votGlassQuest.CurrentStringValue Then
								If votAns.Visible = True Then
									Exit For
								Else
									votGlassQuest.CurrentAnswer = votGlassQuest.Answers("Solid Hub")
									Exit For
								End If
							End If

						Next
						' If no "Solid Hub" can be offered, the question collapses to a hidden,
						' locked "Closed Hub". This also applies when the question has no "Solid
						' Hub" answer at all.
						If votGlassQuest.Answers("Solid Hub").Visible = False Then
							votGlassQuest.Visible = False
							votAns2.Visible = True
							votGlassQuest.CurrentAnswer = votAns2
							votGlassQuest.Locked = True
						End If
					Else
						votGlassQuest.Visible = False
						votAns2.Visible = True
						votGlassQuest.CurrentAnswer = votAns2
						votGlassQuest.Locked = True
					End If

				Else

					' With radius bars, all hub answers start visible and are then trimmed by the
					' joinery flags and by a "Ladder Bar" springline.
					votGlassQuest.ShowAllAnswers()
					If joinInfo.SolidhubSettings.SolidHubValid = False Then
						votGlassQuest.Answers("Solid Hub").Visible = False
					End If
					If IsNothing(votGlassQuest.Answers("Open Hub 2")) = False Then
						votGlassQuest.Answers("Open Hub 2").Visible = joinInfo.OpenHub2Valid
					End If

					If Not IsNothing(oGlass.Questions("Springline Type")) AndAlso oGlass.Questions("Springline Type").Visible = True Then
						If oGlass.Questions("Springline Type").CurrentStringValue = "Ladder Bar" Then
							votGlassQuest.Answers("Solid Hub").Visible = False
							votGlassQuest.Answers("Closed Hub").Visible = False
						End If
					End If
					' The unlock mirrors the division-type rule above: a "Typical" division keeps
					' Hub Type locked.
					If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") = 0 Then
						votGlassQuest.Locked = False
					End If
				End If
				' bShowSplitHub starts False as a local, so families with no rule below, and
				' family 20 or Circle with a spoke count other than 8, never offer Split Hub. The
				' test (n - 1) / 2 = CInt((n - 1) / 2) with n > 1 means an odd spoke count. For
				' example, 5 gives 2 = 2, and 4 gives 1.5 against 2.
				If oGlass.Questions("Number of Radius Bars").CurrentFloatValue = 0 Then
					bShowSplitHub = False
				Else

					Select Case shapefamily
						Case 12, 18, 21
							If (oGlass.Questions("Number of Spokes").CurrentFloatValue - 1) / 2 = CInt((oGlass.Questions("Number of Spokes").CurrentFloatValue - 1) / 2) And oGlass.Questions("Number of Spokes").CurrentFloatValue > 1 Then
								bShowSplitHub = True
							Else
								bShowSplitHub = False
							End If
						Case 13, 15, 17, 19, 23, 24
							If oGlass.Questions("Number of Spokes").CurrentFloatValue = 3 Or oGlass.Questions("Number of Spokes").CurrentFloatValue = 5 Then
								bShowSplitHub = True
							Else
								bShowSplitHub = False
							End If
						Case WindowTypes.MinnLoadBearingArch

							If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "No" And oGlass.Questions("Lower Rectangle Pattern").Visible = True Then
								If (oGlass.Questions("Number of Spokes").CurrentFloatValue - 1) / 2 = CInt((oGlass.Questions("Number of Spokes").CurrentFloatValue - 1) / 2) And oGlass.Questions("Number of Spokes").CurrentFloatValue > 1 Then
									bShowSplitHub = True
								Else
									bShowSplitHub = False
								End If
							Else
								' When the lower pattern is in play, the spoke count must be odd
								' and the horizontal openings must be even. Example: 5 spokes with
								' Number Wide 3 in bar mode gives HighHorz 4, which is even, so
								' Split Hub is shown.
								If (oGlass.Questions("Number of Spokes").CurrentFloatValue - 1) / 2 = CInt((oGlass.Questions("Number of Spokes").CurrentFloatValue - 1) / 2) And oGlass.Questions("Number of Spokes").CurrentFloatValue > 1 Then
									HighHorz = oGlass.Questions("Number Wide").CurrentFloatValue
									WideVert = oGlass.Questions("Number High").CurrentFloatValue
									If joinInfo.WideHighReference = WideHighReference.Number_Of_Bars Then
										'need to add 1 to the number wide since number wide = number of mullions
										HighHorz = HighHorz + 1
									End If
									If (HighHorz) / 2 = CInt(HighHorz / 2) Then 'even number of horz mullions
										bShowSplitHub = True
									Else
										bShowSplitHub = False
									End If
								Else
									bShowSplitHub = False
								End If
							End If
							' Whatever the counts, a "Ladder Bar" springline removes Split Hub for
							' this family.
							If Not IsNothing(oGlass.Questions("Springline Type")) Then
								If oGlass.Questions("Springline Type").Visible = True Then
									If oGlass.Questions("Springline Type").CurrentStringValue = "Ladder Bar" Then
										bShowSplitHub = False
									End If
								End If
							End If

						Case 20, WindowTypes.Circle
							If oGlass.Questions("Number of Spokes").CurrentFloatValue = 8 Then
								bShowSplitHub = True
							End If
						Case 16, 22
							If (oGlass.Questions("Number of Spokes").CurrentFloatValue - 1) / 2 = CInt((oGlass.Questions("Number of Spokes").CurrentFloatValue - 1) / 2) And oGlass.Questions("Number of Spokes").CurrentFloatValue > 1 Then
								bShowSplitHub = True
							Else
								bShowSplitHub = False
							End If

						Case Else
					End Select

				End If

				' If Split Hub was the current answer and is no longer offered, the answer falls
				' back to "Open Hub".
				votAns = votGlassQuest.Answers("Split Hub")
				votAns.Visible = bShowSplitHub
				If votGlassQuest.CurrentAnswer Is votAns And bShowSplitHub = False Then
					votGlassQuest.CurrentAnswer = votGlassQuest.Answers("Open Hub")
				End If

				' "Small Open Hub" is offered only when the joinery gives it a positive radius.
				If IsNothing(oGlass.Questions("Hub Type").Answers("Small Open Hub")) = False Then
					If joinInfo.SmallOpenHubRadius > 0 Then

						oGlass.Questions("Hub Type").Answers("Small Open Hub").Visible = True
					Else
						oGlass.Questions("Hub Type").Answers("Small Open Hub").Visible = False
					End If
				End If
				'check if the current answer selected is visible
				ValidateCurrentAnswer(oGlass.Questions("Hub Type"))
			Else

				votGlassQuest.CurrentAnswer = votGlassQuest.Answers("Closed Hub")
				votGlassQuest.visible = False
			End If

			' Both size questions must exist. They are shown only when the joinery allows custom
			' solid hubs, the family is listed, the division is "Custom Specify" and the hub
			' answer contains "Solid".
			If Not (oGlass.Questions("Solid Hub Specify Width") Is Nothing) And Not (oGlass.Questions("Solid Hub Specify Height") Is Nothing) Then

				bShowCloseHub = False
				Select Case shapefamily
					Case 12, 18, 21, 26
						bShowCloseHub = True
					Case 13, 19, 23
						bShowCloseHub = True
					Case WindowTypes.MinnLoadBearingArch, 16, 22, 27
						bShowCloseHub = True
					Case 15, 17, 24
						bShowCloseHub = True
					Case WindowTypes.StraightTopArch, 20, WindowTypes.Circle
						bShowCloseHub = True
				End Select

				If joinInfo.SolidhubSettings.CustomSpecifySolidHubValid And bShowCloseHub Then
					If oGlass.Questions("Grille Division Type").CurrentStringValue = "Custom Specify" And InStr(oGlass.Questions("Hub Type").CurrentStringValue, "Solid") > 0 Then
						' The sizes are seeded from the standard width and height only when the
						' width question was hidden, so values the user entered earlier are kept.
						If Not oGlass.Questions("Solid Hub Specify Width").Visible Then
							GetStandardSpecifyHubWidthHeight(oGlass, joinInfo, sSpecifyHubDimension, sSpecifyHubWidthOrHeight)
							oGlass.Questions("Solid Hub Specify Width").CurrentFloatValue = sSpecifyHubDimension
							oGlass.Questions("Solid Hub Specify Height").CurrentFloatValue = sSpecifyHubWidthOrHeight
						End If

						Select Case shapefamily
							Case 12, 18, 21, 26
								' For these families the height is capped at half the width.
								' Example: width 6 and height 4 becomes height 3.
								If oGlass.Questions("Solid Hub Specify Height").CurrentFloatValue > (oGlass.Questions("Solid Hub Specify Width").CurrentFloatValue / 2) Then
									oGlass.Questions("Solid Hub Specify Height").CurrentFloatValue = oGlass.Questions("Solid Hub Specify Width").CurrentFloatValue / 2
								End If
							Case 13, 19, 23
							Case WindowTypes.MinnLoadBearingArch, 16, 22, 27

							Case 15, 17, 24
							Case WindowTypes.StraightTopArch, 20, WindowTypes.Circle
								' For these families the height is locked and always copied from
								' the width.
								oGlass.Questions("Solid Hub Specify Height").Locked = True
								oGlass.Questions("Solid Hub Specify Height").CurrentFloatValue = oGlass.Questions("Solid Hub Specify Width").CurrentFloatValue
						End Select

						oGlass.Questions("Solid Hub Specify Width").Visible = True
						oGlass.Questions("Solid Hub Specify Height").Visible = True
					Else
						oGlass.Questions("Solid Hub Specify Width").Visible = False
						oGlass.Questions("Solid Hub Specify Height").Visible = False
					End If
				Else
					oGlass.Questions("Solid Hub Specify Width").Visible = False
					oGlass.Questions("Solid Hub Specify Height").Visible = False
				End If
			End If
		Else
			' This comparison is case-sensitive, unlike the UCase checks above.
			For Each votGlassQuest In oGlass.Questions
				If votGlassQuest.BackendName <> "Grille Division Type" Then
					votGlassQuest.Visible = False
				End If
			Next

		End If


		' A hidden count is reset by index. Answers(1) is used when counting daylight openings and
		' Answers(0) when counting bars, so hidden values do not feed later counts.
		If oGlass.Questions("Number Wide").Visible = False Then
			If joinInfo.WideHighReference = WideHighReference.Daylight_Opening Then
				oGlass.Questions("Number Wide").CurrentAnswer = oGlass.Questions("Number Wide").Answers(1)
			Else
				oGlass.Questions("Number Wide").CurrentAnswer = oGlass.Questions("Number Wide").Answers(0)
			End If
		End If

		If oGlass.Questions("Number High").Visible = False Then

			If joinInfo.WideHighReference = WideHighReference.Daylight_Opening Then
				oGlass.Questions("Number High").CurrentAnswer = oGlass.Questions("Number High").Answers(1)
			Else
				oGlass.Questions("Number High").CurrentAnswer = oGlass.Questions("Number High").Answers(0)
			End If
		End If

		'show the appropriate answers
		SetAnswerVisibility(oGlass)


		'check if the current answer selected is visible
		ValidateCurrentAnswer(oGlass.Questions("Number of Radius Bars"))

		' Shown only when the joinery allows elliptical bars, the shape family is 21 to 25, and
		' there are radius bars or a solid hub.
		votGlassQuest = oGlass.Questions("Radius Bar Type")
		If Not IsNothing(votGlassQuest) Then
			votGlassQuest.Visible = False
			If joinInfo.EllipticalBarValid = True Then
				Select Case shapefamily
					Case 21, 22, 23, 24, 25
						If oGlass.Questions("Number of Radius Bars").CurrentFloatValue > 0 Or InStr(oGlass.Questions("Hub Type").CurrentStringValue, "Solid") > 0 Then
							votGlassQuest.Visible = True

						End If
					Case Else

				End Select
			End If
		End If

		' Pattern Section
		votGlassQuest = oGlass.Questions("Distance to Scallop")
		' Visible only for the Scallops pattern. A value of zero or less is replaced by the
		' joinery default even while the question is hidden.
		If Not IsNothing(votGlassQuest) Then
			If joinInfo.PatternTypeInfo = GP15.PatternType.Scallops Then
				votGlassQuest.Visible = True
			Else
				votGlassQuest.Visible = False
			End If
			If votGlassQuest.CurrentFloatValue <= 0 Then
				votGlassQuest.CurrentFloatValue = joinInfo.ScallopJoinery.ScallopDistFromDLO
			End If
		End If

		' Only a StraightTopArch pane with ScallopConfigValid can show this. Otherwise just
		' "Normal" is offered, and the full answer list and the question appear only with exactly
		' 8 spokes.
		votGlassQuest = oGlass.Questions("Scallop Configuration")
		If Not IsNothing(votGlassQuest) Then

			votGlassQuest.Visible = False
			If joinInfo.PatternTypeInfo = GP15.PatternType.Scallops Then
				Select Case oGlass.GlassShape
					Case WindowTypes.StraightTopArch
						If joinInfo.ScallopConfigValid Then
							' Scallops closest to DLO
							votGlassQuest.HideAllAnswers()
							votGlassQuest.Answers("Normal").Visible = True
							Select Case oGlass.Questions("Number of Spokes").CurrentFloatValue
								Case 8
									votGlassQuest.Visible = True
									votGlassQuest.ShowAllAnswers()
								Case Else
							End Select

							ValidateCurrentAnswer(votGlassQuest)
						End If

				End Select

			End If
		End If

		' The counts are recomputed from the current Number Wide. Example: 3 bars gives HighHorz 4
		' and WideVert 4 / 2 - 1 = 1. For a window type whose name contains "Quarter", WideVert is
		' HighHorz - 1, which is 3.
		votGlassQuest = oGlass.Questions("Number Wide")
		If votGlassQuest.Visible Then
			If joinInfo.WideHighReference = WideHighReference.Daylight_Opening Then
				HighHorz = votGlassQuest.CurrentFloatValue
			Else
				'Mullion horz mode - add 1 to the number mullions
				HighHorz = votGlassQuest.CurrentFloatValue + 1
			End If
			If InStr(window.WindowType.ToString(), "Quarter") > 0 Then
				WideVert = HighHorz - 1
			ElseIf (HighHorz) / 2 = CInt(HighHorz / 2) Then 'even number of horz mullions
				WideVert = HighHorz / 2 - 1
			Else
				WideVert = (HighHorz - 1) / 2
			End If
			'WideVert represents the number of full columns
			'show an answer for each column
			If WideVert >= 1 Or HighHorz > 2 Then
				' An answer reaches Align Radius Bars with All Verticals only when there is at
				' least one full column or more than two openings.
				votGlassQuest = oGlass.Questions("Align Radius Bars with All Verticals")
				If votGlassQuest.Visible = False Then
					votGlassQuest.CurrentAnswer = votGlassQuest.Answers("Yes")
				End If
				votGlassQuest.Visible = True
				votGlassQuest = oGlass.Questions("Align Radius Bars with All Verticals")
				votGlassQuest.Visible = False
				votGlassQuest.CurrentAnswer = votGlassQuest.Answers("Yes")


				If votGlassQuest.CurrentStringValue = "No" Then
					' The per-column questions are numbered from 1 and walked until a name is
					' missing. The first WideVert are shown, and any that are newly shown default
					' to "Yes". Example: WideVert 2 shows 1 and 2 and hides 3 onward.
					i = 1
					Do While (Not (oGlass.Questions("Align Radius " & i & " with Vertical") Is Nothing))
						'show number of questions based on WideVert
						If i <= WideVert Then
							votGlassQuest = oGlass.Questions("Align Radius " & i & " with Vertical")
							If votGlassQuest.Visible = False Then
								votGlassQuest.CurrentAnswer = votGlassQuest.Answers("Yes")
							End If
							oGlass.Questions("Align Radius " & i & " with Vertical").Visible = True
						Else
							oGlass.Questions("Align Radius " & i & " with Vertical").Visible = False
						End If

						i = i + 1
					Loop
				Else
					i = 1
					Do While (Not (oGlass.Questions("Align Radius " & i & " with Vertical") Is Nothing))
						votGlassQuest = oGlass.Questions("Align Radius " & i & " with Vertical")
						'always keep off
						votGlassQuest.Visible = False
						i = i + 1
					Loop
				End If
			Else
				' Any question whose backend name contains "Align" is hidden when there are too
				' few columns.
				For Each votGlassQuest In oGlass.Questions
					If InStr(votGlassQuest.BackendName, "Align") > 0 Then
						votGlassQuest.Visible = False
					End If
				Next
			End If
		Else
			For Each votGlassQuest In oGlass.Questions
				If InStr(votGlassQuest.BackendName, "Align") > 0 Then
					votGlassQuest.Visible = False
				End If
			Next
		End If

		' This reads the Hub Type state decided above. It is shown only for a visible solid hub
		' with multi-radius joinery.
		votGlassQuest = oGlass.Questions("Solid Hub Radius")
		If Not IsNothing(votGlassQuest) Then
			votGlassQuest.Visible = False
			If joinInfo.SolidhubSettings.MultiRadiusValid = True Then
				'only show if the hub is solid
				If InStr(oGlass.Questions("Hub Type").CurrentStringValue, "Solid") > 0 And oGlass.Questions("Hub Type").Visible = True Then
					votGlassQuest.Visible = True
				End If
			End If
		End If

		' Prairie and ladder patterns override the visibility set above. A circle loses Horizontal
		' Bars and radius bars. Other shapes get Horizontal Bars, spokes and Number High back,
		' even if they were hidden earlier.
		If joinInfo.PatternTypeInfo = GP15.PatternType.Prairie Or joinInfo.PatternTypeInfo = GP15.PatternType.Ladder Then
			'switch on the window/arch type
			Select Case shapefamily
				Case WindowTypes.Circle
					votGlassQuest = oGlass.Questions("Horizontal Bars")
					If Not IsNothing(votGlassQuest) Then
						votGlassQuest.Visible = False
					End If
					votGlassQuest = oGlass.Questions("Number of Radius Bars")
					If Not IsNothing(votGlassQuest) Then
						votGlassQuest.Visible = False
					End If

				Case Else
					votGlassQuest = oGlass.Questions("Horizontal Bars")
					If Not IsNothing(votGlassQuest) Then
						votGlassQuest.Visible = True
					End If
					votGlassQuest = oGlass.Questions("Number of Spokes")
					If Not IsNothing(votGlassQuest) Then
						votGlassQuest.Visible = True
					End If
					votGlassQuest = oGlass.Questions("Number High")
					If Not IsNothing(votGlassQuest) Then
						votGlassQuest.Visible = True
					End If
			End Select
			' Prairie Style changes

			votGlassQuest = oGlass.Questions("Lower Rectangle Pattern")
			If Not IsNothing(votGlassQuest) Then
				votGlassQuest.Visible = False
			End If

			votGlassQuest = oGlass.Questions("Number Wide")
			If Not IsNothing(votGlassQuest) Then
			End If

			votGlassQuest = oGlass.Questions("Hub Type")
			If Not IsNothing(votGlassQuest) Then
				votGlassQuest.Visible = False
			End If

			' Both daylight openings are raised to the prairie minimum. Example: minimum 2 and
			' current 1.5 become 2. A ladder pattern instead pins the springline to "Ladder Bar".
			If joinInfo.PatternTypeInfo = GP15.PatternType.Prairie Then
				prairieSize = joinInfo.PrairieConfig.MinPrairieSize
				If oGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue < prairieSize Then oGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = prairieSize
				If oGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue < prairieSize Then oGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = prairieSize
				SetDOSizeVisibility(True)
			Else ' Ladder
				oGlass.Questions("Springline Type").CurrentAnswer = oGlass.Questions("Springline Type").Answers("Ladder Bar")
			End If

		Else
			' Horizontal Bars belongs only to prairie and ladder patterns.
			votGlassQuest = oGlass.Questions("Horizontal Bars")
			If Not IsNothing(votGlassQuest) Then
				votGlassQuest.Visible = False
			End If
		End If
		' Zero openings are seeded with the prairie size. This only has an effect when the minimum
		' above did not already raise them. Example: minimum 0, size 3, current 0 becomes 3.
		If joinInfo.PatternTypeInfo = GP15.PatternType.Prairie Then
			If joinInfo.PrairieConfig.PrairieSize > 0 Then
				If Not IsNothing(oGlass.Questions("Horizontal Bar Daylight Opening")) Then
					If oGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = 0% Then
						oGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = joinInfo.PrairieConfig.PrairieSize
					End If
				End If
				If Not IsNothing(oGlass.Questions("Vertical Bar Daylight Opening")) Then
					If oGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = 0% Then
						oGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = joinInfo.PrairieConfig.PrairieSize
					End If
				End If
			End If
		End If
		' These passes run after every visibility choice above, so they see the final state.
		' SetAnswerVisibility runs a second time to reflect the prairie and ladder changes.
		SetSpecifyVisibility(oGlass)
		SetAnswerVisibility(oGlass)

		SetBringThroughVisibility(oGlass)
		' This loop walks the class-level Questions collection, not the pane's, and hides every
		' question in it.
		For Each votGlassQuest In Questions
			votGlassQuest.Visible = False
		Next
	End Sub

End Class
