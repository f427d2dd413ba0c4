' Per-window answer caches for the bill-of-materials script: each nested WindowInfo class wraps
' one WeltaRia.AWindow and, in its constructor, resolves a fixed set of question groups, questions
' and dimensions by display name. It then copies the current answer's backend name of each found
' item into a string field. A question is first looked up in the window's own group, and only when
' that gives Nothing is the parent window searched with FindQuestion, so a window's own question
' takes precedence over its parent's. Answers are read once, so the string fields keep the values
' seen at construction. Any item found at neither level leaves its fields Nothing.
Option Strict Off
Option Explicit On

Imports WeltaRia.Interop
Imports WeltaRia.Interop.ResourceHelper
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.VariableFinder
Imports ZALDETIA.Utilities.Messaging

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "WindowInfo_WNAIV528"

    ''' <summary>
    ''' Window info cache for window
    ''' </summary>
    Private Class WindowInfo_WNAIV528
        ''' <summary>
        ''' Window that every lookup starts from. The constructor stores it before any Init method
        ''' runs, and each Init method exits at once when it is Nothing, leaving every cached field
        ''' at its default.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts at the enum's default and is overwritten with the window's ProductType only when
        ''' InitOtherFields has a window to read.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Holds only the window's own 'Frame' group. It stays Nothing when the window lacks that
        ''' group, even if the Frame questions below are then found through the parent window.
        ''' </summary>
        Public Group1_Frame As WeltaRia.QuestionGroup
        ''' <summary>
        ''' The numbers in these field names are one running count shared by groups and questions
        ''' across the class (Group1, Q2, Group3, Q4, Q5, Q6, Group7, Q8, Q9), which is why the
        ''' Frame questions are not numbered consecutively.
        ''' </summary>
        Public Q2_Frame_SillType As WeltaRia.Question
        ''' <summary>
        ''' Backend name of the answer current when the cache was built. It is not refreshed if the
        ''' answer changes later, and it stays Nothing when the question was found at neither level.
        ''' </summary>
        Public QV2_Frame_SillTypeAnswer As String
        Public Q5_Frame_JambWidth As WeltaRia.Question
        Public QV5_Frame_JambWidthAnswer As String
        Public Q6_Frame_SillDepth As WeltaRia.Question
        Public QV6_Frame_SillDepthAnswer As String
        Public Q9_Frame_BaseJambDepth As WeltaRia.Question
        Public QV9_Frame_BaseJambDepthAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_ProductBranding As WeltaRia.Question
        Public QV4_UnitType_ProductBrandingAnswer As String
        ''' <summary>
        ''' Third group cached by this class. It is filled by InitQuestions3, independently of the
        ''' Frame and Unit Type lookups.
        ''' </summary>
        Public Group7_DoorPanel As WeltaRia.QuestionGroup
        Public Q8_DoorPanel_StandardGlazingType As WeltaRia.Question
        Public QV8_DoorPanel_StandardGlazingTypeAnswer As String


        ''' <summary>
        ''' Caches basic window fields: Get PType of window
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()

            ' With no window, iPType keeps its default and the method returns quietly instead of
            ' failing on the ProductType read.
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType

        End Sub

        ''' <summary>
        ''' Caches questions: Window: (QG: 'Frame': Q: "Sill Type", Q: "Jamb Width", Q: "Sill Depth", Q: "Base Jamb Depth"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' Step one: look in the window's own groups. The Is Nothing test below treats a
            ' Nothing result as a missing group and skips straight to the parent fallback.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                ' Any question the group does not supply stays Nothing here and is retried on the
                ' parent window in step two.
                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")
                Q5_Frame_JambWidth = Group1_Frame.Questions.Item("Jamb Width")
                Q6_Frame_SillDepth = Group1_Frame.Questions.Item("Sill Depth")
                Q9_Frame_BaseJambDepth = Group1_Frame.Questions.Item("Base Jamb Depth")
            End If

            ' Step two, the parent fallback. Only questions still Nothing after step one are
            ' searched on the parent, so a question present on the window itself is never replaced
            ' by the parent's copy.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Frame_SillType Is Nothing Then
                    ' The field itself is passed as the last argument for FindQuestion to fill.
                    ' The Is Nothing tests in step three are how this method learns whether the
                    ' search succeeded.
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", Nothing, Q2_Frame_SillType)
                End If
                If Q5_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Nothing, Q5_Frame_JambWidth)
                End If
                If Q6_Frame_SillDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", Nothing, Q6_Frame_SillDepth)
                End If
                If Q9_Frame_BaseJambDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", Nothing, Q9_Frame_BaseJambDepth)
                End If
            End If
            ' Step three: read the backend answer name only for questions found at one of the two
            ' levels. Unfound questions leave their QV field as Nothing rather than an empty
            ' string.
            If Not Q2_Frame_SillType Is Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If
            If Not Q5_Frame_JambWidth Is Nothing Then
                QV5_Frame_JambWidthAnswer = Q5_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q6_Frame_SillDepth Is Nothing Then
                QV6_Frame_SillDepthAnswer = Q6_Frame_SillDepth.CurrentAnswerBackendName
            End If
            If Not Q9_Frame_BaseJambDepth Is Nothing Then
                QV9_Frame_BaseJambDepthAnswer = Q9_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Caches questions: Window: (QG: 'Unit Type': Q: "Product Branding"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' Same three-step lookup as InitQuestions1, applied to a single 'Unit Type' question.
            ' It writes only its own group, question and answer fields.
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_ProductBranding = Group3_UnitType.Questions.Item("Product Branding")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                If Q4_UnitType_ProductBranding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", Nothing, Q4_UnitType_ProductBranding)
                End If
            End If
            ' The answer is copied only when the window or its parent supplied the question.
            ' Otherwise QV4_UnitType_ProductBrandingAnswer stays Nothing.
            If Not Q4_UnitType_ProductBranding Is Nothing Then
                QV4_UnitType_ProductBrandingAnswer = Q4_UnitType_ProductBranding.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Caches questions: Window: (QG: 'Door Panel': Q: "Standard Glazing Type"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' Worked case: a window without a 'Door Panel' group whose parent has one ends with
            ' Group7_DoorPanel Nothing, while Q8 and its answer come from the parent.
            Group7_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group7_DoorPanel Is Nothing Then
                Q8_DoorPanel_StandardGlazingType = Group7_DoorPanel.Questions.Item("Standard Glazing Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                If Q8_DoorPanel_StandardGlazingType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", Nothing, Q8_DoorPanel_StandardGlazingType)
                End If
            End If
            If Not Q8_DoorPanel_StandardGlazingType Is Nothing Then
                QV8_DoorPanel_StandardGlazingTypeAnswer = Q8_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Fills the whole cache eagerly. oWindow must be assigned first or every Init method exits
        ''' early. After that the call order changes no result, because each Init method reads only
        ''' the window and writes its own fields.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            Call InitOtherFields()

            Call InitQuestions1()
            Call InitQuestions2()
            Call InitQuestions3()

        End Sub
    End Class

#End Region

#Region "WindowInfo_WNAIV681"

    ''' <summary>
    ''' Window info cache for window
    ''' </summary>
    Private Class WindowInfo_WNAIV681
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts True, while CF_IsThisASliderDoor starts False. The constructor sets neither, so
        ''' every new instance reports this flag as not set.
        ''' </summary>
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        ''' <summary>
        ''' Reads False until something assigns it. The NotSet partner is what tells this default
        ''' apart from a computed False.
        ''' </summary>
        Public CF_IsThisASliderDoor As Boolean

        ''' <summary>
        ''' Stores the window and nothing else. Unlike the other caches here, no group, question,
        ''' dimension or answer is looked up during construction.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub
    End Class

#End Region

#Region "WindowInfo_WNAIV547"

    ''' <summary>
    ''' Window info cache for window
    ''' </summary>
    Private Class WindowInfo_WNAIV547
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Same default-then-ProductType pattern as in WindowInfo_WNAIV528, filled by this class's
        ''' own InitOtherFields.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' The window's own 'Unit Type' group, or Nothing. Both questions below come from this one
        ''' fetch when the group exists.
        ''' </summary>
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_SwingOrientation As WeltaRia.Question
        ''' <summary>
        ''' Snapshot of the swing orientation answer at construction, or Nothing when neither window
        ''' nor parent has the question.
        ''' </summary>
        Public QV2_UnitType_SwingOrientationAnswer As String
        Public Q3_UnitType_OperationVenting As WeltaRia.Question
        ''' <summary>
        ''' Snapshot of the 'Operation / Venting' answer. The slash and spaces are part of the
        ''' lookup name used in both steps.
        ''' </summary>
        Public QV3_UnitType_OperationVentingAnswer As String


        ''' <summary>
        ''' Caches basic window fields: Get PType of window
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub

            ' Read once. A later change of the window's product type is not reflected in this
            ' field.
            iPType = oWindow.ProductType

        End Sub

        ''' <summary>
        ''' Caches questions: Window: (QG: 'Unit Type': Q: "Swing Orientation", Q: "Operation / Venting"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' A single group fetch serves both questions, so a missing 'Unit Type' group sends
            ' both to the parent lookup.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
                Q3_UnitType_OperationVenting = Group1_UnitType.Questions.Item("Operation / Venting")
            End If

            ' Each question falls back on its own. For example, the window may supply Swing
            ' Orientation while Operation / Venting comes from the parent.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", Nothing, Q2_UnitType_SwingOrientation)
                End If
                If Q3_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", Nothing, Q3_UnitType_OperationVenting)
                End If
            End If
            ' The two answers are copied separately, so one QV field can hold a value while the
            ' other stays Nothing.
            If Not Q2_UnitType_SwingOrientation Is Nothing Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_OperationVenting Is Nothing Then
                QV3_UnitType_OperationVentingAnswer = Q3_UnitType_OperationVenting.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Reads the product type and then the two 'Unit Type' answers. The three classes that
        ''' follow repeat the question part without the product type.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            Call InitOtherFields()

            Call InitQuestions1()

        End Sub
    End Class

#End Region

#Region "WindowInfo_WNAIV548"

    ''' <summary>
    ''' Window info cache for window
    ''' </summary>
    Private Class WindowInfo_WNAIV548
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Same group and question fields as WindowInfo_WNAIV547, but this class has no iPType and
        ''' never reads the product type.
        ''' </summary>
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_SwingOrientation As WeltaRia.Question
        Public QV2_UnitType_SwingOrientationAnswer As String
        Public Q3_UnitType_OperationVenting As WeltaRia.Question
        Public QV3_UnitType_OperationVentingAnswer As String


        ''' <summary>
        ''' Caches questions: Window: (QG: 'Unit Type': Q: "Swing Orientation", Q: "Operation / Venting"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' The window's own group comes first, and the parent is consulted below only for
            ' questions still missing.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
                Q3_UnitType_OperationVenting = Group1_UnitType.Questions.Item("Operation / Venting")
            End If

            ' Skipped entirely for a window without a parent. In that case any question the window
            ' lacks stays Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", Nothing, Q2_UnitType_SwingOrientation)
                End If
                If Q3_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", Nothing, Q3_UnitType_OperationVenting)
                End If
            End If
            ' Answer copies are guarded per question, as in the other caches.
            If Not Q2_UnitType_SwingOrientation Is Nothing Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_OperationVenting Is Nothing Then
                QV3_UnitType_OperationVentingAnswer = Q3_UnitType_OperationVenting.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Only the question pass runs here. No product type or dimension is cached by this class.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            Call InitQuestions1()

        End Sub
    End Class

#End Region

#Region "WindowInfo_WNAIV549"

    ''' <summary>
    ''' Window info cache for window
    ''' </summary>
    Private Class WindowInfo_WNAIV549
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Field set identical to WindowInfo_WNAIV548. Each class keeps its own copies, so filling
        ''' one never fills another.
        ''' </summary>
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_SwingOrientation As WeltaRia.Question
        Public QV2_UnitType_SwingOrientationAnswer As String
        Public Q3_UnitType_OperationVenting As WeltaRia.Question
        Public QV3_UnitType_OperationVentingAnswer As String


        ''' <summary>
        ''' Caches questions: Window: (QG: 'Unit Type': Q: "Swing Orientation", Q: "Operation / Venting"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' Window-level lookup by the exact group and question names used again in the parent
            ' fallback.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
                Q3_UnitType_OperationVenting = Group1_UnitType.Questions.Item("Operation / Venting")
            End If

            ' The parent fallback runs per question, only for names the window's own group did not
            ' return.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", Nothing, Q2_UnitType_SwingOrientation)
                End If
                If Q3_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", Nothing, Q3_UnitType_OperationVenting)
                End If
            End If
            ' Unresolved questions leave their answer field Nothing.
            If Not Q2_UnitType_SwingOrientation Is Nothing Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_OperationVenting Is Nothing Then
                QV3_UnitType_OperationVentingAnswer = Q3_UnitType_OperationVenting.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Caches the two 'Unit Type' answers at construction time and nothing more.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            Call InitQuestions1()

        End Sub
    End Class

#End Region

#Region "WindowInfo_WNAIV550"

    ''' <summary>
    ''' Window info cache for window
    ''' </summary>
    Private Class WindowInfo_WNAIV550
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Another copy of the same 'Unit Type' field layout, populated independently of the
        ''' classes above.
        ''' </summary>
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_SwingOrientation As WeltaRia.Question
        Public QV2_UnitType_SwingOrientationAnswer As String
        Public Q3_UnitType_OperationVenting As WeltaRia.Question
        Public QV3_UnitType_OperationVentingAnswer As String


        ''' <summary>
        ''' Caches questions: Window: (QG: 'Unit Type': Q: "Swing Orientation", Q: "Operation / Venting"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' Nothing from this fetch leaves both question fields unset for the parent step.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
                Q3_UnitType_OperationVenting = Group1_UnitType.Questions.Item("Operation / Venting")
            End If

            ' The parent is asked only when it exists and only for questions still Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", Nothing, Q2_UnitType_SwingOrientation)
                End If
                If Q3_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", Nothing, Q3_UnitType_OperationVenting)
                End If
            End If
            ' Answers are snapshots read now, not live values.
            If Not Q2_UnitType_SwingOrientation Is Nothing Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_OperationVenting Is Nothing Then
                QV3_UnitType_OperationVentingAnswer = Q3_UnitType_OperationVenting.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Builds the cache in one question pass, with oWindow assigned first so the guard in
        ''' InitQuestions1 passes.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            Call InitQuestions1()

        End Sub
    End Class

#End Region

#Region "WindowInfo_WNAIV223"

    ''' <summary>
    ''' Window info cache for window
    ''' </summary>
    Private Class WindowInfo_WNAIV223
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' The window's own 'Hardware' group. It stays Nothing if only the parent supplies the
        ''' question.
        ''' </summary>
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_BoreBackset As WeltaRia.Question
        ''' <summary>
        ''' Backend name of the 'Bore Backset' answer at construction, or Nothing when neither level
        ''' has the question.
        ''' </summary>
        Public QV2_Hardware_BoreBacksetAnswer As String


        ''' <summary>
        ''' Caches questions: Window: (QG: 'Hardware': Q: "Bore Backset"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' Single-question lookup: try the window's 'Hardware' group first, then the parent's,
            ' if the window gives nothing.
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_BoreBackset = Group1_Hardware.Questions.Item("Bore Backset")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Hardware_BoreBackset Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Backset", Nothing, Q2_Hardware_BoreBackset)
                End If
            End If
            ' Copied only when one of the two lookups found the question.
            If Not Q2_Hardware_BoreBackset Is Nothing Then
                QV2_Hardware_BoreBacksetAnswer = Q2_Hardware_BoreBackset.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Caches the one Hardware answer eagerly during construction.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            Call InitQuestions1()

        End Sub
    End Class

#End Region

#Region "WindowInfo_WNAIV222"

    ''' <summary>
    ''' Window info cache for window
    ''' </summary>
    Private Class WindowInfo_WNAIV222
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Shared 'Hardware' group reference for both questions below. It is Nothing when the
        ''' window lacks the group.
        ''' </summary>
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_BoreHeight As WeltaRia.Question
        Public QV2_Hardware_BoreHeightAnswer As String
        Public Q4_Hardware_HardwareType As WeltaRia.Question
        Public QV4_Hardware_HardwareTypeAnswer As String
        ''' <summary>
        ''' Dimension field numbered in the same running count as the questions (Q2, D3, Q4). Unlike
        ''' the questions, it has no group field.
        ''' </summary>
        Public D3_CallHeight As WeltaRia.Dimension
        ''' <summary>
        ''' Backend answer name of the dimension, read once at construction. It is Nothing when the
        ''' dimension is not found.
        ''' </summary>
        Public DV3_CallHeightAnswer As String


        ''' <summary>
        ''' Caches questions: Window: (QG: 'Hardware': Q: "Bore Height", Q: "Hardware Type"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                ' Both Hardware questions come from one group fetch, and each missing one is
                ' retried on the parent below.
                Q2_Hardware_BoreHeight = Group1_Hardware.Questions.Item("Bore Height")
                Q4_Hardware_HardwareType = Group1_Hardware.Questions.Item("Hardware Type")
            End If

            ' Per-question parent fallback, skipped when the window has no parent.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Hardware_BoreHeight Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Height", Nothing, Q2_Hardware_BoreHeight)
                End If
                If Q4_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", Nothing, Q4_Hardware_HardwareType)
                End If
            End If
            ' The two answers are copied independently of each other.
            If Not Q2_Hardware_BoreHeight Is Nothing Then
                QV2_Hardware_BoreHeightAnswer = Q2_Hardware_BoreHeight.CurrentAnswerBackendName
            End If
            If Not Q4_Hardware_HardwareType Is Nothing Then
                QV4_Hardware_HardwareTypeAnswer = Q4_Hardware_HardwareType.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Caches dimensions: Window: (D: "Call Height"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            Dim oDimension As WeltaRia.Dimension

            If oWindow Is Nothing Then Exit Sub

            ' Asks only oWindow. Unlike the question lookups, this method adds no ParentWindow
            ' step of its own, and the field passed last is the one FindDimension is expected to
            ' fill.
            oWindow.FindDimension("Call Height", D3_CallHeight)
            ' The answer is read only when the dimension was found. Otherwise DV3_CallHeightAnswer
            ' stays Nothing.
            If Not D3_CallHeight Is Nothing Then
                DV3_CallHeightAnswer = D3_CallHeight.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Questions are cached before the dimension. The two passes write separate fields, so
        ''' neither result depends on the other.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            Call InitQuestions1()

            Call InitDimensions()

        End Sub

    End Class

#End Region

#Region "WindowInfo_WNAIV432"

    ''' <summary>
    ''' Window info cache for window
    ''' </summary>
    Private Class WindowInfo_WNAIV432
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' First of four flag pairs. Each NotSet field starts True beside a False value, and the
        ''' constructor below sets none of them.
        ''' </summary>
        Public CFNotSet_AcI532Chngw As Boolean = True
        Public CF_AcI532Chngw As Boolean
        Public CFNotSet_AcI532Cstkw As Boolean = True
        Public CF_AcI532Cstkw As Boolean
        Public CFNotSet_AcI532Cwhng As Boolean = True
        Public CF_AcI532Cwhng As Boolean
        Public CFNotSet_AcI532Cwstk As Boolean = True
        Public CF_AcI532Cwstk As Boolean
        ''' <summary>
        ''' The window's own 'Color / Finish' group. All six colour questions below come from this
        ''' single fetch when it exists.
        ''' </summary>
        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_Paint As WeltaRia.Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q3_ColorFinish_PaintColor As WeltaRia.Question
        Public QV3_ColorFinish_PaintColorAnswer As String
        Public Q4_ColorFinish_InteriorPaintColor As WeltaRia.Question
        Public QV4_ColorFinish_InteriorPaintColorAnswer As String
        Public Q5_ColorFinish_InteriorColor As WeltaRia.Question
        Public QV5_ColorFinish_InteriorColorAnswer As String
        Public Q6_ColorFinish_InteriorFramePaintColors As WeltaRia.Question
        Public QV6_ColorFinish_InteriorFramePaintColorsAnswer As String
        Public Q7_ColorFinish_InteriorPostColor As WeltaRia.Question
        Public QV7_ColorFinish_InteriorPostColorAnswer As String
        Public Group8_UnitType As WeltaRia.QuestionGroup
        Public Q9_UnitType_SwingOrientation As WeltaRia.Question
        Public QV9_UnitType_SwingOrientationAnswer As String
        ''' <summary>
        ''' Second, separately stored 'Frame' group reference, filled by InitQuestions3.
        ''' </summary>
        Public Group10_Frame As WeltaRia.QuestionGroup
        Public Q11_Frame_PolyflexStrip As WeltaRia.Question
        ''' <summary>
        ''' Backend name of the 'Polyflex Strip' answer at construction, or Nothing when it is not
        ''' found.
        ''' </summary>
        Public QV11_Frame_PolyflexStripAnswer As String


        ''' <summary>
        ''' Caches questions: Window: (QG: 'Color / Finish': Q: "Paint", Q: "Paint Color", Q: "Interior Paint Color", Q: "Interior Color", Q: "Interior Frame Paint Colors", Q: "Interior Post Color"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' The group name contains a slash and spaces. The same literal appears here and in all
            ' six parent lookups, so renaming it means changing seven strings.
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Not Group1_ColorFinish Is Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions.Item("Paint")
                Q3_ColorFinish_PaintColor = Group1_ColorFinish.Questions.Item("Paint Color")
                Q4_ColorFinish_InteriorPaintColor = Group1_ColorFinish.Questions.Item("Interior Paint Color")
                Q5_ColorFinish_InteriorColor = Group1_ColorFinish.Questions.Item("Interior Color")
                Q6_ColorFinish_InteriorFramePaintColors = Group1_ColorFinish.Questions.Item("Interior Frame Paint Colors")
                Q7_ColorFinish_InteriorPostColor = Group1_ColorFinish.Questions.Item("Interior Post Color")
            End If

            ' Six independent parent fallbacks. For example, if the window's group returns only
            ' 'Paint' and 'Paint Color', the other four come from the parent or remain Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", Nothing, Q2_ColorFinish_Paint)
                End If
                If Q3_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", Nothing, Q3_ColorFinish_PaintColor)
                End If
                If Q4_ColorFinish_InteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", Nothing, Q4_ColorFinish_InteriorPaintColor)
                End If
                If Q5_ColorFinish_InteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", Nothing, Q5_ColorFinish_InteriorColor)
                End If
                If Q6_ColorFinish_InteriorFramePaintColors Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Frame Paint Colors", Nothing, Q6_ColorFinish_InteriorFramePaintColors)
                End If
                If Q7_ColorFinish_InteriorPostColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Post Color", Nothing, Q7_ColorFinish_InteriorPostColor)
                End If
            End If
            ' Each of the six answers is copied only when its own question was found, so any
            ' subset of them can be Nothing.
            If Not Q2_ColorFinish_Paint Is Nothing Then
                QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Not Q3_ColorFinish_PaintColor Is Nothing Then
                QV3_ColorFinish_PaintColorAnswer = Q3_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Not Q4_ColorFinish_InteriorPaintColor Is Nothing Then
                QV4_ColorFinish_InteriorPaintColorAnswer = Q4_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            End If
            If Not Q5_ColorFinish_InteriorColor Is Nothing Then
                QV5_ColorFinish_InteriorColorAnswer = Q5_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            If Not Q6_ColorFinish_InteriorFramePaintColors Is Nothing Then
                QV6_ColorFinish_InteriorFramePaintColorsAnswer = Q6_ColorFinish_InteriorFramePaintColors.CurrentAnswerBackendName
            End If
            If Not Q7_ColorFinish_InteriorPostColor Is Nothing Then
                QV7_ColorFinish_InteriorPostColorAnswer = Q7_ColorFinish_InteriorPostColor.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Caches questions: Window: (QG: 'Unit Type': Q: "Swing Orientation"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' 'Unit Type' is fetched again into this class's own Group8 field. Each WindowInfo
            ' class resolves its groups independently.
            Group8_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group8_UnitType Is Nothing Then
                Q9_UnitType_SwingOrientation = Group8_UnitType.Questions.Item("Swing Orientation")
            End If

            ' Swing orientation falls back to the parent only when the window's group did not
            ' supply it.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q9_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", Nothing, Q9_UnitType_SwingOrientation)
                End If
            End If
            If Not Q9_UnitType_SwingOrientation Is Nothing Then
                QV9_UnitType_SwingOrientationAnswer = Q9_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Caches questions: Window: (QG: 'Frame': Q: "Polyflex Strip"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' Same 'Frame' group name as WindowInfo_WNAIV528 uses, stored separately here in
            ' Group10_Frame.
            Group10_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group10_Frame Is Nothing Then
                Q11_Frame_PolyflexStrip = Group10_Frame.Questions.Item("Polyflex Strip")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                If Q11_Frame_PolyflexStrip Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", Nothing, Q11_Frame_PolyflexStrip)
                End If
            End If
            ' The answer stays Nothing when neither the window nor its parent has 'Polyflex
            ' Strip'.
            If Not Q11_Frame_PolyflexStrip Is Nothing Then
                QV11_Frame_PolyflexStripAnswer = Q11_Frame_PolyflexStrip.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Runs three question passes and reads no product type. The four flag pairs keep their
        ''' initial values after construction.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            Call InitQuestions1()
            Call InitQuestions2()
            Call InitQuestions3()

        End Sub
    End Class

#End Region

#Region "WindowInfo_WNAIV625"

    ''' <summary>
    ''' Window info cache for window
    ''' </summary>
    Private Class WindowInfo_WNAIV625
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' The window's own 'Frame' group. It is Nothing if the Sill Type question is found only
        ''' through the parent.
        ''' </summary>
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_SillType As WeltaRia.Question
        Public QV2_Frame_SillTypeAnswer As String
        ''' <summary>
        ''' The window's own 'Door Panel' group, filled by InitQuestions2 independently of the Frame
        ''' lookup.
        ''' </summary>
        Public Group3_DoorPanel As WeltaRia.QuestionGroup
        Public Q4_DoorPanel_StandardGlazingType As WeltaRia.Question
        Public QV4_DoorPanel_StandardGlazingTypeAnswer As String


        ''' <summary>
        ''' Caches questions: Window: (QG: 'Frame': Q: "Sill Type"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' Window-first lookup of the single Frame question, with the parent tried below only
            ' on a miss.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", Nothing, Q2_Frame_SillType)
                End If
            End If
            ' Copied only when the Sill Type question was found at one of the two levels.
            If Not Q2_Frame_SillType Is Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Caches questions: Window: (QG: 'Door Panel': Q: "Standard Glazing Type"), 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            Dim oTempGroup As WeltaRia.QuestionGroup

            If oWindow Is Nothing Then Exit Sub

            ' Same two-level pattern for 'Standard Glazing Type'. The result is independent of the
            ' Frame lookup above.
            Group3_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group3_DoorPanel Is Nothing Then
                Q4_DoorPanel_StandardGlazingType = Group3_DoorPanel.Questions.Item("Standard Glazing Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                If Q4_DoorPanel_StandardGlazingType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", Nothing, Q4_DoorPanel_StandardGlazingType)
                End If
            End If
            ' The answer is read only for a found question, as a snapshot taken at construction.
            If Not Q4_DoorPanel_StandardGlazingType Is Nothing Then
                QV4_DoorPanel_StandardGlazingTypeAnswer = Q4_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Builds this cache with two question passes, in an order that does not matter because
        ''' they write separate fields.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            Call InitQuestions1()
            Call InitQuestions2()

        End Sub
    End Class

#End Region

End Class
