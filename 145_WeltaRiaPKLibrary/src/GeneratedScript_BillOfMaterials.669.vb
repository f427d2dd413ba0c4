Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Classes used to preload InPK values for OverrAll script"

	''' <summary>
	''' Caches the Unit Type / Unit Type question and its answer for one window. Everything is read
	''' once, in the constructor.
	''' </summary>
	Private Class WindowInfo_WNPE280

		Public oWindow As AWindow

		''' <summary>
		''' With oWindow Nothing, every field keeps its default and no lookup is attempted.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitQuestions1()
		End Sub

#Region "Questions for WNPE280"

		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_UnitType As Question
		Public QV2_UnitType_UnitTypeAnswer As String

#End Region 'Questions for WNPE280

<JitInPKCaching()> Private Sub InitQuestions1()
	' Lets a Nothing window produce an empty cache instead of a null dereference.
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE280"
	Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
	If Group1_UnitType IsNot Nothing Then
		' This unit's own question takes precedence. The parent is consulted below only when this
		' left Nothing.
		Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
	End If
	' Without a parent unit there is no fallback, so a question missing here leaves its answer
	' Nothing.
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Searches the parent by the same group and question names used for the direct lookup
		' above.
		If Q2_UnitType_UnitType Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpQG, Q2_UnitType_UnitType)
	End If
	If Q2_UnitType_UnitType IsNot Nothing Then
		' Stores the backend name of the current answer. It stays Nothing when the question was
		' found in neither place.
		QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE280
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE280

	''' <summary>
	''' Same own-then-parent lookup as WNPE280, for Unit Type / Mastergrain Frame.
	''' </summary>
	Private Class WindowInfo_WNPE19

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitQuestions1()
		End Sub

#Region "Questions for WNPE19"

		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_MastergrainFrame As Question
		Public QV2_UnitType_MastergrainFrameAnswer As String

#End Region 'Questions for WNPE19

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE19"
	Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
	If Group1_UnitType IsNot Nothing Then
		Q2_UnitType_MastergrainFrame = Group1_UnitType.Questions("Mastergrain Frame")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Only reached when this unit has no Mastergrain Frame question of its own.
		If Q2_UnitType_MastergrainFrame Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", tmpQG, Q2_UnitType_MastergrainFrame)
	End If
	If Q2_UnitType_MastergrainFrame IsNot Nothing Then
		QV2_UnitType_MastergrainFrameAnswer = Q2_UnitType_MastergrainFrame.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE19
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE19

	''' <summary>
	''' Same own-then-parent lookup, for Door Panel / Decorative Shelf.
	''' </summary>
	Private Class WindowInfo_WNPE337

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitQuestions1()
		End Sub

#Region "Questions for WNPE337"

		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_DecorativeShelf As Question
		Public QV2_DoorPanel_DecorativeShelfAnswer As String

#End Region 'Questions for WNPE337

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE337"
	Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
	If Group1_DoorPanel IsNot Nothing Then
		Q2_DoorPanel_DecorativeShelf = Group1_DoorPanel.Questions("Decorative Shelf")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_DoorPanel_DecorativeShelf Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Decorative Shelf", tmpQG, Q2_DoorPanel_DecorativeShelf)
	End If
	If Q2_DoorPanel_DecorativeShelf IsNot Nothing Then
		QV2_DoorPanel_DecorativeShelfAnswer = Q2_DoorPanel_DecorativeShelf.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE337
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE337

	''' <summary>
	''' Same own-then-parent lookup, for Frame / Interior Frame Material.
	''' </summary>
	Private Class WindowInfo_WNPE338

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitQuestions1()
		End Sub

#Region "Questions for WNPE338"

		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_InteriorFrameMaterial As Question
		Public QV2_Frame_InteriorFrameMaterialAnswer As String

#End Region 'Questions for WNPE338

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE338"
	Group1_Frame = Me.oWindow.QuestionGroups("Frame")
	If Group1_Frame IsNot Nothing Then
		Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_Frame_InteriorFrameMaterial Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", tmpQG, Q2_Frame_InteriorFrameMaterial)
	End If
	If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
		QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE338
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE338

	''' <summary>
	''' Caches only the window's SeriesID. iSeriesID stays 0 when oWindow is Nothing.
	''' </summary>
	Private Class WindowInfo_WNPE290

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

	End Class 'WindowInfo_WNPE290

	''' <summary>
	''' Caches only SeriesID. iSeriesID stays 0 for a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNPE282

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

	End Class 'WindowInfo_WNPE282

	''' <summary>
	''' Caches only SeriesID. iSeriesID stays 0 for a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNPE283

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

	End Class 'WindowInfo_WNPE283

	''' <summary>
	''' Same own-then-parent lookup as WNPE280, for Unit Type / Unit Type.
	''' </summary>
	Private Class WindowInfo_WNPE279

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitQuestions1()
		End Sub

#Region "Questions for WNPE279"

		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_UnitType As Question
		Public QV2_UnitType_UnitTypeAnswer As String

#End Region 'Questions for WNPE279

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE279"
	Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
	If Group1_UnitType IsNot Nothing Then
		Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_UnitType_UnitType Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpQG, Q2_UnitType_UnitType)
	End If
	If Q2_UnitType_UnitType IsNot Nothing Then
		QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE279
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE279

	''' <summary>
	''' Caches only SeriesID. iSeriesID stays 0 for a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNPE292

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

	End Class 'WindowInfo_WNPE292

	''' <summary>
	''' Caches only SeriesID. iSeriesID stays 0 for a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNPE317

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

	End Class 'WindowInfo_WNPE317

	''' <summary>
	''' Caches only SeriesID. iSeriesID stays 0 for a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNPE298

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

	End Class 'WindowInfo_WNPE298

	''' <summary>
	''' Caches SeriesID plus Frame / Interior Frame Material, with the parent as fallback for the
	''' question.
	''' </summary>
	Private Class WindowInfo_WNPE295

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			' Both Init steps read only oWindow and fill separate fields, so either order gives
			' the same result.
			Me.InitOtherFields()
			Me.InitQuestions1()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

#Region "Questions for WNPE295"

		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_InteriorFrameMaterial As Question
		Public QV2_Frame_InteriorFrameMaterialAnswer As String

#End Region 'Questions for WNPE295

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE295"
	Group1_Frame = Me.oWindow.QuestionGroups("Frame")
	If Group1_Frame IsNot Nothing Then
		Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_Frame_InteriorFrameMaterial Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", tmpQG, Q2_Frame_InteriorFrameMaterial)
	End If
	If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
		QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE295
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE295

	Private Class WindowInfo_WNPE296

		Public oWindow As AWindow

		''' <summary>
		''' InitOtherFields and InitQuestions1 each read only oWindow and write separate fields, so
		''' their order does not matter.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
			Me.InitQuestions1()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer
		Public CFNotSet_IsInstValue8430 As Boolean = True
		Public CF_IsInstValue8430 As Boolean

#Region "Questions for WNPE296"

		''' <summary>
		''' Nothing when this unit has no Frame group, even if the parent supplies the questions.
		''' </summary>
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_JambWidth As Question
		Public QV2_Frame_JambWidthAnswer As String
		Public Q3_Frame_LumaExtensionMaterial As Question
		Public QV3_Frame_LumaExtensionMaterialAnswer As String
		Public Q4_Frame_InteriorJambExtensionApplicationMethod As Question
		Public QV4_Frame_InteriorJambExtensionApplicationMethodAnswer As String
		Public Q5_Frame_OtherJambExtensionWidth As Question
		Public QV5_Frame_OtherJambExtensionWidthAnswer As String
		Public Q6_Frame_CustomJambOverallWidthFreeNumeric As Question
		''' <summary>
		''' Stays -1 when neither this unit nor its parent has the question, which keeps "not found"
		''' apart from a real width of 0. A found question replaces it with its CurrentFloatValue.
		''' </summary>
		Public QV6_Frame_CustomJambOverallWidthFloatValue As Single = -1

#End Region 'Questions for WNPE296

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

''' <summary>
''' Resolves five Frame questions, first in this unit's own group and then through the parent. It
''' caches their answers. Anything found in neither place leaves its answer field Nothing, or -1 for
''' the custom overall width.
''' </summary>
<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE296"
	Group1_Frame = Me.oWindow.QuestionGroups("Frame")
	If Group1_Frame IsNot Nothing Then
		Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
		Q3_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
		Q4_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions("Interior Jamb Extension Application Method")
		Q5_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
		Q6_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		' tmpQG is shared by all five lookups and never read afterwards. Group1_Frame keeps this
		' unit's own group, or Nothing, even when every question came from the parent.
		Dim tmpQG As QuestionGroup = Nothing
		' Each question falls back on its own, so one unit can end up with some Frame answers from
		' itself and others from its parent.
		If Q2_Frame_JambWidth Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", tmpQG, Q2_Frame_JambWidth)
		If Q3_Frame_LumaExtensionMaterial Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tmpQG, Q3_Frame_LumaExtensionMaterial)
		If Q4_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", tmpQG, Q4_Frame_InteriorJambExtensionApplicationMethod)
		If Q5_Frame_OtherJambExtensionWidth Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", tmpQG, Q5_Frame_OtherJambExtensionWidth)
		If Q6_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", tmpQG, Q6_Frame_CustomJambOverallWidthFreeNumeric)
	End If
	' Answers are read once, at construction. A later change to a question's answer is not seen by
	' this cache.
	If Q2_Frame_JambWidth IsNot Nothing Then
		QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
	End If
	If Q3_Frame_LumaExtensionMaterial IsNot Nothing Then
		QV3_Frame_LumaExtensionMaterialAnswer = Q3_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
	End If
	If Q4_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing Then
		QV4_Frame_InteriorJambExtensionApplicationMethodAnswer = Q4_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
	End If
	If Q5_Frame_OtherJambExtensionWidth IsNot Nothing Then
		QV5_Frame_OtherJambExtensionWidthAnswer = Q5_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
	End If
	If Q6_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
		QV6_Frame_CustomJambOverallWidthFloatValue = Q6_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
	End If
#End Region 'Questions for WNPE296
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE296

	''' <summary>
	''' Caches only SeriesID. iSeriesID stays 0 for a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNPE299

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

	End Class 'WindowInfo_WNPE299

	''' <summary>
	''' Caches Garden / Door Model, looked up on this unit first and then through the parent.
	''' </summary>
	Private Class WindowInfo_WNPE315

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitQuestions1()
		End Sub

#Region "Questions for WNPE315"

		Public Group1_Garden As QuestionGroup
		Public Q2_Garden_DoorModel As Question
		Public QV2_Garden_DoorModelAnswer As String

#End Region 'Questions for WNPE315

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE315"
	Group1_Garden = Me.oWindow.QuestionGroups("Garden")
	If Group1_Garden IsNot Nothing Then
		Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_Garden_DoorModel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Garden", "Door Model", tmpQG, Q2_Garden_DoorModel)
	End If
	If Q2_Garden_DoorModel IsNot Nothing Then
		QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE315
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE315

	''' <summary>
	''' Same Garden / Door Model lookup as WNPE315.
	''' </summary>
	Private Class WindowInfo_WNPE316

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitQuestions1()
		End Sub

#Region "Questions for WNPE316"

		Public Group1_Garden As QuestionGroup
		Public Q2_Garden_DoorModel As Question
		Public QV2_Garden_DoorModelAnswer As String

#End Region 'Questions for WNPE316

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE316"
	Group1_Garden = Me.oWindow.QuestionGroups("Garden")
	If Group1_Garden IsNot Nothing Then
		Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_Garden_DoorModel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Garden", "Door Model", tmpQG, Q2_Garden_DoorModel)
	End If
	If Q2_Garden_DoorModel IsNot Nothing Then
		QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE316
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE316

	''' <summary>
	''' Same Garden / Door Model lookup as WNPE315.
	''' </summary>
	Private Class WindowInfo_WNPE312

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitQuestions1()
		End Sub

#Region "Questions for WNPE312"

		Public Group1_Garden As QuestionGroup
		Public Q2_Garden_DoorModel As Question
		Public QV2_Garden_DoorModelAnswer As String

#End Region 'Questions for WNPE312

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE312"
	Group1_Garden = Me.oWindow.QuestionGroups("Garden")
	If Group1_Garden IsNot Nothing Then
		Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_Garden_DoorModel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Garden", "Door Model", tmpQG, Q2_Garden_DoorModel)
	End If
	If Q2_Garden_DoorModel IsNot Nothing Then
		QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE312
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE312

	''' <summary>
	''' Caches SeriesID plus Unit Type / Operating Panel (Exterior View), with the parent as
	''' fallback for the question.
	''' </summary>
	Private Class WindowInfo_WNPE301

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
			Me.InitQuestions1()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

#Region "Questions for WNPE301"

		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_OperatingPanelExteriorView As Question
		Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

#End Region 'Questions for WNPE301

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE301"
	Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
	If Group1_UnitType IsNot Nothing Then
		' The question name includes the parenthesised text and must match it exactly as written
		' here and in the fallback below.
		Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", tmpQG, Q2_UnitType_OperatingPanelExteriorView)
	End If
	If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
		QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE301
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE301

	''' <summary>
	''' Caches SeriesID plus Frame / Exterior Frame Material, with the parent as fallback for the
	''' question.
	''' </summary>
	Private Class WindowInfo_WNPE294

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
			Me.InitQuestions1()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

#Region "Questions for WNPE294"

		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_ExteriorFrameMaterial As Question
		Public QV2_Frame_ExteriorFrameMaterialAnswer As String

#End Region 'Questions for WNPE294

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE294"
	Group1_Frame = Me.oWindow.QuestionGroups("Frame")
	If Group1_Frame IsNot Nothing Then
		Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_Frame_ExteriorFrameMaterial Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", tmpQG, Q2_Frame_ExteriorFrameMaterial)
	End If
	If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
		QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE294
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE294

	''' <summary>
	''' Caches SeriesID and BaseProductType. Neither value involves the parent window.
	''' </summary>
	Private Class WindowInfo_WNPE308

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer
		''' <summary>
		''' Starts as Nothing, the type's default, and keeps it when oWindow is Nothing.
		''' </summary>
		Public iBasePType As ProductTypes = Nothing

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
	Me.iBasePType = Me.oWindow.BaseProductType
End Sub 'InitOtherFields

	End Class 'WindowInfo_WNPE308

	''' <summary>
	''' Caches only SeriesID. iSeriesID stays 0 for a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNPE291

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

	End Class 'WindowInfo_WNPE291

	''' <summary>
	''' Caches SeriesID plus Frame / Sill Type, with the parent as fallback for the question.
	''' </summary>
	Private Class WindowInfo_WNPE281

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
			Me.InitQuestions1()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

#Region "Questions for WNPE281"

		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_SillType As Question
		Public QV2_Frame_SillTypeAnswer As String

#End Region 'Questions for WNPE281

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE281"
	Group1_Frame = Me.oWindow.QuestionGroups("Frame")
	If Group1_Frame IsNot Nothing Then
		Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_Frame_SillType Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpQG, Q2_Frame_SillType)
	End If
	If Q2_Frame_SillType IsNot Nothing Then
		QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE281
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE281

	''' <summary>
	''' Caches only SeriesID. iSeriesID stays 0 for a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNPE303

		Public oWindow As AWindow

		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			Me.InitOtherFields()
		End Sub

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

	End Class 'WindowInfo_WNPE303

	Partial Private Class WindowInfo_WNPE302

		''' <summary>
		''' Every field keeps its default until InitOtherFields and InitQuestions1 run. Both are
		''' private, so only code of WNPE302 can call them.
		''' </summary>
		Public oWindow As AWindow

		'These are all of the InPK values used in this script. These values are populated when the script is run
		Public iSeriesID As Integer

#Region "Questions for WNPE302"

		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_OperatingPanelExteriorView As Question
		Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

#End Region 'Questions for WNPE302

''' <summary>
''' Leaves iSeriesID at 0 for a Nothing window.
''' </summary>
<JitInPKCaching()> Private Sub InitOtherFields()
	If Me.oWindow Is Nothing Then Exit Sub
	Me.iSeriesID = Me.oWindow.SeriesID
End Sub 'InitOtherFields

''' <summary>
''' Same own-then-parent lookup as WNPE301, for Unit Type / Operating Panel (Exterior View).
''' </summary>
<JitInPKCaching()> Private Sub InitQuestions1()
	If Me.oWindow Is Nothing Then Exit Sub
#Region "Questions for WNPE302"
	Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
	If Group1_UnitType IsNot Nothing Then
		Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
	End If
	If Me.oWindow.ParentWindow IsNot Nothing Then
		Dim tmpQG As QuestionGroup = Nothing
		' Parent fallback applies only when this unit lacks the question.
		If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", tmpQG, Q2_UnitType_OperatingPanelExteriorView)
	End If
	If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
		QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
	End If
#End Region 'Questions for WNPE302
End Sub 'InitQuestions1

	End Class 'WindowInfo_WNPE302

#End Region 'Classes used to preload InPK values for OverAll script
End Class 'GeneratedScript_BillOfMaterials
