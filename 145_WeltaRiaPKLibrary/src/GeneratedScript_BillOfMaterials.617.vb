' Builds small per-window snapshot objects for the bill-of-materials script. Each nested class
' takes a window (or a grille app), finds a fixed set of named questions and copies their current
' backend answer names into string fields. Every question Init method follows the same path. It
' looks up the named question group on the window, then the question inside that group, then asks
' the parent window's FindQuestion for any question still missing, and finally reads the answers.
' Constructors store the window before running the Init methods in a fixed order, because every
' Init method reads that stored reference. Answers are read once at construction, so the strings
' reflect the window's state at that moment.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports ZALDETIA.DataAccessInterface
Imports prr = WeltaRia.PKLibrary.PartRevisionRestrictions

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE206

        ''' <summary>
        ''' Fills the Required Panels fields for the interior-row center panel. The window's own
        ''' group is tried first, and the parent is asked only if that left the question unset, so a
        ''' question on the window itself wins over one with the same names on the parent.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            ' With no window there is nothing to search: the fields keep their default of Nothing
            ' and the constructor still completes without error.
            If oWindow Is Nothing Then Exit Sub

            ' Group4_RequiredPanels records only the group found on this window. It is not updated
            ' when the question later comes from the parent, so it can be Nothing while Q5 is set.
            Group4_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If Group4_RequiredPanels IsNot Nothing Then
                Q5_RequiredPanels_CenterPanelInteriorRow = Group4_RequiredPanels.Questions("Center Panel (Interior Row)")
            End If

            ' For a window without a parent the fallback is skipped, and a question missing
            ' locally stays Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                ' Q5 is handed to FindQuestion and tested again below, so in this branch the
                ' parent search is what can fill it. The group and question names must match the
                ' ones used for the local lookup above, or the two paths would reach different
                ' questions.
                If Q5_RequiredPanels_CenterPanelInteriorRow Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Required Panels", "Center Panel (Interior Row)", tempQuestionGroup, Q5_RequiredPanels_CenterPanelInteriorRow)
            End If

            ' The backend name is copied once here. If the answer on the window changes later,
            ' this string does not follow it. If Q5 was never found, the answer field stays
            ' Nothing.
            If Q5_RequiredPanels_CenterPanelInteriorRow IsNot Nothing Then QV5_RequiredPanels_CenterPanelInteriorRowAnswer = Q5_RequiredPanels_CenterPanelInteriorRow.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Stores the window before any Init call, since each one reads oWindow and returns early
        ''' when it is Nothing. InitOtherFields, InitQuestions1 and InitQuestions2 then run in that
        ''' order.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of the Unit Type questions plus the exterior-row center-left panel question for one
    ''' window. Each Q field holds a question object, and the QV field with the same number holds
    ''' the backend name of its answer read at construction. A QV field stays Nothing when its
    ''' question was found neither on the window nor through the parent.
    ''' </summary>
    Private Class WindowInfo_WNAE196
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group4_RequiredPanels As QuestionGroup
        Public Q5_RequiredPanels_CenterLeftPanelExteriorRow As Question
        Public QV5_RequiredPanels_CenterLeftPanelExteriorRowAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' An early exit leaves all six question and answer fields at Nothing, which callers
            ' see the same way as questions that do not exist.
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                ' This key has two spaces before the parenthesis. It is repeated in the
                ' FindQuestion call below, and both copies must stay identical to reach the same
                ' question.
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' One tempQuestionGroup is shared by both FindQuestion calls in this method.
                ' Group1_UnitType is never set from it, so that field only ever reflects the
                ' window's own group.
                Dim tempQuestionGroup As QuestionGroup = Nothing

                ' Example: the window's Unit Type group holds Unit Type but not the Show
                ' Additional Options question. Then Q2 comes from the window, this call is
                ' skipped, and only the next call searches the parent. If the parent lacks it too,
                ' Q3 and QV3 stay Nothing.
                If Q2_UnitType_UnitType Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tempQuestionGroup, Q2_UnitType_UnitType)
                If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", tempQuestionGroup, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
            End If

            ' Both answers are read after all lookups, so a question found on the parent
            ' contributes its answer the same way as one found locally.
            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' This method repeats the lookup pattern for a separate group. A missing Unit Type
            ' group therefore does not stop the Required Panels question from being found.
            Group4_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If Group4_RequiredPanels IsNot Nothing Then
                Q5_RequiredPanels_CenterLeftPanelExteriorRow = Group4_RequiredPanels.Questions("Center Left Panel (Exterior Row)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q5_RequiredPanels_CenterLeftPanelExteriorRow Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Required Panels", "Center Left Panel (Exterior Row)", tempQuestionGroup, Q5_RequiredPanels_CenterLeftPanelExteriorRow)
            End If

            If Q5_RequiredPanels_CenterLeftPanelExteriorRow IsNot Nothing Then QV5_RequiredPanels_CenterLeftPanelExteriorRowAnswer = Q5_RequiredPanels_CenterLeftPanelExteriorRow.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' InitQuestions1 and InitQuestions2 read none of each other's fields. Their order matters
        ''' only in that both need oWindow stored first.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Same layout as WNAE196, except that the panel question is the exterior-row center panel. The
    ''' lookup and snapshot steps otherwise match step for step.
    ''' </summary>
    Private Class WindowInfo_WNAE195
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group4_RequiredPanels As QuestionGroup
        ''' <summary>
        ''' The number prefixes form one sequence across the class (Group1, Q2, Q3, Group4, Q5). The
        ''' QV field that shares a question's number holds that question's answer.
        ''' </summary>
        Public Q5_RequiredPanels_CenterPanelExteriorRow As Question
        Public QV5_RequiredPanels_CenterPanelExteriorRowAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q2_UnitType_UnitType Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tempQuestionGroup, Q2_UnitType_UnitType)
                If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", tempQuestionGroup, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
            End If

            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' Required Panels is looked up again here rather than reused from InitQuestions1,
            ' because this class reads it only in this method.
            Group4_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If Group4_RequiredPanels IsNot Nothing Then
                Q5_RequiredPanels_CenterPanelExteriorRow = Group4_RequiredPanels.Questions("Center Panel (Exterior Row)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                ' The names passed to the parent match the local keys exactly. The parent is
                ' therefore searched under the same group and question as the window.
                If Q5_RequiredPanels_CenterPanelExteriorRow Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Required Panels", "Center Panel (Exterior Row)", tempQuestionGroup, Q5_RequiredPanels_CenterPanelExteriorRow)
            End If

            ' The answer is taken from whichever source supplied Q5, the window or its parent.
            If Q5_RequiredPanels_CenterPanelExteriorRow IsNot Nothing Then QV5_RequiredPanels_CenterPanelExteriorRowAnswer = Q5_RequiredPanels_CenterPanelExteriorRow.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot class for the exterior-row center-right panel, alongside the same two Unit Type
    ''' questions as the other panel classes.
    ''' </summary>
    Private Class WindowInfo_WNAE197
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group4_RequiredPanels As QuestionGroup
        Public Q5_RequiredPanels_CenterRightPanelExteriorRow As Question
        Public QV5_RequiredPanels_CenterRightPanelExteriorRowAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q2_UnitType_UnitType Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tempQuestionGroup, Q2_UnitType_UnitType)
                If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", tempQuestionGroup, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
            End If

            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If Group4_RequiredPanels IsNot Nothing Then
                ' The panel key is the only part of this method that differs from its siblings.
                ' Renaming it here requires the same change in the FindQuestion call below.
                Q5_RequiredPanels_CenterRightPanelExteriorRow = Group4_RequiredPanels.Questions("Center Right Panel (Exterior Row)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q5_RequiredPanels_CenterRightPanelExteriorRow Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Required Panels", "Center Right Panel (Exterior Row)", tempQuestionGroup, Q5_RequiredPanels_CenterRightPanelExteriorRow)
            End If

            If Q5_RequiredPanels_CenterRightPanelExteriorRow IsNot Nothing Then QV5_RequiredPanels_CenterRightPanelExteriorRowAnswer = Q5_RequiredPanels_CenterRightPanelExteriorRow.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window reference is kept in the public oWindow field, so holders of this object
            ' can still reach the live window after the snapshot strings are taken.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot class for the exterior-row left panel, with the shared Unit Type questions.
    ''' </summary>
    Private Class WindowInfo_WNAE193
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group4_RequiredPanels As QuestionGroup
        Public Q5_RequiredPanels_LeftPanelExteriorRow As Question
        Public QV5_RequiredPanels_LeftPanelExteriorRowAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' Nothing is looked up when no window was given. The constructor accepts Nothing, and
            ' the object then just carries empty fields.
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q2_UnitType_UnitType Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tempQuestionGroup, Q2_UnitType_UnitType)
                If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", tempQuestionGroup, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
            End If

            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If Group4_RequiredPanels IsNot Nothing Then
                ' A missing Required Panels group skips this assignment, leaving Q5 Nothing so
                ' that the parent fallback below is tried.
                Q5_RequiredPanels_LeftPanelExteriorRow = Group4_RequiredPanels.Questions("Left Panel (Exterior Row)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q5_RequiredPanels_LeftPanelExteriorRow Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Required Panels", "Left Panel (Exterior Row)", tempQuestionGroup, Q5_RequiredPanels_LeftPanelExteriorRow)
            End If

            If Q5_RequiredPanels_LeftPanelExteriorRow IsNot Nothing Then QV5_RequiredPanels_LeftPanelExteriorRowAnswer = Q5_RequiredPanels_LeftPanelExteriorRow.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot class for the exterior-row right panel, with the shared Unit Type questions.
    ''' </summary>
    Private Class WindowInfo_WNAE194
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group4_RequiredPanels As QuestionGroup
        Public Q5_RequiredPanels_RightPanelExteriorRow As Question
        Public QV5_RequiredPanels_RightPanelExteriorRowAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q2_UnitType_UnitType Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tempQuestionGroup, Q2_UnitType_UnitType)
                ' This parent lookup runs only when the window's own group did not supply the
                ' question. A parent never overrides a local question.
                If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", tempQuestionGroup, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
            End If

            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If Group4_RequiredPanels IsNot Nothing Then
                Q5_RequiredPanels_RightPanelExteriorRow = Group4_RequiredPanels.Questions("Right Panel (Exterior Row)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q5_RequiredPanels_RightPanelExteriorRow Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Required Panels", "Right Panel (Exterior Row)", tempQuestionGroup, Q5_RequiredPanels_RightPanelExteriorRow)
            End If

            ' Reads CurrentAnswerBackendName rather than any display text, so the stored value is
            ' the backend name of the answer.
            If Q5_RequiredPanels_RightPanelExteriorRow IsNot Nothing Then QV5_RequiredPanels_RightPanelExteriorRowAnswer = Q5_RequiredPanels_RightPanelExteriorRow.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Holds only the Unit Type question, so a single Init method is enough, and the constructor
    ''' runs just InitQuestions1.
    ''' </summary>
    Private Class WindowInfo_WNAE198
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                ' With one question there is one fallback call. tempQuestionGroup is still passed
                ' because FindQuestion takes a group argument.
                If Q2_UnitType_UnitType Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tempQuestionGroup, Q2_UnitType_UnitType)
            End If

            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Adds the window's series ID to a single Glass question, Glazing Method. InitOtherFields
    ''' copies plain values, and InitQuestions1 resolves the question.
    ''' </summary>
    Private Class WindowInfo_WNAE173
        Public oWindow As AWindow
        ''' <summary>
        ''' Holds 0 when the object was built without a window, because InitOtherFields exits before
        ''' the copy.
        ''' </summary>
        Public iSeriesID As Integer
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' SeriesID is copied as an Integer at construction. A later change to the window's
            ' series is not seen through this field.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                ' The group name Glass is passed again here, because the parent is searched by
                ' group and question names, not by the group object found locally.
                If Q2_Glass_GlazingMethod Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tempQuestionGroup, Q2_Glass_GlazingMethod)
            End If

            If Q2_Glass_GlazingMethod IsNot Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs first. It reads only oWindow, so swapping it with
            ' InitQuestions1 would not change any field.
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Same fields and steps as WNAE173: the series ID plus the Glazing Method question.
    ''' </summary>
    Private Class WindowInfo_WNAE172
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q2_Glass_GlazingMethod Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tempQuestionGroup, Q2_Glass_GlazingMethod)
            End If

            ' If neither the window nor its parent has Glazing Method, this answer stays Nothing
            ' while iSeriesID can still be set.
            If Q2_Glass_GlazingMethod IsNot Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of three Glass questions for one window, plus two CF flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNAE186
        Public oWindow As AWindow
        ''' <summary>
        ''' Each CF value is paired with a CFNotSet flag. The flags start True and the values start
        ''' False, and that is their state when the constructor returns.
        ''' </summary>
        Public CFNotSet_A176I755Cgto As Boolean = True
        Public CF_A176I755Cgto As Boolean
        Public CFNotSet_A176I755Cmto As Boolean = True
        Public CF_A176I755Cmto As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlassType As Question
        Public QV2_Glass_GlassTypeAnswer As String
        Public Q3_Glass_InteriorPanelGlassType As Question
        Public QV3_Glass_InteriorPanelGlassTypeAnswer As String
        Public Q4_Glass_GlazingMethod As Question
        Public QV4_Glass_GlazingMethodAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                ' The three questions are read from the same Glass group. If the group is missing
                ' on the window, all three fall through to the parent lookups below.
                Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                Q3_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
                Q4_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q2_Glass_GlassType Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", tempQuestionGroup, Q2_Glass_GlassType)
                If Q3_Glass_InteriorPanelGlassType Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", tempQuestionGroup, Q3_Glass_InteriorPanelGlassType)
                ' Each missing question gets its own parent call, so the parent can supply any
                ' subset of the three while the window supplies the rest.
                If Q4_Glass_GlazingMethod Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tempQuestionGroup, Q4_Glass_GlazingMethod)
            End If

            If Q2_Glass_GlassType IsNot Nothing Then QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
            If Q3_Glass_InteriorPanelGlassType IsNot Nothing Then QV3_Glass_InteriorPanelGlassTypeAnswer = Q3_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            If Q4_Glass_GlazingMethod IsNot Nothing Then QV4_Glass_GlazingMethodAnswer = Q4_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Only InitQuestions1 runs, so the CF fields keep their initial values after
            ' construction.
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Wraps one grille application and copies its GAI value into iGAI at construction. A Nothing
    ''' grille app leaves iGAI at 0, the same value a real GAI of 0 would give, so 0 alone does not
    ''' show which case applied.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE186
        Public ga As AGrilleApp
        Public iGAI As Integer


        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub

            ' GAI is read once. A later change on the grille app is not reflected in iGAI.
            iGAI = ga.GAI

        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            ' ga is assigned before InitOtherFields, which returns early when it is Nothing.
            InitOtherFields()
        End Sub

    End Class

    Partial Private Class WindowInfo_WNAE188
        ''' <summary>
        ''' Glass question snapshot similar to WNAE186. Here the CF fields have no CFNotSet partners
        ''' and start False.
        ''' </summary>
        Public oWindow As AWindow
        Public CF_A178I755Cgto As Boolean
        Public CF_A178I755Cmto As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlassType As Question
        Public QV2_Glass_GlassTypeAnswer As String
        ''' <summary>
        ''' The numbering differs from WNAE186: here Q3 is Glazing Method and Q4 is Interior Panel
        ''' Glass Type, the reverse of that class. Code moving between the two must match fields by
        ''' name, not by number.
        ''' </summary>
        Public Q3_Glass_GlazingMethod As Question
        Public QV3_Glass_GlazingMethodAnswer As String
        Public Q4_Glass_InteriorPanelGlassType As Question
        Public QV4_Glass_InteriorPanelGlassTypeAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Uses the same lookup order as the other classes: window group first, then the parent
            ' for each question still unset.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                Q3_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                Q4_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim tempQuestionGroup As QuestionGroup = Nothing

                If Q2_Glass_GlassType Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", tempQuestionGroup, Q2_Glass_GlassType)
                If Q3_Glass_GlazingMethod Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tempQuestionGroup, Q3_Glass_GlazingMethod)
                ' The parent is asked for Interior Panel Glass Type only if the window's Glass
                ' group lacked it or the group itself was missing.
                If Q4_Glass_InteriorPanelGlassType Is Nothing Then _
                        oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", tempQuestionGroup, Q4_Glass_InteriorPanelGlassType)
            End If

            ' All three answers are copied after the lookups finish. Each stays Nothing
            ' independently when its own question was not found.
            If Q2_Glass_GlassType IsNot Nothing Then QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
            If Q3_Glass_GlazingMethod IsNot Nothing Then QV3_Glass_GlazingMethodAnswer = Q3_Glass_GlazingMethod.CurrentAnswerBackendName
            If Q4_Glass_InteriorPanelGlassType IsNot Nothing Then QV4_Glass_InteriorPanelGlassTypeAnswer = Q4_Glass_InteriorPanelGlassType.CurrentAnswerBackendName

        End Sub

    End Class

End Class
