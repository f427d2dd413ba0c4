' Builds small per-window snapshots of configuration questions for the bill-of-materials script.
' Each nested WindowInfo class wraps one AWindow, finds a named question group and its questions,
' and stores each question's current answer backend name as a string. Construction drives the
' process: New stores the window and then calls InitQuestions1, which reads that stored window.
' Lookup runs in a fixed order: the window's own group first, then the parent window for any
' question still unresolved, and only then the answer read. Most classes target the Sidelite Panel
' group with glass family and quantity questions, while three target the Door Panel group, one of
' them with the family question alone.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE362
        'Sidelite Panel group questions
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' With no window there is nothing to search and no parent to fall back on, so every
            ' question reference and answer string keeps its default of Nothing.
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'Sidelite Panel group questions
            If Group1_SidelitePanel IsNot Nothing Then
                ' TryGetValue searches the window's own group by exact question name. A miss
                ' leaves the reference Nothing, and that Nothing is the signal the parent fallback
                ' below checks for.
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Family", Q2_SidelitePanel_SideliteGlassFamily)
                ' The quantity question is looked up separately from the family question, so one
                ' can come from the local group while the other comes from the parent window.
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Quantity", Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' The parent fallback runs only when the window has a parent, and each FindQuestion
            ' call is guarded so a question found locally is never replaced. Example: if the local
            ' group holds Sidelite Glass Family but lacks Sidelite Glass Quantity, only the
            ' quantity lookup reaches the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Sidelite Panel group questions
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", groupTemp, Q2_SidelitePanel_SideliteGlassFamily)
                ' Both calls pass groupTemp as a scratch argument, and its value is not read
                ' afterwards in this method. The question reference is handed over through the
                ' last argument.
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", groupTemp, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' Answers are read last so they reflect whichever source supplied the question. A
            ' question found in neither place leaves its answer string Nothing rather than empty.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The window must be stored before InitQuestions1 runs, because that method reads oWindow
        ''' and would otherwise return at once with nothing resolved.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Per-window holder for the Sidelite Panel group, its glass family and glass quantity
    ''' questions, and their answer backend names. All of these are filled once, during
    ''' construction.
    ''' </summary>
    Private Class WindowInfo_WNAE363
        ''' <summary>
        ''' The window being inspected. It also supplies ParentWindow, which is the only fallback
        ''' source for questions the window's own group lacks.
        ''' </summary>
        Public oWindow As AWindow
        'Sidelite Panel group questions
        Public Group1_SidelitePanel As QuestionGroup
        ''' <summary>
        ''' Glass family question, taken from the local Sidelite Panel group when it is present
        ''' there and otherwise from the parent window. It stays Nothing if neither has it.
        ''' </summary>
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        ''' <summary>
        ''' Value of the family question's CurrentAnswerBackendName, read during construction. The
        ''' shown code reads it only once, so later changes to the answer do not show up here.
        ''' </summary>
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        ''' <summary>
        ''' Glass quantity question, resolved the same way as the family question but independently
        ''' of it.
        ''' </summary>
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        ''' <summary>
        ''' Nothing when the quantity question was found nowhere, which is a different result from
        ''' an empty answer name.
        ''' </summary>
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        ''' <summary>
        ''' Resolves the group, both questions and both answers in three ordered stages: local
        ''' lookup, then parent fallback, then answer read.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' If the window is Nothing, this guard returns early and every field stays Nothing.
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'Sidelite Panel group questions
            If Group1_SidelitePanel IsNot Nothing Then
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Family", Q2_SidelitePanel_SideliteGlassFamily)
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Quantity", Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' The parent is asked only about questions that are still Nothing after the local
            ' lookup, so the window's own group takes priority.
            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Sidelite Panel group questions
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", groupTemp, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", groupTemp, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' Because answers are read after both lookup stages, a question supplied by the parent
            ' contributes its answer just as a local one does.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores the window first because InitQuestions1 depends on it. In this class the
        ''' constructor is the only caller of InitQuestions1.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookup sequence as WindowInfo_WNAE363, targeting the Sidelite Panel group
    ''' and its two glass questions.
    ''' </summary>
    Private Class WindowInfo_WNAE364
        ''' <summary>
        ''' Source window. A Nothing value makes InitQuestions1 return before it touches any other
        ''' field.
        ''' </summary>
        Public oWindow As AWindow
        'Sidelite Panel group questions
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        ''' <summary>
        ''' Answer name for the glass family question, or Nothing when that question was not found
        ''' locally or in the parent.
        ''' </summary>
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'Sidelite Panel group questions
            If Group1_SidelitePanel IsNot Nothing Then
                ' Local lookups fill both question fields when the group has them. Missing names
                ' leave the fields Nothing for the fallback stage.
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Family", Q2_SidelitePanel_SideliteGlassFamily)
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Quantity", Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' Without a parent window, questions missing from the local group simply stay
            ' unresolved.
            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Sidelite Panel group questions
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", groupTemp, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", groupTemp, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' The family answer is set only when a question reference exists, so the field can be
            ' Nothing even when the group itself was found.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The constructor is the single entry point, and it resolves everything immediately
        ''' instead of waiting until first use.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Sidelite Panel holder with the same layout and three-stage resolution as the other sidelite
    ''' classes in this file.
    ''' </summary>
    Private Class WindowInfo_WNAE326
        Public oWindow As AWindow
        'Sidelite Panel group questions
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' An early return on a Nothing window also skips the group lookup, so
            ' Group1_SidelitePanel remains Nothing too.
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'Sidelite Panel group questions
            If Group1_SidelitePanel IsNot Nothing Then
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Family", Q2_SidelitePanel_SideliteGlassFamily)
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Quantity", Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' The fallback searches the parent by group name and question name together, so the
            ' parent must use the same Sidelite Panel group name for a match.
            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Sidelite Panel group questions
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", groupTemp, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", groupTemp, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Assigning oWindow before InitQuestions1 is required; reversing the two lines would leave
        ''' every field unset.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Another Sidelite Panel holder that resolves the family and quantity questions and their
    ''' answers once, when it is constructed.
    ''' </summary>
    Private Class WindowInfo_WNAE327
        Public oWindow As AWindow
        'Sidelite Panel group questions
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'Sidelite Panel group questions
            If Group1_SidelitePanel IsNot Nothing Then
                ' If the local group has the family question, the parent fallback for it is
                ' skipped entirely.
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Family", Q2_SidelitePanel_SideliteGlassFamily)
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Quantity", Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Sidelite Panel group questions
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", groupTemp, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", groupTemp, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' Both answer reads are independent, so one answer can be set while the other stays
            ' Nothing.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Sidelite Panel holder identical in behaviour to WindowInfo_WNAE363.
    ''' </summary>
    Private Class WindowInfo_WNAE328
        Public oWindow As AWindow
        'Sidelite Panel group questions
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'Sidelite Panel group questions
            If Group1_SidelitePanel IsNot Nothing Then
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Family", Q2_SidelitePanel_SideliteGlassFamily)
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Quantity", Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' The parent fallback handles windows whose own Sidelite Panel group is absent or
            ' incomplete. If the group itself was Nothing, both questions go to the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Sidelite Panel group questions
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", groupTemp, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", groupTemp, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Sidelite Panel holder that follows the same local-then-parent lookup order.
    ''' </summary>
    Private Class WindowInfo_WNAE329
        Public oWindow As AWindow
        'Sidelite Panel group questions
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'Sidelite Panel group questions
            If Group1_SidelitePanel IsNot Nothing Then
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Family", Q2_SidelitePanel_SideliteGlassFamily)
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Quantity", Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Sidelite Panel group questions
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", groupTemp, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", groupTemp, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Sidelite Panel holder with the same fields and constructor-driven resolution.
    ''' </summary>
    Private Class WindowInfo_WNAE331
        Public oWindow As AWindow
        'Sidelite Panel group questions
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'Sidelite Panel group questions
            If Group1_SidelitePanel IsNot Nothing Then
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Family", Q2_SidelitePanel_SideliteGlassFamily)
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Quantity", Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' Skipped for top-level windows, so for them only the window's own group counts.
            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Sidelite Panel group questions
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", groupTemp, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", groupTemp, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Sidelite Panel holder, again resolving two questions and their answer names at construction.
    ''' </summary>
    Private Class WindowInfo_WNAE332
        Public oWindow As AWindow
        'Sidelite Panel group questions
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'Sidelite Panel group questions
            If Group1_SidelitePanel IsNot Nothing Then
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Family", Q2_SidelitePanel_SideliteGlassFamily)
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Quantity", Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Sidelite Panel group questions
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", groupTemp, Q2_SidelitePanel_SideliteGlassFamily)
                ' The guard means a quantity question already found locally is never overwritten
                ' by the parent's copy.
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", groupTemp, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Per-window holder for the Door Panel group: the door glass family question, the glass
    ''' quantity question and their answer backend names, all resolved once at construction.
    ''' </summary>
    Private Class WindowInfo_WNAE281
        Public oWindow As AWindow
        'Door Panel group questions
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        ''' <summary>
        ''' The key used for this question is Glass Quantity, not Door Glass Quantity, in both the
        ''' local lookup and the parent fallback. These two string literals must stay in step with
        ''' each other.
        ''' </summary>
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' A Nothing window leaves the Door Panel group, both questions and both answers at
            ' Nothing.
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            'Door Panel group questions
            If Group1_DoorPanel IsNot Nothing Then
                ' The exact key strings matter, because TryGetValue matches names as given and
                ' finds nothing under a different spelling.
                Group1_DoorPanel.Questions.TryGetValue("Door Glass Family", Q2_DoorPanel_DoorGlassFamily)
                Group1_DoorPanel.Questions.TryGetValue("Glass Quantity", Q3_DoorPanel_GlassQuantity)
            End If

            ' Only questions the local Door Panel group did not provide are requested from the
            ' parent.
            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Door Panel group questions
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", groupTemp, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", groupTemp, Q3_DoorPanel_GlassQuantity)
            End If

            ' Answers are captured after fallback, so a door question resolved through the parent
            ' still yields an answer name.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores the window and then resolves the Door Panel references at once.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel holder with the same fields, keys and lookup order as WindowInfo_WNAE281.
    ''' </summary>
    Private Class WindowInfo_WNAE280
        Public oWindow As AWindow
        'Door Panel group questions
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            'Door Panel group questions
            If Group1_DoorPanel IsNot Nothing Then
                ' The family and quantity questions are looked up under Door Glass Family and
                ' Glass Quantity.
                Group1_DoorPanel.Questions.TryGetValue("Door Glass Family", Q2_DoorPanel_DoorGlassFamily)
                Group1_DoorPanel.Questions.TryGetValue("Glass Quantity", Q3_DoorPanel_GlassQuantity)
            End If

            ' The parent fallback uses the same two keys under the Door Panel group name.
            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Door Panel group questions
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", groupTemp, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", groupTemp, Q3_DoorPanel_GlassQuantity)
            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Construction runs the full resolution, leaving unresolved entries as Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel holder with only the door glass family question. This class has no quantity
    ''' question or quantity answer field.
    ''' </summary>
    Private Class WindowInfo_WNAE223
        Public oWindow As AWindow
        'Door Panel group questions
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' If there is no window, the group, the question and the answer all stay Nothing.
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            'Door Panel group questions
            If Group1_DoorPanel IsNot Nothing Then
                ' Single local lookup. A miss leaves the field Nothing for the parent fallback to
                ' try.
                Group1_DoorPanel.Questions.TryGetValue("Door Glass Family", Q2_DoorPanel_DoorGlassFamily)
            End If

            ' One guarded FindQuestion call, skipped when the local group already supplied the
            ' question.
            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Door Panel group questions
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", groupTemp, Q2_DoorPanel_DoorGlassFamily)
            End If

            ' The answer name is set only if one of the two lookups produced the question.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores the window before InitQuestions1, which reads it straight away.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Sidelite Panel holder matching the other sidelite classes: two questions and two answer
    ''' names, resolved in order at construction.
    ''' </summary>
    Private Class WindowInfo_WNAE330
        Public oWindow As AWindow
        'Sidelite Panel group questions
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' Returns before any lookup when there is no window, so nothing is resolved.
            If oWindow Is Nothing Then Return

            'Get references to the Group and its children
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'Sidelite Panel group questions
            If Group1_SidelitePanel IsNot Nothing Then
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Family", Q2_SidelitePanel_SideliteGlassFamily)
                Group1_SidelitePanel.Questions.TryGetValue("Sidelite Glass Quantity", Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' The parent is consulted only for questions the local group could not supply.
            If oWindow.ParentWindow IsNot Nothing Then
                'First, references for any special questions need to be acquired, if they weren't already found
                Dim groupTemp As QuestionGroup = Nothing
                'Sidelite Panel group questions
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", groupTemp, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", groupTemp, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' Answer reads come after both lookup stages so they can use parent-supplied
            ' questions.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The whole resolution happens here, once, when the object is created.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAE228
        ''' <summary>
        ''' These declarations mirror the sidelite holders but cover only the glass family question,
        ''' with no quantity question or quantity answer.
        ''' </summary>
        Public oWindow As AWindow
        'Sidelite Panel group questions
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        ''' <summary>
        ''' Stays Nothing until some code assigns it, because nothing in these declarations gives it
        ''' a value.
        ''' </summary>
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
    End Class

End Class
