' Builds per-window snapshots of chosen configurator answers for the bill-of-materials script.
' Each nested WindowInfo class takes an AWindow, and its constructor fills the fields by calling
' its Init methods in a fixed order. An Init method looks up a named question group on the window
' and takes named questions from it. For any question still missing, it asks the parent window's
' FindQuestion with the same group and question names. Each question that is found then gives its
' current backend answer name, or a Single for one numeric question. The window must be stored
' before the Init calls, because they return at once when it is Nothing and leave the fields at
' their defaults.
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Window Info"
	Partial Private Class WindowInfo_WNPC354
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	''' <summary>
	   	''' Third question step of this window's constructor: it resolves the screen colour question
	   	''' and caches its answer, using the same local-then-parent lookup as the other steps.
	   	''' </summary>
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions3()
			' Without a window there is nothing to search, so the group, question and answer
			' fields keep their defaults (Nothing).
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' A group that is not found is treated as Nothing. The question then stays unset here,
			' so the parent fallback below can still supply it.
			Group5_Screen = oWindow.QuestionGroups("Screen")
			If Group5_Screen IsNot Nothing Then
				' The question name ends in a space. The same string is passed to the parent
				' FindQuestion call below, so any edit must change both together.
				Q6_Screen_SliderScreenColor = Group5_Screen.Questions("Slider Screen Color ")
			End If


			' The parent is consulted only when one exists and the local lookup came up empty. A
			' question found on this window is never replaced by the parent's.
			If oWindow.ParentWindow IsNot Nothing
				' Fresh locals for each method. They are handed to FindQuestion next to the names,
				' and their values after the call are not read here.
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q6_Screen_SliderScreenColor Is Nothing Then
					' The question field itself is the last argument, so the parent lookup can
					' fill it in place; the check below covers both outcomes.
					oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q6_Screen_SliderScreenColor)
					End If
			End If

			' The answer is read once, at construction. Later answer changes on the window are not
			' reflected unless a new WindowInfo is built. If neither lookup found the question,
			' the answer stays Nothing.
			If Q6_Screen_SliderScreenColor IsNot Nothing Then
				QV6_Screen_SliderScreenColorAnswer = Q6_Screen_SliderScreenColor.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	''' <summary>
	   	''' The window is stored before any Init call, because each Init step exits early on
	   	''' Nothing. The other fields come first, then question steps one to three.
	   	''' </summary>
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitQuestions3()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' Snapshot of a window's series ID plus two answers: an interior aluminium base colour from
	''' the "Base Color" group and a frame question from the "Frame" group.
	''' </summary>
	Private Class WindowInfo_WNPC355
		''' <summary>
		''' Read by every Init method of this class and set only in the constructor.
		''' </summary>
		Public oWindow As AWindow
		''' <summary>
		''' Copied from the window's SeriesID. It stays 0 when the window is Nothing.
		''' </summary>
		Public iSeriesID As Integer
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_InteriorAluminumBaseColor As Question
		''' <summary>
		''' Backend name of the current answer, or Nothing when the question was found neither on
		''' this window nor on its parent.
		''' </summary>
		Public QV2_BaseColor_InteriorAluminumBaseColorAnswer As String
		Public Group3_Frame As QuestionGroup
		Public Q4_Frame_LumaFrameVintage As Question
		Public QV4_Frame_LumaFrameVintageAnswer As String
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			iSeriesID = oWindow.SeriesID
		End Sub
		#End Region
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' Each Init step fetches its own group, so this step does not rely on InitQuestions2
			' having run, or the other way round.
			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group1_BaseColor IsNot Nothing Then
				Q2_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
			End If


			' With no parent and no local question, the answer field below stays Nothing.
			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_BaseColor_InteriorAluminumBaseColor)
					End If
			End If

			' The answer is taken only after both lookups, so a question supplied by the parent
			' yields its answer just like a local one.
			If Q2_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
				QV2_BaseColor_InteriorAluminumBaseColorAnswer = Q2_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		#End Region
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions2()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' The "Frame" group is looked up independently of the "Base Color" group. One group
			' can be present while the other is missing.
			Group3_Frame = oWindow.QuestionGroups("Frame")
			If Group3_Frame IsNot Nothing Then
				Q4_Frame_LumaFrameVintage = Group3_Frame.Questions("Luma Frame Vintage")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q4_Frame_LumaFrameVintage Is Nothing Then
					' Same group and question names as the local lookup, so the parent is searched
					' for the identical question.
					oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q4_Frame_LumaFrameVintage)
					End If
			End If

			If Q4_Frame_LumaFrameVintage IsNot Nothing Then
				QV4_Frame_LumaFrameVintageAnswer = Q4_Frame_LumaFrameVintage.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	''' <summary>
	   	''' No third question step here: this class covers two groups, so only InitQuestions1 and
	   	''' InitQuestions2 run after the series ID.
	   	''' </summary>
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' Snapshot of a window's series ID and four answers from four separate groups, covering base
	''' colour, lock type, door model and glass type.
	''' </summary>
	Private Class WindowInfo_WNPC345
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_BaseColor As Question
		Public QV2_BaseColor_BaseColorAnswer As String
		Public Group3_Hardware As QuestionGroup
		Public Q4_Hardware_LockType As Question
		Public QV4_Hardware_LockTypeAnswer As String
		Public Group5_Garden As QuestionGroup
		Public Q6_Garden_DoorModel As Question
		Public QV6_Garden_DoorModelAnswer As String
		Public Group7_Glass As QuestionGroup
		Public Q8_Glass_GlassType As Question
		Public QV8_Glass_GlassTypeAnswer As String
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' Filled before the question steps, though none of them read it.
			iSeriesID = oWindow.SeriesID
		End Sub
		#End Region
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' The group and the question share the name "Base Color". Both strings are passed in
			' the same order to the parent lookup.
			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group1_BaseColor IsNot Nothing Then
				Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q2_BaseColor_BaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_BaseColor_BaseColor)
					End If
			End If

			If Q2_BaseColor_BaseColor IsNot Nothing Then
				QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
			End If
		End Sub
		#End Region
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions2()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' The "Hardware" group is looked up again for this class. Nothing is shared with the
			' lookups of other WindowInfo classes.
			Group3_Hardware = oWindow.QuestionGroups("Hardware")
			If Group3_Hardware IsNot Nothing Then
				Q4_Hardware_LockType = Group3_Hardware.Questions("Lock Type")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q4_Hardware_LockType Is Nothing Then
					' Only the lock type is requested from the parent, under the "Hardware" group
					' name.
					oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q4_Hardware_LockType)
					End If
			End If

			If Q4_Hardware_LockType IsNot Nothing Then
				QV4_Hardware_LockTypeAnswer = Q4_Hardware_LockType.CurrentAnswerBackendName
			End If
		End Sub
		#End Region
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions3()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' "Garden" group lookup. When it is missing, the door model can still come from the
			' parent window.
			Group5_Garden = oWindow.QuestionGroups("Garden")
			If Group5_Garden IsNot Nothing Then
				Q6_Garden_DoorModel = Group5_Garden.Questions("Door Model")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q6_Garden_DoorModel Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Garden", "Door Model", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q6_Garden_DoorModel)
					End If
			End If

			If Q6_Garden_DoorModel IsNot Nothing Then
				QV6_Garden_DoorModelAnswer = Q6_Garden_DoorModel.CurrentAnswerBackendName
			End If
		End Sub
		#End Region
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions4()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' Fourth and last question step. The constructor calls it after the third, but it
			' reads only oWindow.
			Group7_Glass = oWindow.QuestionGroups("Glass")
			If Group7_Glass IsNot Nothing Then
				Q8_Glass_GlassType = Group7_Glass.Questions("Glass Type")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q8_Glass_GlassType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q8_Glass_GlassType)
					End If
			End If

			' If the question is never found, QV8_Glass_GlassTypeAnswer stays Nothing, and users
			' of this snapshot see no glass type.
			If Q8_Glass_GlassType IsNot Nothing Then
				QV8_Glass_GlassTypeAnswer = Q8_Glass_GlassType.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	''' <summary>
	   	''' The four question steps are independent, because each reads only oWindow and fills its
	   	''' own fields. Their order decides only which lookup runs first.
	   	''' </summary>
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitQuestions3()
			InitQuestions4()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' The smallest snapshot: one base colour answer, with no series ID and no InitOtherFields
	''' step.
	''' </summary>
	Private Class WindowInfo_WNPC347
		Public oWindow As AWindow
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_BaseColor As Question
		Public QV2_BaseColor_BaseColorAnswer As String
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' If the window has no "Base Color" group, the question falls through to the parent
			' search below.
			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group1_BaseColor IsNot Nothing Then
				Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q2_BaseColor_BaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_BaseColor_BaseColor)
					End If
			End If

			' Nothing on both sides leaves QV2_BaseColor_BaseColorAnswer at Nothing.
			If Q2_BaseColor_BaseColor IsNot Nothing Then
				QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			' The single question step is all this class needs after the window is stored.
			InitQuestions1()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' Base colour plus the base jamb depth from the "Frame" group, with no series ID.
	''' </summary>
	Private Class WindowInfo_WNPC346
		Public oWindow As AWindow
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_BaseColor As Question
		Public QV2_BaseColor_BaseColorAnswer As String
		Public Group3_Frame As QuestionGroup
		Public Q4_Frame_BaseJambDepth As Question
		Public QV4_Frame_BaseJambDepthAnswer As String
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If Group1_BaseColor IsNot Nothing Then
				Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q2_BaseColor_BaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_BaseColor_BaseColor)
					End If
			End If

			If Q2_BaseColor_BaseColor IsNot Nothing Then
				QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
			End If
		End Sub
		#End Region
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions2()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' Jamb depth is read as a backend answer name (a string), not as a numeric value.
			Group3_Frame = oWindow.QuestionGroups("Frame")
			If Group3_Frame IsNot Nothing Then
				Q4_Frame_BaseJambDepth = Group3_Frame.Questions("Base Jamb Depth")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q4_Frame_BaseJambDepth Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q4_Frame_BaseJambDepth)
					End If
			End If

			If Q4_Frame_BaseJambDepth IsNot Nothing Then
				' Holds the backend name of the selected depth choice. It stays Nothing when the
				' question is absent on both windows.
				QV4_Frame_BaseJambDepthAnswer = Q4_Frame_BaseJambDepth.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			' The two question steps run in order. Each handles its own group, so either can
			' succeed while the other leaves its fields unset.
			Me.oWindow = oWindow
			InitQuestions1()
			InitQuestions2()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' Two answers from the "Unit Type" group, slab material and fibreglass door manufacturer,
	''' gathered in one question step.
	''' </summary>
	Private Class WindowInfo_WNPC341
		Public oWindow As AWindow
		''' <summary>
		''' Begins True, while CF_IsSlabInTrackPoint begins False as a Boolean default.
		''' </summary>
		Public CFNotSet_IsSlabInTrackPoint As Boolean = True
		Public CF_IsSlabInTrackPoint As Boolean
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_SlabMaterial As Question
		Public QV2_UnitType_SlabMaterialAnswer As String
		Public Q3_UnitType_FiberglassDoorManufacturer As Question
		Public QV3_UnitType_FiberglassDoorManufacturerAnswer As String
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			Group1_UnitType = oWindow.QuestionGroups("Unit Type")
			If Group1_UnitType IsNot Nothing Then
				' Both questions come from the same group object. If the group is missing, both
				' stay Nothing and both go to the parent search.
				Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
				Q3_UnitType_FiberglassDoorManufacturer = Group1_UnitType.Questions("Fiberglass Door Manufacturer")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					' Each question is checked separately, so the parent can supply one of them
					' while the other came from this window.
					If Q2_UnitType_SlabMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_UnitType_SlabMaterial)
					End If
					If Q3_UnitType_FiberglassDoorManufacturer Is Nothing Then
					' This call reuses the two locals passed to the first FindQuestion call, so it
					' sees whatever that call left in them.
					oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Manufacturer", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q3_UnitType_FiberglassDoorManufacturer)
					End If
			End If

			If Q2_UnitType_SlabMaterial IsNot Nothing Then
				QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
			End If
			' Each answer is read independently, so one can be filled while the other stays
			' Nothing.
			If Q3_UnitType_FiberglassDoorManufacturer IsNot Nothing Then
				QV3_UnitType_FiberglassDoorManufacturerAnswer = Q3_UnitType_FiberglassDoorManufacturer.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow) 
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' One "Hardware" answer, a mailbox question, with no series ID.
	''' </summary>
	Private Class WindowInfo_WNPC342
		Public oWindow As AWindow
		Public Group1_Hardware As QuestionGroup
		Public Q2_Hardware_DrHahnMailbox As Question
		Public QV2_Hardware_DrHahnMailboxAnswer As String
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			Group1_Hardware = oWindow.QuestionGroups("Hardware")
			If Group1_Hardware IsNot Nothing Then
				' The question name includes a full stop and spaces and is passed exactly as
				' written, in both this lookup and the parent call.
				Q2_Hardware_DrHahnMailbox = Group1_Hardware.Questions("Dr. Hahn Mailbox")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q2_Hardware_DrHahnMailbox Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Hardware", "Dr. Hahn Mailbox", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_Hardware_DrHahnMailbox)
					End If
			End If

			If Q2_Hardware_DrHahnMailbox IsNot Nothing Then
				' Stays Nothing when neither window has the question.
				QV2_Hardware_DrHahnMailboxAnswer = Q2_Hardware_DrHahnMailbox.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow) 
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' Answers from two groups: a staining mode from "Color / Finish" and slab material from "Unit
	''' Type".
	''' </summary>
	Private Class WindowInfo_WNPC343
		Public oWindow As AWindow
		Public Group1_ColorFinish As QuestionGroup
		Public Q2_ColorFinish_Stainingmode As Question
		Public QV2_ColorFinish_StainingmodeAnswer As String
		Public Group3_UnitType As QuestionGroup
		Public Q4_UnitType_SlabMaterial As Question
		Public QV4_UnitType_SlabMaterialAnswer As String
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' The group name contains a slash surrounded by spaces. The parent lookup uses the
			' same literal.
			Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
			If Group1_ColorFinish IsNot Nothing Then
				Q2_ColorFinish_Stainingmode = Group1_ColorFinish.Questions("Staining mode")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q2_ColorFinish_Stainingmode Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_ColorFinish_Stainingmode)
					End If
			End If

			If Q2_ColorFinish_Stainingmode IsNot Nothing Then
				QV2_ColorFinish_StainingmodeAnswer = Q2_ColorFinish_Stainingmode.CurrentAnswerBackendName
			End If
		End Sub
		#End Region
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions2()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' "Unit Type" is fetched in its own step, separately from the colour group fetched in
			' InitQuestions1.
			Group3_UnitType = oWindow.QuestionGroups("Unit Type")
			If Group3_UnitType IsNot Nothing Then
				Q4_UnitType_SlabMaterial = Group3_UnitType.Questions("Slab Material")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q4_UnitType_SlabMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q4_UnitType_SlabMaterial)
					End If
			End If

			If Q4_UnitType_SlabMaterial IsNot Nothing Then
				' Stays Nothing if neither lookup finds the slab material question.
				QV4_UnitType_SlabMaterialAnswer = Q4_UnitType_SlabMaterial.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow) 
			Me.oWindow = oWindow
			' Colour and finish run first, then unit type. Neither step depends on the other's
			' result.
			InitQuestions1()
			InitQuestions2()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' Series ID plus one product branding answer from the "Unit Type" group.
	''' </summary>
	Private Class WindowInfo_WNPC344
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_ProductBranding As Question
		Public QV2_UnitType_ProductBrandingAnswer As String
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			' Copied before the question step and left at 0 for a missing window.
			iSeriesID = oWindow.SeriesID
		End Sub
		#End Region
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			Group1_UnitType = oWindow.QuestionGroups("Unit Type")
			If Group1_UnitType IsNot Nothing Then
				Q2_UnitType_ProductBranding = Group1_UnitType.Questions("Product Branding")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					' The parent fallback runs only for a missing branding question and only when
					' a parent window exists.
					If Q2_UnitType_ProductBranding Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_UnitType_ProductBranding)
					End If
			End If

			If Q2_UnitType_ProductBranding IsNot Nothing Then
				QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' Slab material and fibreglass door texture, both from "Unit Type", resolved in a single step.
	''' </summary>
	Private Class WindowInfo_WNPC337
		Public oWindow As AWindow
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_SlabMaterial As Question
		Public QV2_UnitType_SlabMaterialAnswer As String
		Public Q3_UnitType_FiberglassDoorTexture As Question
		Public QV3_UnitType_FiberglassDoorTextureAnswer As String
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			Group1_UnitType = oWindow.QuestionGroups("Unit Type")
			If Group1_UnitType IsNot Nothing Then
				' Both questions come from one group fetch. A missing group leaves both for the
				' parent search.
				Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
				Q3_UnitType_FiberglassDoorTexture = Group1_UnitType.Questions("Fiberglass Door Texture")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q2_UnitType_SlabMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_UnitType_SlabMaterial)
					End If
					If Q3_UnitType_FiberglassDoorTexture Is Nothing Then
					' This parent call reuses the locals passed to the slab material call above.
					oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q3_UnitType_FiberglassDoorTexture)
					End If
			End If

			If Q2_UnitType_SlabMaterial IsNot Nothing Then
				QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
			End If
			' Set only when the texture question was found on this window or on its parent.
			If Q3_UnitType_FiberglassDoorTexture IsNot Nothing Then
				QV3_UnitType_FiberglassDoorTextureAnswer = Q3_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' Series ID plus five "Frame" answers. Four of them are backend names, and one is a free
	''' numeric width.
	''' </summary>
	Private Class WindowInfo_WNPC283
		Public oWindow As AWindow
		Public iSeriesID As Integer
		''' <summary>
		''' Starts True, while CF_IsGroupClientSYTETEC starts False.
		''' </summary>
		Public CFNotSet_IsGroupClientSYTETEC As Boolean = True
		''' <summary>
		''' Its paired CFNotSet_ flag begins True. This field keeps the Boolean default until it is
		''' assigned.
		''' </summary>
		Public CF_IsGroupClientSYTETEC As Boolean
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_BaseJambDepth As Question
		Public QV2_Frame_BaseJambDepthAnswer As String
		Public Q3_Frame_SillType As Question
		Public QV3_Frame_SillTypeAnswer As String
		Public Q4_Frame_JambWidth As Question
		Public QV4_Frame_JambWidthAnswer As String
		Public Q5_Frame_OtherJambExtensionWidth As Question
		Public QV5_Frame_OtherJambExtensionWidthAnswer As String
		Public Q6_Frame_CustomJambOverallWidthFreeNumeric As Question
		''' <summary>
		''' Starts at -1 and keeps it when the question is not found. For example, with no local
		''' "Frame" group and no parent, the constructor ends with this field at -1.
		''' </summary>
		Public QV6_Frame_CustomJambOverallWidthFloatValue As Single = -1
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			iSeriesID = oWindow.SeriesID
		End Sub
		#End Region
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			Group1_Frame = oWindow.QuestionGroups("Frame")
			If Group1_Frame IsNot Nothing Then
				' All five questions come from a single group fetch. A missing group sends each
				' one to the parent search.
				Q2_Frame_BaseJambDepth = Group1_Frame.Questions("Base Jamb Depth")
				Q3_Frame_SillType = Group1_Frame.Questions("Sill Type")
				Q4_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
				Q5_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
				' The lookup name is "Custom Jamb Overall Width". The FreeNumeric suffix appears
				' only in the field name.
				Q6_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					' Each of the five questions gets its own parent lookup, so each one resolves
					' independently.
					If Q2_Frame_BaseJambDepth Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_Frame_BaseJambDepth)
					End If
					If Q3_Frame_SillType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q3_Frame_SillType)
					End If
					If Q4_Frame_JambWidth Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q4_Frame_JambWidth)
					End If
					If Q5_Frame_OtherJambExtensionWidth Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q5_Frame_OtherJambExtensionWidth)
					End If
					If Q6_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
					' All five parent calls reuse the same two locals in turn, each call after the
					' one before.
					oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q6_Frame_CustomJambOverallWidthFreeNumeric)
					End If
			End If

			If Q2_Frame_BaseJambDepth IsNot Nothing Then
				QV2_Frame_BaseJambDepthAnswer = Q2_Frame_BaseJambDepth.CurrentAnswerBackendName
			End If
			If Q3_Frame_SillType IsNot Nothing Then
				QV3_Frame_SillTypeAnswer = Q3_Frame_SillType.CurrentAnswerBackendName
			End If
			If Q4_Frame_JambWidth IsNot Nothing Then
				QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
			End If
			If Q5_Frame_OtherJambExtensionWidth IsNot Nothing Then
				QV5_Frame_OtherJambExtensionWidthAnswer = Q5_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
			End If
			If Q6_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
				' A numeric answer is read as CurrentFloatValue rather than a backend name, which
				' replaces the -1 start value.
				QV6_Frame_CustomJambOverallWidthFloatValue = Q6_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			' The series ID is copied first, then the single question step fills all five "Frame"
			' answers.
			InitOtherFields()
			InitQuestions1()
		End Sub
		#End Region
	End Class
	''' <summary>
	''' Transom frame material and jamb width, both from the "Frame" group, with no series ID.
	''' </summary>
	Private Class WindowInfo_WNPC205
		Public oWindow As AWindow
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_TransomFrameMaterial As Question
		Public QV2_Frame_TransomFrameMaterialAnswer As String
		Public Q3_Frame_JambWidth As Question
		Public QV3_Frame_JambWidthAnswer As String
		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
	   	Private Sub InitQuestions1()
			If oWindow Is Nothing Then
			 Exit Sub
	   		End If

			Group1_Frame = oWindow.QuestionGroups("Frame")
			If Group1_Frame IsNot Nothing Then
				' Both questions are taken from one "Frame" group fetch.
				Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
				Q3_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
			End If


			If oWindow.ParentWindow IsNot Nothing
				Dim iParentQuestionGroupID As Integer? = Nothing
				Dim strParentQuestionGroupName As String = ""
					If Q2_Frame_TransomFrameMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q2_Frame_TransomFrameMaterial)
					End If
					' Jamb width goes to the parent on its own when only this question is missing
					' locally.
					If Q3_Frame_JambWidth Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", strParentQuestionGroupName, iParentQuestionGroupID, _
						Q3_Frame_JambWidth)
					End If
			End If

			If Q2_Frame_TransomFrameMaterial IsNot Nothing Then
				QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
			End If
			If Q3_Frame_JambWidth IsNot Nothing Then
				' Stays Nothing when neither window has a "Jamb Width" question.
				QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
			End If
		End Sub
		#End Region

		#Region "JITInPK Code File Caching - Do Not Change This Code Block"
	   	<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow) 
			Me.oWindow = oWindow
			' One question step covers both answers once the window is stored.
			InitQuestions1()
		End Sub
		#End Region
	End Class
#End Region

End Class
