' Builds small per-window snapshot classes inside the bill-of-materials script, each created from
' one WeltaRia.AWindow. A constructor stores the window and then runs init steps. InitOtherFields
' copies scalar window properties such as SeriesID, and in one class BaseProductType. Each
' InitQuestionsN looks up named questions inside a named question group; any question still
' missing is searched for on the parent window, and the current answer's backend name is cached in
' a matching QV string field. The init methods return at once when the window is Nothing, so the
' fields keep their defaults: Nothing for references and strings, 0 for the IDs.
Imports System
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
Imports WeltaRia
Imports WeltaRia.Internal
Imports WeltaRia.Internal.PartsKey
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPE521

        'from attribute map
        Public iBasePType As WeltaRia.ProductTypes = 0

        'from question constraint map
        '(none)

        'from question map

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Without a window there is nothing to query, so the group, question and answer fields
            ' all keep their Nothing defaults.
            If (oWindow Is Nothing) Then Exit Sub
            ' The group is looked up by its display name; if the lookup yields Nothing, the local
            ' question lookup below is skipped and only the parent fallback can fill the question.
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If (Group1_Hardware IsNot Nothing) Then
                ' A question found here is preferred, because the parent search below runs only
                ' for fields that are still Nothing.
                Q2_Hardware_SecurityBar = Group1_Hardware.Questions.Item("Security Bar")
            End If
            ' Fallback to the parent window. It is skipped entirely when there is no parent, and
            ' in that case a question missing locally stays Nothing.
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_SecurityBar Is Nothing) Then
                    ' The same group and question names are passed to the parent's FindQuestion,
                    ' along with the question field for it to fill. oQuestionGroup is a local that
                    ' is not read afterwards.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", oQuestionGroup, Q2_Hardware_SecurityBar)
                End If
            End If
            ' Caches the current answer's backend name once. If the question was found neither
            ' locally nor on the parent, the string stays Nothing, and callers must allow for
            ' that.
            If (Q2_Hardware_SecurityBar IsNot Nothing) Then QV2_Hardware_SecurityBarAnswer = Q2_Hardware_SecurityBar.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Uses the same local-then-parent lookup as InitQuestions1, here for the Operating Panel
        ''' (Exterior View) question of the Unit Type group. The two methods write disjoint fields,
        ''' so their relative order does not change the result.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If (Group3_UnitType IsNot Nothing) Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q4_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQuestionGroup, Q4_UnitType_OperatingPanelExteriorView)
                End If
            End If
            ' The answer is read only when the question resolved, which avoids calling a member on
            ' Nothing.
            If (Q4_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The window must be assigned before the init calls because each of them reads it. Nothing
        ''' in this class refreshes the cached answers after New returns, so they reflect the window
        ''' as it was at construction.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class

    ''' <summary>
    ''' Holds the window plus one flag pair for P521IAc. The constructor only stores the window, so
    ''' both flags keep their declared starting values until something assigns them.
    ''' </summary>
    Private Class WindowInfo_WNPE523
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public CFNotSet_P521IAc As Boolean = True
        ''' <summary>
        ''' Starts False by Boolean default and is paired with CFNotSet_P521IAc, which starts True.
        ''' A False here therefore means nothing on its own while the NotSet flag is still True.
        ''' </summary>
        Public CF_P521IAc As Boolean

        'from question constraint map
        '(none)

        'from question map
        '(none)

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub


    End Class

    ''' <summary>
    ''' Same shape as WindowInfo_WNPE523 but a separate type with its own P521IAc flag pair, so the
    ''' two never share flag state.
    ''' </summary>
    Private Class WindowInfo_WNPE522
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public CFNotSet_P521IAc As Boolean = True
        Public CF_P521IAc As Boolean

        'from question constraint map
        '(none)

        'from question map
        '(none)

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub


    End Class

    ''' <summary>
    ''' Flag-pair holder for P66IAc. No lookups run, so even a Nothing window is stored without any
    ''' effect on the flags.
    ''' </summary>
    Private Class WindowInfo_WNPE524
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public CFNotSet_P66IAc As Boolean = True
        Public CF_P66IAc As Boolean

        'from question constraint map
        '(none)

        'from question map
        '(none)

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub


    End Class

    ''' <summary>
    ''' Captures only the window's series ID, which is 0 when the window is Nothing because
    ''' InitOtherFields returns before reading SeriesID.
    ''' </summary>
    Private Class WindowInfo_WNPE520
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public iSeriesID As Integer

        'from question constraint map
        '(none)

        'from question map
        '(none)

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            ' The integer is copied, so a later change to the window's SeriesID does not alter
            ' this field.
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' oWindow must be set before InitOtherFields runs, since that method reads the field. With
        ''' the two lines swapped, iSeriesID would always stay 0.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub


    End Class

    ''' <summary>
    ''' Another flag-pair holder, here for P396IAc. WindowInfo_WNPE517 and WindowInfo_WNPE518
    ''' declare the same pair next to their Lock Type lookup.
    ''' </summary>
    Private Class WindowInfo_WNPE525
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public CFNotSet_P396IAc As Boolean = True
        Public CF_P396IAc As Boolean

        'from question constraint map
        '(none)

        'from question map
        '(none)

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub


    End Class

    ''' <summary>
    ''' Behaves exactly like WindowInfo_WNPE520, but each type keeps its own iSeriesID.
    ''' </summary>
    Private Class WindowInfo_WNPE469
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public iSeriesID As Integer

        'from question constraint map
        '(none)

        'from question map
        '(none)

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub


    End Class

    ''' <summary>
    ''' Series-ID-only snapshot; the ID is copied once at construction.
    ''' </summary>
    Private Class WindowInfo_WNPE474
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public iSeriesID As Integer

        'from question constraint map
        '(none)

        'from question map
        '(none)

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub


    End Class

    ''' <summary>
    ''' Same series-ID capture as WindowInfo_WNPE474, with a Nothing window giving 0.
    ''' </summary>
    Private Class WindowInfo_WNPE468
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public iSeriesID As Integer

        'from question constraint map
        '(none)

        'from question map
        '(none)

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub


    End Class

    ''' <summary>
    ''' Combines the series ID with the Operating Panel (Exterior View) answer from the Unit Type
    ''' group.
    ''' </summary>
    Private Class WindowInfo_WNPE516
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public iSeriesID As Integer

        'from question constraint map
        '(none)

        'from question map
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Independent of the question fields, so it can run before or after InitQuestions1.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Fills the group, then the question, then the answer. Each later field depends on the
        ''' earlier one or on the parent fallback.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If (Group1_UnitType IsNot Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' Only a still-missing question is sought on the parent. For example, if this
                ' window has no Unit Type group but the parent does, Group1_UnitType stays Nothing
                ' while the question field can still be filled from the parent.
                If (Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQuestionGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            ' A question from either source supplies its backend answer name; if none was found,
            ' the answer stays Nothing.
            If (Q2_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Both init steps need oWindow assigned first. They write disjoint fields, so either order
        ''' gives the same object.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class

    ''' <summary>
    ''' Holds the series ID, a P396IAc flag pair and the Hardware / Lock Type answer. Neither init
    ''' method touches the flags.
    ''' </summary>
    Private Class WindowInfo_WNPE517
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts True, and nothing in this class changes it or CF_P396IAc.
        ''' </summary>
        Public CFNotSet_P396IAc As Boolean = True
        Public CF_P396IAc As Boolean

        'from question constraint map
        '(none)

        'from question map
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_LockType As WeltaRia.Question
        Public QV2_Hardware_LockTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Resolves Hardware / Lock Type, preferring the window's own group over the parent's
        ''' FindQuestion.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If (Group1_Hardware IsNot Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions.Item("Lock Type")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_LockType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q2_Hardware_LockType)
                End If
            End If
            If (Q2_Hardware_LockType IsNot Nothing) Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Series ID and Lock Type are filled independently; a Nothing window leaves iSeriesID at 0
        ''' and the answer at Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class

    ''' <summary>
    ''' Has the same members and logic as WindowInfo_WNPE517 but is a separate type, so each
    ''' instance holds its own state.
    ''' </summary>
    Private Class WindowInfo_WNPE518
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public iSeriesID As Integer
        Public CFNotSet_P396IAc As Boolean = True
        Public CF_P396IAc As Boolean

        'from question constraint map
        '(none)

        'from question map
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_LockType As WeltaRia.Question
        Public QV2_Hardware_LockTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If (Group1_Hardware IsNot Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions.Item("Lock Type")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_LockType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q2_Hardware_LockType)
                End If
            End If
            ' The backend name is cached only when Lock Type resolved somewhere.
            If (Q2_Hardware_LockType IsNot Nothing) Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class

    ''' <summary>
    ''' Gathers four answers across the Hardware and Unit Type groups. It has no attribute fields,
    ''' so there is no InitOtherFields step.
    ''' </summary>
    Private Class WindowInfo_WNPE508
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        '(none)

        'from question constraint map
        '(none)

        'from question map
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_LockType As WeltaRia.Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String
        Public Q6_UnitType_ShowAdditionalOptionsInternalOnly As WeltaRia.Question
        Public QV6_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If (Group1_Hardware IsNot Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions.Item("Lock Type")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_LockType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q2_Hardware_LockType)
                End If
            End If
            ' A Nothing answer here means Lock Type was found neither in this window's Hardware
            ' group nor through the parent.
            If (Q2_Hardware_LockType IsNot Nothing) Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves three Unit Type questions from a single group lookup. Each missing one is
        ''' sought on the parent separately, so one object can mix locally found and parent-found
        ''' questions.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If (Group3_UnitType IsNot Nothing) Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
                Q5_UnitType_UnitType = Group3_UnitType.Questions.Item("Unit Type")
                ' The key has two spaces before the parenthesis, and the parent search below uses
                ' the same text. Changing the spacing in only one place would make the two lookups
                ' disagree.
                Q6_UnitType_ShowAdditionalOptionsInternalOnly = Group3_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                ' This oQuestionGroup is handed to all three FindQuestion calls and is not read
                ' afterwards.
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q4_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQuestionGroup, Q4_UnitType_OperatingPanelExteriorView)
                End If
                ' Checked separately from the Operating Panel question, so finding one locally
                ' does not stop the parent search for another.
                If (Q5_UnitType_UnitType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q5_UnitType_UnitType)
                End If
                If (Q6_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oQuestionGroup, Q6_UnitType_ShowAdditionalOptionsInternalOnly)
                End If
            End If
            If (Q4_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            If (Q5_UnitType_UnitType IsNot Nothing) Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            ' Each answer is cached on its own null check. For example, with only Unit Type
            ' resolved, QV5 is set while QV4 and QV6 stay Nothing.
            If (Q6_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing) Then QV6_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q6_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The two question steps are independent; both return immediately when the window is
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class

    ''' <summary>
    ''' Widest snapshot in this set: the series ID, the base product type and six answers from the
    ''' Hardware, Unit Type and Screen groups.
    ''' </summary>
    Private Class WindowInfo_WNPE509
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public iSeriesID As Integer

        'from question constraint map
        Public iBasePType As WeltaRia.ProductTypes = 0

        'from question map
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_KeyedOption As WeltaRia.Question
        Public QV2_Hardware_KeyedOptionAnswer As String
        Public Q3_Hardware_LockType As WeltaRia.Question
        Public QV3_Hardware_LockTypeAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV5_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group6_Screen As WeltaRia.QuestionGroup
        Public Q7_Screen_ScreenSide As WeltaRia.Question
        Public QV7_Screen_ScreenSideAnswer As String
        Public Q8_Screen_LumaPanelSetup As WeltaRia.Question
        Public QV8_Screen_LumaPanelSetupAnswer As String
        Public Q9_Screen_2Plus2PanelSetup As WeltaRia.Question
        Public QV9_Screen_2Plus2PanelSetupAnswer As String

        ''' <summary>
        ''' Fills the two scalar fields; neither depends on any question lookup.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
            ' iBasePType keeps its declared 0 when the window is Nothing and is otherwise
            ' overwritten with the window's BaseProductType.
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Keyed Option and Lock Type come from one Hardware group lookup; each one still missing
        ''' is searched for on the parent on its own.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If (Group1_Hardware IsNot Nothing) Then
                Q2_Hardware_KeyedOption = Group1_Hardware.Questions.Item("Keyed Option")
                Q3_Hardware_LockType = Group1_Hardware.Questions.Item("Lock Type")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_KeyedOption Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", oQuestionGroup, Q2_Hardware_KeyedOption)
                End If
                If (Q3_Hardware_LockType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q3_Hardware_LockType)
                End If
            End If
            If (Q2_Hardware_KeyedOption IsNot Nothing) Then QV2_Hardware_KeyedOptionAnswer = Q2_Hardware_KeyedOption.CurrentAnswerBackendName
            ' Lock Type is cached independently of Keyed Option, so either one may be Nothing
            ' while the other is set.
            If (Q3_Hardware_LockType IsNot Nothing) Then QV3_Hardware_LockTypeAnswer = Q3_Hardware_LockType.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If (Group4_UnitType IsNot Nothing) Then
                Q5_UnitType_OperatingPanelExteriorView = Group4_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q5_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQuestionGroup, Q5_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If (Q5_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV5_UnitType_OperatingPanelExteriorViewAnswer = Q5_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Three Screen questions share one group lookup. For example, if this window's Screen
        ''' group has Screen Side but not Luma Panel Setup, only Luma Panel Setup is sought on the
        ''' parent, and 2Plus2 Panel Setup likewise if it is absent.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then Exit Sub
            Group6_Screen = oWindow.QuestionGroups.Item("Screen")
            If (Group6_Screen IsNot Nothing) Then
                Q7_Screen_ScreenSide = Group6_Screen.Questions.Item("Screen Side")
                Q8_Screen_LumaPanelSetup = Group6_Screen.Questions.Item("Luma Panel Setup")
                Q9_Screen_2Plus2PanelSetup = Group6_Screen.Questions.Item("2Plus2 Panel Setup")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q7_Screen_ScreenSide Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", oQuestionGroup, Q7_Screen_ScreenSide)
                End If
                If (Q8_Screen_LumaPanelSetup Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Luma Panel Setup", oQuestionGroup, Q8_Screen_LumaPanelSetup)
                End If
                If (Q9_Screen_2Plus2PanelSetup Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Screen", "2Plus2 Panel Setup", oQuestionGroup, Q9_Screen_2Plus2PanelSetup)
                End If
            End If
            If (Q7_Screen_ScreenSide IsNot Nothing) Then QV7_Screen_ScreenSideAnswer = Q7_Screen_ScreenSide.CurrentAnswerBackendName
            If (Q8_Screen_LumaPanelSetup IsNot Nothing) Then QV8_Screen_LumaPanelSetupAnswer = Q8_Screen_LumaPanelSetup.CurrentAnswerBackendName
            ' Each Screen answer is a snapshot taken here; questions that were not found leave
            ' their strings at Nothing.
            If (Q9_Screen_2Plus2PanelSetup IsNot Nothing) Then QV9_Screen_2Plus2PanelSetupAnswer = Q9_Screen_2Plus2PanelSetup.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Runs the four init steps in a fixed order. They write disjoint fields, so the order
        ''' changes nothing, but every one depends on oWindow being set on the line before.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub


    End Class

    ''' <summary>
    ''' Holds only the Lock Type and Operating Panel answers, using the same two-step lookup as
    ''' WindowInfo_WNPE511.
    ''' </summary>
    Private Class WindowInfo_WNPE510
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        '(none)

        'from question constraint map
        '(none)

        'from question map
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_LockType As WeltaRia.Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If (Group1_Hardware IsNot Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions.Item("Lock Type")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_LockType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q2_Hardware_LockType)
                End If
            End If
            ' Stays Nothing when the window has no Hardware group and no parent.
            If (Q2_Hardware_LockType IsNot Nothing) Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If (Group3_UnitType IsNot Nothing) Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q4_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQuestionGroup, Q4_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If (Q4_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Each question step handles a Nothing window, a missing group or a missing parent on its
        ''' own.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class

    ''' <summary>
    ''' Member for member the same as WindowInfo_WNPE510, as a separate type.
    ''' </summary>
    Private Class WindowInfo_WNPE511
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        '(none)

        'from question constraint map
        '(none)

        'from question map
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_LockType As WeltaRia.Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If (Group1_Hardware IsNot Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions.Item("Lock Type")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_LockType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q2_Hardware_LockType)
                End If
            End If
            If (Q2_Hardware_LockType IsNot Nothing) Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If (Group3_UnitType IsNot Nothing) Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q4_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQuestionGroup, Q4_UnitType_OperatingPanelExteriorView)
                End If
            End If
            ' The Operating Panel answer is cached only when the question resolved locally or on
            ' the parent.
            If (Q4_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class

    ''' <summary>
    ''' Series-ID-only snapshot like WindowInfo_WNPE520; a Nothing window leaves the ID at 0.
    ''' </summary>
    Private Class WindowInfo_WNPE400
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        Public iSeriesID As Integer

        'from question constraint map
        '(none)

        'from question map
        '(none)

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub


    End Class

    Partial Private Class WindowInfo_WNPE499
        ''' <summary>
        ''' Window reference read by InitQuestions1, which returns at once if it is Nothing.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow

        'from attribute map
        '(none)

        'from question constraint map
        '(none)

        'from question map
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String
        Public Q6_UnitType_ShowAdditionalOptionsInternalOnly As WeltaRia.Question
        Public QV6_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group3_Hardware As WeltaRia.QuestionGroup
        Public Q4_Hardware_LockType As WeltaRia.Question
        Public QV4_Hardware_LockTypeAnswer As String

        ''' <summary>
        ''' Resolves Operating Panel, Unit Type and Show Additional Options from the Unit Type
        ''' group, falling back to the parent window question by question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If (Group1_UnitType IsNot Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
                Q5_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
                ' Same double-space key as used in WindowInfo_WNPE508; it has to match the text
                ' given to FindQuestion below.
                Q6_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If (Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQuestionGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
                If (Q5_UnitType_UnitType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q5_UnitType_UnitType)
                End If
                If (Q6_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oQuestionGroup, Q6_UnitType_ShowAdditionalOptionsInternalOnly)
                End If
            End If
            ' Each answer is cached only when its question was found. For example, if only Unit
            ' Type resolved, QV5 holds its backend name while QV2 and QV6 stay Nothing.
            If (Q2_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            If (Q5_UnitType_UnitType IsNot Nothing) Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            If (Q6_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing) Then QV6_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q6_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
        End Sub


    End Class


End Class
