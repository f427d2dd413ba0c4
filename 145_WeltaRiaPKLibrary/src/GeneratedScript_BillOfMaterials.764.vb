' Builds small snapshot objects for the bill-of-materials script. Each one wraps a single AWindow,
' or in one case an AGrilleApp, and its constructor copies out the values that rules read: base
' product type, series ID, or the current backend answer of named questions. Constructors store
' the source object first and then call InitOtherFields and the InitQuestions methods in turn,
' because those methods read the stored object and return at once when it is Nothing. Question
' lookup first checks the window's own group, then asks the parent window, trying alternative
' question names in a fixed order and stopping at the first match. Values are read only once, so a
' snapshot does not follow later changes to the window's answers.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Private Partial Class WindowInfo_WNPV452

        ''' <summary>
        ''' Finds the operating-panel question for this window and records its current backend
        ''' answer. The fields it sets stay Nothing when the window is Nothing or when no candidate
        ''' name matches, either locally or in the parent.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Guard: a snapshot built over a Nothing window keeps every question field at its
            ' default instead of failing on the member accesses below.
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The group is looked up by display name. When the window has no 'Unit Type' group,
            ' the field stays Nothing and only the parent-window search below can supply the
            ' question.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                ' Candidate names are tried in a fixed order: exterior before interior, and
                ' unnumbered before numbered. Each later line runs only while nothing has matched,
                ' so the first hit wins. Example: a group holding only '(Exterior View) - 2' fails
                ' the first three lookups, matches on the fourth, and skips the last two. The
                ' chain depends on a missing name yielding Nothing.
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 1")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 2")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 3")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View) - 1")
            End If
            ' The parent fallback runs only when a parent exists. A top-level window with no local
            ' match ends with the question still Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Receives the group that the parent search reports. Because it is local and
                ' discarded, Group1_UnitType keeps describing only this window's own group, even
                ' when the question comes from the parent.
                Dim linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView As QuestionGroup = Nothing
                ' Uses the same six names in the same order as the local chain. Each call is
                ' skipped once an earlier lookup, local or parent, has filled the question. The
                ' checks rely on FindQuestion writing the found question back into the variable
                ' passed to it.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 2", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 3", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
            End If
            ' The answer is read once, here. If no question was found, the answer string keeps its
            ' default of Nothing. A later change to the question's answer is not seen unless a new
            ' snapshot is built.
            If (Not Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Stores the window before running the initializers, because both of them read oWindow.
        ''' InitOtherFields is called ahead of InitQuestions1.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of one window's operating-panel answer only. It reads no product type or series ID,
    ''' so its constructor calls just InitQuestions1.
    ''' </summary>
    Private Class WindowInfo_WNPV453
        ''' <summary>
        ''' The window this snapshot was built from. When it is Nothing, every other field keeps its
        ''' default.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Holds the matched question object itself, whichever source supplied it: this window's
        ''' group or the parent window.
        ''' </summary>
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        ''' <summary>
        ''' Backend name of the answer at construction time. It is Nothing when no candidate
        ''' question matched.
        ''' </summary>
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Uses the same six-name, local-then-parent search as the other operating-panel snapshots
        ''' in this class. A change to the candidate names or their order has to be repeated in each
        ''' copy to keep the snapshots consistent.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 1")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 2")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 3")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View) - 1")
            End If
            ' A missing local group does not stop the parent search, because FindQuestion is given
            ' the group name as its own argument.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 2", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 3", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If (Not Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Only the question snapshot is taken here; there is no InitOtherFields step.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Pairs the window's base product type with the operating-panel answer. InitOtherFields fills
    ''' the type, and InitQuestions1 fills the group, question and answer fields.
    ''' </summary>
    Private Class WindowInfo_WNPV458
        Public oWindow As AWindow
        ''' <summary>
        ''' Assigning Nothing gives the type's default value. That default is what remains when the
        ''' window is Nothing.
        ''' </summary>
        Public iBasePType As ProductTypes = Nothing
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Copies BaseProductType once at construction. The field does not track later changes to
        ''' the window's product type.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' The result lands in three fields with different sources. The group always comes from
        ''' this window, the question from this window or its parent, and the answer is derived from
        ''' whichever question was found.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 1")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 2")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 3")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View) - 1")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView As QuestionGroup = Nothing
                ' If the local group exists but holds none of the six names, the parent is still
                ' searched with all six, starting again from the first name.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 2", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 3", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If (Not Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' oWindow must be assigned before either initializer runs. Otherwise both would see
        ''' Nothing and return without filling anything.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Same fields and initialization order as WindowInfo_WNPV458: base product type followed by
    ''' the operating-panel answer.
    ''' </summary>
    Private Class WindowInfo_WNPV459
        Public oWindow As AWindow
        ''' <summary>
        ''' Keeps its default value when the snapshot is built over a Nothing window.
        ''' </summary>
        Public iBasePType As ProductTypes = Nothing
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Reads only this window's BaseProductType. Unlike the question fields, there is no
        ''' fallback to ParentWindow.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 1")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 2")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 3")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View) - 1")
            End If
            ' The parent is consulted only for the question. The group field above and the base
            ' product type always come from this window.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 2", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 3", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
            End If
            ' When the question was supplied by the parent, this stores the parent question's
            ' answer under this window's snapshot.
            If (Not Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 set separate fields, so their order here affects no
        ''' value. Both still depend on oWindow being set first.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' The smallest window snapshot: it holds only the base product type. Construction performs no
    ''' question lookups and never touches the parent window.
    ''' </summary>
    Private Class WindowInfo_WNPV449
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = Nothing

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The only value captured by this snapshot, read once from the wrapped window.
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Same layout as WindowInfo_WNPV458 and WindowInfo_WNPV459: base product type plus the
    ''' operating-panel answer.
    ''' </summary>
    Private Class WindowInfo_WNPV448
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = Nothing
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Group lookup is by the exact display name 'Unit Type'. The operating-panel question
            ' is only searched in this window when that group is present.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 1")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 2")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 3")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View) - 1")
            End If
            ' The parent search is reached both when the group is absent and when the group exists
            ' without any of the candidate questions.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 2", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 3", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
            End If
            ' A question found in the parent still yields an answer here. So this snapshot can
            ' report a panel answer for a window that has no such question of its own.
            If (Not Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

            End If

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of the 'Screen Option' answer. There is a single candidate name, so the local
    ''' lookup and the parent fallback are one line each.
    ''' </summary>
    Private Class WindowInfo_WNPV441
        Public oWindow As AWindow
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Looks in this window's 'Screen' group first. The parent is asked only if that yields
            ' no question.
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If (Not Group1_Screen Is Nothing) Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_Screen_ScreenOption As QuestionGroup = Nothing
                ' Skipped when the local group already supplied the question, so a local question
                ' always takes precedence over the parent's.
                If Q2_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", linkedGroupObj_Q2_Screen_ScreenOption, Q2_Screen_ScreenOption)
            End If
            ' The answer stays Nothing when neither the window nor its parent has the question.
            If (Not Q2_Screen_ScreenOption Is Nothing) Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Builds only the screen-option snapshot; no product type or series ID is read.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Holds only the window's SeriesID.
    ''' </summary>
    Private Class WindowInfo_WNPV443
        Public oWindow As AWindow
        ''' <summary>
        ''' The Integer default of 0 remains when the window is Nothing. So 0 here can mean either
        ''' no window or a series ID of 0.
        ''' </summary>
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' SeriesID comes from this window alone; the parent window is not consulted.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Series-ID-only snapshot with the same shape as WindowInfo_WNPV443.
    ''' </summary>
    Private Class WindowInfo_WNPV444
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Read once during construction. Later changes to the window's series are not
            ' reflected in this field.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Another series-ID-only snapshot. Construction never fails on a Nothing window; it just
    ''' leaves iSeriesID at 0.
    ''' </summary>
    Private Class WindowInfo_WNPV445
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' The constructor performs exactly two steps: store the window, then copy its series ID.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Series-ID-only snapshot; it has no question fields and no parent lookup.
    ''' </summary>
    Private Class WindowInfo_WNPV435
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' Returning early leaves iSeriesID at 0 rather than raising an error when the window
            ' is missing.
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Combines the series ID with the 'Luma Frame Vintage' answer from the 'Frame' group.
    ''' </summary>
    Private Class WindowInfo_WNPV410
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaFrameVintage As Question
        Public QV2_Frame_LumaFrameVintageAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The 'Frame' group is taken from this window only; a parent's group is never stored
            ' in Group1_Frame.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group1_Frame Is Nothing) Then
                Q2_Frame_LumaFrameVintage = Group1_Frame.Questions("Luma Frame Vintage")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_Frame_LumaFrameVintage As QuestionGroup = Nothing
                ' The parent fallback has a single candidate name, unlike the six-name
                ' operating-panel chain.
                If Q2_Frame_LumaFrameVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", linkedGroupObj_Q2_Frame_LumaFrameVintage, Q2_Frame_LumaFrameVintage)
            End If
            ' The answer is set only when a question was found; otherwise it keeps Nothing.
            If (Not Q2_Frame_LumaFrameVintage Is Nothing) Then
                QV2_Frame_LumaFrameVintageAnswer = Q2_Frame_LumaFrameVintage.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Series ID first, then the frame question. The two steps write separate fields.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Series-ID-only snapshot with the same layout as WindowInfo_WNPV443 and its siblings.
    ''' </summary>
    Private Class WindowInfo_WNPV440
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' A plain copy of SeriesID; no conversion or validation is applied.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Series-ID-only snapshot. Its value is fixed once the constructor returns.
    ''' </summary>
    Private Class WindowInfo_WNPV432
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Both steps run inside the constructor, so the snapshot is complete as soon as it is
        ''' created.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Series-ID-only snapshot; its fields are filled from the window passed to the constructor.
    ''' </summary>
    Private Class WindowInfo_WNPV431
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Copied only when the window is not Nothing.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Series-ID-only snapshot, matching the other series-ID wrappers in this class.
    ''' </summary>
    Private Class WindowInfo_WNPV433
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' No question lookups are made, so ParentWindow is never read by this type.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID plus two answers from different groups. Each InitQuestions method
    ''' handles one group, so a missing group or question affects only that method's fields.
    ''' </summary>
    Private Class WindowInfo_WNPV425
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SliderPanelSets As Question
        Public QV2_UnitType_SliderPanelSetsAnswer As String
        ''' <summary>
        ''' Numbering runs on across groups (Group1/Q2, then Group3/Q4). The numbers give positions
        ''' within this class, not identifiers shared with other snapshots.
        ''' </summary>
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_CompleteDoor As Question
        Public QV4_Frame_CompleteDoorAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Slider panel sets are looked up in 'Unit Type'; the door question below uses
            ' 'Frame'.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_SliderPanelSets = Group1_UnitType.Questions("Slider Panel Sets")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_UnitType_SliderPanelSets As QuestionGroup = Nothing
                ' Runs only when neither the local group nor its question was found.
                If Q2_UnitType_SliderPanelSets Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", linkedGroupObj_Q2_UnitType_SliderPanelSets, Q2_UnitType_SliderPanelSets)
            End If
            If (Not Q2_UnitType_SliderPanelSets Is Nothing) Then
                QV2_UnitType_SliderPanelSetsAnswer = Q2_UnitType_SliderPanelSets.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Works independently of InitQuestions1: it repeats the Nothing-window guard and does its
        ''' own parent fallback. Because the two methods write disjoint fields, their order in the
        ''' constructor does not change the result.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group3_Frame Is Nothing) Then
                ' Looked up in 'Frame' independently of the 'Unit Type' lookup. A window can have
                ' one group without the other.
                Q4_Frame_CompleteDoor = Group3_Frame.Questions("Complete Door")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q4_Frame_CompleteDoor As QuestionGroup = Nothing
                ' The local linked-group variable is discarded, so Group3_Frame stays Nothing when
                ' only the parent had the question.
                If Q4_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", linkedGroupObj_Q4_Frame_CompleteDoor, Q4_Frame_CompleteDoor)
            End If
            ' QV4 is set only from a found question; with no match, it stays Nothing while QV2 may
            ' still hold a value.
            If (Not Q4_Frame_CompleteDoor Is Nothing) Then
                QV4_Frame_CompleteDoorAnswer = Q4_Frame_CompleteDoor.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Runs three initializers in sequence. Each one checks for a Nothing window separately, so
        ''' each is safe to call with the stored value.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Same series-ID and 'Slider Panel Sets' capture as WindowInfo_WNPV425, without the 'Complete
    ''' Door' question.
    ''' </summary>
    Private Class WindowInfo_WNPV426
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SliderPanelSets As Question
        Public QV2_UnitType_SliderPanelSetsAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_SliderPanelSets = Group1_UnitType.Questions("Slider Panel Sets")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_UnitType_SliderPanelSets As QuestionGroup = Nothing
                ' Falls back to the parent with the same group and question names used for the
                ' local lookup.
                If Q2_UnitType_SliderPanelSets Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", linkedGroupObj_Q2_UnitType_SliderPanelSets, Q2_UnitType_SliderPanelSets)
            End If
            If (Not Q2_UnitType_SliderPanelSets Is Nothing) Then
                QV2_UnitType_SliderPanelSetsAnswer = Q2_UnitType_SliderPanelSets.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Series ID first, then the slider question. Both read the window assigned on the line
        ''' before.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the base product type, the 'Lock Type' answer and the operating-panel answer. The
    ''' last two come from separate groups, resolved by separate methods.
    ''' </summary>
    Private Class WindowInfo_WNPV421
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = Nothing
        ''' <summary>
        ''' Starts True, while its partner CF_AcI631Cmo starts False. None of the methods in this
        ''' type changes either flag.
        ''' </summary>
        Public CFNotSet_AcI631Cmo As Boolean = True
        Public CF_AcI631Cmo As Boolean
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Group3_UnitType As QuestionGroup
        ''' <summary>
        ''' The same question as the Q2 operating-panel fields of other snapshots. It is numbered Q4
        ''' here because it belongs to this class's second group.
        ''' </summary>
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The lock type lives in the 'Hardware' group. Its lookup does not affect the
            ' operating-panel search in InitQuestions2.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_Hardware_LockType As QuestionGroup = Nothing
                ' A single candidate name is tried in the parent when the local lookup failed.
                If Q2_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", linkedGroupObj_Q2_Hardware_LockType, Q2_Hardware_LockType)
            End If
            If (Not Q2_Hardware_LockType Is Nothing) Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Resolves the operating-panel question with the six-name chain, writing into
        ''' Group3/Q4/QV4 instead of the Group1/Q2/QV2 names used elsewhere.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group3_UnitType Is Nothing) Then
                ' The fallback order matches the other operating-panel lookups, so a window with
                ' several matching questions yields the same pick in every snapshot.
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Interior View)")
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View) - 1")
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View) - 2")
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View) - 3")
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Interior View) - 1")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q4_UnitType_OperatingPanelExteriorView As QuestionGroup = Nothing
                ' The parent search repeats all six names even if the local group existed but
                ' lacked them.
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", linkedGroupObj_Q4_UnitType_OperatingPanelExteriorView, Q4_UnitType_OperatingPanelExteriorView)
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View)", linkedGroupObj_Q4_UnitType_OperatingPanelExteriorView, Q4_UnitType_OperatingPanelExteriorView)
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 1", linkedGroupObj_Q4_UnitType_OperatingPanelExteriorView, Q4_UnitType_OperatingPanelExteriorView)
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 2", linkedGroupObj_Q4_UnitType_OperatingPanelExteriorView, Q4_UnitType_OperatingPanelExteriorView)
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 3", linkedGroupObj_Q4_UnitType_OperatingPanelExteriorView, Q4_UnitType_OperatingPanelExteriorView)
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View) - 1", linkedGroupObj_Q4_UnitType_OperatingPanelExteriorView, Q4_UnitType_OperatingPanelExteriorView)
            End If
            ' Captures the answer of whichever candidate matched first, local or parent.
            If (Not Q4_UnitType_OperatingPanelExteriorView Is Nothing) Then
                QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Type, lock answer, then panel answer. Each step reads only oWindow, not fields set by an
        ''' earlier step.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Captures only the 'Lock Type' answer; no product type or series ID is read.
    ''' </summary>
    Private Class WindowInfo_WNPV424
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        Public QV2_Hardware_LockTypeAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Only this window's 'Hardware' group is stored in Group1_Hardware, even when the
            ' question is later found through the parent.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_Hardware_LockType As QuestionGroup = Nothing
                ' Runs when the window has a parent and the local lookup produced no question.
                If Q2_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", linkedGroupObj_Q2_Hardware_LockType, Q2_Hardware_LockType)
            End If
            If (Not Q2_Hardware_LockType Is Nothing) Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' A single initializer fills all three question fields.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Same content as WindowInfo_WNPV410: the series ID and the frame-vintage answer.
    ''' </summary>
    Private Class WindowInfo_WNPV414
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaFrameVintage As Question
        Public QV2_Frame_LumaFrameVintageAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Looks in this window's 'Frame' group first; the parent is searched only if this
            ' yields no question.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group1_Frame Is Nothing) Then
                Q2_Frame_LumaFrameVintage = Group1_Frame.Questions("Luma Frame Vintage")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_Frame_LumaFrameVintage As QuestionGroup = Nothing
                ' The parent lookup uses the same group and question names as the local one.
                If Q2_Frame_LumaFrameVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", linkedGroupObj_Q2_Frame_LumaFrameVintage, Q2_Frame_LumaFrameVintage)
            End If
            If (Not Q2_Frame_LumaFrameVintage Is Nothing) Then
                QV2_Frame_LumaFrameVintageAnswer = Q2_Frame_LumaFrameVintage.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' The series ID is copied before the question lookup; the two are independent.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Stores the base product type as text, rather than as the typed value the other snapshots
    ''' keep.
    ''' </summary>
    Private Class WindowInfo_WNPV415
        Public oWindow As AWindow
        ''' <summary>
        ''' Nothing when the window is Nothing. Otherwise it holds the ToString form of
        ''' BaseProductType, so any comparison against it is a string comparison.
        ''' </summary>
        Public sBasePType As String
        ''' <summary>
        ''' Starts True, while CF_AcI873CMTO starts False. This type's own methods change neither.
        ''' </summary>
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The conversion happens once; the stored string does not follow later changes to the
            ' product type.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot over an AGrilleApp rather than a window. It copies the app's GAI value into iGAI.
    ''' </summary>
    Private Class GrilleAppInfo_WNPV418
        Public ga As AGrilleApp
        ''' <summary>
        ''' Stays 0 when the grille app is Nothing.
        ''' </summary>
        Public iGAI As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' Same early-return guard as the window snapshots, applied to the grille app.
            If (ga Is Nothing) Then
                Return
            End If
            iGAI = ga.GAI
        End Sub

        ''' <summary>
        ''' The grille app must be stored before InitOtherFields runs, because that method reads the
        ''' field.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            Me.InitOtherFields()
        End Sub

    End Class

    Private Partial Class WindowInfo_WNPV380
        ''' <summary>
        ''' Window for this snapshot. InitOtherFields and InitQuestions1 both return early when it
        ''' is Nothing, leaving the other fields at their defaults.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Writes iBasePType from the window's BaseProductType. It is skipped, leaving the default,
        ''' when the window is Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' The six-name operating-panel search: this window's 'Unit Type' group first, then the
        ''' parent window, with the first match taken in both places.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View)")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 1")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 2")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View) - 3")
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Interior View) - 1")
            End If
            ' A parent is consulted only while the question is still Nothing after the local
            ' chain.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View)", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 2", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View) - 3", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Interior View) - 1", linkedGroupObj_Q2_UnitType_OperatingPanelExteriorView, Q2_UnitType_OperatingPanelExteriorView)
            End If
            ' With no match anywhere, the answer field remains Nothing.
            If (Not Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

            End If

        End Sub

    End Class
End Class
