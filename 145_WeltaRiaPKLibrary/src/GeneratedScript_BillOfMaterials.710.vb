' Defines per-window snapshot classes for the bill-of-materials script. Each nested class wraps
' one AWindow, copies some of its product attributes and the backend names of the current answers
' to named questions into public fields, and declares paired Boolean fields for use by other code.
' A question is looked up first in the window's own question group by name. Only if that yields
' Nothing, and the window has a parent, is the parent's FindQuestion tried. Each Init method here
' returns at once when oWindow is Nothing, so a constructor must assign oWindow before calling
' them. Values are read once at construction, so a later change to an answer does not reach an
' existing instance.
Imports System.Runtime.InteropServices

Imports WeltaRia.DataAccessInterface
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Windows in script"

	Partial Private Class WindowInfo_WNAIV673
		''' <summary>
		''' Every CFNotSet_ flag in this class starts True when an instance is created.
		''' </summary>
		Public CFNotSet_AcI532Cstkw As Boolean = True
		Public CFNotSet_AcI532Cwhng As Boolean = True
		Public CFNotSet_AcI532Chngw As Boolean = True
		Public CFNotSet_AcI532Cwfx As Boolean = True
		Public CFNotSet_AcI532Cfxw As Boolean = True
		Public CFNotSet_AcI532Cwstk As Boolean = True
		Public CFNotSet_AcI532Cwds As Boolean = True
		Public CFNotSet_AcI532Cdsw As Boolean = True
		Public CFNotSet_AcI674Cas As Boolean = True
		
		''' <summary>
		''' Assigns the window first, then calls InitOtherFields before InitQuestions1, the same
		''' order used by WNAIV481, WNAIV482 and WNAIV483.
		''' </summary>
		<JitInPKCachingAttribute()>
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	

	''' <summary>
	''' Snapshot of one window's "Unit Type" answers about mulling and direct-set sidelites, plus
	''' three flag and value pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV711
		Public oWindow As AWindow
		''' <summary>
		''' Each CFNotSet_ field starts True and its CF_ partner starts at the Boolean default
		''' False. Neither method in this class writes them, but they are public, so any holder of
		''' the instance can.
		''' </summary>
		Public CFNotSet_IsSideliteCutSlab As Boolean = True
		Public CF_IsSideliteCutSlab As Boolean
		Public CFNotSet_HasCustomLeftSidelite As Boolean = True
		Public CF_HasCustomLeftSidelite As Boolean
		Public CFNotSet_HasLeftSidelite As Boolean = True
		Public CF_HasLeftSidelite As Boolean
		''' <summary>
		''' Stays Nothing when the window has no "Unit Type" group, or when oWindow is Nothing.
		''' </summary>
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_MullingConstructionMethod As Question
		''' <summary>
		''' Holds the answer's backend name captured at construction. It stays Nothing if the
		''' question was found nowhere.
		''' </summary>
		Public QV2_UnitType_MullingConstructionMethodAnswer As String
		Public Q3_UnitType_DirectSetSideliteOptions As Question
		Public QV3_UnitType_DirectSetSideliteOptionsAnswer As String
		
		''' <summary>
		''' Fills the question fields in three passes: a local lookup, a parent fallback only for
		''' those still Nothing, and then the copy of each found question's current answer.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitQuestions1()
			' Without a window there is nothing to look up, so every question and answer field
			' keeps its default Nothing.
			If (me.oWindow Is Nothing) Then
				Return
			End If
			' The group is looked up by its display name, so renaming the group in the product
			' data silently leaves these fields empty.
			Group1_UnitType = me.oWindow.QuestionGroups.Item("Unit Type")
			If (Group1_UnitType IsNot Nothing) Then
				' Both questions are read from the same local group. Either one may still be
				' Nothing here, and the parent pass below handles each one separately.
				Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
				Q3_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions.Item("Direct Set Sidelite Options")
			End If
			' The parent is consulted only for questions the local group did not supply. When a
			' local question exists, the parent's answer is never used, even if it differs.
			If (Me.oWindow.ParentWindow IsNot Nothing) Then
				Dim iFoundInGroup As QuestionGroup = Nothing
				' The question field itself is passed so the parent lookup can fill it. The Is
				' Nothing test afterwards decides whether an answer is read.
				If (Q2_UnitType_MullingConstructionMethod Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", iFoundInGroup, Q2_UnitType_MullingConstructionMethod)
				End If
				If (Q3_UnitType_DirectSetSideliteOptions Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", iFoundInGroup, Q3_UnitType_DirectSetSideliteOptions)
				End If
			End If
			' Reading the answer only for a found question keeps a missing question from raising a
			' null reference. The string field is simply left Nothing.
			If (Q2_UnitType_MullingConstructionMethod IsNot Nothing) Then
				QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
			If (Q3_UnitType_DirectSetSideliteOptions IsNot Nothing) Then
				QV3_UnitType_DirectSetSideliteOptionsAnswer = Q3_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Stores the window and then resolves the questions. This class has no InitOtherFields, so
		''' no product attributes are captured.
		''' </summary>
		<JitInPKCachingAttribute()>
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
		End Sub
	End Class
	

	''' <summary>
	''' Same question set and lookup order as WNAIV711, but with right-side sidelite flag pairs and
	''' three more numbered pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV712
		Public oWindow As AWindow
		Public CFNotSet_IsSideliteCutSlab As Boolean = True
		Public CF_IsSideliteCutSlab As Boolean
		Public CFNotSet_HasCustomRightSidelite As Boolean = True
		Public CF_HasCustomRightSidelite As Boolean
		''' <summary>
		''' These numbered pairs follow the same start values as the others: the flag True and the
		''' value False.
		''' </summary>
		Public CFNotSet_A11I708C2 As Boolean = True
		Public CF_A11I708C2 As Boolean
		Public CFNotSet_A11I708C3 As Boolean = True
		Public CF_A11I708C3 As Boolean
		Public CFNotSet_A11I708C4 As Boolean = True
		Public CF_A11I708C4 As Boolean
		Public CFNotSet_HasRightSidelite As Boolean = True
		Public CF_HasRightSidelite As Boolean
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_MullingConstructionMethod As Question
		Public QV2_UnitType_MullingConstructionMethodAnswer As String
		Public Q3_UnitType_DirectSetSideliteOptions As Question
		Public QV3_UnitType_DirectSetSideliteOptionsAnswer As String
		
		''' <summary>
		''' Identical in steps to the WNAIV711 version. A change to the lookup or fallback rule
		''' would need making in both.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitQuestions1()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			Group1_UnitType = me.oWindow.QuestionGroups.Item("Unit Type")
			If (Group1_UnitType IsNot Nothing) Then
				Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
				Q3_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions.Item("Direct Set Sidelite Options")
			End If
			' Shares one iFoundInGroup variable across both parent lookups. Each call may
			' overwrite what the previous call placed there.
			If (Me.oWindow.ParentWindow IsNot Nothing) Then
				Dim iFoundInGroup As QuestionGroup = Nothing
				If (Q2_UnitType_MullingConstructionMethod Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", iFoundInGroup, Q2_UnitType_MullingConstructionMethod)
				End If
				If (Q3_UnitType_DirectSetSideliteOptions Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", iFoundInGroup, Q3_UnitType_DirectSetSideliteOptions)
				End If
			End If
			' The answer strings are copies taken now. Re-answering the question later does not
			' update this field.
			If (Q2_UnitType_MullingConstructionMethod IsNot Nothing) Then
				QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
			If (Q3_UnitType_DirectSetSideliteOptions IsNot Nothing) Then
				QV3_UnitType_DirectSetSideliteOptionsAnswer = Q3_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' The constructor runs only the question pass. Creating the instance with a Nothing window
		''' leaves every field at its declared default.
		''' </summary>
		<JitInPKCachingAttribute()>
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
		End Sub
	End Class
	

	''' <summary>
	''' Holds only flag and value pairs plus the window. No question lookup or product attribute is
	''' taken in this class.
	''' </summary>
	Private Class WindowInfo_WNAIV532
		Public oWindow As AWindow
		''' <summary>
		''' Pairs come in sets of six per numbered prefix, with two single pairs in between. All
		''' flags start True and all values False.
		''' </summary>
		Public CFNotSet_A11I519Cfd As Boolean = True
		Public CF_A11I519Cfd As Boolean
		Public CFNotSet_A11I519Crt As Boolean = True
		Public CF_A11I519Crt As Boolean
		Public CFNotSet_A11I519Cfx As Boolean = True
		Public CF_A11I519Cfx As Boolean
		Public CFNotSet_A11I519Csa As Boolean = True
		Public CF_A11I519Csa As Boolean
		Public CFNotSet_A11I519Clt As Boolean = True
		Public CF_A11I519Clt As Boolean
		Public CFNotSet_A11I519Cac As Boolean = True
		Public CF_A11I519Cac As Boolean
		Public CFNotSet_A11I520Cfd As Boolean = True
		Public CF_A11I520Cfd As Boolean
		Public CFNotSet_A11I520Clt As Boolean = True
		Public CF_A11I520Clt As Boolean
		Public CFNotSet_A11I520Cfx As Boolean = True
		Public CF_A11I520Cfx As Boolean
		Public CFNotSet_A11I520Csa As Boolean = True
		Public CF_A11I520Csa As Boolean
		Public CFNotSet_A11I520Crt As Boolean = True
		Public CF_A11I520Crt As Boolean
		Public CFNotSet_A11I520Cac As Boolean = True
		Public CF_A11I520Cac As Boolean
		Public CFNotSet_A11I517C3 As Boolean = True
		Public CF_A11I517C3 As Boolean
		Public CFNotSet_A11I521Cfd As Boolean = True
		Public CF_A11I521Cfd As Boolean
		Public CFNotSet_A11I521Clt As Boolean = True
		Public CF_A11I521Clt As Boolean
		Public CFNotSet_A11I521Cfx As Boolean = True
		Public CF_A11I521Cfx As Boolean
		Public CFNotSet_A11I521Csa As Boolean = True
		Public CF_A11I521Csa As Boolean
		Public CFNotSet_A11I521Crt As Boolean = True
		Public CF_A11I521Crt As Boolean
		Public CFNotSet_A11I521Cac As Boolean = True
		Public CF_A11I521Cac As Boolean
		Public CFNotSet_A11I517C4 As Boolean = True
		Public CF_A11I517C4 As Boolean
		Public CFNotSet_A11I522Cfd As Boolean = True
		Public CF_A11I522Cfd As Boolean
		Public CFNotSet_A11I522Clt As Boolean = True
		Public CF_A11I522Clt As Boolean
		Public CFNotSet_A11I522Cfx As Boolean = True
		Public CF_A11I522Cfx As Boolean
		Public CFNotSet_A11I522Csa As Boolean = True
		Public CF_A11I522Csa As Boolean
		Public CFNotSet_A11I522Crt As Boolean = True
		Public CF_A11I522Crt As Boolean
		Public CFNotSet_A11I522Cac As Boolean = True
		Public CF_A11I522Cac As Boolean
		
		''' <summary>
		''' Only stores the window. All other fields keep their initializer values, so no question
		''' or answer is read here.
		''' </summary>
		<JitInPKCachingAttribute()>
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			
		End Sub
	End Class
	

	''' <summary>
	''' Captures the product configuration and four "Unit Type" answers: swing, operation/venting,
	''' configuration venting and mulling method.
	''' </summary>
	Private Class WindowInfo_WNAIV481
		Public oWindow As AWindow
		''' <summary>
		''' Initialised to 0 so it has a defined value when oWindow is Nothing and InitOtherFields
		''' returns before reading ProductConfiguration.
		''' </summary>
		Public iPConf As ProductConfigurations = 0
		Public CFNotSet_A11I517C2 As Boolean = True
		Public CF_A11I517C2 As Boolean
		Public CFNotSet_A11I519Csa As Boolean = True
		Public CF_A11I519Csa As Boolean
		Public CFNotSet_A11I519Cf As Boolean = True
		Public CF_A11I519Cf As Boolean
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_SwingOrientation As Question
		Public QV2_UnitType_SwingOrientationAnswer As String
		Public Q3_UnitType_OperationVenting As Question
		Public QV3_UnitType_OperationVentingAnswer As String
		Public Q4_UnitType_ConfigurationOperationVenting As Question
		Public QV4_UnitType_ConfigurationOperationVentingAnswer As String
		Public Q5_UnitType_MullingConstructionMethod As Question
		Public QV5_UnitType_MullingConstructionMethodAnswer As String
		
		''' <summary>
		''' Reads the window's ProductConfiguration once. It must run after oWindow is assigned, or
		''' the early return keeps iPConf at 0.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitOtherFields()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			' Taken as a plain value at construction. A later change to the window's configuration
			' is not seen here.
			iPConf = Me.oWindow.ProductConfiguration
		End Sub
		''' <summary>
		''' Resolves four questions. Any that are absent locally are searched for under the same
		''' group name in the parent window.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitQuestions1()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			Group1_UnitType = me.oWindow.QuestionGroups.Item("Unit Type")
			If (Group1_UnitType IsNot Nothing) Then
				Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
				Q3_UnitType_OperationVenting = Group1_UnitType.Questions.Item("Operation / Venting")
				Q4_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions.Item("Configuration Operation / Venting")
				Q5_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
			End If
			' Each of the four questions gets its own parent lookup, so a window may mix local
			' questions with ones found through its parent.
			If (Me.oWindow.ParentWindow IsNot Nothing) Then
				Dim iFoundInGroup As QuestionGroup = Nothing
				If (Q2_UnitType_SwingOrientation Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", iFoundInGroup, Q2_UnitType_SwingOrientation)
				End If
				If (Q3_UnitType_OperationVenting Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", iFoundInGroup, Q3_UnitType_OperationVenting)
				End If
				If (Q4_UnitType_ConfigurationOperationVenting Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", iFoundInGroup, Q4_UnitType_ConfigurationOperationVenting)
				End If
				If (Q5_UnitType_MullingConstructionMethod Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", iFoundInGroup, Q5_UnitType_MullingConstructionMethod)
				End If
			End If
			' Each answer is copied independently. A missing question leaves only its own answer
			' Nothing and does not stop the others from being read.
			If (Q2_UnitType_SwingOrientation IsNot Nothing) Then
				QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
			If (Q3_UnitType_OperationVenting IsNot Nothing) Then
				QV3_UnitType_OperationVentingAnswer = Q3_UnitType_OperationVenting.CurrentAnswerBackendName
			End If
			If (Q4_UnitType_ConfigurationOperationVenting IsNot Nothing) Then
				QV4_UnitType_ConfigurationOperationVentingAnswer = Q4_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
			End If
			If (Q5_UnitType_MullingConstructionMethod IsNot Nothing) Then
				QV5_UnitType_MullingConstructionMethodAnswer = Q5_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' InitOtherFields runs before InitQuestions1, but neither reads the other's fields, so the
		''' order does not change the results.
		''' </summary>
		<JitInPKCachingAttribute()>
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			' Both init calls depend only on oWindow, which was set on the line before.
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	

	''' <summary>
	''' Same configuration capture and four "Unit Type" questions as WNAIV481, but with no flag and
	''' value pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV482
		Public oWindow As AWindow
		''' <summary>
		''' Stays 0 whenever the window is Nothing.
		''' </summary>
		Public iPConf As ProductConfigurations = 0
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_SwingOrientation As Question
		Public QV2_UnitType_SwingOrientationAnswer As String
		Public Q3_UnitType_OperationVenting As Question
		Public QV3_UnitType_OperationVentingAnswer As String
		Public Q4_UnitType_ConfigurationOperationVenting As Question
		Public QV4_UnitType_ConfigurationOperationVentingAnswer As String
		Public Q5_UnitType_MullingConstructionMethod As Question
		Public QV5_UnitType_MullingConstructionMethodAnswer As String
		
		''' <summary>
		''' Same single read of ProductConfiguration as the other classes. The guard keeps a Nothing
		''' window from raising.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitOtherFields()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			iPConf = Me.oWindow.ProductConfiguration
		End Sub
		''' <summary>
		''' Step for step it matches the WNAIV481 routine, including the parent fallback for each of
		''' the four questions.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitQuestions1()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			Group1_UnitType = me.oWindow.QuestionGroups.Item("Unit Type")
			If (Group1_UnitType IsNot Nothing) Then
				Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
				Q3_UnitType_OperationVenting = Group1_UnitType.Questions.Item("Operation / Venting")
				Q4_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions.Item("Configuration Operation / Venting")
				Q5_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
			End If
			If (Me.oWindow.ParentWindow IsNot Nothing) Then
				Dim iFoundInGroup As QuestionGroup = Nothing
				If (Q2_UnitType_SwingOrientation Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", iFoundInGroup, Q2_UnitType_SwingOrientation)
				End If
				If (Q3_UnitType_OperationVenting Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", iFoundInGroup, Q3_UnitType_OperationVenting)
				End If
				If (Q4_UnitType_ConfigurationOperationVenting Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", iFoundInGroup, Q4_UnitType_ConfigurationOperationVenting)
				End If
				If (Q5_UnitType_MullingConstructionMethod Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", iFoundInGroup, Q5_UnitType_MullingConstructionMethod)
				End If
			End If
			If (Q2_UnitType_SwingOrientation IsNot Nothing) Then
				QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
			If (Q3_UnitType_OperationVenting IsNot Nothing) Then
				QV3_UnitType_OperationVentingAnswer = Q3_UnitType_OperationVenting.CurrentAnswerBackendName
			End If
			If (Q4_UnitType_ConfigurationOperationVenting IsNot Nothing) Then
				QV4_UnitType_ConfigurationOperationVentingAnswer = Q4_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
			End If
			If (Q5_UnitType_MullingConstructionMethod IsNot Nothing) Then
				QV5_UnitType_MullingConstructionMethodAnswer = Q5_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Sets the window, captures the configuration, then resolves the questions and copies
		''' their answers.
		''' </summary>
		<JitInPKCachingAttribute()>
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	

	''' <summary>
	''' Captures the configuration and three "Unit Type" answers, along with four flag and value
	''' pairs that share the Cac suffix.
	''' </summary>
	Private Class WindowInfo_WNAIV483
		Public oWindow As AWindow
		Public iPConf As ProductConfigurations = 0
		''' <summary>
		''' The four pairs start with their flags True and their values False. Nothing in this class
		''' changes them.
		''' </summary>
		Public CFNotSet_A11I519Cac As Boolean = True
		Public CF_A11I519Cac As Boolean
		Public CFNotSet_A11I520Cac As Boolean = True
		Public CF_A11I520Cac As Boolean
		Public CFNotSet_A11I521Cac As Boolean = True
		Public CF_A11I521Cac As Boolean
		Public CFNotSet_A11I522Cac As Boolean = True
		Public CF_A11I522Cac As Boolean
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_ConfigurationOperationVenting As Question
		Public QV2_UnitType_ConfigurationOperationVentingAnswer As String
		Public Q3_UnitType_OperationVenting As Question
		Public QV3_UnitType_OperationVentingAnswer As String
		Public Q4_UnitType_MullingConstructionMethod As Question
		Public QV4_UnitType_MullingConstructionMethodAnswer As String
		
		<JitInPKCachingAttribute()>
		Private Sub InitOtherFields()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			iPConf = Me.oWindow.ProductConfiguration
		End Sub
		''' <summary>
		''' Looks up configuration venting before operation/venting. The numbering of the fields
		''' follows this order rather than the order used in WNAIV481.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitQuestions1()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			Group1_UnitType = me.oWindow.QuestionGroups.Item("Unit Type")
			If (Group1_UnitType IsNot Nothing) Then
				Q2_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions.Item("Configuration Operation / Venting")
				Q3_UnitType_OperationVenting = Group1_UnitType.Questions.Item("Operation / Venting")
				Q4_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
			End If
			' The parent fallback runs only when the window has a parent. For a top-level window,
			' a question missing locally stays Nothing.
			If (Me.oWindow.ParentWindow IsNot Nothing) Then
				Dim iFoundInGroup As QuestionGroup = Nothing
				If (Q2_UnitType_ConfigurationOperationVenting Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", iFoundInGroup, Q2_UnitType_ConfigurationOperationVenting)
				End If
				If (Q3_UnitType_OperationVenting Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", iFoundInGroup, Q3_UnitType_OperationVenting)
				End If
				If (Q4_UnitType_MullingConstructionMethod Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", iFoundInGroup, Q4_UnitType_MullingConstructionMethod)
				End If
			End If
			If (Q2_UnitType_ConfigurationOperationVenting IsNot Nothing) Then
				QV2_UnitType_ConfigurationOperationVentingAnswer = Q2_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
			End If
			If (Q3_UnitType_OperationVenting IsNot Nothing) Then
				QV3_UnitType_OperationVentingAnswer = Q3_UnitType_OperationVenting.CurrentAnswerBackendName
			End If
			If (Q4_UnitType_MullingConstructionMethod IsNot Nothing) Then
				QV4_UnitType_MullingConstructionMethodAnswer = Q4_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Sets the window first, then runs the two init routines in the same order as the other
		''' classes that have both.
		''' </summary>
		<JitInPKCachingAttribute()>
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	

	Partial Private Class WindowInfo_WNAIV940
		''' <summary>
		''' A Nothing window leaves every captured attribute at its default, because each Init
		''' routine returns before reading.
		''' </summary>
		Public oWindow As AWindow
		''' <summary>
		''' Filled from the window by InitOtherFields. It is 0 if the window was Nothing.
		''' </summary>
		Public iSeriesID As Integer
		Public iPType As ProductTypes
		Public iBasePType As ProductTypes
		Public iPConf As ProductConfigurations
		''' <summary>
		''' Four flag and value pairs. Each flag starts True and each value starts False.
		''' </summary>
		Public CFNotSet_IsSlabCallWidth24 As Boolean = True
		Public CF_IsSlabCallWidth24 As Boolean
		Public CFNotSet_IsSlabCallWidth42 As Boolean = True
		Public CF_IsSlabCallWidth42 As Boolean
		Public CFNotSet_HasMultipointHandle As Boolean = True
		Public CF_HasMultipointHandle As Boolean
		Public CFNotSet_IsAnyWindowWithCutSlab As Boolean = True
		Public CF_IsAnyWindowWithCutSlab As Boolean
		Public Group1_UnitType As QuestionGroup
		Public Q2_UnitType_SwingOrientation As Question
		Public QV2_UnitType_SwingOrientationAnswer As String
		Public Q12_UnitType_UnitType As Question
		Public QV12_UnitType_UnitTypeAnswer As String
		Public Q13_UnitType_CommodityDoor As Question
		Public QV13_UnitType_CommodityDoorAnswer As String
		Public Group3_Frame As QuestionGroup
		Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
		Public Q5_Frame_SillType As Question
		Public QV5_Frame_SillTypeAnswer As String
		Public Q9_Frame_ExteriorFrameMaterial As Question
		Public QV9_Frame_ExteriorFrameMaterialAnswer As String
		Public Q11_Frame_SillDepth As Question
		Public QV11_Frame_SillDepthAnswer As String
		Public Group6_Hardware As QuestionGroup
		Public Q7_Hardware_HardwareType As Question
		Public QV7_Hardware_HardwareTypeAnswer As String
		''' <summary>
		''' Dimension fields are declared here, but no routine in this class assigns them.
		''' </summary>
		Public D8_CallHeightFree As Dimension
		Public D10_CallWidthFree As Dimension
		''' <summary>
		''' Four ran and result pairs. Both Booleans in each pair default to False.
		''' </summary>
		Private m_bRan_AU14 As Boolean
		Private m_bResult_AU14 As Boolean
		Private m_bRan_AU15 As Boolean
		Private m_bResult_AU15 As Boolean
		Private m_bRan_AU16 As Boolean
		Private m_bResult_AU16 As Boolean
		Private m_bRan_AU17 As Boolean
		Private m_bResult_AU17 As Boolean
		''' <summary>
		''' Starts as Nothing. No routine in this class assigns it.
		''' </summary>
		Private m_lAllUnits As WindowList
		
		''' <summary>
		''' Copies the series ID, the product type, the base product type and the configuration, so
		''' later reads need not go back to the window.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitOtherFields()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = Me.oWindow.SeriesID
			iPType = Me.oWindow.ProductType
			iBasePType = Me.oWindow.BaseProductType
			iPConf = Me.oWindow.ProductConfiguration
		End Sub
		''' <summary>
		''' Handles the "Unit Type" group. It uses the same local-then-parent rule as the other
		''' classes, with three questions.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitQuestions1()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			Group1_UnitType = me.oWindow.QuestionGroups.Item("Unit Type")
			If (Group1_UnitType IsNot Nothing) Then
				Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
				Q12_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
				Q13_UnitType_CommodityDoor = Group1_UnitType.Questions.Item("Commodity Door")
			End If
			' The "Unit Type" name here is used both as the group name and as a question name, so
			' both arguments to FindQuestion are the same text.
			If (Me.oWindow.ParentWindow IsNot Nothing) Then
				Dim iFoundInGroup As QuestionGroup = Nothing
				If (Q2_UnitType_SwingOrientation Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", iFoundInGroup, Q2_UnitType_SwingOrientation)
				End If
				If (Q12_UnitType_UnitType Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", iFoundInGroup, Q12_UnitType_UnitType)
				End If
				If (Q13_UnitType_CommodityDoor Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", iFoundInGroup, Q13_UnitType_CommodityDoor)
				End If
			End If
			If (Q2_UnitType_SwingOrientation IsNot Nothing) Then
				QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
			If (Q12_UnitType_UnitType IsNot Nothing) Then
				QV12_UnitType_UnitTypeAnswer = Q12_UnitType_UnitType.CurrentAnswerBackendName
			End If
			If (Q13_UnitType_CommodityDoor IsNot Nothing) Then
				QV13_UnitType_CommodityDoorAnswer = Q13_UnitType_CommodityDoor.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Handles the "Frame" group. One question is numeric and is read as a float, while the
		''' others are read as backend answer names.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitQuestions2()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			Group3_Frame = me.oWindow.QuestionGroups.Item("Frame")
			If (Group3_Frame IsNot Nothing) Then
				' The field is named FreeNumeric, but the question is looked up as "Custom Jamb
				' Overall Width".
				Q4_Frame_CustomJambOverallWidthFreeNumeric = Group3_Frame.Questions.Item("Custom Jamb Overall Width")
				Q5_Frame_SillType = Group3_Frame.Questions.Item("Sill Type")
				Q9_Frame_ExteriorFrameMaterial = Group3_Frame.Questions.Item("Exterior Frame Material")
				Q11_Frame_SillDepth = Group3_Frame.Questions.Item("Sill Depth")
			End If
			' Each of the four frame questions is searched for in the parent only when the local
			' "Frame" group did not supply it.
			If (Me.oWindow.ParentWindow IsNot Nothing) Then
				Dim iFoundInGroup As QuestionGroup = Nothing
				If (Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", iFoundInGroup, Q4_Frame_CustomJambOverallWidthFreeNumeric)
				End If
				If (Q5_Frame_SillType Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", iFoundInGroup, Q5_Frame_SillType)
				End If
				If (Q9_Frame_ExteriorFrameMaterial Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", iFoundInGroup, Q9_Frame_ExteriorFrameMaterial)
				End If
				If (Q11_Frame_SillDepth Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", iFoundInGroup, Q11_Frame_SillDepth)
				End If
			End If
			' This question is read through CurrentFloatValue rather than
			' CurrentAnswerBackendName, because its answer is a number, not a named choice.
			If (Q4_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing) Then
				QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
			End If
			If (Q5_Frame_SillType IsNot Nothing) Then
				QV5_Frame_SillTypeAnswer = Q5_Frame_SillType.CurrentAnswerBackendName
			End If
			If (Q9_Frame_ExteriorFrameMaterial IsNot Nothing) Then
				QV9_Frame_ExteriorFrameMaterialAnswer = Q9_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
			End If
			If (Q11_Frame_SillDepth IsNot Nothing) Then
				QV11_Frame_SillDepthAnswer = Q11_Frame_SillDepth.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Handles the "Hardware" group. It resolves only "Hardware Type", using the same two-step
		''' lookup.
		''' </summary>
		<JitInPKCachingAttribute()>
		Private Sub InitQuestions3()
			If (me.oWindow Is Nothing) Then
				Return
			End If
			' When the window has no "Hardware" group, the hardware type can still come from the
			' parent below.
			Group6_Hardware = me.oWindow.QuestionGroups.Item("Hardware")
			If (Group6_Hardware IsNot Nothing) Then
				Q7_Hardware_HardwareType = Group6_Hardware.Questions.Item("Hardware Type")
			End If
			' The parent is searched under the group name "Hardware". A parent that keeps the
			' question under another group name does not supply it.
			If (Me.oWindow.ParentWindow IsNot Nothing) Then
				Dim iFoundInGroup As QuestionGroup = Nothing
				If (Q7_Hardware_HardwareType Is Nothing) Then
					Me.oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", iFoundInGroup, Q7_Hardware_HardwareType)
				End If
			End If
			' Captured once. The field stays Nothing when neither the window nor its parent has
			' the question.
			If (Q7_Hardware_HardwareType IsNot Nothing) Then
				QV7_Hardware_HardwareTypeAnswer = Q7_Hardware_HardwareType.CurrentAnswerBackendName
			End If
		End Sub
		
	End Class
	

#End Region


End Class
