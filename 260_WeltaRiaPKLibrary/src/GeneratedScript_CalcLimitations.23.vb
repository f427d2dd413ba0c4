' Binds one window's configuration questions and dimensions to fields, and answers yes/no checks
' about question answers across every unit and subunit. The constructor stores the window and then
' runs its init steps in a fixed order. Each question step first looks a question up by name in
' the window's own group and, for any still Nothing, asks the parent window's FindQuestion. It
' then copies the current backend answer name, or float value, into a matching QV field. Each
' public AUS check runs its private worker at most once per instance and returns the stored
' Boolean afterwards.
Option Strict Off
Option Explicit On

Imports System
Imports ZALDETIA.Protocol
Imports ZALDETIA.DataTier.DBTypeUtils
Imports ZALDETIA.Services

Partial Public Class GeneratedScript_CalcLimitations
	Inherits NonCS_CalcLimitations

	Private Partial Class WindowInfo_LIM

		''' <summary>
		''' Binds the eight "Color / Finish" questions, in the same three phases as the other
		''' InitQuestions steps: own group, then parent fallback, then answer snapshot.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions6()
			' With no window, every field keeps whatever value it already had, so later code must
			' accept Nothing or empty values here.
			If (oWindow Is Nothing) Then Return

			Group15_ColorFinish = oWindow.QuestionGroups("Color / Finish")
			' Only the group itself is null-checked. A missing question name inside an existing
			' group leaves that Q field as the Questions lookup returned it, and the parent
			' fallback below then gets a chance to fill it.
			If (Not Group15_ColorFinish Is Nothing) Then
				Q16_ColorFinish_Paint = Group15_ColorFinish.Questions("Paint")
				Q50_ColorFinish_Stain = Group15_ColorFinish.Questions("Stain")
				Q52_ColorFinish_Stainingmode = Group15_ColorFinish.Questions("Staining mode")
				Q53_ColorFinish_ExteriorFiberglassSlabPainting = Group15_ColorFinish.Questions("Exterior Fiberglass Slab Painting")
				Q54_ColorFinish_InteriorFiberglassSlabPainting = Group15_ColorFinish.Questions("Interior Fiberglass Slab Painting")
				Q89_ColorFinish_ExteriorColor = Group15_ColorFinish.Questions("Exterior Color")
				Q117_ColorFinish_PaintColor = Group15_ColorFinish.Questions("Paint Color")
				Q118_ColorFinish_PaintMortiseHandle = Group15_ColorFinish.Questions("Paint Mortise Handle")
			End If

			' The parent is searched only for questions the window's own group did not supply. An
			' answer found locally is never replaced by the parent's.
			If (Not oWindow.ParentWindow Is Nothing) Then
				' oQG is only an output slot for FindQuestion. It is reused by each call, and its
				' value is not read afterwards in this method.
				Dim oQG As QuestionGroup = Nothing
				If (Q16_ColorFinish_Paint Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oQG, Q16_ColorFinish_Paint)
				End If
				If (Q50_ColorFinish_Stain Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain", oQG, Q50_ColorFinish_Stain)
				End If
				If (Q52_ColorFinish_Stainingmode Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", oQG, Q52_ColorFinish_Stainingmode)
				End If
				If (Q53_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Fiberglass Slab Painting", oQG, Q53_ColorFinish_ExteriorFiberglassSlabPainting)
				End If
				If (Q54_ColorFinish_InteriorFiberglassSlabPainting Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Fiberglass Slab Painting", oQG, Q54_ColorFinish_InteriorFiberglassSlabPainting)
				End If
				If (Q89_ColorFinish_ExteriorColor Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oQG, Q89_ColorFinish_ExteriorColor)
				End If
				If (Q117_ColorFinish_PaintColor Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", oQG, Q117_ColorFinish_PaintColor)
				End If
				If (Q118_ColorFinish_PaintMortiseHandle Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Mortise Handle", oQG, Q118_ColorFinish_PaintMortiseHandle)
				End If
			End If

			' Snapshots are taken after both lookups, so a question found only on the parent still
			' gets its answer copied. Stain is bound above but gets no snapshot here, so code
			' reading it must use the question object.
			If (Not Q16_ColorFinish_Paint Is Nothing) Then
				QV16_ColorFinish_PaintAnswer = Q16_ColorFinish_Paint.CurrentAnswerBackendName
			End If
			If (Not Q52_ColorFinish_Stainingmode Is Nothing) Then
				QV52_ColorFinish_StainingmodeAnswer = Q52_ColorFinish_Stainingmode.CurrentAnswerBackendName
			End If
			If (Not Q53_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing) Then
				QV53_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = Q53_ColorFinish_ExteriorFiberglassSlabPainting.CurrentAnswerBackendName
			End If
			If (Not Q54_ColorFinish_InteriorFiberglassSlabPainting Is Nothing) Then
				QV54_ColorFinish_InteriorFiberglassSlabPaintingAnswer = Q54_ColorFinish_InteriorFiberglassSlabPainting.CurrentAnswerBackendName
			End If
			If (Not Q89_ColorFinish_ExteriorColor Is Nothing) Then
				QV89_ColorFinish_ExteriorColorAnswer = Q89_ColorFinish_ExteriorColor.CurrentAnswerBackendName
			End If
			If (Not Q117_ColorFinish_PaintColor Is Nothing) Then
				QV117_ColorFinish_PaintColorAnswer = Q117_ColorFinish_PaintColor.CurrentAnswerBackendName
			End If
			If (Not Q118_ColorFinish_PaintMortiseHandle Is Nothing) Then
				QV118_ColorFinish_PaintMortiseHandleAnswer = Q118_ColorFinish_PaintMortiseHandle.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Same pattern for the single "Screen Option" question of the "Screen" group.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions7()
			If (oWindow Is Nothing) Then Return

			Group23_Screen = oWindow.QuestionGroups("Screen")
			If (Not Group23_Screen Is Nothing) Then
				Q24_Screen_ScreenOption = Group23_Screen.Questions("Screen Option")
			End If

			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim oQG As QuestionGroup = Nothing
				If (Q24_Screen_ScreenOption Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oQG, Q24_Screen_ScreenOption)
				End If
			End If

			If (Not Q24_Screen_ScreenOption Is Nothing) Then
				QV24_Screen_ScreenOptionAnswer = Q24_Screen_ScreenOption.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Q47 and Q95 are looked up with the same "Glass Type" name in both phases, so both
		''' normally end up bound to the same question. Only Q95's answer is snapshotted.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions8()
			If (oWindow Is Nothing) Then Return

			Group46_Glass = oWindow.QuestionGroups("Glass")
			If (Not Group46_Glass Is Nothing) Then
				Q47_Glass_GlassType = Group46_Glass.Questions("Glass Type")
				Q95_Glass_GlassType = Group46_Glass.Questions("Glass Type")
				Q100_Glass_InteriorPanelGlassType = Group46_Glass.Questions("Interior Panel Glass Type")
			End If

			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim oQG As QuestionGroup = Nothing
				If (Q47_Glass_GlassType Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oQG, Q47_Glass_GlassType)
				End If
				If (Q95_Glass_GlassType Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oQG, Q95_Glass_GlassType)
				End If
				If (Q100_Glass_InteriorPanelGlassType Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", oQG, Q100_Glass_InteriorPanelGlassType)
				End If
			End If

			If (Not Q95_Glass_GlassType Is Nothing) Then
				QV95_Glass_GlassTypeAnswer = Q95_Glass_GlassType.CurrentAnswerBackendName
			End If
			If (Not Q100_Glass_InteriorPanelGlassType Is Nothing) Then
				QV100_Glass_InteriorPanelGlassTypeAnswer = Q100_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Q90 and Q91 share the "Exterior Aluminum Base Color" name in both lookups. Only Q91 and
		''' the other two questions get answer snapshots.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions9()
			If (oWindow Is Nothing) Then Return

			Group87_BaseColor = oWindow.QuestionGroups("Base Color")
			If (Not Group87_BaseColor Is Nothing) Then
				Q88_BaseColor_BaseColor = Group87_BaseColor.Questions("Base Color")
				Q90_BaseColor_ExteriorAluminumBaseColor = Group87_BaseColor.Questions("Exterior Aluminum Base Color")
				Q91_BaseColor_ExteriorAluminumBaseColor = Group87_BaseColor.Questions("Exterior Aluminum Base Color")
				Q92_BaseColor_InteriorAluminumBaseColor = Group87_BaseColor.Questions("Interior Aluminum Base Color")
			End If

			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim oQG As QuestionGroup = Nothing
				If (Q88_BaseColor_BaseColor Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQG, Q88_BaseColor_BaseColor)
				End If
				If (Q90_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oQG, Q90_BaseColor_ExteriorAluminumBaseColor)
				End If
				If (Q91_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oQG, Q91_BaseColor_ExteriorAluminumBaseColor)
				End If
				If (Q92_BaseColor_InteriorAluminumBaseColor Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oQG, Q92_BaseColor_InteriorAluminumBaseColor)
				End If
			End If

			If (Not Q88_BaseColor_BaseColor Is Nothing) Then
				QV88_BaseColor_BaseColorAnswer = Q88_BaseColor_BaseColor.CurrentAnswerBackendName
			End If
			If (Not Q91_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then
				QV91_BaseColor_ExteriorAluminumBaseColorAnswer = Q91_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
			If (Not Q92_BaseColor_InteriorAluminumBaseColor Is Nothing) Then
				QV92_BaseColor_InteriorAluminumBaseColorAnswer = Q92_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Binds "Door Model" from the "Garden" group, with parent fallback, and copies its answer.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions10()
			If (oWindow Is Nothing) Then Return

			Group101_Garden = oWindow.QuestionGroups("Garden")
			If (Not Group101_Garden Is Nothing) Then
				Q102_Garden_DoorModel = Group101_Garden.Questions("Door Model")
			End If

			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim oQG As QuestionGroup = Nothing
				If (Q102_Garden_DoorModel Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Garden", "Door Model", oQG, Q102_Garden_DoorModel)
				End If
			End If

			If (Not Q102_Garden_DoorModel Is Nothing) Then
				QV102_Garden_DoorModelAnswer = Q102_Garden_DoorModel.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Reads grille questions from the first entry of oGlassList rather than from a named
		''' group. This step has no parent-window fallback.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions11()
			If (oWindow Is Nothing) Then Return

			' oGlassList must already be set, since Count is read unguarded. With an empty list,
			' GPQA is not reassigned and the three questions stay as they were.
			If (oGlassList.Count > 0) Then
				GPQA = oGlassList.Item(0)
			End If
			If (Not GPQA Is Nothing) Then
				' "Number Wide" and "Number High" are free numeric entries, so the snapshot below
				' reads CurrentFloatValue instead of a backend answer name.
				Q111_GPQA_GrilleDivisionType = GPQA.Questions("Grille Division Type")
				Q112_GPQA_NumberWideFreeNumeric = GPQA.Questions("Number Wide")
				Q113_GPQA_NumberHighFreeNumeric = GPQA.Questions("Number High")
			End If

			If (Not Q111_GPQA_GrilleDivisionType Is Nothing) Then
				QV111_GPQA_GrilleDivisionTypeAnswer = Q111_GPQA_GrilleDivisionType.CurrentAnswerBackendName
			End If
			If (Not Q112_GPQA_NumberWideFreeNumeric Is Nothing) Then
				QV112_GPQA_NumberWideFloatValue = Q112_GPQA_NumberWideFreeNumeric.CurrentFloatValue
			End If
			If (Not Q113_GPQA_NumberHighFreeNumeric Is Nothing) Then
				QV113_GPQA_NumberHighFloatValue = Q113_GPQA_NumberHighFreeNumeric.CurrentFloatValue
			End If
		End Sub
		''' <summary>
		''' Binds "Search Part" only. No answer is snapshotted, so users of this field read the
		''' question directly.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions12()
			If (oWindow Is Nothing) Then Return

			Group114_Parts = oWindow.QuestionGroups("Parts")
			If (Not Group114_Parts Is Nothing) Then
				Q115_Parts_SearchPart = Group114_Parts.Questions("Search Part")
			End If

			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim oQG As QuestionGroup = Nothing
				If (Q115_Parts_SearchPart Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Parts", "Search Part", oQG, Q115_Parts_SearchPart)
				End If
			End If
		End Sub
		''' <summary>
		''' Dimensions are found only on this window; there is no parent fallback. Each
		''' FindDimension fills its field through the ByRef argument, and a value is copied only
		''' when the result is non-Nothing.
		''' </summary>
		<JitInPKCaching()> Private Sub InitDimensions()
			If (oWindow Is Nothing) Then Return

			oWindow.FindDimension("Frame Height", D1_FrameHeightFree)
			If (Not D1_FrameHeightFree Is Nothing) Then
				DV1_FrameHeightValue = D1_FrameHeightFree.Value
			End If

			oWindow.FindDimension("Panel Width", D35_PanelWidthFree)
			If (Not D35_PanelWidthFree Is Nothing) Then
				DV35_PanelWidthValue = D35_PanelWidthFree.Value
			End If

			oWindow.FindDimension("Panel Height", D36_PanelHeightFree)
			If (Not D36_PanelHeightFree Is Nothing) Then
				DV36_PanelHeightValue = D36_PanelHeightFree.Value
			End If

			' D38 receives "Frame Width" but its value is not copied. The same name is looked up
			' again into D84 below, and only DV84 holds the width.
			oWindow.FindDimension("Frame Width", D38_FrameWidthFree)
			' "Call Height" is fetched twice: D58 reads a numeric Value, and D109 below reads
			' CurrentAnswerBackendName, so the two fields expose different members of what they
			' hold.
			oWindow.FindDimension("Call Height", D58_CallHeightFree)
			If (Not D58_CallHeightFree Is Nothing) Then
				DV58_CallHeightValue = D58_CallHeightFree.Value
			End If

			' Slab Height here, and Call Width further down, are bound without a value snapshot.
			oWindow.FindDimension("Slab Height", D59_SlabHeightFree)
			oWindow.FindDimension("Sidelite Call Width", D72_SideliteCallWidthFree)

			If (Not D72_SideliteCallWidthFree Is Nothing) Then
				DV72_SideliteCallWidthValue = D72_SideliteCallWidthFree.Value
			End If

			oWindow.FindDimension("Frame Width", D84_FrameWidthFree)

			If (Not D84_FrameWidthFree Is Nothing) Then
				DV84_FrameWidthValue = D84_FrameWidthFree.Value
			End If

			oWindow.FindDimension("Call Width", D105_CallWidthFree)
			oWindow.FindDimension("Call Height", D109_CallHeight)
			If (Not D109_CallHeight Is Nothing) Then
				DV109_CallHeightAnswer = D109_CallHeight.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' The parameter has the same name as the field, so Me is needed to store it. It must be
		''' stored before the init calls, since each of them returns at once while the field is
		''' Nothing. Later steps can rely on fields set by earlier ones.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitQuestions3()
			InitQuestions4()
			InitQuestions5()
			InitQuestions6()
			InitQuestions7()
			InitQuestions8()
			InitQuestions9()
			InitQuestions10()
			InitQuestions11()
			InitQuestions12()
			InitDimensions()
		End Sub
		''' <summary>
		''' Lazy memo: the first call runs AUS74 and stores the result with a ran flag, and later
		''' calls return the stored value. Answers changed after the first call are not reflected
		''' for the life of this instance.
		''' </summary>
		Public Function AUS74_DoorGlassFamilyAnswer_NEQ_NoGlass() As Boolean
			If (Not m_bRan_AUS74) Then
				m_bResult_AUS74 = AUS74()
				m_bRan_AUS74 = True
			End If
			Return m_bResult_AUS74
		End Function

		''' <summary>
		''' Scans every unit and subunit, not just the bound window; the loop variable shadows the
		''' oWindow field. It returns True as soon as any visible "Door Glass Family" answer differs
		''' from "No Glass". It returns False only when at least one such question is visible and
		''' every visible one equals "No Glass". If none is visible, it returns True.
		''' </summary>
		Private Function AUS74() As Boolean
			Dim bCheck As Boolean = False
			For Each oWindow As WeltaRia.AWindow In GetAllUnitsSubunits()
				Dim oQG As WeltaRia.QuestionGroup = Nothing
				Dim oQ As WeltaRia.Question = Nothing
				oQG = oWindow.QuestionGroups("Door Panel")
				If (Not oQG Is Nothing) Then
					oQ = oQG.Questions("Door Glass Family")
				End If
				' Hidden or absent questions are skipped, so they neither satisfy nor fail the
				' check. Example: a hidden "Full Lite" plus a visible "No Glass" gives bCheck True
				' and a final result of False.
				If ((Not oQ Is Nothing) AndAlso (oQ.Visible)) Then
					If (oQ.CurrentAnswerBackendName <> "No Glass") Then
						Return True
					Else
						bCheck = True
					End If
				End If
			Next
			' bCheck records that a visible question was seen and all of them matched the excluded
			' value. Negating it makes "nothing visible" count as passing.
			Return Not bCheck
		End Function
		''' <summary>
		''' Memoised like AUS74; the ran flag and result are separate per check, so each check is
		''' evaluated independently.
		''' </summary>
		Public Function AUS75_DoorGlassFamilyAnswer_NEQ_Unanswered() As Boolean
			If (Not m_bRan_AUS75) Then
				m_bResult_AUS75 = AUS75()
				m_bRan_AUS75 = True
			End If
			Return m_bResult_AUS75
		End Function

		''' <summary>
		''' Same scan as AUS74, excluding "Unanswered". Example: units answering "Unanswered" and
		''' then "Standard Quick Ship", both visible, return True on the second unit.
		''' </summary>
		Private Function AUS75() As Boolean
			Dim bCheck As Boolean = False
			For Each oWindow As WeltaRia.AWindow In GetAllUnitsSubunits()
				Dim oQG As WeltaRia.QuestionGroup = Nothing
				Dim oQ As WeltaRia.Question = Nothing
				oQG = oWindow.QuestionGroups("Door Panel")
				If (Not oQG Is Nothing) Then
					oQ = oQG.Questions("Door Glass Family")
				End If
				If ((Not oQ Is Nothing) AndAlso (oQ.Visible)) Then
					If (oQ.CurrentAnswerBackendName <> "Unanswered") Then
						Return True
					Else
						bCheck = True
					End If
				End If
			Next
			Return Not bCheck
		End Function
		''' <summary>
		''' Cached wrapper for the "Standard Quick Ship" exclusion check.
		''' </summary>
		Public Function AUS76_DoorGlassFamilyAnswer_NEQ_StandardQuickShip() As Boolean
			If (Not m_bRan_AUS76) Then
				m_bResult_AUS76 = AUS76()
				m_bRan_AUS76 = True
			End If
			Return m_bResult_AUS76
		End Function

		''' <summary>
		''' Same scan over "Door Panel" / "Door Glass Family", excluding "Standard Quick Ship". The
		''' comparison is against the backend name, not the displayed text.
		''' </summary>
		Private Function AUS76() As Boolean
			Dim bCheck As Boolean = False
			For Each oWindow As WeltaRia.AWindow In GetAllUnitsSubunits()
				Dim oQG As WeltaRia.QuestionGroup = Nothing
				Dim oQ As WeltaRia.Question = Nothing
				oQG = oWindow.QuestionGroups("Door Panel")
				If (Not oQG Is Nothing) Then
					oQ = oQG.Questions("Door Glass Family")
				End If
				If ((Not oQ Is Nothing) AndAlso (oQ.Visible)) Then
					If (oQ.CurrentAnswerBackendName <> "Standard Quick Ship") Then
						Return True
					Else
						bCheck = True
					End If
				End If
			Next
			Return Not bCheck
		End Function
		''' <summary>
		''' Cached wrapper for the "Standard Complete Line" exclusion on the door glass family.
		''' </summary>
		Public Function AUS77_DoorGlassFamilyAnswer_NEQ_StandardCompleteLine() As Boolean
			If (Not m_bRan_AUS77) Then
				m_bResult_AUS77 = AUS77()
				m_bRan_AUS77 = True
			End If
			Return m_bResult_AUS77
		End Function

		''' <summary>
		''' Same scan, excluding "Standard Complete Line". The result is False only if every visible
		''' door glass family question holds exactly that backend name.
		''' </summary>
		Private Function AUS77() As Boolean
			Dim bCheck As Boolean = False
			For Each oWindow As WeltaRia.AWindow In GetAllUnitsSubunits()
				Dim oQG As WeltaRia.QuestionGroup = Nothing
				Dim oQ As WeltaRia.Question = Nothing
				oQG = oWindow.QuestionGroups("Door Panel")
				If (Not oQG Is Nothing) Then
					oQ = oQG.Questions("Door Glass Family")
				End If
				If ((Not oQ Is Nothing) AndAlso (oQ.Visible)) Then
					If (oQ.CurrentAnswerBackendName <> "Standard Complete Line") Then
						Return True
					Else
						bCheck = True
					End If
				End If
			Next
			Return Not bCheck
		End Function
		''' <summary>
		''' Cached wrapper for the "Bore No Glass" exclusion on the door glass family.
		''' </summary>
		Public Function AUS78_DoorGlassFamilyAnswer_NEQ_BoreNoGlass() As Boolean
			If (Not m_bRan_AUS78) Then
				m_bResult_AUS78 = AUS78()
				m_bRan_AUS78 = True
			End If
			Return m_bResult_AUS78
		End Function

		''' <summary>
		''' Same scan, excluding "Bore No Glass". The early Return True means later units are not
		''' inspected once one passes.
		''' </summary>
		Private Function AUS78() As Boolean
			Dim bCheck As Boolean = False
			For Each oWindow As WeltaRia.AWindow In GetAllUnitsSubunits()
				Dim oQG As WeltaRia.QuestionGroup = Nothing
				Dim oQ As WeltaRia.Question = Nothing
				oQG = oWindow.QuestionGroups("Door Panel")
				If (Not oQG Is Nothing) Then
					oQ = oQG.Questions("Door Glass Family")
				End If
				If ((Not oQ Is Nothing) AndAlso (oQ.Visible)) Then
					If (oQ.CurrentAnswerBackendName <> "Bore No Glass") Then
						Return True
					Else
						bCheck = True
					End If
				End If
			Next
			Return Not bCheck
		End Function
		''' <summary>
		''' Cached wrapper for the cut-out-with-moulding exclusion on the door glass family.
		''' </summary>
		Public Function AUS79_DoorGlassFamilyAnswer_NEQ_CutOutNoGlassWithGlassMoulding() As Boolean
			If (Not m_bRan_AUS79) Then
				m_bResult_AUS79 = AUS79()
				m_bRan_AUS79 = True
			End If
			Return m_bResult_AUS79
		End Function

		''' <summary>
		''' Same scan, excluding the full "Cut Out - No Glass, With Glass Moulding" name. The string
		''' must match exactly, punctuation included, for a unit to count as excluded.
		''' </summary>
		Private Function AUS79() As Boolean
			Dim bCheck As Boolean = False
			For Each oWindow As WeltaRia.AWindow In GetAllUnitsSubunits()
				Dim oQG As WeltaRia.QuestionGroup = Nothing
				Dim oQ As WeltaRia.Question = Nothing
				oQG = oWindow.QuestionGroups("Door Panel")
				If (Not oQG Is Nothing) Then
					oQ = oQG.Questions("Door Glass Family")
				End If
				If ((Not oQ Is Nothing) AndAlso (oQ.Visible)) Then
					If (oQ.CurrentAnswerBackendName <> "Cut Out - No Glass, With Glass Moulding") Then
						Return True
					Else
						bCheck = True
					End If
				End If
			Next
			Return Not bCheck
		End Function
		''' <summary>
		''' Cached wrapper that begins the sidelite checks; these mirror the door checks but read a
		''' different group and question.
		''' </summary>
		Public Function AUS80_SideliteGlassFamilyAnswer_NEQ_Unanswered() As Boolean
			If (Not m_bRan_AUS80) Then
				m_bResult_AUS80 = AUS80()
				m_bRan_AUS80 = True
			End If
			Return m_bResult_AUS80
		End Function

		''' <summary>
		''' Scans "Sidelite Panel" / "Sidelite Glass Family" on every unit and subunit, excluding
		''' "Unanswered". Units with no sidelite group are skipped rather than failing, so a set of
		''' units with no sidelites returns True.
		''' </summary>
		Private Function AUS80() As Boolean
			Dim bCheck As Boolean = False
			For Each oWindow As WeltaRia.AWindow In GetAllUnitsSubunits()
				Dim oQG As WeltaRia.QuestionGroup = Nothing
				Dim oQ As WeltaRia.Question = Nothing
				oQG = oWindow.QuestionGroups("Sidelite Panel")
				If (Not oQG Is Nothing) Then
					oQ = oQG.Questions("Sidelite Glass Family")
				End If
				If ((Not oQ Is Nothing) AndAlso (oQ.Visible)) Then
					If (oQ.CurrentAnswerBackendName <> "Unanswered") Then
						Return True
					Else
						bCheck = True
					End If
				End If
			Next
			Return Not bCheck
		End Function
		''' <summary>
		''' Cached wrapper for the "Standard Complete Line" exclusion on the sidelite glass family.
		''' </summary>
		Public Function AUS81_SideliteGlassFamilyAnswer_NEQ_StandardCompleteLine() As Boolean
			If (Not m_bRan_AUS81) Then
				m_bResult_AUS81 = AUS81()
				m_bRan_AUS81 = True
			End If
			Return m_bResult_AUS81
		End Function

		''' <summary>
		''' Same sidelite scan, excluding "Standard Complete Line". Example: two visible sidelites
		''' both on that answer give bCheck True and a result of False.
		''' </summary>
		Private Function AUS81() As Boolean
			Dim bCheck As Boolean = False
			For Each oWindow As WeltaRia.AWindow In GetAllUnitsSubunits()
				Dim oQG As WeltaRia.QuestionGroup = Nothing
				Dim oQ As WeltaRia.Question = Nothing
				oQG = oWindow.QuestionGroups("Sidelite Panel")
				If (Not oQG Is Nothing) Then
					oQ = oQG.Questions("Sidelite Glass Family")
				End If
				If ((Not oQ Is Nothing) AndAlso (oQ.Visible)) Then
					If (oQ.CurrentAnswerBackendName <> "Standard Complete Line") Then
						Return True
					Else
						bCheck = True
					End If
				End If
			Next
			Return Not bCheck
		End Function
		''' <summary>
		''' Cached wrapper for the cut-out-with-moulding exclusion on the sidelite glass family.
		''' </summary>
		Public Function AUS82_SideliteGlassFamilyAnswer_NEQ_CutOutNoGlassWithGlassMoulding() As Boolean
			If (Not m_bRan_AUS82) Then
				m_bResult_AUS82 = AUS82()
				m_bRan_AUS82 = True
			End If
			Return m_bResult_AUS82
		End Function

		''' <summary>
		''' Same sidelite scan, excluding the cut-out-with-moulding answer. Any visible sidelite
		''' with a different answer ends the loop with True.
		''' </summary>
		Private Function AUS82() As Boolean
			Dim bCheck As Boolean = False
			For Each oWindow As WeltaRia.AWindow In GetAllUnitsSubunits()
				Dim oQG As WeltaRia.QuestionGroup = Nothing
				Dim oQ As WeltaRia.Question = Nothing
				oQG = oWindow.QuestionGroups("Sidelite Panel")
				If (Not oQG Is Nothing) Then
					oQ = oQG.Questions("Sidelite Glass Family")
				End If
				If ((Not oQ Is Nothing) AndAlso (oQ.Visible)) Then
					If (oQ.CurrentAnswerBackendName <> "Cut Out - No Glass, With Glass Moulding") Then
						Return True
					Else
						bCheck = True
					End If
				End If
			Next
			Return Not bCheck
		End Function
		''' <summary>
		''' Cached wrapper for the "Bore No Glass" exclusion on the sidelite glass family.
		''' </summary>
		Public Function AUS83_SideliteGlassFamilyAnswer_NEQ_BoreNoGlass() As Boolean
			If (Not m_bRan_AUS83) Then
				m_bResult_AUS83 = AUS83()
				m_bRan_AUS83 = True
			End If
			Return m_bResult_AUS83
		End Function

		''' <summary>
		''' Same sidelite scan, excluding "Bore No Glass". It returns False only when sidelites are
		''' visible and all of them carry that answer.
		''' </summary>
		Private Function AUS83() As Boolean
			Dim bCheck As Boolean = False
			For Each oWindow As WeltaRia.AWindow In GetAllUnitsSubunits()
				Dim oQG As WeltaRia.QuestionGroup = Nothing
				Dim oQ As WeltaRia.Question = Nothing
				oQG = oWindow.QuestionGroups("Sidelite Panel")
				If (Not oQG Is Nothing) Then
					oQ = oQG.Questions("Sidelite Glass Family")
				End If
				If ((Not oQ Is Nothing) AndAlso (oQ.Visible)) Then
					If (oQ.CurrentAnswerBackendName <> "Bore No Glass") Then
						Return True
					Else
						bCheck = True
					End If
				End If
			Next
			Return Not bCheck
		End Function
	End Class

End Class
