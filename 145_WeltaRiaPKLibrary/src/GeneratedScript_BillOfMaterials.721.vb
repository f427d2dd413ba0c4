Imports System
Imports System.Math
Imports WeltaRia
Imports Microsoft.VisualBasic

Imports ZALDETIA.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Class WindowInfo_WNAIV956 (Window code variables and questions)"

    ''' <summary>
    ''' All lookups happen in the constructor. The cached answer reflects the window's state at that
    ''' moment.
    ''' </summary>
    Private Class WindowInfo_WNAIV956
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        ''' <summary>
        ''' Each CFNotSet_/CF_ pair starts as True/False. Nothing in this class changes them after
        ''' construction.
        ''' </summary>
        Public CFNotSet_IsToplitePresent As Boolean = True
        Public CF_IsToplitePresent As Boolean

        Public CFNotSet_IsClientM8733 As Boolean = True
        Public CF_IsClientM8733 As Boolean

        Public Group1_Frame As QuestionGroup

        ''' <summary>
        ''' The QV string is set only when the question was found here or on the parent. Otherwise
        ''' it is Nothing, not an empty string.
        ''' </summary>
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            ' With no window, every field keeps its default: groups, questions and answers stay
            ' Nothing.
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = oWindow.QuestionGroups("Frame")

            ' The Frame group may be absent. Then the question stays Nothing here and is looked up
            ' on the parent below.
            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions("Interior Frame Material")
            End If

            ' Only the direct ParentWindow is asked, and only when one exists. A window without a
            ' parent relies on its own groups alone.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                ' The parent is asked only for a question still Nothing after the own-group
                ' lookup, so a question on this window always wins over the parent's. The last
                ' argument receives the question found. If none is found the field stays Nothing
                ' and its answer below is not read.
                If Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", QGroup_TMP, Me.Q2_Frame_InteriorFrameMaterial)
            End If

            If Me.Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                ' The backend name is read once, at construction. A later change of answer shows
                ' on the Question object held above but not in this string.
                Me.QV2_Frame_InteriorFrameMaterialAnswer = Me.Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow must be assigned before InitQuestions1, which reads it. Nothing is accepted and
        ''' yields an object whose fields all keep their defaults.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Stores the window, then caches the Interior Frame Material answer.
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV1063 (Window code variables and questions)"

    ''' <summary>
    ''' Caches the series ID and the Luma Extension Material answer, taken from this window or else
    ''' its parent.
    ''' </summary>
    Private Class WindowInfo_WNAIV1063
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        'The following field caches the series ID of the window.
        Public iSeriesID As Integer

        ''' <summary>
        ''' Starts True while CF_AcI1062Cregular starts False. No code in this class changes either.
        ''' </summary>
        Public CFNotSet_AcI1062Cregular As Boolean = True
        Public CF_AcI1062Cregular As Boolean

        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_LumaExtensionMaterial As Question
        Public QV2_Frame_LumaExtensionMaterialAnswer As String

        ''' <summary>
        ''' Run before InitQuestions1, but the two are independent. Each returns early when oWindow
        ''' is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' SeriesID is copied once. With no window, iSeriesID stays 0.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                ' Read only when the Frame group exists. Otherwise the parent fallback below is
                ' the only source.
                Me.Q2_Frame_LumaExtensionMaterial = Me.Group1_Frame.Questions("Luma Extension Material")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                If Me.Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", QGroup_TMP, Me.Q2_Frame_LumaExtensionMaterial)
            End If

            If Me.Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                Me.QV2_Frame_LumaExtensionMaterialAnswer = Me.Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow is set first because both init methods read it. Neither reads what the other
        ''' writes, so their order does not change the result.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            ' Series ID first, then the Luma Extension Material answer.
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV842 (Window code variables and questions)"

    Private Class WindowInfo_WNAIV842
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        Public CFNotSet_AcI1062Cregular As Boolean = True
        Public CF_AcI1062Cregular As Boolean

        ''' <summary>
        ''' Only the window is stored. This class does no question or series lookup, and its flag
        ''' pair keeps its initial values.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV1064 (Window code variables and questions)"

    Private Class WindowInfo_WNAIV1064
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        'The following field caches the series ID of the window.
        Public iSeriesID As Integer

        Public CFNotSet_AcI1062Cregular As Boolean = True
        Public CF_AcI1062Cregular As Boolean

        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        ''' <summary>
        ''' Same pattern as the material answer: QV3 is Nothing when Base Jamb Depth is found
        ''' nowhere.
        ''' </summary>
        Public Q3_Frame_BaseJambDepth As Question
        Public QV3_Frame_BaseJambDepthAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions("Interior Frame Material")
                Me.Q3_Frame_BaseJambDepth = Me.Group1_Frame.Questions("Base Jamb Depth")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' QGroup_TMP is shared by every fallback call in this block. Each call may
                ' overwrite it, and it is dropped when the block ends.
                Dim QGroup_TMP As QuestionGroup = Nothing

                If Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", QGroup_TMP, Me.Q2_Frame_InteriorFrameMaterial)
                ' Each question falls back on its own. Interior Frame Material can come from this
                ' window while Base Jamb Depth comes from the parent, or the reverse.
                If Me.Q3_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", QGroup_TMP, Me.Q3_Frame_BaseJambDepth)
            End If

            If Me.Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                Me.QV2_Frame_InteriorFrameMaterialAnswer = Me.Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Me.Q3_Frame_BaseJambDepth IsNot Nothing Then
                Me.QV3_Frame_BaseJambDepthAnswer = Me.Q3_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            ' Series ID first, then both Frame answers.
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV835 (Window code variables and questions)"

    ''' <summary>
    ''' Caches four Frame answers: three text answers and one float value.
    ''' </summary>
    Private Class WindowInfo_WNAIV835
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        'The following field caches the series ID of the window.
        Public iSeriesID As Integer

        Public CFNotSet_AcI1062Cregular As Boolean = True
        Public CF_AcI1062Cregular As Boolean

        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Stays -1 when "Custom Jamb Overall Width" is found neither on this window nor on its
        ''' parent. The text answers beside it stay Nothing in that case instead.
        ''' </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1
        Public Q5_Frame_BaseJambDepth As Question
        Public QV5_Frame_BaseJambDepthAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                ' All four questions come from the same Frame group when it exists. When it does
                ' not, all four are left for the parent fallback.
                Me.Q2_Frame_JambWidth = Me.Group1_Frame.Questions("Jamb Width")
                Me.Q3_Frame_OtherJambExtensionWidth = Me.Group1_Frame.Questions("Other Jamb Extension Width")
                Me.Q4_Frame_CustomJambOverallWidthFreeNumeric = Me.Group1_Frame.Questions("Custom Jamb Overall Width")
                Me.Q5_Frame_BaseJambDepth = Me.Group1_Frame.Questions("Base Jamb Depth")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                If Me.Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", QGroup_TMP, Me.Q2_Frame_JambWidth)
                If Me.Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", QGroup_TMP, Me.Q3_Frame_OtherJambExtensionWidth)
                If Me.Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", QGroup_TMP, Me.Q4_Frame_CustomJambOverallWidthFreeNumeric)
                ' Four separate fallbacks. A missing Frame group on this window sends all four
                ' questions to the parent.
                If Me.Q5_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", QGroup_TMP, Me.Q5_Frame_BaseJambDepth)
            End If

            If Me.Q2_Frame_JambWidth IsNot Nothing Then
                Me.QV2_Frame_JambWidthAnswer = Me.Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Me.Q3_Frame_OtherJambExtensionWidth IsNot Nothing Then
                Me.QV3_Frame_OtherJambExtensionWidthAnswer = Me.Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Me.Q4_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
                ' Free numeric question: the float value is cached, not a backend name.
                Me.QV4_Frame_CustomJambOverallWidthFloatValue = Me.Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Me.Q5_Frame_BaseJambDepth IsNot Nothing Then
                Me.QV5_Frame_BaseJambDepthAnswer = Me.Q5_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            ' Series ID first, then the four Frame answers. A Nothing window leaves all of them at
            ' their defaults.
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV836 (Window code variables and questions)"

    Private Class WindowInfo_WNAIV836
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        Public CFNotSet_IsInstLength8421 As Boolean = True
        Public CF_IsInstLength8421 As Boolean

        ''' <summary>
        ''' Four flag pairs, each starting True/False. None is touched by the constructor.
        ''' </summary>
        Public CFNotSet_AcI1062Cregular As Boolean = True
        Public CF_AcI1062Cregular As Boolean

        Public CFNotSet_IsInstLength842E1 As Boolean = True
        Public CF_IsInstLength842E1 As Boolean

        Public CFNotSet_isInstMid84211L As Boolean = True
        Public CF_isInstMid84211L As Boolean

        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        ''' <summary>
        ''' Same lookup as in the other Frame classes: own group first, then the parent, then read
        ''' the answer.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions("Interior Frame Material")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                If Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", QGroup_TMP, Me.Q2_Frame_InteriorFrameMaterial)
            End If

            If Me.Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                Me.QV2_Frame_InteriorFrameMaterialAnswer = Me.Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Only InitQuestions1 runs; this class caches no series ID.
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV837 (Window code variables and questions)"

    Private Class WindowInfo_WNAIV837
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        'The following field caches the series ID of the window.
        Public iSeriesID As Integer

        ''' <summary>
        ''' Three flag pairs, each starting True/False. The constructor leaves them as they are.
        ''' </summary>
        Public CFNotSet_IsInstLength8422 As Boolean = True
        Public CF_IsInstLength8422 As Boolean

        Public CFNotSet_IsInstLength842E2 As Boolean = True
        Public CF_IsInstLength842E2 As Boolean

        Public CFNotSet_isInstMid84221L As Boolean = True
        Public CF_isInstMid84221L As Boolean

        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Own Frame group first, parent only for a missing question. The answer is read once at
        ''' the end.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions("Interior Frame Material")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                If Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", QGroup_TMP, Me.Q2_Frame_InteriorFrameMaterial)
            End If

            If Me.Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                Me.QV2_Frame_InteriorFrameMaterialAnswer = Me.Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            ' With a Nothing window, both init calls return early and every field keeps its
            ' default.
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV838 (Window code variables and questions)"

    Private Class WindowInfo_WNAIV838
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        'The following field caches the series ID of the window.
        Public iSeriesID As Integer

        Public CFNotSet_IsInstLength8423 As Boolean = True
        Public CF_IsInstLength8423 As Boolean

        Public CFNotSet_IsInstLength842E3 As Boolean = True
        Public CF_IsInstLength842E3 As Boolean

        Public CFNotSet_isInstMid84231L As Boolean = True
        Public CF_isInstMid84231L As Boolean

        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Same three steps as the other Frame lookups. A Nothing window exits before any group is
        ''' read.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions("Interior Frame Material")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                If Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", QGroup_TMP, Me.Q2_Frame_InteriorFrameMaterial)
            End If

            If Me.Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                Me.QV2_Frame_InteriorFrameMaterialAnswer = Me.Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow is assigned before both init calls. Series ID and answers are read from it once.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV839 (Window code variables and questions)"

    Private Class WindowInfo_WNAIV839
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        'The following field caches the series ID of the window.
        Public iSeriesID As Integer

        Public CFNotSet_IsInstLength8424 As Boolean = True
        Public CF_IsInstLength8424 As Boolean

        Public CFNotSet_IsInstLength842E4 As Boolean = True
        Public CF_IsInstLength842E4 As Boolean

        Public CFNotSet_isInstMid84241L As Boolean = True
        Public CF_isInstMid84241L As Boolean

        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Same three steps. Without a parent, a missing Frame group leaves the answer Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions("Interior Frame Material")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                If Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", QGroup_TMP, Me.Q2_Frame_InteriorFrameMaterial)
            End If

            If Me.Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                Me.QV2_Frame_InteriorFrameMaterialAnswer = Me.Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Same order as the other constructors: window first, then series ID, then questions.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV1082 (Window code variables and questions)"

    ''' <summary>
    ''' Caches only the series ID; no questions are read.
    ''' </summary>
    Private Class WindowInfo_WNAIV1082
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        'The following field caches the series ID of the window.
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' InitOtherFields returns early on a Nothing window, leaving iSeriesID at 0.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Only the series ID is cached.
            InitOtherFields()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV1084 (Window code variables and questions)"

    ''' <summary>
    ''' Caches two Frame answers and no series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIV1084
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_LumaExteriorFrameExtension As Question
        Public QV2_Frame_LumaExteriorFrameExtensionAnswer As String
        Public Q3_Frame_SillExtension As Question
        Public QV3_Frame_SillExtensionAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                ' Both questions come from the Frame group when it exists. Each one left Nothing
                ' falls back separately below.
                Me.Q2_Frame_LumaExteriorFrameExtension = Me.Group1_Frame.Questions("Luma Exterior Frame Extension")
                Me.Q3_Frame_SillExtension = Me.Group1_Frame.Questions("Sill Extension")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                If Me.Q2_Frame_LumaExteriorFrameExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Exterior Frame Extension", QGroup_TMP, Me.Q2_Frame_LumaExteriorFrameExtension)
                ' Sill Extension falls back independently of the Luma Exterior Frame Extension
                ' question.
                If Me.Q3_Frame_SillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", QGroup_TMP, Me.Q3_Frame_SillExtension)
            End If

            If Me.Q2_Frame_LumaExteriorFrameExtension IsNot Nothing Then
                Me.QV2_Frame_LumaExteriorFrameExtensionAnswer = Me.Q2_Frame_LumaExteriorFrameExtension.CurrentAnswerBackendName
            End If
            If Me.Q3_Frame_SillExtension IsNot Nothing Then
                Me.QV3_Frame_SillExtensionAnswer = Me.Q3_Frame_SillExtension.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window, then caches both Frame answers.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV901 (Window code variables and questions)"

    ''' <summary>
    ''' Caches the Glazing Method answer from the Glass group.
    ''' </summary>
    Private Class WindowInfo_WNAIV901
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        Public Group1_Glass As QuestionGroup

        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' The Glass group may be absent on this window. The parent fallback then supplies the
            ' question, if the parent has it.
            Me.Group1_Glass = oWindow.QuestionGroups("Glass")

            If Me.Group1_Glass IsNot Nothing Then
                Me.Q2_Glass_GlazingMethod = Me.Group1_Glass.Questions("Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                ' The fallback uses group "Glass", the same group searched on this window above.
                If Me.Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", QGroup_TMP, Me.Q2_Glass_GlazingMethod)
            End If

            If Me.Q2_Glass_GlazingMethod IsNot Nothing Then
                Me.QV2_Glass_GlazingMethodAnswer = Me.Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window, then caches the Glazing Method answer.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV892 (Window code variables and questions)"

    ''' <summary>
    ''' Caches the Base Color answer. The group and the question share the name "Base Color".
    ''' </summary>
    Private Class WindowInfo_WNAIV892
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        Public Group1_BaseColor As QuestionGroup

        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' The Base Color group may be absent. The question is then looked up on the parent.
            Me.Group1_BaseColor = oWindow.QuestionGroups("Base Color")

            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_BaseColor = Me.Group1_BaseColor.Questions("Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                ' First argument is the group name, second the question name. Both happen to be
                ' "Base Color".
                If Me.Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", QGroup_TMP, Me.Q2_BaseColor_BaseColor)
            End If

            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Me.Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window, then caches the Base Color answer.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV893 (Window code variables and questions)"

    ''' <summary>
    ''' Same lookup as WindowInfo_WNAIV892.
    ''' </summary>
    Private Class WindowInfo_WNAIV893
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        Public Group1_BaseColor As QuestionGroup

        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Checked for Nothing before its Questions are read. A missing group sends the lookup
            ' to the parent.
            Me.Group1_BaseColor = oWindow.QuestionGroups("Base Color")

            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_BaseColor = Me.Group1_BaseColor.Questions("Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QGroup_TMP As QuestionGroup = Nothing

                ' Group and question are both named "Base Color", as in the lookup on this window.
                If Me.Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", QGroup_TMP, Me.Q2_BaseColor_BaseColor)
            End If

            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Me.Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window, then caches the Base Color answer.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV745 (Window code variables and questions)"

    ''' <summary>
    ''' Caches only the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIV745
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        'The following field caches the series ID of the window.
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Only InitOtherFields runs; no question groups are read.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Only the series ID is cached.
            InitOtherFields()
        End Sub
    End Class

#End Region

#Region "Class WindowInfo_WNAIV754 (Window code variables and questions)"

    Partial Private Class WindowInfo_WNAIV754
        'This class caches window-specific objects
        '   Use it for objects only specific to the current window

        'Fields/attributes of the object represent Window Codes mapped to an object
        '   Use IsXXXX code to test for Window Codes

        Public oWindow As AWindow

        'The following field caches the series ID of the window.
        Public iSeriesID As Integer

        'The following field caches the product type of the window.
        Public iPType As ProductTypes

        ''' <summary>
        ''' These pairs have no initializer, so both flags of each pair start False.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean

        Public CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing As Boolean
        Public CF_isQuestVisibleGlassExteriorPanelGlassPurchasing As Boolean

        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        Public CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing As Boolean
        Public CF_isQuestVisibleGlassInteriorPanelGlassPurchasing As Boolean

        Public CFNotSet_ValidateExtGlassThicknessIsAtMinimum As Boolean
        Public CF_ValidateExtGlassThicknessIsAtMinimum As Boolean

        Public CFNotSet_isQuestVisibleGlassGlassPurchasing As Boolean
        Public CF_isQuestVisibleGlassGlassPurchasing As Boolean

        Public CFNotSet_DoesAssemblyNameContainSliderLeft As Boolean
        Public CF_DoesAssemblyNameContainSliderLeft As Boolean

        Public CFNotSet_DoesAssemblyNameContainSliderRight As Boolean
        Public CF_DoesAssemblyNameContainSliderRight As Boolean

        ''' <summary>
        ''' Each Q field holds the live question, and the matching QV field holds a cached answer
        ''' string. Both stay Nothing until assigned.
        ''' </summary>
        Public Group1_Garden As QuestionGroup

        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String

        Public Group3_Glass As QuestionGroup

        Public Q4_Glass_DMAGlassVintage As Question
        Public QV4_Glass_DMAGlassVintageAnswer As String
        Public Q7_Glass_GlassType As Question
        Public QV7_Glass_GlassTypeAnswer As String
        Public Q8_Glass_ExteriorPanelGlassPurchasing As Question
        Public QV8_Glass_ExteriorPanelGlassPurchasingAnswer As String
        Public Q9_Glass_InteriorPanelGlassPurchasing As Question
        Public QV9_Glass_InteriorPanelGlassPurchasingAnswer As String
        Public Q10_Glass_ExteriorPanelGlassType As Question
        Public QV10_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q11_Glass_InteriorPanelGlassType As Question
        Public QV11_Glass_InteriorPanelGlassTypeAnswer As String
        Public Q12_Glass_GlazingMethod As Question
        Public QV12_Glass_GlazingMethodAnswer As String
        Public Q15_Glass_GlassPurchasing As Question
        Public QV15_Glass_GlassPurchasingAnswer As String

        ''' <summary>
        ''' The UnitType group and its two questions stay Nothing until assigned.
        ''' </summary>
        Public Group13_UnitType As QuestionGroup

        Public Q14_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV14_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Q17_UnitType_OperatingPanelExteriorView As Question
        Public QV17_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Each dimension is paired with its cached value. The Single values start at 0 until
        ''' something assigns them.
        ''' </summary>
        Public D5_CallWidthFree As Dimension
        Public DV5_CallWidthValue As Single
        Public D6_CallHeightFree As Dimension
        Public DV6_CallHeightValue As Single

        ''' <summary>
        ''' Copies series ID and product type once. With no window, both keep their defaults: 0 and
        ''' the zero value of ProductTypes.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub

    End Class

#End Region

End Class
