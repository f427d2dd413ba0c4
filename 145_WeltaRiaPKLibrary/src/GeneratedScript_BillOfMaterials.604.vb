' Holds nested helper classes that take an AWindow and, when constructed, resolve one named
' question group and one or two named questions inside it, then copy each found question's
' CurrentAnswerBackendName into a string field. Lookup searches the window's own QuestionGroups
' first. Only for questions still unresolved does it ask ParentWindow.FindQuestion, and it takes
' the parent's group only when the local group was absent. The window must be stored before
' InitQuestions1 runs, because that method reads it. Results sit in public fields that start as
' Nothing and stay Nothing for anything not found.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE228


        ''' <summary>
        ''' Stores the window and then runs the lookups. If the two statements were swapped,
        ''' InitQuestions1 would see a Nothing window, return at once and leave every field unset.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The parameter has the same name as the field, so Me. is what makes this an
            ' assignment to the field rather than to the parameter itself.
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Resolves the Sidelite Panel group and its Sidelite Glass Family question, then snapshots
        ''' the answer. It runs once, from the constructor, and nothing shown calls it again, so a
        ''' later change to the answer does not reach the string field.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            ' With no window there is nothing to search, so every field keeps its default Nothing.
            ' That includes the answer string, which is Nothing rather than an empty string.
            If oWindow Is Nothing Then
                Return
            End If

            ' The local lookup comes first, and the code treats a Nothing result as a missing
            ' group. In that case the question lookup below is skipped and the parent fallback
            ' gets its turn.
            Group1_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Not Group1_SidelitePanel Is Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If
            ' The fallback to the parent runs only when a parent exists, and only for a question
            ' the local search left as Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    ' tmpQuestionGroup is cleared right before each call, so the adoption test
                    ' below cannot pick up a group left over from an earlier lookup.
                    tmpQuestionGroup = Nothing
                    ' FindQuestion gets the group name, the question name and both variables. The
                    ' code then reads the question field back to learn whether the parent search
                    ' succeeded, so it relies on FindQuestion to fill them.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpQuestionGroup, Q2_SidelitePanel_SideliteGlassFamily)
                    ' The parent's group is taken only when the question was found and the local
                    ' group was missing. For example, if this window has a Sidelite Panel group
                    ' that lacks the question, the question comes from the parent but
                    ' Group1_SidelitePanel stays the local group.
                    If Not Q2_SidelitePanel_SideliteGlassFamily Is Nothing AndAlso Group1_SidelitePanel Is Nothing Then Group1_SidelitePanel = tmpQuestionGroup
                End If

            End If
            ' The answer is copied only for a resolved question. Otherwise QV2 stays Nothing, so
            ' readers must allow for Nothing as well as for whatever string the answer holds.
            If Not Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Caches the Sidelite Panel group, its glass family and glass quantity questions, and a string
    ''' copy of each answer. The numeric prefix ties each QV field to the Q field with the same
    ''' number, and Group1 is shared by both questions.
    ''' </summary>
    Private Class WindowInfo_WNAE325
        ''' <summary>
        ''' The window the lookups run against. The constructor sets it and it may be Nothing, in
        ''' which case every other field stays Nothing.
        ''' </summary>
        Public _
         oWindow As AWindow
        Public _
         Group1_SidelitePanel As QuestionGroup
        Public _
         Q2_SidelitePanel_SideliteGlassFamily As Question
        ''' <summary>
        ''' Answer snapshot for Q2, read from CurrentAnswerBackendName once during construction.
        ''' </summary>
        Public _
         QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public _
         Q3_SidelitePanel_SideliteGlassQuantity As Question
        ''' <summary>
        ''' Answer snapshot for Q3. The quantity is kept as the answer's backend name string,
        ''' unparsed, so any numeric use needs its own conversion.
        ''' </summary>
        Public _
         QV3_SidelitePanel_SideliteGlassQuantityAnswer As String


        ''' <summary>
        ''' The field is assigned before InitQuestions1 runs, because that method both guards on
        ''' oWindow and reads from it.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Uses the same two-stage lookup as the single-question class above, with two questions
        ''' sharing one group field.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            Group1_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Not Group1_SidelitePanel Is Nothing Then
                ' Both questions are looked up in the same local group. If one is found and the
                ' other is not, only the missing one goes to the parent below.
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions.Item("Sidelite Glass Family")
                Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions.Item("Sidelite Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                ' Each question has its own fallback block, and the blocks are independent. The
                ' parent can supply one question while the other came from this window.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpQuestionGroup, Q2_SidelitePanel_SideliteGlassFamily)
                    If Not Q2_SidelitePanel_SideliteGlassFamily Is Nothing AndAlso Group1_SidelitePanel Is Nothing Then Group1_SidelitePanel = tmpQuestionGroup
                End If
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                    ' Reset again because the previous lookup may already have filled
                    ' tmpQuestionGroup. Without this reset, the quantity test below could act on
                    ' the family's group.
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", tmpQuestionGroup, Q3_SidelitePanel_SideliteGlassQuantity)
                    ' Worked case: the window has no local Sidelite Panel group, and the parent
                    ' finds the family in group A and the quantity in group B. The first adoption
                    ' sets Group1 to A. At this line Group1 is no longer Nothing, so B is ignored
                    ' and the group field reflects only the first question found.
                    If Not Q3_SidelitePanel_SideliteGlassQuantity Is Nothing AndAlso Group1_SidelitePanel Is Nothing Then Group1_SidelitePanel = tmpQuestionGroup
                End If

            End If
            If Not Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            ' Checked separately from Q2, so QV3 can be set while QV2 stays Nothing, or the
            ' reverse.
            If Not Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Caches the Door Panel group, its Door Glass Family and Glass Quantity questions, and a
    ''' string snapshot of each answer. The lookup code has the same shape as in the Sidelite class,
    ''' so a change to the lookup rules must be repeated in each class that copies it for them to
    ''' stay consistent.
    ''' </summary>
    Private Class WindowInfo_WNAE287
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        ''' <summary>
        ''' The question this field receives is named "Glass Quantity", with no Door prefix, even
        ''' though the field name has one. Lookups go by the string, not by the field name.
        ''' </summary>
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            ' These strings are the only link to the window's data. Renaming the fields changes
            ' nothing, but editing these strings changes what is found.
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    ' When the window has no Door Panel group at all, both questions reach the
                    ' fallback, and whichever one is found first decides Group1_DoorPanel.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                ' QV3 gets its value only through Q3, so an unresolved quantity question leaves
                ' QV3 as Nothing rather than a zero or empty value.
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Performs the same Door Panel lookup as the class above. Each instance keeps its own fields,
    ''' so two instances built for different windows share no state.
    ''' </summary>
    Private Class WindowInfo_WNAE286
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        ''' <summary>
        ''' All the work happens during construction, with no separate load call, so the fields are
        ''' ready as soon as New returns.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            ' A Nothing window is accepted rather than rejected, and it yields an instance whose
            ' fields are all Nothing.
            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            ' When the window has no parent, unresolved questions simply stay Nothing. This code
            ' raises no error for them.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    ' The group is adopted from the quantity lookup only if the family lookup, or
                    ' the local search, has not already set it.
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Performs the same Door Panel family and quantity lookup, storing its results in its own set
    ''' of public fields.
    ''' </summary>
    Private Class WindowInfo_WNAE285
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        ''' <summary>
        ''' Receives the window by value as a reference, so the instance keeps that same window
        ''' object and reads it only during this call.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    ' Example: the local Door Panel group exists and holds Glass Quantity but not
                    ' Door Glass Family. Q3 is set locally and the parent supplies Q2 here.
                    ' Group1_DoorPanel stays the local group, because it was not Nothing.
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            ' Reading CurrentAnswerBackendName here, not later, fixes the answer string at the
            ' moment of construction.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Has the same fields and lookup order as the other Door Panel classes in this file.
    ''' </summary>
    Private Class WindowInfo_WNAE284
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            ' The question lookups run only when the group was found, because reading Questions
            ' from a Nothing reference would throw.
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    ' Sends the same group and question names to the parent that the local lookup
                    ' used, so both stages look for the same data.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            ' Guarded the same way as Q2. Without the check, reading CurrentAnswerBackendName from
            ' a missing question would throw.
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Another Door Panel holder with the same two questions and answer snapshots.
    ''' </summary>
    Private Class WindowInfo_WNAE282
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                ' tmpQuestionGroup is local to this call and exists only to catch the group that
                ' the parent search reports. It is never stored unless adopted below.
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    ' Taking the group only when it is still Nothing means a locally found group
                    ' is never replaced by the parent's.
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Resolves the Door Panel group and questions the same way as the neighbouring classes.
    ''' </summary>
    Private Class WindowInfo_WNAE283
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        ''' <summary>
        ''' Construction fills every field it can in one pass. After New returns, the fields reflect
        ''' the window as it was at that moment.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                ' This check skips the parent when this window already supplied the question, so a
                ' local question always wins over one the parent could supply.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            ' QV2 is written once here and nowhere else in the class.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Door Panel holder with the same lookup as the classes above. Its Group1 field may end up
    ''' pointing at a group owned by the parent window.
    ''' </summary>
    Private Class WindowInfo_WNAE302
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The constructor assigns this field first, because InitQuestions1 reads it.
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            ' A window with no Door Panel group leaves Group1_DoorPanel as Nothing here and skips
            ' both local question lookups.
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    ' The quantity lookup runs whether or not the family lookup just above
                    ' succeeded, because the two If blocks are independent.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                ' If only the family question resolved, this block is skipped and QV3 stays
                ' Nothing.
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Door Panel holder repeating the same two-question lookup.
    ''' </summary>
    Private Class WindowInfo_WNAE301
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' InitQuestions1 is private and is called only from here, so its lookups cannot be
            ' rerun from outside the class.
            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            ' The parent is consulted only when one exists, so a window without a parent ends with
            ' whatever the local search found.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    ' The quantity lookup can still set the group when the family lookup failed to
                    ' find its question in the parent, since the earlier adoption test then left
                    ' Group1 as Nothing.
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Door Panel holder with the same public fields and the same fallback rules.
    ''' </summary>
    Private Class WindowInfo_WNAE300
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            ' When the group is missing, its question fields stay Nothing, and the parent branch
            ' below decides whether they get filled.
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    ' The adoption test checks Q3 itself, not tmpQuestionGroup, so a group
                    ' reported for a question that was not found is never taken.
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            ' The family answer is taken from whichever source supplied Q2, local or parent, and
            ' the string does not record which one it was.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Door Panel holder following the same local-then-parent order as the other classes.
    ''' </summary>
    Private Class WindowInfo_WNAE298
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Runs local lookups, then parent fallbacks, then answer reads. The answer reads must come
        ''' last so they see questions found by the parent as well as local ones.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                ' Skipped when the local group already held Glass Quantity, so the parent is asked
                ' only for what is missing.
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Door Panel holder with the same structure as the classes above.
    ''' </summary>
    Private Class WindowInfo_WNAE299
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String


        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            ' Returns before any lookup, so a Nothing window never reaches QuestionGroups or
            ' ParentWindow.
            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    tmpQuestionGroup = Nothing
                    ' The result lands directly in Q3, so a successful parent search is enough to
                    ' make the QV3 assignment below run.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpQuestionGroup, Q3_DoorPanel_GlassQuantity)
                    If Not Q3_DoorPanel_GlassQuantity Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                ' Runs last, after every lookup, so it sees the final value of Q3 from either
                ' source.
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    ''' <summary>
    ''' Looks up only the Door Glass Family question, so unlike the Door Panel classes above it
    ''' holds no quantity question or answer.
    ''' </summary>
    Private Class WindowInfo_WNAE225
        Public _
         oWindow As AWindow
        Public _
         Group1_DoorPanel As QuestionGroup
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String


        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                ' With only one question, the group is searched once, and a missing Door Glass
                ' Family falls straight to the parent branch.
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    tmpQuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                    ' With a single fallback, the parent's group is taken whenever the parent
                    ' found the question and no local Door Panel group existed.
                    If Not Q2_DoorPanel_DoorGlassFamily Is Nothing AndAlso Group1_DoorPanel Is Nothing Then Group1_DoorPanel = tmpQuestionGroup
                End If

            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                ' QV2 is the only answer this class keeps. It is Nothing whenever neither the
                ' window nor its parent supplied the question.
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If


        End Sub

    End Class
    Partial Private Class WindowInfo_WNAE308
        ''' <summary>
        ''' The window these fields describe. Like every field here, it is Nothing until something
        ''' assigns it.
        ''' </summary>
        Public _
         oWindow As AWindow
        ''' <summary>
        ''' Door Panel group field, of the same type and name as in the Door Panel classes above.
        ''' </summary>
        Public _
         Group1_DoorPanel As QuestionGroup
        ''' <summary>
        ''' Door Glass Family question, which goes with QV2 through the shared number.
        ''' </summary>
        Public _
         Q2_DoorPanel_DoorGlassFamily As Question
        ''' <summary>
        ''' String form of Q2's answer, kept separately from the question object.
        ''' </summary>
        Public _
         QV2_DoorPanel_DoorGlassFamilyAnswer As String
        ''' <summary>
        ''' Glass Quantity question, which goes with QV3 through the shared number.
        ''' </summary>
        Public _
         Q3_DoorPanel_GlassQuantity As Question
        ''' <summary>
        ''' String form of Q3's answer, which holds no value until it is assigned.
        ''' </summary>
        Public _
         QV3_DoorPanel_GlassQuantityAnswer As String
    End Class
End Class
