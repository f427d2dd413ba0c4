' Nested private classes that each take one AWindow and copy selected configuration data from it
' into public fields for the enclosing bill-of-materials class. A constructor stores the window
' first and then runs init methods that fill the fields: the series ID and product type, question
' answers and dimension values. Each question is looked up first in the named group on the window
' itself. Only when that fails is it looked up through the parent window's FindQuestion.
' Dimensions are looked up on the window only. Answers are read once, at construction. Anything
' not found keeps its default: Nothing for objects and strings, 0 for integers, -1 for the Single
' values.
Imports WeltaRia.INTERFACE
Imports WeltaRia.PKLibrary.Details
Imports WeltaRia.PKLibrary.Interface
Imports WeltaRia.DATAINTERFACE
Imports WeltaRia.UTILITY.JobFunctions

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "GeneratedCode"
    ''' <summary>
    ''' Holds the series ID, two Base Color answers and five Frame answers for one window. The
    ''' constructor fills every field through three init methods that write separate fields, so
    ''' their order among themselves does not change any result.
    ''' </summary>
    Private Class WindowInfo_WNPC486
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Reads the series ID directly from the window. With a Nothing window, iSeriesID stays at
        ''' the Integer default of 0.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q9_BaseColor_InteriorAluminumBaseColor As Question
        Public QV9_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_JambWidth As Question
        Public QV4_Frame_JambWidthAnswer As String
        Public Q5_Frame_OtherJambExtensionWidth As Question
        Public QV5_Frame_OtherJambExtensionWidthAnswer As String
        Public Q6_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1 so a "Custom Jamb Overall Width" question that is found neither on the
        ''' window nor on its parent leaves -1 here. A found question always overwrites it with
        ''' CurrentFloatValue, even when that value is 0, so -1 and 0 mean different things.
        ''' </summary>
        Public QV6_Frame_CustomJambOverallWidthFloatValue As Single = -1
        Public Q7_Frame_BaseJambDepth As Question
        Public QV7_Frame_BaseJambDepthAnswer As String
        Public Q8_Frame_SillType As Question
        Public QV8_Frame_SillTypeAnswer As String
        ''' <summary>
        ''' Works in three stages: the local group lookup, then a parent fallback for each question
        ''' still missing, then copying the answers. The answer copy must stay last so answers from
        ''' questions found on the parent are captured too.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            ' Group and question names are matched as the exact display strings written here. A
            ' name that does not match leaves the field Nothing rather than failing.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q9_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            ' The parent is consulted only for questions the local lookup left as Nothing, so a
            ' question on the window itself always takes priority over the parent's. For example,
            ' if the window has no "Base Color" group but its parent does, both Base Color
            ' questions come from the parent.
            If (oWindow.ParentWindow IsNot Nothing) Then
                ' oGroup is a scratch variable shared by the FindQuestion calls below and not read
                ' afterward in this method. The question field itself is passed as the last
                ' argument so the parent lookup can fill it.
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
                If (Q9_BaseColor_InteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oGroup, Q9_BaseColor_InteriorAluminumBaseColor)
            End If
            ' The backend name of the current answer is stored as a string. If the question was
            ' not found on the window or its parent, the answer field stays Nothing.
            If (Q2_BaseColor_BaseColor IsNot Nothing) Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If (Q9_BaseColor_InteriorAluminumBaseColor IsNot Nothing) Then QV9_BaseColor_InteriorAluminumBaseColorAnswer = Q9_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Same three-stage lookup as InitQuestions1, for five questions of the "Frame" group. Four
        ''' questions store the backend name of their answer. The free-numeric "Custom Jamb Overall
        ''' Width" question stores a Single instead.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If (Group3_Frame IsNot Nothing) Then
                Q4_Frame_JambWidth = Group3_Frame.Questions("Jamb Width")
                Q5_Frame_OtherJambExtensionWidth = Group3_Frame.Questions("Other Jamb Extension Width")
                Q6_Frame_CustomJambOverallWidthFreeNumeric = Group3_Frame.Questions("Custom Jamb Overall Width")
                Q7_Frame_BaseJambDepth = Group3_Frame.Questions("Base Jamb Depth")
                Q8_Frame_SillType = Group3_Frame.Questions("Sill Type")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q4_Frame_JambWidth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oGroup, Q4_Frame_JambWidth)
                If (Q5_Frame_OtherJambExtensionWidth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oGroup, Q5_Frame_OtherJambExtensionWidth)
                ' Each fallback call is guarded on its own field, so one question missing locally
                ' does not cause the other Frame questions to be searched again on the parent.
                If (Q6_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", oGroup, Q6_Frame_CustomJambOverallWidthFreeNumeric)
                If (Q7_Frame_BaseJambDepth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", oGroup, Q7_Frame_BaseJambDepth)
                If (Q8_Frame_SillType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oGroup, Q8_Frame_SillType)
            End If
            If (Q4_Frame_JambWidth IsNot Nothing) Then QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
            If (Q5_Frame_OtherJambExtensionWidth IsNot Nothing) Then QV5_Frame_OtherJambExtensionWidthAnswer = Q5_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            ' This is the only question here read through CurrentFloatValue. If it is missing, the
            ' field keeps its initial -1 rather than 0.
            If (Q6_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing) Then QV6_Frame_CustomJambOverallWidthFloatValue = Q6_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            If (Q7_Frame_BaseJambDepth IsNot Nothing) Then QV7_Frame_BaseJambDepthAnswer = Q7_Frame_BaseJambDepth.CurrentAnswerBackendName
            If (Q8_Frame_SillType IsNot Nothing) Then QV8_Frame_SillTypeAnswer = Q8_Frame_SillType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' oWindow must be assigned before any init method runs, because each one returns at once
        ''' when oWindow is Nothing. Passing Nothing therefore builds an instance whose fields all
        ''' keep their defaults.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' A smaller variant holding only the series ID, the Base Color answer and the Frame group's
    ''' Base Jamb Depth answer. It has no Single fields, so every value that is not found stays
    ''' Nothing or 0.
    ''' </summary>
    Private Class WindowInfo_WNPC487
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_BaseJambDepth As Question
        Public QV4_Frame_BaseJambDepthAnswer As String
        ''' <summary>
        ''' The same local-then-parent lookup as in the other classes, limited to the single "Base
        ''' Color" question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
            End If
            If (Q2_BaseColor_BaseColor IsNot Nothing) Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Looks up only "Base Jamb Depth" in the "Frame" group. The parent is searched under the
        ''' same group and question names.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If (Group3_Frame IsNot Nothing) Then
                Q4_Frame_BaseJambDepth = Group3_Frame.Questions("Base Jamb Depth")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q4_Frame_BaseJambDepth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", oGroup, Q4_Frame_BaseJambDepth)
            End If
            If (Q4_Frame_BaseJambDepth IsNot Nothing) Then QV4_Frame_BaseJambDepthAnswer = Q4_Frame_BaseJambDepth.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Sets the window first so the init guards see it. The three init methods then fill
        ''' separate fields.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Combines the Base Color answers and four Frame answers with the "Frame Width" dimension. The
    ''' numbering of groups, questions and dimensions runs as one sequence, which is why the Frame
    ''' group here is Group4.
    ''' </summary>
    Private Class WindowInfo_WNPC484
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q9_BaseColor_InteriorAluminumBaseColor As Question
        Public QV9_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group4_Frame As QuestionGroup
        Public Q5_Frame_JambWidth As Question
        Public QV5_Frame_JambWidthAnswer As String
        Public Q6_Frame_OtherJambExtensionWidth As Question
        Public QV6_Frame_OtherJambExtensionWidthAnswer As String
        Public Q7_Frame_CustomJambOverallWidthFreeNumeric As Question
        Public QV7_Frame_CustomJambOverallWidthFloatValue As Single = -1
        Public Q8_Frame_BaseJambDepth As Question
        Public QV8_Frame_BaseJambDepthAnswer As String
        Public D3_FrameWidthFree As Dimension
        ''' <summary>
        ''' Stays -1 when the "Frame Width" dimension cannot be found. Otherwise it takes the
        ''' dimension's Value, including 0.
        ''' </summary>
        Public DV3_FrameWidthValue As Single = -1
        ''' <summary>
        ''' Identical in behavior to InitQuestions1 of WindowInfo_WNPC486: the local group is tried
        ''' first, then the parent for each question still missing, and then the answers are copied.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q9_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
                If (Q9_BaseColor_InteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oGroup, Q9_BaseColor_InteriorAluminumBaseColor)
            End If
            If (Q2_BaseColor_BaseColor IsNot Nothing) Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If (Q9_BaseColor_InteriorAluminumBaseColor IsNot Nothing) Then QV9_BaseColor_InteriorAluminumBaseColorAnswer = Q9_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' This Frame lookup has no "Sill Type" question. Custom Jamb Overall Width again goes into
        ''' a Single that starts at -1, while the other questions store backend names.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            Group4_Frame = oWindow.QuestionGroups("Frame")
            If (Group4_Frame IsNot Nothing) Then
                Q5_Frame_JambWidth = Group4_Frame.Questions("Jamb Width")
                Q6_Frame_OtherJambExtensionWidth = Group4_Frame.Questions("Other Jamb Extension Width")
                Q7_Frame_CustomJambOverallWidthFreeNumeric = Group4_Frame.Questions("Custom Jamb Overall Width")
                Q8_Frame_BaseJambDepth = Group4_Frame.Questions("Base Jamb Depth")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q5_Frame_JambWidth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oGroup, Q5_Frame_JambWidth)
                If (Q6_Frame_OtherJambExtensionWidth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oGroup, Q6_Frame_OtherJambExtensionWidth)
                If (Q7_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", oGroup, Q7_Frame_CustomJambOverallWidthFreeNumeric)
                If (Q8_Frame_BaseJambDepth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", oGroup, Q8_Frame_BaseJambDepth)
            End If
            If (Q5_Frame_JambWidth IsNot Nothing) Then QV5_Frame_JambWidthAnswer = Q5_Frame_JambWidth.CurrentAnswerBackendName
            If (Q6_Frame_OtherJambExtensionWidth IsNot Nothing) Then QV6_Frame_OtherJambExtensionWidthAnswer = Q6_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            If (Q7_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing) Then QV7_Frame_CustomJambOverallWidthFloatValue = Q7_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            If (Q8_Frame_BaseJambDepth IsNot Nothing) Then QV8_Frame_BaseJambDepthAnswer = Q8_Frame_BaseJambDepth.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Dimensions are looked up only on this window, with no parent fallback, unlike the
        ''' questions. The dimension field is passed to FindDimension to be filled, and the value is
        ''' copied only when a dimension was actually found.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If (oWindow Is Nothing) Then Return
            oWindow.FindDimension("Frame Width", D3_FrameWidthFree)
            If (D3_FrameWidthFree IsNot Nothing) Then DV3_FrameWidthValue = D3_FrameWidthFree.Value
        End Sub
        ''' <summary>
        ''' Runs the dimension lookup after the question lookups. Since they write separate fields,
        ''' the order only matters for the oWindow guard, which needs oWindow assigned first.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitDimensions()
        End Sub
    End Class
    ''' <summary>
    ''' Holds only the window and the Base Color answer. It has no series ID field and no
    ''' InitOtherFields.
    ''' </summary>
    Private Class WindowInfo_WNPC485
        Public oWindow As AWindow
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' The parent is searched only when the window's own "Base Color" group did not
                ' yield the question.
                If (Q2_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
            End If
            If (Q2_BaseColor_BaseColor IsNot Nothing) Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds only the window and one pair of Boolean fields. CFNotSet starts True and CF starts
    ''' False. This constructor sets neither field and reads nothing from the window.
    ''' </summary>
    Private Class WindowInfo_WNPC476
        Public oWindow As AWindow
        Public CFNotSet_AcI821Cfx As Boolean = True
        Public CF_AcI821Cfx As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Has the same layout as WindowInfo_WNPC476: the window plus a CFNotSet/CF pair initialized to
    ''' True and False.
    ''' </summary>
    Private Class WindowInfo_WNPC477
        Public oWindow As AWindow
        Public CFNotSet_AcI821Cfx As Boolean = True
        Public CF_AcI821Cfx As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Captures the series ID and the product type together with the Base Color answer and the
    ''' Operating Panel (Exterior View) answer from the "Unit Type" group.
    ''' </summary>
    Private Class WindowInfo_WNPC480
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
            ' Reads ProductType, whereas WindowInfo_WNPC473 reads BaseProductType. The two fields
            ' come from different window properties and should not be swapped.
            iPType = oWindow.ProductType
        End Sub
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
            End If
            If (Q2_BaseColor_BaseColor IsNot Nothing) Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The question name includes parentheses and must match exactly for both the local lookup
        ''' and the parent lookup.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Group3_UnitType IsNot Nothing) Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q4_UnitType_OperatingPanelExteriorView Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q4_UnitType_OperatingPanelExteriorView)
            End If
            If (Q4_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Stores the window and then runs the field, Base Color and Unit Type initializers. Each
        ''' initializer does nothing when the window is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Only the series ID is captured. With a Nothing window it stays 0.
    ''' </summary>
    Private Class WindowInfo_WNPC481
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Like WindowInfo_WNPC481, it holds only the window and its series ID.
    ''' </summary>
    Private Class WindowInfo_WNPC470
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Like WindowInfo_WNPC481, it holds only the window and its series ID.
    ''' </summary>
    Private Class WindowInfo_WNPC471
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the series ID, the base product type, five CFNotSet/CF flag pairs, the Lock Type
    ''' answer, the Operating Panel (Exterior View) answer and the "Call Height" dimension.
    ''' </summary>
    Private Class WindowInfo_WNPC473
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iBasePType As ProductTypes
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        ''' <summary>
        ''' Each CFNotSet flag starts True and its CF partner starts False. Nothing in this class
        ''' writes either field.
        ''' </summary>
        Public CFNotSet_AcI819Cms As Boolean = True
        Public CF_AcI819Cms As Boolean
        Public CFNotSet_AcI821Cfx As Boolean = True
        Public CF_AcI821Cfx As Boolean
        Public CFNotSet_StockPartSartsWith286R As Boolean = True
        Public CF_StockPartSartsWith286R As Boolean
        Public CFNotSet_StockPartEndsWith286PPSSFX As Boolean = True
        Public CF_StockPartEndsWith286PPSSFX As Boolean
        Public CFNotSet_StockPartEndsWith286PPSF As Boolean = True
        Public CF_StockPartEndsWith286PPSF As Boolean
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_OperatingPanelExteriorView As Question
        Public QV5_UnitType_OperatingPanelExteriorViewAnswer As String
        Public D3_CallHeightFree As Dimension
        ''' <summary>
        ''' Stays -1 when "Call Height" is not found on the window. Otherwise it holds the
        ''' dimension's Value.
        ''' </summary>
        Public DV3_CallHeightValue As Single = -1
        ''' <summary>
        ''' Looks up "Lock Type" in the "Hardware" group, falls back to the parent when it is
        ''' missing, and then stores the backend name of its answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Group1_Hardware IsNot Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_Hardware_LockType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oGroup, Q2_Hardware_LockType)
            End If
            If (Q2_Hardware_LockType IsNot Nothing) Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Group4_UnitType IsNot Nothing) Then
                Q5_UnitType_OperatingPanelExteriorView = Group4_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q5_UnitType_OperatingPanelExteriorView Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q5_UnitType_OperatingPanelExteriorView)
            End If
            If (Q5_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV5_UnitType_OperatingPanelExteriorViewAnswer = Q5_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Looks up "Call Height" on this window only. There is no parent fallback.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If (oWindow Is Nothing) Then Return
            oWindow.FindDimension("Call Height", D3_CallHeightFree)
            If (D3_CallHeightFree IsNot Nothing) Then DV3_CallHeightValue = D3_CallHeightFree.Value
        End Sub
        ''' <summary>
        ''' Assigns the window first so each init guard passes, then fills the fields, the questions
        ''' and the dimension.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitDimensions()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNPC472
        ''' <summary>
        ''' This partial class holds the same Hardware, Unit Type and Call Height lookups as
        ''' WindowInfo_WNPC473. Its CF Boolean fields have no initializer and so start False.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        Public CF_AcI820Cms As Boolean
        Public CF_AcI821Cfx As Boolean
        Public CF_StockPartEndsWith285PPSSFX As Boolean
        Public CF_StockPartSartsWith285R As Boolean
        Public CF_StockPartEndsWith285PSF As Boolean
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_OperatingPanelExteriorView As Question
        Public QV5_UnitType_OperatingPanelExteriorViewAnswer As String
        Public D3_CallHeightFree As Dimension
        ''' <summary>
        ''' Uses the same Lock Type lookup as WindowInfo_WNPC473: the local "Hardware" group first,
        ''' then the parent window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Group1_Hardware IsNot Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_Hardware_LockType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oGroup, Q2_Hardware_LockType)
            End If
            If (Q2_Hardware_LockType IsNot Nothing) Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Looks up the Operating Panel (Exterior View) question in "Unit Type", falling back to
        ''' the parent window when it is missing locally.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Group4_UnitType IsNot Nothing) Then
                Q5_UnitType_OperatingPanelExteriorView = Group4_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q5_UnitType_OperatingPanelExteriorView Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q5_UnitType_OperatingPanelExteriorView)
            End If
            If (Q5_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV5_UnitType_OperatingPanelExteriorViewAnswer = Q5_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The call height value is written only when FindDimension returns a dimension. Otherwise
        ''' the value field keeps whatever it held before.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If (oWindow Is Nothing) Then Return
            oWindow.FindDimension("Call Height", D3_CallHeightFree)
            If (D3_CallHeightFree IsNot Nothing) Then DV3_CallHeightValue = D3_CallHeightFree.Value
        End Sub
    End Class
#End Region
End Class
