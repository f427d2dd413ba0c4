' Declares small per-window holder classes nested in the bill-of-materials script, and each one is
' built around a single AWindow passed to its constructor. Most holders keep only that window plus
' one or two Boolean pairs named after a condition, where the CFNotSet field starts True and the
' CF field starts at the Boolean default False. WindowInfo_WNAIE114 also does work when it is
' built. It records the window's product type and reads the Door Panel and Sidelite Panel glass
' questions, first from the window's own question groups and then from its parent window, keeping
' each question found and the backend name of its current answer. Its constructor has to store the
' window before running its three Init steps, because each step exits at once when the window is
' Nothing.
Imports WeltaRia
Imports WeltaRia.DataLayer
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    Partial Private Class WindowInfo_WNAIE69
        ''' <summary>
        ''' Starts True when the holder is created, and the constructor below leaves it untouched.
        ''' </summary>
        Public CFNotSet_ICAP62 As Boolean = True
''' <summary>
''' Only stores the window reference, so building this holder performs no lookups.
''' </summary>
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Holds a window together with the ICAP62 flag pair. Each following class through WNAIE68
    ''' repeats this layout field for field and differs only in its name.
    ''' </summary>
    Private Class WindowInfo_WNAIE70
        ''' <summary>
        ''' Set once by the constructor from its argument. A Nothing window is accepted as is, since
        ''' no member of the window is read here.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Begins True while CF_ICAP62 begins False, so a fresh holder reads as flag True and value
        ''' False until something assigns them.
        ''' </summary>
        Public CFNotSet_ICAP62 As Boolean = True
        ''' <summary>
        ''' Left at the Boolean default False, because the constructor does not compute it.
        ''' </summary>
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE71
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE72
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE73
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE74
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE75
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE77
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE78
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE79
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE80
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE81
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE82
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE83
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE84
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Numbered below WNAIE70 yet declared after WNAIE84. The order in which independent nested
    ''' classes are declared has no effect, and its fields match the ICAP62 holders above.
    ''' </summary>
    Private Class WindowInfo_WNAIE63
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE64
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE65
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE66
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE67
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE68
        Public oWindow As AWindow
        Public CFNotSet_ICAP62 As Boolean = True
        Public CF_ICAP62 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Unlike the single-pair holders, this one carries two independent flag pairs, ICAP220 and
    ''' ICAP48, each with its CFNotSet field starting True and its CF field starting False.
    ''' </summary>
    Private Class WindowInfo_WNAIE91
        Public oWindow As AWindow
        Public CFNotSet_ICAP220 As Boolean = True
        Public CF_ICAP220 As Boolean
        ''' <summary>
        ''' ICAP48 is also the pair kept by WindowInfo_WNAIE114 further down, but each instance of
        ''' either class holds its own separate copy of these fields.
        ''' </summary>
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' First of the ICAP91 holders. This class and each one through WNAIE97 keep just the window
    ''' and the ICAP91 flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE98
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE99
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE100
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE101
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE102
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE103
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE104
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE105
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE106
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE107
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE108
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE109
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE110
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE111
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE112
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Numbered below WNAIE98 yet declared after WNAIE112. Its fields match the other ICAP91
    ''' holders exactly.
    ''' </summary>
    Private Class WindowInfo_WNAIE92
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE93
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE94
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE95
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE96
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE97
        Public oWindow As AWindow
        Public CFNotSet_ICAP91 As Boolean = True
        Public CF_ICAP91 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Builds a snapshot of one window's glass questions at construction: the product type, the
    ''' Door Panel and Sidelite Panel groups, their Question objects and the backend names of their
    ''' current answers. A field whose source is not found stays Nothing, or the ProductTypes
    ''' default for iPType, so anything reading this holder must check before use.
    ''' </summary>
    Private Class WindowInfo_WNAIE114
        Public oWindow As AWindow
        ''' <summary>
        ''' Read once in InitOtherFields during construction, and nothing in this class refreshes it
        ''' afterwards.
        ''' </summary>
        Public iPType As ProductTypes
        ''' <summary>
        ''' Same ICAP48 flag pair as in WNAIE91, starting True and False respectively.
        ''' </summary>
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean
        ''' <summary>
        ''' Stays Nothing when the window yields no Door Panel group. The Door Panel questions can
        ''' then still be found through the parent window.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        ''' <summary>
        ''' Backend name of the answer that is current at construction. It stays Nothing when its
        ''' question was found neither on the window nor on the parent.
        ''' </summary>
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassSize As Question
        Public QV3_DoorPanel_GlassSizeAnswer As String
        Public Q7_DoorPanel_GlassQuantity As Question
        Public QV7_DoorPanel_GlassQuantityAnswer As String
        ''' <summary>
        ''' Filled by InitQuestions2 independently of the Door Panel group, so one group can be
        ''' present while the other is Nothing.
        ''' </summary>
        Public Group4_SidelitePanel As QuestionGroup
        Public Q5_SidelitePanel_SideliteGlassFamily As Question
        Public QV5_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q6_SidelitePanel_SideliteGlassSize As Question
        Public QV6_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q8_SidelitePanel_SideliteGlassQuantity As Question
        Public QV8_SidelitePanel_SideliteGlassQuantityAnswer As String
        ''' <summary>
        ''' Records the product type, and is skipped entirely when no window was given.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' A Nothing window leaves iPType at the ProductTypes default.
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        ''' <summary>
        ''' Resolves the three Door Panel questions in two stages, the window's own group first and
        ''' the parent window second. It then reads the current answer of each question it found.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Without a window nothing can be looked up, so every Door Panel field keeps its
            ' Nothing default.
            If oWindow Is Nothing Then Exit Sub
            ' The following check covers a lookup that yields Nothing. In that case all three Door
            ' Panel questions stay Nothing here and are left for the parent search.
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassSize = Group1_DoorPanel.Questions.Item("Glass Size")
                Q7_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If
            ' The parent is consulted only for questions still Nothing, so a question found on the
            ' window itself always takes precedence. Example: if the window's group supplies Door
            ' Glass Family and Glass Size but not Glass Quantity, only the Glass Quantity search
            ' reaches the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Scratch variable for the group argument of FindQuestion. It is shared by the
                ' three calls and is not kept afterwards.
                Dim cGroup As QuestionGroup = Nothing
                ' The field itself is handed to FindQuestion so a match from the parent can be
                ' stored in it. If nothing is found, the field stays Nothing and the answer step
                ' below skips it.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", cGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", cGroup, Q3_DoorPanel_GlassSize)
                If Q7_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", cGroup, Q7_DoorPanel_GlassQuantity)
            End If
            ' Answers are captured only for questions found at either stage. With no Door Panel
            ' group and no parent window, all three answer strings remain Nothing.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Q3_DoorPanel_GlassSize IsNot Nothing Then QV3_DoorPanel_GlassSizeAnswer = Q3_DoorPanel_GlassSize.CurrentAnswerBackendName
            If Q7_DoorPanel_GlassQuantity IsNot Nothing Then QV7_DoorPanel_GlassQuantityAnswer = Q7_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Mirrors InitQuestions1 for the Sidelite Panel group and its three sidelite questions,
        ''' using the same window-then-parent order.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group4_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group4_SidelitePanel IsNot Nothing Then
                ' The sidelite questions are looked up under their own names, such as Sidelite
                ' Glass Size rather than Glass Size, within their own group.
                Q5_SidelitePanel_SideliteGlassFamily = Group4_SidelitePanel.Questions.Item("Sidelite Glass Family")
                Q6_SidelitePanel_SideliteGlassSize = Group4_SidelitePanel.Questions.Item("Sidelite Glass Size")
                Q8_SidelitePanel_SideliteGlassQuantity = Group4_SidelitePanel.Questions.Item("Sidelite Glass Quantity")
            End If
            ' As with the door questions, a parent window is searched only when one exists, and
            ' only for sidelite questions that the window's own group did not supply.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim cGroup As QuestionGroup = Nothing
                If Q5_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", cGroup, Q5_SidelitePanel_SideliteGlassFamily)
                If Q6_SidelitePanel_SideliteGlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", cGroup, Q6_SidelitePanel_SideliteGlassSize)
                If Q8_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", cGroup, Q8_SidelitePanel_SideliteGlassQuantity)
            End If
            ' CurrentAnswerBackendName is read at this moment, and this class does not copy later
            ' answer changes into these strings.
            If Q5_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV5_SidelitePanel_SideliteGlassFamilyAnswer = Q5_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            If Q6_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV6_SidelitePanel_SideliteGlassSizeAnswer = Q6_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            If Q8_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then QV8_SidelitePanel_SideliteGlassQuantityAnswer = Q8_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
        End Sub

''' <summary>
''' Order matters here: the window must be stored first, because each Init step returns immediately
''' when oWindow is Nothing and would leave every lookup field at its default.
''' </summary>
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Product type runs first, then door questions, then sidelite questions. The three
            ' steps share no data, so only the window assignment has to come before them.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' First of the ICAP114 holders. It and each class through WNAIE134 keep only the window and
    ''' the ICAP114 flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE121
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE122
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE123
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE124
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE125
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE126
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE127
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE128
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE129
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE130
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE131
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE132
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE133
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE134
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
<JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAIE135
        ''' <summary>
        ''' Holds the window and CF_ICAP114 as plain fields, which sit at their defaults of Nothing
        ''' and False until something assigns them.
        ''' </summary>
        Public oWindow As AWindow
        Public CF_ICAP114 As Boolean
    End Class
End Class
