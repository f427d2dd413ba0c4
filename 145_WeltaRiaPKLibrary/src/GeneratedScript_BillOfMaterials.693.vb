' Nested classes each wrap one AWindow and take a snapshot of its product type and selected
' configuration answers from the "Door Panel" and "Sidelite Panel" question groups. A constructor
' stores the window and then runs InitOtherFields and the InitQuestions methods in that order.
' Each question is looked up by display name in the window's own group first. Only if that leaves
' it Nothing is it searched for through ParentWindow.FindQuestion. The answer's
' CurrentAnswerBackendName is then copied into a matching string field, so callers read plain
' strings instead of walking question groups.
Option Strict Off
Imports ZALDETIA.DataServices.Interface
Imports ZALDETIA.Language
Imports ZALDETIA.BusinessLayer.BOM

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV909

        ''' <summary>
        ''' The window must be stored before any initializer runs, because each initializer begins
        ''' by testing oWindow. If the window is Nothing, every initializer exits at once, and all
        ''' group, question and answer fields keep their defaults of Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' A missing window is not an error here: the method returns quietly and leaves the
            ' fields unset, so callers must expect Nothing.
            If oWindow Is Nothing Then Exit Sub
            ' The group is read only from this window's own QuestionGroups. The parent fallback
            ' below never replaces this field, so the group can stay Nothing even when the
            ' question is later found through the parent.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
            End If
            ' The fallback needs a parent window, and it runs only for a question still unresolved
            ' after the local lookup. That happens either because the local group was missing or
            ' because the group lacked the question.
            If Not oWindow.ParentWindow Is Nothing Then
                ' FindQuestion is given a group slot as well as the question slot. The group it
                ' reports is kept only in this local and then dropped.
                Dim junkGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", junkGroup, Q2_DoorPanel_GlassMoulding)
            End If
            ' The answer is copied once, at construction. If the question's answer changes later,
            ' this string keeps the old backend name until a new instance is built. If no question
            ' was found, the string stays Nothing rather than empty.
            If Not Q2_DoorPanel_GlassMoulding Is Nothing Then _
                QV2_DoorPanel_GlassMouldingAnswer = Q2_DoorPanel_GlassMoulding.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the sidelite moulding question in the same order as the door lookup: first the
        ''' local "Sidelite Panel" group, then the parent when the question is still Nothing, then a
        ''' copy of the answer.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", junkGroup, Q4_SidelitePanel_SideliteGlassMoulding)
            End If
            If Not Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then _
                QV4_SidelitePanel_SideliteGlassMouldingAnswer = Q4_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot used where both glass size and glass moulding matter, for the door and for the
    ''' sidelite. It also carries one Boolean pair for an included-moulding result.
    ''' </summary>
    Private Class WindowInfo_WNAIV1053
        Public oWindow As AWindow
        Public iPType As ProductTypes

        ''' <summary>
        ''' The three initializers do not depend on each other's output. They only require that
        ''' oWindow is already set, so their order affects no field value.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        ''' <summary>
        ''' ProductType is read once and kept in iPType. Later changes to the window's product type
        ''' are not reflected in this field.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassSize As Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Q6_DoorPanel_GlassMoulding As Question
        Public QV6_DoorPanel_GlassMouldingAnswer As String

        ''' <summary>
        ''' Fills the door size and moulding fields. Each of the two questions is resolved
        ''' separately, so one may come from this window and the other from the parent.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
                Q6_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
            End If
            ' Worked case: the local "Door Panel" group has "Glass Size" but not "Glass Moulding",
            ' and a parent exists. Then only the moulding question is passed to FindQuestion, and
            ' the size question keeps its local match.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", junkGroup, Q2_DoorPanel_GlassSize)
                If Q6_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", junkGroup, Q6_DoorPanel_GlassMoulding)
            End If
            ' Each answer copy is guarded on its own question, so a missing size question does not
            ' stop the moulding answer from being read.
            If Not Q2_DoorPanel_GlassSize Is Nothing Then _
                QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName
            If Not Q6_DoorPanel_GlassMoulding Is Nothing Then _
                QV6_DoorPanel_GlassMouldingAnswer = Q6_DoorPanel_GlassMoulding.CurrentAnswerBackendName
        End Sub

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q5_SidelitePanel_SideliteGlassMoulding As Question
        Public QV5_SidelitePanel_SideliteGlassMouldingAnswer As String

        ''' <summary>
        ''' Sidelite counterpart of InitQuestions1. It uses the "Sidelite Glass Size" and "Sidelite
        ''' Glass Moulding" names inside "Sidelite Panel".
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
                Q5_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
            End If
            ' The same junkGroup variable is reused for both parent lookups. Its value is never
            ' read, so sharing it is harmless.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", junkGroup, Q4_SidelitePanel_SideliteGlassSize)
                If Q5_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", junkGroup, Q5_SidelitePanel_SideliteGlassMoulding)
            End If
            If Not Q4_SidelitePanel_SideliteGlassSize Is Nothing Then _
                QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            If Not Q5_SidelitePanel_SideliteGlassMoulding Is Nothing Then _
                QV5_SidelitePanel_SideliteGlassMouldingAnswer = Q5_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The NotSet flag starts True and the value starts False, and nothing in this class writes
        ''' either one. While CFNotSet_IsGlassMouldingIncluded is still True, the False in
        ''' CF_IsGlassMouldingIncluded is only the default and not a computed result.
        ''' </summary>
        Public CFNotSet_IsGlassMouldingIncluded As Boolean = True
        Public CF_IsGlassMouldingIncluded As Boolean
    End Class
    ''' <summary>
    ''' Snapshot that keeps only the moulding answers for the door and the sidelite, with no size
    ''' questions and no flag fields.
    ''' </summary>
    Private Class WindowInfo_WNAIV1057
        Public oWindow As AWindow
        Public iPType As ProductTypes

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        ''' <summary>
        ''' Copies the product type before the question lookups. Those lookups do not read it, so
        ''' this is just the first of three independent steps.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassMoulding As Question
        Public QV2_DoorPanel_GlassMouldingAnswer As String

        ''' <summary>
        ''' Resolves only "Glass Moulding" under "Door Panel". The parent is consulted only when the
        ''' local result is Nothing and a parent window exists.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", junkGroup, Q2_DoorPanel_GlassMoulding)
            End If
            If Not Q2_DoorPanel_GlassMoulding Is Nothing Then _
                QV2_DoorPanel_GlassMouldingAnswer = Q2_DoorPanel_GlassMoulding.CurrentAnswerBackendName
        End Sub

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassMoulding As Question
        Public QV4_SidelitePanel_SideliteGlassMouldingAnswer As String

        ''' <summary>
        ''' The sidelite moulding lookup follows the same local-then-parent order. If both attempts
        ''' fail, QV4_SidelitePanel_SideliteGlassMouldingAnswer remains Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", junkGroup, Q4_SidelitePanel_SideliteGlassMoulding)
            End If
            If Not Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then _
                QV4_SidelitePanel_SideliteGlassMouldingAnswer = Q4_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
        End Sub
    End Class
    ''' <summary>
    ''' Holds the same four questions as WindowInfo_WNAIV1053, door and sidelite glass size and
    ''' moulding, plus an included-moulding flag pair. Only the numbering in the field names
    ''' differs.
    ''' </summary>
    Private Class WindowInfo_WNAIV1054
        Public oWindow As AWindow
        Public iPType As ProductTypes

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassSize As Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Q5_DoorPanel_GlassMoulding As Question
        Public QV5_DoorPanel_GlassMouldingAnswer As String

        ''' <summary>
        ''' Both door questions are read from the local group in a single pass when the group
        ''' exists. Each can then fall back to the parent on its own.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
                Q5_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", junkGroup, Q2_DoorPanel_GlassSize)
                If Q5_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", junkGroup, Q5_DoorPanel_GlassMoulding)
            End If
            ' Answers are copied after all lookups finish, so a question found through the parent
            ' is read just like a local one.
            If Not Q2_DoorPanel_GlassSize Is Nothing Then _
                QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName
            If Not Q5_DoorPanel_GlassMoulding Is Nothing Then _
                QV5_DoorPanel_GlassMouldingAnswer = Q5_DoorPanel_GlassMoulding.CurrentAnswerBackendName
        End Sub

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q6_SidelitePanel_SideliteGlassMoulding As Question
        Public QV6_SidelitePanel_SideliteGlassMouldingAnswer As String

        ''' <summary>
        ''' Sidelite size and moulding are resolved the same way. A window with no "Sidelite Panel"
        ''' group and no parent leaves all five sidelite fields at Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
                Q6_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", junkGroup, Q4_SidelitePanel_SideliteGlassSize)
                If Q6_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", junkGroup, Q6_SidelitePanel_SideliteGlassMoulding)
            End If
            If Not Q4_SidelitePanel_SideliteGlassSize Is Nothing Then _
                QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            If Not Q6_SidelitePanel_SideliteGlassMoulding Is Nothing Then _
                QV6_SidelitePanel_SideliteGlassMouldingAnswer = Q6_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The defaults mark the flag as not yet determined: NotSet True, value False. Reading
        ''' CF_IsGlassMouldingIncluded without checking the NotSet flag first cannot tell an unset
        ''' result apart from a real False.
        ''' </summary>
        Public CFNotSet_IsGlassMouldingIncluded As Boolean = True
        Public CF_IsGlassMouldingIncluded As Boolean
    End Class
    ''' <summary>
    ''' Holds the window, its product type, and the door and sidelite moulding answers, with the
    ''' same lookup order as the other moulding-only snapshots.
    ''' </summary>
    Private Class WindowInfo_WNAIV911
        Public oWindow As AWindow
        Public iPType As ProductTypes

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassMoulding As Question
        Public QV2_DoorPanel_GlassMouldingAnswer As String

        ''' <summary>
        ''' If "Door Panel" is missing locally but the parent has it, Q2_DoorPanel_GlassMoulding is
        ''' filled from the parent while Group1_DoorPanel stays Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", junkGroup, Q2_DoorPanel_GlassMoulding)
            End If
            If Not Q2_DoorPanel_GlassMoulding Is Nothing Then _
                QV2_DoorPanel_GlassMouldingAnswer = Q2_DoorPanel_GlassMoulding.CurrentAnswerBackendName
        End Sub

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassMoulding As Question
        Public QV4_SidelitePanel_SideliteGlassMouldingAnswer As String

        ''' <summary>
        ''' Sidelite moulding lookup. The answer string is set only when a question object was
        ''' actually resolved.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", junkGroup, Q4_SidelitePanel_SideliteGlassMoulding)
            End If
            If Not Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then _
                QV4_SidelitePanel_SideliteGlassMouldingAnswer = Q4_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
        End Sub
    End Class
    ''' <summary>
    ''' Another moulding-only snapshot. Its fields and initializer steps match WindowInfo_WNAIV911
    ''' one for one.
    ''' </summary>
    Private Class WindowInfo_WNAIV910
        Public oWindow As AWindow
        Public iPType As ProductTypes

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassMoulding As Question
        Public QV2_DoorPanel_GlassMouldingAnswer As String

        ''' <summary>
        ''' Resolves the door moulding question locally, then through the parent, then copies its
        ''' backend answer name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", junkGroup, Q2_DoorPanel_GlassMoulding)
            End If
            If Not Q2_DoorPanel_GlassMoulding Is Nothing Then _
                QV2_DoorPanel_GlassMouldingAnswer = Q2_DoorPanel_GlassMoulding.CurrentAnswerBackendName
        End Sub

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassMoulding As Question
        Public QV4_SidelitePanel_SideliteGlassMouldingAnswer As String

        ''' <summary>
        ''' Resolves the sidelite moulding question in the same three steps.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", junkGroup, Q4_SidelitePanel_SideliteGlassMoulding)
            End If
            If Not Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then _
                QV4_SidelitePanel_SideliteGlassMouldingAnswer = Q4_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
        End Sub
    End Class
    ''' <summary>
    ''' Keeps only the window and its product type. The constructor runs InitOtherFields alone and
    ''' performs no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIV1058
        Public oWindow As AWindow
        Public iPType As ProductTypes

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
    End Class
    ''' <summary>
    ''' The widest snapshot here: door glass family, moulding and size, their three sidelite
    ''' equivalents, and two Boolean pairs for separately determined results.
    ''' </summary>
    Private Class WindowInfo_WNAIV907
        Public oWindow As AWindow
        Public iPType As ProductTypes

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q5_DoorPanel_GlassMoulding As Question
        Public QV5_DoorPanel_GlassMouldingAnswer As String
        Public Q7_DoorPanel_GlassSize As Question
        Public QV7_DoorPanel_GlassSizeAnswer As String

        ''' <summary>
        ''' Reads three door questions from the local group when it exists. Any that are still
        ''' Nothing are then looked up one by one through the parent, so the parent can be queried
        ''' up to three times.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q5_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
                Q7_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            End If
            ' Worked case: locally only "Glass Size" exists. The parent is asked for "Door Glass
            ' Family" and "Glass Moulding" but not for "Glass Size", so each question comes from
            ' the nearest window that has it.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", junkGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q5_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", junkGroup, Q5_DoorPanel_GlassMoulding)
                If Q7_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", junkGroup, Q7_DoorPanel_GlassSize)
            End If
            ' Three separate guards mean any mix of found and missing questions still produces
            ' answer strings for the ones found, and Nothing for the rest.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then _
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q5_DoorPanel_GlassMoulding Is Nothing Then _
                QV5_DoorPanel_GlassMouldingAnswer = Q5_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            If Not Q7_DoorPanel_GlassSize Is Nothing Then _
                QV7_DoorPanel_GlassSizeAnswer = Q7_DoorPanel_GlassSize.CurrentAnswerBackendName
        End Sub

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q6_SidelitePanel_SideliteGlassMoulding As Question
        Public QV6_SidelitePanel_SideliteGlassMouldingAnswer As String
        Public Q8_SidelitePanel_SideliteGlassSize As Question
        Public QV8_SidelitePanel_SideliteGlassSizeAnswer As String

        ''' <summary>
        ''' Sidelite family, moulding and size follow the same resolve-then-copy sequence as the
        ''' door questions.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
                Q6_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
                Q8_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            End If
            ' Each sidelite question falls back to the parent on its own. A local match for one
            ' never suppresses the parent search for another.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim junkGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", junkGroup, Q4_SidelitePanel_SideliteGlassFamily)
                If Q6_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", junkGroup, Q6_SidelitePanel_SideliteGlassMoulding)
                If Q8_SidelitePanel_SideliteGlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", junkGroup, Q8_SidelitePanel_SideliteGlassSize)
            End If
            If Not Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then _
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            If Not Q6_SidelitePanel_SideliteGlassMoulding Is Nothing Then _
                QV6_SidelitePanel_SideliteGlassMouldingAnswer = Q6_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
            If Not Q8_SidelitePanel_SideliteGlassSize Is Nothing Then _
                QV8_SidelitePanel_SideliteGlassSizeAnswer = Q8_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Each pair starts with NotSet True and value False, and this class writes neither. A
        ''' value field is meaningful only after its NotSet companion has been cleared.
        ''' </summary>
        Public CFNotSet_InstTableLookup528574575909 As Boolean = True
        Public CF_InstTableLookup528574575909 As Boolean

        Public CFNotSet_IsPartInTrackPoint616 As Boolean = True
        Public CF_IsPartInTrackPoint616 As Boolean
    End Class
    Partial Private Class WindowInfo_WNAIV473
        ''' <summary>
        ''' Part of the snapshot for WindowInfo_WNAIV473. This part holds the window reference, the
        ''' product-type copy and the glazing question fields.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' Copies ProductType into iPType, and does nothing when the window is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Door glass family, standard glazing method and standard glazing type questions, each
        ''' with a backend answer string. None of them is assigned in this part of the class.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_StandardGlazingMethod As Question
        Public QV3_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q6_DoorPanel_StandardGlazingType As Question
        Public QV6_DoorPanel_StandardGlazingTypeAnswer As String

        ''' <summary>
        ''' Sidelite glass family and sidelite standard glazing type fields. There is no
        ''' glazing-method entry for the sidelite, unlike the door group above.
        ''' </summary>
        Public Group4_SidelitePanel As QuestionGroup
        Public Q5_SidelitePanel_SideliteGlassFamily As Question
        Public QV5_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q7_SidelitePanel_SideliteStandardGlazingType As Question
        Public QV7_SidelitePanel_SideliteStandardGlazingTypeAnswer As String

    End Class

End Class
