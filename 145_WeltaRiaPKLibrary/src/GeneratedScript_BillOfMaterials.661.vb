' Holds per-window and per-grille-app snapshot classes that the bill-of-materials logic builds to
' read configuration answers once and keep them in fields. Each constructor stores the object it
' is given, then runs its init steps in a fixed order: it copies simple window properties,
' resolves named questions from named question groups (falling back to the parent window), and
' caches each answer's backend name or float value. When an object, group or question is missing,
' the matching fields keep their defaults, so callers see Nothing or -1 rather than an exception.
' The paired CFNotSet_/CF_ Boolean fields start as True/False, and no constructor here changes
' them.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "WindowInfo Classes"
	''' <summary>
	''' Snapshot of a window's series ID and its Frame group "Jamb Width" answer, filled entirely by
	''' the constructor.
	''' </summary>
	Private Class WindowInfo_WNPE553
		''' <summary>
		''' May be Nothing; every init step checks it first and returns early, so all other fields
		''' keep their declared defaults.
		''' </summary>
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_JambWidth As Question
		''' <summary>
		''' Stays Nothing when "Jamb Width" cannot be found on this window or on its parent, so
		''' callers must allow for a missing answer.
		''' </summary>
		Public QV2_Frame_JambWidthAnswer As String
		<JitInPKCaching()> Private Sub InitOtherFields()
			' Without this guard, reading SeriesID would throw for a window-less snapshot; with
			' it, iSeriesID stays 0.
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
		<JitInPKCaching()> Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			' A missing "Frame" group leaves Group1_Frame as Nothing, which skips the local
			' question lookup and leaves the question for the parent fallback below.
			Group1_Frame = oWindow.QuestionGroups("Frame")
			If Not Group1_Frame Is Nothing Then
				Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
			End If
			' The parent window is consulted only when one exists, and only for questions the
			' local lookup left as Nothing, so a question found on this window always wins over
			' the parent's.
			If Not oWindow.ParentWindow Is Nothing Then
				' The field itself is passed as the last argument so the search can fill it in; if
				' the search fails, the Is Nothing check below skips reading an answer.
				If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Nothing, Q2_Frame_JambWidth)
			End If
			' The answer is copied once here, so a later change to the question's answer is seen
			' through Q2_Frame_JambWidth but not through this string.
			If Not Q2_Frame_JambWidth Is Nothing Then
				QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' oWindow must be assigned before the init calls, because both read it and do nothing when
		''' it is Nothing.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Same fields and lookup steps as WindowInfo_WNPE553, written out separately, so a change to
	''' the Frame lookup has to be made in both classes.
	''' </summary>
	Private Class WindowInfo_WNPE552
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_JambWidth As Question
		Public QV2_Frame_JambWidthAnswer As String
		<JitInPKCaching()> Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
		<JitInPKCaching()> Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Frame = oWindow.QuestionGroups("Frame")
			If Not Group1_Frame Is Nothing Then
				Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Nothing, Q2_Frame_JambWidth)
			End If
			If Not Q2_Frame_JambWidth Is Nothing Then
				QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Runs the same two steps in the same order as the other Frame snapshots: window
		''' properties first, then questions.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Carries only the window and one flag pair; the constructor performs no lookups.
	''' </summary>
	Private Class WindowInfo_WNPE538
		Public oWindow As AWindow
		''' <summary>
		''' The pair starts as not-set True with value False, and this constructor leaves both as
		''' they are.
		''' </summary>
		Public CFNotSet_AcI877Cmto As Boolean = True
		Public CF_AcI877Cmto As Boolean
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
	''' <summary>
	''' Snapshot of three Frame questions: two read as backend answer names and one read as a float.
	''' </summary>
	Private Class WindowInfo_WNPE512
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public CFNotSet_IsInstValue8430 As Boolean = True
		Public CF_IsInstValue8430 As Boolean
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_JambWidth As Question
		Public QV2_Frame_JambWidthAnswer As String
		Public Q3_Frame_OtherJambExtensionWidth As Question
		Public QV3_Frame_OtherJambExtensionWidthAnswer As String
		Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
		''' <summary>
		''' Starts at -1 and keeps it when the question is absent, so a question that exists and
		''' answers 0 can be told apart from no question at all.
		''' </summary>
		Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1
		<JitInPKCaching()> Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
		<JitInPKCaching()> Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Frame = oWindow.QuestionGroups("Frame")
			If Not Group1_Frame Is Nothing Then
				Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
				' Each question is looked up independently in the same group, so one missing name
				' does not stop the others from being found.
				Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
				Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				' Fallback is decided per question: if only "Jamb Width" is found locally, just
				' the other two are searched on the parent window.
				If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Nothing, Q2_Frame_JambWidth)
				If Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Nothing, Q3_Frame_OtherJambExtensionWidth)
				If Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Nothing, Q4_Frame_CustomJambOverallWidthFreeNumeric)
			End If
			If Not Q2_Frame_JambWidth Is Nothing Then
				QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
			End If
			If Not Q3_Frame_OtherJambExtensionWidth Is Nothing Then
				QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
			End If
			If Not Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
				' Overwrites the -1 default only when the question object was found; the
				' free-numeric question is read with CurrentFloatValue instead of a backend answer
				' name.
				QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
			End If
		End Sub
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Same Frame questions and lookup order as WindowInfo_WNPE512; only the flag pair's name
	''' differs.
	''' </summary>
	Private Class WindowInfo_WNPE513
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public CFNotSet_AcI842Cs As Boolean = True
		Public CF_AcI842Cs As Boolean
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_JambWidth As Question
		Public QV2_Frame_JambWidthAnswer As String
		Public Q3_Frame_OtherJambExtensionWidth As Question
		Public QV3_Frame_OtherJambExtensionWidthAnswer As String
		Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
		''' <summary>
		''' -1 marks that the custom overall width question was not found on this window or its
		''' parent.
		''' </summary>
		Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1
		<JitInPKCaching()> Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
		<JitInPKCaching()> Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Frame = oWindow.QuestionGroups("Frame")
			If Not Group1_Frame Is Nothing Then
				Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
				Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
				Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Nothing, Q2_Frame_JambWidth)
				If Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Nothing, Q3_Frame_OtherJambExtensionWidth)
				If Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Nothing, Q4_Frame_CustomJambOverallWidthFreeNumeric)
			End If
			If Not Q2_Frame_JambWidth Is Nothing Then
				QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
			End If
			If Not Q3_Frame_OtherJambExtensionWidth Is Nothing Then
				QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
			End If
			If Not Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
				QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
			End If
		End Sub
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Snapshot of five Frame questions, one of them read as a float, all resolved in one pass over
	''' the same group.
	''' </summary>
	Private Class WindowInfo_WNPE542
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public CFNotSet_AcI842Cs As Boolean = True
		Public CF_AcI842Cs As Boolean
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_LumaExtensionMaterial As Question
		Public QV2_Frame_LumaExtensionMaterialAnswer As String
		Public Q3_Frame_JambWidth As Question
		Public QV3_Frame_JambWidthAnswer As String
		Public Q4_Frame_OtherJambExtensionWidth As Question
		Public QV4_Frame_OtherJambExtensionWidthAnswer As String
		Public Q5_Frame_InteriorJambExtensionApplicationMethod As Question
		Public QV5_Frame_InteriorJambExtensionApplicationMethodAnswer As String
		Public Q6_Frame_CustomJambOverallWidthFreeNumeric As Question
		Public QV6_Frame_CustomJambOverallWidthFloatValue As Single = -1
		<JitInPKCaching()> Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
		<JitInPKCaching()> Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Frame = oWindow.QuestionGroups("Frame")
			' All five names are looked up in the same group; any that come back Nothing are
			' retried one by one on the parent below.
			If Not Group1_Frame Is Nothing Then
				Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
				Q3_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
				Q4_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
				Q5_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions("Interior Jamb Extension Application Method")
				Q6_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
			End If
			' Each of the five fallbacks is guarded separately, so a parent is searched only for
			' the questions still missing.
			If Not oWindow.ParentWindow Is Nothing Then
				If Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", Nothing, Q2_Frame_LumaExtensionMaterial)
				If Q3_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Nothing, Q3_Frame_JambWidth)
				If Q4_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Nothing, Q4_Frame_OtherJambExtensionWidth)
				If Q5_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", Nothing, Q5_Frame_InteriorJambExtensionApplicationMethod)
				If Q6_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Nothing, Q6_Frame_CustomJambOverallWidthFreeNumeric)
			End If
			If Not Q2_Frame_LumaExtensionMaterial Is Nothing Then
				QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
			End If
			If Not Q3_Frame_JambWidth Is Nothing Then
				QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
			End If
			If Not Q4_Frame_OtherJambExtensionWidth Is Nothing Then
				QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
			End If
			If Not Q5_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then
				QV5_Frame_InteriorJambExtensionApplicationMethodAnswer = Q5_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
			End If
			' For example, a parent-found question whose current float value is 12.5 sets this
			' field to 12.5; with no question anywhere it stays -1.
			If Not Q6_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
				QV6_Frame_CustomJambOverallWidthFloatValue = Q6_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
			End If
		End Sub
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Snapshot of the window's product type as text and the Garden group's "Door Model" answer.
	''' </summary>
	Private Class WindowInfo_WNPE543
		Public oWindow As AWindow
		Public sPType As String
		Public Group1_Garden As QuestionGroup
		Public Q2_Garden_DoorModel As Question
		Public QV2_Garden_DoorModelAnswer As String
		<JitInPKCaching()> Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			' Stores the product type as a string, so comparisons against it are string
			' comparisons; it stays Nothing when there is no window.
			sPType = oWindow.ProductType.ToString
		End Sub
		<JitInPKCaching()> Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			' Uses the "Garden" group rather than "Frame"; the same local-then-parent lookup order
			' applies.
			Group1_Garden = oWindow.QuestionGroups("Garden")
			If Not Group1_Garden Is Nothing Then
				Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				If Q2_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", Nothing, Q2_Garden_DoorModel)
			End If
			If Not Q2_Garden_DoorModel Is Nothing Then
				QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
#End Region

#Region "GrilleAppInfo Classes"
	''' <summary>
	''' Snapshot for a grille app rather than a window: it copies GAI and one question's answer.
	''' </summary>
	Private Class GrilleAppInfo_WNPE543
		Public ga As AGrilleApp
		''' <summary>
		''' Keeps 0 when ga is Nothing, because InitOtherFields then returns before the assignment.
		''' </summary>
		Public iGAI As Integer
		Public Q3_ga_SpacerBarIncluded As Question
		Public QV3_ga_SpacerBarIncludedAnswer As String
		<JitInPKCaching()> Private Sub InitOtherFields()
			If ga Is Nothing Then Exit Sub
			iGAI = ga.GAI
		End Sub
		<JitInPKCaching()> Private Sub InitQuestions1()
			If ga Is Nothing Then Exit Sub
			' The question is read straight from the grille app's own question collection, with no
			' group level and no parent fallback, so if it is not found here the answer stays
			' Nothing.
			Q3_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
			If Not Q3_ga_SpacerBarIncluded Is Nothing Then
				QV3_ga_SpacerBarIncludedAnswer = Q3_ga_SpacerBarIncluded.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
			Me.ga = ga
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
#End Region

#Region "WindowInfo Classes (Cont.)"
	''' <summary>
	''' Snapshot of a window's base product type plus one Hardware question and one Unit Type
	''' question, each read in its own init pass.
	''' </summary>
	Private Class WindowInfo_WNPE544
		Public oWindow As AWindow
		''' <summary>
		''' Holds 0 until InitOtherFields copies BaseProductType; a Nothing window leaves it at 0.
		''' </summary>
		Public iBasePType As ProductTypes = 0
		Public Group1_Hardware As QuestionGroup
		Public Q2_Hardware_SecurityBar As Question
		Public QV2_Hardware_SecurityBarAnswer As String
		Public Group3_UnitType As QuestionGroup
		Public Q4_UnitType_OperatingPanelExteriorView As Question
		Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String
		<JitInPKCaching()> Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iBasePType = oWindow.BaseProductType
		End Sub
		<JitInPKCaching()> Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Hardware = oWindow.QuestionGroups("Hardware")
			If Not Group1_Hardware Is Nothing Then
				Q2_Hardware_SecurityBar = Group1_Hardware.Questions("Security Bar")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				If Q2_Hardware_SecurityBar Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", Nothing, Q2_Hardware_SecurityBar)
			End If
			If Not Q2_Hardware_SecurityBar Is Nothing Then
				QV2_Hardware_SecurityBarAnswer = Q2_Hardware_SecurityBar.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Looks up a second group independently of InitQuestions1, so a missing "Hardware" group
		''' does not prevent the "Unit Type" question from being read.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions2()
			If oWindow Is Nothing Then Exit Sub
			Group3_UnitType = oWindow.QuestionGroups("Unit Type")
			If Not Group3_UnitType Is Nothing Then
				Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				' The search uses the exact question name including its parenthesised suffix; a
				' different spelling on the parent would not be found.
				If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Nothing, Q4_UnitType_OperatingPanelExteriorView)
			End If
			If Not Q4_UnitType_OperatingPanelExteriorView Is Nothing Then
				QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Three steps run in order after oWindow is set; each step guards against a Nothing window
		''' on its own.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class
	''' <summary>
	''' Window plus one flag pair, with no lookups; the classes down to WindowInfo_WNPE540 follow
	''' this same shape, differing only in the flag names.
	''' </summary>
	Private Class WindowInfo_WNPE534
		Public oWindow As AWindow
		Public CFNotSet_ICAP888 As Boolean = True
		Public CF_ICAP888 As Boolean
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
	Private Class WindowInfo_WNPE535
		Public oWindow As AWindow
		Public CFNotSet_ICAP883 As Boolean = True
		Public CF_ICAP883 As Boolean
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
	Private Class WindowInfo_WNPE537
		Public oWindow As AWindow
		Public CFNotSet_ICAP884 As Boolean = True
		Public CF_ICAP884 As Boolean
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
	Private Class WindowInfo_WNPE536
		Public oWindow As AWindow
		Public CFNotSet_ICAP885 As Boolean = True
		Public CF_ICAP885 As Boolean
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
	''' <summary>
	''' Same flag-only shape as the classes above; constructing it reads nothing from the window.
	''' </summary>
	Private Class WindowInfo_WNPE539
		Public oWindow As AWindow
		Public CFNotSet_ICAP892 As Boolean = True
		Public CF_ICAP892 As Boolean
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
	Private Class WindowInfo_WNPE540
		Public oWindow As AWindow
		Public CFNotSet_ICAP893 As Boolean = True
		Public CF_ICAP893 As Boolean
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
	''' <summary>
	''' Snapshot of the Hardware group's "Footlock" answer only; there is no InitOtherFields step,
	''' so no window properties are copied.
	''' </summary>
	Private Class WindowInfo_WNPE527
		Public oWindow As AWindow
		Public Group1_Hardware As QuestionGroup
		Public Q2_Hardware_Footlock As Question
		Public QV2_Hardware_FootlockAnswer As String
		<JitInPKCaching()> Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Hardware = oWindow.QuestionGroups("Hardware")
			If Not Group1_Hardware Is Nothing Then
				Q2_Hardware_Footlock = Group1_Hardware.Questions("Footlock")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				' Falls back to the parent only when the local group or question was missing.
				If Q2_Hardware_Footlock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", Nothing, Q2_Hardware_Footlock)
			End If
			If Not Q2_Hardware_Footlock Is Nothing Then
				QV2_Hardware_FootlockAnswer = Q2_Hardware_Footlock.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Identical fields and lookups to WindowInfo_WNPE527, kept as a separate class.
	''' </summary>
	Private Class WindowInfo_WNPE526
		Public oWindow As AWindow
		Public Group1_Hardware As QuestionGroup
		Public Q2_Hardware_Footlock As Question
		Public QV2_Hardware_FootlockAnswer As String
		<JitInPKCaching()> Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Hardware = oWindow.QuestionGroups("Hardware")
			If Not Group1_Hardware Is Nothing Then
				Q2_Hardware_Footlock = Group1_Hardware.Questions("Footlock")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				If Q2_Hardware_Footlock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", Nothing, Q2_Hardware_Footlock)
			End If
			If Not Q2_Hardware_Footlock Is Nothing Then
				QV2_Hardware_FootlockAnswer = Q2_Hardware_Footlock.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Same "Footlock" lookup as WindowInfo_WNPE527, plus a flag pair that the constructor leaves
	''' at True/False.
	''' </summary>
	Private Class WindowInfo_WNPE528
		Public oWindow As AWindow
		Public CFNotSet_AcI631Cmo As Boolean = True
		Public CF_AcI631Cmo As Boolean
		Public Group1_Hardware As QuestionGroup
		Public Q2_Hardware_Footlock As Question
		Public QV2_Hardware_FootlockAnswer As String
		<JitInPKCaching()> Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Hardware = oWindow.QuestionGroups("Hardware")
			If Not Group1_Hardware Is Nothing Then
				Q2_Hardware_Footlock = Group1_Hardware.Questions("Footlock")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				If Q2_Hardware_Footlock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", Nothing, Q2_Hardware_Footlock)
			End If
			If Not Q2_Hardware_Footlock Is Nothing Then
				QV2_Hardware_FootlockAnswer = Q2_Hardware_Footlock.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Snapshot of the window's "Call Width" dimension value and a flag pair.
	''' </summary>
	Private Class WindowInfo_WNPE532
		Public oWindow As AWindow
		Public CFNotSet_ICAP889 As Boolean = True
		Public CF_ICAP889 As Boolean
		Public D1_CallWidthFree As Dimension
		''' <summary>
		''' -1 means the dimension was not found; for example, a found "Call Width" of 36 sets this
		''' field to 36.
		''' </summary>
		Public DV1_CallWidthValue As Single = -1
		<JitInPKCaching()> Private Sub InitDimensions()
			If oWindow Is Nothing Then Exit Sub
			' Dimensions are searched on this window only, with no parent fallback; the field is
			' passed in so the search can fill it, and it stays Nothing on failure.
			oWindow.FindDimension("Call Width", D1_CallWidthFree)
			If Not D1_CallWidthFree Is Nothing Then
				' The value is copied once at construction, so later edits to the dimension are
				' seen only through D1_CallWidthFree.
				DV1_CallWidthValue = D1_CallWidthFree.Value
			End If
		End Sub
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitDimensions()
		End Sub
	End Class
	''' <summary>
	''' Same dimension lookup as WindowInfo_WNPE532, with a different flag pair.
	''' </summary>
	Private Class WindowInfo_WNPE533
		Public oWindow As AWindow
		Public CFNotSet_ICAP890 As Boolean = True
		Public CF_ICAP890 As Boolean
		Public D1_CallWidthFree As Dimension
		Public DV1_CallWidthValue As Single = -1
		<JitInPKCaching()> Private Sub InitDimensions()
			If oWindow Is Nothing Then Exit Sub
			oWindow.FindDimension("Call Width", D1_CallWidthFree)
			If Not D1_CallWidthFree Is Nothing Then
				DV1_CallWidthValue = D1_CallWidthFree.Value
			End If
		End Sub
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitDimensions()
		End Sub
	End Class
	Partial Private Class WindowInfo_WNPE521
		''' <summary>
		''' Window whose Hardware and Unit Type question groups this class holds fields for; it may
		''' be Nothing.
		''' </summary>
		Public oWindow As AWindow
		Public Group1_Hardware As QuestionGroup
		Public Q2_Hardware_SecurityBar As Question
		Public QV2_Hardware_SecurityBarAnswer As String
		''' <summary>
		''' Declared alongside the Hardware fields, but nothing in this class assigns them; they
		''' stay Nothing until set elsewhere.
		''' </summary>
		Public Group3_UnitType As QuestionGroup
		Public Q4_UnitType_OperatingPanelExteriorView As Question
		Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String
		''' <summary>
		''' Copies the window's base product type into iBasePType and leaves it untouched when there
		''' is no window.
		''' </summary>
		<JitInPKCaching()> Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iBasePType = oWindow.BaseProductType
		End Sub
	End Class
#End Region

End Class
