' Caches, per window type code, the question groups, questions and current answer backend names
' that the bill-of-materials scripts read. Each nested WindowInfo class takes an AWindow in its
' constructor, stores it, and runs one or two InitQuestions methods. Those methods look each
' question up by group name and question name on the window itself. For any question still
' Nothing, they fall back to the window's ParentWindow through FindQuestion. Answer strings are
' read once, when the object is built, and nothing in these classes refreshes them if answers
' change later. Anything that cannot be found stays Nothing, and because Option Strict is Off,
' implicit narrowing conversions and late binding compile here without error.
Option Strict Off
Option Explicit On
Imports WeltaRia
Imports System.Math
Imports System.runtime.InteropServices

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowInfo - Window Code - Used to identify window type and declare question information necessary for scripts"
    Partial Private Class WindowInfo_WNAE288
 

		''' <summary>
		''' Resolves the two Door Panel questions for this window. Here Q2 is Glass Quantity and Q3
		''' is Door Glass Family, which is the reverse of sibling classes such as WNAE359, so
		''' callers must go by field name and not by the number in it.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			' The window's own groups are searched first. If the window has no Door Panel group,
			' the field stays Nothing, both question fields stay Nothing, and the parent fallback
			' below supplies both.
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
				Q3_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
			End If
			' The parent is asked only for questions still unresolved, so a question found on the
			' window itself is never overridden by the parent's. For example, if the window's Door
			' Panel has Glass Quantity but not Door Glass Family, only the Door Glass Family
			' lookup goes to ParentWindow.
			If Not oWindow.ParentWindow Is Nothing Then
				' The same QG variable is passed to both FindQuestion calls, and this method never
				' reads it afterwards. Only the question argument matters to the result.
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q2_DoorPanel_GlassQuantity)
				If Q3_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q3_DoorPanel_DoorGlassFamily)
			End If
			' The backend name is copied only when a question was found somewhere. If neither the
			' window nor its parent had it, the answer field keeps its default of Nothing, and
			' scripts comparing it must allow for that.
			If Not Q2_DoorPanel_GlassQuantity Is Nothing Then
				QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
			End If
			' The Door Glass Family answer is captured the same way, independently of whether
			' Glass Quantity was found.
			If Not Q3_DoorPanel_DoorGlassFamily Is Nothing Then
				QV3_DoorPanel_DoorGlassFamilyAnswer = Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Me.oWindow must be assigned before InitQuestions1, because that method reads the field
		''' and not the parameter. The parameter shadows the field, which is why Me is required.
		''' Constructing with Nothing yields an object whose question and answer fields all stay
		''' Nothing.
		''' </summary>
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			
		End Sub
	End Class
    ''' <summary>
    ''' Caches the Door Panel questions for this window code using the same window-then-parent
    ''' lookup. The numbering is swapped, though: Q2 is Door Glass Family and Q3 is Glass Quantity.
    ''' </summary>
    Private Class WindowInfo_WNAE359
		''' <summary>
		''' The window that all lookups start from. The constructor sets it once, and InitQuestions1
		''' reads it.
		''' </summary>
		Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
		''' <summary>
		''' Each declaration pairs a Question with the String that receives its
		''' CurrentAnswerBackendName during construction. The string is a snapshot and is not linked
		''' to later answer changes.
		''' </summary>
		Public Q2_DoorPanel_DoorGlassFamily As Question, QV2_DoorPanel_DoorGlassFamilyAnswer As String
		Public Q3_DoorPanel_GlassQuantity As Question, QV3_DoorPanel_GlassQuantityAnswer As String
 

		''' <summary>
		''' Fills the Door Glass Family and Glass Quantity fields. Any that cannot be resolved on
		''' the window or its parent are left Nothing rather than raising an error.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
				Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
			End If
			' A window without a parent skips the fallback entirely. In that case only questions
			' present in its own Door Panel group get values.
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q2_DoorPanel_DoorGlassFamily)
				If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q3_DoorPanel_GlassQuantity)
			End If
			If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
				QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If
			If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
				QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Sets the window before running the lookup, since InitQuestions1 exits early when the
		''' field is still Nothing.
		''' </summary>
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			
		End Sub
	End Class
    ''' <summary>
    ''' Same fields, numbering and lookup order as WNAE359: Door Glass Family in Q2 and Glass
    ''' Quantity in Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE358
		Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_DoorGlassFamily As Question, QV2_DoorPanel_DoorGlassFamilyAnswer As String
		Public Q3_DoorPanel_GlassQuantity As Question, QV3_DoorPanel_GlassQuantityAnswer As String
 

		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			' If Door Panel exists on the window but lacks one of the two questions, that question
			' alone is retried on the parent below.
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
				Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q2_DoorPanel_DoorGlassFamily)
				If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q3_DoorPanel_GlassQuantity)
			End If
			If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
				QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If
			If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
				QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' The answer strings are fixed at this point. A new instance is needed to see answers
		''' changed after construction.
		''' </summary>
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			
		End Sub
	End Class
    ''' <summary>
    ''' Declared and resolved exactly like WNAE358 and WNAE359, with Door Glass Family as Q2 and
    ''' Glass Quantity as Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE357
		Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_DoorGlassFamily As Question, QV2_DoorPanel_DoorGlassFamilyAnswer As String
		Public Q3_DoorPanel_GlassQuantity As Question, QV3_DoorPanel_GlassQuantityAnswer As String
 

		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
				Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
			End If
			' The fallback searches the parent under the same group and question names used
			' locally. A parent that names its group differently will not match.
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q2_DoorPanel_DoorGlassFamily)
				If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q3_DoorPanel_GlassQuantity)
			End If
			If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
				QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If
			If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
				QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Runs the single lookup pass for this window code once the window is stored.
		''' </summary>
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			
		End Sub
	End Class
    ''' <summary>
    ''' Uses the WNAE288 numbering: Glass Quantity is Q2 and Door Glass Family is Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE360
		Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassQuantity As Question, QV2_DoorPanel_GlassQuantityAnswer As String
        Public Q3_DoorPanel_DoorGlassFamily As Question, QV3_DoorPanel_DoorGlassFamilyAnswer As String


        ''' <summary>
        ''' Same two-step resolution: local group first, then ParentWindow.FindQuestion only for
        ''' questions still missing, then the answer snapshot.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            'Dont try to initialize if no Window
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
                Q3_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            ' The parent is consulted only when it exists and a question is still missing.
            ' Questions found locally keep their local instance.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim QG As QuestionGroup = Nothing
                'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
                If Q2_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q2_DoorPanel_GlassQuantity)
                If Q3_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q3_DoorPanel_DoorGlassFamily)
            End If
            If Not Q2_DoorPanel_GlassQuantity Is Nothing Then
                QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_DoorGlassFamily Is Nothing Then
                QV3_DoorPanel_DoorGlassFamilyAnswer = Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window and resolves its Door Panel questions immediately, so the fields are
        ''' ready as soon as construction returns.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub
    End Class
    ''' <summary>
    ''' Reads the Sidelite Panel group instead of Door Panel. Its question names carry a Sidelite
    ''' prefix: Sidelite Glass Family as Q2 and Sidelite Glass Quantity as Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE369
		Public oWindow As AWindow
		Public Group1_SidelitePanel As QuestionGroup
		Public Q2_SidelitePanel_SideliteGlassFamily As Question, QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
		Public Q3_SidelitePanel_SideliteGlassQuantity As Question, QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
 

		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			' Because lookup is by exact group name, a window that only has a Door Panel group
			' leaves every Sidelite field Nothing unless the parent has a Sidelite Panel group.
			Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
			If Not Group1_SidelitePanel Is Nothing Then
				Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
				Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
			End If
			' The fallback works as in the door classes. For example, a sidelite window whose own
			' group lacks Sidelite Glass Quantity takes that question, and then its answer, from
			' the parent.
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", QG, Q2_SidelitePanel_SideliteGlassFamily)
				If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", QG, Q3_SidelitePanel_SideliteGlassQuantity)
			End If
			If Not Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
				QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
			End If
			' The quantity answer is read as a backend name string, not a number. Any numeric use
			' must convert it and handle Nothing.
			If Not Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then
				QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Assigns the window first, since InitQuestions1 returns immediately while oWindow is
		''' Nothing.
		''' </summary>
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			
		End Sub
	End Class
    ''' <summary>
    ''' Same layout as WNAE360: Glass Quantity in Q2 and Door Glass Family in Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE351
		Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_GlassQuantity As Question, QV2_DoorPanel_GlassQuantityAnswer As String
		Public Q3_DoorPanel_DoorGlassFamily As Question, QV3_DoorPanel_DoorGlassFamilyAnswer As String
 

		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
				Q3_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
			End If
			' Only unresolved questions go to the parent, so a mix of local and parent questions
			' is possible within one instance.
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q2_DoorPanel_GlassQuantity)
				If Q3_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q3_DoorPanel_DoorGlassFamily)
			End If
			If Not Q2_DoorPanel_GlassQuantity Is Nothing Then
				QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
			End If
			If Not Q3_DoorPanel_DoorGlassFamily Is Nothing Then
				QV3_DoorPanel_DoorGlassFamilyAnswer = Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Single-pass initialization. This class has no second group to resolve.
		''' </summary>
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			
		End Sub
	End Class
    ''' <summary>
    ''' Another Door Panel window code with Glass Quantity as Q2 and Door Glass Family as Q3,
    ''' resolved the same way as WNAE351.
    ''' </summary>
    Private Class WindowInfo_WNAE342
		Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_GlassQuantity As Question, QV2_DoorPanel_GlassQuantityAnswer As String
		Public Q3_DoorPanel_DoorGlassFamily As Question, QV3_DoorPanel_DoorGlassFamilyAnswer As String
 

		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
				Q3_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
			End If
			' When ParentWindow is Nothing and the local group is missing, both questions and both
			' answers remain Nothing.
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q2_DoorPanel_GlassQuantity)
				If Q3_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q3_DoorPanel_DoorGlassFamily)
			End If
			If Not Q2_DoorPanel_GlassQuantity Is Nothing Then
				QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
			End If
			If Not Q3_DoorPanel_DoorGlassFamily Is Nothing Then
				QV3_DoorPanel_DoorGlassFamilyAnswer = Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Stores the window and captures both Door Panel answers once.
		''' </summary>
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			
		End Sub
	End Class
    ''' <summary>
    ''' Same fields and numbering as WNAE342, with Glass Quantity first and Door Glass Family
    ''' second.
    ''' </summary>
    Private Class WindowInfo_WNAE297
		Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_GlassQuantity As Question, QV2_DoorPanel_GlassQuantityAnswer As String
		Public Q3_DoorPanel_DoorGlassFamily As Question, QV3_DoorPanel_DoorGlassFamilyAnswer As String
 

		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
				Q3_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
			End If
			' A question already found on the window is never looked up on the parent, even if the
			' parent holds a different answer.
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q2_DoorPanel_GlassQuantity)
				If Q3_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q3_DoorPanel_DoorGlassFamily)
			End If
			If Not Q2_DoorPanel_GlassQuantity Is Nothing Then
				QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
			End If
			If Not Q3_DoorPanel_DoorGlassFamily Is Nothing Then
				QV3_DoorPanel_DoorGlassFamilyAnswer = Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If

		End Sub
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			
		End Sub
	End Class
    ''' <summary>
    ''' Same fields, numbering and window-then-parent lookup as WNAE297.
    ''' </summary>
    Private Class WindowInfo_WNAE324
		Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_GlassQuantity As Question, QV2_DoorPanel_GlassQuantityAnswer As String
		Public Q3_DoorPanel_DoorGlassFamily As Question, QV3_DoorPanel_DoorGlassFamilyAnswer As String
 

		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
				Q3_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
			End If
			' The two FindQuestion calls are independent, so one missing question does not stop
			' the other from being resolved.
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q2_DoorPanel_GlassQuantity)
				If Q3_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q3_DoorPanel_DoorGlassFamily)
			End If
			If Not Q2_DoorPanel_GlassQuantity Is Nothing Then
				QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
			End If
			If Not Q3_DoorPanel_DoorGlassFamily Is Nothing Then
				QV3_DoorPanel_DoorGlassFamilyAnswer = Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Runs the single lookup pass as soon as the window is stored.
		''' </summary>
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			
		End Sub
	End Class
    ''' <summary>
    ''' Resolves two groups: Door Panel, with Door Glass Family as Q2 and Glass Quantity as Q3, and
    ''' Unit Type, with a single question. Each group has its own InitQuestions method.
    ''' </summary>
    Private Class WindowInfo_WNAE268
		Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_DoorGlassFamily As Question, QV2_DoorPanel_DoorGlassFamilyAnswer As String
		Public Q3_DoorPanel_GlassQuantity As Question, QV3_DoorPanel_GlassQuantityAnswer As String
		''' <summary>
		''' The group numbering continues across methods, so the Unit Type group is Group4 and its
		''' question is Q5, after the Door Panel group and its two questions.
		''' </summary>
		Public Group4_UnitType As QuestionGroup
		Public Q5_UnitType_UnitType As Question, QV5_UnitType_UnitTypeAnswer As String
 

		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
				Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q2_DoorPanel_DoorGlassFamily)
				If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q3_DoorPanel_GlassQuantity)
			End If
			If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
				QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If
			If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
				QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Resolves the Unit Type question. The group and the question share the name "Unit Type",
		''' so the same string is passed for both in the local and the parent lookups.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions2()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			Group4_UnitType = oWindow.QuestionGroups("Unit Type")
			If Not Group4_UnitType Is Nothing Then
				Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
			End If
			' This fallback is separate from the one in InitQuestions1. A window can have its Door
			' Panel questions locally and still take Unit Type from the parent, or the reverse.
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG, Q5_UnitType_UnitType)
			End If
			' If Unit Type resolves nowhere, its answer stays Nothing while the Door Panel answers
			' may still be set.
			If Not Q5_UnitType_UnitType Is Nothing Then
				QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Both init methods read only oWindow and write disjoint fields, so their order does not
		''' change the result. Both must run after the window is assigned.
		''' </summary>
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			InitQuestions2()
			
		End Sub
	End Class
    ''' <summary>
    ''' Same two-group layout and numbering as WNAE268: Door Panel questions in Q2 and Q3, and Unit
    ''' Type in Group4 and Q5.
    ''' </summary>
    Private Class WindowInfo_WNAE274
		Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_DoorGlassFamily As Question, QV2_DoorPanel_DoorGlassFamilyAnswer As String
		Public Q3_DoorPanel_GlassQuantity As Question, QV3_DoorPanel_GlassQuantityAnswer As String
		Public Group4_UnitType As QuestionGroup
		Public Q5_UnitType_UnitType As Question, QV5_UnitType_UnitTypeAnswer As String
 

		<JitInPKCaching()> Private Sub InitQuestions1()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
			If Not Group1_DoorPanel Is Nothing Then
				Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
				Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", QG, Q2_DoorPanel_DoorGlassFamily)
				If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", QG, Q3_DoorPanel_GlassQuantity)
			End If
			If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
				QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
			End If
			If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
				QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Same Unit Type resolution as in WNAE268, reusing the shared group and question name.
		''' </summary>
		<JitInPKCaching()> Private Sub InitQuestions2()
			'Dont try to initialize if no Window
			If oWindow Is Nothing Then Exit Sub
			
			Group4_UnitType = oWindow.QuestionGroups("Unit Type")
			If Not Group4_UnitType Is Nothing Then
				Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
			End If
			If Not oWindow.ParentWindow Is Nothing Then
				Dim QG As QuestionGroup = Nothing
				'QuestionGroup is ByRef argument of FindQuestion method so must provide dummy 
				If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG, Q5_UnitType_UnitType)
			End If
			If Not Q5_UnitType_UnitType Is Nothing Then
				QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
			End If

		End Sub
		''' <summary>
		''' Runs the Door Panel pass and then the Unit Type pass once the window is stored.
		''' </summary>
		<JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitQuestions1()
			InitQuestions2()
			
		End Sub
	End Class
   
    Partial Private Class WindowInfo_WNAE270

        ''' <summary>
        ''' Declares the same fields and numbering as WNAE268 and WNAE274: Door Glass Family as Q2,
        ''' Glass Quantity as Q3, and Unit Type as Group4 and Q5. It has no lookup logic of its own
        ''' in this class body.
        ''' </summary>
        Public oWindow As AWindow
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_DoorGlassFamily As Question, QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question, QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
		Public Q5_UnitType_UnitType As Question, QV5_UnitType_UnitTypeAnswer As String
    End Class
#End Region

End Class
