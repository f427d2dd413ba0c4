Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "PK Cache Classes"
    Partial Private Class WindowInfo_WNAIV846

        ''' <summary>
        ''' The window is assigned before the Init calls, which then run in the order listed, so
        ''' each of them can read it.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the series ID, the base product type, and the Hardware group's Lock Type question
    ''' with its current answer for one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV849
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts at 0 and keeps that value when no window is given, since InitOtherFields returns
        ''' before assigning it.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = 0

        Public Group1_Hardware As WeltaRia.QuestionGroup
        ''' <summary>
        ''' Taken from the window's own Hardware group when it is found there, otherwise through the
        ''' parent window; it stays Nothing if neither place yields it.
        ''' </summary>
        Public Q2_Hardware_LockType As WeltaRia.Question
        ''' <summary>
        ''' Backend name of the Lock Type answer as it was when the instance was built; it stays
        ''' Nothing when no question was found.
        ''' </summary>
        Public QV2_Hardware_LockTypeAnswer As String

        ''' <summary>
        ''' Copies the window's SeriesID and BaseProductType; with a Nothing window both fields keep
        ''' their default of 0.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            ' The Nothing check that follows covers a window with no group under this name, so the
            ' question lookup is skipped instead of calling Questions on Nothing.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If

            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' Used only as the group argument of FindQuestion; nothing in this method reads it
                ' afterwards.
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' The parent is asked only when the local lookup left the question Nothing, so a
                ' question in the window's own group wins over one of the same name in the parent.
                ' Example: the window has no Hardware group but its parent does. The local lookup
                ' leaves Q2 Nothing, this call is made with the field itself, and if Q2 holds a
                ' question afterwards its answer is read below.
                If Q2_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q2_Hardware_LockType)
            End If

            ' Guards the answer read. When neither the window nor its parent produced the
            ' question, the answer field stays Nothing rather than failing on a Nothing reference.
            If (Not Q2_Hardware_LockType Is Nothing) Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow must be set before InitOtherFields and InitQuestions1 run, because both return
        ''' immediately when it is Nothing; with the order swapped every field would keep its
        ''' default.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Same fields and lookup steps as WindowInfo_WNAIV849: series ID, base product type, and
    ''' Hardware / Lock Type with its answer.
    ''' </summary>
    Private Class WindowInfo_WNAIV850
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iBasePType As WeltaRia.ProductTypes = 0

        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_LockType As WeltaRia.Question
        Public QV2_Hardware_LockTypeAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            ' A window without a Hardware group leaves Group1_Hardware Nothing, and the question
            ' is then sought only through the parent.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If

            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' The parent fallback runs only when the window's own Hardware group gave no Lock
                ' Type question.
                If Q2_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q2_Hardware_LockType)
            End If

            If (Not Q2_Hardware_LockType Is Nothing) Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Assigning oWindow first is required, since both Init methods return early on a Nothing
        ''' window.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the series ID plus nine questions from four groups (Hardware, Unit Type, Base
    ''' Color, Color / Finish) with their current answers. Unlike the two classes above, it does not
    ''' copy the base product type.
    ''' </summary>
    Private Class WindowInfo_WNAIV848
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        ''' <summary>
        ''' The number in each name pairs a question with its answer field (Q6 with QV6, and so on).
        ''' The numbers do not follow group order: Base Color holds 6, 9 and 12, while Color /
        ''' Finish holds 8, 10, 11 and 13.
        ''' </summary>
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_LockType As WeltaRia.Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_ProductBranding As WeltaRia.Question
        Public QV4_UnitType_ProductBrandingAnswer As String
        Public Group5_BaseColor As WeltaRia.QuestionGroup
        Public Q6_BaseColor_BaseColor As WeltaRia.Question
        Public QV6_BaseColor_BaseColorAnswer As String
        Public Q9_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV9_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q12_BaseColor_InteriorAluminumBaseColor As WeltaRia.Question
        Public QV12_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group7_ColorFinish As WeltaRia.QuestionGroup
        Public Q8_ColorFinish_Paint As WeltaRia.Question
        Public QV8_ColorFinish_PaintAnswer As String
        Public Q10_ColorFinish_ExteriorColor As WeltaRia.Question
        Public QV10_ColorFinish_ExteriorColorAnswer As String
        Public Q11_ColorFinish_PaintColor As WeltaRia.Question
        Public QV11_ColorFinish_PaintColorAnswer As String
        Public Q13_ColorFinish_InteriorColor As WeltaRia.Question
        Public QV13_ColorFinish_InteriorColorAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            ' Only the series ID is copied here, because this class has no base product type
            ' field.
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' Parent fallback for Lock Type, made only when the window's own Hardware group
                ' did not supply it.
                If Q2_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q2_Hardware_LockType)
            End If
            If (Not Q2_Hardware_LockType Is Nothing) Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            ' The Unit Type group follows the same local-then-parent rule as Hardware, each step
            ' writing only its own group's fields.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group3_UnitType Is Nothing) Then
                Q4_UnitType_ProductBranding = Group3_UnitType.Questions("Product Branding")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oQuestionGroup, Q4_UnitType_ProductBranding)
            End If
            If (Not Q4_UnitType_ProductBranding Is Nothing) Then
                QV4_UnitType_ProductBrandingAnswer = Q4_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then Return

            Group5_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Not Group5_BaseColor Is Nothing) Then
                ' All three Base Color questions are read from the same local group. Any of them
                ' missing there is searched for on its own in the parent below.
                Q6_BaseColor_BaseColor = Group5_BaseColor.Questions("Base Color")
                Q9_BaseColor_ExteriorAluminumBaseColor = Group5_BaseColor.Questions("Exterior Aluminum Base Color")
                Q12_BaseColor_InteriorAluminumBaseColor = Group5_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' Each question has its own check, so a window that holds Base Color locally but
                ' not the two aluminum questions asks the parent only for those two. The same
                ' oQuestionGroup variable is passed to each call and never read afterwards.
                If Q6_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQuestionGroup, Q6_BaseColor_BaseColor)
                If Q9_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oQuestionGroup, Q9_BaseColor_ExteriorAluminumBaseColor)
                If Q12_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oQuestionGroup, Q12_BaseColor_InteriorAluminumBaseColor)
            End If
            ' Each answer is read on its own. For example, if only Exterior Aluminum Base Color
            ' was found, QV9 gets its backend name while QV6 and QV12 stay Nothing.
            If (Not Q6_BaseColor_BaseColor Is Nothing) Then
                QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If (Not Q9_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then
                QV9_BaseColor_ExteriorAluminumBaseColorAnswer = Q9_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If (Not Q12_BaseColor_InteriorAluminumBaseColor Is Nothing) Then
                QV12_BaseColor_InteriorAluminumBaseColorAnswer = Q12_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions4()
            If (oWindow Is Nothing) Then Return

            ' The group is looked up by this literal name, including the slash and spaces, both
            ' here and in the parent searches below.
            Group7_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If (Not Group7_ColorFinish Is Nothing) Then
                Q8_ColorFinish_Paint = Group7_ColorFinish.Questions("Paint")
                Q10_ColorFinish_ExteriorColor = Group7_ColorFinish.Questions("Exterior Color")
                Q11_ColorFinish_PaintColor = Group7_ColorFinish.Questions("Paint Color")
                Q13_ColorFinish_InteriorColor = Group7_ColorFinish.Questions("Interior Color")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' Four separate parent searches are made, one for each Color / Finish question
                ' still Nothing after the local lookup.
                If Q8_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oQuestionGroup, Q8_ColorFinish_Paint)
                If Q10_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oQuestionGroup, Q10_ColorFinish_ExteriorColor)
                If Q11_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", oQuestionGroup, Q11_ColorFinish_PaintColor)
                If Q13_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", oQuestionGroup, Q13_ColorFinish_InteriorColor)
            End If
            ' Answers are copied only for the questions actually resolved; the others keep their
            ' answer fields at Nothing.
            If (Not Q8_ColorFinish_Paint Is Nothing) Then
                QV8_ColorFinish_PaintAnswer = Q8_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If (Not Q10_ColorFinish_ExteriorColor Is Nothing) Then
                QV10_ColorFinish_ExteriorColorAnswer = Q10_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If (Not Q11_ColorFinish_PaintColor Is Nothing) Then
                QV11_ColorFinish_PaintColorAnswer = Q11_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If (Not Q13_ColorFinish_InteriorColor Is Nothing) Then
                QV13_ColorFinish_InteriorColorAnswer = Q13_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Runs InitOtherFields and then all four question steps. The steps write disjoint fields,
        ''' so their relative order does not change the result, but leaving one out leaves that
        ''' group's question and answer fields at Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the series ID and eight questions across Hardware, Color / Finish and Frame with
    ''' their current answers.
    ''' </summary>
    Private Class WindowInfo_WNAIV860
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        Public Group1_Hardware As WeltaRia.QuestionGroup
        ''' <summary>
        ''' Question/answer pairs share a number. Frame's Complete Door is 8, between Color /
        ''' Finish's 6 and 9, so the numbers do not show group membership.
        ''' </summary>
        Public Q2_Hardware_LockColor As WeltaRia.Question
        Public QV2_Hardware_LockColorAnswer As String
        Public Q3_Hardware_LumaInteriorHandleColor As WeltaRia.Question
        Public QV3_Hardware_LumaInteriorHandleColorAnswer As String
        Public Q4_Hardware_LockType As WeltaRia.Question
        Public QV4_Hardware_LockTypeAnswer As String
        Public Group5_ColorFinish As WeltaRia.QuestionGroup
        Public Q6_ColorFinish_InteriorHandleColor As WeltaRia.Question
        Public QV6_ColorFinish_InteriorHandleColorAnswer As String
        Public Q9_ColorFinish_Paint As WeltaRia.Question
        Public QV9_ColorFinish_PaintAnswer As String
        Public Q10_ColorFinish_InteriorColor As WeltaRia.Question
        Public QV10_ColorFinish_InteriorColorAnswer As String
        Public Q11_ColorFinish_PaintColor As WeltaRia.Question
        Public QV11_ColorFinish_PaintColorAnswer As String
        Public Group7_Frame As WeltaRia.QuestionGroup
        Public Q8_Frame_CompleteDoor As WeltaRia.Question
        Public QV8_Frame_CompleteDoorAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                ' All three Hardware questions come from one local group lookup; if the group is
                ' missing, all three are left to the parent search.
                Q2_Hardware_LockColor = Group1_Hardware.Questions("Lock Color")
                Q3_Hardware_LumaInteriorHandleColor = Group1_Hardware.Questions("Luma Interior Handle Color")
                Q4_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' Each Hardware question is searched in the parent only if it is still Nothing, so
                ' questions found locally are never replaced by the parent's.
                If Q2_Hardware_LockColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", oQuestionGroup, Q2_Hardware_LockColor)
                If Q3_Hardware_LumaInteriorHandleColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Luma Interior Handle Color", oQuestionGroup, Q3_Hardware_LumaInteriorHandleColor)
                If Q4_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q4_Hardware_LockType)
            End If
            If (Not Q2_Hardware_LockColor Is Nothing) Then
                QV2_Hardware_LockColorAnswer = Q2_Hardware_LockColor.CurrentAnswerBackendName
            End If
            If (Not Q3_Hardware_LumaInteriorHandleColor Is Nothing) Then
                QV3_Hardware_LumaInteriorHandleColorAnswer = Q3_Hardware_LumaInteriorHandleColor.CurrentAnswerBackendName
            End If
            If (Not Q4_Hardware_LockType Is Nothing) Then
                QV4_Hardware_LockTypeAnswer = Q4_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            ' Color / Finish here holds Interior Handle Color, Paint, Interior Color and Paint
            ' Color, each resolved by the same local-then-parent rule.
            Group5_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If (Not Group5_ColorFinish Is Nothing) Then
                Q6_ColorFinish_InteriorHandleColor = Group5_ColorFinish.Questions("Interior Handle Color")
                Q9_ColorFinish_Paint = Group5_ColorFinish.Questions("Paint")
                Q10_ColorFinish_InteriorColor = Group5_ColorFinish.Questions("Interior Color")
                Q11_ColorFinish_PaintColor = Group5_ColorFinish.Questions("Paint Color")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q6_ColorFinish_InteriorHandleColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Handle Color", oQuestionGroup, Q6_ColorFinish_InteriorHandleColor)
                If Q9_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oQuestionGroup, Q9_ColorFinish_Paint)
                If Q10_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", oQuestionGroup, Q10_ColorFinish_InteriorColor)
                If Q11_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", oQuestionGroup, Q11_ColorFinish_PaintColor)
            End If
            ' Each answer read is guarded by its own question check, so one missing question does
            ' not stop the others from being recorded.
            If (Not Q6_ColorFinish_InteriorHandleColor Is Nothing) Then
                QV6_ColorFinish_InteriorHandleColorAnswer = Q6_ColorFinish_InteriorHandleColor.CurrentAnswerBackendName
            End If
            If (Not Q9_ColorFinish_Paint Is Nothing) Then
                QV9_ColorFinish_PaintAnswer = Q9_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If (Not Q10_ColorFinish_InteriorColor Is Nothing) Then
                QV10_ColorFinish_InteriorColorAnswer = Q10_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            If (Not Q11_ColorFinish_PaintColor Is Nothing) Then
                QV11_ColorFinish_PaintColorAnswer = Q11_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The Frame group supplies a single question, Complete Door.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then Return

            Group7_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group7_Frame Is Nothing) Then
                Q8_Frame_CompleteDoor = Group7_Frame.Questions("Complete Door")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' The parent is searched for Complete Door only when the window's own Frame group
                ' did not provide it.
                If Q8_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", oQuestionGroup, Q8_Frame_CompleteDoor)
            End If
            If (Not Q8_Frame_CompleteDoor Is Nothing) Then
                QV8_Frame_CompleteDoorAnswer = Q8_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Sets the window, then copies the series ID and runs the three question steps; each step
        ''' exits at once if the window is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class
    ''' <summary>
    ''' Same fields, lookups and constructor order as WindowInfo_WNAIV860. A change to one class is
    ''' not carried over to the other.
    ''' </summary>
    Private Class WindowInfo_WNAIV856
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_LockColor As WeltaRia.Question
        Public QV2_Hardware_LockColorAnswer As String
        Public Q3_Hardware_LumaInteriorHandleColor As WeltaRia.Question
        Public QV3_Hardware_LumaInteriorHandleColorAnswer As String
        Public Q4_Hardware_LockType As WeltaRia.Question
        Public QV4_Hardware_LockTypeAnswer As String
        Public Group5_ColorFinish As WeltaRia.QuestionGroup
        Public Q6_ColorFinish_InteriorHandleColor As WeltaRia.Question
        Public QV6_ColorFinish_InteriorHandleColorAnswer As String
        Public Q9_ColorFinish_Paint As WeltaRia.Question
        Public QV9_ColorFinish_PaintAnswer As String
        Public Q10_ColorFinish_InteriorColor As WeltaRia.Question
        Public QV10_ColorFinish_InteriorColorAnswer As String
        Public Q11_ColorFinish_PaintColor As WeltaRia.Question
        Public QV11_ColorFinish_PaintColorAnswer As String
        Public Group7_Frame As WeltaRia.QuestionGroup
        Public Q8_Frame_CompleteDoor As WeltaRia.Question
        Public QV8_Frame_CompleteDoorAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Resolves Lock Color, Luma Interior Handle Color and Lock Type, first locally and then,
        ''' one by one, through the parent.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                Q2_Hardware_LockColor = Group1_Hardware.Questions("Lock Color")
                Q3_Hardware_LumaInteriorHandleColor = Group1_Hardware.Questions("Luma Interior Handle Color")
                Q4_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' These three searches are independent, so any subset of the Hardware questions
                ' can come from the parent.
                If Q2_Hardware_LockColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", oQuestionGroup, Q2_Hardware_LockColor)
                If Q3_Hardware_LumaInteriorHandleColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Luma Interior Handle Color", oQuestionGroup, Q3_Hardware_LumaInteriorHandleColor)
                If Q4_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQuestionGroup, Q4_Hardware_LockType)
            End If
            If (Not Q2_Hardware_LockColor Is Nothing) Then
                QV2_Hardware_LockColorAnswer = Q2_Hardware_LockColor.CurrentAnswerBackendName
            End If
            If (Not Q3_Hardware_LumaInteriorHandleColor Is Nothing) Then
                QV3_Hardware_LumaInteriorHandleColorAnswer = Q3_Hardware_LumaInteriorHandleColor.CurrentAnswerBackendName
            End If
            If (Not Q4_Hardware_LockType Is Nothing) Then
                QV4_Hardware_LockTypeAnswer = Q4_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Handles the four Color / Finish questions the same way, writing only the Group5,
        ''' Q6/Q9/Q10/Q11 and matching answer fields.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return

            Group5_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If (Not Group5_ColorFinish Is Nothing) Then
                Q6_ColorFinish_InteriorHandleColor = Group5_ColorFinish.Questions("Interior Handle Color")
                Q9_ColorFinish_Paint = Group5_ColorFinish.Questions("Paint")
                Q10_ColorFinish_InteriorColor = Group5_ColorFinish.Questions("Interior Color")
                Q11_ColorFinish_PaintColor = Group5_ColorFinish.Questions("Paint Color")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q6_ColorFinish_InteriorHandleColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Handle Color", oQuestionGroup, Q6_ColorFinish_InteriorHandleColor)
                If Q9_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oQuestionGroup, Q9_ColorFinish_Paint)
                If Q10_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", oQuestionGroup, Q10_ColorFinish_InteriorColor)
                If Q11_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", oQuestionGroup, Q11_ColorFinish_PaintColor)
            End If
            If (Not Q6_ColorFinish_InteriorHandleColor Is Nothing) Then
                QV6_ColorFinish_InteriorHandleColorAnswer = Q6_ColorFinish_InteriorHandleColor.CurrentAnswerBackendName
            End If
            If (Not Q9_ColorFinish_Paint Is Nothing) Then
                QV9_ColorFinish_PaintAnswer = Q9_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If (Not Q10_ColorFinish_InteriorColor Is Nothing) Then
                QV10_ColorFinish_InteriorColorAnswer = Q10_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            If (Not Q11_ColorFinish_PaintColor Is Nothing) Then
                QV11_ColorFinish_PaintColorAnswer = Q11_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves Frame / Complete Door; its answer field stays Nothing when neither the window
        ''' nor its parent yields the question.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then Return

            Group7_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group7_Frame Is Nothing) Then
                Q8_Frame_CompleteDoor = Group7_Frame.Questions("Complete Door")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q8_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", oQuestionGroup, Q8_Frame_CompleteDoor)
            End If
            If (Not Q8_Frame_CompleteDoor Is Nothing) Then
                QV8_Frame_CompleteDoorAnswer = Q8_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow is assigned before the Init calls, which all depend on it being set.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class
    ''' <summary>
    ''' Holds only the window and its series ID; no question groups are read.
    ''' </summary>
    Private Class WindowInfo_WNAIV629
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' InitOtherFields is the only step, so an instance built with a Nothing window has
        ''' iSeriesID 0.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Reads one question, Glazing Method from the Glass group. There is no InitOtherFields step,
    ''' so no series ID or product type is stored.
    ''' </summary>
    Private Class WindowInfo_WNAIV902
        Public oWindow As WeltaRia.AWindow

        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlazingMethod As WeltaRia.Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return

            Group1_Glass = oWindow.QuestionGroups("Glass")
            If (Not Group1_Glass Is Nothing) Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            'Search up in parent window if Question is not locally present
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' Falls back to the parent window for Glazing Method only when the local Glass
                ' group did not provide it.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oQuestionGroup, Q2_Glass_GlazingMethod)
            End If
            If (Not Q2_Glass_GlazingMethod Is Nothing) Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Only InitQuestions1 runs. The window is assigned first because that method returns at
        ''' once when oWindow is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAIV641
        ''' <summary>
        ''' The window whose values this class copies; InitOtherFields returns without assigning
        ''' anything when it is Nothing.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public CF_AcI834CXO As Boolean
        Public CF_AcI834CXX As Boolean
        Public CF_AcI834COX As Boolean

        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Copies the window's ProductType into iPType, reading ProductType where the other classes
        ''' read BaseProductType into iBasePType.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iPType = oWindow.ProductType
        End Sub

    End Class
#End Region

End Class
