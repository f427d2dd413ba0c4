' Compiled only when the conditional constant ParadigmMode equals "Edit", this part of
' GeneratedScript_BillOfMaterials declares one private nested class per window code, each wrapping
' the AWindow handed to its constructor. Most of these classes hold nothing else but Boolean
' fields named CFNotSet_ and CF_, grouped here by suffix (ICAP162, ICAP185, ICAP299); the
' CFNotSet_ field starts True and the CF_ field starts False. WindowInfo_WNAIE185 and
' WindowInfo_WNAIE299 also do work in their constructors. They resolve a Door Panel question and a
' Sidelite Panel question, first from the window's own groups and then through its parent window,
' and keep each question with its backend answer name. No Shared state exists, so every value
' lives in the fields of one instance.
#If ParadigmMode = "Edit" Then
Imports System.Math
Imports WeltaRia.PKAPI
Imports WeltaRia.PKEditAPI

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " WindowInfo Class"

#Region "  Window:WNAIE269 -"
    Partial Private Class WindowInfo_WNAIE269
        ''' <summary>
        ''' The window this instance describes; the constructor stores it unchecked, so a Nothing
        ''' window is kept as given.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' The constructor only records the window, so creating one of these classes never touches
        ''' question groups or answers.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        ''' <summary>
        ''' Starts True through its initializer, and nothing in this class changes it afterwards.
        ''' </summary>
        Public CFNotSet_ICAP162 As Boolean = True
    End Class
#End Region

#Region "  Window:WNAIE270 -"
    ''' <summary>
    ''' Same shape as the class above, plus the CF_ICAP162 value field; a fresh instance therefore
    ''' has CFNotSet_ICAP162 = True and CF_ICAP162 = False.
    ''' </summary>
    Private Class WindowInfo_WNAIE270
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP162 As Boolean = True
        ''' <summary>
        ''' Has no initializer, unlike its CFNotSet_ partner, so it begins at the Boolean default
        ''' False.
        ''' </summary>
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE182 -"
    ''' <summary>
    ''' Repeats the WNAIE270 layout exactly. The classes share no base type, so a change to the
    ''' ICAP162 fields has to be made in each class by hand.
    ''' </summary>
    Private Class WindowInfo_WNAIE182
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        ''' <summary>
        ''' Field initializers such as this True run before the rest of the constructor body, so the
        ''' flag already holds its value when oWindow is assigned.
        ''' </summary>
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE183 -"
    ''' <summary>
    ''' Another copy of the ICAP162 layout; each instance keeps its own flag pair, independent of
    ''' the other window classes.
    ''' </summary>
    Private Class WindowInfo_WNAIE183
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE271 -"
    ''' <summary>
    ''' WNAIE271 follows the same window-plus-ICAP162 pattern as WNAIE270, WNAIE182 and WNAIE183.
    ''' </summary>
    Private Class WindowInfo_WNAIE271
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE184 -"
    ''' <summary>
    ''' Like the classes above, this one holds no reference to other window classes; state is never
    ''' shared between them.
    ''' </summary>
    Private Class WindowInfo_WNAIE184
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE163 -"
    ''' <summary>
    ''' WNAIE163 through WNAIE168 are identical apart from their names, each pairing the window with
    ''' one ICAP162 flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE163
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE164 -"
    Private Class WindowInfo_WNAIE164
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE165 -"
    Private Class WindowInfo_WNAIE165
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE166 -"
    ''' <summary>
    ''' The same two-field layout again; both fields are public and can be set directly by any code
    ''' in the enclosing class.
    ''' </summary>
    Private Class WindowInfo_WNAIE166
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE167 -"
    Private Class WindowInfo_WNAIE167
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE168 -"
    ''' <summary>
    ''' Last class in the ICAP162 group; the following classes switch to other flag suffixes.
    ''' </summary>
    Private Class WindowInfo_WNAIE168
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP162 As Boolean = True
        Public CF_ICAP162 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE185 -"
    ''' <summary>
    ''' Unlike the flag-only classes, this one resolves two questions during construction. Building
    ''' it costs two group lookups on the window, and possibly two searches through the parent
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNAIE185
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' The window must be stored before these calls, because both Init methods read oWindow
            ' and return at once when it is Nothing. In that case every group, question and answer
            ' field stays Nothing.
            InitQuestions1()
            ' The two calls write separate fields, so swapping them would not change the result.
            InitQuestions2()
        End Sub
        ''' <summary>
        ''' Four flag pairs here (A11I596C2, A11I596C3, A11I596C4 and ICAP48). Each starts with its
        ''' CFNotSet_ field True and its CF_ field False.
        ''' </summary>
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean

        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean

        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean
        ''' <summary>
        ''' Set only from the window's own QuestionGroups. It stays Nothing when that group is
        ''' absent, even if the question is later found through the parent window.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup

        'Initialization Code for Question Group "Door Panel"
        <JitInPKCaching>
        Private Sub InitQuestions1()
            ' Guard that lets a window-less instance be built without a null reference on the
            ' group lookup below.
            If oWindow Is Nothing Then Exit Sub
            ' The group is looked up by its caption, and the result is checked for Nothing before
            ' use rather than assumed present.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                ' Example: if the window has a "Door Panel" group containing "Steel Slab Style",
                ' the question is set here. The parent search below is then skipped because the
                ' question is no longer Nothing.
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            ' Fallback path, taken only when a parent window exists and the local lookup produced
            ' nothing. A window without a parent leaves the question Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' FoundGroup is local and is dropped after the call; Group1_DoorPanel is not
                ' updated from it.
                Dim FoundGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", FoundGroup, Q2_DoorPanel_SteelSlabStyle)
            End If
            ' Whether the question came from this window or the parent, its answer name is read
            ' once, here. Later changes to the question's answer do not reach
            ' QV2_DoorPanel_SteelSlabStyleAnswer unless this method runs again.
            If Not Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Remains Nothing when neither the local group nor the parent search yields the question,
        ''' and then the answer field stays Nothing too.
        ''' </summary>
        Public Q2_DoorPanel_SteelSlabStyle As Question
'<Variable Name="DoorPanel.SteelSlabStyle" Type="Text">
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
'</Variable>
        Public Group3_SidelitePanel As QuestionGroup

        'Initialization Code for Question Group "Sidelite Panel"
        <JitInPKCaching>
        Private Sub InitQuestions2()
            ' Mirrors InitQuestions1 for the "Sidelite Panel" group and the "Steel Sidelite Style"
            ' question, with the same guards and the same local-then-parent order.
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            ' Example: the window has no "Sidelite Panel" group but has a parent.
            ' Group3_SidelitePanel and the question are both Nothing, so FindQuestion on the
            ' parent is called with both captions.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim FoundGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", FoundGroup, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                ' If neither lookup succeeds, the answer field keeps its default Nothing rather
                ' than an empty string, so readers must allow for both.
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Passed directly as the last FindQuestion argument above; the Is Nothing check after that
        ''' call decides whether an answer is read.
        ''' </summary>
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
'<Variable Name="SidelitePanel.SteelSideliteStyle" Type="Text">
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
'</Variable>
    End Class
#End Region

#Region "  Window:WNAIE278 -"
    ''' <summary>
    ''' From here through WNAIE303, each class carries only the window and one ICAP185 flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE278
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        ''' <summary>
        ''' Starts True, as in every other CFNotSet_ field in this part.
        ''' </summary>
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE279 -"
    Private Class WindowInfo_WNAIE279
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE280 -"
    Private Class WindowInfo_WNAIE280
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE281 -"
    Private Class WindowInfo_WNAIE281
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE282 -"
    ''' <summary>
    ''' The ICAP185 classes are independent copies, so giving one of them extra fields affects no
    ''' other window class.
    ''' </summary>
    Private Class WindowInfo_WNAIE282
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE283 -"
    Private Class WindowInfo_WNAIE283
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE284 -"
    Private Class WindowInfo_WNAIE284
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE285 -"
    Private Class WindowInfo_WNAIE285
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE301 -"
    ''' <summary>
    ''' WNAIE301 sits among the ICAP185 classes in declaration order, but that order has no effect
    ''' at run time; each class stands alone.
    ''' </summary>
    Private Class WindowInfo_WNAIE301
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE287 -"
    Private Class WindowInfo_WNAIE287
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE288 -"
    Private Class WindowInfo_WNAIE288
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE289 -"
    Private Class WindowInfo_WNAIE289
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE290 -"
    ''' <summary>
    ''' Same ICAP185 layout: the window reference plus a True/False flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE290
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE291 -"
    Private Class WindowInfo_WNAIE291
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE292 -"
    Private Class WindowInfo_WNAIE292
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE293 -"
    Private Class WindowInfo_WNAIE293
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE294 -"
    Private Class WindowInfo_WNAIE294
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE295 -"
    Private Class WindowInfo_WNAIE295
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE296 -"
    Private Class WindowInfo_WNAIE296
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE272 -"
    ''' <summary>
    ''' WNAIE272 to WNAIE276 continue the ICAP185 layout unchanged.
    ''' </summary>
    Private Class WindowInfo_WNAIE272
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE273 -"
    Private Class WindowInfo_WNAIE273
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE274 -"
    Private Class WindowInfo_WNAIE274
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE275 -"
    Private Class WindowInfo_WNAIE275
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE276 -"
    Private Class WindowInfo_WNAIE276
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE303 -"
    ''' <summary>
    ''' Last ICAP185 class; its fields start True and False like the others.
    ''' </summary>
    Private Class WindowInfo_WNAIE303
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP185 As Boolean = True
        Public CF_ICAP185 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE299 -"
    ''' <summary>
    ''' Works like WNAIE185, resolving the same two questions in its constructor. It carries three
    ''' flag pairs instead of four and has no A11I596C2 pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE299
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' As in WNAIE185, oWindow is assigned first so that both Init methods can see it.
            InitQuestions1()
            InitQuestions2()
        End Sub
        ''' <summary>
        ''' The A11I596C3, A11I596C4 and ICAP48 pairs begin with CFNotSet_ True and CF_ False.
        ''' </summary>
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean

        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean
        ''' <summary>
        ''' Filled only from this window's own groups; a question found through the parent leaves it
        ''' Nothing.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup

        'Initialization Code for Question Group "Door Panel"
        <JitInPKCaching>
        Private Sub InitQuestions1()
            ' Without a window, InitQuestions1 returns at once and leaves the group, question and
            ' answer all Nothing.
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            ' The parent window is consulted only when one exists; with no parent, a question
            ' missing locally stays Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim FoundGroup As QuestionGroup = Nothing
                ' The local result takes priority: the parent is searched only while the question
                ' is still Nothing.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", FoundGroup, Q2_DoorPanel_SteelSlabStyle)
            End If
            ' Captures the backend answer name once, at construction time.
            If Not Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        Public Q2_DoorPanel_SteelSlabStyle As Question
'<Variable Name="DoorPanel.SteelSlabStyle" Type="Text">
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
'</Variable>
        Public Group3_SidelitePanel As QuestionGroup

        'Initialization Code for Question Group "Sidelite Panel"
        <JitInPKCaching>
        Private Sub InitQuestions2()
            ' Same guard as in InitQuestions1, so a Nothing window leaves the Sidelite Panel
            ' fields unset.
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            ' The fallback through the parent window follows the same rules as the Door Panel
            ' lookup.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim FoundGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", FoundGroup, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                ' Example: if the question is found in the parent, the answer is read from that
                ' question, while Group3_SidelitePanel stays Nothing.
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Nothing when neither lookup finds "Steel Sidelite Style", and the answer field then
        ''' stays Nothing as well.
        ''' </summary>
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
'<Variable Name="SidelitePanel.SteelSideliteStyle" Type="Text">
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
'</Variable>
    End Class
#End Region

#Region "  Window:WNAIE309 -"
    ''' <summary>
    ''' From WNAIE309 through WNAIE300, each class holds the window and a single ICAP299 flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE309
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        ''' <summary>
        ''' Starts True; its CF_ICAP299 partner starts False.
        ''' </summary>
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE310 -"
    Private Class WindowInfo_WNAIE310
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE311 -"
    Private Class WindowInfo_WNAIE311
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE312 -"
    Private Class WindowInfo_WNAIE312
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE313 -"
    Private Class WindowInfo_WNAIE313
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE314 -"
    ''' <summary>
    ''' Another independent ICAP299 copy; no field here is shared with other instances.
    ''' </summary>
    Private Class WindowInfo_WNAIE314
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE315 -"
    Private Class WindowInfo_WNAIE315
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE316 -"
    Private Class WindowInfo_WNAIE316
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE317 -"
    Private Class WindowInfo_WNAIE317
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE318 -"
    Private Class WindowInfo_WNAIE318
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE319 -"
    ''' <summary>
    ''' Same ICAP299 layout as the surrounding classes.
    ''' </summary>
    Private Class WindowInfo_WNAIE319
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE320 -"
    Private Class WindowInfo_WNAIE320
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE321 -"
    Private Class WindowInfo_WNAIE321
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE322 -"
    Private Class WindowInfo_WNAIE322
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE323 -"
    Private Class WindowInfo_WNAIE323
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE324 -"
    ''' <summary>
    ''' WNAIE324 to WNAIE327 repeat the ICAP299 pattern without variation.
    ''' </summary>
    Private Class WindowInfo_WNAIE324
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE325 -"
    Private Class WindowInfo_WNAIE325
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE326 -"
    Private Class WindowInfo_WNAIE326
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE327 -"
    Private Class WindowInfo_WNAIE327
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#Region "  Window:WNAIE300 -"
    ''' <summary>
    ''' Last window class in this part; like the rest of the ICAP299 group, it only stores the
    ''' window and its flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE300
        Public oWindow As AWindow
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_ICAP299 As Boolean = True
        Public CF_ICAP299 As Boolean
    End Class
#End Region

#End Region

End Class
#End If
