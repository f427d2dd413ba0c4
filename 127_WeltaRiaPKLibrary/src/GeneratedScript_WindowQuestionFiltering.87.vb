' Filters the grille application and grille pattern answers a window offers by hiding entries in
' its AllGrilleApps and AllGrillePatterns collections. When CanViewQAScriptHistory is on, each
' override is also logged through SharedLibrary.AddQAScriptHistory. Each rule method receives the
' source window, grille-app info and window info, and all of them change the window held in
' winProps.oWindow, checking first that it is not Nothing. R86563 hides five grille types and then
' hides every app unless the series is one of five listed. R70166 hides every app and pattern, and
' R56216 runs GrilleAppAndPatternFiltering_S1 and then decides whether to request a grille reset.
#Region "Imports"

#End Region

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits NonCS_WindowQuestionFiltering

	''' <summary>
	''' Hides the NONE, COMPLETE_DIVISION, FRENCH_DIVISION_ONLY, SPLIT_COLONIAL and BORDER_DIVISION
	''' grille types, then hides every grille app when the series is none of the five excluded
	''' series.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GrilleAppAndPatternFiltering_R86563(ByVal SourceWindow As AWindow, ByVal gaProps As GrilleAppInfo_GAPF, ByVal winProps As WindowInfo_GAPF)

		' Because this constant is True, the first block always runs.
		Const bCreateRule As Boolean = True

		If bCreateRule = True Then
			'''Setting Visibility for Grille Type values'''
			If winProps.oWindow IsNot Nothing Then
				winProps.oWindow.AllGrilleApps.SetVisible(False, PARTCLASSGrilleType.NONE)
			End If
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				' Logging depends only on the config flag, not on the window check above, so an
				' entry is written even when oWindow is Nothing; each entry's strings pair with
				' the type hidden just before it.
				SharedLibrary.AddQAScriptHistory(13281, "Grilles", "Grille Type", "3", SharedLibrary.QAHistoryActions.Override, "3", winProps.oWindow)
			End If
			If winProps.oWindow IsNot Nothing Then
				winProps.oWindow.AllGrilleApps.SetVisible(False, PARTCLASSGrilleType.COMPLETE_DIVISION)
			End If
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(86564, "Grilles", "Grille Type", "2", SharedLibrary.QAHistoryActions.Override, "2", winProps.oWindow)
			End If
			If winProps.oWindow IsNot Nothing Then
				winProps.oWindow.AllGrilleApps.SetVisible(False, PARTCLASSGrilleType.FRENCH_DIVISION_ONLY)
			End If
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(86565, "Grilles", "Grille Type", "1", SharedLibrary.QAHistoryActions.Override, "1", winProps.oWindow)
			End If
			If winProps.oWindow IsNot Nothing Then
				winProps.oWindow.AllGrilleApps.SetVisible(False, PARTCLASSGrilleType.SPLIT_COLONIAL)
			End If
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(86566, "Grilles", "Grille Type", "4", SharedLibrary.QAHistoryActions.Override, "4", winProps.oWindow)
			End If
			If winProps.oWindow IsNot Nothing Then
				winProps.oWindow.AllGrilleApps.SetVisible(False, PARTCLASSGrilleType.BORDER_DIVISION)
			End If
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(86567, "Grilles", "Grille Type", "8", SharedLibrary.QAHistoryActions.Override, "8", winProps.oWindow)
			End If
		End If

		' This chain is true only when the series matches none of the five listed. For example,
		' with Victorian___Y2K_8242, bElseIf50 becomes False, and AndAlso keeps bElseIf51 and
		' bElseIf52 False, so the per-type visibility set above is kept.
		Dim bElseIf48 As Boolean = Not (winProps.iSeriesID = PARTCLASSSeriesId.SGD_Series_Cottage_NailOn_8794)
		Dim bElseIf49 As Boolean = bElseIf48 AndAlso If(winProps.iSeriesID = PARTCLASSSeriesId.Tach_NailOn___Y2K_899, 0, 1) = 1
		Dim bElseIf50 As Boolean = bElseIf49 AndAlso If(winProps.iSeriesID = PARTCLASSSeriesId.Victorian___Y2K_8242, 0, 1) = 1
		Dim bElseIf51 As Boolean = bElseIf50 AndAlso If(winProps.iSeriesID = PARTCLASSSeriesId.Craftsman___Y2K_8247, 0, 1) = 1
		Dim bElseIf52 As Boolean = bElseIf51 AndAlso If(winProps.iSeriesID = PARTCLASSSeriesId.Craftsman_NailOn_8843, 0, 1) = 1

		If bElseIf52 = True Then
			'''Setting Visibility for all Grille Apps (Hund, Tach, Belgian, etc.)'''
			If winProps.oWindow IsNot Nothing Then
				' Hides apps by index; with an empty collection, Count - 1 is -1 and the loop does
				' not run.
				For i As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
					winProps.oWindow.AllGrilleApps(i).Visible = False
				Next
			End If
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				' A single history entry stands for the whole loop rather than one entry per app.
				SharedLibrary.AddQAScriptHistory(86568, "Grilles", "Grille Type", "All Grille Answers", SharedLibrary.QAHistoryActions.Override, "-1", winProps.oWindow)
			End If
		End If

	End Sub

	''' <summary>
	''' Hides every grille app and every grille pattern unconditionally, logging the apps and the
	''' patterns as two separate history entries.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GrilleAppAndPatternFiltering_R70166(ByVal SourceWindow As AWindow, ByVal gaProps As GrilleAppInfo_GAPF, ByVal winProps As WindowInfo_GAPF)

		Const bCreateRule As Boolean = True

		If bCreateRule = True Then
			'''Setting Visibility for all Grille Apps (Hund, Tach, Belgian, etc.)'''
			If winProps.oWindow IsNot Nothing Then
				For i As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
					winProps.oWindow.AllGrilleApps(i).Visible = False
				Next
			End If
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(70165, "Grilles", "Grille Type", "All Grille Answers", SharedLibrary.QAHistoryActions.Override, "-1", winProps.oWindow)
			End If
			'''Setting Visibility for all Grille Patterns (Hund, Tach, Belgian, etc.)'''
			If winProps.oWindow IsNot Nothing Then
				For p As Integer = 0 To winProps.oWindow.AllGrillePatterns.Count - 1
					winProps.oWindow.AllGrillePatterns(p).Visible = False
				Next
			End If
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(70167, "Grilles", "Grille Pattern", "All Grille Answers", SharedLibrary.QAHistoryActions.Override, "-1", winProps.oWindow)
			End If
		End If

	End Sub

	''' <summary>
	''' Runs the shared S1 filtering first, then requests a grille reset when the relevant glass
	''' family answer is outside the listed set.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GrilleAppAndPatternFiltering_R56216(ByVal SourceWindow As AWindow, ByVal gaProps As GrilleAppInfo_GAPF, ByVal winProps As WindowInfo_GAPF)

		Const bCreateRule As Boolean = True

		If bCreateRule = True Then
			GrilleAppAndPatternFiltering_S1(SourceWindow, gaProps, winProps)
		End If

		' Door case: the product is not a PVC bifold door and the door glass family answer is none
		' of the excluded strings.
		Dim bElseIf53 As Boolean = winProps.iPType <> PARTCLASSProductTypeTranslator.PVC_Bifold_Door_Series_ID AndAlso winProps.QV19_DoorPanel_DoorGlassFamilyAnswer <> "Unanswered" AndAlso winProps.QV19_DoorPanel_DoorGlassFamilyAnswer <> "No Glass"
		Dim bElseIf54 As Boolean = bElseIf53 AndAlso winProps.QV19_DoorPanel_DoorGlassFamilyAnswer <> "Standard Quick Ship"
		Dim bElseIf55 As Boolean = bElseIf54 AndAlso winProps.QV19_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line"
		Dim bElseIf56 As Boolean = bElseIf55 AndAlso winProps.QV19_DoorPanel_DoorGlassFamilyAnswer <> "Bore No Glass"
		Dim bElseIf57 As Boolean = bElseIf56 AndAlso winProps.QV19_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding"

		' The sidelite checks are evaluated only when the door case fails, so they act as an
		' ElseIf branch.
		Dim bElseIf63 As Boolean = bElseIf57
		If bElseIf57 = False Then
			' Bifold case traced: a sidelite answer of "Bore No Glass" passes every test until the
			' last one, so bElseIf63 is False and no reset is requested.
			Dim bElseIf58 As Boolean = winProps.iPType = PARTCLASSProductTypeTranslator.PVC_Bifold_Door_Series_ID AndAlso winProps.QV20_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass"
			Dim bElseIf59 As Boolean = bElseIf58 AndAlso winProps.QV20_SidelitePanel_SideliteGlassFamilyAnswer <> "Unanswered"
			Dim bElseIf60 As Boolean = bElseIf59 AndAlso winProps.QV20_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Quick Ship"
			Dim bElseIf61 As Boolean = bElseIf60 AndAlso winProps.QV20_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line"
			Dim bElseIf62 As Boolean = bElseIf61 AndAlso winProps.QV20_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding"
			bElseIf63 = bElseIf62 AndAlso winProps.QV20_SidelitePanel_SideliteGlassFamilyAnswer <> "Bore No Glass"
		End If

		If bElseIf63 = True Then
			' The reset parameter wraps SourceWindow rather than winProps.oWindow.
			CustomAction("ForceGrillReset", New CustomGrilleFilterActionParam(SourceWindow))
		End If

	End Sub

End Class
