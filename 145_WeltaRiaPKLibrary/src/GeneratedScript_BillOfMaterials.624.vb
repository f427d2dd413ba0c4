' Each nested WindowInfo class takes a snapshot of one AWindow for bill-of-materials logic. It
' copies the window's product type, then finds two questions: "Steel Slab Style" in the "Door
' Panel" group and "Steel Sidelite Style" in the "Sidelite Panel" group. If the window's own group
' does not supply a question, it asks the parent window, and it caches each found question's
' current answer backend name. The constructor stores the window first and then runs
' InitOtherFields, InitQuestions1 and InitQuestions2 in that order. The classes differ mainly in
' which CFNotSet_/CF_ flag pairs they declare, and this file assigns those flags nothing beyond
' their initializers.
Option Explicit On
Option Strict On


Imports System
Imports WeltaRia
Imports WeltaRia.JitInPKCachingAttribute


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Snapshot of one window that declares the C3 and C4 flag pairs. All fields are public, so the
    ''' enclosing class reads them directly once the constructor has finished.
    ''' </summary>
    Private Class WindowInfo_WNAE105
		''' <summary>
		''' Set by the constructor before any Init method runs. If it is Nothing, every Init method
		''' returns at once and the snapshot keeps only its default field values.
		''' </summary>
		Public oWindow As AWindow
		''' <summary>
		''' Copied once at construction. If the window's ProductType changes later, this snapshot
		''' does not see it.
		''' </summary>
		Public iPType As ProductTypes
		''' <summary>
		''' Starts True, unlike its CF_ partner below. This file changes neither field after
		''' initialization.
		''' </summary>
		Public CFNotSet_A11I596C3 As Boolean = True
		''' <summary>
		''' No initializer, so it starts False while CFNotSet_A11I596C3 starts True.
		''' </summary>
		Public CF_A11I596C3 As Boolean
		Public CFNotSet_A11I596C4 As Boolean = True
		Public CF_A11I596C4 As Boolean
		' Initialize values for other fields
		<JitInPKCaching()> Private Sub InitOtherFields()
			' Guard for a snapshot built on Nothing. Without it, reading ProductType would throw a
			' null reference exception.
			If (oWindow Is Nothing) Then Return

			' For a null window, iPType keeps the default value of the ProductTypes enum because
			' of the guard above.
			iPType = oWindow.ProductType
		End Sub

		' Pick up questions and their answers from the window
		Public Group1_DoorPanel As QuestionGroup
		''' <summary>
		''' Q2 holds the resolved question and QV2 its cached answer. QV2 stays Nothing when neither
		''' this window nor its parent supplies the question.
		''' </summary>
		Public Q2_DoorPanel_SteelSlabStyle As Question, QV2_DoorPanel_SteelSlabStyleAnswer As String
        ''' <summary>
        ''' Resolves Q2 in two stages: first from this window's "Door Panel" group, then, only if
        ''' that fails, from the parent window. It then caches the answer name. A question found
        ''' locally always takes precedence over the parent's.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            ' The lookup result is kept in Group1_DoorPanel even when it is Nothing. The next
            ' check then stops the question lookup from running on a missing group.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                ' If the group exists but lacks "Steel Slab Style", Q2 is left Nothing here, which
                ' triggers the parent fallback below.
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            ' Fallback runs only when there is a parent and the local lookup produced no question.
            ' A top-level window with no local question ends with Q2 still Nothing.
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                    ' FoundGroup is a throwaway local, so Group1_DoorPanel is not replaced by the
                    ' parent's group. After a successful fallback, Group1_DoorPanel may be Nothing
                    ' while Q2 is set.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style",
                                FoundGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            ' Reads the backend name once. For example, a window with an empty "Door Panel" group
            ' and a parent holding the question gets Q2 from the parent, and QV2 is that
            ' question's CurrentAnswerBackendName at construction time.
            If (Q2_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Group for the sidelite question, filled the same way as Group1_DoorPanel and left
        ''' Nothing if the window lacks the group.
        ''' </summary>
        Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SteelSideliteStyle As Question, QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        ''' <summary>
        ''' Same two-stage lookup as InitQuestions1, applied to the sidelite question. It touches no
        ''' state written by InitQuestions1, so the two could run in either order.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            ' A window with no "Sidelite Panel" group leaves Group3 and Q4 as Nothing and falls
            ' through to the parent search.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                    ' The parent search is given the same group and question names as the local
                    ' lookup. Whatever group it finds is discarded in the local FoundGroup.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style",
                                FoundGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            ' Q4 may now come from the window or from its parent. Either way the answer is cached
            ' as a plain string, so later readers need no null check on Q4 to read QV4.
            If (Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing) Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Construction does all the work. Me.oWindow must be assigned before the Init calls
        ''' because each of them reads the field rather than a parameter.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			' InitOtherFields runs first only by convention. It shares no fields with the two
			' question initializers.
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

    ''' <summary>
    ''' Same lookup flow as WindowInfo_WNAE105, but this class declares only the C4 flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAE106
		Public oWindow As AWindow
		Public iPType As ProductTypes
		''' <summary>
		''' Starts True and is not changed in this file. CF_A11I596C4 below starts False.
		''' </summary>
		Public CFNotSet_A11I596C4 As Boolean = True
		Public CF_A11I596C4 As Boolean
		' Initialize values for other fields
		<JitInPKCaching()> Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then Return

			' Product type is captured before the question lookups, but neither lookup depends on
			' it.
			iPType = oWindow.ProductType
		End Sub

		' Pick up questions and their answers from the window
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_SteelSlabStyle As Question, QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' With a null window this returns immediately, leaving Group1, Q2 and QV2 all Nothing.
            If (oWindow Is Nothing) Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                    ' Only this window's immediate parent is asked here. The file does not show
                    ' whether FindQuestion searches further up.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style",
                                FoundGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If (Q2_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' QV2 is assigned only when a question was found, so a missing question leaves QV2
                ' Nothing rather than an empty string.
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub

        Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SteelSideliteStyle As Question, QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        ''' <summary>
        ''' Sidelite lookup. If the window has the group and the question, the parent is never
        ''' consulted, even when it has a question with the same names.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style",
                                FoundGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If (Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing) Then
                ' The answer is captured once. A user changing the sidelite answer after this
                ' snapshot is built will not update QV4.
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' The order of the three Init calls matters only in that oWindow is set first. Each Init
        ''' guards against a null window on its own.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

    ''' <summary>
    ''' Another window snapshot with only the C4 flag pair. Its constructor and lookups follow the
    ''' same steps as WindowInfo_WNAE106.
    ''' </summary>
    Private Class WindowInfo_WNAE107
		Public oWindow As AWindow
		Public iPType As ProductTypes
		Public CFNotSet_A11I596C4 As Boolean = True
		Public CF_A11I596C4 As Boolean
		' Initialize values for other fields
		<JitInPKCaching()> Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then Return

			' Assigned only when oWindow is not Nothing, since the guard above returns early
			' otherwise.
			iPType = oWindow.ProductType
		End Sub

		' Pick up questions and their answers from the window
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_SteelSlabStyle As Question, QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            ' Group lookup by its display name "Door Panel". The name must match the window's
            ' group exactly as the QuestionGroups indexer resolves it.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                    ' Reached only with a parent present and Q2 still Nothing after the local
                    ' step. Q2 is passed so the call can fill it.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style",
                                FoundGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If (Q2_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub

        Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SteelSideliteStyle As Question, QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                ' The question name "Steel Sidelite Style" is used both here and in the parent
                ' fallback, so any rename must change both places.
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style",
                                FoundGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If (Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing) Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' A fully built snapshot has oWindow set, iPType copied, and each question resolved from
        ''' the window or its parent, or left Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

    ''' <summary>
    ''' Window snapshot with only the C4 flag pair and the same two question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAE108
		Public oWindow As AWindow
		Public iPType As ProductTypes
		Public CFNotSet_A11I596C4 As Boolean = True
		Public CF_A11I596C4 As Boolean
		' Initialize values for other fields
		<JitInPKCaching()> Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then Return

			iPType = oWindow.ProductType
		End Sub

		' Pick up questions and their answers from the window
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_SteelSlabStyle As Question, QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                ' Group1_DoorPanel is known to be non-null at this point, so this indexer call
                ' cannot fail on a null group.
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                    ' FindQuestion receives Q2 after the local lookup has left it Nothing. When
                    ' the parent has no such question, Q2 stays Nothing.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style",
                                FoundGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If (Q2_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub

        Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SteelSideliteStyle As Question, QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                ' Group3 and Q4 are set independently. A non-null Group3 with a Nothing Q4 means
                ' the window has the group but not this question.
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style",
                                FoundGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If (Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing) Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Same construction order as the other snapshot classes: store the window, copy the
        ''' product type, then resolve the door and sidelite questions.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

    ''' <summary>
    ''' Snapshot declaring three flag pairs, C2, C3 and C4, around the same window and question
    ''' lookups as the classes above.
    ''' </summary>
    Private Class WindowInfo_WNAE97
		Public oWindow As AWindow
		Public iPType As ProductTypes
		''' <summary>
		''' Each CFNotSet_ flag starts True and its CF_ partner starts False, giving three
		''' independent pairs in this class.
		''' </summary>
		Public CFNotSet_A11I596C2 As Boolean = True
		Public CF_A11I596C2 As Boolean
		Public CFNotSet_A11I596C3 As Boolean = True
		Public CF_A11I596C3 As Boolean
		Public CFNotSet_A11I596C4 As Boolean = True
		Public CF_A11I596C4 As Boolean
		' Initialize values for other fields
		<JitInPKCaching()> Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then Return

			iPType = oWindow.ProductType
		End Sub

		' Pick up questions and their answers from the window
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_SteelSlabStyle As Question, QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            ' If the window has no "Door Panel" group, Group1_DoorPanel is Nothing and the parent
            ' fallback below is the only way Q2 can be found.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style",
                                FoundGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If (Q2_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' The backend name is read rather than a display value, so QV2 holds whatever
                ' identifier the question reports as CurrentAnswerBackendName.
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub

        Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SteelSideliteStyle As Question, QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                    ' Worked case: the window lacks "Sidelite Panel" and the parent has it. Group3
                    ' stays Nothing, Q4 comes from the parent, and QV4 gets the parent question's
                    ' answer name.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style",
                                FoundGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If (Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing) Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' The constructor takes the window as its only input. Passing Nothing is tolerated and
        ''' yields a snapshot with default fields and the initial flag values.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

    ''' <summary>
    ''' Same three flag pairs and lookup flow as WindowInfo_WNAE97.
    ''' </summary>
    Private Class WindowInfo_WNAE98
		Public oWindow As AWindow
		Public iPType As ProductTypes
		Public CFNotSet_A11I596C2 As Boolean = True
		Public CF_A11I596C2 As Boolean
		Public CFNotSet_A11I596C3 As Boolean = True
		Public CF_A11I596C3 As Boolean
		Public CFNotSet_A11I596C4 As Boolean = True
		Public CF_A11I596C4 As Boolean
		' Initialize values for other fields
		<JitInPKCaching()> Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then Return

			' The only non-question state this class derives from the window.
			iPType = oWindow.ProductType
		End Sub

		' Pick up questions and their answers from the window
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_SteelSlabStyle As Question, QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                    ' The parent is consulted per question, so the door question may come from the
                    ' parent while the sidelite question comes from the window itself.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style",
                                FoundGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If (Q2_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub

        Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SteelSideliteStyle As Question, QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                    ' Called only when the parent exists and the window's own lookup left Q4
                    ' Nothing.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style",
                                FoundGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If (Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing) Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' All public fields are final after this constructor returns. Nothing in this class
        ''' recomputes them later.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

    ''' <summary>
    ''' Three flag pairs, C2 to C4, with the same window and question handling as WindowInfo_WNAE97.
    ''' </summary>
    Private Class WindowInfo_WNAE99
		Public oWindow As AWindow
		Public iPType As ProductTypes
		Public CFNotSet_A11I596C2 As Boolean = True
		Public CF_A11I596C2 As Boolean
		Public CFNotSet_A11I596C3 As Boolean = True
		Public CF_A11I596C3 As Boolean
		Public CFNotSet_A11I596C4 As Boolean = True
		Public CF_A11I596C4 As Boolean
		' Initialize values for other fields
		<JitInPKCaching()> Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then Return

			iPType = oWindow.ProductType
		End Sub

		' Pick up questions and their answers from the window
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_SteelSlabStyle As Question, QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                ' Q2 is filled from the window's own group when possible, and this local result
                ' blocks the parent lookup.
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style",
                                FoundGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If (Q2_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' QV2 stays Nothing when neither the window nor its parent supplies the door
                ' question.
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub

        Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SteelSideliteStyle As Question, QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style",
                                FoundGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If (Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing) Then
                ' QV4 mirrors QV2 for the sidelite question: it is set only when a question was
                ' resolved.
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' The fields are ready as soon as the object is built, so callers can read QV2 and QV4
        ''' directly after New returns.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

    ''' <summary>
    ''' Window snapshot declaring the C2, C3 and C4 flag pairs, with the same lookups as
    ''' WindowInfo_WNAE97.
    ''' </summary>
    Private Class WindowInfo_WNAE100
		Public oWindow As AWindow
		Public iPType As ProductTypes
		Public CFNotSet_A11I596C2 As Boolean = True
		Public CF_A11I596C2 As Boolean
		Public CFNotSet_A11I596C3 As Boolean = True
		Public CF_A11I596C3 As Boolean
		Public CFNotSet_A11I596C4 As Boolean = True
		Public CF_A11I596C4 As Boolean
		' Initialize values for other fields
		<JitInPKCaching()> Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then Return

			iPType = oWindow.ProductType
		End Sub

		' Pick up questions and their answers from the window
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_SteelSlabStyle As Question, QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                    ' The group found by the parent search lands in the local FoundGroup, so
                    ' Group1_DoorPanel reflects only the window's own groups.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style",
                                FoundGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If (Q2_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub

        Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SteelSideliteStyle As Question, QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                    ' Same fallback rule for the sidelite question: it applies only with a parent
                    ' present and no local question.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style",
                                FoundGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If (Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing) Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Stores the window and then runs the three initializers in a fixed order, each guarded
        ''' against a null window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

    Partial Private Class WindowInfo_WNAE101
		''' <summary>
		''' Unlike the other snapshot classes, this part declares CF_ flags without CFNotSet_
		''' partners. Both CF_ flags start False.
		''' </summary>
		Public oWindow As AWindow
		Public CF_A11I596C3 As Boolean
		Public CF_A11I596C4 As Boolean
		' Initialize values for other fields
		<JitInPKCaching()> Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then Return

			' Writes iPType, which the other part of this partial class declares.
			iPType = oWindow.ProductType
		End Sub

		' Pick up questions and their answers from the window
		Public Group1_DoorPanel As QuestionGroup
		Public Q2_DoorPanel_SteelSlabStyle As Question, QV2_DoorPanel_SteelSlabStyleAnswer As String
        ''' <summary>
        ''' Same door-question lookup as in the other classes: local group first, then the parent,
        ''' then the answer name is cached.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' Pick up questions from parent window where possible
            Dim FoundGroup As QuestionGroup = Nothing
            If (oWindow.ParentWindow IsNot Nothing) Then
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                    ' Fills Q2 from the parent only when the local group was missing or lacked the
                    ' question.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style",
                                FoundGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If (Q2_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' Captured once. Later answer changes on the window are not reflected in this
                ' field.
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Holds the "Sidelite Panel" group for this class. It keeps its default Nothing until
        ''' something assigns it.
        ''' </summary>
        Public Group3_SidelitePanel As QuestionGroup
		Public Q4_SidelitePanel_SteelSideliteStyle As Question, QV4_SidelitePanel_SteelSideliteStyleAnswer As String
	End Class

End Class
