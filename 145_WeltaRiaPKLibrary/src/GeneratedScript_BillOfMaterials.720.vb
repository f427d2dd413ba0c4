' Nested holder classes each take one window and copy a fixed set of its values into public
' fields, so the rest of the bill-of-materials class can read them directly. Each constructor
' stores the window first and then runs its Init methods in a set order. Every Init method exits
' at once when the window is Nothing, so a Nothing window leaves each field at its declared
' default. A question missing from the window's own group is looked up on the parent window, and
' an answer is copied only when its question was found. A question found nowhere therefore leaves
' its answer string Nothing and its numeric value at -1.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " WindowInfo_WNAIV772 "
    ''' <summary>
    ''' Snapshot of one window covering series ID, product type and eleven questions across six
    ''' groups, plus flag pairs that callers can fill in later.
    ''' </summary>
    Private Class WindowInfo_WNAIV772
#Region " WNAIV772 Local Variables "
        ''' <summary>
        ''' The window every Init method reads from. It is assigned in the constructor before any
        ''' Init call, because each Init call bails out when it is Nothing.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Copied from the window by InitOtherFields. It stays 0 when no window was given.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' Explicitly starts at 0 and keeps that value when the window is Nothing, because
        ''' InitOtherFields then returns before assigning it.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
        ''' <summary>
        ''' Each CFNotSet_ flag starts True and pairs with the CF_ value declared after it, which
        ''' starts False. No code in this class writes either field, so the pair keeps these
        ''' starting values until a caller sets them.
        ''' </summary>
        Public CFNotSet_ICAP922 As Boolean = True
        Public CF_ICAP922 As Boolean
        Public CFNotSet_ICAP923 As Boolean = True
        Public CF_ICAP923 As Boolean
        Public CFNotSet_ICAP790 As Boolean = True
        Public CF_ICAP790 As Boolean
        Public CFNotSet_ICAP791 As Boolean = True
        Public CF_ICAP791 As Boolean
        Public CFNotSet_ICAP792 As Boolean = True
        Public CF_ICAP792 As Boolean
        Public CFNotSet_ICAP981 As Boolean = True
        Public CF_ICAP981 As Boolean
        Public CFNotSet_ICAP793 As Boolean = True
        Public CF_ICAP793 As Boolean
        Public CFNotSet_ICAP794 As Boolean = True
        Public CF_ICAP794 As Boolean
        Public CFNotSet_ICAP966 As Boolean = True
        Public CF_ICAP966 As Boolean
        Public CFNotSet_ICAP795 As Boolean = True
        Public CF_ICAP795 As Boolean
        Public CFNotSet_ICAP796 As Boolean = True
        Public CF_ICAP796 As Boolean
        Public CFNotSet_ICAP942 As Boolean = True
        Public CF_ICAP942 As Boolean
        Public CFNotSet_ICAP797 As Boolean = True
        Public CF_ICAP797 As Boolean
        Public CFNotSet_ICAP955 As Boolean = True
        Public CF_ICAP955 As Boolean
        Public CFNotSet_ICAP924 As Boolean = True
        Public CF_ICAP924 As Boolean
        Public CFNotSet_ICAP925 As Boolean = True
        Public CF_ICAP925 As Boolean
        Public CFNotSet_ICAP980 As Boolean = True
        Public CF_ICAP980 As Boolean
        Public CFNotSet_ICAP825 As Boolean = True
        Public CF_ICAP825 As Boolean
        Public CFNotSet_ICAP993 As Boolean = True
        Public CF_ICAP993 As Boolean
        Public CFNotSet_ICAP992 As Boolean = True
        Public CF_ICAP992 As Boolean
        ''' <summary>
        ''' The sidelite and toplite pairs follow the same pattern as the numbered pairs above: the
        ''' NotSet flag starts True and the value starts False.
        ''' </summary>
        Public CFNotSet_HasRightSidelite As Boolean = True
        Public CF_HasRightSidelite As Boolean
        Public CFNotSet_HasLeftSidelite As Boolean = True
        Public CF_HasLeftSidelite As Boolean
        Public CFNotSet_IsToplitePresent As Boolean = True
        Public CF_IsToplitePresent As Boolean

        ''' <summary>
        ''' For each question there is a group field, a Question field and an answer string. The
        ''' answer holds the question's CurrentAnswerBackendName taken when the object was built,
        ''' and it is not refreshed later.
        ''' </summary>
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_UnitType As WeltaRia.Question
        Public QV2_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Shares Group1_UnitType with the Unit Type question, so both are looked up in the same
        ''' group.
        ''' </summary>
        Public Q10_UnitType_Assembly As WeltaRia.Question
        Public QV10_UnitType_AssemblyAnswer As String

        Public Group3_ColorFinish As WeltaRia.QuestionGroup
        Public Q4_ColorFinish_PaintBellevueMobileSashExterior As WeltaRia.Question
        Public QV4_ColorFinish_PaintBellevueMobileSashExteriorAnswer As String

        Public Group5_Hardware As WeltaRia.QuestionGroup
        Public Q6_Hardware_LockType As WeltaRia.Question
        Public QV6_Hardware_LockTypeAnswer As String

        Public Q9_Hardware_SashLock As WeltaRia.Question
        Public QV9_Hardware_SashLockAnswer As String

        Public Q16_Hardware_ReinforcedMeetingSash As WeltaRia.Question
        Public QV16_Hardware_ReinforcedMeetingSashAnswer As String

        Public Q20_Hardware_CutPanelHandle As WeltaRia.Question
        Public QV20_Hardware_CutPanelHandleAnswer As String

        Public Group7_Garden As WeltaRia.QuestionGroup
        Public Q8_Garden_DoorModel As WeltaRia.Question
        Public QV8_Garden_DoorModelAnswer As String

        Public Group11_Glass As WeltaRia.QuestionGroup
        Public Q12_Glass_DMAGlassVintage As WeltaRia.Question
        Public QV12_Glass_DMAGlassVintageAnswer As String

        Public Q15_Glass_GlazingMethod As WeltaRia.Question
        Public QV15_Glass_GlazingMethodAnswer As String

        Public Group13_Frame As WeltaRia.QuestionGroup
        Public Q14_Frame_SillType As WeltaRia.Question
        Public QV14_Frame_SillTypeAnswer As String

        Public Q17_Frame_CompleteDoor As WeltaRia.Question
        Public QV17_Frame_CompleteDoorAnswer As String

        Public Group18_Screen As WeltaRia.QuestionGroup
        Public Q19_Screen_LumaScreenConfiguration As WeltaRia.Question
        Public QV19_Screen_LumaScreenConfigurationAnswer As String

        Public Q21_Screen_ScreenCenterMullion As WeltaRia.Question
        Public QV21_Screen_ScreenCenterMullionAnswer As String


#End Region


        ''' <summary>
        ''' Copies series ID and product type. If the window is Nothing both fields keep their
        ''' defaults, 0 in each case.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Resolves the Unit Type group's two questions in three stages: the window's own group,
        ''' then the parent window for any still missing, then the answer copy. The fallback only
        ''' fills fields that are still Nothing, so a question found locally always wins over the
        ''' parent's.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' The group indexer's result is checked against Nothing before use, so an absent group
            ' skips straight to the parent fallback.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q10_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If
            ' With no parent window there is no fallback, and any question not in the window's own
            ' group stays Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One local group variable is passed to every FindQuestion call in this block. It
                ' starts as Nothing and is reused across the calls.
                Dim questiongroupX As WeltaRia.QuestionGroup = Nothing
                ' The Question field itself is passed, so FindQuestion can fill it. The Is Nothing
                ' test below then tells whether the lookup succeeded.
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", questiongroupX, Q2_UnitType_UnitType)
                If Q10_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", questiongroupX, Q10_UnitType_Assembly)
            End If
            ' Runs after both lookup stages, so an answer is copied whether the question came from
            ' this window or its parent. If neither has it, the answer string stays Nothing.
            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Q10_UnitType_Assembly IsNot Nothing Then QV10_UnitType_AssemblyAnswer = Q10_UnitType_Assembly.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Same three-stage lookup as InitQuestions1, applied to the single question in the Color /
        ''' Finish group.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_PaintBellevueMobileSashExterior = Group3_ColorFinish.Questions("Paint Bellevue Mobile Sash Exterior")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questiongroupX As WeltaRia.QuestionGroup = Nothing
                If Q4_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Bellevue Mobile Sash Exterior", questiongroupX, Q4_ColorFinish_PaintBellevueMobileSashExterior)
            End If
            If Q4_ColorFinish_PaintBellevueMobileSashExterior IsNot Nothing Then QV4_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Q4_ColorFinish_PaintBellevueMobileSashExterior.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the four Hardware questions. Each one falls back to the parent independently,
        ''' so some can come from this window and others from the parent.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub
            Group5_Hardware = oWindow.QuestionGroups("Hardware")
            If Group5_Hardware IsNot Nothing Then
                Q6_Hardware_LockType = Group5_Hardware.Questions("Lock Type")
                Q9_Hardware_SashLock = Group5_Hardware.Questions("Sash Lock")
                Q16_Hardware_ReinforcedMeetingSash = Group5_Hardware.Questions("Reinforced Meeting Sash")
                Q20_Hardware_CutPanelHandle = Group5_Hardware.Questions("Cut Panel Handle")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questiongroupX As WeltaRia.QuestionGroup = Nothing
                ' Group and question names must match the names on the window exactly, because
                ' they are the only keys used for lookup.
                If Q6_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", questiongroupX, Q6_Hardware_LockType)
                If Q9_Hardware_SashLock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Sash Lock", questiongroupX, Q9_Hardware_SashLock)
                If Q16_Hardware_ReinforcedMeetingSash Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Reinforced Meeting Sash", questiongroupX, Q16_Hardware_ReinforcedMeetingSash)
                If Q20_Hardware_CutPanelHandle Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Cut Panel Handle", questiongroupX, Q20_Hardware_CutPanelHandle)
            End If
            ' Each answer is guarded separately. One missing question leaves only its own answer
            ' Nothing.
            If Q6_Hardware_LockType IsNot Nothing Then QV6_Hardware_LockTypeAnswer = Q6_Hardware_LockType.CurrentAnswerBackendName
            If Q9_Hardware_SashLock IsNot Nothing Then QV9_Hardware_SashLockAnswer = Q9_Hardware_SashLock.CurrentAnswerBackendName
            If Q16_Hardware_ReinforcedMeetingSash IsNot Nothing Then QV16_Hardware_ReinforcedMeetingSashAnswer = Q16_Hardware_ReinforcedMeetingSash.CurrentAnswerBackendName
            If Q20_Hardware_CutPanelHandle IsNot Nothing Then QV20_Hardware_CutPanelHandleAnswer = Q20_Hardware_CutPanelHandle.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Same lookup pattern for the Door Model question in the Garden group.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions4()
            If oWindow Is Nothing Then Exit Sub
            Group7_Garden = oWindow.QuestionGroups("Garden")
            If Group7_Garden IsNot Nothing Then
                Q8_Garden_DoorModel = Group7_Garden.Questions("Door Model")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questiongroupX As WeltaRia.QuestionGroup = Nothing
                If Q8_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", questiongroupX, Q8_Garden_DoorModel)
            End If
            If Q8_Garden_DoorModel IsNot Nothing Then QV8_Garden_DoorModelAnswer = Q8_Garden_DoorModel.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Same lookup pattern for the two Glass questions.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions5()
            If oWindow Is Nothing Then Exit Sub
            Group11_Glass = oWindow.QuestionGroups("Glass")
            If Group11_Glass IsNot Nothing Then
                Q12_Glass_DMAGlassVintage = Group11_Glass.Questions("DMA Glass Vintage")
                Q15_Glass_GlazingMethod = Group11_Glass.Questions("Glazing Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questiongroupX As WeltaRia.QuestionGroup = Nothing
                If Q12_Glass_DMAGlassVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "DMA Glass Vintage", questiongroupX, Q12_Glass_DMAGlassVintage)
                If Q15_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", questiongroupX, Q15_Glass_GlazingMethod)
            End If
            If Q12_Glass_DMAGlassVintage IsNot Nothing Then QV12_Glass_DMAGlassVintageAnswer = Q12_Glass_DMAGlassVintage.CurrentAnswerBackendName
            If Q15_Glass_GlazingMethod IsNot Nothing Then QV15_Glass_GlazingMethodAnswer = Q15_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Same lookup pattern for the two Frame questions, Sill Type and Complete Door.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions6()
            If oWindow Is Nothing Then Exit Sub
            Group13_Frame = oWindow.QuestionGroups("Frame")
            If Group13_Frame IsNot Nothing Then
                Q14_Frame_SillType = Group13_Frame.Questions("Sill Type")
                Q17_Frame_CompleteDoor = Group13_Frame.Questions("Complete Door")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questiongroupX As WeltaRia.QuestionGroup = Nothing
                If Q14_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", questiongroupX, Q14_Frame_SillType)
                If Q17_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", questiongroupX, Q17_Frame_CompleteDoor)
            End If
            If Q14_Frame_SillType IsNot Nothing Then QV14_Frame_SillTypeAnswer = Q14_Frame_SillType.CurrentAnswerBackendName
            If Q17_Frame_CompleteDoor IsNot Nothing Then QV17_Frame_CompleteDoorAnswer = Q17_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Same lookup pattern for the two Screen questions.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions7()
            If oWindow Is Nothing Then Exit Sub
            Group18_Screen = oWindow.QuestionGroups("Screen")
            If Group18_Screen IsNot Nothing Then
                Q19_Screen_LumaScreenConfiguration = Group18_Screen.Questions("Luma Screen Configuration")
                Q21_Screen_ScreenCenterMullion = Group18_Screen.Questions("Screen Center Mullion")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questiongroupX As WeltaRia.QuestionGroup = Nothing
                If Q19_Screen_LumaScreenConfiguration Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", questiongroupX, Q19_Screen_LumaScreenConfiguration)
                If Q21_Screen_ScreenCenterMullion Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Center Mullion", questiongroupX, Q21_Screen_ScreenCenterMullion)
            End If
            If Q19_Screen_LumaScreenConfiguration IsNot Nothing Then QV19_Screen_LumaScreenConfigurationAnswer = Q19_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
            If Q21_Screen_ScreenCenterMullion IsNot Nothing Then QV21_Screen_ScreenCenterMullionAnswer = Q21_Screen_ScreenCenterMullion.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The window is assigned first because each Init method checks it. The Init methods touch
        ''' disjoint fields, so their order among themselves does not change any result.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()
            InitQuestions7()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV804 "
    ''' <summary>
    ''' Snapshot holding series ID, the Garden Door Model answer and the Frame Height dimension
    ''' value, plus one flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIV804
#Region " WNAIV804 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts True with its CF_ value False, and nothing in this class changes either one.
        ''' </summary>
        Public CFNotSet_isCallHeight610 As Boolean = True
        Public CF_isCallHeight610 As Boolean

        Public Group1_Garden As WeltaRia.QuestionGroup
        Public Q2_Garden_DoorModel As WeltaRia.Question
        Public QV2_Garden_DoorModelAnswer As String

        ''' <summary>
        ''' Filled by InitDimensions through FindDimension. It stays Nothing if the window has no
        ''' dimension with that name.
        ''' </summary>
        Public D3_FrameHeightFree As WeltaRia.Dimension
        ''' <summary>
        ''' -1 marks "not found". Because this is the declared default, it is kept whenever the
        ''' window is Nothing or the dimension lookup finds nothing, so a real Value is never
        ''' confused with a missing one.
        ''' </summary>
        Public DV3_FrameHeightValue As Single = -1

#End Region


        ''' <summary>
        ''' Copies only the series ID, because this class has no product type field.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Looks up Door Model in the window's Garden group and falls back to the parent window
        ''' when it is not there, as in the larger class.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Garden = oWindow.QuestionGroups("Garden")
            If Group1_Garden IsNot Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questiongroupX As WeltaRia.QuestionGroup = Nothing
                If Q2_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", questiongroupX, Q2_Garden_DoorModel)
            End If
            If Q2_Garden_DoorModel IsNot Nothing Then QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Unlike the question lookups, there is no parent fallback here; only the window's own
        ''' dimension is searched.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub
            ' The dimension field is passed to FindDimension and tested against Nothing afterwards
            ' to see whether the lookup filled it.
            oWindow.FindDimension("Frame Height", D3_FrameHeightFree)
            ' For example, if the window has no Frame Height dimension, D3_FrameHeightFree stays
            ' Nothing and DV3_FrameHeightValue keeps -1.
            If D3_FrameHeightFree IsNot Nothing Then DV3_FrameHeightValue = D3_FrameHeightFree.Value
        End Sub

        ''' <summary>
        ''' Stores the window, then fills series ID, the question and the dimension in that order.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV1129 "
    ''' <summary>
    ''' Snapshot with a single question, Brickmould or Nail Fin from the Frame group, and no series
    ''' ID.
    ''' </summary>
    Private Class WindowInfo_WNAIV1129
#Region " WNAIV1129 Local Variables "
        Public oWindow As WeltaRia.AWindow

        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As WeltaRia.Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

#End Region


        ''' <summary>
        ''' Local group lookup first, then the parent fallback, then the answer copy, in the same
        ''' pattern as the other classes.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questiongroupX As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", questiongroupX, Q2_Frame_BrickmouldorNailFin)
            End If
            If Q2_Frame_BrickmouldorNailFin IsNot Nothing Then QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Has no InitOtherFields call because this class has no series ID field.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV760 "
    ''' <summary>
    ''' Holds only the window and its series ID. WNAIV739, 743, 744, 740, 763, 762 and 764 below
    ''' have the same shape.
    ''' </summary>
    Private Class WindowInfo_WNAIV760
#Region " WNAIV760 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

#End Region


        ''' <summary>
        ''' Leaves iSeriesID at 0 when the window is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' The window must be assigned before InitOtherFields runs, or the series ID is never read.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV739 "
    ''' <summary>
    ''' Same shape as WNAIV760: the window and its series ID only.
    ''' </summary>
    Private Class WindowInfo_WNAIV739
#Region " WNAIV739 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

#End Region


        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV743 "
    ''' <summary>
    ''' Same shape as WNAIV760: the window and its series ID only.
    ''' </summary>
    Private Class WindowInfo_WNAIV743
#Region " WNAIV743 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

#End Region


        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV744 "
    ''' <summary>
    ''' Same shape as WNAIV760: the window and its series ID only.
    ''' </summary>
    Private Class WindowInfo_WNAIV744
#Region " WNAIV744 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

#End Region


        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV740 "
    ''' <summary>
    ''' Same shape as WNAIV760: the window and its series ID only.
    ''' </summary>
    Private Class WindowInfo_WNAIV740
#Region " WNAIV740 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

#End Region


        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV763 "
    ''' <summary>
    ''' Same shape as WNAIV760: the window and its series ID only.
    ''' </summary>
    Private Class WindowInfo_WNAIV763
#Region " WNAIV763 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

#End Region


        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV762 "
    ''' <summary>
    ''' Same shape as WNAIV760: the window and its series ID only.
    ''' </summary>
    Private Class WindowInfo_WNAIV762
#Region " WNAIV762 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

#End Region


        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV764 "
    ''' <summary>
    ''' Same shape as WNAIV760: the window and its series ID only.
    ''' </summary>
    Private Class WindowInfo_WNAIV764
#Region " WNAIV764 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

#End Region


        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV1133 "
    ''' <summary>
    ''' Holds the window and two flag pairs. It has no Init methods, so nothing is read from the
    ''' window when the object is built.
    ''' </summary>
    Private Class WindowInfo_WNAIV1133
#Region " WNAIV1133 Local Variables "
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Each NotSet flag starts True and its value starts False, and the constructor changes
        ''' neither.
        ''' </summary>
        Public CFNotSet_isQuestVisibleGlassSliderModelNRCAN As Boolean = True
        Public CF_isQuestVisibleGlassSliderModelNRCAN As Boolean
        Public CFNotSet_isQuestVisibleGlassSliderSolarHeatGainCoefficient As Boolean = True
        Public CF_isQuestVisibleGlassSliderSolarHeatGainCoefficient As Boolean


#End Region


        ''' <summary>
        ''' Only stores the window. Any of its data must be read later through oWindow.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV1132 "
    ''' <summary>
    ''' Same fields as WNAIV1133 and likewise reads nothing at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIV1132
#Region " WNAIV1132 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_isQuestVisibleGlassSliderModelNRCAN As Boolean = True
        Public CF_isQuestVisibleGlassSliderModelNRCAN As Boolean
        Public CFNotSet_isQuestVisibleGlassSliderSolarHeatGainCoefficient As Boolean = True
        Public CF_isQuestVisibleGlassSliderSolarHeatGainCoefficient As Boolean


#End Region


        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
#End Region


#Region " WindowInfo_WNAIV1062 "
    ''' <summary>
    ''' Snapshot of series ID and five Frame questions. One of them is numeric, so its value is read
    ''' as a float instead of as an answer name.
    ''' </summary>
    Private Class WindowInfo_WNAIV1062
#Region " WNAIV1062 Local Variables "
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_JambWidth As WeltaRia.Question
        Public QV2_Frame_JambWidthAnswer As String

        Public Q3_Frame_OtherJambExtensionWidth As WeltaRia.Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String

        Public Q4_Frame_InteriorFrameMaterial As WeltaRia.Question
        Public QV4_Frame_InteriorFrameMaterialAnswer As String

        ''' <summary>
        ''' This field is keyed by the question name "Custom Jamb Overall Width" in both lookups;
        ''' the suffix appears only in the field name.
        ''' </summary>
        Public Q5_Frame_CustomJambOverallWidthFreeNumeric As WeltaRia.Question
        ''' <summary>
        ''' -1 marks a question that was not found. The value is overwritten only when the question
        ''' exists on this window or its parent.
        ''' </summary>
        Public QV5_Frame_CustomJambOverallWidthFloatValue As Single = -1

        Public Q6_Frame_LumaExtensionMaterial As WeltaRia.Question
        Public QV6_Frame_LumaExtensionMaterialAnswer As String

#End Region


        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Resolves all five Frame questions locally first, then from the parent for each one still
        ''' missing, then copies the values.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q4_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                ' Stored in the same way as the text questions; only the value copy further down
                ' differs.
                Q5_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
                Q6_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            ' Without a parent window, questions absent from this window's Frame group stay
            ' Nothing, and their values keep their defaults.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questiongroupX As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", questiongroupX, Q2_Frame_JambWidth)
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", questiongroupX, Q3_Frame_OtherJambExtensionWidth)
                If Q4_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", questiongroupX, Q4_Frame_InteriorFrameMaterial)
                If Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", questiongroupX, Q5_Frame_CustomJambOverallWidthFreeNumeric)
                If Q6_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", questiongroupX, Q6_Frame_LumaExtensionMaterial)
            End If
            If Q2_Frame_JambWidth IsNot Nothing Then QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            If Q3_Frame_OtherJambExtensionWidth IsNot Nothing Then QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            If Q4_Frame_InteriorFrameMaterial IsNot Nothing Then QV4_Frame_InteriorFrameMaterialAnswer = Q4_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            ' Reads CurrentFloatValue rather than CurrentAnswerBackendName. For example, when
            ' neither window nor parent has the question, the guard is skipped and the value stays
            ' -1.
            If Q5_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then QV5_Frame_CustomJambOverallWidthFloatValue = Q5_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            If Q6_Frame_LumaExtensionMaterial IsNot Nothing Then QV6_Frame_LumaExtensionMaterialAnswer = Q6_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Stores the window, then fills the series ID before the Frame questions. The two steps
        ''' share no fields, so swapping them would not change the results.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region
End Class
