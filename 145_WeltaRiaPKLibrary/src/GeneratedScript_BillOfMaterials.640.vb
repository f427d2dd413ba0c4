' Builds small per-window holder objects nested in GeneratedScript_BillOfMaterials. Each
' WindowInfo class wraps the AWindow given to its constructor. Most of them carry only pairs of
' Boolean flags: a CFNotSet field that starts True and a CF field that starts False, and nothing
' inside these classes reads or changes either one. Only WindowInfo_WNAIE136 and
' WindowInfo_WNAIE162 do work when constructed. They look up named question groups and questions
' on the window, ask the parent window's FindQuestion for any question still missing, and copy
' each found question's CurrentAnswerBackendName into a String field.
Imports System
Imports ZALDETIA.Interface.CSExpressionProvider
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.BusLogicInterface
Imports ZALDETIA.ClassInterface
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Generated Partial Method Implementations"
    Partial Private Class WindowInfo_WNAIE135
        ''' <summary>
        ''' The flag is public and starts True. Because this class assigns it nowhere else, it stays
        ''' True until outside code writes to it.
        ''' </summary>
        Public CFNotSet_ICAP114 As Boolean = True
        ''' <summary>
        ''' The constructor only records the window. It does no lookups and no flag changes, so
        ''' building an instance has no side effects on the window.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' This class and the nine after it, up to WindowInfo_WNAIE120, share the same shape: the
    ''' window plus the ICAP114 flag pair. Each class keeps its own separate copy of the pair, so
    ''' setting the flags on one holder does not touch another.
    ''' </summary>
    Private Class WindowInfo_WNAIE682
        ''' <summary>
        ''' The window is stored exactly as passed. Nothing here checks it for Nothing, so a Nothing
        ''' window is accepted and kept.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' The flag pair starts in a fixed state on every new instance, NotSet True with CF False.
        ''' Code that reads CF_ICAP114 cannot tell a real False from the initial one unless it
        ''' checks this flag too.
        ''' </summary>
        Public CFNotSet_ICAP114 As Boolean = True
        ''' <summary>
        ''' No initializer is given, so this holds the Boolean default, False, until assigned.
        ''' </summary>
        Public CF_ICAP114 As Boolean
        ''' <summary>
        ''' The constructor takes the window and nothing else; neither flag depends on the window.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE683
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE684
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE685
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Same fields and constructor as WindowInfo_WNAIE682. Only the class name differs, so code
    ''' that chooses a holder by type gets identical behaviour from either.
    ''' </summary>
    Private Class WindowInfo_WNAIE115
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE116
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE117
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE118
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE119
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' This is the last holder carrying the ICAP114 flag pair. The classes from WindowInfo_WNAIE143
    ''' onward carry ICAP136 instead.
    ''' </summary>
    Private Class WindowInfo_WNAIE120
        Public oWindow As AWindow
        Public CFNotSet_ICAP114 As Boolean = True
        Public CF_ICAP114 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' The constructor collects this window's product type and six question answers, three from the
    ''' Door Panel group and three from the Sidelite Panel group. Each answer is stored as a group
    ''' field, a question field and an answer string. Any of these stays Nothing when the lookup
    ''' finds nothing.
    ''' </summary>
    Private Class WindowInfo_WNAIE136
        Public oWindow As AWindow
        ''' <summary>
        ''' This starts as Nothing and is set only by InitOtherFields, and only when a window was
        ''' given.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' This flag pair is initialized like the others and is not touched by the Init methods.
        ''' </summary>
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean
        ''' <summary>
        ''' The group found directly on this window. It stays Nothing when the window has no Door
        ''' Panel group, even if the parent window supplied the questions.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassQuantity As Question
        ''' <summary>
        ''' This is a snapshot taken during construction. Later changes to the question's answer are
        ''' not reflected here unless a new holder is built.
        ''' </summary>
        Public QV2_DoorPanel_GlassQuantityAnswer As String
        Public Q3_DoorPanel_DoorGlassFamily As Question
        Public QV3_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q4_DoorPanel_GlassSize As Question
        Public QV4_DoorPanel_GlassSizeAnswer As String
        Public Group5_SidelitePanel As QuestionGroup
        Public Q6_SidelitePanel_SideliteGlassSize As Question
        Public QV6_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q7_SidelitePanel_SideliteGlassFamily As Question
        Public QV7_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q8_SidelitePanel_SideliteGlassQuantity As Question
        Public QV8_SidelitePanel_SideliteGlassQuantityAnswer As String
        ''' <summary>
        ''' Copies the window's ProductType into iPType, or leaves iPType as Nothing when no window
        ''' was given.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            ' Without this guard, a Nothing window would throw on the property read that follows.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.iPType = oWindow.ProductType
            Return
        End Sub
        ''' <summary>
        ''' Finds the three Door Panel questions on this window, asks the parent window for each one
        ''' still missing, then reads the answers. The lookup must run before the answer reads,
        ''' because the reads skip any question that is still Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' The group and the questions are looked up by their display names. Renaming a group
            ' or question in the window data silently turns these lookups into misses rather than
            ' errors.
            Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            ' When the group is missing, all three question fields stay Nothing, and the parent
            ' fallback below becomes their only source.
            If (Not Me.Group1_DoorPanel Is Nothing) Then
                Me.Q2_DoorPanel_GlassQuantity = Me.Group1_DoorPanel.Questions("Glass Quantity")
                Me.Q3_DoorPanel_DoorGlassFamily = Me.Group1_DoorPanel.Questions("Door Glass Family")
                Me.Q4_DoorPanel_GlassSize = Me.Group1_DoorPanel.Questions("Glass Size")
            End If
            ' The fallback runs only when a parent exists, and only for the questions still
            ' Nothing. For example, if Door Glass Family is found locally but the other two are
            ' not, FindQuestion is called exactly twice, for Glass Quantity and Glass Size.
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                ' One group variable is passed to all three FindQuestion calls in this method.
                ' Whatever an earlier call leaves in it is still there for the later calls.
                Dim FG1_DoorPanel As QuestionGroup = Nothing
                If (Me.Q2_DoorPanel_GlassQuantity Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", FG1_DoorPanel, Me.Q2_DoorPanel_GlassQuantity)
                End If
                If (Me.Q3_DoorPanel_DoorGlassFamily Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", FG1_DoorPanel, Me.Q3_DoorPanel_DoorGlassFamily)
                End If
                If (Me.Q4_DoorPanel_GlassSize Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", FG1_DoorPanel, Me.Q4_DoorPanel_GlassSize)
                End If
            End If
            ' A question missing from both the window and its parent leaves its answer string as
            ' Nothing, not empty. Callers comparing answers must allow for Nothing.
            If Not Me.Q2_DoorPanel_GlassQuantity Is Nothing Then
                Me.QV2_DoorPanel_GlassQuantityAnswer = Me.Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
            If Not Me.Q3_DoorPanel_DoorGlassFamily Is Nothing Then
                Me.QV3_DoorPanel_DoorGlassFamilyAnswer = Me.Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Me.Q4_DoorPanel_GlassSize Is Nothing Then
                Me.QV4_DoorPanel_GlassSizeAnswer = Me.Q4_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If
            Return
        End Sub
        ''' <summary>
        ''' Mirrors InitQuestions1 for the Sidelite Panel group and its three questions. It writes a
        ''' separate set of fields, so the two methods do not depend on each other's results.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' The same display-name lookup as for Door Panel. A window without this group falls
            ' through to the parent fallback.
            Me.Group5_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Not Me.Group5_SidelitePanel Is Nothing) Then
                Me.Q6_SidelitePanel_SideliteGlassSize = Me.Group5_SidelitePanel.Questions("Sidelite Glass Size")
                Me.Q7_SidelitePanel_SideliteGlassFamily = Me.Group5_SidelitePanel.Questions("Sidelite Glass Family")
                Me.Q8_SidelitePanel_SideliteGlassQuantity = Me.Group5_SidelitePanel.Questions("Sidelite Glass Quantity")
            End If
            ' As above, only the sidelite questions still Nothing go to the parent, and they share
            ' one group variable.
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim FG5_SidelitePanel As QuestionGroup = Nothing
                If (Me.Q6_SidelitePanel_SideliteGlassSize Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", FG5_SidelitePanel, Me.Q6_SidelitePanel_SideliteGlassSize)
                End If
                If (Me.Q7_SidelitePanel_SideliteGlassFamily Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", FG5_SidelitePanel, Me.Q7_SidelitePanel_SideliteGlassFamily)
                End If
                If (Me.Q8_SidelitePanel_SideliteGlassQuantity Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", FG5_SidelitePanel, Me.Q8_SidelitePanel_SideliteGlassQuantity)
                End If
            End If
            ' The answers are read after both lookup paths, so a question found only through the
            ' parent still gets its answer here.
            If Not Me.Q6_SidelitePanel_SideliteGlassSize Is Nothing Then
                Me.QV6_SidelitePanel_SideliteGlassSizeAnswer = Me.Q6_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            End If
            If Not Me.Q7_SidelitePanel_SideliteGlassFamily Is Nothing Then
                Me.QV7_SidelitePanel_SideliteGlassFamilyAnswer = Me.Q7_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Not Me.Q8_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                Me.QV8_SidelitePanel_SideliteGlassQuantityAnswer = Me.Q8_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
            Return
        End Sub
        ''' <summary>
        ''' The window has to be stored first, because all three Init methods read Me.oWindow. Their
        ''' order among themselves does not matter, since each writes its own fields.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' With a Nothing window, every Init method returns at once. The holder then has the
            ' Nothing window, the flag defaults, and all group, question, answer and type fields
            ' left as Nothing.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' This class and every holder down to WindowInfo_WNAIE142 share the same shape: the window
    ''' plus the ICAP136 flag pair. None of them performs lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE143
        Public oWindow As AWindow
        ''' <summary>
        ''' The pair starts as NotSet True with CF False on each new instance, like the ICAP114
        ''' pair.
        ''' </summary>
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' WindowInfo_WNAIE145 is declared before WindowInfo_WNAIE144. Declaration order has no effect
    ''' on these classes, since each stands alone.
    ''' </summary>
    Private Class WindowInfo_WNAIE145
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE144
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE146
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE147
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE148
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE149
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE150
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE151
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE152
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE153
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE154
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE155
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE156
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE157
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' WindowInfo_WNAIE159 and WindowInfo_WNAIE160 come before WindowInfo_WNAIE158. As above, order
    ''' does not matter.
    ''' </summary>
    Private Class WindowInfo_WNAIE159
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE160
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE158
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE161
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' WindowInfo_WNAIE137 through WindowInfo_WNAIE142 repeat the ICAP136 shape unchanged.
    ''' </summary>
    Private Class WindowInfo_WNAIE137
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE138
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE139
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE140
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE141
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' This is the last ICAP136 holder before WindowInfo_WNAIE162, which holds question data.
    ''' </summary>
    Private Class WindowInfo_WNAIE142
        Public oWindow As AWindow
        Public CFNotSet_ICAP136 As Boolean = True
        Public CF_ICAP136 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' This holder reads two style answers: Steel Slab Style from the Door Panel group and Steel
    ''' Sidelite Style from the Sidelite Panel group. It also carries five flag pairs that its
    ''' constructor never touches.
    ''' </summary>
    Private Class WindowInfo_WNAIE162
        Public oWindow As AWindow
        ''' <summary>
        ''' There are four numbered A11I596C flag pairs, all starting NotSet True with CF False.
        ''' Each pair is independent of the others.
        ''' </summary>
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        ''' <summary>
        ''' This has the same field names as the ICAP48 pair in WindowInfo_WNAIE136, but it lives in
        ''' a separate class, so the two instances never share values.
        ''' </summary>
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean
        ''' <summary>
        ''' The group field stays Nothing when the window lacks the group, even if the parent
        ''' supplies the question.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        ''' <summary>
        ''' Uses the same order of steps as in WindowInfo_WNAIE136 for a single question: direct
        ''' lookup first, then parent fallback if it is still Nothing, then the answer read.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Return
            End If
            ' A miss here only skips the direct question lookup. The parent fallback below still
            ' runs.
            Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Me.Group1_DoorPanel Is Nothing Then
                Me.Q2_DoorPanel_SteelSlabStyle = Me.Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            ' If the window has no parent and no Door Panel group, the question and its answer
            ' both stay Nothing.
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim FG1_DoorPanel As QuestionGroup = Nothing
                If (Me.Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", FG1_DoorPanel, Me.Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            ' The answer is read once here, so later changes to the slab style answer are not
            ' reflected.
            If Not Me.Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                Me.QV2_DoorPanel_SteelSlabStyleAnswer = Me.Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
            Return
        End Sub
        ''' <summary>
        ''' Handles the Sidelite Panel question in the same way and writes only the sidelite fields.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' A window without this group relies entirely on the parent fallback for the sidelite
            ' style.
            Me.Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Not Me.Group3_SidelitePanel Is Nothing) Then
                Me.Q4_SidelitePanel_SteelSideliteStyle = Me.Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            ' The group variable is local to this method and is passed only to this one
            ' FindQuestion call.
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim FG3_SidelitePanel As QuestionGroup = Nothing
                If (Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", FG3_SidelitePanel, Me.Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            ' When no sidelite question exists anywhere, the answer stays Nothing rather than an
            ' empty string.
            If Not Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                Me.QV4_SidelitePanel_SteelSideliteStyleAnswer = Me.Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
            Return
        End Sub
        ''' <summary>
        ''' Unlike WindowInfo_WNAIE136, this class has no InitOtherFields and no product type field.
        ''' The window must still be stored before the Init calls, since both read it.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' This class and every holder through WindowInfo_WNAIE181 share the same shape: the window
    ''' plus the ICAP162 flag pair, with no lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE169
        Public oWindow As AWindow
        ''' <summary>
        ''' The pair starts as NotSet True with CF False, and nothing in this class changes it.
        ''' </summary>
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' WindowInfo_WNAIE171 is declared before WindowInfo_WNAIE170. Order has no effect here.
    ''' </summary>
    Private Class WindowInfo_WNAIE171
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE170
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE172
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE173
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE174
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE175
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE176
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE177
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE178
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE179
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE180
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' This is the last of the ICAP162 holders declared in this form. Its constructor only records
    ''' the window, like the others in this group.
    ''' </summary>
    Private Class WindowInfo_WNAIE181
        Public oWindow As AWindow
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAIE269
        ' oWindow, its constructor and CFNotSet_ICAP162 (starting True) are in GeneratedScript_BillOfMaterials.641.vb.
        Public CF_ICAP162 As Boolean
    End Class
#End Region
End Class
