' Declares private holder classes, nested in the bill-of-materials script, that each wrap one
' AWindow and at construction copy a fixed set of question answers, dimension values and product
' data out of it into public fields. Every constructor stores the window first and then runs its
' Init methods, each of which returns at once when the window is Nothing, so fields keep their
' defaults. A question is looked up by group and question name on the window itself, and only when
' that yields Nothing is the parent window's FindQuestion tried. The backend answer name is then
' read once into a matching QV string, and dimensions land in Single fields that keep -1 when not
' found.
Option Strict Off
Option Explicit On

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Holds two questions from two different groups, "Frame" and "Unit Type", each filled by its
	''' own Init method, plus five CF flag pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV582
		''' <summary>
		''' Source of every lookup; a Nothing window leaves each question, group and answer field
		''' below at Nothing.
		''' </summary>
		Public oWindow As AWindow

		''' <summary>
		''' CFNotSet_ starts True and CF_ starts False; the constructor assigns neither, so both
		''' keep these defaults until other code sets them.
		''' </summary>
		Public CFNotSet_A11I519Csl As Boolean = True
		Public CF_A11I519Csl As Boolean
		Public CFNotSet_AcI589Clt As Boolean = True
		Public CF_AcI589Clt As Boolean
		Public CFNotSet_AcI589Crt As Boolean = True
		Public CF_AcI589Crt As Boolean
		Public CFNotSet_AcI621Csa As Boolean = True
		Public CF_AcI621Csa As Boolean
		Public CFNotSet_AcI621Crt As Boolean = True
		Public CF_AcI621Crt As Boolean


		''' <summary>
		''' Each question comes as a triple: the group it was found in, the Question object, and a
		''' QV string holding its backend answer name.
		''' </summary>
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_PVCMultipurposemoulding As Question
		Public QV2_Frame_PVCMultipurposemouldingAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			' Guard shared by every Init method, so they can run in any order without null checks
			' of their own.
			If oWindow Is Nothing Then
				Return
			End If

			' The group indexer is treated as returning Nothing for an absent group, which is why
			' the question lookup below is guarded.
			Group1_Frame = oWindow.QuestionGroups("Frame")
			If Group1_Frame IsNot Nothing Then
				Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
			End If

			' Parent fallback runs only when there is a parent and the local lookup left the
			' question Nothing; with no parent, a missing local question stays Nothing.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q2_Frame_PVCMultipurposemoulding Is Nothing Then
					' The question field is passed to FindQuestion and tested again afterwards, so
					' a hit in the parent comes back through that argument; iQG only fills the
					' group slot of the call.
					oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", iQG, Q2_Frame_PVCMultipurposemoulding)
				End If
			End If

			' The answer is read once here, after any fallback, so it reflects whichever window
			' supplied the question; later changes to the answer do not reach this string.
			If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then
				QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
			End If
		End Sub

		''' <summary>
		''' Second lookup, same pattern as InitQuestions1 but for the "Unit Type" group.
		''' </summary>
		Public Group3_UnitType As QuestionGroup
		Public Q4_UnitType_MullingConstructionMethod As Question
		Public QV4_UnitType_MullingConstructionMethodAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then
				Return
			End If

			Group3_UnitType = oWindow.QuestionGroups("Unit Type")
			If Group3_UnitType IsNot Nothing Then
				Q4_UnitType_MullingConstructionMethod = Group3_UnitType.Questions("Mulling Construction Method")
			End If

			' A "Unit Type" group that exists locally but lacks this question still triggers the
			' parent search, since the test is on the question, not the group.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q4_UnitType_MullingConstructionMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", iQG, Q4_UnitType_MullingConstructionMethod)
				End If
			End If

			If Q4_UnitType_MullingConstructionMethod IsNot Nothing Then
				QV4_UnitType_MullingConstructionMethodAnswer = Q4_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
		End Sub


		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			' Both methods read only oWindow and write separate fields, so their order does not
			' matter; oWindow must be assigned before them because both guard on it.
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

	''' <summary>
	''' Smallest holder: it captures only the window's product type and one CF pair, with no
	''' question or dimension lookups.
	''' </summary>
	Private Class WindowInfo_WNAIV581
		Public oWindow As AWindow

		''' <summary>
		''' Left at the enum's default value when the window is Nothing, because InitOtherFields
		''' returns before reading ProductType.
		''' </summary>
		Public iPType As ProductTypes

		Public CFNotSet_AcI621Csa As Boolean = True
		Public CF_AcI621Csa As Boolean


		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
				Return
			End If

			iPType = oWindow.ProductType
		End Sub


		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
		End Sub
	End Class

	''' <summary>
	''' Same two questions and lookup steps as WindowInfo_WNAIV582, with a different, larger set of
	''' CF pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV583
		Public oWindow As AWindow

		Public CFNotSet_A11I517C1 As Boolean = True
		Public CF_A11I517C1 As Boolean
		Public CFNotSet_A11I517C2 As Boolean = True
		Public CF_A11I517C2 As Boolean
		Public CFNotSet_A11I517C3 As Boolean = True
		Public CF_A11I517C3 As Boolean
		Public CFNotSet_A11I517C4 As Boolean = True
		Public CF_A11I517C4 As Boolean
		Public CFNotSet_A11I519Csl As Boolean = True
		Public CF_A11I519Csl As Boolean
		Public CFNotSet_AcI589Crt As Boolean = True
		Public CF_AcI589Crt As Boolean
		Public CFNotSet_AcI621Csa As Boolean = True
		Public CF_AcI621Csa As Boolean
		Public CFNotSet_AcI621Clt As Boolean = True
		Public CF_AcI621Clt As Boolean


		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_PVCMultipurposemoulding As Question
		Public QV2_Frame_PVCMultipurposemouldingAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If

			Group1_Frame = oWindow.QuestionGroups("Frame")
			If Group1_Frame IsNot Nothing Then
				Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
			End If

			' If the "Frame" group lookup gave Nothing, the parent search is the only remaining
			' source for this question.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q2_Frame_PVCMultipurposemoulding Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", iQG, Q2_Frame_PVCMultipurposemoulding)
				End If
			End If

			If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then
				QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
			End If
		End Sub

		Public Group3_UnitType As QuestionGroup
		Public Q4_UnitType_MullingConstructionMethod As Question
		Public QV4_UnitType_MullingConstructionMethodAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then
				Return
			End If

			Group3_UnitType = oWindow.QuestionGroups("Unit Type")
			If Group3_UnitType IsNot Nothing Then
				Q4_UnitType_MullingConstructionMethod = Group3_UnitType.Questions("Mulling Construction Method")
			End If

			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q4_UnitType_MullingConstructionMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", iQG, Q4_UnitType_MullingConstructionMethod)
				End If
			End If

			If Q4_UnitType_MullingConstructionMethod IsNot Nothing Then
				QV4_UnitType_MullingConstructionMethodAnswer = Q4_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
		End Sub


		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			' Order is free here for the same reason as in the other holders: each step touches
			' only its own fields.
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

	''' <summary>
	''' Broadest holder: product type, four questions from three groups, one sidelite question and
	''' two dimensions, filled by six Init methods.
	''' </summary>
	Private Class WindowInfo_WNAIV580
		Public oWindow As AWindow

		Public iPType As ProductTypes

		Public CFNotSet_AcI621Cfd As Boolean = True
		Public CF_AcI621Cfd As Boolean
		Public CFNotSet_AcI621Csa As Boolean = True
		Public CF_AcI621Csa As Boolean
		Public CFNotSet_AcI621Clt As Boolean = True
		Public CF_AcI621Clt As Boolean
		Public CFNotSet_AcI621Crt As Boolean = True
		Public CF_AcI621Crt As Boolean


		''' <summary>
		''' Two questions share the "Unit Type" group, so one group lookup serves both.
		''' </summary>
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_DirectSetSideliteOptions As Question
		Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String
		Public Q6_UnitType_SwingOrientation As Question
		Public QV6_UnitType_SwingOrientationAnswer As String

		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
				Return
			End If

			iPType = oWindow.ProductType
		End Sub


		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If

			Group1_UnitType = oWindow.QuestionGroups("Unit Type")
			If Group1_UnitType IsNot Nothing Then
				Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
				Q6_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
			End If

			' The two fallbacks are independent; for example, if the local group has "Swing
			' Orientation" but not "Direct Set Sidelite Options", only the latter is searched in
			' the parent.
			If oWindow.ParentWindow IsNot Nothing Then
				' One iQG variable serves both parent calls below; only the question results are
				' kept.
				Dim iQG As QuestionGroup = Nothing
				If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", iQG, Q2_UnitType_DirectSetSideliteOptions)
				End If

				If Q6_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", iQG, Q6_UnitType_SwingOrientation)
				End If
			End If

			If Q2_UnitType_DirectSetSideliteOptions IsNot Nothing Then
				QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
			End If
			If Q6_UnitType_SwingOrientation IsNot Nothing Then
				QV6_UnitType_SwingOrientationAnswer = Q6_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
		End Sub

		''' <summary>
		''' "Sidelite Panel" is a separate group from "Door Panel", each with its own custom-slab
		''' question.
		''' </summary>
		Public Group4_SidelitePanel As QuestionGroup
		Public Q5_SidelitePanel_SideliteCustomSlabMadeToOrder As Question
		Public QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then
				Return
			End If

			Group4_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
			If Group4_SidelitePanel IsNot Nothing Then
				Q5_SidelitePanel_SideliteCustomSlabMadeToOrder = Group4_SidelitePanel.Questions("Sidelite Custom Slab Made To Order")
			End If

			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q5_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", iQG, Q5_SidelitePanel_SideliteCustomSlabMadeToOrder)
				End If
			End If

			If Q5_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then
				QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Q5_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
			End If
		End Sub

		''' <summary>
		''' Group7_Frame and the "Frame" lookup are independent of the "Unit Type" group read in
		''' InitQuestions1.
		''' </summary>
		Public Group7_Frame As QuestionGroup
		Public Q8_Frame_SillType As Question
		Public QV8_Frame_SillTypeAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions3()
			If oWindow Is Nothing Then
				Return
			End If

			Group7_Frame = oWindow.QuestionGroups("Frame")
			If Group7_Frame IsNot Nothing Then
				Q8_Frame_SillType = Group7_Frame.Questions("Sill Type")
			End If

			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q8_Frame_SillType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", iQG, Q8_Frame_SillType)
				End If
			End If

			If Q8_Frame_SillType IsNot Nothing Then
				QV8_Frame_SillTypeAnswer = Q8_Frame_SillType.CurrentAnswerBackendName
			End If
		End Sub

		''' <summary>
		''' Looks up "Custom Slab Made To Order" in "Door Panel", distinct from the sidelite
		''' question of the same kind.
		''' </summary>
		Public Group9_DoorPanel As QuestionGroup
		Public Q10_DoorPanel_CustomSlabMadeToOrder As Question
		Public QV10_DoorPanel_CustomSlabMadeToOrderAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions4()
			If oWindow Is Nothing Then
				Return
			End If

			Group9_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Group9_DoorPanel IsNot Nothing Then
				Q10_DoorPanel_CustomSlabMadeToOrder = Group9_DoorPanel.Questions("Custom Slab Made To Order")
			End If

			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q10_DoorPanel_CustomSlabMadeToOrder Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", iQG, Q10_DoorPanel_CustomSlabMadeToOrder)
				End If
			End If

			If Q10_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
				QV10_DoorPanel_CustomSlabMadeToOrderAnswer = Q10_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
			End If
		End Sub

		''' <summary>
		''' Dimensions come from the window alone; unlike questions there is no parent fallback
		''' here.
		''' </summary>
		Public D3_SideliteCallWidthFree As Dimension
		''' <summary>
		''' -1 marks a dimension that was not found; for example, a window without "Sidelite Call
		''' Width" keeps DV3 at -1, while one whose dimension Value is 12 sets DV3 to 12.
		''' </summary>
		Public DV3_SideliteCallWidthValue As Single = -1

		Public D11_CallHeightFree As Dimension
		Public DV11_CallHeightValue As Single = -1

		<JitInPKCaching()> _
		Private Sub InitDimensions()
			If oWindow Is Nothing Then
				Return
			End If

			' FindDimension receives the field to fill, and Value is copied only when the field is
			' non-Nothing afterwards; a missing first dimension does not stop the second from
			' being read.
			oWindow.FindDimension("Sidelite Call Width", D3_SideliteCallWidthFree)
			If D3_SideliteCallWidthFree IsNot Nothing Then
				DV3_SideliteCallWidthValue = D3_SideliteCallWidthFree.Value
			End If
			oWindow.FindDimension("Call Height", D11_CallHeightFree)
			If D11_CallHeightFree IsNot Nothing Then
				DV11_CallHeightValue = D11_CallHeightFree.Value
			End If
		End Sub


		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			' All six steps read only oWindow and fill their own fields; a Nothing window makes
			' each return at once, leaving answers Nothing, iPType at its default and both
			' dimension values at -1.
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitQuestions3()
			InitQuestions4()
			InitDimensions()
		End Sub
	End Class

	''' <summary>
	''' Reads only "Swing Orientation" from "Unit Type", alongside a single CF pair.
	''' </summary>
	Private Class WindowInfo_WNAIV44
		Public oWindow As AWindow

		Public CFNotSet_IsClientFrench As Boolean = True
		Public CF_IsClientFrench As Boolean


		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_SwingOrientation As Question
		Public QV2_UnitType_SwingOrientationAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If

			Group1_UnitType = oWindow.QuestionGroups("Unit Type")
			If Group1_UnitType IsNot Nothing Then
				Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
			End If

			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				' With no local group or question, this parent call is the only other source; if
				' it also fails, QV2 stays Nothing rather than an empty string.
				If Q2_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", iQG, Q2_UnitType_SwingOrientation)
				End If
			End If

			If Q2_UnitType_SwingOrientation IsNot Nothing Then
				QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
		End Sub


		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
		End Sub
	End Class

	''' <summary>
	''' Same single-question shape as WindowInfo_WNAIV44, differing only in its CF pair.
	''' </summary>
	Private Class WindowInfo_WNAIV489
		Public oWindow As AWindow

		Public CFNotSet_AcI674Cas As Boolean = True
		Public CF_AcI674Cas As Boolean


		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_SwingOrientation As Question
		Public QV2_UnitType_SwingOrientationAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If

			Group1_UnitType = oWindow.QuestionGroups("Unit Type")
			If Group1_UnitType IsNot Nothing Then
				Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
			End If

			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q2_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", iQG, Q2_UnitType_SwingOrientation)
				End If
			End If

			' The backend answer name is copied once at construction, not kept in sync with the
			' question.
			If Q2_UnitType_SwingOrientation IsNot Nothing Then
				QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
		End Sub


		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
		End Sub
	End Class

	''' <summary>
	''' Reads two "Frame" questions and one "Unit Type" question, with no CF pairs or dimensions.
	''' </summary>
	Private Class WindowInfo_WNAIV693
		Public oWindow As AWindow


		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_SillType As Question
		Public QV2_Frame_SillTypeAnswer As String
		Public Q5_Frame_ThermalBreakColor As Question
		Public QV5_Frame_ThermalBreakColorAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If

			Group1_Frame = oWindow.QuestionGroups("Frame")
			If Group1_Frame IsNot Nothing Then
				Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
				Q5_Frame_ThermalBreakColor = Group1_Frame.Questions("Thermal Break Color")
			End If

			' Each "Frame" question falls back on its own, so one may come from this window and
			' the other from the parent.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q2_Frame_SillType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", iQG, Q2_Frame_SillType)
				End If

				If Q5_Frame_ThermalBreakColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Thermal Break Color", iQG, Q5_Frame_ThermalBreakColor)
				End If
			End If

			If Q2_Frame_SillType IsNot Nothing Then
				QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
			End If
			If Q5_Frame_ThermalBreakColor IsNot Nothing Then
				QV5_Frame_ThermalBreakColorAnswer = Q5_Frame_ThermalBreakColor.CurrentAnswerBackendName
			End If
		End Sub

		Public Group3_UnitType As QuestionGroup
		Public Q4_UnitType_SwingOrientation As Question
		Public QV4_UnitType_SwingOrientationAnswer As String

		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then
				Return
			End If

			Group3_UnitType = oWindow.QuestionGroups("Unit Type")
			If Group3_UnitType IsNot Nothing Then
				Q4_UnitType_SwingOrientation = Group3_UnitType.Questions("Swing Orientation")
			End If

			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q4_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", iQG, Q4_UnitType_SwingOrientation)
				End If
			End If

			If Q4_UnitType_SwingOrientation IsNot Nothing Then
				QV4_UnitType_SwingOrientationAnswer = Q4_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
		End Sub


		<JitInPKCaching()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			' The first step fills the Frame fields and the second the Unit Type fields; neither
			' reads the other's results.
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

	Partial Private Class WindowInfo_WNAIV587
		''' <summary>
		''' Partial class: its fields and methods are combined with the rest of its declaration when
		''' compiled.
		''' </summary>
		Public oWindow As AWindow

		''' <summary>
		''' Stays 0 when no grille pattern is found, so 0 covers both a pattern whose GPI is 0 and
		''' no pattern at all.
		''' </summary>
		Public iGPI As Integer

		Public CF_AcI590Ctypical As Boolean


		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_StandardGlazingMethod As Question
		Public QV2_DoorPanel_StandardGlazingMethodAnswer As String
		Public Q5_DoorPanel_GlassSize As Question
		Public QV5_DoorPanel_GlassSizeAnswer As String
		Public Q7_DoorPanel_StandardGlassStrength As Question
		Public QV7_DoorPanel_StandardGlassStrengthAnswer As String
		Public Q9_DoorPanel_StandardGlazingType As Question
		Public QV9_DoorPanel_StandardGlazingTypeAnswer As String
		Public Q10_DoorPanel_EnergeticGlass As Question
		Public QV10_DoorPanel_EnergeticGlassAnswer As String
		Public Q15_DoorPanel_DoorGlassFamily As Question
		Public QV15_DoorPanel_DoorGlassFamilyAnswer As String

		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then
				Return
			End If

			iPType = oWindow.ProductType
			' Grille pattern, product type and questions are gathered separately; this method does
			' no question lookup.
			Dim iGP As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
			If iGP IsNot Nothing Then
				iGPI = iGP.GPI
			End If
		End Sub


		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then
				Return
			End If

			' Six "Door Panel" questions come from one group lookup; if the group is missing, all
			' six depend on the parent fallback.
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Group1_DoorPanel IsNot Nothing Then
				Q2_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions("Standard Glazing Method")
				Q5_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
				Q7_DoorPanel_StandardGlassStrength = Group1_DoorPanel.Questions("Standard Glass Strength")
				Q9_DoorPanel_StandardGlazingType = Group1_DoorPanel.Questions("Standard Glazing Type")
				Q10_DoorPanel_EnergeticGlass = Group1_DoorPanel.Questions("Energetic Glass")
				Q15_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
			End If

			' Only questions still Nothing are searched in the parent; for example, if the group
			' exists but lacks "Glass Size", only Q5 is fetched there and the other five keep
			' their local questions.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim iQG As QuestionGroup = Nothing
				If Q2_DoorPanel_StandardGlazingMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", iQG, Q2_DoorPanel_StandardGlazingMethod)
				End If

				If Q5_DoorPanel_GlassSize Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", iQG, Q5_DoorPanel_GlassSize)
				End If

				If Q7_DoorPanel_StandardGlassStrength Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glass Strength", iQG, Q7_DoorPanel_StandardGlassStrength)
				End If

				If Q9_DoorPanel_StandardGlazingType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", iQG, Q9_DoorPanel_StandardGlazingType)
				End If

				If Q10_DoorPanel_EnergeticGlass Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", iQG, Q10_DoorPanel_EnergeticGlass)
				End If

				If Q15_DoorPanel_DoorGlassFamily Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", iQG, Q15_DoorPanel_DoorGlassFamily)
				End If
			End If

			' Answers are read after all fallbacks so each QV string matches the window that
			' supplied its question; a question found nowhere leaves its string Nothing.
			If Q2_DoorPanel_StandardGlazingMethod IsNot Nothing Then
				QV2_DoorPanel_StandardGlazingMethodAnswer = Q2_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
			End If
			If Q5_DoorPanel_GlassSize IsNot Nothing Then
				QV5_DoorPanel_GlassSizeAnswer = Q5_DoorPanel_GlassSize.CurrentAnswerBackendName
			End If
			If Q7_DoorPanel_StandardGlassStrength IsNot Nothing Then
				QV7_DoorPanel_StandardGlassStrengthAnswer = Q7_DoorPanel_StandardGlassStrength.CurrentAnswerBackendName
			End If
			If Q9_DoorPanel_StandardGlazingType IsNot Nothing Then
				QV9_DoorPanel_StandardGlazingTypeAnswer = Q9_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
			End If
			If Q10_DoorPanel_EnergeticGlass IsNot Nothing Then
				QV10_DoorPanel_EnergeticGlassAnswer = Q10_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
			End If
			If Q15_DoorPanel_DoorGlassFamily IsNot Nothing Then
				QV15_DoorPanel_DoorGlassFamilyAnswer = Q15_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If
		End Sub

		''' <summary>
		''' Sidelite counterparts of the Door Panel questions, each Question field paired with a QV
		''' string for its backend answer name.
		''' </summary>
		Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SideliteStandardGlazingMethod As Question
		Public QV4_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
		Public Q6_SidelitePanel_SideliteGlassSize As Question
		Public QV6_SidelitePanel_SideliteGlassSizeAnswer As String
		Public Q8_SidelitePanel_SideliteStandardGlassStrength As Question
		Public QV8_SidelitePanel_SideliteStandardGlassStrengthAnswer As String
		Public Q11_SidelitePanel_SideliteStandardGlazingType As Question
		Public QV11_SidelitePanel_SideliteStandardGlazingTypeAnswer As String
		Public Q12_SidelitePanel_SideliteEnergeticGlass As Question
		Public QV12_SidelitePanel_SideliteEnergeticGlassAnswer As String

	End Class

End Class
