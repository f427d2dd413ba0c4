' Nested helper classes that each take a WeltaRia.AWindow and copy selected facts about it into
' public fields, so later code can read plain values instead of querying the window again. Each
' constructor stores the window first and then runs its Init methods in a fixed order. Every Init
' method returns early when the window is Nothing, which leaves the fields at their declared
' defaults. A question is looked up first in the window's own question groups under
' language-mapped names, then on the parent window under the English names. Answers, float values
' and dimension values are read once, at construction, and are not refreshed afterwards.
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Language

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region " WindowInfo_WNPIE417 class "
	Private Partial Class WindowInfo_WNPIE417
		''' <summary>
		''' Each of these flags starts True, and nothing in this class body sets one to False, so
		''' any reader sees True until other code assigns it.
		''' </summary>
		Public CFNotSet_IsSlabInTrackPoint As Boolean = True
		Public CFNotSet_AcI959Cpto As Boolean = True
		Public CFNotSet_AcI799Cpto As Boolean = True
		Public CFNotSet_AcI776Cpto As Boolean = True
		Public CFNotSet_AcI877Cpto As Boolean = True
		Public CFNotSet_ISINSTEND800366 As Boolean = True
		Public CFNotSet_IsInstLength80013 As Boolean = True
		Public CFNotSet_ISINSTEND799366 As Boolean = True
		Public CFNotSet_IsInstLength79913 As Boolean = True


		''' <summary>
		''' Resolves the Sidelite Custom Slab Made To Order question and stores the backend name of
		''' its current answer, so the answer can be read later without going back to the window.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			' With no window there is nothing to search, so the group, question and answer fields
			' keep whatever they already hold.
			If oWindow Is Nothing Then
				Return
			End If
			' Both the group key and the question key go through CS_LanguageMappings.GetFrench
			' before indexing, so the window's collections are searched by the mapped text, not by
			' the English literal.
			Group1_SidelitePanel = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Sidelite Panel"))
			If Group1_SidelitePanel IsNot Nothing Then
				Q2_SidelitePanel_SideliteCustomSlabMadeToOrder = Group1_SidelitePanel.Questions(CS_LanguageMappings.GetFrench("Sidelite Custom Slab Made To Order"))
			End If
			' The parent is searched only when a parent exists and the local lookup left the
			' question Nothing. This search uses the unmapped English names. dummyGroup receives
			' any group the search reports and is then discarded; only the question field is kept.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q2_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", dummyGroup, Q2_SidelitePanel_SideliteCustomSlabMadeToOrder)
				End If

			End If
			' If neither the window nor its parent gave a question, the answer field keeps its
			' prior value, Nothing for a new instance. A question found on the parent supplies the
			' parent's answer.
			If Q2_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then
				QV2_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Q2_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Resolves the Door Panel Custom Slab Made To Order question and its answer, using the
		''' same local-then-parent lookup as InitQuestions1.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then
				Return
			End If
			Group3_DoorPanel = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Door Panel"))
			If Group3_DoorPanel IsNot Nothing Then
				Q4_DoorPanel_CustomSlabMadeToOrder = Group3_DoorPanel.Questions(CS_LanguageMappings.GetFrench("Custom Slab Made To Order"))
			End If
			' Example: the window has no mapped "Door Panel" group, but its parent has the
			' question. Group3_DoorPanel and Q4 stay Nothing locally, FindQuestion on the parent
			' supplies Q4, and QV4 then holds the parent's backend answer name.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q4_DoorPanel_CustomSlabMadeToOrder Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", dummyGroup, Q4_DoorPanel_CustomSlabMadeToOrder)
				End If

			End If
			If Q4_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
				QV4_DoorPanel_CustomSlabMadeToOrderAnswer = Q4_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Resolves the Parts group's Search Results question and snapshots its answer in the same
		''' way.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions3()
			If oWindow Is Nothing Then
				Return
			End If
			Group5_Parts = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Parts"))
			If Group5_Parts IsNot Nothing Then
				Q6_Parts_SearchResults = Group5_Parts.Questions(CS_LanguageMappings.GetFrench("Search Results"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q6_Parts_SearchResults Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Parts", "Search Results", dummyGroup, Q6_Parts_SearchResults)
				End If

			End If
			If Q6_Parts_SearchResults IsNot Nothing Then
				QV6_Parts_SearchResultsAnswer = Q6_Parts_SearchResults.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Resolves two questions from the Glass group in a single pass: Glass Type and Glazing
		''' Method.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions4()
			If oWindow Is Nothing Then
				Return
			End If
			Group7_Glass = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Glass"))
			If Group7_Glass IsNot Nothing Then
				' The two questions are read from the same group object. A group that exists but
				' lacks one question leaves only that question Nothing.
				Q8_Glass_GlassType = Group7_Glass.Questions(CS_LanguageMappings.GetFrench("Glass Type"))

				Q9_Glass_GlazingMethod = Group7_Glass.Questions(CS_LanguageMappings.GetFrench("Glazing Method"))

			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				' Each question falls back to the parent on its own. Glass Type can come from this
				' window while Glazing Method comes from the parent, and the shared dummyGroup is
				' simply overwritten by the second search.
				If Q8_Glass_GlassType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", dummyGroup, Q8_Glass_GlassType)
				End If

				If Q9_Glass_GlazingMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", dummyGroup, Q9_Glass_GlazingMethod)
				End If

			End If
			' The two answers are copied separately, so one may be Nothing while the other holds a
			' value.
			If Q8_Glass_GlassType IsNot Nothing Then
				QV8_Glass_GlassTypeAnswer = Q8_Glass_GlassType.CurrentAnswerBackendName
			End If

			If Q9_Glass_GlazingMethod IsNot Nothing Then
				QV9_Glass_GlazingMethodAnswer = Q9_Glass_GlazingMethod.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' The constructor assigns oWindow before anything else because every Init method reads it.
		''' The four lookups write disjoint fields and do not read each other's results, so their
		''' relative order does not change the outcome.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
			InitQuestions2()
			InitQuestions3()
			InitQuestions4()
		End Sub
	End Class
#End Region

#Region " WindowInfo_WNPIE1046 class "
	''' <summary>
	''' Keeps the window, the text form of its product type, and one flag pair.
	''' </summary>
	Private Class WindowInfo_WNPIE1046
		Public oWindow As WeltaRia.AWindow
		Public sPType As String
		Public CFNotSet_AcI755CGTO As Boolean = True
		''' <summary>
		''' Starts False next to its CFNotSet partner, which starts True. This class never changes
		''' either one.
		''' </summary>
		Public CF_AcI755CGTO As Boolean

		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
				Return
			End If
			' Stores the product type through ToString, so later checks on sPType compare text
			' rather than numeric values. When the window is Nothing, sPType stays Nothing.
			sPType = oWindow.ProductType.ToString()
		End Sub


		<WeltaRia.JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
#End Region

#Region " WindowInfo_WNPIE1055 class "
	''' <summary>
	''' Only holds the window and one flag pair. The constructor performs no lookups, so both flags
	''' stay at their declared defaults.
	''' </summary>
	Private Class WindowInfo_WNPIE1055
		Public oWindow As WeltaRia.AWindow
		Public CFNotSet_AcI45C1p As Boolean = True
		Public CF_AcI45C1p As Boolean


		<WeltaRia.JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
		End Sub
	End Class
#End Region

#Region " WindowInfo_WNRCE7 class "
	''' <summary>
	''' Captures the base product type, plus the Door Panel Standard Glazing Method and Unit Type
	''' answers.
	''' </summary>
	Private Class WindowInfo_WNRCE7
		Public oWindow As WeltaRia.AWindow
		''' <summary>
		''' The explicit 0 is the value left behind when the window is Nothing, because
		''' InitOtherFields then returns without assigning.
		''' </summary>
		Public iBasePType As ProductTypes = 0
		Public CFNotSet_HasPaintedParts As Boolean = True
		Public CF_HasPaintedParts As Boolean
		Public CFNotSet_IsAnyWindowStained As Boolean = True
		Public CF_IsAnyWindowStained As Boolean
		Public Group1_DoorPanel As WeltaRia.QuestionGroup
		Public Q2_DoorPanel_StandardGlazingMethod As WeltaRia.Question
		Public QV2_DoorPanel_StandardGlazingMethodAnswer As String

		Public Group3_UnitType As WeltaRia.QuestionGroup
		Public Q4_UnitType_UnitType As WeltaRia.Question
		Public QV4_UnitType_UnitTypeAnswer As String

		''' <summary>
		''' Copies BaseProductType as the typed value. WindowInfo_WNRCE48 and WindowInfo_WNRCE146
		''' store it as a string instead.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
				Return
			End If
			iBasePType = oWindow.BaseProductType
		End Sub

		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If
			' This class does its own Door Panel lookup. It does not share any group or question
			' object with the other nested classes.
			Group1_DoorPanel = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Door Panel"))
			If Group1_DoorPanel IsNot Nothing Then
				Q2_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions(CS_LanguageMappings.GetFrench("Standard Glazing Method"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q2_DoorPanel_StandardGlazingMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", dummyGroup, Q2_DoorPanel_StandardGlazingMethod)
				End If

			End If
			If Q2_DoorPanel_StandardGlazingMethod IsNot Nothing Then
				QV2_DoorPanel_StandardGlazingMethodAnswer = Q2_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
			End If

		End Sub

		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then
				Return
			End If
			' The group and the question have the same name, "Unit Type". Both are mapped and
			' looked up separately, and the fallback passes "Unit Type" twice for the same reason.
			Group3_UnitType = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Unit Type"))
			If Group3_UnitType IsNot Nothing Then
				Q4_UnitType_UnitType = Group3_UnitType.Questions(CS_LanguageMappings.GetFrench("Unit Type"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q4_UnitType_UnitType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", dummyGroup, Q4_UnitType_UnitType)
				End If

			End If
			If Q4_UnitType_UnitType IsNot Nothing Then
				QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Stores the window, then runs the type copy and the two question lookups. None of them
		''' depends on another's result.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class
#End Region

#Region " WindowInfo_WNRCE12 class "
	''' <summary>
	''' Captures only the Unit Type answer, through the same group and question path as
	''' WindowInfo_WNRCE7.
	''' </summary>
	Private Class WindowInfo_WNRCE12
		Public oWindow As WeltaRia.AWindow
		Public Group1_UnitType As WeltaRia.QuestionGroup
		Public Q2_UnitType_UnitType As WeltaRia.Question
		Public QV2_UnitType_UnitTypeAnswer As String

		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If
			Group1_UnitType = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Unit Type"))
			If Group1_UnitType IsNot Nothing Then
				Q2_UnitType_UnitType = Group1_UnitType.Questions(CS_LanguageMappings.GetFrench("Unit Type"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q2_UnitType_UnitType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", dummyGroup, Q2_UnitType_UnitType)
				End If

			End If
			If Q2_UnitType_UnitType IsNot Nothing Then
				QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Stores the window, then resolves the single question. A Nothing window leaves all three
		''' fields Nothing.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
#End Region

#Region " WindowInfo_WNRCE15 class "
	''' <summary>
	''' Captures series, product type, base product type and configuration, five Frame answers, the
	''' Hardware Type and Swing Orientation answers, and the Call Width and Call Height dimension
	''' values.
	''' </summary>
	Private Class WindowInfo_WNRCE15
		Public oWindow As WeltaRia.AWindow
		''' <summary>
		''' Stays 0 when the window is Nothing, because InitOtherFields returns before assigning.
		''' </summary>
		Public iSeriesID As Integer
		Public iPType As ProductTypes = 0
		Public iBasePType As ProductTypes = 0
		''' <summary>
		''' Like the two product type fields, this defaults to 0 and keeps that value without a
		''' window.
		''' </summary>
		Public iPConf As ProductConfigurations = 0
		Public CFNotSet_IsSlabCallWidth24 As Boolean = True
		Public CF_IsSlabCallWidth24 As Boolean
		Public CFNotSet_IsSlabCallWidth42 As Boolean = True
		Public CF_IsSlabCallWidth42 As Boolean
		Public CFNotSet_IsThisASliderDoor As Boolean = True
		Public CF_IsThisASliderDoor As Boolean
		Public CFNotSet_IsThisASliderDoorSidelite As Boolean = True
		Public CF_IsThisASliderDoorSidelite As Boolean
		Public Group1_Frame As WeltaRia.QuestionGroup
		Public Q2_Frame_CustomJambOverallWidthFreeNumeric As WeltaRia.Question
		''' <summary>
		''' -1 marks that no value was read. It stays -1 when the question is found neither locally
		''' nor on the parent. A question that reports -1 itself cannot be told apart from a missing
		''' one.
		''' </summary>
		Public QV2_Frame_CustomJambOverallWidthFloatValue As Single = -1

		Public Q3_Frame_SillType As WeltaRia.Question
		Public QV3_Frame_SillTypeAnswer As String

		Public Q6_Frame_FrameThickness As WeltaRia.Question
		Public QV6_Frame_FrameThicknessAnswer As String

		Public Q9_Frame_BrickmouldorNailFin As WeltaRia.Question
		Public QV9_Frame_BrickmouldorNailFinAnswer As String

		Public Q10_Frame_ExteriorFrameMaterial As WeltaRia.Question
		Public QV10_Frame_ExteriorFrameMaterialAnswer As String

		Public Group4_Hardware As WeltaRia.QuestionGroup
		Public Q5_Hardware_HardwareType As WeltaRia.Question
		Public QV5_Hardware_HardwareTypeAnswer As String

		Public Group7_UnitType As WeltaRia.QuestionGroup
		Public Q8_UnitType_SwingOrientation As WeltaRia.Question
		Public QV8_UnitType_SwingOrientationAnswer As String

		''' <summary>
		''' The dimension objects come only from FindDimension on this window. Their values below
		''' default to -1 in the same way as the float answer.
		''' </summary>
		Public D11_CallWidthFree As WeltaRia.Dimension
		Public DV11_CallWidthValue As Single = -1

		Public D12_CallHeightFree As WeltaRia.Dimension
		Public DV12_CallHeightValue As Single = -1


		''' <summary>
		''' Copies four window properties in one step. These are taken straight from the window,
		''' with no parent fallback.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
			iPType = oWindow.ProductType

			iBasePType = oWindow.BaseProductType

			iPConf = oWindow.ProductConfiguration
		End Sub

		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If
			' All five Frame questions come from one group lookup. If the mapped "Frame" group is
			' missing, all five depend on the parent fallback.
			Group1_Frame = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Frame"))
			If Group1_Frame IsNot Nothing Then
				' The question key is "Custom Jamb Overall Width", the same key the parent
				' fallback uses. Its value is later read as a float, not as an answer name.
				Q2_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions(CS_LanguageMappings.GetFrench("Custom Jamb Overall Width"))

				Q3_Frame_SillType = Group1_Frame.Questions(CS_LanguageMappings.GetFrench("Sill Type"))

				Q6_Frame_FrameThickness = Group1_Frame.Questions(CS_LanguageMappings.GetFrench("Frame Thickness"))

				Q9_Frame_BrickmouldorNailFin = Group1_Frame.Questions(CS_LanguageMappings.GetFrench("Brickmould or Nail Fin"))

				Q10_Frame_ExteriorFrameMaterial = Group1_Frame.Questions(CS_LanguageMappings.GetFrench("Exterior Frame Material"))

			End If
			' Each of the five fallbacks runs only for its own question that is still Nothing, so
			' one window can mix local and parent questions.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q2_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", dummyGroup, Q2_Frame_CustomJambOverallWidthFreeNumeric)
				End If

				If Q3_Frame_SillType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", dummyGroup, Q3_Frame_SillType)
				End If

				If Q6_Frame_FrameThickness Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", dummyGroup, Q6_Frame_FrameThickness)
				End If

				If Q9_Frame_BrickmouldorNailFin Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", dummyGroup, Q9_Frame_BrickmouldorNailFin)
				End If

				If Q10_Frame_ExteriorFrameMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", dummyGroup, Q10_Frame_ExteriorFrameMaterial)
				End If

			End If
			' CurrentFloatValue is read here, while the other four questions copy
			' CurrentAnswerBackendName, so this field is a number rather than a string.
			If Q2_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
				QV2_Frame_CustomJambOverallWidthFloatValue = Q2_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
			End If

			If Q3_Frame_SillType IsNot Nothing Then
				QV3_Frame_SillTypeAnswer = Q3_Frame_SillType.CurrentAnswerBackendName
			End If

			If Q6_Frame_FrameThickness IsNot Nothing Then
				QV6_Frame_FrameThicknessAnswer = Q6_Frame_FrameThickness.CurrentAnswerBackendName
			End If

			If Q9_Frame_BrickmouldorNailFin IsNot Nothing Then
				QV9_Frame_BrickmouldorNailFinAnswer = Q9_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
			End If

			If Q10_Frame_ExteriorFrameMaterial IsNot Nothing Then
				QV10_Frame_ExteriorFrameMaterialAnswer = Q10_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Resolves Hardware Type through the local-then-parent path and stores its answer name.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then
				Return
			End If
			Group4_Hardware = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Hardware"))
			If Group4_Hardware IsNot Nothing Then
				Q5_Hardware_HardwareType = Group4_Hardware.Questions(CS_LanguageMappings.GetFrench("Hardware Type"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q5_Hardware_HardwareType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", dummyGroup, Q5_Hardware_HardwareType)
				End If

			End If
			If Q5_Hardware_HardwareType IsNot Nothing Then
				QV5_Hardware_HardwareTypeAnswer = Q5_Hardware_HardwareType.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Resolves Swing Orientation from the Unit Type group. It is the only question this class
		''' takes from that group.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions3()
			If oWindow Is Nothing Then
				Return
			End If
			Group7_UnitType = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Unit Type"))
			If Group7_UnitType IsNot Nothing Then
				Q8_UnitType_SwingOrientation = Group7_UnitType.Questions(CS_LanguageMappings.GetFrench("Swing Orientation"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q8_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", dummyGroup, Q8_UnitType_SwingOrientation)
				End If

			End If
			If Q8_UnitType_SwingOrientation IsNot Nothing Then
				QV8_UnitType_SwingOrientationAnswer = Q8_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Reads the Call Width and Call Height dimensions from this window only. Unlike the
		''' questions, dimensions have no parent fallback here.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitDimensions()
			If oWindow Is Nothing Then
				Return
			End If
			' The dimension field is passed to FindDimension so that it can be filled. When it
			' stays Nothing, DV11 keeps -1. Example: a window that has Call Width but not Call
			' Height ends with DV11 holding the width and DV12 at -1.
			oWindow.FindDimension(CS_LanguageMappings.GetFrench("Call Width"), D11_CallWidthFree)
			If D11_CallWidthFree IsNot Nothing Then
				DV11_CallWidthValue = D11_CallWidthFree.Value
			End If
			oWindow.FindDimension(CS_LanguageMappings.GetFrench("Call Height"), D12_CallHeightFree)
			If D12_CallHeightFree IsNot Nothing Then
				DV12_CallHeightValue = D12_CallHeightFree.Value
			End If
		End Sub

		''' <summary>
		''' Runs the property copy, the three question passes and then the dimensions, after first
		''' setting oWindow, which all of them need.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitQuestions3()
			InitDimensions()
		End Sub
	End Class
#End Region

#Region " WindowInfo_WNRCE18 class "
	''' <summary>
	''' Captures only the Frame group's Jamb Width answer.
	''' </summary>
	Private Class WindowInfo_WNRCE18
		Public oWindow As WeltaRia.AWindow
		Public Group1_Frame As WeltaRia.QuestionGroup
		Public Q2_Frame_JambWidth As WeltaRia.Question
		Public QV2_Frame_JambWidthAnswer As String

		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If
			Group1_Frame = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Frame"))
			If Group1_Frame IsNot Nothing Then
				Q2_Frame_JambWidth = Group1_Frame.Questions(CS_LanguageMappings.GetFrench("Jamb Width"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q2_Frame_JambWidth Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", dummyGroup, Q2_Frame_JambWidth)
				End If

			End If
			' Jamb Width is read as a backend answer name, so this field holds a string, not a
			' number.
			If Q2_Frame_JambWidth IsNot Nothing Then
				QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
			End If

		End Sub

		<WeltaRia.JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
#End Region

#Region " WindowInfo_WNRCE48 class "
	''' <summary>
	''' Captures the base product type as text, nine flag pairs, and the Door and Sidelite glass
	''' family answers.
	''' </summary>
	Private Class WindowInfo_WNRCE48
		Public oWindow As WeltaRia.AWindow
		Public sBasePType As String
		''' <summary>
		''' Every CFNotSet flag in this class starts True and its CF partner starts False. The
		''' constructor touches neither.
		''' </summary>
		Public CFNotSet_A135I755Cmts As Boolean = True
		Public CF_A135I755Cmts As Boolean

		Public CFNotSet_A176I755Cmts As Boolean = True
		Public CF_A176I755Cmts As Boolean

		Public CFNotSet_A179I755Cmts As Boolean = True
		Public CF_A179I755Cmts As Boolean

		Public CFNotSet_A180I755Cmts As Boolean = True
		Public CF_A180I755Cmts As Boolean

		Public CFNotSet_A181I755Cmts As Boolean = True
		Public CF_A181I755Cmts As Boolean

		Public CFNotSet_A182I755Cmts As Boolean = True
		Public CF_A182I755Cmts As Boolean

		Public CFNotSet_A133I755Cmts As Boolean = True
		Public CF_A133I755Cmts As Boolean

		Public CFNotSet_A134I755Cmts As Boolean = True
		Public CF_A134I755Cmts As Boolean


		Public CFNotSet_AcI873Cmts As Boolean = True
		Public CF_AcI873Cmts As Boolean


		Public Group1_DoorPanel As WeltaRia.QuestionGroup
		Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
		Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

		Public Group3_SidelitePanel As WeltaRia.QuestionGroup
		Public Q4_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
		Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String

		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
				Return
			End If
			' Stores BaseProductType through ToString. WindowInfo_WNRCE7 keeps the typed value
			' instead, so comparisons against this field are done on text.
			sBasePType = oWindow.BaseProductType.ToString()
		End Sub

		''' <summary>
		''' Resolves Door Glass Family from the Door Panel group, with the parent fallback.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If
			Group1_DoorPanel = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Door Panel"))
			If Group1_DoorPanel IsNot Nothing Then
				Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions(CS_LanguageMappings.GetFrench("Door Glass Family"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", dummyGroup, Q2_DoorPanel_DoorGlassFamily)
				End If

			End If
			If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
				QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Resolves Sidelite Glass Family from the Sidelite Panel group, with the parent fallback.
		''' It is independent of the door lookup, so either answer can be Nothing on its own.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then
				Return
			End If
			Group3_SidelitePanel = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Sidelite Panel"))
			If Group3_SidelitePanel IsNot Nothing Then
				Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions(CS_LanguageMappings.GetFrench("Sidelite Glass Family"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", dummyGroup, Q4_SidelitePanel_SideliteGlassFamily)
				End If

			End If
			If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
				QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' The order is the window first, then the base type string, then the door and sidelite
		''' answers. None of the later steps reads an earlier result.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class
#End Region

#Region " WindowInfo_WNRCE144 class "
	''' <summary>
	''' Captures only the series ID of the window.
	''' </summary>
	Private Class WindowInfo_WNRCE144
		Public oWindow As WeltaRia.AWindow
		Public iSeriesID As Integer

		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
				Return
			End If
			' Copied once at construction. Without a window the field stays 0.
			iSeriesID = oWindow.SeriesID
		End Sub

		<WeltaRia.JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
#End Region

#Region " WindowInfo_WNRCE146 class "
	''' <summary>
	''' Captures series, base product type text, one flag pair, and the Complete Door, Glazing
	''' Method and Slider Panel Sets answers.
	''' </summary>
	Private Class WindowInfo_WNRCE146
		Public oWindow As WeltaRia.AWindow
		Public iSeriesID As Integer
		Public sBasePType As String
		Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
		Public CF_DoesAssemblyNameContainExteriorRow As Boolean
		Public Group1_Frame As WeltaRia.QuestionGroup
		Public Q2_Frame_CompleteDoor As WeltaRia.Question
		Public QV2_Frame_CompleteDoorAnswer As String

		Public Group3_Glass As WeltaRia.QuestionGroup
		Public Q4_Glass_GlazingMethod As WeltaRia.Question
		Public QV4_Glass_GlazingMethodAnswer As String

		Public Group5_UnitType As WeltaRia.QuestionGroup
		Public Q6_UnitType_SliderPanelSets As WeltaRia.Question
		Public QV6_UnitType_SliderPanelSetsAnswer As String

		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
			' Both values come straight from the window, with no parent fallback. The base type is
			' stored as text.
			sBasePType = oWindow.BaseProductType.ToString()
		End Sub

		''' <summary>
		''' Resolves Complete Door from the Frame group and snapshots its backend answer name.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If
			Group1_Frame = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Frame"))
			If Group1_Frame IsNot Nothing Then
				Q2_Frame_CompleteDoor = Group1_Frame.Questions(CS_LanguageMappings.GetFrench("Complete Door"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q2_Frame_CompleteDoor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", dummyGroup, Q2_Frame_CompleteDoor)
				End If

			End If
			If Q2_Frame_CompleteDoor IsNot Nothing Then
				QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Resolves Glazing Method from the Glass group, the same group and question pair that
		''' WindowInfo_WNPIE417 reads.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then
				Return
			End If
			Group3_Glass = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Glass"))
			If Group3_Glass IsNot Nothing Then
				Q4_Glass_GlazingMethod = Group3_Glass.Questions(CS_LanguageMappings.GetFrench("Glazing Method"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q4_Glass_GlazingMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", dummyGroup, Q4_Glass_GlazingMethod)
				End If

			End If
			If Q4_Glass_GlazingMethod IsNot Nothing Then
				QV4_Glass_GlazingMethodAnswer = Q4_Glass_GlazingMethod.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Resolves Slider Panel Sets from the Unit Type group, with the parent fallback.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitQuestions3()
			If oWindow Is Nothing Then
				Return
			End If
			Group5_UnitType = oWindow.QuestionGroups(CS_LanguageMappings.GetFrench("Unit Type"))
			If Group5_UnitType IsNot Nothing Then
				Q6_UnitType_SliderPanelSets = Group5_UnitType.Questions(CS_LanguageMappings.GetFrench("Slider Panel Sets"))
			End If
			If oWindow.ParentWindow IsNot Nothing Then
				Dim dummyGroup As WeltaRia.QuestionGroup = Nothing
				If Q6_UnitType_SliderPanelSets Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", dummyGroup, Q6_UnitType_SliderPanelSets)
				End If

			End If
			If Q6_UnitType_SliderPanelSets IsNot Nothing Then
				QV6_UnitType_SliderPanelSetsAnswer = Q6_UnitType_SliderPanelSets.CurrentAnswerBackendName
			End If

		End Sub

		''' <summary>
		''' Sets the window, then runs the property copy and the three independent question passes.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitQuestions3()
		End Sub
	End Class
#End Region

#Region " WindowInfo_WNRCE145 class "
	Private Partial Class WindowInfo_WNRCE145
		''' <summary>
		''' Holds the window and its series ID.
		''' </summary>
		Public oWindow As WeltaRia.AWindow
		Public iSeriesID As Integer

		''' <summary>
		''' Copies SeriesID only when a window is present. Otherwise iSeriesID keeps its default of
		''' 0.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub

	End Class
#End Region


End Class
