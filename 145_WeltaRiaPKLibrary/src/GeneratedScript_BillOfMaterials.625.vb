' Defines private holder classes for a bill-of-materials script class derived from
' NonCS_BillOfMaterials. Each holder captures window or grille-app state once, at construction, so
' later code can read plain fields instead of repeating lookups. A WindowInfo constructor stores
' the window and copies its product type. It then finds each named question by group and question
' name, first on the window itself and, only if still unresolved, through the parent window.
' Finally it copies the question's current answer backend name into a string field.
Imports System.Xml.XPath
Imports WeltaRia
Imports WeltaRia.WinInterface
Imports WeltaRia.PricingInterface
Imports WeltaRia.ClassLibrary
Imports WeltaRia.DALInterface.Blueprint
Imports WeltaRia.DALInterface.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE101
        ''' <summary>
        ''' Starts as the zero member of ProductTypes, which is the value any reader sees if nothing
        ''' overwrites it.
        ''' </summary>
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Each not-set flag starts True. Neither InitQuestions2 nor the constructor shown here
        ''' assigns these flags, so construction alone leaves them True.
        ''' </summary>
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CFNotSet_A11I596C4 As Boolean = True
        ''' <summary>
        ''' Finds the Steel Sidelite Style question and caches its answer. The window's own Sidelite
        ''' Panel group is searched first, and the parent window is searched by the same two names
        ''' only if that search yields nothing, so an answer on the window itself wins over the
        ''' parent's. If neither search finds the question, the question field and its answer string
        ''' both stay Nothing, not an empty string.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            ' Without this guard, oWindow.QuestionGroups would be read on a Nothing window. On
            ' Nothing the method returns and leaves all three fields untouched.
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            ' A missing group is tolerated: the question stays Nothing here and the parent search
            ' below still gets its chance.
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            ' Group3_SidelitePanel keeps the window's own group even when the question is later
            ' taken from the parent, so the group field and the question field can belong to
            ' different windows.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                ' qg is a local that receives nothing kept afterwards; only the question field
                ' matters. The Is Nothing test stops the parent from replacing a question already
                ' found on the window. Example: the window's own Sidelite Panel group exists but
                ' lacks Steel Sidelite Style, and the parent has it. Q4 then becomes the parent's
                ' question, and QV4 becomes that question's current backend answer name.
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", qg, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            ' The answer is copied once. A later change to the question's current answer does not
            ' show in QV4 until a new holder is built.
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2
        ''' <summary>
        ''' oWindow must be assigned before the three initialisers run, because InitQuestions2 reads
        ''' that field and returns early when it is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNAE101

    ''' <summary>
    ''' Holds the Door Panel's Steel Slab Style and the Sidelite Panel's Steel Sidelite Style
    ''' lookups plus the product type. Unlike the WNAE84 group of holders, it carries only the C3
    ''' and C4 flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNAE102
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Each CF value is paired with a CFNotSet flag. The flag starts True and the value starts
        ''' False, and no method in this class assigns either one.
        ''' </summary>
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        ''' <summary>
        ''' Fields come in triples for each lookup: the window's own group, the resolved question,
        ''' and that question's answer backend name captured at construction. All three start as
        ''' Nothing.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        ''' <summary>
        ''' Copies the product type once. With no window, iPType keeps its initial 0.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
        ''' <summary>
        ''' Uses the same two-stage search as the sidelite lookup, here for Steel Slab Style in Door
        ''' Panel: the window's own group first, and the parent window only as a fallback.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            ' A window without a parent simply keeps whatever the own-group lookup produced, which
            ' may be Nothing. FindQuestion is never called on a missing parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                ' Example: the window has no Door Panel group, and its parent has Steel Slab
                ' Style. Group1 stays Nothing, Q2 is filled from the parent, and QV2 takes that
                ' question's current backend answer name.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", qg, Q2_DoorPanel_SteelSlabStyle)
            End If
            ' This guard keeps QV2 Nothing when no question was found anywhere, so readers must
            ' check for Nothing rather than an empty string.
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        ''' <summary>
        ''' This method and InitQuestions1 do not read each other's fields, so their relative order
        ''' does not change the result.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", qg, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2
        ''' <summary>
        ''' The window must be stored first, since each initialiser reads oWindow and returns early
        ''' when it is Nothing. A Nothing argument yields a holder that has only default values
        ''' instead of throwing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNAE102

    ''' <summary>
    ''' Holds the same product type and two question lookups as WNAE102, plus all four flag pairs,
    ''' C1 through C4.
    ''' </summary>
    Private Class WindowInfo_WNAE84
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Four not-set/value pairs, each starting as True/False. Nothing in this class changes
        ''' them during construction.
        ''' </summary>
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
        ''' <summary>
        ''' Door Panel lookup. When the window's own group returns the question, the parent is not
        ''' consulted, even if the parent also has one.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                ' FindQuestion is reached only when a parent exists and the search on the window's
                ' own group has failed.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", qg, Q2_DoorPanel_SteelSlabStyle)
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        ''' <summary>
        ''' Runs after the Door Panel lookup. A failure here leaves the Door Panel fields already
        ''' set and does not undo them.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", qg, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2
        ''' <summary>
        ''' All lookups run eagerly here, so each new holder repeats the group and question searches
        ''' for both questions.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNAE84

    ''' <summary>
    ''' Field layout and initialisation are identical to WNAE84. All fields are per instance, so
    ''' each holder snapshots only the window passed to it.
    ''' </summary>
    Private Class WindowInfo_WNAE85
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                ' The parent search fills only the question field. Group1_DoorPanel keeps the
                ' result from the window's own groups.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", qg, Q2_DoorPanel_SteelSlabStyle)
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", qg, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNAE85

    ''' <summary>
    ''' Same structure as WNAE84 and WNAE85. A Nothing window yields iPType 0, all questions and
    ''' answers Nothing, and all not-set flags True.
    ''' </summary>
    Private Class WindowInfo_WNAE86
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                ' When the parent supplies the question, the recorded answer is the parent
                ' question's current answer, not anything held on this window.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", qg, Q2_DoorPanel_SteelSlabStyle)
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", qg, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNAE86

    ''' <summary>
    ''' Constructed in the same order as the other holders: store the window, then the product type,
    ''' then the Door Panel question, then the Sidelite Panel question.
    ''' </summary>
    Private Class WindowInfo_WNAE87
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                ' A question that exists on neither this window nor its parent leaves both Q2 and
                ' QV2 Nothing after construction.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", qg, Q2_DoorPanel_SteelSlabStyle)
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", qg, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNAE87

    ''' <summary>
    ''' Identical to WNAE84 in fields and lookups, including all four flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNAE91
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", qg, Q2_DoorPanel_SteelSlabStyle)
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                ' The own-window result takes precedence. The parent is asked only when Q4 is
                ' still Nothing at this point.
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", qg, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNAE91

    ''' <summary>
    ''' Carries only the C2 to C4 flag pairs. Its question lookups and product-type copy match the
    ''' other holders.
    ''' </summary>
    Private Class WindowInfo_WNAE96
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", qg, Q2_DoorPanel_SteelSlabStyle)
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                ' As in the other holders, qg is discarded after the call and does not replace
                ' Group3_SidelitePanel.
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", qg, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNAE96

    ''' <summary>
    ''' A minimal holder: it stores the window and one not-set/value pair, with no product type or
    ''' question lookup. Nothing here reads through the window, so a Nothing window is accepted as
    ''' is.
    ''' </summary>
    Private Class WindowInfo_WNAE63
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True, with its paired value starting False; this class never assigns either.
        ''' </summary>
        Public CFNotSet_A61I873Cpto As Boolean = True
        Public CF_A61I873Cpto As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub 'New
    End Class 'WindowInfo_WNAE63

    ''' <summary>
    ''' Wraps a grille app and copies its GAI value into iGAI at construction. With a Nothing grille
    ''' app, iGAI stays 0.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE63
        Public ga As AGrilleApp
        Public iGAI As Int32
        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub 'InitOtherFields
        ''' <summary>
        ''' ga must be stored before InitOtherFields runs, so that method's Nothing guard and its
        ''' GAI read see the constructor argument.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub 'New
    End Class 'GrilleAppInfo_WNAE63

    Partial Private Class WindowInfo_WNAE66
        Public oWindow As AWindow
        ''' <summary>
        ''' There is no explicit initialiser, but as an enum field iPType still starts at 0,
        ''' matching the holders that write = 0.
        ''' </summary>
        Public iPType As ProductTypes
        ''' <summary>
        ''' Provides slots for three Door Panel questions, six Sidelite Panel questions and two Unit
        ''' Type questions, each paired with an answer-name string. The numeric prefixes are
        ''' distinct indices, not positions within a group: Q12 and Q13 belong to Sidelite Panel,
        ''' while Q11 and Q14 sit in Unit Type.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_StandardGlazingMethod As Question
        Public QV2_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q3_DoorPanel_NovatechGlassName As Question
        Public QV3_DoorPanel_NovatechGlassNameAnswer As String
        Public Q4_DoorPanel_SpecialtyGlassName As Question
        Public QV4_DoorPanel_SpecialtyGlassNameAnswer As String
        Public Group5_SidelitePanel As QuestionGroup
        Public Q6_SidelitePanel_SideliteNovatechGlassName As Question
        Public QV6_SidelitePanel_SideliteNovatechGlassNameAnswer As String
        Public Q7_SidelitePanel_SideliteSpecialtyGlassName As Question
        Public QV7_SidelitePanel_SideliteSpecialtyGlassNameAnswer As String
        Public Q8_SidelitePanel_SideliteGlassFamily As Question
        Public QV8_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q9_SidelitePanel_SideliteGlassSize As Question
        Public QV9_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q12_SidelitePanel_SideliteGlassMoulding As Question
        Public QV12_SidelitePanel_SideliteGlassMouldingAnswer As String
        Public Q13_SidelitePanel_SidelitePanelNeeded As Question
        Public QV13_SidelitePanel_SidelitePanelNeededAnswer As String
        Public Group10_UnitType As QuestionGroup
        Public Q11_UnitType_DirectSetSideliteOptions As Question
        Public QV11_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q14_UnitType_UnitType As Question
        Public QV14_UnitType_UnitTypeAnswer As String
        ''' <summary>
        ''' Same guard as the other holders: the product type is copied only when a window exists,
        ''' otherwise iPType keeps its default 0.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
    End Class 'WindowInfo_WNAE66

End Class 'GeneratedScript_BillOfMaterials
