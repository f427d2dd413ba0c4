' Nests private helper classes that each take one AWindow and, in the constructor, copy a fixed
' set of values from it into public fields: the series ID, question objects looked up by group and
' question name, each question's current backend answer name or float value, and in one case a
' dimension value. Question lookup first reads the window's own QuestionGroups, then asks the
' parent window through FindQuestion for any question still missing. Every init method returns at
' once when the window is Nothing, so the fields keep their defaults: Nothing for objects and
' strings, 0 for the series ID and -1 for numeric values. The classes share no state. Answer
' strings and numbers are read once at construction, so later answer changes on the window are not
' reflected in them.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "WindowInfo_WNPC563"

    ''' <summary>
    ''' Holds the series ID, three answers from the Base Color group and the Call Height dimension
    ''' of one window. It is the only class here that reads a dimension.
    ''' </summary>
    Private Class WindowInfo_WNPC563
        ''' <summary>
        ''' Source of every value below. The constructor assigns it before any init method runs,
        ''' because each init method returns early while it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when the constructor received no window.
        ''' </summary>
        Public iSeriesID As Integer
        ' Question Group (Question, Answer)
        Public Group1_BaseColor As QuestionGroup
        ''' <summary>
        ''' Each question field stays Nothing when neither this window nor its parent yields the
        ''' question. Its paired QV answer field then stays Nothing as well.
        ''' </summary>
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q5_BaseColor_InteriorAluminumBaseColor As Question
        Public QV5_BaseColor_InteriorAluminumBaseColorAnswer As String
        ' Dimension
        Public D3_CallHeightFree As Dimension
        ''' <summary>
        ''' Starts at -1, so a window without a Call Height dimension reads as -1 rather than as a
        ''' real height of 0.
        ''' </summary>
        Public DV3_CallHeightValue As Single = -1

        ' Set the other fields
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' Without a window there is nothing to read, and iSeriesID keeps its default of 0.
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' The group is looked up by its display name. A Nothing result is treated as an absent
            ' group and skips all three direct question lookups below.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q4_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q5_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            ' The parent is consulted only for questions the window's own group did not supply.
            ' For example, if the window has no Base Color group, all three questions are
            ' requested from the parent. If the group exists but lacks only Interior Aluminum Base
            ' Color, only that one is.
            If oWindow.ParentWindow IsNot Nothing Then
                ' This local shadows the Group1_BaseColor field inside the block, so the parent
                ' lookups cannot overwrite the field. The field keeps the window's own group or
                ' Nothing. The one local is passed to all three calls.
                Dim Group1_BaseColor As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    ' The group and question names repeat the strings used in the direct lookup
                    ' above, so a renamed question must be changed in both places.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Group1_BaseColor, Q2_BaseColor_BaseColor)
                End If
                If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", Group1_BaseColor, Q4_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q5_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", Group1_BaseColor, Q5_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            ' Answers are read after both lookups, so a question found through the parent is
            ' cached exactly like one found directly.
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Q5_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV5_BaseColor_InteriorAluminumBaseColorAnswer = Q5_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
        ' Dimension
        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub
            ' Unlike the questions, the dimension has no parent fallback: only this window is
            ' searched, and a miss leaves D3_CallHeightFree as Nothing.
            oWindow.FindDimension("Call Height", D3_CallHeightFree)
            If D3_CallHeightFree IsNot Nothing Then
                ' The value is copied once. Later changes to the dimension do not update
                ' DV3_CallHeightValue.
                DV3_CallHeightValue = D3_CallHeightFree.Value
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window is stored first because every init method guards on it. The series,
            ' question and dimension steps write disjoint fields, so their relative order does not
            ' change the result.
            Me.oWindow = oWindow
            ' Set the other fields
            InitOtherFields()
            ' Question Group (Question, Answer)
            InitQuestions1()
            ' Dimension
            InitDimensions()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC553"

    ''' <summary>
    ''' Follows the WindowInfo_WNPC563 pattern, reduced to the single Base Color question, with no
    ''' series ID and no dimension.
    ''' </summary>
    Private Class WindowInfo_WNPC553
        Public oWindow As AWindow
        ' Question Group (Question, Answer)
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                ' When the group exists but has no Base Color question, the field stays Nothing
                ' and the parent fallback below is tried.
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' This shadowing local keeps the parent search from replacing the Group1_BaseColor
                ' field.
                Dim Group1_BaseColor As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Group1_BaseColor, Q2_BaseColor_BaseColor)
                End If
            End If
            ' With no question found directly or through the parent, QV2_BaseColor_BaseColorAnswer
            ' stays Nothing. Code reading it must allow for that.
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Only one init step exists here, so storing the window and running InitQuestions1 is
            ' the whole construction.
            Me.oWindow = oWindow
            ' Question Group (Question, Answer)
            InitQuestions1()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC552"

    ''' <summary>
    ''' Has the same fields and lookups as WindowInfo_WNPC553: the one Base Color answer, taken from
    ''' the window or else from its parent.
    ''' </summary>
    Private Class WindowInfo_WNPC552
        Public oWindow As AWindow
        ' Question Group (Question, Answer)
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            ' A top-level window with no parent skips the fallback entirely, so a missing question
            ' simply stays Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_BaseColor As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Group1_BaseColor, Q2_BaseColor_BaseColor)
                End If
            End If
            ' CurrentAnswerBackendName is cached rather than the displayed answer, so comparisons
            ' against this field use backend names.
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Question Group (Question, Answer)
            InitQuestions1()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC554"

    ''' <summary>
    ''' Reads the series ID, the Base Color answer and three Frame questions. One of the Frame
    ''' questions is numeric and is kept as a Single rather than a string.
    ''' </summary>
    Private Class WindowInfo_WNPC554
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ' Question Group (Question, Answer)
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_JambWidth As Question
        Public QV4_Frame_JambWidthAnswer As String
        Public Q5_Frame_OtherJambExtensionWidth As Question
        Public QV5_Frame_OtherJambExtensionWidthAnswer As String
        Public Q6_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Stays -1 when the Custom Jamb Overall Width question cannot be found, so callers can
        ''' tell it apart from an entered 0.
        ''' </summary>
        Public QV6_Frame_CustomJambOverallWidthFloatValue As Single = -1

        ' Set the other fields
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' Each question group has its own init method with its own guard, so one group's
            ' absence does not stop the other from being read.
            If oWindow Is Nothing Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_BaseColor As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Group1_BaseColor, Q2_BaseColor_BaseColor)
                End If
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' The Frame group is looked up independently of Base Color. A window may have one
            ' group and not the other.
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_JambWidth = Group3_Frame.Questions("Jamb Width")
                Q5_Frame_OtherJambExtensionWidth = Group3_Frame.Questions("Other Jamb Extension Width")
                ' The field's name ends in FreeNumeric, but it is looked up by the plain question
                ' name Custom Jamb Overall Width.
                Q6_Frame_CustomJambOverallWidthFreeNumeric = Group3_Frame.Questions("Custom Jamb Overall Width")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' Shadows Group3_Frame so the parent searches leave the field holding only the
                ' window's own Frame group.
                Dim Group3_Frame As QuestionGroup = Nothing
                If Q4_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Group3_Frame, Q4_Frame_JambWidth)
                End If
                If Q5_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Group3_Frame, Q5_Frame_OtherJambExtensionWidth)
                End If
                If Q6_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Group3_Frame, Q6_Frame_CustomJambOverallWidthFreeNumeric)
                End If
            End If
            If Q4_Frame_JambWidth IsNot Nothing Then
                QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Q5_Frame_OtherJambExtensionWidth IsNot Nothing Then
                QV5_Frame_OtherJambExtensionWidthAnswer = Q5_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Q6_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
                ' This is the only answer in the class read through CurrentFloatValue. The other
                ' two Frame answers and Base Color use backend names.
                QV6_Frame_CustomJambOverallWidthFloatValue = Q6_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' InitQuestions1 and InitQuestions2 fill separate groups of fields, so either order
            ' gives the same state. InitOtherFields only sets iSeriesID.
            Me.oWindow = oWindow
            ' Set the other fields
            InitOtherFields()
            ' Question Group (Question, Answer)
            InitQuestions1()
            ' Question Group (Question, Answer)
            InitQuestions2()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC557"

    ''' <summary>
    ''' Reads one answer, Frame Options Color, from the Color / Finish group, and has no series ID.
    ''' </summary>
    Private Class WindowInfo_WNPC557
        Public oWindow As AWindow
        ' Question Group (Question, Answer)
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' The group name includes spaces around the slash and must match the window's group
            ' name exactly, or the direct lookup finds nothing.
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_ColorFinish As QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    ' The parent is searched with the same Color / Finish group name, so a group
                    ' renamed on the parent also breaks this fallback.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", Group1_ColorFinish, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                ' Stays Nothing when neither window has the question.
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Question Group (Question, Answer)
            InitQuestions1()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC545"

    ''' <summary>
    ''' Reads only the Interior Aluminum Base Color answer from the Base Color group, not the Base
    ''' Color question itself.
    ''' </summary>
    Private Class WindowInfo_WNPC545
        Public oWindow As AWindow
        ' Question Group (Question, Answer)
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_InteriorAluminumBaseColor As Question
        Public QV2_BaseColor_InteriorAluminumBaseColorAnswer As String
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                ' Only this one question is taken from the group, even though the same group also
                ' holds the questions that other classes here read.
                Q2_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_BaseColor As QuestionGroup = Nothing
                If Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", Group1_BaseColor, Q2_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            ' The answer is copied only after both the direct and the parent lookup have had a
            ' chance to set the question.
            If Q2_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV2_BaseColor_InteriorAluminumBaseColorAnswer = Q2_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Question Group (Question, Answer)
            InitQuestions1()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC546"

    ''' <summary>
    ''' Has the same fields and lookups as WindowInfo_WNPC545: the one Interior Aluminum Base Color
    ''' answer.
    ''' </summary>
    Private Class WindowInfo_WNPC546
        Public oWindow As AWindow
        ' Question Group (Question, Answer)
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_InteriorAluminumBaseColor As Question
        Public QV2_BaseColor_InteriorAluminumBaseColorAnswer As String
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_BaseColor As QuestionGroup = Nothing
                If Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    ' Group1_BaseColor here is the block-local variable, not the field, so the
                    ' field keeps the direct lookup result.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", Group1_BaseColor, Q2_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            If Q2_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV2_BaseColor_InteriorAluminumBaseColorAnswer = Q2_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Question Group (Question, Answer)
            InitQuestions1()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC547"

    ''' <summary>
    ''' Holds only the window and its series ID. It asks no questions.
    ''' </summary>
    Private Class WindowInfo_WNPC547
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ' Set the other fields
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Left at 0 when no window is given, because the guard above returns first.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Set the other fields
            InitOtherFields()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC549"

    ''' <summary>
    ''' Reads the same Base Color and Frame questions as WindowInfo_WNPC554, with the Frame fields
    ''' numbered differently: the numeric Custom Jamb Overall Width is Q5 here but Q6 there.
    ''' </summary>
    Private Class WindowInfo_WNPC549
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ' Question Group (Question, Answer)
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_OtherJambExtensionWidth As Question
        Public QV4_Frame_OtherJambExtensionWidthAnswer As String
        Public Q5_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1, so a missing Custom Jamb Overall Width question leaves -1, not 0.
        ''' </summary>
        Public QV5_Frame_CustomJambOverallWidthFloatValue As Single = -1
        Public Q6_Frame_JambWidth As Question
        Public QV6_Frame_JambWidthAnswer As String
        ' Set the other fields
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_BaseColor As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Group1_BaseColor, Q2_BaseColor_BaseColor)
                End If
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                ' The three Frame lookups follow the field numbering Q4, Q5, Q6. Each question is
                ' independent, so missing one does not stop the others.
                Q4_Frame_OtherJambExtensionWidth = Group3_Frame.Questions("Other Jamb Extension Width")
                Q5_Frame_CustomJambOverallWidthFreeNumeric = Group3_Frame.Questions("Custom Jamb Overall Width")
                Q6_Frame_JambWidth = Group3_Frame.Questions("Jamb Width")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' This shadowing local keeps Group3_Frame as the window's own Frame group or
                ' Nothing, whatever the parent search does with its group argument.
                Dim Group3_Frame As QuestionGroup = Nothing
                If Q4_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Group3_Frame, Q4_Frame_OtherJambExtensionWidth)
                End If
                If Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Group3_Frame, Q5_Frame_CustomJambOverallWidthFreeNumeric)
                End If
                If Q6_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Group3_Frame, Q6_Frame_JambWidth)
                End If
            End If
            If Q4_Frame_OtherJambExtensionWidth IsNot Nothing Then
                QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Q5_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
                ' Numeric answer read through CurrentFloatValue. The two other Frame answers are
                ' backend name strings.
                QV5_Frame_CustomJambOverallWidthFloatValue = Q5_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Q6_Frame_JambWidth IsNot Nothing Then
                QV6_Frame_JambWidthAnswer = Q6_Frame_JambWidth.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Guarded init steps in sequence. With a Nothing window, every one returns early and
            ' only the field defaults remain.
            Me.oWindow = oWindow
            ' Set the other fields
            InitOtherFields()
            ' Question Group (Question, Answer)
            InitQuestions1()
            ' Question Group (Question, Answer)
            InitQuestions2()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC550"

    ''' <summary>
    ''' Reads two Base Color answers and two Frame answers, all as backend name strings.
    ''' </summary>
    Private Class WindowInfo_WNPC550
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ' Question Group (Question, Answer)
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        ''' <summary>
        ''' Q6 sits in the Base Color group even though Q4 and Q5 belong to Frame. The numbers in
        ''' the field names do not follow group order.
        ''' </summary>
        Public Q6_BaseColor_InteriorAluminumBaseColor As Question
        Public QV6_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_OtherJambExtensionWidth As Question
        Public QV4_Frame_OtherJambExtensionWidthAnswer As String
        Public Q5_Frame_LumaExtensionMaterial As Question
        Public QV5_Frame_LumaExtensionMaterialAnswer As String
        ' Set the other fields
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                ' Both Base Color questions come from the same group object. If that group is
                ' absent, both go to the parent fallback below.
                Q6_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_BaseColor As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Group1_BaseColor, Q2_BaseColor_BaseColor)
                End If
                If Q6_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", Group1_BaseColor, Q6_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q6_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV6_BaseColor_InteriorAluminumBaseColorAnswer = Q6_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_OtherJambExtensionWidth = Group3_Frame.Questions("Other Jamb Extension Width")
                ' The name Luma Extension Material must match the window's question name exactly
                ' for the direct lookup to succeed.
                Q5_Frame_LumaExtensionMaterial = Group3_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group3_Frame As QuestionGroup = Nothing
                If Q4_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Group3_Frame, Q4_Frame_OtherJambExtensionWidth)
                End If
                If Q5_Frame_LumaExtensionMaterial Is Nothing Then
                    ' Searched on the parent only when the window's own Frame group did not supply
                    ' it.
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", Group3_Frame, Q5_Frame_LumaExtensionMaterial)
                End If
            End If
            If Q4_Frame_OtherJambExtensionWidth IsNot Nothing Then
                QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Q5_Frame_LumaExtensionMaterial IsNot Nothing Then
                ' Stays Nothing when the question is found nowhere. The Other Jamb Extension Width
                ' answer is read on its own, so one absent answer does not affect the other.
                QV5_Frame_LumaExtensionMaterialAnswer = Q5_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Set the other fields
            InitOtherFields()
            ' Question Group (Question, Answer)
            InitQuestions1()
            ' Question Group (Question, Answer)
            InitQuestions2()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC538"

    ''' <summary>
    ''' Stores only the window. The constructor reads nothing from it, and the class has no init
    ''' methods.
    ''' </summary>
    Private Class WindowInfo_WNPC538
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True, while CF_AcI877Cpto starts False. The constructor leaves both unchanged.
        ''' </summary>
        Public CFNotSet_AcI877Cpto As Boolean = True
        Public CF_AcI877Cpto As Boolean

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC542"

    ''' <summary>
    ''' Reads the series ID and two Frame answers. Here the Frame group is the class's first group,
    ''' so its fields are named Group1, Q2 and Q3.
    ''' </summary>
    Private Class WindowInfo_WNPC542
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ' Question Group (Question, Answer)
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        ' Set the other fields
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                ' Both questions come from the same group object, so a missing Frame group sends
                ' both to the parent fallback.
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_Frame As QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Group1_Frame, Q2_Frame_JambWidth)
                End If
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then
                    ' The same shadowing local Group1_Frame is passed to both parent searches. The
                    ' field of that name is untouched.
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Group1_Frame, Q3_Frame_OtherJambExtensionWidth)
                End If
            End If
            If Q2_Frame_JambWidth IsNot Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Q3_Frame_OtherJambExtensionWidth IsNot Nothing Then
                QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The series ID is set before the questions are read. The two steps share no fields.
            Me.oWindow = oWindow
            ' Set the other fields
            InitOtherFields()
            ' Question Group (Question, Answer)
            InitQuestions1()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC544"

    ''' <summary>
    ''' Reads the series ID and the Security Bar answer from the Hardware group.
    ''' </summary>
    Private Class WindowInfo_WNPC544
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ' Question Group (Question, Answer)
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_SecurityBar As Question
        Public QV2_Hardware_SecurityBarAnswer As String
        ' Set the other fields
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        ' Question Group (Question, Answer)
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                ' A missing Hardware group leaves Q2_Hardware_SecurityBar Nothing here, which
                ' makes the parent fallback below run.
                Q2_Hardware_SecurityBar = Group1_Hardware.Questions("Security Bar")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_Hardware As QuestionGroup = Nothing
                If Q2_Hardware_SecurityBar Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", Group1_Hardware, Q2_Hardware_SecurityBar)
                End If
            End If
            If Q2_Hardware_SecurityBar IsNot Nothing Then
                ' Stays Nothing when no window in the chain has the Security Bar question.
                QV2_Hardware_SecurityBarAnswer = Q2_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Set the other fields
            InitOtherFields()
            ' Question Group (Question, Answer)
            InitQuestions1()
        End Sub
    End Class

#End Region
#Region "WindowInfo_WNPC525"

    Partial Private Class WindowInfo_WNPC525
        ''' <summary>
        ''' Like the other classes, it holds the window, its series ID and the Hardware group's Lock
        ''' Type question with its backend answer name.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ' Question Group (Question, Answer)
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        ''' <summary>
        ''' Stays Nothing until an assignment reads the Lock Type question's answer.
        ''' </summary>
        Public QV2_Hardware_LockTypeAnswer As String
        ' Set the other fields
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Copies the series ID only when a window is present. Otherwise iSeriesID stays 0.
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class

#End Region
End Class
