' Holds private nested classes that each take an AWindow and copy selected facts from it into
' public fields when constructed. The constructor stores the window first, then calls
' InitOtherFields for the series ID and, in some classes, the base product type. It then calls one
' or more InitQuestionsN methods. Each of these finds a question by group name and question name
' on the window, falls back to the parent window's FindQuestion when that lookup fails, and copies
' the current answer into a QV field. Values are read once during construction and are not
' refreshed afterwards, so a later change to an answer on the window is not reflected in an
' existing instance.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Captures the "Slider Solar Heat Gain Coefficient" answer from the "Glass" group as a Single.
    ''' It has no InitOtherFields, so it records no series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE1133
        Public oWindow As AWindow
        Public Group1_Glass As QuestionGroup
        ''' <summary>
        ''' Resolved question object; stays Nothing when neither the window nor its parent yields a
        ''' match.
        ''' </summary>
        Public Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1 and keeps that value when the window is Nothing or the question cannot be
        ''' resolved. For example, if no Glass group exists locally and there is no parent window,
        ''' readers see -1 rather than a real coefficient.
        ''' </summary>
        Public QV2_Glass_SliderSolarHeatGainCoefficientFloatValue As Single = CType(-1.0!, Single)
        ''' <summary>
        ''' Resolves the question in two stages: first the window's own "Glass" group, then a search
        ''' through ParentWindow only if the first stage produced nothing.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' A Nothing window leaves every field at its declared default instead of throwing on
            ' the member accesses below.
            If oWindow Is Nothing Then Return
            ' The group lookup can yield Nothing, which is why the question lookup on the next
            ' lines is guarded.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric = Group1_Glass.Questions("Slider Solar Heat Gain Coefficient")
            End If
            ' The parent fallback applies only when a parent exists; without one, a failed local
            ' lookup leaves the question field Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Skipped when the local lookup already succeeded, so a question on the window
                ' itself takes precedence over one on the parent. The field is handed to
                ' FindQuestion and re-checked afterwards; tmpQG receives the group and is then
                ' dropped.
                If Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Slider Solar Heat Gain Coefficient", tmpQG, Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric)
            End If
            ' Reads the value only from a resolved question; otherwise the -1 default from the
            ' declaration stays in place.
            If Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric IsNot Nothing Then
                QV2_Glass_SliderSolarHeatGainCoefficientFloatValue = Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric.CurrentFloatValue
            End If
        End Sub
        ''' <summary>
        ''' Assigns oWindow before calling InitQuestions1, because that method reads the field and
        ''' returns early when it is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same shape and the same question lookup as WindowInfo_WNAIE1133, kept as a separate type
    ''' with its own fields.
    ''' </summary>
    Private Class WindowInfo_WNAIE1132
        Public oWindow As AWindow
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric As Question
        ''' <summary>
        ''' Same -1 default as the sibling class, kept when the question is not resolved.
        ''' </summary>
        Public QV2_Glass_SliderSolarHeatGainCoefficientFloatValue As Single = CType(-1.0!, Single)
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' Guard against a Nothing window, matching the constructor's tolerance of a Nothing
            ' argument.
            If oWindow Is Nothing Then Return
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric = Group1_Glass.Questions("Slider Solar Heat Gain Coefficient")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Parent search happens only after the window's own Glass group failed to supply
                ' the question.
                If Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Slider Solar Heat Gain Coefficient", tmpQG, Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric)
            End If
            If Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric IsNot Nothing Then
                ' Snapshot taken once; later edits to the answer on the window are not seen by
                ' this instance.
                QV2_Glass_SliderSolarHeatGainCoefficientFloatValue = Q2_Glass_SliderSolarHeatGainCoefficientFreeNumeric.CurrentFloatValue
            End If
        End Sub
        ''' <summary>
        ''' Stores the window before the lookup, which depends on it.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Records the window's series ID and the backend-name answer to "Luma Extension Material" in
    ''' the "Frame" group.
    ''' </summary>
    Private Class WindowInfo_WNAIE956
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when the window is Nothing, because InitOtherFields returns before assigning it.
        ''' </summary>
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question
        ''' <summary>
        ''' Left Nothing when the question cannot be found on the window or its parent.
        ''' </summary>
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Looks on the parent window only when the local Frame group did not provide the
                ' question.
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tmpQG, Q2_Frame_LumaExtensionMaterial)
            End If
            If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                ' Stores CurrentAnswerBackendName rather than any other form of the answer, so
                ' comparisons against this field must use the same form.
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Both init methods only read oWindow and write disjoint fields, so their relative order
        ''' does not matter; assigning oWindow first does.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNAIE956: series ID plus the Frame / "Luma Extension
    ''' Material" backend answer.
    ''' </summary>
    Private Class WindowInfo_WNAIE842
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question
        ''' <summary>
        ''' Nothing until a question is resolved and read.
        ''' </summary>
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Series ID copy; 0 if the window is Nothing.
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Parent fallback used only on a local miss; the local question wins when both
                ' windows define it.
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tmpQG, Q2_Frame_LumaExtensionMaterial)
            End If
            If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' oWindow must be set before either init call, since both test it for Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Another copy of the Frame / "Luma Extension Material" snapshot with the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE1064
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question
        ''' <summary>
        ''' Default Nothing remains when neither window level has the question.
        ''' </summary>
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' A parent match fills the field only when the local group lookup left it Nothing.
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tmpQG, Q2_Frame_LumaExtensionMaterial)
            End If
            If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Construction reads everything at once; there is no method to re-read the window later.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same Frame / "Luma Extension Material" snapshot pattern with the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE843
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Copied once at construction.
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Falls back to the parent window for the same group and question names used
                ' locally.
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tmpQG, Q2_Frame_LumaExtensionMaterial)
            End If
            If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same Frame / "Luma Extension Material" snapshot pattern with the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE844
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Parent search is skipped when the window's own Frame group already supplied the
                ' question.
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tmpQG, Q2_Frame_LumaExtensionMaterial)
            End If
            If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same Frame / "Luma Extension Material" snapshot pattern with the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE836
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Used only on a local miss, so the window's own answer takes precedence.
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tmpQG, Q2_Frame_LumaExtensionMaterial)
            End If
            If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same Frame / "Luma Extension Material" snapshot pattern with the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE837
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Parent lookup under the same names, used only when the local lookup failed.
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tmpQG, Q2_Frame_LumaExtensionMaterial)
            End If
            If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same Frame / "Luma Extension Material" snapshot pattern with the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE838
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Parent fallback, conditional on the local miss.
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tmpQG, Q2_Frame_LumaExtensionMaterial)
            End If
            If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same Frame / "Luma Extension Material" snapshot pattern with the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE839
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Parent fallback, conditional on the local miss.
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tmpQG, Q2_Frame_LumaExtensionMaterial)
            End If
            If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures two answers from two different groups, "Unit Type" / "Slider Panel Sets" and
    ''' "Frame" / "Complete Door", plus the series ID. Each answer is resolved by its own
    ''' InitQuestions method.
    ''' </summary>
    Private Class WindowInfo_WNAIE901
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SliderPanelSets As Question
        ''' <summary>
        ''' Nothing when "Slider Panel Sets" is not found on either window level.
        ''' </summary>
        Public QV2_UnitType_SliderPanelSetsAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_CompleteDoor As Question
        ''' <summary>
        ''' Nothing when "Complete Door" is not found on either window level.
        ''' </summary>
        Public QV4_Frame_CompleteDoorAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SliderPanelSets = Group1_UnitType.Questions("Slider Panel Sets")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Falls back to the parent for this question alone; the outcome does not affect
                ' the Frame lookup.
                If Q2_UnitType_SliderPanelSets Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", tmpQG, Q2_UnitType_SliderPanelSets)
            End If
            If Q2_UnitType_SliderPanelSets IsNot Nothing Then
                QV2_UnitType_SliderPanelSetsAnswer = Q2_UnitType_SliderPanelSets.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_CompleteDoor = Group3_Frame.Questions("Complete Door")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Parent search only when the window's own Frame group gave no "Complete Door"
                ' question.
                If Q4_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", tmpQG, Q4_Frame_CompleteDoor)
            End If
            If Q4_Frame_CompleteDoor IsNot Nothing Then
                ' Read only from a resolved question, so the field stays Nothing otherwise.
                QV4_Frame_CompleteDoorAnswer = Q4_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Runs the three init methods in sequence; they write separate fields, so only the earlier
        ''' assignment of oWindow is required first.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same two-question snapshot as WindowInfo_WNAIE901: Slider Panel Sets and Complete Door, plus
    ''' the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE899
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SliderPanelSets As Question
        Public QV2_UnitType_SliderPanelSetsAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_CompleteDoor As Question
        Public QV4_Frame_CompleteDoorAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SliderPanelSets = Group1_UnitType.Questions("Slider Panel Sets")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Unit Type fallback to the parent, independent of the Frame question.
                If Q2_UnitType_SliderPanelSets Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", tmpQG, Q2_UnitType_SliderPanelSets)
            End If
            If Q2_UnitType_SliderPanelSets IsNot Nothing Then
                QV2_UnitType_SliderPanelSetsAnswer = Q2_UnitType_SliderPanelSets.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_CompleteDoor = Group3_Frame.Questions("Complete Door")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Frame fallback to the parent, independent of the Unit Type question.
                If Q4_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", tmpQG, Q4_Frame_CompleteDoor)
            End If
            If Q4_Frame_CompleteDoor IsNot Nothing Then
                QV4_Frame_CompleteDoorAnswer = Q4_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' oWindow is set before the three init calls, which each return early when it is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Records the series ID, the base product type, and the "Operating Panel (Exterior View)"
    ''' answer from the "Unit Type" group.
    ''' </summary>
    Private Class WindowInfo_WNAIE892
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Holds the enum member with value 0 until InitOtherFields overwrites it; it keeps that
        ''' value when the window is Nothing.
        ''' </summary>
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
            ' Base product type is copied once, in the same guarded step as the series ID.
            iBasePType = oWindow.BaseProductType
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                ' The question name includes the parenthesised text exactly as written here, and
                ' the parent fallback below uses the same string.
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Parent lookup only on a local miss, under the same group and question names.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", tmpQG, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' InitOtherFields and InitQuestions1 write disjoint fields; oWindow must be assigned
        ''' before either runs.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNAIE892: series ID, base product type, and the
    ''' Operating Panel answer.
    ''' </summary>
    Private Class WindowInfo_WNAIE893
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Enum value 0 until assigned from the window.
        ''' </summary>
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                ' Parent fallback for "Operating Panel (Exterior View)", used only when the Unit
                ' Type group did not supply it.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", tmpQG, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Records only the window's series ID; it has no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE745
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' Leaves iSeriesID at 0 when constructed with a Nothing window.
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIE1137
        ''' <summary>
        ''' Declares fields for a series ID, two Boolean flags, and three questions from the Glass
        ''' group, each with a string field for its answer.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Boolean fields default to False until code assigns them.
        ''' </summary>
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        ''' <summary>
        ''' Three questions share the single Glass group reference, so each has its own question and
        ''' answer pair but no separate group field.
        ''' </summary>
        Public Q2_Glass_GlassType As Question
        Public QV2_Glass_GlassTypeAnswer As String
        Public Q3_Glass_ExteriorPanelGlassType As Question
        Public QV3_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q4_Glass_InteriorPanelGlassType As Question
        Public QV4_Glass_InteriorPanelGlassTypeAnswer As String
    End Class
End Class
