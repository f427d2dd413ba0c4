' Defines per-window holder classes nested in the bill-of-materials script. Each one takes an
' AWindow and, in its constructor, copies selected values into public fields: named question
' groups, their questions, each question's current answer backend name, and in some classes the
' series ID and base product type. A question is looked up first through the window's own question
' groups, and only when that fails is it sought through the parent window's FindQuestion. Answers
' are read once at construction, so the string fields do not follow later changes. Every
' initializer returns at once for a Nothing window, leaving all fields at their defaults.
Imports WeltaRia
Imports WeltaRia.Engine
Imports WeltaRia.Utility
Imports WeltaRia.PKScript
Imports System.Reflection

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region " Partial>>Fields "
	''' <summary>
	''' Holds two panel questions, each with its group and its answer, read from the window passed
	''' to the constructor.
	''' </summary>
	Private Class WindowInfo_WNAIV285
		''' <summary>
		''' Window given to the constructor. Every initializer checks it for Nothing before reading
		''' from it, so a Nothing window yields an instance whose other fields all keep their
		''' defaults.
		''' </summary>
		Public oWindow As AWindow

		''' <summary>
		''' Holds the group found on this window only. A group reached through the parent search is
		''' never stored here.
		''' </summary>
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_ExecutivePanel As Question
		''' <summary>
		''' Backend name of the question's current answer, copied once. It stays Nothing when the
		''' question is found neither on this window nor through the parent.
		''' </summary>
		Public QV2_DoorPanel_ExecutivePanelAnswer As String

		Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SideliteExecutivePanel As Question
		Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
		''' <summary>
		''' Finds the question in two steps. First it looks up the group and question by name on
		''' this window. Only if the question is still Nothing and a parent window exists does it
		''' call ParentWindow.FindQuestion. For example, if this window has no Door Panel group but
		''' the parent has one, Group1_DoorPanel stays Nothing while the question and its answer
		''' come from the parent search.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			Me.Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
			' The question is looked up only when the group exists. Otherwise the question field
			' stays Nothing and the parent fallback below decides.
			If Not Me.Group1_DoorPanel Is Nothing Then
				Me.Q2_DoorPanel_ExecutivePanel = Me.Group1_DoorPanel.Questions("Executive Panel")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				' Receives the group from FindQuestion. It is a local and is discarded, so the
				' group field keeps only what this window returned.
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_DoorPanel_ExecutivePanel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", oQuestionGroup, Me.Q2_DoorPanel_ExecutivePanel)
			End If
			' Guarding the read means a question missing everywhere leaves the answer field
			' Nothing instead of causing a null dereference.
			If Not Me.Q2_DoorPanel_ExecutivePanel Is Nothing Then
				Me.QV2_DoorPanel_ExecutivePanelAnswer = Me.Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Uses the same two-step lookup as InitQuestions1, here for the Sidelite Executive Panel
		''' question. It shares no state with InitQuestions1 except oWindow.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If Me.oWindow Is Nothing Then Return
			Me.Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
			If Not Me.Group3_SidelitePanel Is Nothing Then
				Me.Q4_SidelitePanel_SideliteExecutivePanel = Me.Group3_SidelitePanel.Questions("Sidelite Executive Panel")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", oQuestionGroup, Me.Q4_SidelitePanel_SideliteExecutivePanel)
			End If
			If Not Me.Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
				Me.QV4_SidelitePanel_SideliteExecutivePanelAnswer = Me.Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' oWindow must be assigned before the initializers run, because both read Me.oWindow. The
		''' two initializers are independent, so their order changes no result.
		''' </summary>
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class
	''' <summary>
	''' Keeps only the window and one flag pair. The constructor reads nothing from the window.
	''' </summary>
	Private Class WindowInfo_WNAIV312
		Public oWindow As AWindow
		''' <summary>
		''' Starts True while CF_ICAP223 starts False. No code in this class assigns either field,
		''' so both keep these values until they are written from outside the class.
		''' </summary>
		Public CFNotSet_ICAP223 As Boolean = True
		Public CF_ICAP223 As Boolean
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
	''' <summary>
	''' Uses the same Door Panel lookup as WindowInfo_WNAIV285, without the sidelite question.
	''' </summary>
	Private Class WindowInfo_WNAIV316
		Public oWindow As AWindow

		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_ExecutivePanel As Question
		Public QV2_DoorPanel_ExecutivePanelAnswer As String
		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			Me.Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
			If Not Me.Group1_DoorPanel Is Nothing Then
				Me.Q2_DoorPanel_ExecutivePanel = Me.Group1_DoorPanel.Questions("Executive Panel")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_DoorPanel_ExecutivePanel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", oQuestionGroup, Me.Q2_DoorPanel_ExecutivePanel)
			End If
			If Not Me.Q2_DoorPanel_ExecutivePanel Is Nothing Then
				Me.QV2_DoorPanel_ExecutivePanelAnswer = Me.Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Has the same shape as WindowInfo_WNAIV312: the window plus one flag pair that this class
	''' never assigns.
	''' </summary>
	Private Class WindowInfo_WNAIV338
		Public oWindow As AWindow
		Public CFNotSet_ICAP223 As Boolean = True
		Public CF_ICAP223 As Boolean
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
	''' <summary>
	''' Holds the window plus one flag pair, initialized True and False, that nothing in this class
	''' writes.
	''' </summary>
	Private Class WindowInfo_WNAIV805
		Public oWindow As AWindow
		Public CFNotSet_IsClientFrench As Boolean = True
		Public CF_IsClientFrench As Boolean
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
	''' <summary>
	''' Caches the Level 40 Security Package question from the Hardware group, using the
	''' local-then-parent lookup.
	''' </summary>
	Private Class WindowInfo_WNAIV552
		Public oWindow As AWindow

		Public Group1_Hardware As QuestionGroup
		Public Q2_Hardware_Level40SecurityPackage As Question
		Public QV2_Hardware_Level40SecurityPackageAnswer As String
		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			Me.Group1_Hardware = Me.oWindow.QuestionGroups("Hardware")
			If Not Me.Group1_Hardware Is Nothing Then
				Me.Q2_Hardware_Level40SecurityPackage = Me.Group1_Hardware.Questions("Level 40 Security Package")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_Hardware_Level40SecurityPackage Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", oQuestionGroup, Me.Q2_Hardware_Level40SecurityPackage)
			End If
			If Not Me.Q2_Hardware_Level40SecurityPackage Is Nothing Then
				Me.QV2_Hardware_Level40SecurityPackageAnswer = Me.Q2_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Captures the window's series ID, four flag pairs, and three questions taken from the Frame,
	''' Base Color and Color / Finish groups.
	''' </summary>
	Private Class WindowInfo_WNAIV1013
		Public oWindow As AWindow

		Public iSeriesID As Integer

		''' <summary>
		''' Each CFNotSet_ field starts True and its CF_ partner starts False. The four pairs are
		''' independent, and none is assigned inside this class.
		''' </summary>
		Public CFNotSet_IsInstValue47584 As Boolean = True
		Public CF_IsInstValue47584 As Boolean

		Public CFNotSet_IsInstValue47684 As Boolean = True
		Public CF_IsInstValue47684 As Boolean

		Public CFNotSet_IsInstValue4758575 As Boolean = True
		Public CF_IsInstValue4758575 As Boolean

		Public CFNotSet_IsInstValue4768575 As Boolean = True
		Public CF_IsInstValue4768575 As Boolean


		''' <summary>
		''' Each group, question and answer triple is filled by its own initializer, so a missing
		''' group affects only that triple.
		''' </summary>
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_BrickmouldorNailFin As Question
		Public QV2_Frame_BrickmouldorNailFinAnswer As String
		Public Group3_BaseColor As QuestionGroup
		Public Q4_BaseColor_BaseColor As Question
		Public QV4_BaseColor_BaseColorAnswer As String
		Public Group5_ColorFinish As QuestionGroup
		Public Q6_ColorFinish_FrameOptionsColor As Question
		Public QV6_ColorFinish_FrameOptionsColorAnswer As String
		''' <summary>
		''' Copies SeriesID once. With a Nothing window, iSeriesID stays 0.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If Me.oWindow Is Nothing Then Return
			Me.iSeriesID = Me.oWindow.SeriesID
		End Sub
		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
			If Not Me.Group1_Frame Is Nothing Then
				Me.Q2_Frame_BrickmouldorNailFin = Me.Group1_Frame.Questions("Brickmould or Nail Fin")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_Frame_BrickmouldorNailFin Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oQuestionGroup, Me.Q2_Frame_BrickmouldorNailFin)
			End If
			If Not Me.Q2_Frame_BrickmouldorNailFin Is Nothing Then
				Me.QV2_Frame_BrickmouldorNailFinAnswer = Me.Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Here the group name and the question name are the same string, so Base Color is passed
		''' twice to FindQuestion: once as the group and once as the question.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If Me.oWindow Is Nothing Then Return
			Me.Group3_BaseColor = Me.oWindow.QuestionGroups("Base Color")
			If Not Me.Group3_BaseColor Is Nothing Then
				Me.Q4_BaseColor_BaseColor = Me.Group3_BaseColor.Questions("Base Color")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q4_BaseColor_BaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQuestionGroup, Me.Q4_BaseColor_BaseColor)
			End If
			If Not Me.Q4_BaseColor_BaseColor Is Nothing Then
				Me.QV4_BaseColor_BaseColorAnswer = Me.Q4_BaseColor_BaseColor.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> _
		Private Sub InitQuestions3()
			If Me.oWindow Is Nothing Then Return
			Me.Group5_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")
			If Not Me.Group5_ColorFinish Is Nothing Then
				Me.Q6_ColorFinish_FrameOptionsColor = Me.Group5_ColorFinish.Questions("Frame Options Color")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q6_ColorFinish_FrameOptionsColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroup, Me.Q6_ColorFinish_FrameOptionsColor)
			End If
			If Not Me.Q6_ColorFinish_FrameOptionsColor Is Nothing Then
				Me.QV6_ColorFinish_FrameOptionsColorAnswer = Me.Q6_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' InitOtherFields runs before the question initializers, but none of them reads iSeriesID.
		''' Once oWindow is set, the order of these four calls does not change the results.
		''' </summary>
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitQuestions3()
		End Sub
	End Class
	''' <summary>
	''' Adds the base product type to the series ID, and reads two questions that share the Frame
	''' group.
	''' </summary>
	Private Class WindowInfo_WNAIV1027
		Public oWindow As AWindow
		''' <summary>
		''' Explicitly starts at 0, the same value it keeps when the window is Nothing.
		''' </summary>
		Public iBasePType As ProductTypes = 0
		Public iSeriesID As Integer

		Public CFNotSet_isCallFrameWidth07 As Boolean = True
		Public CF_isCallFrameWidth07 As Boolean

		Public CFNotSet_isCallFrameWidth78 As Boolean = True
		Public CF_isCallFrameWidth78 As Boolean

		Public CFNotSet_isCallFrameWidth89 As Boolean = True
		Public CF_isCallFrameWidth89 As Boolean

		Public CFNotSet_isCallFrameWidth910 As Boolean = True
		Public CF_isCallFrameWidth910 As Boolean

		Public CFNotSet_isCallFrameWidth010 As Boolean = True
		Public CF_isCallFrameWidth010 As Boolean

		Public CFNotSet_isCallFrameWidth1012 As Boolean = True
		Public CF_isCallFrameWidth1012 As Boolean


		''' <summary>
		''' A single group field serves both Frame questions below.
		''' </summary>
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_BrickmouldInstallation As Question
		Public QV2_Frame_BrickmouldInstallationAnswer As String
		Public Q3_Frame_BrickmouldorNailFin As Question
		Public QV3_Frame_BrickmouldorNailFinAnswer As String
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If Me.oWindow Is Nothing Then Return
			Me.iSeriesID = Me.oWindow.SeriesID
			Me.iBasePType = Me.oWindow.BaseProductType
		End Sub
		''' <summary>
		''' Both questions come from the one Frame group. If the group is missing, both stay Nothing
		''' and each is then searched for separately through the parent. If only one is missing from
		''' the group, only that one is searched for.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
			If Not Me.Group1_Frame Is Nothing Then
				Me.Q2_Frame_BrickmouldInstallation = Me.Group1_Frame.Questions("Brickmould Installation")
				Me.Q3_Frame_BrickmouldorNailFin = Me.Group1_Frame.Questions("Brickmould or Nail Fin")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				' One local receives the group from both FindQuestion calls, so after the second
				' call it reflects only the last search. It is never stored.
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_Frame_BrickmouldInstallation Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", oQuestionGroup, Me.Q2_Frame_BrickmouldInstallation)
				If Me.Q3_Frame_BrickmouldorNailFin Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oQuestionGroup, Me.Q3_Frame_BrickmouldorNailFin)
			End If
			' Each answer has its own guard, so a Brickmould Installation answer is still read
			' when Brickmould or Nail Fin is absent, and the other way round.
			If Not Me.Q2_Frame_BrickmouldInstallation Is Nothing Then
				Me.QV2_Frame_BrickmouldInstallationAnswer = Me.Q2_Frame_BrickmouldInstallation.CurrentAnswerBackendName
			End If
			If Not Me.Q3_Frame_BrickmouldorNailFin Is Nothing Then
				Me.QV3_Frame_BrickmouldorNailFinAnswer = Me.Q3_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Captures the series ID and base product type and holds six flag pairs, like
	''' WindowInfo_WNAIV1027, but the question read is Assembly from the Unit Type group.
	''' </summary>
	Private Class WindowInfo_WNAIV1034
		Public oWindow As AWindow
		Public iBasePType As ProductTypes = 0
		Public iSeriesID As Integer

		Public CFNotSet_isCallFrameWidth07 As Boolean = True
		Public CF_isCallFrameWidth07 As Boolean

		Public CFNotSet_isCallFrameWidth78 As Boolean = True
		Public CF_isCallFrameWidth78 As Boolean

		Public CFNotSet_isCallFrameWidth89 As Boolean = True
		Public CF_isCallFrameWidth89 As Boolean

		Public CFNotSet_isCallFrameWidth910 As Boolean = True
		Public CF_isCallFrameWidth910 As Boolean

		Public CFNotSet_isCallFrameWidth010 As Boolean = True
		Public CF_isCallFrameWidth010 As Boolean

		Public CFNotSet_isCallFrameWidth1012 As Boolean = True
		Public CF_isCallFrameWidth1012 As Boolean


		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_Assembly As Question
		Public QV2_UnitType_AssemblyAnswer As String
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If Me.oWindow Is Nothing Then Return
			Me.iSeriesID = Me.oWindow.SeriesID
			Me.iBasePType = Me.oWindow.BaseProductType
		End Sub
		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
			If Not Me.Group1_UnitType Is Nothing Then
				Me.Q2_UnitType_Assembly = Me.Group1_UnitType.Questions("Assembly")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_UnitType_Assembly Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oQuestionGroup, Me.Q2_UnitType_Assembly)
			End If
			If Not Me.Q2_UnitType_Assembly Is Nothing Then
				Me.QV2_UnitType_AssemblyAnswer = Me.Q2_UnitType_Assembly.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Same as WindowInfo_WNAIV1034, but with four flag pairs instead of six.
	''' </summary>
	Private Class WindowInfo_WNAIV1006
		Public oWindow As AWindow
		Public iBasePType As ProductTypes = 0
		Public iSeriesID As Integer

		Public CFNotSet_isCallFrameWidth89 As Boolean = True
		Public CF_isCallFrameWidth89 As Boolean

		Public CFNotSet_isCallFrameWidth910 As Boolean = True
		Public CF_isCallFrameWidth910 As Boolean

		Public CFNotSet_isCallFrameWidth010 As Boolean = True
		Public CF_isCallFrameWidth010 As Boolean

		Public CFNotSet_isCallFrameWidth1012 As Boolean = True
		Public CF_isCallFrameWidth1012 As Boolean


		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_Assembly As Question
		Public QV2_UnitType_AssemblyAnswer As String
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If Me.oWindow Is Nothing Then Return
			Me.iSeriesID = Me.oWindow.SeriesID
			Me.iBasePType = Me.oWindow.BaseProductType
		End Sub
		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
			If Not Me.Group1_UnitType Is Nothing Then
				Me.Q2_UnitType_Assembly = Me.Group1_UnitType.Questions("Assembly")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_UnitType_Assembly Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oQuestionGroup, Me.Q2_UnitType_Assembly)
			End If
			If Not Me.Q2_UnitType_Assembly Is Nothing Then
				Me.QV2_UnitType_AssemblyAnswer = Me.Q2_UnitType_Assembly.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	''' <summary>
	''' Holds two flag pairs, plus Door Model from the Garden group and Assembly from the Unit Type
	''' group, each resolved by its own initializer.
	''' </summary>
	Private Class WindowInfo_WNAIV1009
		Public oWindow As AWindow
		Public iBasePType As ProductTypes = 0
		Public iSeriesID As Integer

		Public CFNotSet_isCallFrameWidth07 As Boolean = True
		Public CF_isCallFrameWidth07 As Boolean

		Public CFNotSet_isCallFrameWidth78 As Boolean = True
		Public CF_isCallFrameWidth78 As Boolean


		Public Group1_Garden As QuestionGroup
		Public Q2_Garden_DoorModel As Question
		Public QV2_Garden_DoorModelAnswer As String
		Public Group3_UnitType As QuestionGroup
		Public Q4_UnitType_Assembly As Question
		Public QV4_UnitType_AssemblyAnswer As String
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If Me.oWindow Is Nothing Then Return
			Me.iSeriesID = Me.oWindow.SeriesID
			Me.iBasePType = Me.oWindow.BaseProductType
		End Sub
		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			Me.Group1_Garden = Me.oWindow.QuestionGroups("Garden")
			If Not Me.Group1_Garden Is Nothing Then
				Me.Q2_Garden_DoorModel = Me.Group1_Garden.Questions("Door Model")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_Garden_DoorModel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Garden", "Door Model", oQuestionGroup, Me.Q2_Garden_DoorModel)
			End If
			If Not Me.Q2_Garden_DoorModel Is Nothing Then
				Me.QV2_Garden_DoorModelAnswer = Me.Q2_Garden_DoorModel.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If Me.oWindow Is Nothing Then Return
			Me.Group3_UnitType = Me.oWindow.QuestionGroups("Unit Type")
			If Not Me.Group3_UnitType Is Nothing Then
				Me.Q4_UnitType_Assembly = Me.Group3_UnitType.Questions("Assembly")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q4_UnitType_Assembly Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oQuestionGroup, Me.Q4_UnitType_Assembly)
			End If
			If Not Me.Q4_UnitType_Assembly Is Nothing Then
				Me.QV4_UnitType_AssemblyAnswer = Me.Q4_UnitType_Assembly.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class
	''' <summary>
	''' Has no flag pairs. It captures the series ID, the base product type, and the Assembly and
	''' Jamb Width questions.
	''' </summary>
	Private Class WindowInfo_WNAIV1012
		Public oWindow As AWindow
		Public iBasePType As ProductTypes = 0
		Public iSeriesID As Integer

		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_Assembly As Question
		Public QV2_UnitType_AssemblyAnswer As String
		Public Group3_Frame As QuestionGroup
		Public Q4_Frame_JambWidth As Question
		Public QV4_Frame_JambWidthAnswer As String
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If Me.oWindow Is Nothing Then Return
			Me.iSeriesID = Me.oWindow.SeriesID
			Me.iBasePType = Me.oWindow.BaseProductType
		End Sub
		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
			If Not Me.Group1_UnitType Is Nothing Then
				Me.Q2_UnitType_Assembly = Me.Group1_UnitType.Questions("Assembly")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_UnitType_Assembly Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oQuestionGroup, Me.Q2_UnitType_Assembly)
			End If
			If Not Me.Q2_UnitType_Assembly Is Nothing Then
				Me.QV2_UnitType_AssemblyAnswer = Me.Q2_UnitType_Assembly.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If Me.oWindow Is Nothing Then Return
			Me.Group3_Frame = Me.oWindow.QuestionGroups("Frame")
			If Not Me.Group3_Frame Is Nothing Then
				Me.Q4_Frame_JambWidth = Me.Group3_Frame.Questions("Jamb Width")
			End If
			If Not Me.oWindow.ParentWindow Is Nothing Then
				Dim oQuestionGroup As QuestionGroup = Nothing
				If Me.Q4_Frame_JambWidth Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oQuestionGroup, Me.Q4_Frame_JambWidth)
			End If
			If Not Me.Q4_Frame_JambWidth Is Nothing Then
				Me.QV4_Frame_JambWidthAnswer = Me.Q4_Frame_JambWidth.CurrentAnswerBackendName
			End If
		End Sub
		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class
	Partial Private Class WindowInfo_WNAIV1033
		Public oWindow As AWindow
		Public iSeriesID As Integer

		''' <summary>
		''' These CF_ fields have no CFNotSet_ companions and start False. Nothing in this class
		''' declaration assigns them.
		''' </summary>
		Public CF_isCallFrameWidth4 As Boolean

		Public CF_isCallFrameWidth5 As Boolean

		Public CF_isCallFrameWidth6 As Boolean

		Public CF_isCallFrameWidth7 As Boolean

		Public CF_isCallFrameWidth8 As Boolean

		Public CF_isCallFrameWidth9 As Boolean

		Public CF_isCallFrameWidth10 As Boolean

		Public CF_isCallFrameWidth12 As Boolean

		Public CF_isCallFrameHeight6 As Boolean

		Public CF_isCallFrameHeight68 As Boolean

		Public CF_isCallFrameHeight610 As Boolean

		Public CF_isCallFrameHeight8 As Boolean


		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_OtherJambExtensionWidth As Question
		Public QV2_Frame_OtherJambExtensionWidthAnswer As String
		Public Q3_Frame_JambWidth As Question
		Public QV3_Frame_JambWidthAnswer As String
		''' <summary>
		''' Only the Question is kept for this entry; no answer string field goes with it.
		''' </summary>
		Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
		''' <summary>
		''' Copies SeriesID. A Nothing window leaves iSeriesID at 0.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If Me.oWindow Is Nothing Then Return
			Me.iSeriesID = Me.oWindow.SeriesID
		End Sub
	End Class
#End Region

End Class
