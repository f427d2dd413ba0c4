' Wraps window objects in small holder classes that read a fixed set of facts from a window once,
' when the holder is built, and keep them in public fields. Each constructor stores the window and
' then calls its init routines. Every init routine returns at once when the window is Nothing, so
' the fields keep their defaults. A question is looked up first in the window's own group by name
' and, if still missing, through the parent window's FindQuestion; its CurrentAnswerBackendName is
' then copied into a string field. The answer strings are read only at construction, so later
' answer changes are visible only through the stored Question objects or a new holder.
Imports System.Windows.Forms
Imports System.StringComparer
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports ZALDETIA.DataAccessLibrary
Imports ZALDETIA.Enterprise.Components
Imports WeltaRia.BuildingModel

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "WindowInstancePlaceholder"
    Partial Private Class WindowInfo_WNPC316

        ''' <summary>
        ''' Resolves the base color question and caches its backend answer name. It reads
        ''' Me.oWindow, so the constructor has to assign the window before calling it.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' With no window there is nothing to search, so the group, question and answer fields
            ' all stay Nothing.
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' When the window has no "Base Color" group this yields Nothing, and the check below
            ' skips the local question lookup, leaving the question to the parent fallback.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Not Group1_BaseColor Is Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If

            ' The fallback runs only when a parent window exists and only for a question still
            ' Nothing after the local lookup. A question found locally is never replaced by the
            ' parent's.
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' GrpTemp is only a group argument for FindQuestion. Nothing after the call reads
                ' it, and it goes out of scope at End If.
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                If (Q2_BaseColor_BaseColor Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", GrpTemp, Q2_BaseColor_BaseColor)
            End If
            ' The answer is read after the fallback, so a question that FindQuestion filled in is
            ' read too. Example: local group lacks the question and the parent supplies it, so the
            ' answer comes from the parent's question. If neither has it, the answer string stays
            ' Nothing, and callers must allow for that.
            If (Not Q2_BaseColor_BaseColor Is Nothing) Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Must come before InitQuestions1. Otherwise the init routine sees oWindow as Nothing
            ' and exits without reading anything.
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the window and its series ID. No questions are looked up for this holder.
    ''' </summary>
    Private Class WindowInfo_WNPC302
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' Guard against a holder built with Nothing; iSeriesID then stays 0, the Integer
            ' default.
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' Copied once here, so a later change to the window's SeriesID does not reach this
            ' field.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Caches series ID, base product type, and the operating panel exterior view answer from the
    ''' "Unit Type" group.
    ''' </summary>
    Private Class WindowInfo_WNPC301
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Assigning Nothing gives the field its type's default value. That is also what it holds
        ''' when the window is Nothing and InitOtherFields exits early.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = Nothing
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID
            ' Kept as the typed ProductTypes value, whereas WindowInfo_WNPC75, 76 and 77 keep the
            ' same window property as text in sBasePType.
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' The group name and question name here must stay identical to the strings in the
            ' FindQuestion call below, or the local lookup and the fallback would search for
            ' different questions.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            ' Only a window with a parent gets a second search. A top-level window that lacks the
            ' question leaves both the question and its answer Nothing.
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                If (Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", GrpTemp, Q2_UnitType_OperatingPanelExteriorView)
            End If
            ' Reading the answer after both lookups lets a question supplied by the parent
            ' contribute its answer as well.
            If (Not Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' The window must be stored first because both init routines test Me.oWindow. The two
            ' routines write separate fields, so their order relative to each other does not
            ' change the result.
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as WindowInfo_WNPC302: the window plus a series ID read once at construction.
    ''' </summary>
    Private Class WindowInfo_WNPC300
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' Stays 0 when no window was given, since the guard above leaves the Integer at its
            ' default.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Caches only the base color answer, with no series or product type fields. The lookup follows
    ''' the same local-then-parent order as the other holders.
    ''' </summary>
    Private Class WindowInfo_WNPC321
        Public oWindow As WeltaRia.AWindow
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' A missing "Base Color" group leaves Group1_BaseColor Nothing, which skips the local
            ' question read and leaves Q2 for the parent fallback.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Not Group1_BaseColor Is Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                ' FindQuestion is called only when the local lookup came up empty, so it never
                ' overrides a question the window carries itself.
                If (Q2_BaseColor_BaseColor Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", GrpTemp, Q2_BaseColor_BaseColor)
            End If
            If (Not Q2_BaseColor_BaseColor Is Nothing) Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Assigning the window before InitQuestions1 is required, because that routine exits
            ' early while oWindow is Nothing.
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Combines the series ID with the base color answer; the constructor fills the plain field
    ''' before running the question lookup.
    ''' </summary>
    Private Class WindowInfo_WNPC308
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' Both the group and the question are named "Base Color", so the same string appears
            ' twice in the lookups and in the fallback call.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Not Group1_BaseColor Is Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                If (Q2_BaseColor_BaseColor Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", GrpTemp, Q2_BaseColor_BaseColor)
            End If
            If (Not Q2_BaseColor_BaseColor Is Nothing) Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' The two init routines are independent, and each repeats the Nothing check on the
            ' window, so either can be moved or removed without breaking the other.
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Gathers the widest set in this holder group: series, product type, base product type, three
    ''' base color answers, the garden door model, the operating panel view and the lock type. Each
    ''' question is resolved locally first and then through the parent window.
    ''' </summary>
    Private Class WindowInfo_WNPC287
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = Nothing
        Public iBasePType As WeltaRia.ProductTypes = Nothing

        ''' <summary>
        ''' Each CFNotSet flag starts True while its CF partner starts False. The constructor and
        ''' init routines shown here do not change either one.
        ''' </summary>
        Public CFNotSet_AcI1038CRen As Boolean = True
        Public CF_AcI1038CRen As Boolean

        Public CFNotSet_AcI631Cmo As Boolean = True
        Public CF_AcI631Cmo As Boolean

        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean

        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q7_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV7_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q8_BaseColor_InteriorAluminumBaseColor As WeltaRia.Question
        Public QV8_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group3_Garden As WeltaRia.QuestionGroup
        Public Q4_Garden_DoorModel As WeltaRia.Question
        Public QV4_Garden_DoorModelAnswer As String
        Public Group5_UnitType As WeltaRia.QuestionGroup
        Public Q6_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV6_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group9_Hardware As WeltaRia.QuestionGroup
        Public Q10_Hardware_LockType As WeltaRia.Question
        Public QV10_Hardware_LockTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' These three window properties are copied once. With no window, iSeriesID is 0 and
            ' both product type fields keep the default that their Nothing initializers gave them.
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' One group lookup serves three questions. If the group is missing, all three stay
            ' Nothing locally and each falls through to its own parent search.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Not Group1_BaseColor Is Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q7_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q8_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If

            ' Each question gets its own fallback call, so a window can take Base Color from
            ' itself and an aluminum color from its parent. GrpTemp is shared across the three
            ' calls and not read afterwards.
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                If (Q2_BaseColor_BaseColor Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", GrpTemp, Q2_BaseColor_BaseColor)
                If (Q7_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", GrpTemp, Q7_BaseColor_ExteriorAluminumBaseColor)
                If (Q8_BaseColor_InteriorAluminumBaseColor Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", GrpTemp, Q8_BaseColor_InteriorAluminumBaseColor)
            End If
            ' Each answer is checked on its own, so one missing question leaves only its own
            ' answer Nothing. Example: Q7 found and Q8 not gives an exterior answer and a Nothing
            ' interior answer.
            If (Not Q2_BaseColor_BaseColor Is Nothing) Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If (Not Q7_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then
                QV7_BaseColor_ExteriorAluminumBaseColorAnswer = Q7_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If (Not Q8_BaseColor_InteriorAluminumBaseColor Is Nothing) Then
                QV8_BaseColor_InteriorAluminumBaseColorAnswer = Q8_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' The "Garden" group is looked up independently of the base color group, so a window
            ' may have one without the other.
            Group3_Garden = oWindow.QuestionGroups("Garden")
            If (Not Group3_Garden Is Nothing) Then
                Q4_Garden_DoorModel = Group3_Garden.Questions("Door Model")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                ' Only this one garden question is searched in the parent. The group and question
                ' strings must match those used in the local lookup above.
                If (Q4_Garden_DoorModel Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", GrpTemp, Q4_Garden_DoorModel)
            End If
            If (Not Q4_Garden_DoorModel Is Nothing) Then
                QV4_Garden_DoorModelAnswer = Q4_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' The same "Unit Type" lookup as in WindowInfo_WNPC301, repeated here so this holder
            ' does not depend on that one.
            Group5_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group5_UnitType Is Nothing) Then
                Q6_UnitType_OperatingPanelExteriorView = Group5_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                If (Q6_UnitType_OperatingPanelExteriorView Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", GrpTemp, Q6_UnitType_OperatingPanelExteriorView)
            End If
            If (Not Q6_UnitType_OperatingPanelExteriorView Is Nothing) Then
                QV6_UnitType_OperatingPanelExteriorViewAnswer = Q6_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions4()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' Hardware is resolved last, but its result does not depend on the earlier groups; the
            ' order in the constructor is only the order of the calls.
            Group9_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group9_Hardware Is Nothing) Then
                Q10_Hardware_LockType = Group9_Hardware.Questions("Lock Type")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                ' Parent fallback for the lock type; a window without a parent that lacks this
                ' question keeps QV10_Hardware_LockTypeAnswer as Nothing.
                If (Q10_Hardware_LockType Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", GrpTemp, Q10_Hardware_LockType)
            End If
            If (Not Q10_Hardware_LockType Is Nothing) Then
                QV10_Hardware_LockTypeAnswer = Q10_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' The window is stored before any init routine runs. The other fields come first, then
            ' the four question groups in turn; each routine checks oWindow again and writes only
            ' its own fields.
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
            Me.InitQuestions4()
        End Sub
    End Class

    ''' <summary>
    ''' Caches series ID, the base color answer, and three frame answers: base jamb depth, sill type
    ''' and jamb width.
    ''' </summary>
    Private Class WindowInfo_WNPC291
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_Frame As WeltaRia.QuestionGroup
        Public Q4_Frame_BaseJambDepth As WeltaRia.Question
        Public QV4_Frame_BaseJambDepthAnswer As String
        Public Q5_Frame_SillType As WeltaRia.Question
        Public QV5_Frame_SillTypeAnswer As String
        Public Q6_Frame_JambWidth As WeltaRia.Question
        Public QV6_Frame_JambWidthAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Not Group1_BaseColor Is Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                If (Q2_BaseColor_BaseColor Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", GrpTemp, Q2_BaseColor_BaseColor)
            End If
            If (Not Q2_BaseColor_BaseColor Is Nothing) Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' One "Frame" group lookup supplies three questions. A missing group sends all three
            ' to the parent search below.
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group3_Frame Is Nothing) Then
                Q4_Frame_BaseJambDepth = Group3_Frame.Questions("Base Jamb Depth")
                Q5_Frame_SillType = Group3_Frame.Questions("Sill Type")
                Q6_Frame_JambWidth = Group3_Frame.Questions("Jamb Width")
            End If

            ' Each frame question falls back separately, so the result can mix local and parent
            ' questions. Example: jamb depth from the window, sill type from the parent.
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                If (Q4_Frame_BaseJambDepth Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", GrpTemp, Q4_Frame_BaseJambDepth)
                If (Q5_Frame_SillType Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", GrpTemp, Q5_Frame_SillType)
                If (Q6_Frame_JambWidth Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", GrpTemp, Q6_Frame_JambWidth)
            End If
            ' Answers are read only for questions that ended up non-Nothing after both searches;
            ' the others keep a Nothing answer string.
            If (Not Q4_Frame_BaseJambDepth Is Nothing) Then
                QV4_Frame_BaseJambDepthAnswer = Q4_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
            If (Not Q5_Frame_SillType Is Nothing) Then
                QV5_Frame_SillTypeAnswer = Q5_Frame_SillType.CurrentAnswerBackendName
            End If
            If (Not Q6_Frame_JambWidth Is Nothing) Then
                QV6_Frame_JambWidthAnswer = Q6_Frame_JambWidth.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Order: window first, then plain fields, then base color, then frame. Each step
            ' guards on oWindow on its own.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Caches only the series ID and the frame's base jamb depth answer.
    ''' </summary>
    Private Class WindowInfo_WNPC281
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_BaseJambDepth As WeltaRia.Question
        Public QV2_Frame_BaseJambDepthAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group1_Frame Is Nothing) Then
                Q2_Frame_BaseJambDepth = Group1_Frame.Questions("Base Jamb Depth")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                ' Same fallback rule as elsewhere: the parent is asked only when the window's own
                ' "Frame" group did not yield the question.
                If (Q2_Frame_BaseJambDepth Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", GrpTemp, Q2_Frame_BaseJambDepth)
            End If
            If (Not Q2_Frame_BaseJambDepth Is Nothing) Then
                QV2_Frame_BaseJambDepthAnswer = Q2_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the hinge type answer from the "Hardware" group; no series or product fields are
    ''' read.
    ''' </summary>
    Private Class WindowInfo_WNPC58
        Public oWindow As WeltaRia.AWindow
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_HingeType As WeltaRia.Question
        Public QV2_Hardware_HingeTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                Q2_Hardware_HingeType = Group1_Hardware.Questions("Hinge Type")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                ' The parent lookup uses the same "Hardware" and "Hinge Type" strings as the local
                ' lookup, so renaming one requires renaming both.
                If (Q2_Hardware_HingeType Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", GrpTemp, Q2_Hardware_HingeType)
            End If
            If (Not Q2_Hardware_HingeType Is Nothing) Then
                QV2_Hardware_HingeTypeAnswer = Q2_Hardware_HingeType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Keeps the base product type as text along with the glass type and glazing method answers,
    ''' plus four flag pairs left at their starting values.
    ''' </summary>
    Private Class WindowInfo_WNPC76
        Public oWindow As WeltaRia.AWindow
        Public sBasePType As String

        ''' <summary>
        ''' Same pairing rule as the other flag fields: the NotSet flag starts True, and its value
        ''' starts False.
        ''' </summary>
        Public CFNotSet_ISINSTEND799366 As Boolean = True
        Public CF_ISINSTEND799366 As Boolean

        Public CFNotSet_IsInstLength79913 As Boolean = True
        Public CF_IsInstLength79913 As Boolean

        Public CFNotSet_AcI799Cpto As Boolean = True
        Public CF_AcI799Cpto As Boolean

        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean

        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlassType As WeltaRia.Question
        Public QV2_Glass_GlassTypeAnswer As String
        Public Q3_Glass_GlazingMethod As WeltaRia.Question
        Public QV3_Glass_GlazingMethodAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' ToString turns the base product type into text. With no window the guard exits first
            ' and sBasePType stays Nothing rather than an empty string.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' One "Glass" group lookup feeds both the glass type and glazing method questions. If
            ' the group is absent, both go to the parent search.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If (Not Group1_Glass Is Nothing) Then
                Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                Q3_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                If (Q2_Glass_GlassType Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", GrpTemp, Q2_Glass_GlassType)
                If (Q3_Glass_GlazingMethod Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", GrpTemp, Q3_Glass_GlazingMethod)
            End If
            ' Each glass answer is read separately, so a window can report a glass type while the
            ' glazing method answer stays Nothing.
            If (Not Q2_Glass_GlassType Is Nothing) Then
                QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
            End If
            If (Not Q3_Glass_GlazingMethod Is Nothing) Then
                QV3_Glass_GlazingMethodAnswer = Q3_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Like WindowInfo_WNPC76 but with the glass type answer only and a different pair of flags.
    ''' </summary>
    Private Class WindowInfo_WNPC75
        Public oWindow As WeltaRia.AWindow
        Public sBasePType As String

        Public CFNotSet_ISINSTEND798Di89 As Boolean = True
        Public CF_ISINSTEND798Di89 As Boolean

        Public CFNotSet_IsInstLength79813 As Boolean = True
        Public CF_IsInstLength79813 As Boolean

        Public CFNotSet_AcI799Cpto As Boolean = True
        Public CF_AcI799Cpto As Boolean

        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean

        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlassType As WeltaRia.Question
        Public QV2_Glass_GlassTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' Stored as text, matching WindowInfo_WNPC76, so code comparing the two holders
            ' compares strings.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            Group1_Glass = oWindow.QuestionGroups("Glass")
            If (Not Group1_Glass Is Nothing) Then
                Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                ' Parent fallback for the glass type only; nothing else in this holder is looked
                ' up through the parent.
                If (Q2_Glass_GlassType Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", GrpTemp, Q2_Glass_GlassType)
            End If
            If (Not Q2_Glass_GlassType Is Nothing) Then
                QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Keeps just the base product type text and one flag pair; no questions are looked up.
    ''' </summary>
    Private Class WindowInfo_WNPC77
        Public oWindow As WeltaRia.AWindow
        Public sBasePType As String

        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' With a Nothing window this line is never reached and sBasePType stays Nothing.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class

#End Region

#Region "BOMTaskPlaceHolders"
    ''' <summary>
    ''' Only records the window. No init routine runs, so its flag pair keeps its starting values of
    ''' True and False.
    ''' </summary>
    Private Class WindowInfo_WNPC331
        Public oWindow As WeltaRia.AWindow

        Public CFNotSet_AcI907Cmts As Boolean = True
        Public CF_AcI907Cmts As Boolean

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)

            Me.oWindow = oWindow

        End Sub
    End Class

    ''' <summary>
    ''' Caches the frame options color answer from the "Color / Finish" group.
    ''' </summary>
    Private Class WindowInfo_WNPC334
        Public oWindow As WeltaRia.AWindow
        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' The group string, including its slash and spaces, is repeated in the FindQuestion
            ' call below. Both must change together or the local and parent searches diverge.
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If (Not Group1_ColorFinish Is Nothing) Then
                Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim GrpTemp As WeltaRia.QuestionGroup = Nothing
                ' Reached only when the local group was missing or lacked the question and the
                ' window has a parent.
                If (Q2_ColorFinish_FrameOptionsColor Is Nothing) Then _
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", GrpTemp, Q2_ColorFinish_FrameOptionsColor)
            End If
            ' After both searches an unresolved question leaves the answer string Nothing, which
            ' callers have to allow for.
            If (Not Q2_ColorFinish_FrameOptionsColor Is Nothing) Then
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPC194
        ''' <summary>
        ''' Declares the window, series ID and base color fields for this holder.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID
        End Sub
    End Class

#End Region

End Class
