' Collects, for a set of configuration windows, the Door Panel and Unit Type questions along with
' the backend names of their current answers, and keeps them in public fields. Each WindowInfo
' class takes a window in its constructor, stores it, and then runs InitQuestions1 for the Door
' Panel group and InitQuestions2 for the Unit Type group. Both methods search the window's own
' question groups first. They call the parent window's FindQuestion only for questions that are
' still unresolved. The answer strings are copied once, during construction, so they reflect the
' answers at that moment.
Imports System
Imports System.Double
Imports System.Math
Imports ZALDETIA.Foundation.Utilities
Imports WeltaRia.DALDI
Imports WeltaRia.DataAccess
Imports WeltaRia.PublicHelperLibrary
Imports [Interface].FWTypes
Imports System.Windows.Forms
Imports System.Globalization.CultureInfo

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Info Classes"

    Partial Private Class WindowInfo_WNAE270

        ''' <summary>
        ''' Resolves the two Door Panel questions and caches their answers. It reads the oWindow
        ''' field rather than a parameter, so the constructor must set that field before calling it.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' With no window there is nothing to search, so the group, both questions and both
            ' answer strings keep their default value of Nothing.
            If oWindow Is Nothing Then Exit Sub

            ' Looks up the group by its display name. A Nothing result counts as "group absent"
            ' and skips the direct question lookups below.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            ' Both questions come from the same group. When the group is missing, neither is set
            ' here, and both fall through to the parent-window search.
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If

            ' Only questions that are still Nothing after the local lookup are searched for in the
            ' parent window, so a question found on this window always takes precedence over one
            ' on the parent. With no parent window, unresolved questions stay Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Scratch holder passed to FindQuestion alongside the question field. Both calls
                ' in this method share it, and its value is never read afterwards.
                Dim group As WeltaRia.QuestionGroup = Nothing
                ' Searches by group name and question name, with the question field itself passed
                ' as the target. Whatever that field holds after the call is what the answer step
                ' below sees.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", group, Q3_DoorPanel_GlassQuantity)
            End If

            ' Answers are read only from resolved questions. An unresolved question leaves its
            ' answer field Nothing, so readers must tell "no question" apart from an empty answer.
            ' The value is a one-time copy and does not follow later changes to the answer.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Uses the same lookup pattern as InitQuestions1, but for the single Unit Type question.
        ''' It writes a different set of fields, so the two init methods do not depend on each
        ''' other's results.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' The group and the question inside it are both named Unit Type, so that string
            ' appears twice in the lookups of this method.
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            ' If the local group was found but does not contain the Unit Type question, the
            ' question is still Nothing at this point, and the parent search gets its chance.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", group, Q5_UnitType_UnitType)
            End If

            ' Example: if this window has no Unit Type group but its parent has the question, Q5
            ' is filled by the parent search and QV5 takes that question's backend answer name. If
            ' neither window has it, both Q5 and QV5 stay Nothing.
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Builds the whole snapshot during construction. The window is stored first, then the Door
        ''' Panel lookups run, then the Unit Type lookups.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' This assignment must come before the init calls, because both of them read this
            ' field and exit early when it is Nothing.
            Me.oWindow = oWindow

            ' A Nothing window is accepted here. The object is then created with every question,
            ' group and answer field left at Nothing.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Matches the other WindowInfo classes member for member, so any change to a lookup name or to
    ''' the fallback rule has to be made in each copy.
    ''' </summary>
    Private Class WindowInfo_WNAE271
        ''' <summary>
        ''' Window whose questions are resolved. The constructor sets it once, and both init methods
        ''' read it.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Holds only the Door Panel group found directly on oWindow. The parent search never
        ''' writes here, so this stays Nothing when the questions come from the parent.
        ''' </summary>
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        ''' <summary>
        ''' Question and answer fields come in numbered pairs. QV2 holds the backend answer name of
        ''' Q2 and is set only when Q2 is not Nothing.
        ''' </summary>
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        ''' <summary>
        ''' Like Group1, this holds only a group found on oWindow itself. The local group variable
        ''' passed to FindQuestion is never copied into it.
        ''' </summary>
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' Declared inside the parent check and reset to Nothing on every run of the
                ' method, so a group left by an earlier construction cannot carry over.
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", group, Q3_DoorPanel_GlassQuantity)
            End If

            ' Example: the local group has Door Glass Family but not Glass Quantity. Q2 is set
            ' locally, only Q3 is searched for on the parent, and QV2 and QV3 are then filled from
            ' whichever questions were found.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", group, Q5_UnitType_UnitType)
            End If

            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Each instance does its own lookups. Two instances built for the same window resolve
            ' the same questions independently and share no state.
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Pairs one window with the questions it resolves. Because of the fallback, the question
    ''' fields may refer to questions that belong to the parent window rather than to oWindow.
    ''' </summary>
    Private Class WindowInfo_WNAE272
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", group, Q3_DoorPanel_GlassQuantity)
            End If

            ' Reading answers only after both searches means that a question found only on the
            ' parent still gets its answer cached.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                ' The question field is only ever written, here or in the local lookup, while it
                ' is Nothing, so a question that was already resolved is never replaced by the
                ' parent's.
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", group, Q5_UnitType_UnitType)
            End If

            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Construction does at most three direct question lookups and at most three parent
            ' searches. Fewer happen when the groups are missing or the questions are found
            ' locally.
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Carries nine fields: the window, two groups, three questions and three answer strings.
    ''' </summary>
    Private Class WindowInfo_WNAE273
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' The early exit keeps the group indexer below from being called on a Nothing window.
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If

            ' Parent-window questions are consulted only through FindQuestion. The parent's own
            ' question groups are never indexed directly.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", group, Q3_DoorPanel_GlassQuantity)
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", group, Q5_UnitType_UnitType)
            End If

            ' QV5 is set at most once per instance, so it holds the Unit Type answer as it stood
            ' when this object was created.
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same layout as the other WindowInfo classes. The group fields refer only to local groups,
    ''' while the question fields may refer to local or parent questions.
    ''' </summary>
    Private Class WindowInfo_WNAE262
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                ' Passes both names explicitly, so the parent search is not limited to a group
                ' object. It can succeed even when this window has no Door Panel group at all.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", group, Q3_DoorPanel_GlassQuantity)
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", group, Q5_UnitType_UnitType)
            End If

            ' When the Unit Type question cannot be resolved anywhere, this line is skipped and
            ' QV5 stays Nothing rather than becoming an empty string.
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            ' Calls InitQuestions1 before InitQuestions2. Because they write different fields, the
            ' end state would be the same in either order.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' An instance of this class is fully populated once its constructor returns. Nothing in the
    ''' lookups waits for later input.
    ''' </summary>
    Private Class WindowInfo_WNAE263
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                ' A group that exists but lacks this question yields Nothing here, and that
                ' Nothing triggers the parent search below just as a missing group would.
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", group, Q3_DoorPanel_GlassQuantity)
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", group, Q5_UnitType_UnitType)
            End If

            ' Only backend names are cached, not display text, so comparisons elsewhere should use
            ' the same backend naming.
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same lookup rules as the classes above. Its fields come out Nothing for any group or
    ''' question that neither the window nor its parent provides.
    ''' </summary>
    Private Class WindowInfo_WNAE269
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                ' Only reached when the window has a parent. For a top-level window, a question
                ' missing locally simply remains unresolved.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", group, Q3_DoorPanel_GlassQuantity)
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", group, Q5_UnitType_UnitType)
            End If

            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            ' The window was stored just above, so both init methods see it. With a Nothing
            ' window, each one returns at its first line.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Member-for-member copy of the other WindowInfo classes. The class name is the only thing
    ''' that tells them apart.
    ''' </summary>
    Private Class WindowInfo_WNAE265
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", group, Q3_DoorPanel_GlassQuantity)
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            ' The Glass Quantity answer is cached independently of the Door Glass Family answer,
            ' so either one can be present while the other is Nothing.
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", group, Q5_UnitType_UnitType)
            End If

            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Like the other WindowInfo classes, it exposes its results as public fields rather than
    ''' properties, so callers read the cached values directly.
    ''' </summary>
    Private Class WindowInfo_WNAE266
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", group, Q3_DoorPanel_GlassQuantity)
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                ' The same name is used for both the group and the question in the parent search,
                ' matching the local lookup above.
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", group, Q5_UnitType_UnitType)
            End If

            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            ' Each init method checks oWindow on its own, so either one could be called alone
            ' without failing on a Nothing window.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAE267
        ''' <summary>
        ''' Field set identical to the other WindowInfo classes: a window reference plus, for each
        ''' of the two groups, the group itself and its question and answer pairs.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        ''' <summary>
        ''' Together with QV3 below, this forms the Glass Quantity pair. The answer string is
        ''' meaningful only when this question reference is not Nothing.
        ''' </summary>
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        ''' <summary>
        ''' Has no initialiser, so like every field here it starts as Nothing until it is assigned.
        ''' </summary>
        Public QV5_UnitType_UnitTypeAnswer As String
    End Class

#End Region

End Class
