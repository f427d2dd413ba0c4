' Adds four window filter routines that show or hide answers of the Hardware questions Lock Color
' and Keyed Option on one window, based on other answers of that same window. Each routine reads
' only winProps. It changes an answer's visibility through SetVisible on the question's Answers,
' and skips that step when the question object is Nothing. When the app configuration allows QA
' script history, each change is also logged through AddQAScriptHistory with its own numeric id,
' the group and question names, the answer text, and whether the answer was Added or Cleared.
' Blocks run top to bottom, so a later block can undo what an earlier one did.
Option Strict Off
Option Explicit On

Imports WeltaRia.Interface.Common
Imports WeltaRia.Interface.DataAccess
Imports WeltaRia.CommonLibrary
Imports WeltaRia.BusinessCSLibrary
Imports System.Runtime.InteropServices

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "R87165 Auto inserted by NonCS_WindowQuestionFiltering.RegisterAndInvokeWndQuestionFilterFunction"

	''' <summary>
	''' Always hides the four Euro lock colors first, then sets each non-Euro lock color from the
	''' exterior aluminum base color. The blocks come in pairs whose color lists together cover the
	''' same eight colors. For any of those eight colors, one block of each pair runs. For a color
	''' outside all lists, including a Nothing answer (which compares equal to an empty string), the
	''' non-Euro answers keep whatever visibility they had before this call. Example with "Black
	''' (A23)": White ext White Int is hidden, Black Ext White Int is shown, Brown Ext White Int is
	''' hidden, and Black Ext Black Int is shown.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub WindowQuestionFiltering_R87165( _
		ByVal SourceWindow as AWindow, _
		ByVal wrapProps As WrapInfo_WNF, _
		ByVal winProps As WindowInfo_WNF, _
		ByVal wsProps As WindowSetInfo_WNF)

		' The same Nothing check guards every block, because the window may not carry this
		' question; without it the Answers access would throw.
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Euro White Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					' Logged only when history viewing is enabled; the visibility change above
					' happens either way.
					SharedLibrary.AddQAScriptHistory(87166, "Hardware", "Lock Color", "Euro White Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Euro Black Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87167, "Hardware", "Lock Color", "Euro Black Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Euro Brown Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87168, "Hardware", "Lock Color", "Euro Brown Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Euro Black Ext Black Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87169, "Hardware", "Lock Color", "Euro Black Ext Black Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If

		' This list and the one in the next block split the eight base colors between them, so
		' White ext White Int is either shown or hidden for each of the eight.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "White #141" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Slate (A33)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(True, 	"White ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87170, "Hardware", "Lock Color", "White ext White Int", SharedLibrary.QAHistoryActions.Added, "", winProps.oWindow)
			End If
		End If
		End If

		' Hides White ext White Int for the brown and black base colors, the other half of the
		' split above.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (A23)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"White ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87188, "Hardware", "Lock Color", "White ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		End If

		' Shows Black Ext White Int for every listed color except the two Commercial Browns, which
		' the next block handles.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "White #141" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (A23)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Slate (A33)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(True, "Black Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87171, "Hardware", "Lock Color", "Black Ext White Int", SharedLibrary.QAHistoryActions.Added, "", winProps.oWindow)
			End If
		End If
		End If

		' With "Commercial Brown (K-7390)", Black Ext White Int is hidden here and Brown Ext White
		' Int is shown two blocks later.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Black Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87189, "Hardware", "Lock Color", "Black Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		End If

		' Brown Ext White Int is shown only for the white and Commercial Brown base colors.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "White #141" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(True, 	"Brown Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87172, "Hardware", "Lock Color", "Brown Ext White Int", SharedLibrary.QAHistoryActions.Added, "", winProps.oWindow)
			End If
		End If
		End If

		' Hides Brown Ext White Int for the black, slate and anodized base colors, the other half
		' of the split above.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (A23)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Slate (A33)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Brown Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87190, "Hardware", "Lock Color", "Brown Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		End If

		' This block and the next show the same answer under different history ids. Together they
		' cover all eight base colors, so Black Ext Black Int is never hidden by this routine.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "White #141" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Slate (A33)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(True, 	"Black Ext Black Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(89238, "Hardware", "Lock Color", "Black Ext Black Int", SharedLibrary.QAHistoryActions.Added, "", winProps.oWindow)
			End If
		End If
		End If

		' Covers the two black base colors left out of the list above.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (A23)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(True, 	"Black Ext Black Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(89228, "Hardware", "Lock Color", "Black Ext Black Int", SharedLibrary.QAHistoryActions.Added, "", winProps.oWindow)
			End If
		End If
		End If

	End Sub

#End Region

#Region "R87173 Auto inserted by NonCS_WindowQuestionFiltering.RegisterAndInvokeWndQuestionFilterFunction"

	''' <summary>
	''' Hides the four non-Euro lock colors unconditionally and leaves the Euro answers untouched.
	''' It makes no check of any other answer.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub WindowQuestionFiltering_R87173( _
		ByVal SourceWindow as AWindow, _
		ByVal wrapProps As WrapInfo_WNF, _
		ByVal winProps As WindowInfo_WNF, _
		ByVal wsProps As WindowSetInfo_WNF)

		' Each hide is logged as Cleared under its own history id, separate from the ids used when
		' the same answers are set in the routine above.
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"White ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87178, "Hardware", "Lock Color", "White ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Black Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87179, "Hardware", "Lock Color", "Black Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Brown Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(87180, "Hardware", "Lock Color", "Brown Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Black Ext Black Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(89229, "Hardware", "Lock Color", "Black Ext Black Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
	End Sub

#End Region

#Region "R84583 Auto inserted by NonCS_WindowQuestionFiltering.RegisterAndInvokeWndQuestionFilterFunction"

	''' <summary>
	''' Only hides Euro and Contemporary lock colors, and never shows one back. Only four base
	''' colors trigger anything; the white colors and the K-coded colors leave all six answers as
	''' they were. Example with "Commercial Brown (A19)": Euro White, Euro Black, Contemporary White
	''' and Contemporary Black are hidden, while both Brown variants stay. With "Slate (A33)", only
	''' the two Brown variants are hidden.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub WindowQuestionFiltering_R84583( _
		ByVal SourceWindow as AWindow, _
		ByVal wrapProps As WrapInfo_WNF, _
		ByVal winProps As WindowInfo_WNF, _
		ByVal wsProps As WindowSetInfo_WNF)

		' Black and Commercial Brown both drop the Euro white option.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (A23)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Euro White Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84582, "Hardware", "Lock Color", "Euro White Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		End If

		' Black, Slate and Clear Anodized drop the Euro brown option; Commercial Brown keeps it.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (A23)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Slate (A33)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Euro Brown Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84584, "Hardware", "Lock Color", "Euro Brown Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		End If

		' Only Commercial Brown drops the Euro black option.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Euro Black Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84585, "Hardware", "Lock Color", "Euro Black Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		End If

		' Same color list as the Euro white block, applied to the Contemporary white option.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (A23)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Contemporary White Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84586, "Hardware", "Lock Color", "Contemporary White Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		End If

		' Same color list as the Euro brown block, applied to the Contemporary brown option.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (A23)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Slate (A33)" OrElse _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Contemporary Brown Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84587, "Hardware", "Lock Color", "Contemporary Brown Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		End If

		' Same single color as the Euro black block, applied to the Contemporary black option.
		If( _
			winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" _
		) Then
		If winProps.Q328_Hardware_LockColor IsNot Nothing Then
			winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, 	"Contemporary Black Ext White Int")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84588, "Hardware", "Lock Color", "Contemporary Black Ext White Int", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		End If

	End Sub

#End Region

#Region "R66090 Auto inserted by NonCS_WindowQuestionFiltering.RegisterAndInvokeWndQuestionFilterFunction"

	''' <summary>
	''' Hides "No Key Lock" on the Keyed Option question in either of two cases: the lock color
	''' answer is "Brass", or the series id is none of 2, 4, 19, 22, 23 or 24. Example: series 4
	''' with lock color "Brass" hides it, series 4 with any other lock color leaves it alone, and
	''' series 7 hides it whatever the lock color.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub WindowQuestionFiltering_R66090( _
		ByVal SourceWindow as AWindow, _
		ByVal wrapProps As WrapInfo_WNF, _
		ByVal winProps As WindowInfo_WNF, _
		ByVal wsProps As WindowSetInfo_WNF)

		' The parentheses group the lock color test and the six-way series test as the two sides
		' of OrElse. Not binds tighter than AndAlso, so each Not applies only to its own
		' comparison.
		If (Not (winProps.QV328_Hardware_LockColorAnswer = "Unanswered") _
			AndAlso (winProps.QV328_Hardware_LockColorAnswer = "Brass")) _
			OrElse (Not (winProps.iSeriesID = 2) _
			AndAlso (winProps.iSeriesID <> 4) _
			AndAlso (winProps.iSeriesID <> 19) _
			AndAlso (winProps.iSeriesID <> 24) _
			AndAlso (winProps.iSeriesID <> 22) _
			AndAlso (winProps.iSeriesID <> 23)) _
		Then
		' Guards the Keyed Option question, not Lock Color, since this routine changes a different
		' question from the one it reads.
		If winProps.Q341_Hardware_KeyedOption IsNot Nothing Then
			winProps.Q341_Hardware_KeyedOption.Answers.SetVisible(False, 	"No Key Lock")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					' The history id here follows its own numbering, separate from the region
					' number of this routine.
					SharedLibrary.AddQAScriptHistory(65021, "Hardware", "Keyed Option", "No Key Lock", SharedLibrary.QAHistoryActions.Cleared, "", winProps.oWindow)
			End If
		End If
		End If
	End Sub

#End Region

End Class
