Imports System.Math
Imports WeltaRia.PKLibrary.PartsList
Imports WeltaRia.Core

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits PKLibrary.NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE308

        'Questions

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Without a window there is nothing to look up. All questions and answers are left
            ' Nothing, and no error is raised.
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            ' A window without a "Door Panel" group skips its own lookup and relies only on
            ' the parent lookup below.
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                ' Scratch holder for the group that FindQuestion is given. Both calls share it
                ' and it is discarded afterwards, so Group1_DoorPanel keeps referring only to
                ' this window's own group, even when the questions came from the parent.
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                ' Runs only for a question that this window's own group did not supply. A
                ' question found on the window itself therefore always takes precedence over
                ' the parent's.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                ' Checked on its own, so a window that has Door Glass Family but lacks Glass
                ' Quantity still takes the quantity question from its parent.
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            ' Answers are read only after both lookups, so answers to questions supplied by
            ' the parent are captured as well. Moving the reads above the parent lookup would
            ' leave these answers Nothing for windows that depend on their parent.
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Builds the snapshot straight away; there is no separate load step. The answers
        ''' therefore reflect the window as it stood at construction.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Must be assigned before InitQuestions1 runs, because the lookup reads this field
            ' and exits early when it is Nothing.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Uses the same rules as WindowInfo_WNAE308. The window's own "Door Panel" group is
    ''' checked first, the parent window fills in each question still missing, and the answers
    ''' are captured once at construction.
    ''' </summary>
    Private Class WindowInfo_WNAE307
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' A Nothing window leaves every question and answer Nothing.
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                ' Asks the parent only for questions still unset, so the window's own question
                ' wins.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            ' Must stay after the parent lookup, or answers from the parent's questions are
            ' lost.
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Reads only the Door Glass Family question. This window type has no Glass Quantity field,
    ''' so parts-list code written against the other types cannot take a quantity answer from
    ''' it.
    ''' </summary>
    Private Class WindowInfo_WNAE226
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' A Nothing window leaves the group, the question and the answer all Nothing.
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                ' Door Glass Family is the only question taken from this window's group. Any
                ' other question in the group is ignored here.
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                ' Falls back to the parent only when the window's own group did not supply the
                ' question.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which exits early when this field is Nothing.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same lookup as the other Door Panel types: own group first, parent as a per-question
    ''' fallback, answers snapshotted at construction. Either answer may be Nothing.
    ''' </summary>
    Private Class WindowInfo_WNAE305
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                ' Each FindQuestion call is guarded separately, so a question found locally is
                ' never replaced by the parent's.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            ' Read after the parent lookup, so that a quantity supplied by the parent is
            ' captured.
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel answers for this window type. The resolution order and the Nothing rules are
    ''' the same as in WindowInfo_WNAE308.
    ''' </summary>
    Private Class WindowInfo_WNAE320
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                ' Only reached when this window's own group lacked Glass Quantity.
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel answers for this window type, resolved from the window's own group first and
    ''' then from the parent. Both answers are fixed at construction.
    ''' </summary>
    Private Class WindowInfo_WNAE318
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                ' The shared tmpGroup is overwritten here and never read, so Group1_DoorPanel
                ' is unaffected by where the question was found.
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAE319
        ''' <summary>
        ''' The field layout matches the other Door Panel window types, so the same Nothing
        ''' rules apply to its questions and answers.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
    End Class

    ''' <summary>
    ''' Door Panel answers for this window type. Resolution follows WindowInfo_WNAE308: local
    ''' group, then parent, then a one-time read of the answers.
    ''' </summary>
    Private Class WindowInfo_WNAE304
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            ' Nothing here means the quantity question was found on neither this window nor
            ' its parent.
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel answers for this window type, using the same local-then-parent lookup and the
    ''' same snapshot at construction.
    ''' </summary>
    Private Class WindowInfo_WNAE303
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                ' Asks the parent only when the local group did not supply the question.
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel answers for this window type. Either question can come from this window or
    ''' its parent, independently of the other.
    ''' </summary>
    Private Class WindowInfo_WNAE314
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            ' Read after the parent lookup, so that a quantity supplied by the parent is
            ' captured.
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel answers for this window type, resolved and snapshotted the same way as in the
    ''' other types.
    ''' </summary>
    Private Class WindowInfo_WNAE313
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                ' Only questions still unset are sought on the parent.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel answers for this window type. The same Nothing rules and the same lookup
    ''' order apply.
    ''' </summary>
    Private Class WindowInfo_WNAE312
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            ' Must follow the parent lookup, or a quantity supplied by the parent is not
            ' captured.
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel answers for this window type, looked up from the window's own group first and
    ''' then from its parent.
    ''' </summary>
    Private Class WindowInfo_WNAE311
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                ' Only reached when this window's own group lacked Glass Quantity.
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel answers for this window type. The answers are fixed when the object is built.
    ''' </summary>
    Private Class WindowInfo_WNAE310
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                ' A question found locally is never replaced by the parent's.
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel answers for this window type, using the same local-then-parent lookup as the
    ''' other types.
    ''' </summary>
    Private Class WindowInfo_WNAE309
        Public oWindow As WeltaRia.AWindow 'handle to window

        'Questions
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String

        'Initialize questions
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Questions that are in the question group
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            'Questions in WindowInfo that are not in a group may be located this way (similarly, Info.FindQuestion and Thermal.FindQuestion
            'are useful functions for locating a question anywhere if the name is unique). 
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
            End If
            'Get question answers
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            ' Read after the parent lookup, so that a quantity supplied by the parent is
            ' captured.
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigned before InitQuestions1, which reads it.
            Me.oWindow = oWindow

            'Load questions
            InitQuestions1()
        End Sub
    End Class

End Class
