' Builds small per-window objects, one nested class per window key, that hold values read once
' from an AWindow. Each constructor stores the window and then runs its init methods in a fixed
' order. InitOtherFields copies plain properties such as the series ID or product type. Each
' InitQuestions method looks up named questions in the window's own question groups, falls back to
' the parent window when they are absent, and copies every found answer's backend name into a
' string field. A Nothing window, or a question found nowhere, leaves the related fields at
' Nothing, 0 or False.
Option Strict Off
Option Explicit On

Imports ZALDETIA.Common.VBTools
Imports ZALDETIA.Common.VBTools.ErrorHandling
Imports WeltaRia.FileOps
Imports ZALDETIA.Language.LanguageTranslation
Imports WeltaRia

Partial Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials 
#Region " Auto-Generated Script. Do not modify this region directly. "
#Region " Header Range Code for Class WNAIE738 "
	Partial Private Class WindowInfo_WNAIE738
	''' <summary>
	''' Resolves the bottom frame-prep question in two steps: first by group and question name on
	''' this window, then, only if that failed, through the parent window's FindQuestion. The answer
	''' is read once here, and nothing in this method refreshes QV2_Frame_PrepforBMBottomAnswer if
	''' the question's answer changes later.
	''' </summary>
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			' Without a window there is nothing to look up, so the question and answer fields keep
			' their default Nothing.
			If oWindow Is Nothing Then Exit Sub
			' The group may be absent for this window, which is why the question lookup below is
			' guarded; a missing group still lets the parent fallback run.
			Group1_Frame = oWindow.QuestionGroups.Item("Frame")
			If Not Group1_Frame Is Nothing Then
				Q2_Frame_PrepforBMBottom = Group1_Frame.Questions.Item("Prep for BM (Bottom)")
			End If
			' Only windows with a parent get a second chance; a top-level window whose own groups
			' lack the question ends with Q2_Frame_PrepforBMBottom still Nothing.
			If Not oWindow.ParentWindow Is Nothing Then
				' Receives the group that FindQuestion matched, but it is never read afterward;
				' Group1_Frame keeps the result of the direct lookup, so it can be Nothing even
				' when the question was found on the parent.
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				' Skipped when the direct lookup succeeded, so the window's own question always
				' wins over a parent question of the same name.
				If Q2_Frame_PrepforBMBottom Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Bottom)", _
				    pWhateverQuestionGroup, Q2_Frame_PrepforBMBottom)
			End If
			' Stores the backend name, not the displayed text, so any comparison against this
			' field must use backend names; when no question was found the answer stays Nothing
			' rather than an empty string.
			If Not Q2_Frame_PrepforBMBottom Is Nothing Then QV2_Frame_PrepforBMBottomAnswer = Q2_Frame_PrepforBMBottom.CurrentAnswerBackendName
		End Sub
	''' <summary>
	''' oWindow must be assigned before InitQuestions1 runs, because that method reads the field and
	''' exits early when it is Nothing.
	''' </summary>
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE735 "
	''' <summary>
	''' Same two-step lookup as the bottom variant, applied to the left frame-prep question in the
	''' "Frame" group.
	''' </summary>
	Private Class WindowInfo_WNAIE735
		Public oWindow As AWindow
		Public Group1_Frame As QuestionGroup
		''' <summary>
		''' Stays Nothing if neither this window nor its parent has the question;
		''' QV2_Frame_PrepforBMLeftAnswer is then also Nothing.
		''' </summary>
		Public Q2_Frame_PrepforBMLeft As Question
		Public QV2_Frame_PrepforBMLeftAnswer As String
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Frame = oWindow.QuestionGroups.Item("Frame")
			If Not Group1_Frame Is Nothing Then
				Q2_Frame_PrepforBMLeft = Group1_Frame.Questions.Item("Prep for BM (Left)")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				If Q2_Frame_PrepforBMLeft Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Left)", _
				    pWhateverQuestionGroup, Q2_Frame_PrepforBMLeft)
			End If
			If Not Q2_Frame_PrepforBMLeft Is Nothing Then QV2_Frame_PrepforBMLeftAnswer = Q2_Frame_PrepforBMLeft.CurrentAnswerBackendName
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE736 "
	''' <summary>
	''' Same two-step lookup, applied to the right frame-prep question in the "Frame" group.
	''' </summary>
	Private Class WindowInfo_WNAIE736
		Public oWindow As AWindow
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_PrepforBMRight As Question
		Public QV2_Frame_PrepforBMRightAnswer As String
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Frame = oWindow.QuestionGroups.Item("Frame")
			If Not Group1_Frame Is Nothing Then
				Q2_Frame_PrepforBMRight = Group1_Frame.Questions.Item("Prep for BM (Right)")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				If Q2_Frame_PrepforBMRight Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Right)", _
				    pWhateverQuestionGroup, Q2_Frame_PrepforBMRight)
			End If
			' Nothing when the right frame-prep question exists on neither the window nor its
			' parent.
			If Not Q2_Frame_PrepforBMRight Is Nothing Then QV2_Frame_PrepforBMRightAnswer = Q2_Frame_PrepforBMRight.CurrentAnswerBackendName
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE737 "
	''' <summary>
	''' Same two-step lookup, applied to the top frame-prep question in the "Frame" group.
	''' </summary>
	Private Class WindowInfo_WNAIE737
		Public oWindow As AWindow
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_PrepforBMTop As Question
		Public QV2_Frame_PrepforBMTopAnswer As String
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Frame = oWindow.QuestionGroups.Item("Frame")
			If Not Group1_Frame Is Nothing Then
				Q2_Frame_PrepforBMTop = Group1_Frame.Questions.Item("Prep for BM (Top)")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				If Q2_Frame_PrepforBMTop Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Top)", _
				    pWhateverQuestionGroup, Q2_Frame_PrepforBMTop)
			End If
			' Nothing when the top frame-prep question exists on neither the window nor its
			' parent.
			If Not Q2_Frame_PrepforBMTop Is Nothing Then QV2_Frame_PrepforBMTopAnswer = Q2_Frame_PrepforBMTop.CurrentAnswerBackendName
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE523 "
	''' <summary>
	''' Holds only the window's series ID; no questions are resolved.
	''' </summary>
	Private Class WindowInfo_WNAIE523
		Public oWindow As AWindow
		''' <summary>
		''' Left at 0 when the constructor gets a Nothing window; check oWindow to tell that case
		''' apart from a real series ID.
		''' </summary>
		Public iSeriesID As Integer
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE998 "
	''' <summary>
	''' Captures the base product type together with glass family, glazing method and glazing type
	''' for both the door panel and the sidelite panel. The two panels are resolved by separate
	''' methods, so a missing door group does not affect the sidelite lookups.
	''' </summary>
	Private Class WindowInfo_WNAIE998
		Public oWindow As AWindow
		''' <summary>
		''' The explicit 0 is also the value kept when oWindow is Nothing, because InitOtherFields
		''' then returns before reading BaseProductType.
		''' </summary>
		Public iBasePType As ProductTypes = 0
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_DoorGlassFamily As Question
		Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
		Public Q3_DoorPanel_StandardGlazingMethod As Question
		Public QV3_DoorPanel_StandardGlazingMethodAnswer As String
		Public Q4_DoorPanel_StandardGlazingType As Question
		Public QV4_DoorPanel_StandardGlazingTypeAnswer As String
		Public Group5_SidelitePanel As QuestionGroup
		Public Q6_SidelitePanel_SideliteGlassFamily As Question
		Public QV6_SidelitePanel_SideliteGlassFamilyAnswer As String
		Public Q7_SidelitePanel_SideliteStandardGlazingMethod As Question
		Public QV7_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
		Public Q8_SidelitePanel_SideliteStandardGlazingType As Question
		Public QV8_SidelitePanel_SideliteStandardGlazingTypeAnswer As String
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			' Reads BaseProductType, a different window property from the ProductType read by
			' WindowInfo_WNAIE1125.
			iBasePType = oWindow.BaseProductType
		End Sub
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			' If "Door Panel" is missing, all three door questions skip the direct lookup and
			' depend entirely on the parent fallback.
			Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
				Q3_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions.Item("Standard Glazing Method")
				Q4_DoorPanel_StandardGlazingType = Group1_DoorPanel.Questions.Item("Standard Glazing Type")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				' The same variable is reused by all three FindQuestion calls below, and whatever
				' it holds afterward is never read.
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				' Each of the three questions falls back on its own, so a window can mix its own
				' answers with its parent's. For example, if only Door Glass Family is found
				' locally, the glazing method and type come from the parent.
				If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", _
				    pWhateverQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
				If Q3_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", _
				    pWhateverQuestionGroup, Q3_DoorPanel_StandardGlazingMethod)
				If Q4_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", _
				    pWhateverQuestionGroup, Q4_DoorPanel_StandardGlazingType)
			End If
			' Each answer is copied only when its question exists, so any subset of the three
			' answer fields can remain Nothing.
			If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			If Not Q3_DoorPanel_StandardGlazingMethod Is Nothing Then QV3_DoorPanel_StandardGlazingMethodAnswer = Q3_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
			If Not Q4_DoorPanel_StandardGlazingType Is Nothing Then QV4_DoorPanel_StandardGlazingTypeAnswer = Q4_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
		End Sub
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then Exit Sub
			' These question names differ from the door panel ones and are searched under the
			' "Sidelite Panel" group, both directly and in the parent fallback.
			Group5_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
			If Not Group5_SidelitePanel Is Nothing Then
				Q6_SidelitePanel_SideliteGlassFamily = Group5_SidelitePanel.Questions.Item("Sidelite Glass Family")
				Q7_SidelitePanel_SideliteStandardGlazingMethod = Group5_SidelitePanel.Questions.Item("Sidelite Standard Glazing Method")
				Q8_SidelitePanel_SideliteStandardGlazingType = Group5_SidelitePanel.Questions.Item("Sidelite Standard Glazing Type")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				' Like the door panel lookups, each sidelite question falls back to the parent
				' independently of the other two.
				If Q6_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", _
				    pWhateverQuestionGroup, Q6_SidelitePanel_SideliteGlassFamily)
				If Q7_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", _
				    pWhateverQuestionGroup, Q7_SidelitePanel_SideliteStandardGlazingMethod)
				If Q8_SidelitePanel_SideliteStandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", _
				    pWhateverQuestionGroup, Q8_SidelitePanel_SideliteStandardGlazingType)
			End If
			If Not Q6_SidelitePanel_SideliteGlassFamily Is Nothing Then QV6_SidelitePanel_SideliteGlassFamilyAnswer = Q6_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
			If Not Q7_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then QV7_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q7_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
			If Not Q8_SidelitePanel_SideliteStandardGlazingType Is Nothing Then QV8_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q8_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
		End Sub
	''' <summary>
	''' Each of the three init steps checks oWindow itself and none reads a field set by another, so
	''' each step fills its own fields whatever the others find.
	''' </summary>
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE999 "
	''' <summary>
	''' Field for field the same as WindowInfo_WNAIE998: base product type plus door and sidelite
	''' glass family, glazing method and glazing type, resolved with the same per-question parent
	''' fallback.
	''' </summary>
	Private Class WindowInfo_WNAIE999
		Public oWindow As AWindow
		Public iBasePType As ProductTypes = 0
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_DoorGlassFamily As Question
		Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
		Public Q3_DoorPanel_StandardGlazingMethod As Question
		Public QV3_DoorPanel_StandardGlazingMethodAnswer As String
		Public Q4_DoorPanel_StandardGlazingType As Question
		Public QV4_DoorPanel_StandardGlazingTypeAnswer As String
		Public Group5_SidelitePanel As QuestionGroup
		Public Q6_SidelitePanel_SideliteGlassFamily As Question
		Public QV6_SidelitePanel_SideliteGlassFamilyAnswer As String
		Public Q7_SidelitePanel_SideliteStandardGlazingMethod As Question
		Public QV7_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
		Public Q8_SidelitePanel_SideliteStandardGlazingType As Question
		Public QV8_SidelitePanel_SideliteStandardGlazingTypeAnswer As String
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			' A Nothing window leaves iBasePType at its initial 0.
			iBasePType = oWindow.BaseProductType
		End Sub
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
				Q3_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions.Item("Standard Glazing Method")
				Q4_DoorPanel_StandardGlazingType = Group1_DoorPanel.Questions.Item("Standard Glazing Type")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", _
				    pWhateverQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
				If Q3_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", _
				    pWhateverQuestionGroup, Q3_DoorPanel_StandardGlazingMethod)
				If Q4_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", _
				    pWhateverQuestionGroup, Q4_DoorPanel_StandardGlazingType)
			End If
			If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			If Not Q3_DoorPanel_StandardGlazingMethod Is Nothing Then QV3_DoorPanel_StandardGlazingMethodAnswer = Q3_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
			If Not Q4_DoorPanel_StandardGlazingType Is Nothing Then QV4_DoorPanel_StandardGlazingTypeAnswer = Q4_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
		End Sub
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then Exit Sub
			' A missing sidelite group leaves Group5_SidelitePanel Nothing, while the door group
			' fields set by InitQuestions1 are unaffected.
			Group5_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
			If Not Group5_SidelitePanel Is Nothing Then
				Q6_SidelitePanel_SideliteGlassFamily = Group5_SidelitePanel.Questions.Item("Sidelite Glass Family")
				Q7_SidelitePanel_SideliteStandardGlazingMethod = Group5_SidelitePanel.Questions.Item("Sidelite Standard Glazing Method")
				Q8_SidelitePanel_SideliteStandardGlazingType = Group5_SidelitePanel.Questions.Item("Sidelite Standard Glazing Type")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				If Q6_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", _
				    pWhateverQuestionGroup, Q6_SidelitePanel_SideliteGlassFamily)
				If Q7_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", _
				    pWhateverQuestionGroup, Q7_SidelitePanel_SideliteStandardGlazingMethod)
				If Q8_SidelitePanel_SideliteStandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", _
				    pWhateverQuestionGroup, Q8_SidelitePanel_SideliteStandardGlazingType)
			End If
			If Not Q6_SidelitePanel_SideliteGlassFamily Is Nothing Then QV6_SidelitePanel_SideliteGlassFamilyAnswer = Q6_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
			If Not Q7_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then QV7_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q7_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
			If Not Q8_SidelitePanel_SideliteStandardGlazingType Is Nothing Then QV8_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q8_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
		End Sub
	''' <summary>
	''' Runs InitOtherFields, then the door panel lookups, then the sidelite panel lookups, in the
	''' same order as WindowInfo_WNAIE998.
	''' </summary>
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE732 "
	''' <summary>
	''' Resolves the "QC By Manager" question from the "Unit Type" group, with the same parent
	''' fallback as the frame-prep classes.
	''' </summary>
	Private Class WindowInfo_WNAIE732
		Public oWindow As AWindow
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_QCByManager As Question
		Public QV2_UnitType_QCByManagerAnswer As String
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
			If Not Group1_UnitType Is Nothing Then
				Q2_UnitType_QCByManager = Group1_UnitType.Questions.Item("QC By Manager")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				If Q2_UnitType_QCByManager Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "QC By Manager", _
				    pWhateverQuestionGroup, Q2_UnitType_QCByManager)
			End If
			' Nothing when the question exists on neither the window nor its parent.
			If Not Q2_UnitType_QCByManager Is Nothing Then QV2_UnitType_QCByManagerAnswer = Q2_UnitType_QCByManager.CurrentAnswerBackendName
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE1125 "
	''' <summary>
	''' Holds the window's product type and one flag pair; no questions are resolved.
	''' </summary>
	Private Class WindowInfo_WNAIE1125
		Public oWindow As AWindow
		Public iPType As ProductTypes = 0
		''' <summary>
		''' Starts True and nothing in this class changes it or CF_IsThisWindowTheMainUnit; both are
		''' public, so any other value they get is set from outside the class.
		''' </summary>
		Public CFNotSet_IsThisWindowTheMainUnit As Boolean = True
		''' <summary>
		''' Reads as False until something sets it; check CFNotSet_IsThisWindowTheMainUnit before
		''' relying on it.
		''' </summary>
		Public CF_IsThisWindowTheMainUnit As Boolean
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			' Reads ProductType, unlike the BaseProductType read by the door and sidelite classes.
			iPType = oWindow.ProductType
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE413 "
	''' <summary>
	''' Combines the series ID with the "Product Branding" answer from the "Unit Type" group.
	''' </summary>
	Private Class WindowInfo_WNAIE413
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_ProductBranding As Question
		Public QV2_UnitType_ProductBrandingAnswer As String
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
			If Not Group1_UnitType Is Nothing Then
				Q2_UnitType_ProductBranding = Group1_UnitType.Questions.Item("Product Branding")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				If Q2_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", _
				    pWhateverQuestionGroup, Q2_UnitType_ProductBranding)
			End If
			If Not Q2_UnitType_ProductBranding Is Nothing Then QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			' InitQuestions1 does not use iSeriesID, so a question found nowhere leaves the series
			' ID intact, and the reverse also holds.
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE492 "
	''' <summary>
	''' Identical in fields and lookups to WindowInfo_WNAIE413.
	''' </summary>
	Private Class WindowInfo_WNAIE492
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_ProductBranding As Question
		Public QV2_UnitType_ProductBrandingAnswer As String
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
			If Not Group1_UnitType Is Nothing Then
				Q2_UnitType_ProductBranding = Group1_UnitType.Questions.Item("Product Branding")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				If Q2_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", _
				    pWhateverQuestionGroup, Q2_UnitType_ProductBranding)
			End If
			' Nothing when neither the window nor its parent has a "Product Branding" question.
			If Not Q2_UnitType_ProductBranding Is Nothing Then QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE821 "
	''' <summary>
	''' Like WindowInfo_WNAIE819, WNAIE820, WNAIE822 and WNAIE823, stores only the series ID read at
	''' construction.
	''' </summary>
	Private Class WindowInfo_WNAIE821
		Public oWindow As AWindow
		Public iSeriesID As Integer
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE819 "
	''' <summary>
	''' Series ID only; 0 when built with a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNAIE819
		Public oWindow As AWindow
		Public iSeriesID As Integer
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE820 "
	''' <summary>
	''' Series ID only; 0 when built with a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNAIE820
		Public oWindow As AWindow
		Public iSeriesID As Integer
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE822 "
	''' <summary>
	''' Series ID only; 0 when built with a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNAIE822
		Public oWindow As AWindow
		Public iSeriesID As Integer
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE823 "
	''' <summary>
	''' Series ID only; 0 when built with a Nothing window.
	''' </summary>
	Private Class WindowInfo_WNAIE823
		Public oWindow As AWindow
		Public iSeriesID As Integer
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iSeriesID = oWindow.SeriesID
		End Sub
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
#End Region


#Region " Header Range Code for Class WNAIE546 "
	''' <summary>
	''' Combines the product type as text, three flag pairs, and the "Screen Option" and "Swing
	''' Orientation" answers taken from two different question groups.
	''' </summary>
	Private Class WindowInfo_WNAIE546
		Public oWindow As AWindow
		''' <summary>
		''' Text form of ProductType, unlike the ProductTypes-typed fields of the other classes;
		''' Nothing when oWindow is Nothing.
		''' </summary>
		Public sPType As String
		''' <summary>
		''' All three CFNotSet_ flags start True and none is cleared in this class; each pairs with
		''' the CF_ field declared after it.
		''' </summary>
		Public CFNotSet_A11I546C1 As Boolean = True
		Public CF_A11I546C1 As Boolean
		Public CFNotSet_A11I546C2 As Boolean = True
		Public CF_A11I546C2 As Boolean
		Public CFNotSet_A11I546C3 As Boolean = True
		Public CF_A11I546C3 As Boolean
		Public Group1_Screen As QuestionGroup
		Public Q2_Screen_ScreenOption As Question
		Public QV2_Screen_ScreenOptionAnswer As String
		Public Group3_UnitType As QuestionGroup
		Public Q4_UnitType_SwingOrientation As Question
		Public QV4_UnitType_SwingOrientationAnswer As String
	<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			' Comparisons against sPType must use the string that ProductType.ToString produces,
			' not the numeric value.
			sPType = oWindow.ProductType.ToString
		End Sub
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			' Screen and Unit Type groups are resolved in separate methods, so a missing "Screen"
			' group does not stop the Swing Orientation lookup.
			Group1_Screen = oWindow.QuestionGroups.Item("Screen")
			If Not Group1_Screen Is Nothing Then
				Q2_Screen_ScreenOption = Group1_Screen.Questions.Item("Screen Option")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				' Parent fallback, reached only when this window's own lookup found no Screen
				' Option question.
				If Q2_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", _
				    pWhateverQuestionGroup, Q2_Screen_ScreenOption)
			End If
			If Not Q2_Screen_ScreenOption Is Nothing Then QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
		End Sub
	<JitInPKCachingAttribute> _
		Private Sub InitQuestions2()
			If oWindow Is Nothing Then Exit Sub
			' Looks up "Unit Type" itself rather than sharing a group field with other classes;
			' each class keeps its own reference.
			Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
			If Not Group3_UnitType Is Nothing Then
				Q4_UnitType_SwingOrientation = Group3_UnitType.Questions.Item("Swing Orientation")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim pWhateverQuestionGroup As QuestionGroup = Nothing
				' Same parent fallback for the orientation question, run only when the direct
				' lookup found nothing.
				If Q4_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", _
				    pWhateverQuestionGroup, Q4_UnitType_SwingOrientation)
			End If
			If Not Q4_UnitType_SwingOrientation Is Nothing Then QV4_UnitType_SwingOrientationAnswer = Q4_UnitType_SwingOrientation.CurrentAnswerBackendName
		End Sub
	''' <summary>
	''' Order is product type text, then screen, then unit type; each step checks oWindow on its
	''' own.
	''' </summary>
	<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class
#End Region


#End Region
End Class
