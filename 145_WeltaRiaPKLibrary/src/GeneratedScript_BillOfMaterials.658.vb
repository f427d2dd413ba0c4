' Builds small snapshot objects nested in GeneratedScript_BillOfMaterials, each taking an AWindow
' and copying, once at construction, the few window values one rule needs. A constructor stores
' the window, then runs its init routines. These copy scalar properties such as SeriesID,
' BaseProductType or Shape, and resolve named questions by group name and question name, falling
' back to the parent window when the window itself lacks the question. Each resolved question's
' current answer backend name is cached as a string. No snapshot refreshes itself or shares state
' with another, and with a Nothing window every cached field keeps its default.
Imports System
Imports System.Math
Imports System.Runtime.InteropServices
Imports ZALDETIA.Shared.Serialization
Imports ZALDETIA.DataServices
Imports ZALDETIA.Language
Imports ZALDETIA.BusinessLayer
Imports WeltaRia.Core
Imports ZALDETIA.ProcessKnowledgeInterface

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Caches only the window's series id; WindowInfo_WNPE599, 609, 589, 593, 598, 585 and 586 have
    ''' exactly this shape.
    ''' </summary>
    Private Class WindowInfo_WNPE591
        Public oWindow As AWindow
        ''' <summary>
        ''' Left at 0 when the window is Nothing, so a 0 here cannot be told apart from a window
        ''' whose SeriesID really is 0.
        ''' </summary>
        Public iSeriesID As Int32
        ''' <summary>
        ''' Copies SeriesID once: with SeriesID 7 the field becomes 7, and later changes on the
        ''' window are not seen by this snapshot.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' The window must be stored first, because InitOtherFields reads Me.oWindow, not the
        ''' constructor parameter.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class


    Partial Private Class WindowInfo_WNPE608
        ''' <summary>
        ''' Resolves Hardware &gt; Hardware Type in three steps: search the window's own group, fall
        ''' back to the parent window only if that left the question unset, then cache the answer's
        ''' backend name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Hardware = Me.oWindow.QuestionGroups.Item("Hardware")
            ' Without this guard a window that has no Hardware group would fail on .Questions
            ' instead of reaching the parent fallback below.
            If Not (Me.Group1_Hardware Is Nothing) Then
                Me.Q2_Hardware_HardwareType = Me.Group1_Hardware.Questions.Item("Hardware Type")
            End If
            ' AndAlso short-circuits, so the parent is asked only when one exists and the local
            ' search came up empty; a question found on the window itself always wins over the
            ' parent's.
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Hardware_HardwareType Is Nothing) Then
                ' The group variable only fills FindQuestion's group argument; nothing reads it
                ' afterwards.
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                ' The question field itself is passed as the last argument, so whatever
                ' FindQuestion leaves in it is what the check below sees.
                Me.oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", pGroup1, Q2_Hardware_HardwareType)
            End If
            ' When neither search yields a question, the answer field keeps its Nothing default,
            ' so readers have to allow for Nothing.
            If Not (Me.Q2_Hardware_HardwareType Is Nothing) Then
                Me.QV2_Hardware_HardwareTypeAnswer = Me.Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' This constructor runs no InitOtherFields, so only the question data is cached.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Series-id-only snapshot, the same in behaviour as WindowInfo_WNPE591.
    ''' </summary>
    Private Class WindowInfo_WNPE599
        Public oWindow As AWindow
        Public iSeriesID As Int32
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' A Nothing window leaves iSeriesID at 0 instead of throwing.
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Another series-id-only snapshot; it is a separate type, so an edit here does not carry over
    ''' to its look-alikes.
    ''' </summary>
    Private Class WindowInfo_WNPE609
        Public oWindow As AWindow
        Public iSeriesID As Int32
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Holds two cached-flag pairs and computes none of them; the constructor only stores the
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNPE610
        Public oWindow As AWindow
        ''' <summary>
        ''' The pair goes together: CFNotSet_ starts True and CF_ starts False, and nothing in this
        ''' class changes either, so while the NotSet flag is still True the CF_ field holds only
        ''' that default.
        ''' </summary>
        Public CFNotSet_IsMainUnitSeriesID19 As Boolean = True
        Public CF_IsMainUnitSeriesID19 As Boolean
        ''' <summary>
        ''' The second pair is independent of the first, so one flag can be filled in while the
        ''' other is still unset.
        ''' </summary>
        Public CFNotSet_IsMainUnitSeriesID24 As Boolean = True
        Public CF_IsMainUnitSeriesID24 As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class


    ''' <summary>
    ''' Caches two answers from two different groups, the door glass family and the sidelite glass
    ''' family, plus the same two flag pairs as WindowInfo_WNPE610.
    ''' </summary>
    Private Class WindowInfo_WNPE611
        Public oWindow As AWindow
        Public CFNotSet_IsMainUnitSeriesID19 As Boolean = True
        Public CF_IsMainUnitSeriesID19 As Boolean
        Public CFNotSet_IsMainUnitSeriesID24 As Boolean = True
        Public CF_IsMainUnitSeriesID24 As Boolean
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        ''' <summary>
        ''' Door Panel lookup; same three-step order as elsewhere: local group, then parent
        ''' fallback, then answer backend name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_DoorPanel = Me.oWindow.QuestionGroups.Item("Door Panel")
            If Not (Me.Group1_DoorPanel Is Nothing) Then
                Me.Q2_DoorPanel_DoorGlassFamily = Me.Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If
            ' The fallback searches by the same group and question names, so both literals here
            ' must match the ones used in the local lookup above.
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", pGroup1, Q2_DoorPanel_DoorGlassFamily)
            End If
            If Not (Me.Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
                ' Stores the backend name of the current answer rather than the question object,
                ' so later rules compare plain strings.
                Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Me.Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Independent of InitQuestions1: a missing Door Panel group does not stop the Sidelite
        ''' lookup, since each routine does its own null checks.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Me.Group3_SidelitePanel = Me.oWindow.QuestionGroups.Item("Sidelite Panel")
            If Not (Me.Group3_SidelitePanel Is Nothing) Then
                Me.Q4_SidelitePanel_SideliteGlassFamily = Me.Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing) Then
                ' pGroup1 is local to each routine, so reusing the name from InitQuestions1 causes
                ' no clash.
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", pGroup1, Q4_SidelitePanel_SideliteGlassFamily)
            End If
            If Not (Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing) Then
                Me.QV4_SidelitePanel_SideliteGlassFamilyAnswer = Me.Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The two question routines write disjoint fields, so their order does not change the
        ''' result; both need oWindow set first.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the Hardware &gt; Lock Type answer only; no scalar window properties are copied.
    ''' </summary>
    Private Class WindowInfo_WNPE612
        Public oWindow As AWindow
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_LockType As WeltaRia.Question
        Public QV2_Hardware_LockTypeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' An early return here leaves the group, question and answer fields all Nothing.
            If oWindow Is Nothing Then Return
            Me.Group1_Hardware = Me.oWindow.QuestionGroups.Item("Hardware")
            If Not (Me.Group1_Hardware Is Nothing) Then
                Me.Q2_Hardware_LockType = Me.Group1_Hardware.Questions.Item("Lock Type")
            End If
            ' If the Hardware group exists but has no Lock Type question, this condition still
            ' holds, so the parent is searched as well.
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Hardware_LockType Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", pGroup1, Q2_Hardware_LockType)
            End If
            ' The answer is read only once, at construction; a later change to the lock type is
            ' not reflected.
            If Not (Me.Q2_Hardware_LockType Is Nothing) Then
                Me.QV2_Hardware_LockTypeAnswer = Me.Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Same NotSet/value pairing as the series flags in WindowInfo_WNPE610, here for AcI755CGTO and
    ''' AcI755CDNO; nothing is computed at construction.
    ''' </summary>
    Private Class WindowInfo_WNPE600
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True, so until other code stores a value, CF_AcI755CGTO holds only its False
        ''' default.
        ''' </summary>
        Public CFNotSet_AcI755CGTO As Boolean = True
        Public CF_AcI755CGTO As Boolean
        Public CFNotSet_AcI755CDNO As Boolean = True
        Public CF_AcI755CDNO As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class


    ''' <summary>
    ''' Combines the window's base product type with two answers: Hardware &gt; Security Bar and
    ''' Unit Type &gt; Operating Panel (Exterior View).
    ''' </summary>
    Private Class WindowInfo_WNPE601
        Public oWindow As AWindow
        ''' <summary>
        ''' Set explicitly to 0, so a Nothing window leaves the enum at its zero member.
        ''' </summary>
        Public iBasePType As ProductTypes = 0
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_SecurityBar As WeltaRia.Question
        Public QV2_Hardware_SecurityBarAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String
        ''' <summary>
        ''' Copies BaseProductType once; this is the only scalar this snapshot reads from the
        ''' window.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iBasePType = Me.oWindow.BaseProductType
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Hardware = Me.oWindow.QuestionGroups.Item("Hardware")
            If Not (Me.Group1_Hardware Is Nothing) Then
                Me.Q2_Hardware_SecurityBar = Me.Group1_Hardware.Questions.Item("Security Bar")
            End If
            ' A window with no parent skips the fallback entirely, so the question can end up
            ' Nothing even when a parent elsewhere would have one.
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Hardware_SecurityBar Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", pGroup1, Q2_Hardware_SecurityBar)
            End If
            If Not (Me.Q2_Hardware_SecurityBar Is Nothing) Then
                Me.QV2_Hardware_SecurityBarAnswer = Me.Q2_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The parenthesised text is part of the question name used by both lookups, so a rename
        ''' has to change both literals together.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            ' A window lacking the Unit Type group does not stop the Security Bar data cached by
            ' InitQuestions1.
            Me.Group3_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
            If Not (Me.Group3_UnitType Is Nothing) Then
                Me.Q4_UnitType_OperatingPanelExteriorView = Me.Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q4_UnitType_OperatingPanelExteriorView Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", pGroup1, Q4_UnitType_OperatingPanelExteriorView)
            End If
            If Not (Me.Q4_UnitType_OperatingPanelExteriorView Is Nothing) Then
                Me.QV4_UnitType_OperatingPanelExteriorViewAnswer = Me.Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' InitOtherFields and the two question routines touch separate fields, so their order does
        ''' not affect the result, only that oWindow is set before any of them.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Field for field the same as WindowInfo_WNPE601; it is a separate type, so a change to one
    ''' does not reach the other.
    ''' </summary>
    Private Class WindowInfo_WNPE604
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = 0
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_SecurityBar As WeltaRia.Question
        Public QV2_Hardware_SecurityBarAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Same single copy of BaseProductType as in WindowInfo_WNPE601.
            Me.iBasePType = Me.oWindow.BaseProductType
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Hardware = Me.oWindow.QuestionGroups.Item("Hardware")
            If Not (Me.Group1_Hardware Is Nothing) Then
                Me.Q2_Hardware_SecurityBar = Me.Group1_Hardware.Questions.Item("Security Bar")
            End If
            ' Parent fallback for Security Bar; it runs only when the local group or question was
            ' missing.
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Hardware_SecurityBar Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", pGroup1, Q2_Hardware_SecurityBar)
            End If
            If Not (Me.Q2_Hardware_SecurityBar Is Nothing) Then
                Me.QV2_Hardware_SecurityBarAnswer = Me.Q2_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Me.Group3_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
            If Not (Me.Group3_UnitType Is Nothing) Then
                Me.Q4_UnitType_OperatingPanelExteriorView = Me.Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            ' Parent fallback for the operating panel question, guarded the same way as the
            ' Security Bar one.
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q4_UnitType_OperatingPanelExteriorView Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", pGroup1, Q4_UnitType_OperatingPanelExteriorView)
            End If
            If Not (Me.Q4_UnitType_OperatingPanelExteriorView Is Nothing) Then
                Me.QV4_UnitType_OperatingPanelExteriorViewAnswer = Me.Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the Hardware &gt; Hardware Type answer alone, the same lookup as WindowInfo_WNPE608.
    ''' </summary>
    Private Class WindowInfo_WNPE605
        Public oWindow As AWindow
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_HardwareType As WeltaRia.Question
        Public QV2_Hardware_HardwareTypeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Hardware = Me.oWindow.QuestionGroups.Item("Hardware")
            If Not (Me.Group1_Hardware Is Nothing) Then
                Me.Q2_Hardware_HardwareType = Me.Group1_Hardware.Questions.Item("Hardware Type")
            End If
            ' Taken both when the Hardware group is absent and when it exists without a Hardware
            ' Type question.
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Hardware_HardwareType Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", pGroup1, Q2_Hardware_HardwareType)
            End If
            If Not (Me.Q2_Hardware_HardwareType Is Nothing) Then
                Me.QV2_Hardware_HardwareTypeAnswer = Me.Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the Screen &gt; Screen Center Mullion answer; no scalar properties are copied.
    ''' </summary>
    Private Class WindowInfo_WNPE606
        Public oWindow As AWindow
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenCenterMullion As WeltaRia.Question
        Public QV2_Screen_ScreenCenterMullionAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' Looks only in the window's own groups first; the parent is consulted below only if
            ' this path yields no question.
            Me.Group1_Screen = Me.oWindow.QuestionGroups.Item("Screen")
            If Not (Me.Group1_Screen Is Nothing) Then
                Me.Q2_Screen_ScreenCenterMullion = Me.Group1_Screen.Questions.Item("Screen Center Mullion")
            End If
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Screen_ScreenCenterMullion Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Screen", "Screen Center Mullion", pGroup1, Q2_Screen_ScreenCenterMullion)
            End If
            If Not (Me.Q2_Screen_ScreenCenterMullion Is Nothing) Then
                ' The backend name is cached as it stands, with no trimming or case change.
                Me.QV2_Screen_ScreenCenterMullionAnswer = Me.Q2_Screen_ScreenCenterMullion.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Series-id-only snapshot like WindowInfo_WNPE591.
    ''' </summary>
    Private Class WindowInfo_WNPE589
        Public oWindow As AWindow
        Public iSeriesID As Int32
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the series id together with the Hardware &gt; Reinforced Meeting Sash answer.
    ''' </summary>
    Private Class WindowInfo_WNPE592
        Public oWindow As AWindow
        Public iSeriesID As Int32
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_ReinforcedMeetingSash As WeltaRia.Question
        Public QV2_Hardware_ReinforcedMeetingSashAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Guarded separately from InitOtherFields, so each routine stays safe to call on its
            ' own with a Nothing window.
            If oWindow Is Nothing Then Return
            Me.Group1_Hardware = Me.oWindow.QuestionGroups.Item("Hardware")
            If Not (Me.Group1_Hardware Is Nothing) Then
                Me.Q2_Hardware_ReinforcedMeetingSash = Me.Group1_Hardware.Questions.Item("Reinforced Meeting Sash")
            End If
            ' Parent fallback for the sash question; a question found locally is never replaced by
            ' the parent's.
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Hardware_ReinforcedMeetingSash Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Hardware", "Reinforced Meeting Sash", pGroup1, Q2_Hardware_ReinforcedMeetingSash)
            End If
            If Not (Me.Q2_Hardware_ReinforcedMeetingSash Is Nothing) Then
                Me.QV2_Hardware_ReinforcedMeetingSashAnswer = Me.Q2_Hardware_ReinforcedMeetingSash.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' The series id is copied before the question lookups, though neither depends on the
            ' other.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Series-id-only snapshot like WindowInfo_WNPE591.
    ''' </summary>
    Private Class WindowInfo_WNPE593
        Public oWindow As AWindow
        Public iSeriesID As Int32
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the window's shape and the Unit Type &gt; Unit Type answer.
    ''' </summary>
    Private Class WindowInfo_WNPE594
        Public oWindow As AWindow
        ''' <summary>
        ''' Explicitly 0, so a Nothing window leaves the shape at its zero enum member.
        ''' </summary>
        Public iShape As WindowTypes = 0
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_UnitType As WeltaRia.Question
        Public QV2_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Shape is copied once; later reshaping of the window is not seen here.
            Me.iShape = Me.oWindow.Shape
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' Group and question share the name Unit Type, so both literals must be kept in step
            ' in the local and parent lookups.
            Me.Group1_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
            If Not (Me.Group1_UnitType Is Nothing) Then
                Me.Q2_UnitType_UnitType = Me.Group1_UnitType.Questions.Item("Unit Type")
            End If
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_UnitType_UnitType Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                ' Both name arguments are Unit Type here: the first names the group, the second
                ' the question within it.
                Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", pGroup1, Q2_UnitType_UnitType)
            End If
            If Not (Me.Q2_UnitType_UnitType Is Nothing) Then
                Me.QV2_UnitType_UnitTypeAnswer = Me.Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Series-id-only snapshot like WindowInfo_WNPE591.
    ''' </summary>
    Private Class WindowInfo_WNPE598
        Public oWindow As AWindow
        Public iSeriesID As Int32
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the series id and the Frame &gt; Complete Door answer; WindowInfo_WNPE584 and
    ''' WindowInfo_WNPE590 have the same fields and steps.
    ''' </summary>
    Private Class WindowInfo_WNPE583
        Public oWindow As AWindow
        Public iSeriesID As Int32
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_CompleteDoor As WeltaRia.Question
        Public QV2_Frame_CompleteDoorAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Returns before touching QuestionGroups, so a Nothing window leaves Group1_Frame, the
            ' question and its answer all Nothing.
            If oWindow Is Nothing Then Return
            Me.Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            If Not (Me.Group1_Frame Is Nothing) Then
                Me.Q2_Frame_CompleteDoor = Me.Group1_Frame.Questions.Item("Complete Door")
            End If
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Frame_CompleteDoor Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                ' Parent fallback using the same Frame and Complete Door names as the local
                ' lookup.
                Me.oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", pGroup1, Q2_Frame_CompleteDoor)
            End If
            If Not (Me.Q2_Frame_CompleteDoor Is Nothing) Then
                Me.QV2_Frame_CompleteDoorAnswer = Me.Q2_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' A separate copy of the WindowInfo_WNPE583 layout, so edits must be repeated per type if the
    ''' rules are meant to stay alike.
    ''' </summary>
    Private Class WindowInfo_WNPE584
        Public oWindow As AWindow
        Public iSeriesID As Int32
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_CompleteDoor As WeltaRia.Question
        Public QV2_Frame_CompleteDoorAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            If Not (Me.Group1_Frame Is Nothing) Then
                Me.Q2_Frame_CompleteDoor = Me.Group1_Frame.Questions.Item("Complete Door")
            End If
            ' Asks the parent window only when the local Frame search left the question unset.
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Frame_CompleteDoor Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                Me.oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", pGroup1, Q2_Frame_CompleteDoor)
            End If
            If Not (Me.Q2_Frame_CompleteDoor Is Nothing) Then
                Me.QV2_Frame_CompleteDoorAnswer = Me.Q2_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Series-id-only snapshot like WindowInfo_WNPE591.
    ''' </summary>
    Private Class WindowInfo_WNPE585
        Public oWindow As AWindow
        Public iSeriesID As Int32
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Series-id-only snapshot like WindowInfo_WNPE591.
    ''' </summary>
    Private Class WindowInfo_WNPE586
        Public oWindow As AWindow
        Public iSeriesID As Int32
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Third class with the Frame &gt; Complete Door layout; its values come from whichever window
    ''' it is given.
    ''' </summary>
    Private Class WindowInfo_WNPE590
        Public oWindow As AWindow
        Public iSeriesID As Int32
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_CompleteDoor As WeltaRia.Question
        Public QV2_Frame_CompleteDoorAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            If Not (Me.Group1_Frame Is Nothing) Then
                Me.Q2_Frame_CompleteDoor = Me.Group1_Frame.Questions.Item("Complete Door")
            End If
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Frame_CompleteDoor Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                ' As in the other classes, the throwaway group variable only fills FindQuestion's
                ' group argument.
                Me.oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", pGroup1, Q2_Frame_CompleteDoor)
            End If
            If Not (Me.Q2_Frame_CompleteDoor Is Nothing) Then
                Me.QV2_Frame_CompleteDoorAnswer = Me.Q2_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the series id and the Frame &gt; Luma Extension Material answer.
    ''' </summary>
    Private Class WindowInfo_WNPE550
        Public oWindow As AWindow
        Public iSeriesID As Int32
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As WeltaRia.Question
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' The Frame group is looked up again here, not shared with other snapshots, because
            ' each class holds its own references.
            Me.Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            If Not (Me.Group1_Frame Is Nothing) Then
                Me.Q2_Frame_LumaExtensionMaterial = Me.Group1_Frame.Questions.Item("Luma Extension Material")
            End If
            If Not (Me.oWindow.ParentWindow Is Nothing) AndAlso (Me.Q2_Frame_LumaExtensionMaterial Is Nothing) Then
                Dim pGroup1 As WeltaRia.QuestionGroup = Nothing
                ' Parent fallback for the extension material question, taken only when the local
                ' search failed.
                Me.oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", pGroup1, Q2_Frame_LumaExtensionMaterial)
            End If
            If Not (Me.Q2_Frame_LumaExtensionMaterial Is Nothing) Then
                ' The answer string stays Nothing when no question was found in the window or its
                ' parent.
                Me.QV2_Frame_LumaExtensionMaterialAnswer = Me.Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


End Class
