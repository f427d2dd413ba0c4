' Each nested class takes a snapshot of one AWindow when it is constructed. Depending on the
' class, it copies the window's series ID or base product type as text, looks up named questions
' and records each one's current backend answer name, and reads the "Call Height" dimension value.
' Questions are looked up first in the window's own question groups, then through
' ParentWindow.FindQuestion for any that are still Nothing. Each constructor stores the window and
' then calls its loaders in a fixed order. Every loader returns early when the window is Nothing,
' so the fields keep their declared defaults.
Option Strict Off
Option Explicit On

Imports PK3.Logging
Imports PK40.Events
Imports PK40
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits PKLibrary.NonCS_BillOfMaterials
	Partial Private Class WindowInfo_WNPC455
		
		''' <summary>
		''' Me.oWindow must be assigned before the two question loaders run, because both read it
		''' and do nothing when it is Nothing.
		''' </summary>
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitQuestions1()
			InitQuestions2()
		End Sub
		
	End Class
	''' <summary>
	''' Captures the series ID, the Paint and Exterior Color questions from "Color / Finish", and
	''' the Exterior Aluminum Base Color question from "Base Color", each with its current backend
	''' answer name.
	''' </summary>
	Private Class WindowInfo_WNPC454
		''' <summary>
		''' Source for every other field; it is stored as passed, so later changes to the window are
		''' still reachable through it, unlike the copied values below.
		''' </summary>
		Public oWindow As AWindow
		''' <summary>
		''' Stays 0 when the constructor receives Nothing.
		''' </summary>
		Public iSeriesID As Integer
		Public Group1_ColorFinish As QuestionGroup
		Public Q2_ColorFinish_Paint As Question
		''' <summary>
		''' Stays Nothing unless Q2_ColorFinish_Paint was found on this window or its parent.
		''' </summary>
		Public QV2_ColorFinish_PaintAnswer As String
		Public Q5_ColorFinish_ExteriorColor As Question
		Public QV5_ColorFinish_ExteriorColorAnswer As String
		Public Group3_BaseColor As QuestionGroup
		Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
		Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			' Without a window there is nothing to read, so iSeriesID keeps its default of 0.
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Return
			
			' This is the window's own group. If it is missing, both questions below are left for
			' the parent fallback.
			Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
			If Group1_ColorFinish IsNot Nothing Then
				Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
				Q5_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
			End If
			' The parent fallback runs per question, and only for questions that are still
			' Nothing. For example, if "Color / Finish" here has Paint but no Exterior Color, only
			' Exterior Color is requested from the parent.
			If oWindow.ParentWindow IsNot Nothing Then
				' A single holder receives the group that FindQuestion reports for both calls.
				' Group1_ColorFinish is never updated from it, so that field can be Nothing while
				' the questions are set from the parent.
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q2_ColorFinish_Paint Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oBogusQuestionGroup, Q2_ColorFinish_Paint)
				End If
				If Q5_ColorFinish_ExteriorColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oBogusQuestionGroup, Q5_ColorFinish_ExteriorColor)
				End If
			End If
			' The answer is read once, here. Later changes to the question's answer are not
			' reflected in this field unless the object is rebuilt.
			If Q2_ColorFinish_Paint IsNot Nothing Then
				QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
			End If
			If Q5_ColorFinish_ExteriorColor IsNot Nothing Then
				QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then Return
			
			' Uses the same own-group-then-parent pattern as InitQuestions1, applied to the single
			' question in "Base Color".
			Group3_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group3_BaseColor IsNot Nothing Then
				Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions("Exterior Aluminum Base Color")
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oBogusQuestionGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
				End If
			End If
			If Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
				QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		''' <summary>
		''' The three loaders do not depend on each other's results. Each reads only oWindow, so
		''' their order affects only the sequence of lookups on the window.
		''' </summary>
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
		
	End Class
	''' <summary>
	''' Holds only the Exterior Aluminum Base Color question from "Base Color". It has no series ID
	''' and no other loaders.
	''' </summary>
	Private Class WindowInfo_WNPC456
		Public oWindow As AWindow
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
		Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Return
			
			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group1_BaseColor IsNot Nothing Then
				Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
			End If
			' The parent is searched only when the window's own "Base Color" group did not yield
			' the question.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oBogusQuestionGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
				End If
			End If
			If Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
				QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitQuestions1()
		End Sub
		
	End Class
	''' <summary>
	''' Has the same fields and lookups as WindowInfo_WNPC454: the series ID, Paint and Exterior
	''' Color from "Color / Finish", and Exterior Aluminum Base Color from "Base Color".
	''' </summary>
	Private Class WindowInfo_WNPC452
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_ColorFinish As QuestionGroup
		Public Q2_ColorFinish_Paint As Question
		Public QV2_ColorFinish_PaintAnswer As String
		Public Q5_ColorFinish_ExteriorColor As Question
		Public QV5_ColorFinish_ExteriorColorAnswer As String
		Public Group3_BaseColor As QuestionGroup
		Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
		Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Return
			
			Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
			If Group1_ColorFinish IsNot Nothing Then
				Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
				Q5_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
			End If
			' Missing questions are searched on the parent window under the same group and
			' question names used on this window.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q2_ColorFinish_Paint Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oBogusQuestionGroup, Q2_ColorFinish_Paint)
				End If
				If Q5_ColorFinish_ExteriorColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oBogusQuestionGroup, Q5_ColorFinish_ExteriorColor)
				End If
			End If
			If Q2_ColorFinish_Paint IsNot Nothing Then
				QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
			End If
			If Q5_ColorFinish_ExteriorColor IsNot Nothing Then
				QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then Return
			
			Group3_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group3_BaseColor IsNot Nothing Then
				Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions("Exterior Aluminum Base Color")
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
					' Reached only when the question is still Nothing and a parent window exists.
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oBogusQuestionGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
				End If
			End If
			If Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
				QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
		
	End Class
	''' <summary>
	''' Captures only the window and its series ID.
	''' </summary>
	Private Class WindowInfo_WNPC445
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
		End Sub
		
	End Class
	''' <summary>
	''' Captures the base product type as text and the Glass Type and Glazing Method questions from
	''' the "Glass" group.
	''' </summary>
	Private Class WindowInfo_WNPC446
		Public oWindow As AWindow
		Public sBasePType As String
		''' <summary>
		''' Each CFNotSet flag starts True and its paired CF value starts False. Nothing in this
		''' class changes either of them.
		''' </summary>
		Public CFNotSet_ISINSTEND800366 As Boolean = True
		Public CF_ISINSTEND800366 As Boolean
		Public CFNotSet_IsInstLength80013 As Boolean = True
		Public CF_IsInstLength80013 As Boolean
		Public CFNotSet_AcI799Cpto As Boolean = True
		Public CF_AcI799Cpto As Boolean
		Public Group1_Glass As QuestionGroup
		Public Q2_Glass_GlassType As Question
		Public QV2_Glass_GlassTypeAnswer As String
		Public Q3_Glass_GlazingMethod As Question
		Public QV3_Glass_GlazingMethodAnswer As String
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			' Stores the string form of BaseProductType, so callers compare text rather than the
			' original value.
			sBasePType = oWindow.BaseProductType.ToString
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Return
			
			' Both questions come from the same "Glass" group. If the group is absent, each
			' question falls through to the parent lookup.
			Group1_Glass = oWindow.QuestionGroups("Glass")
			If Group1_Glass IsNot Nothing Then
				Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
				Q3_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q2_Glass_GlassType Is Nothing Then
					' The parent is asked only for the questions this window lacked. Each one is
					' found or missed independently.
					oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oBogusQuestionGroup, Q2_Glass_GlassType)
				End If
				If Q3_Glass_GlazingMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oBogusQuestionGroup, Q3_Glass_GlazingMethod)
				End If
			End If
			If Q2_Glass_GlassType IsNot Nothing Then
				QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
			End If
			' If Glazing Method was not found anywhere, QV3_Glass_GlazingMethodAnswer stays
			' Nothing while QV2 may still be set.
			If Q3_Glass_GlazingMethod IsNot Nothing Then
				QV3_Glass_GlazingMethodAnswer = Q3_Glass_GlazingMethod.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
			InitQuestions1()
		End Sub
		
	End Class
	''' <summary>
	''' Has the same layout and lookups as WindowInfo_WNPC454 and WindowInfo_WNPC452.
	''' </summary>
	Private Class WindowInfo_WNPC447
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_ColorFinish As QuestionGroup
		Public Q2_ColorFinish_Paint As Question
		Public QV2_ColorFinish_PaintAnswer As String
		Public Q5_ColorFinish_ExteriorColor As Question
		Public QV5_ColorFinish_ExteriorColorAnswer As String
		Public Group3_BaseColor As QuestionGroup
		Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
		Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Return
			
			Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
			If Group1_ColorFinish IsNot Nothing Then
				Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
				Q5_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q2_ColorFinish_Paint Is Nothing Then
					' Fills Q2_ColorFinish_Paint from the parent only after the own-group lookup
					' left it Nothing.
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oBogusQuestionGroup, Q2_ColorFinish_Paint)
				End If
				If Q5_ColorFinish_ExteriorColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oBogusQuestionGroup, Q5_ColorFinish_ExteriorColor)
				End If
			End If
			If Q2_ColorFinish_Paint IsNot Nothing Then
				QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
			End If
			If Q5_ColorFinish_ExteriorColor IsNot Nothing Then
				QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then Return
			
			Group3_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group3_BaseColor IsNot Nothing Then
				Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions("Exterior Aluminum Base Color")
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oBogusQuestionGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
				End If
			End If
			If Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
				QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
		
	End Class
	''' <summary>
	''' Adds the "Call Height" dimension to the color-question layout used by WindowInfo_WNPC454.
	''' </summary>
	Private Class WindowInfo_WNPC449
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_ColorFinish As QuestionGroup
		Public Q2_ColorFinish_Paint As Question
		Public QV2_ColorFinish_PaintAnswer As String
		Public Q5_ColorFinish_ExteriorColor As Question
		Public QV5_ColorFinish_ExteriorColorAnswer As String
		Public Group3_BaseColor As QuestionGroup
		Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
		Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
		''' <summary>
		''' Holds the dimension object itself, or Nothing if FindDimension did not supply one.
		''' </summary>
		Public D6_CallHeightFree As Dimension
		''' <summary>
		''' Starts at -1 and keeps that value when the window is Nothing or no dimension is found.
		''' For example, a window without "Call Height" leaves -1, and one with Value 30 gives 30.
		''' </summary>
		Public DV6_CallHeightValue As Single = -1
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Return
			
			Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
			If Group1_ColorFinish IsNot Nothing Then
				Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
				Q5_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q2_ColorFinish_Paint Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oBogusQuestionGroup, Q2_ColorFinish_Paint)
				End If
				If Q5_ColorFinish_ExteriorColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oBogusQuestionGroup, Q5_ColorFinish_ExteriorColor)
				End If
			End If
			If Q2_ColorFinish_Paint IsNot Nothing Then
				QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
			End If
			If Q5_ColorFinish_ExteriorColor IsNot Nothing Then
				QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then Return
			
			Group3_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group3_BaseColor IsNot Nothing Then
				Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions("Exterior Aluminum Base Color")
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oBogusQuestionGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
				End If
			End If
			If Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
				QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitDimensions()
			If oWindow Is Nothing Then Return
			
			' Unlike questions, the dimension is searched only on this window, with no fallback to
			' the parent window.
			oWindow.FindDimension("Call Height", D6_CallHeightFree)
			If D6_CallHeightFree IsNot Nothing Then
				' With Option Strict Off, Value is converted to Single implicitly on assignment.
				DV6_CallHeightValue = D6_CallHeightFree.Value
			End If
			
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			' Dimensions are read last, but InitDimensions uses no field set by the earlier
			' loaders.
			InitDimensions()
		End Sub
		
	End Class
	''' <summary>
	''' Has the same fields, defaults and loaders as WindowInfo_WNPC449, including the -1 default
	''' for the call height.
	''' </summary>
	Private Class WindowInfo_WNPC450
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_ColorFinish As QuestionGroup
		Public Q2_ColorFinish_Paint As Question
		Public QV2_ColorFinish_PaintAnswer As String
		Public Q5_ColorFinish_ExteriorColor As Question
		Public QV5_ColorFinish_ExteriorColorAnswer As String
		Public Group3_BaseColor As QuestionGroup
		Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
		Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
		Public D6_CallHeightFree As Dimension
		Public DV6_CallHeightValue As Single = -1
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Return
			
			Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
			If Group1_ColorFinish IsNot Nothing Then
				Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
				Q5_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q2_ColorFinish_Paint Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oBogusQuestionGroup, Q2_ColorFinish_Paint)
				End If
				If Q5_ColorFinish_ExteriorColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oBogusQuestionGroup, Q5_ColorFinish_ExteriorColor)
				End If
			End If
			If Q2_ColorFinish_Paint IsNot Nothing Then
				QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
			End If
			If Q5_ColorFinish_ExteriorColor IsNot Nothing Then
				QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then Return
			
			Group3_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group3_BaseColor IsNot Nothing Then
				Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions("Exterior Aluminum Base Color")
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oBogusQuestionGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
				End If
			End If
			If Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
				QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitDimensions()
			If oWindow Is Nothing Then Return
			
			' D6_CallHeightFree is passed in while still Nothing. The check after this call
			' decides whether DV6_CallHeightValue leaves its -1 default.
			oWindow.FindDimension("Call Height", D6_CallHeightFree)
			If D6_CallHeightFree IsNot Nothing Then
				DV6_CallHeightValue = D6_CallHeightFree.Value
			End If
			
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitDimensions()
		End Sub
		
	End Class
	''' <summary>
	''' Captures the series ID and the Interior Aluminum Base Color question from "Base Color".
	''' </summary>
	Private Class WindowInfo_WNPC438
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_InteriorAluminumBaseColor As Question
		Public QV2_BaseColor_InteriorAluminumBaseColorAnswer As String
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Return
			
			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group1_BaseColor IsNot Nothing Then
				' This class asks for the Interior question under "Base Color", not the Exterior
				' one used by the other classes.
				Q2_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim oBogusQuestionGroup As QuestionGroup = Nothing
				If Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then
					' The parent is asked for the same group and question names, so a parent
					' window that names the group differently yields nothing.
					oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oBogusQuestionGroup, Q2_BaseColor_InteriorAluminumBaseColor)
				End If
			End If
			If Q2_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
				QV2_BaseColor_InteriorAluminumBaseColorAnswer = Q2_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
			InitQuestions1()
		End Sub
		
	End Class
	''' <summary>
	''' Like WindowInfo_WNPC445, it keeps only the window and its series ID.
	''' </summary>
	Private Class WindowInfo_WNPC439
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
		End Sub
		
	End Class
	''' <summary>
	''' Keeps only the window and its series ID, which is 0 when the window is Nothing.
	''' </summary>
	Private Class WindowInfo_WNPC440
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
		End Sub
		
	End Class
	''' <summary>
	''' Keeps only the window and its series ID. The constructor runs the single loader after
	''' storing the window.
	''' </summary>
	Private Class WindowInfo_WNPC441
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
		End Sub
		
	End Class
	''' <summary>
	''' Keeps only the window and its series ID, read once during construction.
	''' </summary>
	Private Class WindowInfo_WNPC442
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
		End Sub
		
	End Class
	''' <summary>
	''' Keeps only the window and its series ID, with the same Nothing guard as the other classes.
	''' </summary>
	Private Class WindowInfo_WNPC434
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
		End Sub
		
	End Class
	''' <summary>
	''' Keeps only the window and its series ID.
	''' </summary>
	Private Class WindowInfo_WNPC435
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<WeltaRia.JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			
			Me.oWindow = oWindow
			
			InitOtherFields()
		End Sub
		
	End Class
	Partial Private Class WindowInfo_WNPC411
		''' <summary>
		''' Declares the window, its series ID, and the Frame group's question with its answer name.
		''' The loaders that fill the question fields follow the own-group-then-parent pattern used
		''' above.
		''' </summary>
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_LumaFrameVintage As Question
		Public QV2_Frame_LumaFrameVintageAnswer As String
		
		<WeltaRia.JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return
			' The series ID is copied only when a window is present. Otherwise it stays 0.
			iSeriesID = oWindow.SeriesID
		End Sub
		
	End Class
End Class
