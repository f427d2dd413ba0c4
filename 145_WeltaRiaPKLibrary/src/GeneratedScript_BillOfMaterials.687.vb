' Each nested class here takes a snapshot of one window (or window set) when it is constructed, so
' bill-of-materials code can read question answers and dimension values from plain fields. A
' window class's constructor stores the window, then runs its Init methods, and each Init method
' begins by returning early if that window is Nothing. Each question-reading Init method first
' looks up a question group by name on the window itself, then asks the parent window through
' FindQuestion for any question still Nothing, and only then copies each question's
' CurrentAnswerBackendName into a string field. Dimensions go into Single fields that stay -1 when
' the dimension is not found, and WindowSetInfo_WNAIV45 reads its one dimension from a window
' set's Dimensions collection. Nothing refreshes these fields after construction, so later answer
' changes are not reflected.
#Region " Imports "
Imports System
Imports WeltaRia.PKInterface
Imports WeltaRia.PKUtilities

#End Region

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Holds frame, colour and unit-type answers and the panel height for one window, all in public
	''' fields filled once by the constructor.
	''' </summary>
	Private Class WindowInfo_WNAIV45

		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			' The window must be stored before the Init calls, because each of them reads only
			' this field and returns at once when it is Nothing. With no window, every Question
			' and answer field stays Nothing and DV6_PanelHeightValue stays -1.
			Me.oWindow = oWindow

			' None of these Init methods reads a field set by another one, so they only need
			' oWindow to be assigned first.
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitQuestions3()
			InitDimensions()
		End Sub

		Public oWindow As AWindow
		''' <summary>
		''' Keeps the default ProductTypes value until InitOtherFields runs with a window.
		''' </summary>
		Public iPType As ProductTypes = Nothing
		Public sPType As String
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If Me.oWindow Is Nothing Then Return
			' iPType and sPType are both taken from ProductType, so the string is always the text
			' form of the stored value whenever a window exists.
			iPType = Me.oWindow.ProductType
			sPType = Me.oWindow.ProductType.ToString
		End Sub
		''' <summary>
		''' Each CF_ value has a CFNotSet_ flag that starts True. No code in this class changes
		''' either one, so after construction every CF_ value is False and its flag is still True.
		''' </summary>
		Public CFNotSet_HasOutswingMainWindow As Boolean = True
		Public CF_HasOutswingMainWindow As Boolean
		Public CFNotSet_A11I481Cbx As Boolean = True
		Public CF_A11I481Cbx As Boolean
		Public CFNotSet_A11I519Cfd As Boolean = True
		Public CF_A11I519Cfd As Boolean
		Public CFNotSet_A11I517C1 As Boolean = True
		Public CF_A11I517C1 As Boolean
		Public CFNotSet_A11I517C2 As Boolean = True
		Public CF_A11I517C2 As Boolean
		Public CFNotSet_A11I520Cfd As Boolean = True
		Public CF_A11I520Cfd As Boolean
		Public CFNotSet_A11I517C3 As Boolean = True
		Public CF_A11I517C3 As Boolean
		Public CFNotSet_A11I521Cfd As Boolean = True
		Public CF_A11I521Cfd As Boolean
		Public CFNotSet_A11I517C4 As Boolean = True
		Public CF_A11I517C4 As Boolean
		Public CFNotSet_A11I522Cfd As Boolean = True
		Public CF_A11I522Cfd As Boolean
		Public CFNotSet_ICAP263 As Boolean = True
		Public CF_ICAP263 As Boolean

		''' <summary>
		''' Stays Nothing when the window's lookup for "Frame" yields nothing. In that case every
		''' question in this group can only come from the parent-window fallback.
		''' </summary>
		Public Group1_Frame As QuestionGroup

		''' <summary>
		''' Each Qn field holds the Question object and the matching QVn field holds the backend
		''' name of its current answer. QVn stays Nothing whenever Qn is not found on either the
		''' window or its parent.
		''' </summary>
		Public Q2_Frame_ExteriorFrameMaterial As Question
		Public QV2_Frame_ExteriorFrameMaterialAnswer As String
		Public Q3_Frame_InteriorFrameMaterial As Question
		Public QV3_Frame_InteriorFrameMaterialAnswer As String
		Public Q4_Frame_Weatherstrip As Question
		Public QV4_Frame_WeatherstripAnswer As String
		Public Q5_Frame_PVCMultipurposemoulding As Question
		Public QV5_Frame_PVCMultipurposemouldingAnswer As String
		Public Q7_Frame_FrameThickness As Question
		Public QV7_Frame_FrameThicknessAnswer As String
		Public Q11_Frame_JambWidth As Question
		Public QV11_Frame_JambWidthAnswer As String
		Public Q14_Frame_TransomFrameMaterial As Question
		Public QV14_Frame_TransomFrameMaterialAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			' Questions are looked up by their display names. A name that no longer matches the
			' window's catalogue leaves that field Nothing rather than failing here.
			Me.Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
			If Me.Group1_Frame IsNot Nothing Then
				Me.Q2_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions.Item("Exterior Frame Material")
				Me.Q3_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions.Item("Interior Frame Material")
				Me.Q4_Frame_Weatherstrip = Me.Group1_Frame.Questions.Item("Weatherstrip")
				Me.Q5_Frame_PVCMultipurposemoulding = Me.Group1_Frame.Questions.Item("PVC Multipurpose moulding")
				Me.Q7_Frame_FrameThickness = Me.Group1_Frame.Questions.Item("Frame Thickness")
				Me.Q11_Frame_JambWidth = Me.Group1_Frame.Questions.Item("Jamb Width")
				Me.Q14_Frame_TransomFrameMaterial = Me.Group1_Frame.Questions.Item("Transom Frame Material")
			End If

			' The parent is consulted only for questions that are still Nothing, so a question
			' found on the window itself always wins over the parent's copy of it.
			If Me.oWindow.ParentWindow IsNot Nothing Then
				' Look for Questions in the ParentWindow.
				Dim parentQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_Frame_ExteriorFrameMaterial Is Nothing Then
					' The found question is written straight into the field through the last
					' argument, and that is what the Is Nothing checks below rely on.
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", parentQuestionGroup, Me.Q2_Frame_ExteriorFrameMaterial)
				End If
				If Me.Q3_Frame_InteriorFrameMaterial Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", parentQuestionGroup, Me.Q3_Frame_InteriorFrameMaterial)
				End If
				If Me.Q4_Frame_Weatherstrip Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", parentQuestionGroup, Me.Q4_Frame_Weatherstrip)
				End If
				If Me.Q5_Frame_PVCMultipurposemoulding Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", parentQuestionGroup, Me.Q5_Frame_PVCMultipurposemoulding)
				End If
				If Me.Q7_Frame_FrameThickness Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", parentQuestionGroup, Me.Q7_Frame_FrameThickness)
				End If
				If Me.Q11_Frame_JambWidth Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", parentQuestionGroup, Me.Q11_Frame_JambWidth)
				End If
				If Me.Q14_Frame_TransomFrameMaterial Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", parentQuestionGroup, Me.Q14_Frame_TransomFrameMaterial)
				End If
			End If

			' Answers are copied only after both lookups, so the answer comes from whichever
			' window supplied the question. For example, if "Weatherstrip" exists only on the
			' parent, QV4 holds the parent's current backend answer name.
			If Me.Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
				Me.QV2_Frame_ExteriorFrameMaterialAnswer = Me.Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
			End If
			If Me.Q3_Frame_InteriorFrameMaterial IsNot Nothing Then
				Me.QV3_Frame_InteriorFrameMaterialAnswer = Me.Q3_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
			End If
			If Me.Q4_Frame_Weatherstrip IsNot Nothing Then
				Me.QV4_Frame_WeatherstripAnswer = Me.Q4_Frame_Weatherstrip.CurrentAnswerBackendName
			End If
			If Me.Q5_Frame_PVCMultipurposemoulding IsNot Nothing Then
				Me.QV5_Frame_PVCMultipurposemouldingAnswer = Me.Q5_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
			End If
			If Me.Q7_Frame_FrameThickness IsNot Nothing Then
				Me.QV7_Frame_FrameThicknessAnswer = Me.Q7_Frame_FrameThickness.CurrentAnswerBackendName
			End If
			If Me.Q11_Frame_JambWidth IsNot Nothing Then
				Me.QV11_Frame_JambWidthAnswer = Me.Q11_Frame_JambWidth.CurrentAnswerBackendName
			End If
			If Me.Q14_Frame_TransomFrameMaterial IsNot Nothing Then
				Me.QV14_Frame_TransomFrameMaterialAnswer = Me.Q14_Frame_TransomFrameMaterial.CurrentAnswerBackendName
			End If
		End Sub

		''' <summary>
		''' Same pattern as InitQuestions1, but it covers only the "Color / Finish" group and its
		''' "Frame Options Color" question.
		''' </summary>
		Public Group8_ColorFinish As QuestionGroup

		Public Q9_ColorFinish_FrameOptionsColor As Question
		Public QV9_ColorFinish_FrameOptionsColorAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If Me.oWindow Is Nothing Then Return
			' The group name includes spaces around the slash. It must match that text exactly,
			' and the parent lookup below uses the same text.
			Me.Group8_ColorFinish = Me.oWindow.QuestionGroups.Item("Color / Finish")
			If Me.Group8_ColorFinish IsNot Nothing Then
				Me.Q9_ColorFinish_FrameOptionsColor = Me.Group8_ColorFinish.Questions.Item("Frame Options Color")
			End If

			If Me.oWindow.ParentWindow IsNot Nothing Then
				' Look for Questions in the ParentWindow.
				Dim parentQuestionGroup As QuestionGroup = Nothing
				If Me.Q9_ColorFinish_FrameOptionsColor Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", parentQuestionGroup, Me.Q9_ColorFinish_FrameOptionsColor)
				End If
			End If

			If Me.Q9_ColorFinish_FrameOptionsColor IsNot Nothing Then
				Me.QV9_ColorFinish_FrameOptionsColorAnswer = Me.Q9_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
			End If
		End Sub

		''' <summary>
		''' Covers two "Unit Type" questions, using the same local-then-parent lookup.
		''' </summary>
		Public Group12_UnitType As QuestionGroup

		Public Q13_UnitType_MullingConstructionMethod As Question
		Public QV13_UnitType_MullingConstructionMethodAnswer As String
		Public Q15_UnitType_DirectSetSideliteOptions As Question
		Public QV15_UnitType_DirectSetSideliteOptionsAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions3()
			If Me.oWindow Is Nothing Then Return
			Me.Group12_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
			If Me.Group12_UnitType IsNot Nothing Then
				Me.Q13_UnitType_MullingConstructionMethod = Me.Group12_UnitType.Questions.Item("Mulling Construction Method")
				Me.Q15_UnitType_DirectSetSideliteOptions = Me.Group12_UnitType.Questions.Item("Direct Set Sidelite Options")
			End If

			If Me.oWindow.ParentWindow IsNot Nothing Then
				' Look for Questions in the ParentWindow.
				Dim parentQuestionGroup As QuestionGroup = Nothing
				If Me.Q13_UnitType_MullingConstructionMethod Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", parentQuestionGroup, Me.Q13_UnitType_MullingConstructionMethod)
				End If
				If Me.Q15_UnitType_DirectSetSideliteOptions Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", parentQuestionGroup, Me.Q15_UnitType_DirectSetSideliteOptions)
				End If
			End If

			If Me.Q13_UnitType_MullingConstructionMethod IsNot Nothing Then
				Me.QV13_UnitType_MullingConstructionMethodAnswer = Me.Q13_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
			If Me.Q15_UnitType_DirectSetSideliteOptions IsNot Nothing Then
				Me.QV15_UnitType_DirectSetSideliteOptionsAnswer = Me.Q15_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
			End If
		End Sub

		''' <summary>
		''' -1 marks "no window or no Panel Height dimension". Any found value replaces it, so a
		''' height of 30.5 gives 30.5, while a missing dimension leaves -1.
		''' </summary>
		Public D6_PanelHeightFree As Dimension
		Public DV6_PanelHeightValue As Single = -1

		<JitInPKCaching()> _
		Private Sub InitDimensions()
			If Me.oWindow Is Nothing Then Return
			' Unlike the questions, this dimension is searched only through the window's own
			' FindDimension, with no explicit fallback to ParentWindow.
			Me.oWindow.FindDimension("Panel Height", Me.D6_PanelHeightFree)
			If Me.D6_PanelHeightFree IsNot Nothing Then
				Me.DV6_PanelHeightValue = Me.D6_PanelHeightFree.Value
			End If
		End Sub

	End Class

	''' <summary>
	''' Reads one dimension from a window set rather than from a single window, using the same -1
	''' convention for "not found".
	''' </summary>
	Private Class WindowSetInfo_WNAIV45

		<JitInPKCaching()> _
		Public Sub New(ByVal windowSet As AWindowset)
			Me.windowSet = windowSet
			' The window set must be stored before InitDimensions runs, because that method
			' returns immediately when it is Nothing.
			InitDimensions()
		End Sub

		Public windowSet As AWindowset
		Public D10_OverallFrameWidthFree As Dimension
		''' <summary>
		''' Left at -1 when there is no window set or the "Overall Frame Width" dimension is absent.
		''' </summary>
		Public DV10_OverallFrameWidthValue As Single = -1

		<JitInPKCaching()> _
		Private Sub InitDimensions()
			If Me.windowSet Is Nothing Then Return
			' Goes through Dimensions.Item by name instead of a Find method, and treats a Nothing
			' result as a missing dimension.
			Me.D10_OverallFrameWidthFree = Me.windowSet.Dimensions.Item("Overall Frame Width")
			If Me.D10_OverallFrameWidthFree IsNot Nothing Then
				Me.DV10_OverallFrameWidthValue = Me.D10_OverallFrameWidthFree.Value
			End If
		End Sub

	End Class

	''' <summary>
	''' Holds colour/finish answers, the exterior frame material and the "Mastergrain Frame" answer
	''' for one window, with the same constructor-driven, local-then-parent lookup and no
	''' dimensions.
	''' </summary>
	Private Class WindowInfo_WNAIV263

		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			' As in WindowInfo_WNAIV45, these Init methods are independent of one another and
			' depend only on oWindow having been set just above.
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitQuestions3()
		End Sub

		Public oWindow As AWindow
		Public iPType As ProductTypes = Nothing
		''' <summary>
		''' Taken from BaseProductType, while iPType comes from ProductType. The string is therefore
		''' not necessarily the text of iPType.
		''' </summary>
		Public sBasePType As String
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If Me.oWindow Is Nothing Then Return
			iPType = Me.oWindow.ProductType
			' Nothing when there is no window, because the early return skips both assignments.
			sBasePType = Me.oWindow.BaseProductType.ToString
		End Sub
		''' <summary>
		''' Only one CF_ pair exists in this class. It starts with its NotSet flag True and
		''' CF_HasOutswingMainWindow False, and nothing here changes either one.
		''' </summary>
		Public CFNotSet_HasOutswingMainWindow As Boolean = True
		Public CF_HasOutswingMainWindow As Boolean

		''' <summary>
		''' Field numbers are not shared between classes: "Frame Options Color" is Q9 in
		''' WindowInfo_WNAIV45 but Q3 here, so match questions by their lookup text, not by number.
		''' </summary>
		Public Group1_ColorFinish As QuestionGroup

		Public Q2_ColorFinish_Paint As Question
		Public QV2_ColorFinish_PaintAnswer As String
		Public Q3_ColorFinish_FrameOptionsColor As Question
		Public QV3_ColorFinish_FrameOptionsColorAnswer As String
		Public Q6_ColorFinish_PaintColor As Question
		Public QV6_ColorFinish_PaintColorAnswer As String
		Public Q7_ColorFinish_ExteriorPaintColor As Question
		Public QV7_ColorFinish_ExteriorPaintColorAnswer As String
		Public Q8_ColorFinish_ExteriorColor As Question
		Public QV8_ColorFinish_ExteriorColorAnswer As String
		Public Q9_ColorFinish_ExteriorFramePaintColors As Question
		Public QV9_ColorFinish_ExteriorFramePaintColorsAnswer As String
		Public Q10_ColorFinish_ExteriorFrameStopperColor As Question
		Public QV10_ColorFinish_ExteriorFrameStopperColorAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If Me.oWindow Is Nothing Then Return
			' Seven questions are read from this group. Each one missing locally gets its own
			' parent lookup below.
			Me.Group1_ColorFinish = Me.oWindow.QuestionGroups.Item("Color / Finish")
			If Me.Group1_ColorFinish IsNot Nothing Then
				Me.Q2_ColorFinish_Paint = Me.Group1_ColorFinish.Questions.Item("Paint")
				Me.Q3_ColorFinish_FrameOptionsColor = Me.Group1_ColorFinish.Questions.Item("Frame Options Color")
				Me.Q6_ColorFinish_PaintColor = Me.Group1_ColorFinish.Questions.Item("Paint Color")
				Me.Q7_ColorFinish_ExteriorPaintColor = Me.Group1_ColorFinish.Questions.Item("Exterior Paint Color")
				Me.Q8_ColorFinish_ExteriorColor = Me.Group1_ColorFinish.Questions.Item("Exterior Color")
				Me.Q9_ColorFinish_ExteriorFramePaintColors = Me.Group1_ColorFinish.Questions.Item("Exterior Frame Paint Colors")
				Me.Q10_ColorFinish_ExteriorFrameStopperColor = Me.Group1_ColorFinish.Questions.Item("Exterior Frame Stopper Color")
			End If

			' Same fallback rule as in WindowInfo_WNAIV45: the parent is asked only for questions
			' the window itself did not supply.
			If Me.oWindow.ParentWindow IsNot Nothing Then
				' Look for Questions in the ParentWindow.
				Dim parentQuestionGroup As QuestionGroup = Nothing
				If Me.Q2_ColorFinish_Paint Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", parentQuestionGroup, Me.Q2_ColorFinish_Paint)
				End If
				If Me.Q3_ColorFinish_FrameOptionsColor Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", parentQuestionGroup, Me.Q3_ColorFinish_FrameOptionsColor)
				End If
				If Me.Q6_ColorFinish_PaintColor Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", parentQuestionGroup, Me.Q6_ColorFinish_PaintColor)
				End If
				If Me.Q7_ColorFinish_ExteriorPaintColor Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", parentQuestionGroup, Me.Q7_ColorFinish_ExteriorPaintColor)
				End If
				If Me.Q8_ColorFinish_ExteriorColor Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", parentQuestionGroup, Me.Q8_ColorFinish_ExteriorColor)
				End If
				If Me.Q9_ColorFinish_ExteriorFramePaintColors Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", parentQuestionGroup, Me.Q9_ColorFinish_ExteriorFramePaintColors)
				End If
				If Me.Q10_ColorFinish_ExteriorFrameStopperColor Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", parentQuestionGroup, Me.Q10_ColorFinish_ExteriorFrameStopperColor)
				End If
			End If

			' All seven answers are copied after every lookup has finished, so each one reflects
			' its final source.
			If Me.Q2_ColorFinish_Paint IsNot Nothing Then
				Me.QV2_ColorFinish_PaintAnswer = Me.Q2_ColorFinish_Paint.CurrentAnswerBackendName
			End If
			If Me.Q3_ColorFinish_FrameOptionsColor IsNot Nothing Then
				Me.QV3_ColorFinish_FrameOptionsColorAnswer = Me.Q3_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
			End If
			If Me.Q6_ColorFinish_PaintColor IsNot Nothing Then
				Me.QV6_ColorFinish_PaintColorAnswer = Me.Q6_ColorFinish_PaintColor.CurrentAnswerBackendName
			End If
			If Me.Q7_ColorFinish_ExteriorPaintColor IsNot Nothing Then
				Me.QV7_ColorFinish_ExteriorPaintColorAnswer = Me.Q7_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
			End If
			If Me.Q8_ColorFinish_ExteriorColor IsNot Nothing Then
				Me.QV8_ColorFinish_ExteriorColorAnswer = Me.Q8_ColorFinish_ExteriorColor.CurrentAnswerBackendName
			End If
			If Me.Q9_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
				Me.QV9_ColorFinish_ExteriorFramePaintColorsAnswer = Me.Q9_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
			End If
			If Me.Q10_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then
				Me.QV10_ColorFinish_ExteriorFrameStopperColorAnswer = Me.Q10_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
			End If
		End Sub

		Public Group4_Frame As QuestionGroup

		Public Q5_Frame_ExteriorFrameMaterial As Question
		Public QV5_Frame_ExteriorFrameMaterialAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If Me.oWindow Is Nothing Then Return
			' Reads only "Exterior Frame Material" from the "Frame" group, which
			' WindowInfo_WNAIV45 also reads under a different field number.
			Me.Group4_Frame = Me.oWindow.QuestionGroups.Item("Frame")
			If Me.Group4_Frame IsNot Nothing Then
				Me.Q5_Frame_ExteriorFrameMaterial = Me.Group4_Frame.Questions.Item("Exterior Frame Material")
			End If

			If Me.oWindow.ParentWindow IsNot Nothing Then
				' Look for Questions in the ParentWindow.
				Dim parentQuestionGroup As QuestionGroup = Nothing
				If Me.Q5_Frame_ExteriorFrameMaterial Is Nothing Then
					' If neither the window nor its parent has this question, both Q5 and QV5
					' remain Nothing.
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", parentQuestionGroup, Me.Q5_Frame_ExteriorFrameMaterial)
				End If
			End If

			If Me.Q5_Frame_ExteriorFrameMaterial IsNot Nothing Then
				Me.QV5_Frame_ExteriorFrameMaterialAnswer = Me.Q5_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
			End If
		End Sub

		Public Group11_UnitType As QuestionGroup

		Public Q12_UnitType_MastergrainFrame As Question
		Public QV12_UnitType_MastergrainFrameAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions3()
			If Me.oWindow Is Nothing Then Return
			' The "Unit Type" group supplies only the "Mastergrain Frame" question in this class.
			Me.Group11_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
			If Me.Group11_UnitType IsNot Nothing Then
				Me.Q12_UnitType_MastergrainFrame = Me.Group11_UnitType.Questions.Item("Mastergrain Frame")
			End If

			If Me.oWindow.ParentWindow IsNot Nothing Then
				' Look for Questions in the ParentWindow.
				Dim parentQuestionGroup As QuestionGroup = Nothing
				If Me.Q12_UnitType_MastergrainFrame Is Nothing Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", parentQuestionGroup, Me.Q12_UnitType_MastergrainFrame)
				End If
			End If

			' The answer is captured once at construction, so a later change to this question is
			' not visible through QV12.
			If Me.Q12_UnitType_MastergrainFrame IsNot Nothing Then
				Me.QV12_UnitType_MastergrainFrameAnswer = Me.Q12_UnitType_MastergrainFrame.CurrentAnswerBackendName
			End If
		End Sub

	End Class

	Partial Private Class WindowInfo_WNAIV35

		''' <summary>
		''' WindowInfo_WNAIV35 lays out the same Qn/QVn pairing under four question-group fields.
		''' The numbers in the names come from one sequence shared by groups and questions, so gaps
		''' inside a group, such as Q3 followed by Q7, are expected.
		''' </summary>
		Public oWindow As AWindow

		''' <summary>
		''' Colour/finish group, whose questions cover paint, stain and glass-moulding colours.
		''' </summary>
		Public Group1_ColorFinish As QuestionGroup

		''' <summary>
		''' Each Qn is declared next to QVn, so the backend-name string for a question is always the
		''' QVn with the same number.
		''' </summary>
		Public Q2_ColorFinish_Paint As Question
		Public QV2_ColorFinish_PaintAnswer As String
		Public Q3_ColorFinish_PaintColor As Question
		Public QV3_ColorFinish_PaintColorAnswer As String
		Public Q7_ColorFinish_ExteriorPaintColor As Question
		Public QV7_ColorFinish_ExteriorPaintColorAnswer As String
		Public Q8_ColorFinish_ExteriorColor As Question
		Public QV8_ColorFinish_ExteriorColorAnswer As String
		Public Q9_ColorFinish_InteriorPaintColor As Question
		Public QV9_ColorFinish_InteriorPaintColorAnswer As String
		Public Q10_ColorFinish_InteriorColor As Question
		Public QV10_ColorFinish_InteriorColorAnswer As String
		Public Q11_ColorFinish_ExteriorGlassMouldingPaintColors As Question
		Public QV11_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer As String
		Public Q12_ColorFinish_InteriorGlassMouldingPaintColors As Question
		Public QV12_ColorFinish_InteriorGlassMouldingPaintColorsAnswer As String
		''' <summary>
		''' Numbered 23, after the door-panel and sidelite questions, because the shared sequence
		''' continues across all groups.
		''' </summary>
		Public Q23_ColorFinish_ExteriorFiberglassSlabPainting As Question
		Public QV23_ColorFinish_ExteriorFiberglassSlabPaintingAnswer As String
		Public Q26_ColorFinish_ExteriorGlassMouldingPainting As Question
		Public QV26_ColorFinish_ExteriorGlassMouldingPaintingAnswer As String
		Public Q27_ColorFinish_Stainingmode As Question
		Public QV27_ColorFinish_StainingmodeAnswer As String
		Public Q28_ColorFinish_Stain As Question
		Public QV28_ColorFinish_StainAnswer As String
		Public Q29_ColorFinish_ExteriorStainColor As Question
		Public QV29_ColorFinish_ExteriorStainColorAnswer As String
		Public Q30_ColorFinish_FactoryStainColor As Question
		Public QV30_ColorFinish_FactoryStainColorAnswer As String

		''' <summary>
		''' Unit-type group, holding swing orientation, unit type, slab material and door texture.
		''' </summary>
		Public Group4_UnitType As QuestionGroup

		Public Q5_UnitType_SwingOrientation As Question
		Public QV5_UnitType_SwingOrientationAnswer As String
		Public Q6_UnitType_UnitType As Question
		Public QV6_UnitType_UnitTypeAnswer As String
		Public Q22_UnitType_SlabMaterial As Question
		Public QV22_UnitType_SlabMaterialAnswer As String
		Public Q31_UnitType_FiberglassDoorTexture As Question
		Public QV31_UnitType_FiberglassDoorTextureAnswer As String

		''' <summary>
		''' Door-panel group, covering the glazing method, three glass-name questions and the glass
		''' moulding.
		''' </summary>
		Public Group13_DoorPanel As QuestionGroup

		Public Q14_DoorPanel_StandardGlazingMethod As Question
		Public QV14_DoorPanel_StandardGlazingMethodAnswer As String
		Public Q15_DoorPanel_NovatechGlassName As Question
		Public QV15_DoorPanel_NovatechGlassNameAnswer As String
		Public Q16_DoorPanel_SpecialtyGlassName As Question
		Public QV16_DoorPanel_SpecialtyGlassNameAnswer As String
		Public Q17_DoorPanel_VerreSelectGlassName As Question
		Public QV17_DoorPanel_VerreSelectGlassNameAnswer As String
		Public Q24_DoorPanel_GlassMoulding As Question
		Public QV24_DoorPanel_GlassMouldingAnswer As String

		''' <summary>
		''' Sidelite-panel group. Its glass-name questions parallel the door-panel ones but have
		''' their own fields and numbers.
		''' </summary>
		Public Group18_SidelitePanel As QuestionGroup

		Public Q19_SidelitePanel_SideliteNovatechGlassName As Question
		Public QV19_SidelitePanel_SideliteNovatechGlassNameAnswer As String
		Public Q20_SidelitePanel_SideliteSpecialtyGlassName As Question
		Public QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer As String
		Public Q21_SidelitePanel_SideliteVerreSelectGlassName As Question
		Public QV21_SidelitePanel_SideliteVerreSelectGlassNameAnswer As String
		''' <summary>
		''' Numbered 25, just after the door panel's Q24 glass moulding, again because of the shared
		''' sequence.
		''' </summary>
		Public Q25_SidelitePanel_SideliteGlassMoulding As Question
		Public QV25_SidelitePanel_SideliteGlassMouldingAnswer As String

	End Class

End Class
