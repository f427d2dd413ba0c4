' Copies answers and settings from a configuration window into plain fields that other code reads
' later. Each nested WindowInfo class takes one AWindow in its constructor, stores it, then runs
' fixed init steps in order. InitOtherFields copies series and product-type values, InitQuestions
' methods resolve named questions and copy their answers, and InitDimensions reads one dimension
' value. A question is looked up first in the window's own groups by group and question caption.
' Any still unresolved is then searched on the parent window with FindQuestion. Answers are copied
' once, at construction, so an instance does not follow later answer changes.
Option Explicit On

Imports System.Math
Imports WeltaRia
Imports DataAccessInterface
Imports ZALDETIA.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    Partial Private Class WindowInfo_WNAIV863

        ''' <summary>
        ''' Resolves the five questions of the "Required Panels" group and copies each resolved
        ''' question's current backend answer name into its QV field. Each question is looked up
        ''' locally first and on the parent window second. A question found in neither place leaves
        ''' its QV string at Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            ' Without a window there is nothing to search, so every group, question and answer
            ' field keeps its default of Nothing.
            If (oWindow Is Nothing) Then Exit Sub
            ' When this group lookup yields Nothing, the whole local block is skipped and all five
            ' questions are left to the parent-window search below.
            Group5_RequiredPanels = oWindow.QuestionGroups.Item("Required Panels")
            If Group5_RequiredPanels IsNot Nothing Then
                Q6_RequiredPanels_LeftPanelExteriorRow = Group5_RequiredPanels.Questions.Item("Left Panel (Exterior Row)")
                Q7_RequiredPanels_CenterLeftPanelExteriorRow = Group5_RequiredPanels.Questions.Item("Center Left Panel (Exterior Row)")
                Q8_RequiredPanels_CenterRightPanelExteriorRow = Group5_RequiredPanels.Questions.Item("Center Right Panel (Exterior Row)")
                Q9_RequiredPanels_RightPanelExteriorRow = Group5_RequiredPanels.Questions.Item("Right Panel (Exterior Row)")
                Q10_RequiredPanels_CenterPanelExteriorRow = Group5_RequiredPanels.Questions.Item("Center Panel (Exterior Row)")
            End If
            ' The fallback is per question: only questions still Nothing after the local lookup
            ' are searched on the parent. A local question therefore takes precedence over one
            ' with the same captions on the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' FindQuestion receives this group variable along with the question but only the
                ' question result is kept. The same variable is reused across all five calls and
                ' is not read afterwards.
                Dim dummyGroup As QuestionGroup = Nothing
                If Q6_RequiredPanels_LeftPanelExteriorRow Is Nothing Then oWindow.ParentWindow.FindQuestion("Required Panels", "Left Panel (Exterior Row)", dummyGroup, Q6_RequiredPanels_LeftPanelExteriorRow)
                If Q7_RequiredPanels_CenterLeftPanelExteriorRow Is Nothing Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Left Panel (Exterior Row)", dummyGroup, Q7_RequiredPanels_CenterLeftPanelExteriorRow)
                If Q8_RequiredPanels_CenterRightPanelExteriorRow Is Nothing Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Right Panel (Exterior Row)", dummyGroup, Q8_RequiredPanels_CenterRightPanelExteriorRow)
                If Q9_RequiredPanels_RightPanelExteriorRow Is Nothing Then oWindow.ParentWindow.FindQuestion("Required Panels", "Right Panel (Exterior Row)", dummyGroup, Q9_RequiredPanels_RightPanelExteriorRow)
                If Q10_RequiredPanels_CenterPanelExteriorRow Is Nothing Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Panel (Exterior Row)", dummyGroup, Q10_RequiredPanels_CenterPanelExteriorRow)
            End If
            ' The QV strings are a snapshot taken here. Reading them later does not consult the
            ' question again, so a new instance is needed to see changed answers.
            If Q6_RequiredPanels_LeftPanelExteriorRow IsNot Nothing Then QV6_RequiredPanels_LeftPanelExteriorRowAnswer = Q6_RequiredPanels_LeftPanelExteriorRow.CurrentAnswerBackendName
            If Q7_RequiredPanels_CenterLeftPanelExteriorRow IsNot Nothing Then QV7_RequiredPanels_CenterLeftPanelExteriorRowAnswer = Q7_RequiredPanels_CenterLeftPanelExteriorRow.CurrentAnswerBackendName
            If Q8_RequiredPanels_CenterRightPanelExteriorRow IsNot Nothing Then QV8_RequiredPanels_CenterRightPanelExteriorRowAnswer = Q8_RequiredPanels_CenterRightPanelExteriorRow.CurrentAnswerBackendName
            If Q9_RequiredPanels_RightPanelExteriorRow IsNot Nothing Then QV9_RequiredPanels_RightPanelExteriorRowAnswer = Q9_RequiredPanels_RightPanelExteriorRow.CurrentAnswerBackendName
            If Q10_RequiredPanels_CenterPanelExteriorRow IsNot Nothing Then QV10_RequiredPanels_CenterPanelExteriorRowAnswer = Q10_RequiredPanels_CenterPanelExteriorRow.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' oWindow is assigned before any init step because each step reads it and exits early when
        ''' it is Nothing. The question-init steps then run in numbered order.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the single "Unit Type" answer of a window, resolved with the same local-then-parent
    ''' lookup used by the other window-info classes.
    ''' </summary>
    Private Class WindowInfo_WNAIV932
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' The Q field keeps the resolved question object, while the QV field keeps only its answer
        ''' text as read at construction.
        ''' </summary>
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            ' Group and question share the caption "Unit Type", so the same text appears as both
            ' the group key and the question key.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                ' FindQuestion takes the group caption first and the question caption second; here
                ' both happen to be "Unit Type".
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", dummyGroup, Q2_UnitType_UnitType)
            End If
            ' QV2 stays Nothing when the question was resolved neither locally nor on the parent.
            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the three "Base Color" answers for a window. Unlike WindowInfo_WNAIV639, this class
    ''' has no series or product-type fields, and it numbers Exterior Aluminum Base Color as Q2.
    ''' </summary>
    Private Class WindowInfo_WNAIV751
        Public oWindow As AWindow
        ''' <summary>
        ''' Each CF_ value is paired with a CFNotSet_ flag that starts True, while the CF_ value
        ''' starts False. Nothing in this class assigns either, so readers see these initial values
        ''' until the public fields are set from outside.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q3_BaseColor_InteriorAluminumBaseColor As Question
        Public QV3_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Q4_BaseColor_BaseColor As Question
        Public QV4_BaseColor_BaseColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            ' The captions have to match the window's captions as the Item lookup compares them.
            ' When a lookup yields Nothing, that question passes to the parent search and may end
            ' with a Nothing answer.
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Exterior Aluminum Base Color")
                Q3_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Interior Aluminum Base Color")
                Q4_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
            End If
            ' The parent search runs only when a parent exists. A top-level window with a missing
            ' local question leaves that question and its answer at Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", dummyGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
                If Q3_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", dummyGroup, Q3_BaseColor_InteriorAluminumBaseColor)
                If Q4_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", dummyGroup, Q4_BaseColor_BaseColor)
            End If
            If Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Q3_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then QV3_BaseColor_InteriorAluminumBaseColorAnswer = Q3_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            If Q4_BaseColor_BaseColor IsNot Nothing Then QV4_BaseColor_BaseColorAnswer = Q4_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Combines series ID, product type text, three "Base Color" answers and three "Color / Finish"
    ''' answers, including Exterior Color. WindowInfo_WNAIV640 has the same shape but reads Interior
    ''' Color in its Q7 slot.
    ''' </summary>
    Private Class WindowInfo_WNAIV639
        Public oWindow As AWindow
        ''' <summary>
        ''' iSeriesID stays 0 and sPType stays Nothing when the window is Nothing, because
        ''' InitOtherFields exits before assigning them.
        ''' </summary>
        Public iSeriesID As Integer
        Public sPType As String
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q3_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q4_BaseColor_InteriorAluminumBaseColor As Question
        Public QV4_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group5_ColorFinish As QuestionGroup
        Public Q6_ColorFinish_Paint As Question
        Public QV6_ColorFinish_PaintAnswer As String
        Public Q7_ColorFinish_ExteriorColor As Question
        Public QV7_ColorFinish_ExteriorColorAnswer As String
        Public Q8_ColorFinish_PaintColor As Question
        Public QV8_ColorFinish_PaintColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
            ' The product type is stored as text from ToString, unlike the classes that keep it
            ' typed in iPType, so any comparison against sPType is a string comparison.
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                ' Numbering differs from WindowInfo_WNAIV751: Q2 is Base Color here but Exterior
                ' Aluminum Base Color there, so field numbers do not carry over between classes.
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
                Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Exterior Aluminum Base Color")
                Q4_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Interior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", dummyGroup, Q2_BaseColor_BaseColor)
                If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", dummyGroup, Q3_BaseColor_ExteriorAluminumBaseColor)
                If Q4_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", dummyGroup, Q4_BaseColor_InteriorAluminumBaseColor)
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If Q3_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Q4_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then QV4_BaseColor_InteriorAluminumBaseColorAnswer = Q4_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            ' The group caption contains spaces and a slash. It must be written identically here
            ' and in the parent FindQuestion calls below, or the two lookups would search
            ' different groups.
            Group5_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group5_ColorFinish IsNot Nothing Then
                Q6_ColorFinish_Paint = Group5_ColorFinish.Questions.Item("Paint")
                Q7_ColorFinish_ExteriorColor = Group5_ColorFinish.Questions.Item("Exterior Color")
                Q8_ColorFinish_PaintColor = Group5_ColorFinish.Questions.Item("Paint Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                ' Even if "Color / Finish" exists locally, a question missing from it is still
                ' searched on the parent, so one group can mix local and parent questions.
                If Q6_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", dummyGroup, Q6_ColorFinish_Paint)
                If Q7_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", dummyGroup, Q7_ColorFinish_ExteriorColor)
                If Q8_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", dummyGroup, Q8_ColorFinish_PaintColor)
            End If
            If Q6_ColorFinish_Paint IsNot Nothing Then QV6_ColorFinish_PaintAnswer = Q6_ColorFinish_Paint.CurrentAnswerBackendName
            If Q7_ColorFinish_ExteriorColor IsNot Nothing Then QV7_ColorFinish_ExteriorColorAnswer = Q7_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            If Q8_ColorFinish_PaintColor IsNot Nothing Then QV8_ColorFinish_PaintColorAnswer = Q8_ColorFinish_PaintColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Only the assignment of oWindow has to come first. InitOtherFields and the two question
        ''' steps write disjoint fields and do not read one another's results.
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
    ''' Captures the series ID and the "Sill Type" answer from the "Frame" group.
    ''' </summary>
    Private Class WindowInfo_WNAIV633
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' This class copies only the series ID; it has no product-type field.
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            ' A window without a "Frame" group still gets its Sill Type from the parent when the
            ' parent has one under the same captions.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", dummyGroup, Q2_Frame_SillType)
            End If
            If Q2_Frame_SillType IsNot Nothing Then QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Mirrors WindowInfo_WNAIV639 field for field, except that Q7 reads "Interior Color" instead
    ''' of "Exterior Color".
    ''' </summary>
    Private Class WindowInfo_WNAIV640
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public sPType As String
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q3_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q4_BaseColor_InteriorAluminumBaseColor As Question
        Public QV4_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group5_ColorFinish As QuestionGroup
        Public Q6_ColorFinish_Paint As Question
        Public QV6_ColorFinish_PaintAnswer As String
        Public Q7_ColorFinish_InteriorColor As Question
        Public QV7_ColorFinish_InteriorColorAnswer As String
        Public Q8_ColorFinish_PaintColor As Question
        Public QV8_ColorFinish_PaintColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
            ' The product type is kept as text here as well, matching WindowInfo_WNAIV639.
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
                Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Exterior Aluminum Base Color")
                Q4_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Interior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", dummyGroup, Q2_BaseColor_BaseColor)
                If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", dummyGroup, Q3_BaseColor_ExteriorAluminumBaseColor)
                If Q4_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", dummyGroup, Q4_BaseColor_InteriorAluminumBaseColor)
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If Q3_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Q4_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then QV4_BaseColor_InteriorAluminumBaseColorAnswer = Q4_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            Group5_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group5_ColorFinish IsNot Nothing Then
                Q6_ColorFinish_Paint = Group5_ColorFinish.Questions.Item("Paint")
                ' This lookup, and its parent fallback below, is where this class differs from
                ' WindowInfo_WNAIV639.
                Q7_ColorFinish_InteriorColor = Group5_ColorFinish.Questions.Item("Interior Color")
                Q8_ColorFinish_PaintColor = Group5_ColorFinish.Questions.Item("Paint Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q6_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", dummyGroup, Q6_ColorFinish_Paint)
                If Q7_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", dummyGroup, Q7_ColorFinish_InteriorColor)
                If Q8_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", dummyGroup, Q8_ColorFinish_PaintColor)
            End If
            If Q6_ColorFinish_Paint IsNot Nothing Then QV6_ColorFinish_PaintAnswer = Q6_ColorFinish_Paint.CurrentAnswerBackendName
            If Q7_ColorFinish_InteriorColor IsNot Nothing Then QV7_ColorFinish_InteriorColorAnswer = Q7_ColorFinish_InteriorColor.CurrentAnswerBackendName
            If Q8_ColorFinish_PaintColor IsNot Nothing Then QV8_ColorFinish_PaintColorAnswer = Q8_ColorFinish_PaintColor.CurrentAnswerBackendName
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
    ''' Captures the series ID, the typed product type and the "Frame Height" dimension value. It
    ''' has no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIV1038
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Assigning Nothing gives iPType the default value of ProductTypes, which remains when no
        ''' window is supplied.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        Public D1_FrameHeightFree As Dimension
        ''' <summary>
        ''' -1 remains when the window is Nothing or the dimension is not resolved. A resolved
        ''' dimension replaces it; for example, a Value of 48 makes DV1 48.
        ''' </summary>
        Public DV1_FrameHeightValue As Single = -1

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' The same early exit leaves iSeriesID at 0 and iPType at its default.
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If (oWindow Is Nothing) Then Exit Sub
            ' Only the window itself is searched; unlike the questions, there is no parent-window
            ' fallback for this dimension. FindDimension hands the dimension back through its
            ' second argument, and the result is checked on the next line.
            oWindow.FindDimension("Frame Height", D1_FrameHeightFree)
            ' The value is copied into the Single field once, so later edits to the dimension are
            ' not seen through DV1.
            If D1_FrameHeightFree IsNot Nothing Then DV1_FrameHeightValue = D1_FrameHeightFree.Value
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitDimensions()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the series ID, product type, base product type and the "Operating Panel (Exterior
    ''' View)" answer. WindowInfo_WNAIV927 matches it in fields, lookups and construction order.
    ''' </summary>
    Private Class WindowInfo_WNAIV631
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = Nothing
        Public iBasePType As ProductTypes = Nothing
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            ' BaseProductType is read separately from ProductType, and both are kept in their
            ' typed form rather than as text.
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            ' The question caption includes parentheses, and it must match exactly in both the
            ' local lookup and the parent FindQuestion call.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", dummyGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Same fields, lookups and construction order as WindowInfo_WNAIV631.
    ''' </summary>
    Private Class WindowInfo_WNAIV927
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = Nothing
        Public iBasePType As ProductTypes = Nothing
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' The three values are read directly from the window with no parent fallback, unlike
            ' the question below.
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", dummyGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAIV632
        ''' <summary>
        ''' Has the same fields and lookups as WindowInfo_WNAIV631 and adds CF_IsCallWidth8. Nothing
        ''' in this class assigns CF_IsCallWidth8, so it reads False until it is set.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes
        Public iBasePType As ProductTypes
        Public CF_IsCallWidth8 As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' The early exit leaves iSeriesID at 0 and both product-type fields at their default
            ' values.
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Uses the same "Unit Type" group and caption as WindowInfo_WNAIV631, so the two
            ' classes read the same answer from a given window.
            If (oWindow Is Nothing) Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", dummyGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            ' The answer is read once here, so this class behaves as a snapshot like its siblings.
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub
    End Class
End Class
