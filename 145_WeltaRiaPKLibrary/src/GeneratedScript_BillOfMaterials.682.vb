' Private nested classes that each wrap one AWindow and, when built, take a snapshot of the
' question answers, dimension values and product types a bill-of-materials script reads from it.
' The questions are found by group name and question name on the window itself. A question not
' found there is looked up in the parent window, and its CurrentAnswerBackendName is copied into a
' string field. The CFNotSet_/CF_ Boolean pairs start as True and False, and no member here
' assigns them after construction. Each constructor stores oWindow before calling its Init
' methods, because every Init method exits at once when oWindow is Nothing.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
	
	
	
#Region "Nested window info classes"


	''' <summary>
	''' Holds the Unit Type &gt; Swing Orientation answer and ten flag pairs. The constructor fills
	''' the answer once; the flag pairs keep their initial values until assigned.
	''' </summary>
	Private Class WindowInfo_WNAIV211

		''' <summary>
		''' The window that every lookup in this class reads. When it is Nothing, the question,
		''' group and answer fields keep their defaults.
		''' </summary>
		Public oWindow As AWindow

		''' <summary>
		''' In each pair, CFNotSet_ starts True and CF_ starts False. Code that reads a pair can
		''' check CFNotSet_ first to tell whether CF_ has been assigned.
		''' </summary>
		Public CFNotSet_A11I517C4 As Boolean = True
		Public CF_A11I517C4 As Boolean
		Public CFNotSet_A11I517C3 As Boolean = True
		Public CF_A11I517C3 As Boolean
		Public CFNotSet_A11I521Cac As Boolean = True
		Public CF_A11I521Cac As Boolean
		Public CFNotSet_A11I522Cac As Boolean = True
		Public CF_A11I522Cac As Boolean
		Public CFNotSet_A11I521Csa As Boolean = True
		Public CF_A11I521Csa As Boolean
		Public CFNotSet_A11I482Cas As Boolean = True
		Public CF_A11I482Cas As Boolean
		Public CFNotSet_A11I521Csl As Boolean = True
		Public CF_A11I521Csl As Boolean
		Public CFNotSet_IsHingedOnRightSL As Boolean = True
		Public CF_IsHingedOnRightSL As Boolean
		Public CFNotSet_IsHingedOnLeftSL As Boolean = True
		Public CF_IsHingedOnLeftSL As Boolean
		Public CFNotSet_A11I522Csl As Boolean = True
		Public CF_A11I522Csl As Boolean



		''' <summary>
		''' Stays Nothing when the window has no group with this name. The question lookup below
		''' then relies only on the parent window.
		''' </summary>
		Public Group1_UnitType As QuestionGroup 'Unit Type
		Public Q2_UnitType_SwingOrientation As Question 'Unit Type>Swing Orientation
		''' <summary>
		''' Nothing when neither the window nor its parent yields the question, or when there is no
		''' window at all. Readers should treat Nothing as "no answer available".
		''' </summary>
		Public QV2_UnitType_SwingOrientationAnswer As String

		''' <summary>
		''' Resolves the question in two stages, the window's own group first and then its parent.
		''' It then copies the answer's backend name, so callers get a plain string and do not need
		''' to touch the Question object.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			' A missing group is guarded by the Is Nothing check below, so the question lookup is
			' skipped rather than dereferencing Nothing.
			Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
			If Not Group1_UnitType Is Nothing Then
				Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
			End If
			' The parent fallback runs only when a parent exists and the local lookup left the
			' question unresolved. A question found locally is never replaced by the parent's.
			If Not oWindow.ParentWindow Is Nothing Then
				Dim tempQG As QuestionGroup = Nothing
				If Q2_UnitType_SwingOrientation Is Nothing Then
					' The question field itself is passed as the target argument. The Is Nothing
					' check that follows then sees whatever FindQuestion placed there.
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tempQG, Q2_UnitType_SwingOrientation)
				End If
			End If
			' The answer is read only from a resolved question. The string is a copy taken at this
			' moment, but Q2 keeps the live reference if a later value is needed.
			If Not Q2_UnitType_SwingOrientation Is Nothing Then
				QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
		End Sub


		''' <summary>
		''' Builds the snapshot straight away, so the answer fields are filled by the time the
		''' constructor returns.
		''' </summary>
		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
			' Must follow the assignment of oWindow above. Called earlier, InitQuestions1 would
			' see Nothing and leave every field empty.
			InitQuestions1()
		End Sub
	End Class 'window info class

	''' <summary>
	''' Carries only flag pairs and the window. No question is resolved, so the constructor does
	''' nothing beyond storing oWindow.
	''' </summary>
	Private Class WindowInfo_WNAIV210

		Public oWindow As AWindow

		''' <summary>
		''' These pairs follow the same CFNotSet_/CF_ convention, starting True and False, with
		''' nothing here updating them.
		''' </summary>
		Public CFNotSet_A11I519Csa As Boolean = True
		Public CF_A11I519Csa As Boolean
		Public CFNotSet_A11I481Cas As Boolean = True
		Public CF_A11I481Cas As Boolean
		Public CFNotSet_A11I517C3 As Boolean = True
		Public CF_A11I517C3 As Boolean
		Public CFNotSet_A11I521Csa As Boolean = True
		Public CF_A11I521Csa As Boolean
		Public CFNotSet_A11I482Cas As Boolean = True
		Public CF_A11I482Cas As Boolean
		Public CFNotSet_A11I517C4 As Boolean = True
		Public CF_A11I517C4 As Boolean
		Public CFNotSet_A11I483Cas As Boolean = True
		Public CF_A11I483Cas As Boolean



		''' <summary>
		''' Unlike the other window info classes, this one has no Init method to call, so
		''' construction never reads the window.
		''' </summary>
		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
		End Sub
	End Class 'window info class

	''' <summary>
	''' Has a single flag pair plus the same Unit Type &gt; Swing Orientation lookup as
	''' WindowInfo_WNAIV211, with the same local-then-parent order.
	''' </summary>
	Private Class WindowInfo_WNAIV490

		Public oWindow As AWindow

		Public CFNotSet_AcI674Cas As Boolean = True
		Public CF_AcI674Cas As Boolean

		Public Group1_UnitType As QuestionGroup 'Unit Type
		Public Q2_UnitType_SwingOrientation As Question 'Unit Type>Swing Orientation
		Public QV2_UnitType_SwingOrientationAnswer As String

		''' <summary>
		''' Same two-stage resolution as the other InitQuestions1 methods: a local group lookup,
		''' then the parent window only if the question is still Nothing.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
			If Not Group1_UnitType Is Nothing Then
				Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim tempQG As QuestionGroup = Nothing
				If Q2_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tempQG, Q2_UnitType_SwingOrientation)
				End If
			End If
			' The answer string stays Nothing when the question was found in neither window.
			If Not Q2_UnitType_SwingOrientation Is Nothing Then
				QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
		End Sub


		''' <summary>
		''' Stores the window, then resolves the question; this order is required because
		''' InitQuestions1 exits early on a Nothing window.
		''' </summary>
		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class 'window info class

	''' <summary>
	''' Resolves two Unit Type questions, Mulling Construction Method and Swing Orientation, and
	''' carries a larger set of flag pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV725

		Public oWindow As AWindow

		Public CFNotSet_A11I519Csl As Boolean = True
		Public CF_A11I519Csl As Boolean
		Public CFNotSet_IsHingedOnLeftSL As Boolean = True
		Public CF_IsHingedOnLeftSL As Boolean
		Public CFNotSet_IsHingedOnRightSL As Boolean = True
		Public CF_IsHingedOnRightSL As Boolean
		Public CFNotSet_A11I519Csa As Boolean = True
		Public CF_A11I519Csa As Boolean
		Public CFNotSet_A11I519Cac As Boolean = True
		Public CF_A11I519Cac As Boolean
		Public CFNotSet_A11I519Cdr As Boolean = True
		Public CF_A11I519Cdr As Boolean
		Public CFNotSet_A11I481Cas As Boolean = True
		Public CF_A11I481Cas As Boolean
		Public CFNotSet_ICAP481 As Boolean = True
		Public CF_ICAP481 As Boolean
		Public CFNotSet_A11I517C1 As Boolean = True
		Public CF_A11I517C1 As Boolean
		Public CFNotSet_A11I520Cac As Boolean = True
		Public CF_A11I520Cac As Boolean
		Public CFNotSet_A11I520Csa As Boolean = True
		Public CF_A11I520Csa As Boolean
		Public CFNotSet_A11I520Csl As Boolean = True
		Public CF_A11I520Csl As Boolean
		Public CFNotSet_A11I520Cdr As Boolean = True
		Public CF_A11I520Cdr As Boolean
		Public CFNotSet_A11I482Cas As Boolean = True
		Public CF_A11I482Cas As Boolean
		Public CFNotSet_ICAP482 As Boolean = True
		Public CF_ICAP482 As Boolean
		Public CFNotSet_A11I517C2 As Boolean = True
		Public CF_A11I517C2 As Boolean
		Public CFNotSet_A11I481Cfx As Boolean = True
		Public CF_A11I481Cfx As Boolean



		''' <summary>
		''' One group reference serves both questions. If the window lacks the group, both questions
		''' fall through to the parent lookup.
		''' </summary>
		Public Group1_UnitType As QuestionGroup 'Unit Type
		Public Q2_UnitType_MullingConstructionMethod As Question 'Unit Type>Mulling Construction Method
		Public QV2_UnitType_MullingConstructionMethodAnswer As String
		Public Q3_UnitType_SwingOrientation As Question 'Unit Type>Swing Orientation
		Public QV3_UnitType_SwingOrientationAnswer As String

		''' <summary>
		''' Each question is resolved separately. Either can come from the local group and the other
		''' from the parent, and each answer string is filled only if its own question resolved.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
			If Not Group1_UnitType Is Nothing Then
				Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
				Q3_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
			End If
			' The parent is searched only for the questions still missing. For example, if the
			' local group has Swing Orientation but not Mulling Construction Method, only the
			' latter is passed to FindQuestion.
			If Not oWindow.ParentWindow Is Nothing Then
				' The same tempQG variable is passed to both FindQuestion calls, so after the
				' second call it reflects that call.
				Dim tempQG As QuestionGroup = Nothing
				If Q2_UnitType_MullingConstructionMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tempQG, Q2_UnitType_MullingConstructionMethod)
				End If
				If Q3_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tempQG, Q3_UnitType_SwingOrientation)
				End If
			End If
			' The two answers are copied independently. One can be set while the other stays
			' Nothing.
			If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
				QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
			If Not Q3_UnitType_SwingOrientation Is Nothing Then
				QV3_UnitType_SwingOrientationAnswer = Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
		End Sub


		''' <summary>
		''' Stores the window first, then resolves both questions through InitQuestions1.
		''' </summary>
		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class 'window info class

	''' <summary>
	''' Same two-question Unit Type lookup as WindowInfo_WNAIV725, paired with a different set of
	''' flag pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV726

		Public oWindow As AWindow

		Public CFNotSet_A11I481Cas As Boolean = True
		Public CF_A11I481Cas As Boolean
		Public CFNotSet_ICAP481 As Boolean = True
		Public CF_ICAP481 As Boolean
		Public CFNotSet_A11I520Cdr As Boolean = True
		Public CF_A11I520Cdr As Boolean
		Public CFNotSet_A11I520Csl As Boolean = True
		Public CF_A11I520Csl As Boolean
		Public CFNotSet_IsHingedOnRightSL As Boolean = True
		Public CF_IsHingedOnRightSL As Boolean
		Public CFNotSet_IsHingedOnLeftSL As Boolean = True
		Public CF_IsHingedOnLeftSL As Boolean
		Public CFNotSet_A11I520Csa As Boolean = True
		Public CF_A11I520Csa As Boolean
		Public CFNotSet_A11I520Cac As Boolean = True
		Public CF_A11I520Cac As Boolean
		Public CFNotSet_A11I517C3 As Boolean = True
		Public CF_A11I517C3 As Boolean
		Public CFNotSet_A11I482Cas As Boolean = True
		Public CF_A11I482Cas As Boolean
		Public CFNotSet_ICAP482 As Boolean = True
		Public CF_ICAP482 As Boolean
		Public CFNotSet_A11I517C4 As Boolean = True
		Public CF_A11I517C4 As Boolean
		Public CFNotSet_A11I483Cas As Boolean = True
		Public CF_A11I483Cas As Boolean
		Public CFNotSet_ICAP483 As Boolean = True
		Public CF_ICAP483 As Boolean
		Public CFNotSet_A11I517C2 As Boolean = True
		Public CF_A11I517C2 As Boolean
		Public CFNotSet_A11I521Cac As Boolean = True
		Public CF_A11I521Cac As Boolean
		Public CFNotSet_A11I521Csa As Boolean = True
		Public CF_A11I521Csa As Boolean
		Public CFNotSet_A11I521Csl As Boolean = True
		Public CF_A11I521Csl As Boolean
		Public CFNotSet_A11I521Cdr As Boolean = True
		Public CF_A11I521Cdr As Boolean
		Public CFNotSet_A11I482Cfx As Boolean = True
		Public CF_A11I482Cfx As Boolean
		Public CFNotSet_A11I483Cfx As Boolean = True
		Public CF_A11I483Cfx As Boolean



		Public Group1_UnitType As QuestionGroup 'Unit Type
		Public Q2_UnitType_MullingConstructionMethod As Question 'Unit Type>Mulling Construction Method
		Public QV2_UnitType_MullingConstructionMethodAnswer As String
		Public Q3_UnitType_SwingOrientation As Question 'Unit Type>Swing Orientation
		Public QV3_UnitType_SwingOrientationAnswer As String

		''' <summary>
		''' Identical resolution order to the other two-question classes: the window's own Unit Type
		''' group, then the parent for any question still Nothing.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
			If Not Group1_UnitType Is Nothing Then
				Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
				Q3_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
			End If
			' With no parent window, a question missing locally stays Nothing and so does its
			' answer string.
			If Not oWindow.ParentWindow Is Nothing Then
				Dim tempQG As QuestionGroup = Nothing
				If Q2_UnitType_MullingConstructionMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tempQG, Q2_UnitType_MullingConstructionMethod)
				End If
				If Q3_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tempQG, Q3_UnitType_SwingOrientation)
				End If
			End If
			If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
				QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
			If Not Q3_UnitType_SwingOrientation Is Nothing Then
				QV3_UnitType_SwingOrientationAnswer = Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
		End Sub


		''' <summary>
		''' The constructor runs InitQuestions1 only after oWindow is set; the flag pairs keep their
		''' field initialisers.
		''' </summary>
		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class 'window info class

	''' <summary>
	''' Another Unit Type snapshot with Mulling Construction Method and Swing Orientation, alongside
	''' its own flag pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV727

		Public oWindow As AWindow

		Public CFNotSet_A11I521Cdr As Boolean = True
		Public CF_A11I521Cdr As Boolean
		Public CFNotSet_A11I517C4 As Boolean = True
		Public CF_A11I517C4 As Boolean
		Public CFNotSet_A11I483Cas As Boolean = True
		Public CF_A11I483Cas As Boolean
		Public CFNotSet_ICAP483 As Boolean = True
		Public CF_ICAP483 As Boolean
		Public CFNotSet_A11I517C3 As Boolean = True
		Public CF_A11I517C3 As Boolean
		Public CFNotSet_A11I482Cas As Boolean = True
		Public CF_A11I482Cas As Boolean
		Public CFNotSet_ICAP482 As Boolean = True
		Public CF_ICAP482 As Boolean
		Public CFNotSet_A11I521Csl As Boolean = True
		Public CF_A11I521Csl As Boolean
		Public CFNotSet_IsHingedOnRightSL As Boolean = True
		Public CF_IsHingedOnRightSL As Boolean
		Public CFNotSet_IsHingedOnLeftSL As Boolean = True
		Public CF_IsHingedOnLeftSL As Boolean
		Public CFNotSet_A11I521Csa As Boolean = True
		Public CF_A11I521Csa As Boolean
		Public CFNotSet_A11I521Cac As Boolean = True
		Public CF_A11I521Cac As Boolean
		Public CFNotSet_A11I522Cac As Boolean = True
		Public CF_A11I522Cac As Boolean
		Public CFNotSet_A11I522Csa As Boolean = True
		Public CF_A11I522Csa As Boolean
		Public CFNotSet_A11I522Csl As Boolean = True
		Public CF_A11I522Csl As Boolean
		Public CFNotSet_A11I522Cdr As Boolean = True
		Public CF_A11I522Cdr As Boolean
		Public CFNotSet_A11I482Cfx As Boolean = True
		Public CF_A11I482Cfx As Boolean



		Public Group1_UnitType As QuestionGroup 'Unit Type
		Public Q2_UnitType_MullingConstructionMethod As Question 'Unit Type>Mulling Construction Method
		Public QV2_UnitType_MullingConstructionMethodAnswer As String
		Public Q3_UnitType_SwingOrientation As Question 'Unit Type>Swing Orientation
		Public QV3_UnitType_SwingOrientationAnswer As String

		''' <summary>
		''' Local group lookup first, parent fallback per missing question, then answer strings
		''' copied from whichever questions resolved.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
			If Not Group1_UnitType Is Nothing Then
				Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
				Q3_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim tempQG As QuestionGroup = Nothing
				If Q2_UnitType_MullingConstructionMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tempQG, Q2_UnitType_MullingConstructionMethod)
				End If
				If Q3_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tempQG, Q3_UnitType_SwingOrientation)
				End If
			End If
			If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
				QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
			If Not Q3_UnitType_SwingOrientation Is Nothing Then
				QV3_UnitType_SwingOrientationAnswer = Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
		End Sub


		''' <summary>
		''' Assigning oWindow before InitQuestions1 is what lets the lookups run. Reversing the two
		''' lines would leave every field at its default.
		''' </summary>
		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class 'window info class

	''' <summary>
	''' Same Unit Type question pair as WindowInfo_WNAIV725, WindowInfo_WNAIV726 and
	''' WindowInfo_WNAIV727, with a smaller set of flag pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV728

		Public oWindow As AWindow

		Public CFNotSet_A11I522Cdr As Boolean = True
		Public CF_A11I522Cdr As Boolean
		Public CFNotSet_A11I482Cas As Boolean = True
		Public CF_A11I482Cas As Boolean
		Public CFNotSet_ICAP483 As Boolean = True
		Public CF_ICAP483 As Boolean
		Public CFNotSet_A11I522Csl As Boolean = True
		Public CF_A11I522Csl As Boolean
		Public CFNotSet_IsHingedOnRightSL As Boolean = True
		Public CF_IsHingedOnRightSL As Boolean
		Public CFNotSet_IsHingedOnLeftSL As Boolean = True
		Public CF_IsHingedOnLeftSL As Boolean
		Public CFNotSet_A11I522Csa As Boolean = True
		Public CF_A11I522Csa As Boolean
		Public CFNotSet_A11I521Csl As Boolean = True
		Public CF_A11I521Csl As Boolean
		Public CFNotSet_A11I522Cac As Boolean = True
		Public CF_A11I522Cac As Boolean
		Public CFNotSet_A11I517C4 As Boolean = True
		Public CF_A11I517C4 As Boolean



		Public Group1_UnitType As QuestionGroup 'Unit Type
		Public Q2_UnitType_MullingConstructionMethod As Question 'Unit Type>Mulling Construction Method
		Public QV2_UnitType_MullingConstructionMethodAnswer As String
		Public Q3_UnitType_SwingOrientation As Question 'Unit Type>Swing Orientation
		Public QV3_UnitType_SwingOrientationAnswer As String

		''' <summary>
		''' Resolves both questions with the usual local-then-parent order and copies their backend
		''' answer names.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
			If Not Group1_UnitType Is Nothing Then
				Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
				Q3_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim tempQG As QuestionGroup = Nothing
				If Q2_UnitType_MullingConstructionMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tempQG, Q2_UnitType_MullingConstructionMethod)
				End If
				If Q3_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tempQG, Q3_UnitType_SwingOrientation)
				End If
			End If
			If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
				QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
			If Not Q3_UnitType_SwingOrientation Is Nothing Then
				QV3_UnitType_SwingOrientationAnswer = Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
		End Sub


		''' <summary>
		''' Builds the snapshot at once. A later change to the window's answers is not reflected in
		''' the string fields.
		''' </summary>
		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class 'window info class

	''' <summary>
	''' Snapshots the Color / Finish &gt; Frame Options Color answer and has no flag pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV714

		Public oWindow As AWindow

		Public Group1_ColorFinish As QuestionGroup 'Color / Finish
		Public Q2_ColorFinish_FrameOptionsColor As Question 'Color / Finish>Frame Options Color
		Public QV2_ColorFinish_FrameOptionsColorAnswer As String

		''' <summary>
		''' Looks in the window's Color / Finish group, falls back to the parent window when the
		''' question is still Nothing, then copies the backend answer name.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
			If Not Group1_ColorFinish Is Nothing Then
				Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions.Item("Frame Options Color")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim tempQG As QuestionGroup = Nothing
				If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", tempQG, Q2_ColorFinish_FrameOptionsColor)
				End If
			End If
			' Left Nothing when no Frame Options Color question is found in either window.
			If Not Q2_ColorFinish_FrameOptionsColor Is Nothing Then
				QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
			End If
		End Sub


		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class 'window info class

	''' <summary>
	''' Snapshots two Frame questions, Jamb Width and Sill Type. Each is resolved and copied
	''' independently.
	''' </summary>
	Private Class WindowInfo_WNAIV930

		Public oWindow As AWindow

		Public Group1_Frame As QuestionGroup 'Frame
		Public Q2_Frame_JambWidth As Question 'Frame>Jamb Width
		Public QV2_Frame_JambWidthAnswer As String
		Public Q3_Frame_SillType As Question 'Frame>Sill Type
		Public QV3_Frame_SillTypeAnswer As String

		''' <summary>
		''' Both questions come from the Frame group when present. Only those still Nothing are
		''' searched in the parent window.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group1_Frame = oWindow.QuestionGroups.Item("Frame")
			If Not Group1_Frame Is Nothing Then
				Q2_Frame_JambWidth = Group1_Frame.Questions.Item("Jamb Width")
				Q3_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim tempQG As QuestionGroup = Nothing
				If Q2_Frame_JambWidth Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", tempQG, Q2_Frame_JambWidth)
				End If
				If Q3_Frame_SillType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tempQG, Q3_Frame_SillType)
				End If
			End If
			' The answers are backend names kept as strings, Jamb Width included; nothing here
			' parses them as numbers.
			If Not Q2_Frame_JambWidth Is Nothing Then
				QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
			End If
			If Not Q3_Frame_SillType Is Nothing Then
				QV3_Frame_SillTypeAnswer = Q3_Frame_SillType.CurrentAnswerBackendName
			End If
		End Sub


		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class 'window info class

	''' <summary>
	''' Combines three snapshots of one window: its product type, a Sidelite Panel question answer,
	''' and two dimension values.
	''' </summary>
	Private Class WindowInfo_WNAIV691

		Public oWindow As AWindow

		''' <summary>
		''' Stays ProductTypes.None when the window is Nothing, because InitOtherFields exits before
		''' assigning it.
		''' </summary>
		Public iPType As ProductTypes = ProductTypes.None
		Public Group3_SidelitePanel As QuestionGroup 'Sidelite Panel
		Public Q4_SidelitePanel_SideliteCustomSlabMadeToOrder As Question 'Sidelite Panel>Sidelite Custom Slab Made To Order
		Public QV4_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String

		Public D1_CallWidthFree As Dimension 'Call Width
		''' <summary>
		''' -1 marks "not found". The value is replaced only when FindDimension yields a Dimension;
		''' for instance, a window with no "Panel Width" dimension leaves DV2_PanelWidthValue at -1.
		''' </summary>
		Public DV1_CallWidthValue As Single = -1
		Public D2_PanelWidthFree As Dimension 'Panel Width
		Public DV2_PanelWidthValue As Single = -1


		''' <summary>
		''' Copies the window's ProductType into iPType once, at construction.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iPType = oWindow.ProductType
		End Sub
		''' <summary>
		''' Same local-then-parent resolution as the other classes, here for the Sidelite Panel
		''' group.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitQuestions1()
			If oWindow Is Nothing Then Exit Sub
			Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
			If Not Group3_SidelitePanel Is Nothing Then
				Q4_SidelitePanel_SideliteCustomSlabMadeToOrder = Group3_SidelitePanel.Questions.Item("Sidelite Custom Slab Made To Order")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim tempQG As QuestionGroup = Nothing
				If Q4_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", tempQG, Q4_SidelitePanel_SideliteCustomSlabMadeToOrder)
				End If
			End If
			If Not Q4_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
				QV4_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Q4_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
			End If
		End Sub
		''' <summary>
		''' Looks the dimensions up only on the window itself. Unlike the questions, there is no
		''' parent-window fallback here.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitDimensions()
			If oWindow Is Nothing Then Exit Sub
			' The dimension field is passed as the target, and the check after each call reads
			' whatever FindDimension placed in it.
			oWindow.FindDimension("Call Width", D1_CallWidthFree)
			If Not D1_CallWidthFree Is Nothing Then
				DV1_CallWidthValue = D1_CallWidthFree.Value
			End If
			oWindow.FindDimension("Panel Width", D2_PanelWidthFree)
			If Not D2_PanelWidthFree Is Nothing Then
				DV2_PanelWidthValue = D2_PanelWidthFree.Value
			End If
		End Sub


		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
			' None of the three Init methods reads a field another one sets, so their order
			' changes no result. All three depend on oWindow being assigned first.
			InitOtherFields()
			InitQuestions1()
			InitDimensions()
		End Sub
	End Class 'window info class

	''' <summary>
	''' Holds only the window's base product type, as distinct from the ProductType that
	''' WindowInfo_WNAIV691 records.
	''' </summary>
	Private Class WindowInfo_WNAIV445

		Public oWindow As AWindow

		''' <summary>
		''' Keeps ProductTypes.None if the wrapped window is Nothing.
		''' </summary>
		Public iBasePType As ProductTypes = ProductTypes.None

		''' <summary>
		''' Copies BaseProductType from the window once, when the object is built.
		''' </summary>
		<JitInPKCachingAttribute> _
		Private Sub InitOtherFields()
			If oWindow Is Nothing Then Exit Sub
			iBasePType = oWindow.BaseProductType
		End Sub


		<JitInPKCachingAttribute> _
		Public Sub New(ByVal oWindow As AWindow)
			MyBase.New()
			Me.oWindow = oWindow
			' Runs after oWindow is set; otherwise iBasePType would stay ProductTypes.None.
			InitOtherFields()
		End Sub
	End Class 'window info class

#End Region

End Class
