' Reconciles one glass's custom bar-position answers. It reads the shape, the joinery settings and
' the lite counts, then decides which Vertical and Horizontal Specify entries were set by hand,
' using their Changed flags. The remaining space is spread evenly over the unflagged entries. The
' vertical pass runs first and the horizontal pass second; each turns answers into span lengths,
' fills the gaps and turns them back into coordinates. When every entry in a run is flagged, the
' flags are reset and the method calls itself again. The Changed flags written at the end are what
' the next call reads.
#Region " Imports "

Imports System.Math
Imports WeltaRia.Interface
Imports ZALDETIA.CommonLibrary.MathLibrary
Imports ZALDETIA.CommonLibrary.MathLibrary.clsToolsMath
Imports ZALDETIA.CommonLibrary.GrillePatternsLibrary
Imports ZALDETIA.CommonLibrary.CommonApplicationLibrary

#End Region

Partial Public Class GP15
	Inherits clsGrillePattern

#Region " ValidateSpecifyOptions "
	''' <summary>
	''' oChangedQ is the question just edited and oPrevChangedQ carries its earlier value. Several
	''' branches read oPrevChangedQ whenever oChangedQ is set, so the two must be passed together.
	''' With both omitted, no edit-specific marking, clearing or reversing happens; only defaults
	''' and flag-driven spreading run.
	''' </summary>
	Private Sub ValidateSpecifyOptions(ByVal oGlass As Glass, Optional ByVal oChangedQ As Question = Nothing, Optional ByVal oPrevChangedQ As Question = Nothing)
		Dim lfBar As Single
		Dim iNumLiteUsed As Integer
		Dim iNumRadiusBars As Integer
		Dim iNumHorzLites As Integer
		Dim fChangeArray() As String
		Dim Horizontal() As String
		Dim arVerticalCoordinates() As Single
		Dim lInc, lCnt As Integer
		Dim sWindowType As WindowTypes
		Dim sCode As String
		Dim sSpecifyDirection As String
		Dim dOSGrilleWidth, dOSGrilleHeight As Single
		Dim bClearSpecifyEntries As Boolean
		Dim bChange() As Boolean
		Dim bSpecifyHubWidth, bClearHorizontalSpecify, bClearVerticalSpecify As Boolean
		Dim iLiteCount, iRowCount, iHubHigh As Integer
		Dim iIndex2, iIndex1 As Integer
		Dim iFeature, iLowerInd1, iLowerInd2 As Integer
		Dim bValidToCoordinates As Boolean
		Dim lBarSpace, lBarToBar As Single
		Dim lSpaceCount As Integer
		Dim dHorzBarTop, dVertBarLeft, dHorzBarBottom As Single
		Dim dGrilleTop, dGrilleHeight, dGrilleBottom As Single

		Dim oGlassShape As FacingTypes = FacingTypes.Both
		' GetGlassShape fills sWindowType, which picks every shape-specific branch below.
		GetGlassShape(oGlass, sWindowType, oGlassShape)

		Dim bContinuousSpecify As Boolean
		' On these shapes, under the continuous division types, vertical entries act as mirror
		' pairs: entry k and entry n+1-k are flagged and valued together.
		Select Case sWindowType
			Case WindowTypes.wtSquare, WindowTypes.wtArchTopRctPTQT, WindowTypes.wtArchQuarterRegularRectangleR, WindowTypes.wtArchTopPtr, WindowTypes.wtArchBottomPtr, WindowTypes.wtCircleCornerPtr, WindowTypes.wtCircleCornerQtr, WindowTypes.wtElipticalTopPtr, WindowTypes.wtCirclePtr, WindowTypes.wtCircleQtr, WindowTypes.wtEllipticalBottomQtr
				bContinuousSpecify = True
		End Select

		' Only these two shapes split the horizontal entries into two runs, handled as two passes
		' further down. The ArchQuarterRegularRectangleR case is listed but leaves the flag False.
		Dim bHorizontalGrilleFeature As Boolean = False
		Select Case sWindowType
			Case WindowTypes.wtArchQuarterRegularRectangleR

			Case WindowTypes.wtDoorTopArchPTQT, WindowTypes.wtEllipticalBottomQtr
				bHorizontalGrilleFeature = True
		End Select

		Dim JoineryInfo As JoineryInfo = GetJoineryTypeForPattern(oGlass)
		Dim dOSGrilleLeft, dFGrilleRight As Single
		Dim dOSGrilleTop, dOSGrilleBottom As Single
		' The second output, dFGrilleRight, is used below as the total horizontal span to divide.
		' dOSGrilleLeft shifts values between glass or unit coordinates and span coordinates.
		GetDOWidth(oGlass, Window, dOSGrilleLeft, dFGrilleRight, JoineryInfo)
		GetDOHeight(oGlass, Window, dOSGrilleTop, dOSGrilleHeight, JoineryInfo)

		' These copies are taken before the shape-specific height change below. The horizontal
		' conversions that use dOSGrilleBottom and dOSGrilleWidth therefore see the unadjusted top
		' and height.
		dOSGrilleBottom = dOSGrilleTop
		dOSGrilleWidth = dOSGrilleHeight
		Select Case sWindowType
			Case WindowTypes.wtArchQuarterRegularRectangleR
				' * * * Vertical remains the same  ---------------------------------------------------------------------------------
			Case WindowTypes.wtDoorTopArchPTQT, WindowTypes.wtEllipticalBottomQtr
				' For the split shapes, the height runs from dOSGrilleTop to the frame short side,
				' made absolute with Window.StartY, plus the springline offset. Half a bar is
				' taken off when measuring to daylight.
				dOSGrilleHeight = Window.Dimensions("Frame Short Side").Value + Window.StartY - dOSGrilleTop
				dOSGrilleHeight += JoineryInfo.SpringlineBarOffset
				If JoineryInfo.WideHighReference = WideHighReference.Daylight_Opening Then
					dOSGrilleHeight -= Grilleapp.BarThickness / 2
				End If
		End Select

		' lfBar is the bar width charged between lites. It is 0 when lites are sized centre to
		' centre and the full bar thickness when sized by daylight; for any other division type it
		' keeps its default of 0.
		If JoineryInfo.DivisionType = DivisionType.Equal_CenterLines Then
			lfBar = 0
		ElseIf JoineryInfo.DivisionType = DivisionType.Equal_Daylights Then
			lfBar = Grilleapp.BarThickness
		End If

		If fChangeArray Is Nothing Or Horizontal Is Nothing Then
			ReDim fChangeArray(0)
			ReDim Horizontal(0)
		End If

		' As used here, iNumHorzLites sizes the vertical entries and iNumLiteUsed sizes the
		' horizontal entries.
		GetNumberLitesWideHigh(oGlass, iNumHorzLites, iNumLiteUsed)

		' A single rectangle with a perimeter option and a lower rectangle pattern gets two extra
		' vertical slots.
		If Window.WindowType = WindowTypes.wt1Rect Then
			If Not oGlass.Questions.Item("Additional Rectangle Options") Is Nothing Then
				If oGlass.Questions.Item("Additional Rectangle Options").Visible = True Then
					If InStr(oGlass.Questions.Item("Additional Rectangle Options").CurrentStringValue, "Perim") > 0 Then
						If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
							iNumHorzLites = iNumHorzLites + 2
						End If
					End If
				End If
			End If
		End If

		Select Case sWindowType
			Case WindowTypes.wtDoorTopArchPTQT
				' On the door-top arch the radius bars come out of the horizontal count. A ladder
				' pattern has one. Otherwise, under a Specify division, each visible radius
				' aligned with a vertical adds one; under any other division the Number of Radius
				' Bars answer is taken. Example: 5 lites used and 2 radius bars leave 5 - 3 = 2.
				If JoineryInfo.PatternTypeInfo = PatternType.Ladder Then
					iNumRadiusBars = 1
				Else
					For lInc = 1 To iNumHorzLites - 1
						If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
							If oGlass.Questions.Item("Align Radius " & lInc & " with Vertical").Visible = True Then
								If oGlass.Questions.Item("Align Radius " & lInc & " with Vertical").CurrentStringValue = "Yes" Then
									iNumRadiusBars = iNumRadiusBars + 1
								End If
							End If
						Else
							iNumRadiusBars = CInt(oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue)
						End If
					Next lInc
				End If
				iNumLiteUsed = iNumLiteUsed - (iNumRadiusBars + 1)

			Case WindowTypes.wtArchQuarterRegularRectangleR
		End Select

		If JoineryInfo.PatternTypeInfo = PatternType.Prairie Then

			' A Typical prairie division forces a fixed set of answers; Number Wide is 3 when
			' measured to daylight, otherwise 2. If any lookup or assignment throws, the empty
			' Catch ends the rest of the sequence and the answers already set stay in place.
			If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
				Try
					oGlass.Questions.Item("Hub Type").CurrentAnswer = oGlass.Questions.Item("Hub Type").Answers.Item("Open Hub")
					If JoineryInfo.WideHighReference = WideHighReference.Daylight_Opening Then
						oGlass.Questions.Item("Number Wide").CurrentAnswer = oGlass.Questions.Item("Number Wide").Answers.Item("3")
					Else
						oGlass.Questions.Item("Number Wide").CurrentAnswer = oGlass.Questions.Item("Number Wide").Answers.Item("2")
					End If
					oGlass.Questions.Item("Number High").CurrentAnswer = oGlass.Questions.Item("Number High").Answers.Item("2")
					oGlass.Questions.Item("Number of Radius Bars").CurrentAnswer = oGlass.Questions.Item("Number of Radius Bars").Answers.Item("1")
					oGlass.Questions("Springline Type").CurrentAnswer = oGlass.Questions.Item("Springline Type").Answers.Item("Ladder Bar")
					Select Case sWindowType
						Case WindowTypes.wtCirclePtr
						Case Else
							oGlass.Questions.Item("Number of Spokes").CurrentAnswer = oGlass.Questions.Item("Number of Spokes").Answers.Item("1")
					End Select
				Catch

				End Try
			End If

			' Prairie bars are placed automatically only in two cases: the Horizontal Bars answer
			' was just edited, or the division is not a Specify type and custom specify is not
			' forced.
			Dim bHorizontalChanged As Boolean = False
			If Not IsNothing(oChangedQ) Then
				If oChangedQ.BackendName = "Horizontal Bars" Then
					bHorizontalChanged = True
				End If
			End If
			If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") = 0 AndAlso Not JoineryInfo.AlwaysUseCustomSpecify Then
				bHorizontalChanged = True
			End If

			If bHorizontalChanged Then
				' The bottom bar defaults to the glass height. With a positive frame short side,
				' it becomes that side measured from the glass top (less the glass offset within
				' the window), plus the springline offset.
				dHorzBarBottom = oGlass.Height
				If Not IsNothing(Window.Dimensions.Item("Frame Short Side")) Then
					If Window.Dimensions.Item("Frame Short Side").Value > 0 Then
						dHorzBarBottom = (Window.Dimensions.Item("Frame Short Side").Value - (oGlass.StartY - Window.StartY))
						dHorzBarBottom += JoineryInfo.SpringlineBarOffset
					End If
				End If
				dHorzBarTop = oGlass.Questions.Item("Horizontal Bar Daylight Opening").CurrentFloatValue
				dVertBarLeft = oGlass.Questions.Item("Vertical Bar Daylight Opening").CurrentFloatValue

				' Both answers are daylight-relative. Adding the daylight offset from the glass
				' edge and half of lfBar turns them into glass-relative centre lines. Example:
				' daylight 2 below the glass top, answer 5 and lfBar 1 give 7.5.
				dHorzBarTop = oGlass.DOStartY - oGlass.StartY + dHorzBarTop + (lfBar / 2)

				dVertBarLeft = oGlass.DOStartX - oGlass.StartX + dVertBarLeft + (lfBar / 2)

				Try
					' Outside a Specify division, the positions computed here are glass baseline
					' centre lines, so the specify type is set to match them.
					If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") = 0 Then
						oGlass.Questions.Item("Custom Specify Type").CurrentAnswer = oGlass.Questions.Item("Custom Specify Type").Answers.Item("CL Coordinates from OS Glass (Baseline)")
					End If

					Select Case sWindowType
						' A circle portion gets a left vertical and a mirrored right one. It also
						' gets a top bar plus a second entry holding the distance from the top bar
						' to the bottom bar. Example: bottom 40 and top 7.5 give 32.5.
						Case WindowTypes.wtCirclePtr
							lInc = 1
							oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = dVertBarLeft
							oGlass.Questions.Item("Vertical Changed " & lInc).CurrentStringValue = "True"

							lInc = lInc + 1
							oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = oGlass.Width - dVertBarLeft
							oGlass.Questions.Item("Vertical Changed " & lInc).CurrentStringValue = "True"

							lInc = 1
							oGlass.Questions.Item("Horizontal Specify " & lInc).CurrentFloatValue = dHorzBarTop
							oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = "True"

							lInc = lInc + 1
							oGlass.Questions.Item("Horizontal Specify " & lInc).CurrentFloatValue = dHorzBarBottom - dHorzBarTop
							oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = "True"

						Case Else
							lInc = 1
							oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = dVertBarLeft
							oGlass.Questions.Item("Vertical Changed " & lInc).CurrentStringValue = "True"

							' With sill support and more than three lites, a centre vertical at
							' half the glass width is inserted, which pushes the right-hand
							' vertical to slot 3.
							If JoineryInfo.SillSupport And iNumHorzLites > 3 Then
								lInc = lInc + 1
								oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = oGlass.Width / 2
								oGlass.Questions.Item("Vertical Changed " & lInc).CurrentStringValue = "True"
							End If

							lInc = lInc + 1
							oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = oGlass.Width - dVertBarLeft
							oGlass.Questions.Item("Vertical Changed " & lInc).CurrentStringValue = "True"

							' The & test comes first, so an answer naming both top and bottom
							' counts as Both. If none of the words appears, sCode stays unset and
							' no horizontal is written.
							If Not IsNothing(oGlass.Questions.Item("Horizontal Bars")) Then
								If InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "&") > 0 Then
									sCode = "Both"
								ElseIf InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
									sCode = "Top"
								ElseIf InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then
									sCode = "Bottom"
								End If

								Select Case sCode
									Case "Both"
										oGlass.Questions.Item("Number High").CurrentAnswer = oGlass.Questions.Item("Number High").Answers.Item("2")

										oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue = dHorzBarTop
										oGlass.Questions.Item("Horizontal Changed 1").CurrentStringValue = "True"

										' For Both, the bottom bar goes into the last used slot,
										' iNumLiteUsed, rather than slot 2.
										lInc = iNumLiteUsed
										oGlass.Questions.Item("Horizontal Specify " & lInc).CurrentFloatValue = dHorzBarBottom
										oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = "True"
									Case "Top"
										' With Top only, Number High becomes 1 and slot 1 receives
										' dHorzBarBottom.
										oGlass.Questions.Item("Number High").CurrentAnswer = oGlass.Questions.Item("Number High").Answers.Item("1")
										oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue = dHorzBarBottom
										oGlass.Questions.Item("Horizontal Changed 1").CurrentStringValue = "True"

									Case "Bottom"
										oGlass.Questions.Item("Number High").CurrentAnswer = oGlass.Questions.Item("Number High").Answers.Item("2")

										oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue = dHorzBarTop
										oGlass.Questions.Item("Horizontal Changed 1").CurrentStringValue = "True"

										oGlass.Questions.Item("Horizontal Specify 2").CurrentFloatValue = dHorzBarBottom
										oGlass.Questions.Item("Horizontal Changed 2").CurrentStringValue = "True"

								End Select

							End If
					End Select
				Catch

				End Try
			End If
		End If

		' Hub-width defaults are written only for joinery that asks for them. Any exception in
		' this block is swallowed, leaving whatever answers were already written.
		If JoineryInfo.SpecifyHubWidth <> SpecifyHubOptions.NoHubSpecify Then
			Try
				If JoineryInfo.SpecifyHubWidth = SpecifyHubOptions.Always Then
					bSpecifyHubWidth = True
					' Under Custom Specify the defaults are withheld in three cases: the edit is
					' to a vertical entry, the specify type is not Hub(s) Width, or a visible
					' vertical is already flagged TRUE. The TRUE test ignores case, so Soft True
					' does not stop it. The scan ends at the first missing Changed question or
					' hidden Specify entry.
					If oGlass.Questions("Grille Division Type").CurrentStringValue = "Custom Specify" Then
						bSpecifyHubWidth = True
						If oChangedQ IsNot Nothing AndAlso InStr(oChangedQ.BackendName, "Vertical Specify") > 0 Then
							bSpecifyHubWidth = False
						ElseIf oGlass.Questions.Item("Custom Specify Type").CurrentStringValue <> "Hub(s) Width" Then
							bSpecifyHubWidth = False
						Else
							lCnt = 1
							While Not oGlass.Questions.Item("Vertical Changed " & lCnt) Is Nothing
								If oGlass.Questions.Item("Vertical Specify " & lCnt).Visible = False Then
									Exit While
								End If
								If UCase(oGlass.Questions.Item("Vertical Changed " & lCnt).CurrentStringValue) = "TRUE" Then
									bSpecifyHubWidth = False
									Exit While
								End If
								lCnt = lCnt + 1
							End While
						End If
					End If
					If bSpecifyHubWidth Then

						oGlass.Questions.Item("Custom Specify Type").CurrentAnswer = oGlass.Questions.Item("Custom Specify Type").Answers.Item("Hub(s) Width")

						' Array.Sort orders HubWidthSpecifyValues ascending in place on
						' JoineryInfo, and only positive values are written, packed from slot 1.
						' Example: {0, 12, 6} becomes {0, 6, 12}, giving slot 1 = 6 and slot 2 =
						' 12. The Soft True mark still counts as set in the InStr checks below.
						Array.Sort(JoineryInfo.HubWidthSpecifyValues)
						lCnt = 1
						For lInc = 0 To UBound(JoineryInfo.HubWidthSpecifyValues)
							If JoineryInfo.HubWidthSpecifyValues(lInc) > 0 Then
								oGlass.Questions.Item("Vertical Specify " & lCnt).CurrentFloatValue = JoineryInfo.HubWidthSpecifyValues(lInc)
								oGlass.Questions.Item("Vertical Changed " & lCnt).CurrentStringValue = "Soft True"
								lCnt = lCnt + 1
							End If
						Next lInc
					End If
				End If
			Catch

			End Try
		End If

		' This is read after the hub block may have changed it, and it selects both the vertical
		' and the horizontal pass.
		Dim sSpecifyDivision As String = oGlass.Questions.Item("Custom Specify Type").CurrentStringValue
		sSpecifyDirection = GetSpecifyDirection(oGlass)

		Select Case sWindowType
			Case WindowTypes.wtArchTopRctPTQT
				' For this shape under hub width or outside-to-outside, the vertical entry count
				' follows the Number of Radius Bars answer.
				If sSpecifyDivision = "Hub(s) Width" Or sSpecifyDivision = "Outside to Outside" Then
					iNumHorzLites = CInt(oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue)
				End If
		End Select

		'********************************************************************************************************************
		'BEGIN LOGIC TO REVERSE ARRAY IF SPECIFY DIRECTION CHANGES
		'***************************************************************************
		If IsNothing(oChangedQ) = False Then
			' Switching between the two daylight types, or flipping between top-to-bottom and
			' bottom-to-top, reverses the order of the Horizontal Changed flags. Example with 3
			' entries: flags True, False, False become False, False, True. Boolean.ToString writes
			' True or False, and SetSpecifyValues runs only after the reorder.
			If oChangedQ.BackendName = "Custom Specify Type" Or oChangedQ.BackendName = "Custom Specify Direction" Then
				bClearHorizontalSpecify = False
				If oChangedQ.CurrentStringValue = "Daylight Opening (Left to Right, Top to Bottom)" And oPrevChangedQ.CurrentStringValue = "Daylight Opening" Then
					bClearHorizontalSpecify = True
				ElseIf oChangedQ.CurrentStringValue = "Daylight Opening" And oPrevChangedQ.CurrentStringValue = "Daylight Opening (Left to Right, Top to Bottom)" Then
					bClearHorizontalSpecify = True
				ElseIf oChangedQ.BackendName = "Custom Specify Direction" Then
					If (InStr(oChangedQ.CurrentStringValue, "Top to Bottom") > 0 And InStr(oPrevChangedQ.CurrentStringValue, "Bottom to Top") > 0) Or (InStr(oPrevChangedQ.CurrentStringValue, "Top to Bottom") > 0 And InStr(oChangedQ.CurrentStringValue, "Bottom to Top") > 0) Then
						bClearHorizontalSpecify = True
					End If
				End If
				If bClearHorizontalSpecify Then
					ReDim bChange(iNumLiteUsed)
					For lInc = 1 To iNumLiteUsed
						If oGlass.Questions.Item("Horizontal Changed " & lInc) Is Nothing = False Then
							If oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = "True" Then
								bChange(lInc) = True
							Else
								bChange(lInc) = False
							End If
						End If
					Next lInc
					For lInc = 1 To iNumLiteUsed
						If oGlass.Questions.Item("Horizontal Changed " & lInc) Is Nothing = False Then
							oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = bChange(iNumLiteUsed - (lInc - 1)).ToString
						End If
					Next lInc
					SetSpecifyValues(oGlass)
				End If
			End If
		End If

		'Zero out the old Custom Specify Values by Vertical
		bClearHorizontalSpecify = False
		' This flag governs the Vertical Changed flags. They are discarded outside a Specify
		' division, except for prairie, whose flags were just placed. Under Specify they are
		' discarded when the lite count, the radius count or the hub openness changes.
		If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") = 0 And Not JoineryInfo.AlwaysUseCustomSpecify Then
			bClearHorizontalSpecify = True
			If JoineryInfo.PatternTypeInfo = PatternType.Prairie Then
				bClearHorizontalSpecify = False
			End If
		Else
			If IsNothing(oChangedQ) = False Then
				Select Case oChangedQ.BackendName

					Case "Number Wide"
						bClearHorizontalSpecify = True

					Case "Number of Radius Bars"
						bClearHorizontalSpecify = True
					Case "Hub Type"
						' Only a move between Open Hub and one of the closed hub kinds, in either
						' direction, clears. Changes among the closed kinds keep the flags.
						If oChangedQ.CurrentStringValue = "Open Hub" And (oPrevChangedQ.CurrentStringValue = "Split Hub" Or oPrevChangedQ.CurrentStringValue = "Closed Hub" Or oPrevChangedQ.CurrentStringValue = "Solid Hub") Then
							bClearHorizontalSpecify = True
						ElseIf oPrevChangedQ.CurrentStringValue = "Open Hub" And (oChangedQ.CurrentStringValue = "Split Hub" Or oChangedQ.CurrentStringValue = "Closed Hub" Or oChangedQ.CurrentStringValue = "Solid Hub") Then
							bClearHorizontalSpecify = True
						End If

				End Select
			End If
		End If
		' Hub defaults written under Always must survive, so clearing is cancelled.
		If JoineryInfo.SpecifyHubWidth = SpecifyHubOptions.Always Then
			bClearHorizontalSpecify = False
		End If

		' fChangeArray is rebuilt with slots 1 to iNumHorzLites. When clearing, the slots stay
		' unset; InStr on an unset entry returns 0, so they count as unflagged. Empty answers read
		' back become False.
		ReDim fChangeArray(iNumHorzLites)

		If bClearHorizontalSpecify = False Then
			For lInc = 1 To UBound(fChangeArray)
				If oGlass.Questions.Item("Vertical Changed " & lInc) Is Nothing = False Then
					fChangeArray(lInc) = oGlass.Questions.Item("Vertical Changed " & lInc).CurrentStringValue
					If Len(fChangeArray(lInc)) = 0 Then
						fChangeArray(lInc) = "False"
					End If
				End If
			Next lInc
		End If
		'END CLEAR VERTICAL SPECIFY


		bClearVerticalSpecify = False
		' This flag resets the Horizontal Changed answers. It uses the same division test as
		' above, or fires when Number High changes, when a Bring question changes on the listed
		' shapes, or when the radius count changes; on some shapes that last case applies only
		' without a lower rectangle pattern.
		If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") = 0 And Not JoineryInfo.AlwaysUseCustomSpecify Then
			bClearVerticalSpecify = True
			If JoineryInfo.PatternTypeInfo = PatternType.Prairie Then
				bClearVerticalSpecify = False
			End If
		Else
			If IsNothing(oChangedQ) = False Then

				If oChangedQ.BackendName = "Number High" Then

					bClearVerticalSpecify = True

				ElseIf InStr(oChangedQ.BackendName, "Bring") > 0 Then

					Select Case sWindowType
						Case WindowTypes.wtArchWide, _
						 WindowTypes.wtArchBottomQtr, _
						 WindowTypes.wtEllipticalTopQtr

							bClearVerticalSpecify = True
					End Select

				ElseIf oChangedQ.BackendName = "Number of Radius Bars" Then

					Select Case sWindowType
						Case WindowTypes.wtArchTopRctPTQT, WindowTypes.wtArchWide, WindowTypes.wtArchBottomPtr, WindowTypes.wtArchBottomQtr, _
						 WindowTypes.wtCircleCornerPtr, WindowTypes.wtCircleCornerQtr, WindowTypes.wtEllipticalTopQtr, WindowTypes.wtCirclePtr, _
						 WindowTypes.wtCircleQtr

							bClearVerticalSpecify = True
							Exit Select
						Case WindowTypes.wtArchQuarterRegularRectangleR, WindowTypes.wtDoorTopArchPTQT, WindowTypes.wtArchTopPtr, WindowTypes.wtArchTopQtr, _
						 WindowTypes.wtElipticalTopPtr, WindowTypes.wtElipticalBottomPtr, WindowTypes.wtEllipticalBottomQtr

							If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "No" Then
								bClearVerticalSpecify = True
							End If

					End Select

				End If
			End If

		End If

		' Horizontal holds one slot per horizontal entry; split shapes add iNumRadiusBars + 1
		' slots for their second pass.
		If bHorizontalGrilleFeature Then
			ReDim Horizontal(iNumLiteUsed + iNumRadiusBars + 1)
		Else
			ReDim Horizontal(iNumLiteUsed)
		End If

		' The reset runs until a Horizontal Changed question is missing.
		If bClearVerticalSpecify Then
			lInc = 1
			While Not oGlass.Questions.Item("Horizontal Changed " & lInc) Is Nothing
				oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = "False"
				lInc = lInc + 1
			End While
		End If

		If IsNothing(oChangedQ) = False Then
			' An edit to a Horizontal Specify entry marks its flag True only if the value moved by
			' at least 0.000002. Re-entering the same number therefore leaves the entry free to be
			' respread.
			If (InStr(oChangedQ.BackendName, "Horizontal") > 0) Then
				lInc = 1
				While Not oGlass.Questions.Item("Horizontal Specify " & lInc) Is Nothing
					If ("Horizontal Specify " & lInc) = oChangedQ.BackendName Then
						If Abs(oChangedQ.CurrentFloatValue - oPrevChangedQ.CurrentFloatValue) < 0.000002 Then
							Exit While
						End If
						oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = "True"
						Exit While
					End If
					lInc = lInc + 1
				End While
			End If
		End If

		' This runs after the resets and the marking but before the flags are copied into
		' Horizontal, so whatever it sets is included.
		SetSpringlineHorizontalChanged(oGlass, JoineryInfo)

		'Set Horizontal Grille Coords
		For lInc = 1 To UBound(Horizontal)
			If Not oGlass.Questions.Item("Horizontal Changed " & lInc) Is Nothing Then
				Horizontal(lInc) = oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue
			End If
		Next lInc
		If IsNothing(oChangedQ) = False Then

			If oChangedQ.BackendName = "Number Wide" Then


				' On the door-top arch, a Number Wide change frees the last iNumRadiusBars + 1
				' slots so they are recomputed.
				Select Case sWindowType
					Case WindowTypes.wtDoorTopArchPTQT
						For lInc = UBound(Horizontal) - iNumRadiusBars To UBound(Horizontal)
							Horizontal(lInc) = "False"
						Next lInc
				End Select
			End If
		End If

		If IsNothing(oChangedQ) = False Then
			If InStr(oChangedQ.BackendName, "Vertical") > 0 Then
				lInc = 1

				While Not oGlass.Questions.Item("Vertical Specify " & lInc) Is Nothing
					' The edited vertical is flagged only if its value really moved. On a mirrored
					' shape under a continuous type, its mirror slot n+1-k is flagged too and
					' given the same value. Example: with 4 entries, editing entry 1 also sets
					' entry 4.
					If "Vertical Specify " & lInc = oChangedQ.BackendName AndAlso Not (Abs(oChangedQ.CurrentFloatValue - oPrevChangedQ.CurrentFloatValue) < 0.000002) Then
						fChangeArray(lInc) = "True"
						If bContinuousSpecify = False Then Exit While
						Select Case sSpecifyDivision
							Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
								fChangeArray(UBound(fChangeArray) - (lInc - 1)) = "True"
								oGlass.Questions.Item("Vertical Specify " & UBound(fChangeArray) - (lInc - 1)).CurrentFloatValue = oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue
						End Select
						Exit While
					End If
					lInc = lInc + 1
				End While
			End If
		End If

		' Each flag in the first half is copied onto its mirror. With 4 entries, f4 takes f1 and
		' f3 takes f2; the later iterations copy those back unchanged, so the first half wins.
		If bContinuousSpecify Then
			Select Case sSpecifyDivision
				Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
					For lInc = 1 To UBound(fChangeArray)
						fChangeArray(UBound(fChangeArray) - (lInc - 1)) = fChangeArray(lInc)
					Next lInc
			End Select
		End If

		Select Case sSpecifyDivision

			Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
				' Each answer is turned from a coordinate into a span length so that the total can
				' be compared with dFGrilleRight. The conversion is undone after spreading.
				iLiteCount = iNumHorzLites

				ReDim arVerticalCoordinates(iLiteCount)

				For lInc = 1 To UBound(arVerticalCoordinates)
					Select Case sSpecifyDivision
						Case "CL Coordinates from OS Glass (Continuous)"
							arVerticalCoordinates(lInc) = oGlass.Questions("Vertical Specify " & lInc).CurrentFloatValue

							If lInc = 1 Then
								' For glass baseline coordinates, the first entry is shifted by
								' the glass start less the grille left, and the last by the gap
								' from the grille end to the glass end. Each side that meets
								' another lite loses half a bar, so middle entries lose a whole
								' bar.
								arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) + oGlass.StartX - dOSGrilleLeft
							Else
								arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) - lfBar / 2
							End If

							If lInc = UBound(arVerticalCoordinates) Then
								arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) - (oGlass.StartX + oGlass.Width - dOSGrilleLeft - dFGrilleRight)
							Else
								arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) - lfBar / 2
							End If

						Case "CL Coordinates from OS Unit (Continuous)"
							arVerticalCoordinates(lInc) = oGlass.Questions("Vertical Specify " & lInc).CurrentFloatValue
							If lInc = 1 Then
								' The unit variant applies the same shifts, measured from
								' Window.StartX and the window width instead of the glass.
								arVerticalCoordinates(lInc) = Window.StartX + arVerticalCoordinates(lInc) - dOSGrilleLeft
							Else
								arVerticalCoordinates(lInc) -= lfBar / 2
							End If

							If lInc = UBound(arVerticalCoordinates) Then
								arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc)
								arVerticalCoordinates(lInc) -= (Window.StartX + Window.Width - dOSGrilleLeft - dFGrilleRight)
							Else
								arVerticalCoordinates(lInc) -= lfBar / 2
							End If

						Case Else
							' Daylight types use the answer unchanged, and both start points read
							' it the same way.
							If JoineryInfo.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
								arVerticalCoordinates(lInc) = oGlass.Questions("Vertical Specify " & lInc).CurrentFloatValue
							ElseIf JoineryInfo.DivisionStartPoint = DivisionStartPointEnum.Glass Then
								arVerticalCoordinates(lInc) = oGlass.Questions("Vertical Specify " & lInc).CurrentFloatValue
							End If

					End Select

				Next lInc

				'Convert specify away from ls/rs as need s/o for array building
				'Determine S/O of unspecified vertical bars
				lBarSpace = 0 'Actually = S/O 
				lSpaceCount = 0
				' lBarSpace sums the spans of flagged entries and lSpaceCount counts them. Under
				' centre-line division with a daylight type, each flagged daylight is widened by a
				' full bar, or by half a bar at either end, to reach centre-line spacing.
				For lInc = 1 To UBound(fChangeArray)
					If InStr(fChangeArray(lInc), "True") > 0 Then
						lBarSpace = lBarSpace + arVerticalCoordinates(lInc)
						If JoineryInfo.DivisionType = DivisionType.Equal_CenterLines And InStr(sSpecifyDivision, "Daylight") > 0 Then
							If lInc = 1 Or lInc = UBound(fChangeArray) Then
								lBarSpace = lBarSpace + Grilleapp.BarThickness / 2

							Else
								lBarSpace = lBarSpace + Grilleapp.BarThickness
							End If
						End If
						lSpaceCount = lSpaceCount + 1
					End If
				Next lInc

				' When more than one entry exists and every one is flagged, nothing is free to
				' absorb the difference. All Vertical Changed flags are then reset and the method
				' starts again, re-flagging the edited entry.
				If lSpaceCount > 1 And lSpaceCount = iLiteCount Then
					'Clear all custom specify and reset
					ReDim fChangeArray(iLiteCount)
					For lInc = 0 To UBound(fChangeArray) - 1
						oGlass.Questions.Item("Vertical Changed " & lInc + 1).CurrentStringValue = "False"
					Next
					If bContinuousSpecify And iLiteCount = 2 Then
						' Two lites are the edited entry and its mirror, which would be marked again without end.
						ValidateSpecifyOptions(oGlass, Nothing, oPrevChangedQ)
					Else
						ValidateSpecifyOptions(oGlass, oChangedQ, oPrevChangedQ)
					End If
					Exit Sub
				End If

				' The span left after the bars and the flagged lites is split evenly among the
				' unflagged entries. Example: span 30, lfBar 1, 3 lites, one flagged at 8: 30 - 2
				' - 8 = 20, so the other two get 10 each. TESTINGCustomSpecify lets this run even
				' with nothing flagged, giving an even split.
				If lSpaceCount > 0 Or JoineryInfo.TESTINGCustomSpecify Then
					'Get remaining space for unspecified vertical bars in s/o coords
					lBarSpace = dFGrilleRight - (lfBar * (iLiteCount - 1)) - lBarSpace
					lSpaceCount = iLiteCount - lSpaceCount
					lBarToBar = lBarSpace / lSpaceCount

					'Build entire array in s/o specify style coords
					For lInc = 1 To UBound(fChangeArray)
						If InStr(fChangeArray(lInc), "True") = 0 And UBound(arVerticalCoordinates) >= lInc Then
							arVerticalCoordinates(lInc) = lBarToBar
						End If
						Select Case sSpecifyDivision
							' These cases reverse the conversions made while reading, returning
							' every entry to its coordinate form.
							Case "CL Coordinates from OS Glass (Continuous)"
								If lInc = 1 Then
									arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) - oGlass.StartX + dOSGrilleLeft
								Else
									arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) + lfBar / 2
								End If

								If lInc = UBound(arVerticalCoordinates) Then
									arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) + (oGlass.StartX + oGlass.Width - dOSGrilleLeft - dFGrilleRight)
								Else
									arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) + lfBar / 2
								End If

							Case "CL Coordinates from OS Unit (Continuous)"
								If lInc = 1 Then
									arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) - Window.StartX + dOSGrilleLeft
								Else
									arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) + (lfBar / 2)
								End If

								If lInc = UBound(arVerticalCoordinates) Then
									arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) + (Window.StartX + Window.Width - dOSGrilleLeft - dFGrilleRight)
								Else
									arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) + lfBar / 2
								End If

							Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
								' Under centre-line division, filled daylight entries lose the bar
								' width that the sum added to flagged ones, which turns each share
								' back into a daylight.
								If InStr(fChangeArray(lInc), "True") = 0 And UBound(arVerticalCoordinates) >= lInc Then
									If JoineryInfo.DivisionType = DivisionType.Equal_CenterLines Then
										If lInc = 1 Or lInc = UBound(fChangeArray) Then
											arVerticalCoordinates(lInc) -= Grilleapp.BarThickness / 2
										Else
											arVerticalCoordinates(lInc) -= Grilleapp.BarThickness
										End If
									End If
								End If

								If JoineryInfo.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
									arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc)
								ElseIf JoineryInfo.DivisionStartPoint = DivisionStartPointEnum.Glass Then
									arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc)
								End If

						End Select
					Next lInc

					'Move entire array into specify 
					For lInc = 1 To UBound(arVerticalCoordinates)
						' Every entry is written back, flagged ones included after their round
						' trip.
						oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = arVerticalCoordinates(lInc)
					Next lInc
				End If

			Case "CL Coordinates from OS Glass (Baseline)"
				' Baseline coordinates are regenerated only when no vertical entry is flagged; any
				' flag leaves all the entries as entered.
				bValidToCoordinates = True
				For lInc = 1 To UBound(fChangeArray)
					If InStr(fChangeArray(lInc), "True") > 0 Then
						bValidToCoordinates = False
						Exit For
					End If
				Next lInc

				If bValidToCoordinates Then
					' Lite size is the span less n-1 bars, divided over n lites. The one exception
					' is when the count equals Number Wide and not measured to daylight: then n
					' bars and n+1 lites are used. Example: span 30, lfBar 0 and n = 3 give 10, or
					' 7.5 in the n+1 case.
					If JoineryInfo.WideHighReference = WideHighReference.Daylight_Opening Then
						lBarToBar = (dFGrilleRight - (lfBar * (iNumHorzLites - 1))) / iNumHorzLites
					Else
						If iNumHorzLites <> oGlass.Questions.Item("Number Wide").CurrentFloatValue Then
							lBarToBar = (dFGrilleRight - (lfBar * (iNumHorzLites - 1))) / iNumHorzLites
						Else
							lBarToBar = (dFGrilleRight - (lfBar * iNumHorzLites)) / (iNumHorzLites + 1)
						End If
					End If

					' Entry 1 is the first bar centre in glass coordinates. Each later entry adds
					' a lite and a bar, while the last adds a lite and shifts from the grille end
					' to the glass end.
					oGlass.Questions.Item("Vertical Specify 1").CurrentFloatValue = lBarToBar - oGlass.StartX + dOSGrilleLeft + (lfBar / 2)
					For lInc = 2 To UBound(fChangeArray)
						If lInc = UBound(fChangeArray) Then
							oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = oGlass.Questions.Item("Vertical Specify " & lInc - 1).CurrentFloatValue + lBarToBar - (dOSGrilleLeft + dFGrilleRight) + oGlass.StartX + oGlass.Width
						Else
							oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = oGlass.Questions.Item("Vertical Specify " & lInc - 1).CurrentFloatValue + lBarToBar + lfBar
						End If

					Next lInc
				End If

			Case "CL Coordinates from OS Unit"
				bValidToCoordinates = True
				For lInc = 1 To UBound(fChangeArray)
					If InStr(fChangeArray(lInc), "True") > 0 Then
						bValidToCoordinates = False
						Exit For
					End If
				Next lInc

				If bValidToCoordinates Then
					If JoineryInfo.WideHighReference = WideHighReference.Daylight_Opening Then
						lBarToBar = (dFGrilleRight - (lfBar * (iNumHorzLites - 1))) / iNumHorzLites
					Else
						If iNumHorzLites <> oGlass.Questions.Item("Number Wide").CurrentFloatValue Then
							lBarToBar = (dFGrilleRight - (lfBar * (iNumHorzLites - 1))) / iNumHorzLites
						Else
							lBarToBar = (dFGrilleRight - (lfBar * iNumHorzLites)) / (iNumHorzLites + 1)
						End If
					End If

					oGlass.Questions.Item("Vertical Specify 1").CurrentFloatValue = lBarToBar + dOSGrilleLeft + (lfBar / 2)
					' Subtracting Window.StartX makes the first entry unit-relative, and the later
					' entries build on it.
					oGlass.Questions.Item("Vertical Specify 1").CurrentFloatValue -= Window.StartX
					For lInc = 2 To UBound(fChangeArray)
						If lInc = UBound(fChangeArray) Then
							oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = oGlass.Questions.Item("Vertical Specify " & lInc - 1).CurrentFloatValue + lBarToBar - (dOSGrilleLeft + dFGrilleRight) + oGlass.StartX + oGlass.Width
						Else
							oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = oGlass.Questions.Item("Vertical Specify " & lInc - 1).CurrentFloatValue + lBarToBar + lfBar
						End If

					Next lInc
				End If

			Case "Hub(s) Width", "Outside to Outside"
				'*************************************************************************************************************
				Call GetNumberLitesWideHigh(oGlass, iNumHorzLites, iHubHigh)

				bValidToCoordinates = True

				For lInc = 1 To UBound(fChangeArray)
					If InStr(fChangeArray(lInc), "True") > 0 Then
						bValidToCoordinates = False
						Exit For
					End If
				Next lInc

				If bValidToCoordinates Then
					lBarToBar = (dFGrilleRight - (lfBar * (iNumHorzLites - 1))) / iNumHorzLites

					Select Case sWindowType
						Case WindowTypes.wtArchQuarterRegularRectangleR

							' On this shape, entries step by two lites and a bar. An even lite
							' count starts two lites and a bar in; an odd count starts one lite
							' and a bar in. Example: span 40, lfBar 0 and 4 lites give 10, so the
							' entries are 20, 40 and so on.
							Select Case iNumHorzLites Mod 2
								Case 0
									oGlass.Questions.Item("Vertical Specify 1").CurrentFloatValue = lBarToBar * 2 + lfBar
									For lInc = 2 To UBound(fChangeArray)
										oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = oGlass.Questions.Item("Vertical Specify " & lInc - 1).CurrentFloatValue + (2 * lBarToBar + lfBar)
									Next lInc
								Case 1
									oGlass.Questions.Item("Vertical Specify 1").CurrentFloatValue = lBarToBar + lfBar
									For lInc = 2 To UBound(fChangeArray)
										oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = oGlass.Questions.Item("Vertical Specify " & lInc - 1).CurrentFloatValue + (2 * lBarToBar + lfBar)
									Next lInc
							End Select
						Case Else
							' An open hub starts one lite and one bar in. Other hubs start two
							' lites and two bars in: half a bar, a lite, a bar, a lite and half a
							' bar. Each next entry adds two lites and one bar.
							If oGlass.Questions.Item("Hub Type").CurrentStringValue = "Open Hub" Then
								oGlass.Questions.Item("Vertical Specify 1").CurrentFloatValue = lBarToBar + lfBar
							Else
								oGlass.Questions.Item("Vertical Specify 1").CurrentFloatValue = ((lfBar / 2) + lBarToBar + lfBar + lBarToBar + (lfBar / 2))
							End If
							For lInc = 2 To UBound(fChangeArray)
								oGlass.Questions.Item("Vertical Specify " & lInc).CurrentFloatValue = oGlass.Questions.Item("Vertical Specify " & lInc - 1).CurrentFloatValue + (2 * lBarToBar + lfBar)
							Next lInc
					End Select
				End If

		End Select 'end all specify direction changes

		'If there is a special element with distances alter here with same direction as grilles.
		If Not IsNothing(oGlass.Questions.Item("Lower Rectangle Specify Type")) Then
			If oGlass.Questions.Item("Lower Rectangle Specify Type").Visible = True And (sSpecifyDivision = "Hub(s) Width" Or sSpecifyDivision = "Outside to Outside") Then
				sSpecifyDivision = oGlass.Questions.Item("Lower Rectangle Specify Type").CurrentAnswer.StringValue
			End If
		End If

		Select Case sSpecifyDivision

			Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
				bClearSpecifyEntries = False
				' Horizontal spreading runs for every shape except WindowTypes.wt1Rect.
				If sWindowType <> WindowTypes.wt1Rect Then
					bClearSpecifyEntries = True
				End If
				If bClearSpecifyEntries = False Then Exit Select

				' On split shapes, if no horizontal slot reads exactly False, every Horizontal
				' Changed flag is reset. The springline flag is then reapplied and the method
				' restarts, leaving entries free to spread.
				If bHorizontalGrilleFeature Then
					lCnt = 0
					For lInc = 1 To UBound(Horizontal)
						If Horizontal(lInc) = "False" Then
							lCnt = lCnt + 1
							Exit For
						End If
					Next lInc
					If lCnt = 0 Then
						lInc = 1
						While Not oGlass.Questions.Item("Horizontal Changed " & lInc) Is Nothing
							oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = "False"
							lInc = lInc + 1
						End While
						SetSpringlineHorizontalChanged(oGlass, JoineryInfo)
						ValidateSpecifyOptions(oGlass, oChangedQ, oPrevChangedQ)
						Exit Sub

					End If
				End If
				If bHorizontalGrilleFeature Then
					' The horizontal entry count includes the radius slots on split shapes. A
					' negative result is held at zero so the ReDim below stays valid.
					iLiteCount = iNumLiteUsed + (iNumRadiusBars + 1)
				Else
					iLiteCount = iNumLiteUsed
				End If

				If iLiteCount < 0 Then
					iLiteCount = 0
				End If

				ReDim arVerticalCoordinates(iLiteCount)

				For lInc = 1 To UBound(arVerticalCoordinates)
					' iIndex1 maps loop order onto entries. Bottom-to-top keeps the order;
					' otherwise it is reversed, so with 4 entries, step 1 reads entry 4.
					If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
						iIndex1 = lInc
					Else
						iIndex1 = UBound(Horizontal) + 1 - lInc
					End If 'find correct index for bottom or top

					Select Case sSpecifyDivision
						Case "CL Coordinates from OS Glass (Continuous)"
							If lInc = 1 Then
								' As in the vertical pass, coordinates become span lengths. The
								' first processed entry is offset from dOSGrilleBottom and the
								' last from the far glass edge using dOSGrilleWidth; middle
								' entries lose one bar.
								arVerticalCoordinates(iIndex1) = (oGlass.StartY + oGlass.Questions.Item("Horizontal Specify " & iIndex1).CurrentFloatValue) - dOSGrilleBottom - (lfBar / 2)
							ElseIf lInc = UBound(arVerticalCoordinates) Then
								arVerticalCoordinates(iIndex1) = oGlass.Questions.Item("Horizontal Specify " & iIndex1).CurrentFloatValue - (lfBar / 2)
								arVerticalCoordinates(iIndex1) = arVerticalCoordinates(iIndex1) - ((oGlass.StartY + oGlass.Height) - dOSGrilleBottom - dOSGrilleWidth)
							Else
								arVerticalCoordinates(iIndex1) = oGlass.Questions.Item("Horizontal Specify " & iIndex1).CurrentFloatValue - lfBar
							End If

						Case "CL Coordinates from OS Unit (Continuous)"
							If lInc = 1 Then
								arVerticalCoordinates(iIndex1) = (Window.StartY + oGlass.Questions.Item("Horizontal Specify " & iIndex1).CurrentFloatValue) - dOSGrilleBottom - (lfBar / 2)
							ElseIf lInc = UBound(arVerticalCoordinates) Then
								arVerticalCoordinates(iIndex1) = oGlass.Questions.Item("Horizontal Specify " & iIndex1).CurrentFloatValue - (lfBar / 2)
								arVerticalCoordinates(iIndex1) = arVerticalCoordinates(iIndex1) - ((Window.StartY + Window.Height) - dOSGrilleBottom - dOSGrilleWidth)
							Else
								arVerticalCoordinates(iIndex1) = oGlass.Questions.Item("Horizontal Specify " & iIndex1).CurrentFloatValue - lfBar
							End If

						Case Else
							If JoineryInfo.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
								arVerticalCoordinates(iIndex1) = oGlass.Questions.Item("Horizontal Specify " & iIndex1).CurrentFloatValue
							ElseIf JoineryInfo.DivisionStartPoint = DivisionStartPointEnum.Glass Then
								arVerticalCoordinates(iIndex1) = oGlass.Questions.Item("Horizontal Specify " & iIndex1).CurrentFloatValue
							End If

					End Select

				Next lInc


				' iIndex2 gives one pass, or two on split shapes.
				If bHorizontalGrilleFeature Then
					iIndex2 = 1
				Else
					iIndex2 = 0
				End If 'set range of array to process if special grille feature exists

				For iFeature = 0 To iIndex2 'process all possible data in arVerticalCoordinates

					If bHorizontalGrilleFeature Then
						' Pass 0 covers the first run of entries: the first iNumLiteUsed
						' bottom-to-top, or from iNumRadiusBars + 2 to the end top-to-bottom. It
						' works over the full adjusted height and records in dGrilleBottom where
						' it ends.
						If iFeature = 0 Then 'special grille feature

							If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
								iLowerInd1 = 1
								iLowerInd2 = iNumLiteUsed
							Else
								iLowerInd1 = iNumRadiusBars + 2
								iLowerInd2 = UBound(arVerticalCoordinates)
							End If 'find correct index for bottom or top

							dGrilleHeight = dOSGrilleHeight
							dGrilleTop = dOSGrilleTop

						Else 'end special grille feature
							'Grille specified array is processed same as regular pattern with distance direction
							If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
								iLowerInd1 = iNumLiteUsed + 1
								iLowerInd2 = UBound(arVerticalCoordinates)
							Else
								iLowerInd1 = 1
								iLowerInd2 = iNumRadiusBars + 1
							End If 'find correct index for bottom or top
							GetDOHeight(oGlass, Window, dOSGrilleTop, dOSGrilleHeight, JoineryInfo)
							dGrilleBottom += lfBar / 2
							dOSGrilleHeight -= (dGrilleBottom - dOSGrilleTop)
							dGrilleTop = dGrilleBottom
							dGrilleHeight = dOSGrilleHeight

						End If 'end custom specify array processed same as regular
					Else
						iLowerInd1 = 1
						iLowerInd2 = UBound(arVerticalCoordinates)
						dGrilleHeight = dOSGrilleHeight
						dGrilleTop = dOSGrilleTop
					End If 'end special grille feature if exists

					' Flagged rows are summed as in the vertical pass, including the bar widening
					' under centre-line daylight division. The index is guarded against slots
					' beyond Horizontal.
					iRowCount = (iLowerInd2 - iLowerInd1) + 1

					lBarSpace = 0 'Actually = S/O 
					lSpaceCount = 0
					For lInc = iLowerInd1 To iLowerInd2
						If lInc <= UBound(Horizontal) Then
							If InStr(Horizontal(lInc), "True") > 0 Then
								If JoineryInfo.DivisionType = DivisionType.Equal_CenterLines And InStr(sSpecifyDivision, "Daylight") > 0 Then
									If lInc = 1 Or lInc = UBound(Horizontal) Then
										lBarSpace = lBarSpace + Grilleapp.BarThickness / 2

									Else
										lBarSpace = lBarSpace + Grilleapp.BarThickness
									End If
								End If
								lBarSpace = lBarSpace + arVerticalCoordinates(lInc)
								lSpaceCount = lSpaceCount + 1
							End If
						End If
					Next lInc

					' If every row in the run is flagged, Soft True rows anywhere in Horizontal
					' are released to False and their share is removed from the sum. Under
					' daylight division with CL coordinates, the bar is first taken off the stored
					' coordinate itself.
					If (lSpaceCount > 1) And lSpaceCount = iRowCount Then
						For lInc = UBound(Horizontal) To 1 Step -1
							If Horizontal(lInc) = "Soft True" Then
								Horizontal(lInc) = "False"

								If JoineryInfo.DivisionType = DivisionType.Equal_CenterLines And InStr(sSpecifyDivision, "Daylight") > 0 Then
									If lInc = 1 Or lInc = UBound(Horizontal) Then
										lBarSpace = lBarSpace - Grilleapp.BarThickness / 2
									Else
										lBarSpace = lBarSpace - Grilleapp.BarThickness
									End If
								ElseIf JoineryInfo.DivisionType = DivisionType.Equal_Daylights And InStr(sSpecifyDivision, "CL Coord") > 0 Then
									If lInc = 1 Or lInc = UBound(Horizontal) Then
										arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) - Grilleapp.BarThickness / 2
									Else
										arVerticalCoordinates(lInc) = arVerticalCoordinates(lInc) - Grilleapp.BarThickness
									End If
								End If
								lBarSpace = lBarSpace - arVerticalCoordinates(lInc)
								lSpaceCount = lSpaceCount - 1
							End If
						Next
					End If


					' And binds before Or, so the reset fires on a plain shape or on pass 1, never
					' on pass 0 of a split shape. It clears the run's flags except for the edited
					' entry, reapplies the springline flag and restarts.
					If (lSpaceCount > 1) And lSpaceCount = iRowCount And iFeature = 0 And bHorizontalGrilleFeature = False Or (lSpaceCount > 1) And lSpaceCount = iRowCount And iFeature = 1 Then
						'Clear all custom specify and reset
						For lInc = iLowerInd1 To iLowerInd2
							oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = "False"
							If Not oChangedQ Is Nothing AndAlso oChangedQ.BackendName = "Horizontal Specify " & lInc Then
								oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = "True"
							End If
						Next
						SetSpringlineHorizontalChanged(oGlass, JoineryInfo)
						ValidateSpecifyOptions(oGlass, oChangedQ, oPrevChangedQ)
						Exit Sub
					End If
					'Allow Bar to be added at end of run
					If lSpaceCount > 0 Or JoineryInfo.TESTINGCustomSpecify Then
						'Get remaining space for unspecified horizontal bars in s/o coords
						lBarSpace = dGrilleHeight - (lfBar * (iRowCount - 1)) - lBarSpace
						' Example: height 40, lfBar 1, 4 rows and one flagged at 7 leave 40 - 3 -
						' 7 = 30, so the three free rows get 10 each.
						lSpaceCount = iRowCount - lSpaceCount
						lBarToBar = lBarSpace / lSpaceCount

						'Build entire array in s/o specify style coords
						For lInc = iLowerInd1 To iLowerInd2
							iIndex1 = lInc
							' Only slots reading exactly False are filled; True and Soft True keep
							' their values.
							If Horizontal(iIndex1) = "False" And UBound(arVerticalCoordinates) >= iIndex1 Then
								arVerticalCoordinates(iIndex1) = lBarToBar
							End If

							' Pass 0 tracks dGrilleBottom. The top plus the first row plus half a
							' bar is the first bar centre, and each further row adds its size and
							' one bar, so it ends at the last bar centre of the run.
							If bHorizontalGrilleFeature And iFeature = 0 Then
								If lInc = iLowerInd1 Then
									dGrilleBottom = (dGrilleTop + arVerticalCoordinates(iIndex1) + (lfBar / 2))
								Else
									dGrilleBottom += arVerticalCoordinates(iIndex1) + lfBar
								End If
							End If

							Select Case sSpecifyDivision
								Case "CL Coordinates from OS Glass (Continuous)"
									' The end adjustments depend on direction. Entry 1
									' bottom-to-top, or the last entry top-to-bottom, is shifted
									' by dGrilleTop; the opposite end gets the gap from the grille
									' end to the glass end. Middle entries gain back one bar.
									If lInc = 1 And InStr(sSpecifyDirection, "Bottom to Top") > 0 Or lInc = UBound(arVerticalCoordinates) And InStr(sSpecifyDirection, "Top to Bottom") > 0 Then
										arVerticalCoordinates(iIndex1) = arVerticalCoordinates(iIndex1) - (oGlass.StartY) + dGrilleTop + (lfBar / 2)
									ElseIf lInc = UBound(arVerticalCoordinates) And InStr(sSpecifyDirection, "Bottom to Top") > 0 Or lInc = 1 And InStr(sSpecifyDirection, "Top to Bottom") > 0 Then
										arVerticalCoordinates(iIndex1) = arVerticalCoordinates(iIndex1) + (lfBar / 2) + (oGlass.StartY + oGlass.Height - dGrilleTop - dGrilleHeight)
									Else
										arVerticalCoordinates(iIndex1) = arVerticalCoordinates(iIndex1) + lfBar
									End If

								Case "CL Coordinates from OS Unit (Continuous)"
									If lInc = 1 And InStr(sSpecifyDirection, "Bottom to Top") > 0 Or lInc = UBound(arVerticalCoordinates) And InStr(sSpecifyDirection, "Top to Bottom") > 0 Then
										arVerticalCoordinates(iIndex1) = arVerticalCoordinates(iIndex1) - (Window.StartY) + dGrilleTop + (lfBar / 2)
									ElseIf lInc = UBound(arVerticalCoordinates) And InStr(sSpecifyDirection, "Bottom to Top") > 0 Or lInc = 1 And InStr(sSpecifyDirection, "Top to Bottom") > 0 Then
										arVerticalCoordinates(iIndex1) = arVerticalCoordinates(iIndex1) + (lfBar / 2) + (Window.StartY + Window.Height - dGrilleTop - dGrilleHeight)
									Else
										arVerticalCoordinates(iIndex1) = arVerticalCoordinates(iIndex1) + lfBar
									End If

								Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
									If JoineryInfo.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
										arVerticalCoordinates(iIndex1) = arVerticalCoordinates(iIndex1)
									ElseIf JoineryInfo.DivisionStartPoint = DivisionStartPointEnum.Glass Then
										arVerticalCoordinates(iIndex1) = arVerticalCoordinates(iIndex1)
									End If

							End Select
						Next lInc

						'All calculations are done in moving array to specify
						For lInc = iLowerInd1 To iLowerInd2
							' Every entry of the run is written back to its Horizontal Specify
							' answer.
							oGlass.Questions.Item("Horizontal Specify " & lInc).CurrentFloatValue = arVerticalCoordinates(lInc)
						Next
					ElseIf bHorizontalGrilleFeature And iFeature = 0 Then

						' When pass 0 had nothing to spread, dGrilleBottom is still computed from
						' the existing values, so pass 1 starts in the right place.
						For lInc = iLowerInd1 To iLowerInd2
							If lInc = iLowerInd1 Then
								dGrilleBottom = (dGrilleTop + arVerticalCoordinates(lInc) + (lfBar / 2))
							Else
								dGrilleBottom = dGrilleBottom + arVerticalCoordinates(lInc) + lfBar
							End If
						Next lInc
					End If 'end ADD BAR
				Next iFeature ' end for special grille feature

			Case "CL Coordinates from OS Glass (Baseline)"
				' As with the verticals, baseline rows are regenerated only when no horizontal is
				' flagged. Each row is the height less n-1 bars, divided over n. Example: height
				' 30, lfBar 0 and 3 rows give 10, 20 and 30, each plus dOSGrilleTop - StartY.
				bValidToCoordinates = True

				For lInc = 1 To UBound(Horizontal)
					If InStr(Horizontal(lInc), "True") > 0 Then
						bValidToCoordinates = False
						Exit For
					End If
				Next lInc

				If bValidToCoordinates Then
					lBarToBar = (dOSGrilleHeight - (lfBar * (iNumLiteUsed - 1))) / iNumLiteUsed
					oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue = lBarToBar - oGlass.StartY + dOSGrilleTop + (lfBar / 2)
					For lInc = 2 To UBound(Horizontal)
						oGlass.Questions.Item("Horizontal Specify " & lInc).CurrentFloatValue = oGlass.Questions.Item("Horizontal Specify " & lInc - 1).CurrentFloatValue + lBarToBar + lfBar
					Next lInc
				End If

			Case "CL Coordinates from OS Unit"
				bValidToCoordinates = True

				For lInc = 1 To UBound(Horizontal)
					If InStr(Horizontal(lInc), "True") > 0 Then
						bValidToCoordinates = False
						Exit For
					End If
				Next lInc
				If bValidToCoordinates Then
					lBarToBar = (dOSGrilleHeight - (lfBar * (iNumLiteUsed - 1))) / iNumLiteUsed
					' This uses the same spacing as the baseline case, made relative to
					' Window.StartY.
					oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue = lBarToBar + dOSGrilleTop + (lfBar / 2)
					oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue -= Window.StartY
					For lInc = 2 To UBound(Horizontal)
						oGlass.Questions.Item("Horizontal Specify " & lInc).CurrentFloatValue = oGlass.Questions.Item("Horizontal Specify " & lInc - 1).CurrentFloatValue + lBarToBar + lfBar
					Next lInc
				End If

			Case "Hub(s) Width", "Outside to Outside"
				'*************************************************************************************************************
				Call GetNumberLitesWideHigh(oGlass, iNumHorzLites, iNumLiteUsed)

				bValidToCoordinates = True

				For lInc = 1 To UBound(Horizontal)
					If InStr(Horizontal(lInc), "True") > 0 Then
						bValidToCoordinates = False
						Exit For
					End If
				Next lInc
				If bValidToCoordinates Then
					lBarToBar = (dOSGrilleHeight - (lfBar * (iNumLiteUsed - 1))) / iNumLiteUsed
					oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue = lBarToBar + dOSGrilleTop + (lfBar / 2)
					oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue -= Window.StartY
					For lInc = 2 To UBound(Horizontal)
						oGlass.Questions.Item("Horizontal Specify " & lInc).CurrentFloatValue = oGlass.Questions.Item("Horizontal Specify " & lInc - 1).CurrentFloatValue + lBarToBar + lfBar
					Next lInc
				End If
		End Select

		'UPDATE changed verticals used in droplistvalidation for checkboxes
		For lInc = 1 To UBound(fChangeArray)
			' The flags are written last, so they reflect every clearing, marking, mirroring and
			' release made above.
			If Not oGlass.Questions.Item("Vertical Changed " & lInc) Is Nothing Then
				oGlass.Questions.Item("Vertical Changed " & lInc).CurrentStringValue = fChangeArray(lInc)
			End If
		Next lInc

		For lInc = 1 To UBound(Horizontal)
			If Not oGlass.Questions.Item("Horizontal Changed " & lInc) Is Nothing Then
				' Soft True entries released in the horizontal pass are stored as False here.
				oGlass.Questions.Item("Horizontal Changed " & lInc).CurrentStringValue = Horizontal(lInc).ToString
			End If
		Next lInc

	End Sub
#End Region

End Class
