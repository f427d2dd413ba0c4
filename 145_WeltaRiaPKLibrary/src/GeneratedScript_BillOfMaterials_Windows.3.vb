' Defines a set of small nested classes, each built around one window, that find and keep the
' window's question groups, questions and current answer backend names, with every lookup run from
' the constructor. One class also reads a dimension value, and some also read the product type.
' Each question is looked up by group name and question name in the window's own QuestionGroups
' first. The window's ParentWindow is asked through FindQuestion only when that first lookup
' yields Nothing. The answer strings, product type and panel width are read once at construction,
' and no member here refreshes them. Three of the classes carry only a window and a pair of flags
' that their constructor never touches.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV683
        ''' <summary>
        ''' Fills the door panel glass size question and its answer for this window. The question
        ''' comes from the window's own "Door Panel" group when both the group and the question
        ''' resolve. Otherwise, and only when the window has a ParentWindow, the parent is searched
        ''' by the same two names. For example, suppose a window lacks the group but its parent has
        ''' the question. Group1_DoorPanel then ends as Nothing, Q2_DoorPanel_GlassSize points at
        ''' the parent's question, and QV2 holds the parent's answer backend name.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions1()
            ' With no window there is nothing to read. The method returns before touching any
            ' field, so on first construction every field stays Nothing.
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            ' Group1_DoorPanel records only this window's own group. It is never replaced by the
            ' group the parent search finds, so it can be Nothing even when the question is set.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            Else
                ' Clearing the question here makes the parent search below the only remaining way
                ' to obtain it when this window has no door panel group.
                Q2_DoorPanel_GlassSize = Nothing
            End If
            ' The fallback depends on ParentWindow. A top-level window with a missing group or
            ' question therefore simply leaves the question as Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Both outputs start as Nothing, so if FindQuestion assigns nothing to them, the
                ' field below becomes Nothing rather than some other reference.
                oQGroup = Nothing : oQuestion = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then
                    ' FindQuestion returns its results through oQGroup and oQuestion. Only the
                    ' question is kept; the group it found is dropped when this method returns.
                    Call oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", oQGroup, oQuestion)
                    Q2_DoorPanel_GlassSize = oQuestion
                End If
            End If
            ' The backend name of the current answer is copied into the string field and stays as
            ' read here. It is Nothing whenever neither the window nor its parent supplied the
            ' question.
            If Not Q2_DoorPanel_GlassSize Is Nothing Then QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName Else QV2_DoorPanel_GlassSizeAnswer = Nothing
        End Sub
        ''' <summary>
        ''' Runs the same lookup as InitQuestions1, but for the "Sidelite Glass Size" question in
        ''' the "Sidelite Panel" group. It shares no field with InitQuestions1 apart from oWindow,
        ''' so the two can run in either order.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            Else
                Q4_SidelitePanel_SideliteGlassSize = Nothing
            End If
            ' A missing sidelite question is looked for in the parent only when a parent exists. A
            ' missing door panel group does not stop this separate search.
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", oQGroup, oQuestion)
                    Q4_SidelitePanel_SideliteGlassSize = oQuestion
                End If
            End If
            If Not Q4_SidelitePanel_SideliteGlassSize Is Nothing Then QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName Else QV4_SidelitePanel_SideliteGlassSizeAnswer = Nothing
        End Sub
        ''' <summary>
        ''' The window reference must be stored before the Init methods run, because each one exits
        ''' at once when oWindow is Nothing. Passing Nothing yields an instance whose lookups all
        ''' remain unset.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Keeps the same door panel and sidelite glass size questions and answers as
    ''' WindowInfo_WNAIV683. It declares its own fields and repeats the same lookup steps.
    ''' </summary>
    Private Class WindowInfo_WNAIV115
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' May be Nothing even when Q2_DoorPanel_GlassSize is set, because a question borrowed from
        ''' the parent window leaves this group field unchanged.
        ''' </summary>
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_GlassSize As WeltaRia.Question
        ''' <summary>
        ''' Holds the backend name of the current answer, read once at construction. It is Nothing
        ''' when no question was found or when oWindow was Nothing.
        ''' </summary>
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String
        ''' <summary>
        ''' Looks in this window's door panel group first and falls back to the parent window only
        ''' if the question is still Nothing after that.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            Else
                Q2_DoorPanel_GlassSize = Nothing
            End If
            ' Without a parent window there is no second source, so a missing door panel question
            ' ends as Nothing here.
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", oQGroup, oQuestion)
                    Q2_DoorPanel_GlassSize = oQuestion
                End If
            End If
            If Not Q2_DoorPanel_GlassSize Is Nothing Then QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName Else QV2_DoorPanel_GlassSizeAnswer = Nothing
        End Sub
        ''' <summary>
        ''' Mirrors InitQuestions1 for the sidelite group. Each method checks its own group, so a
        ''' missing door panel group does not affect the sidelite result.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            Else
                Q4_SidelitePanel_SideliteGlassSize = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", oQGroup, oQuestion)
                    Q4_SidelitePanel_SideliteGlassSize = oQuestion
                End If
            End If
            If Not Q4_SidelitePanel_SideliteGlassSize Is Nothing Then QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName Else QV4_SidelitePanel_SideliteGlassSizeAnswer = Nothing
        End Sub
        ''' <summary>
        ''' Stores the window, then runs the door panel lookup and the sidelite lookup against it.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds a window reference plus a pair of ICAP223 flags and performs no lookups of its own.
    ''' </summary>
    Private Class WindowInfo_WNAIV146
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts True while CF_ICAP223 starts False. The constructor leaves both at these values.
        ''' </summary>
        Public CFNotSet_ICAP223 As Boolean = True
        Public CF_ICAP223 As Boolean
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Has the same structure as the glass size classes but reads the "Glass Quantity" and
    ''' "Sidelite Glass Quantity" questions instead.
    ''' </summary>
    Private Class WindowInfo_WNAIV147
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV2_DoorPanel_GlassQuantityAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassQuantity As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassQuantityAnswer As String
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            Else
                Q2_DoorPanel_GlassQuantity = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                ' The parent search runs only when the own-group lookup produced Nothing, so a
                ' question present in this window always wins over the parent's.
                If Q2_DoorPanel_GlassQuantity Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQGroup, oQuestion)
                    Q2_DoorPanel_GlassQuantity = oQuestion
                End If
            End If
            ' The quantity answer is kept as a backend name string. No numeric conversion happens
            ' here.
            If Not Q2_DoorPanel_GlassQuantity Is Nothing Then QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName Else QV2_DoorPanel_GlassQuantityAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                ' The sidelite quantity question is named "Sidelite Glass Quantity", not "Glass
                ' Quantity", so the door panel and sidelite lookups never pick up the same
                ' question by name.
                Q4_SidelitePanel_SideliteGlassQuantity = Group3_SidelitePanel.Questions("Sidelite Glass Quantity")
            Else
                Q4_SidelitePanel_SideliteGlassQuantity = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q4_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", oQGroup, oQuestion)
                    Q4_SidelitePanel_SideliteGlassQuantity = oQuestion
                End If
            End If
            If Not Q4_SidelitePanel_SideliteGlassQuantity Is Nothing Then QV4_SidelitePanel_SideliteGlassQuantityAnswer = Q4_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName Else QV4_SidelitePanel_SideliteGlassQuantityAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Combines the two glass quantity lookups with a read of the window's "Panel Width" dimension.
    ''' </summary>
    Private Class WindowInfo_WNAIV150
        Public oWindow As WeltaRia.AWindow
        Public Group2_DoorPanel As WeltaRia.QuestionGroup
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_SidelitePanel As WeltaRia.QuestionGroup
        Public Q5_SidelitePanel_SideliteGlassQuantity As WeltaRia.Question
        Public QV5_SidelitePanel_SideliteGlassQuantityAnswer As String
        Public D1_PanelWidthFree As WeltaRia.Dimension
        ''' <summary>
        ''' Starts at -1, which survives only when oWindow is Nothing, because InitDimensions
        ''' otherwise overwrites it.
        ''' </summary>
        Public DV1_PanelWidthValue As Single = -1
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group2_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group2_DoorPanel Is Nothing Then
                Q3_DoorPanel_GlassQuantity = Group2_DoorPanel.Questions("Glass Quantity")
            Else
                Q3_DoorPanel_GlassQuantity = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQGroup, oQuestion)
                    Q3_DoorPanel_GlassQuantity = oQuestion
                End If
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName Else QV3_DoorPanel_GlassQuantityAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            ' Group4_SidelitePanel is filled independently of Group2_DoorPanel, so either group
            ' can be present without the other.
            Group4_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group4_SidelitePanel Is Nothing Then
                Q5_SidelitePanel_SideliteGlassQuantity = Group4_SidelitePanel.Questions("Sidelite Glass Quantity")
            Else
                Q5_SidelitePanel_SideliteGlassQuantity = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q5_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", oQGroup, oQuestion)
                    Q5_SidelitePanel_SideliteGlassQuantity = oQuestion
                End If
            End If
            If Not Q5_SidelitePanel_SideliteGlassQuantity Is Nothing Then QV5_SidelitePanel_SideliteGlassQuantityAnswer = Q5_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName Else QV5_SidelitePanel_SideliteGlassQuantityAnswer = Nothing
        End Sub
        ''' <summary>
        ''' Reads the "Panel Width" dimension from this window only. Unlike the question lookups, it
        ''' has no parent window fallback.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub
            ' D1_PanelWidthFree is passed to FindDimension and tested right after. Its value
            ' therefore depends on FindDimension filling that argument, and if it stays Nothing
            ' the width is treated as missing.
            oWindow.FindDimension("Panel Width", D1_PanelWidthFree)
            ' Assigning Nothing to a Single stores 0, so a window without the dimension reports 0
            ' here instead of keeping -1. For example, a found dimension with Value 36 gives 36,
            ' an absent dimension gives 0, and a Nothing window leaves -1.
            If Not D1_PanelWidthFree Is Nothing Then DV1_PanelWidthValue = D1_PanelWidthFree.Value Else DV1_PanelWidthValue = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
            ' InitDimensions relies only on oWindow and reads no question field, so running it
            ' last does not change the question results.
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Another holder for the door panel and sidelite glass size questions, laid out exactly like
    ''' WindowInfo_WNAIV115.
    ''' </summary>
    Private Class WindowInfo_WNAIV156
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_GlassSize As WeltaRia.Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            Else
                Q2_DoorPanel_GlassSize = Nothing
            End If
            ' The parent window is consulted only for the question, never for the group, so
            ' Group1_DoorPanel keeps this window's result.
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", oQGroup, oQuestion)
                    Q2_DoorPanel_GlassSize = oQuestion
                End If
            End If
            If Not Q2_DoorPanel_GlassSize Is Nothing Then QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName Else QV2_DoorPanel_GlassSizeAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            Else
                Q4_SidelitePanel_SideliteGlassSize = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", oQGroup, oQuestion)
                    Q4_SidelitePanel_SideliteGlassSize = oQuestion
                End If
            End If
            ' QV4 is Nothing when both the own-group lookup and the parent search came up empty.
            If Not Q4_SidelitePanel_SideliteGlassSize Is Nothing Then QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName Else QV4_SidelitePanel_SideliteGlassSizeAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' The same glass size holder again. Each instance keeps its own question references and answer
    ''' strings for the window it was built with.
    ''' </summary>
    Private Class WindowInfo_WNAIV157
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_GlassSize As WeltaRia.Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            Else
                Q2_DoorPanel_GlassSize = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then
                    ' When the window's own door panel group lacks "Glass Size", this parent call
                    ' is the last chance to find it. An empty result leaves the question Nothing.
                    Call oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", oQGroup, oQuestion)
                    Q2_DoorPanel_GlassSize = oQuestion
                End If
            End If
            If Not Q2_DoorPanel_GlassSize Is Nothing Then QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName Else QV2_DoorPanel_GlassSizeAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            Else
                Q4_SidelitePanel_SideliteGlassSize = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", oQGroup, oQuestion)
                    Q4_SidelitePanel_SideliteGlassSize = oQuestion
                End If
            End If
            If Not Q4_SidelitePanel_SideliteGlassSize Is Nothing Then QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName Else QV4_SidelitePanel_SideliteGlassSizeAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' A flag-only holder of the same shape as WindowInfo_WNAIV146.
    ''' </summary>
    Private Class WindowInfo_WNAIV172
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' True on creation, while CF_ICAP223 beside it is False until assigned.
        ''' </summary>
        Public CFNotSet_ICAP223 As Boolean = True
        Public CF_ICAP223 As Boolean
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Reads the window's product type in addition to the door panel and sidelite executive panel
    ''' questions.
    ''' </summary>
    Private Class WindowInfo_WNAIV173
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Assigning Nothing to this enum field gives the enum's zero value, which remains in place
        ''' when oWindow is Nothing.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
        ''' <summary>
        ''' Copies ProductType from the window, and is skipped when oWindow is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            Else
                Q2_DoorPanel_ExecutivePanel = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    ' The executive panel question falls back to the parent under the same rule as
                    ' the glass questions: only when the own-group lookup gave Nothing and a
                    ' parent exists.
                    Call oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", oQGroup, oQuestion)
                    Q2_DoorPanel_ExecutivePanel = oQuestion
                End If
            End If
            If Not Q2_DoorPanel_ExecutivePanel Is Nothing Then QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName Else QV2_DoorPanel_ExecutivePanelAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            Else
                Q4_SidelitePanel_SideliteExecutivePanel = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", oQGroup, oQuestion)
                    Q4_SidelitePanel_SideliteExecutivePanel = oQuestion
                End If
            End If
            ' The sidelite executive panel answer is recorded even when the door panel question
            ' was not found, because the two lookups are separate.
            If Not Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName Else QV4_SidelitePanel_SideliteExecutivePanelAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs first, but none of the three Init methods reads another's
            ' fields, so their order does not change the result.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the executive panel questions without the product type field that WindowInfo_WNAIV173
    ''' also reads.
    ''' </summary>
    Private Class WindowInfo_WNAIV176
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            Else
                Q2_DoorPanel_ExecutivePanel = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", oQGroup, oQuestion)
                    Q2_DoorPanel_ExecutivePanel = oQuestion
                End If
            End If
            ' Stores the door panel executive panel answer's backend name, or Nothing when no
            ' question resolved in the window or its parent.
            If Not Q2_DoorPanel_ExecutivePanel Is Nothing Then QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName Else QV2_DoorPanel_ExecutivePanelAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            Else
                Q4_SidelitePanel_SideliteExecutivePanel = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", oQGroup, oQuestion)
                    Q4_SidelitePanel_SideliteExecutivePanel = oQuestion
                End If
            End If
            If Not Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName Else QV4_SidelitePanel_SideliteExecutivePanelAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Has the same fields and steps as WindowInfo_WNAIV173: the product type plus the door panel
    ''' and sidelite executive panel questions.
    ''' </summary>
    Private Class WindowInfo_WNAIV177
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = Nothing
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' ProductType is read once into a value field. Later changes to the window's product
            ' type are not reflected in iPType.
            iPType = oWindow.ProductType
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            Else
                Q2_DoorPanel_ExecutivePanel = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", oQGroup, oQuestion)
                    Q2_DoorPanel_ExecutivePanel = oQuestion
                End If
            End If
            If Not Q2_DoorPanel_ExecutivePanel Is Nothing Then QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName Else QV2_DoorPanel_ExecutivePanelAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            Else
                Q4_SidelitePanel_SideliteExecutivePanel = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", oQGroup, oQuestion)
                    Q4_SidelitePanel_SideliteExecutivePanel = oQuestion
                End If
            End If
            If Not Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName Else QV4_SidelitePanel_SideliteExecutivePanelAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Each Init method returns early on a Nothing window, so the constructor needs no
            ' guard of its own.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' A third flag-only holder that, like the other two, only stores the window.
    ''' </summary>
    Private Class WindowInfo_WNAIV281
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Defaults to True, while its companion CF_ICAP223 defaults to False, and nothing in this
        ''' class changes either flag.
        ''' </summary>
        Public CFNotSet_ICAP223 As Boolean = True
        Public CF_ICAP223 As Boolean
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' An executive panel holder without the product type, matching WindowInfo_WNAIV176.
    ''' </summary>
    Private Class WindowInfo_WNAIV282
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            Else
                Q2_DoorPanel_ExecutivePanel = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    ' The parent receives the group and question names, and the group it hands
                    ' back is discarded; only the question is stored.
                    Call oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", oQGroup, oQuestion)
                    Q2_DoorPanel_ExecutivePanel = oQuestion
                End If
            End If
            If Not Q2_DoorPanel_ExecutivePanel Is Nothing Then QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName Else QV2_DoorPanel_ExecutivePanelAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Dim oQGroup As WeltaRia.QuestionGroup
            Dim oQuestion As WeltaRia.Question
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            Else
                Q4_SidelitePanel_SideliteExecutivePanel = Nothing
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                oQGroup = Nothing : oQuestion = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", oQGroup, oQuestion)
                    Q4_SidelitePanel_SideliteExecutivePanel = oQuestion
                End If
            End If
            ' The sidelite answer is set independently of the door panel answer, so one can be
            ' Nothing while the other holds a backend name.
            If Not Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName Else QV4_SidelitePanel_SideliteExecutivePanelAnswer = Nothing
        End Sub
        <WeltaRia.JitInPKCachingAttribute> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' oWindow is assigned first because both Init methods return immediately without it.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
End Class
