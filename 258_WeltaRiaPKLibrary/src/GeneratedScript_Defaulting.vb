''' <summary>
''' Sets default answers on a window's configuration questions when the host calls
''' WindowQuestionDefaulting. The nested WindowInfo_WND class first records the window's series and
''' product types and finds each needed question. It looks in the window's own question groups first
''' and then falls back to the parent window. The override then runs the base defaulting, builds
''' that record and walks a fixed sequence of condition blocks. Each block whose test on series,
''' product type, base product type or user passes sets a default and current answer on each of its
''' questions that was found. When the configuration allows it, each default also writes a QA script
''' history entry naming the group, question, value and window.
''' </summary>
Public Class GeneratedScript_Defaulting
    Inherits WeltaRia.PKLibrary.NonCS_WindowsetInitialSetup


    ''' <summary>
    ''' A record of one window, built per call: numeric fields for the condition tests and
    ''' references to the questions. Any field stays at Nothing or 0 when the window, a group or a
    ''' question cannot be found, so every question must be tested before use.
    ''' </summary>
    Private Class WindowInfo_WND
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Copied from the window by InitOtherFields. It stays 0 when no window is given, and 0
        ''' matches none of the series tests in WindowQuestionDefaulting.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' Both product types start at 0. None of the product-type tests in
        ''' WindowQuestionDefaulting (39, 1 and 26 for iPType; 39, 35, 37, 38, 36, 28 and 31 for
        ''' iBasePType) compares against 0, so a missing window fires none of them.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
        Public iBasePType As WeltaRia.ProductTypes = 0
        ''' <summary>
        ''' Group fields hold only the window's own group. They stay Nothing when a question came
        ''' from the parent, because the group that the parent lookup returns goes into a local that
        ''' is thrown away.
        ''' </summary>
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As WeltaRia.Question
        Public Group3_Hardware As WeltaRia.QuestionGroup
        Public Q4_Hardware_DoorKnocker As WeltaRia.Question
        Public Q5_Hardware_MailSlot As WeltaRia.Question
        Public Q6_Hardware_PeepSite As WeltaRia.Question
        Public Q11_Hardware_SliderHandleHeight As WeltaRia.Question
        Public Group7_Glass As WeltaRia.QuestionGroup
        Public Q8_Glass_GlassStrength As WeltaRia.Question
        Public Q14_Glass_InteriorPanelGlassThickness As WeltaRia.Question
        Public Q15_Glass_ExteriorPanelGlassThickness As WeltaRia.Question
        Public Q16_Glass_GlassThickness As WeltaRia.Question
        Public Group9_ColorFinish As WeltaRia.QuestionGroup
        Public Q10_ColorFinish_StainingKitQuantity As WeltaRia.Question
        Public Group12_Screen As WeltaRia.QuestionGroup
        Public Q13_Screen_ScreenHandleHeight As WeltaRia.Question
        Public Q23_Screen_SliderScreenColor As WeltaRia.Question
        Public Group17_UnitType As WeltaRia.QuestionGroup
        Public Q18_UnitType_DrawingSuppliedbyCustomer As WeltaRia.Question
        Public Q19_UnitType_Liquidation As WeltaRia.Question
        Public Q20_UnitType_DemoDoor As WeltaRia.Question
        Public Q21_UnitType_SchedulingPriority As WeltaRia.Question
        Public Q22_UnitType_Assembly As WeltaRia.Question

        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' The guard leaves the numeric fields at their initial values when no window is
            ' supplied.
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID

            iPType = oWindow.ProductType

            iBasePType = oWindow.BaseProductType

        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            ' The window's own groups are searched first. A Nothing group skips the local question
            ' lookup and leaves everything to the parent fallback below.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                ' For example, if the window has a Frame group but no Interior Frame Material
                ' question, this sets the field to Nothing, and the parent lookup below then fills
                ' it if the parent has that question.
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions.Item("Interior Frame Material")
            End If
            ' Fallback for child windows: any question not found locally, whether the group or the
            ' question itself was missing, is searched on the parent through FindQuestion, which
            ' fills the question field in place. A question found this way belongs to the parent,
            ' so the default later set on it lands there.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", tmpQG, Q2_Frame_InteriorFrameMaterial)
            End If

        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub


            ' Hardware supplies four questions. Each is fetched from the same local group and then
            ' retried on the parent on its own, so a partly filled local group can yield a mix of
            ' local and parent questions.
            Group3_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Group3_Hardware IsNot Nothing Then
                Q4_Hardware_DoorKnocker = Group3_Hardware.Questions.Item("Door Knocker")
                Q5_Hardware_MailSlot = Group3_Hardware.Questions.Item("Mail Slot")
                Q6_Hardware_PeepSite = Group3_Hardware.Questions.Item("Peep Site")
                Q11_Hardware_SliderHandleHeight = Group3_Hardware.Questions.Item("Slider Handle Height")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' One tmpQG serves all four parent lookups. It is only passed as FindQuestion's
                ' group argument and is never read afterwards.
                Dim tmpQG As WeltaRia.QuestionGroup = Nothing
                If Q4_Hardware_DoorKnocker Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker", tmpQG, Q4_Hardware_DoorKnocker)
                If Q5_Hardware_MailSlot Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", tmpQG, Q5_Hardware_MailSlot)
                If Q6_Hardware_PeepSite Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Peep Site", tmpQG, Q6_Hardware_PeepSite)
                If Q11_Hardware_SliderHandleHeight Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Slider Handle Height", tmpQG, Q11_Hardware_SliderHandleHeight)
            End If

        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub


            ' Of these glass questions, Q14, Q15 and Q16 are later defaulted for every window,
            ' while Q8 is defaulted only for product type 1.
            Group7_Glass = oWindow.QuestionGroups.Item("Glass")
            If Group7_Glass IsNot Nothing Then
                Q8_Glass_GlassStrength = Group7_Glass.Questions.Item("Glass Strength")
                Q14_Glass_InteriorPanelGlassThickness = Group7_Glass.Questions.Item("Interior Panel Glass Thickness")
                Q15_Glass_ExteriorPanelGlassThickness = Group7_Glass.Questions.Item("Exterior Panel Glass Thickness")
                Q16_Glass_GlassThickness = Group7_Glass.Questions.Item("Glass Thickness")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As WeltaRia.QuestionGroup = Nothing
                If Q8_Glass_GlassStrength Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Strength", tmpQG, Q8_Glass_GlassStrength)
                If Q14_Glass_InteriorPanelGlassThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Thickness", tmpQG, Q14_Glass_InteriorPanelGlassThickness)
                If Q15_Glass_ExteriorPanelGlassThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Thickness", tmpQG, Q15_Glass_ExteriorPanelGlassThickness)
                If Q16_Glass_GlassThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Thickness", tmpQG, Q16_Glass_GlassThickness)
            End If

        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then Exit Sub


            ' The group name contains spaces and a slash, and the same text is repeated in the
            ' parent lookup and in the history call, so the three spellings must be kept
            ' identical.
            Group9_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group9_ColorFinish IsNot Nothing Then
                Q10_ColorFinish_StainingKitQuantity = Group9_ColorFinish.Questions.Item("Staining Kit Quantity")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As WeltaRia.QuestionGroup = Nothing
                If Q10_ColorFinish_StainingKitQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining Kit Quantity", tmpQG, Q10_ColorFinish_StainingKitQuantity)
            End If

        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions5()
            If oWindow Is Nothing Then Exit Sub


            Group12_Screen = oWindow.QuestionGroups.Item("Screen")
            If Group12_Screen IsNot Nothing Then
                Q13_Screen_ScreenHandleHeight = Group12_Screen.Questions.Item("Screen Handle Height")
                ' The question name here ends with a space. The parent lookup and the history
                ' entry use the same spelling, so any change must be made in all three places.
                Q23_Screen_SliderScreenColor = Group12_Screen.Questions.Item("Slider Screen Color ")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As WeltaRia.QuestionGroup = Nothing
                If Q13_Screen_ScreenHandleHeight Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Height", tmpQG, Q13_Screen_ScreenHandleHeight)
                If Q23_Screen_SliderScreenColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", tmpQG, Q23_Screen_SliderScreenColor)
            End If

        End Sub
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions6()
            If oWindow Is Nothing Then Exit Sub


            ' Unit Type supplies five questions. Q18 is defaulted only for users who are not
            ' manufacturers, Q22 only for product type 26, and the other three for every window.
            Group17_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group17_UnitType IsNot Nothing Then
                Q18_UnitType_DrawingSuppliedbyCustomer = Group17_UnitType.Questions.Item("Drawing Supplied by Customer")
                Q19_UnitType_Liquidation = Group17_UnitType.Questions.Item("Liquidation")
                Q20_UnitType_DemoDoor = Group17_UnitType.Questions.Item("Demo Door")
                Q21_UnitType_SchedulingPriority = Group17_UnitType.Questions.Item("Scheduling Priority")
                Q22_UnitType_Assembly = Group17_UnitType.Questions.Item("Assembly")
            End If
            ' Each Unit Type question still missing is retried on the parent independently, so
            ' finding one there does not depend on another being found.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG As WeltaRia.QuestionGroup = Nothing
                If Q18_UnitType_DrawingSuppliedbyCustomer Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Drawing Supplied by Customer", tmpQG, Q18_UnitType_DrawingSuppliedbyCustomer)
                If Q19_UnitType_Liquidation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Liquidation", tmpQG, Q19_UnitType_Liquidation)
                If Q20_UnitType_DemoDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Demo Door", tmpQG, Q20_UnitType_DemoDoor)
                If Q21_UnitType_SchedulingPriority Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Scheduling Priority", tmpQG, Q21_UnitType_SchedulingPriority)
                If Q22_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", tmpQG, Q22_UnitType_Assembly)
            End If

        End Sub

        ''' <summary>
        ''' Stores the window and fills every field at once, so the object is complete as soon as it
        ''' is constructed. Each InitQuestions method writes its own fields and reads none of the
        ''' fields the others set, so their relative order does not change the result.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' The window must be stored before the Init methods run, because each of them reads
            ' oWindow and exits early when it is Nothing.
            Me.oWindow = oWindow
            InitOtherFields()

            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()

        End Sub

    End Class

    ''' <summary>
    ''' Defaults one window. The blocks below are applied in order, and if two blocks set the same
    ''' question, the later one wins. Only Q10 is targeted by more than one block, and its four
    ''' base-product-type tests use disjoint values, so at most one of them fires for a given
    ''' window.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Public Overrides Sub WindowQuestionDefaulting(ByVal SourceWindow As WeltaRia.AWindow)
        ' The base defaulting runs first, even when SourceWindow is Nothing. The answers set below
        ' are applied after whatever it did.
        MyBase.WindowQuestionDefaulting(SourceWindow)

        ' Without a window there is nothing to default, and no record is built.
        If SourceWindow Is Nothing Then Exit Sub

        'no lookup found
        'no lookup found
        Dim WindowInfo As New WindowInfo_WND(SourceWindow)
        ' The Interior Frame Material default applies when the series is 4, 2, 1 or 19. For
        ' example, series 19 passes on the last OrElse, while series 18 fails all four tests and
        ' leaves the question as the base defaulting left it.
        If ((WindowInfo.iSeriesID = 4) _
                    OrElse (WindowInfo.iSeriesID = 2) _
                    OrElse (WindowInfo.iSeriesID = 1) _
                    OrElse (WindowInfo.iSeriesID = 19)) Then
            ' Every default follows the same pattern: skip it when the question was not found, set
            ' both the default and the current answer, then optionally log history. The second
            ' argument is taken from the library's app configuration when both LibraryObject and
            ' its ParadigmPlusAppConfig exist, and is False otherwise.
            If WindowInfo.Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    ' DirectCast requires the library's configuration object to really be a
                    ' WeltaRia.ParadigmPlusAppConfig. Any other type throws InvalidCastException
                    ' here.
                    WindowInfo.Q2_Frame_InteriorFrameMaterial.SetDefaultAndCurrentAnswer("PVC Capped Inside", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q2_Frame_InteriorFrameMaterial.SetDefaultAndCurrentAnswer("PVC Capped Inside", False)
                End If
                ' History is recorded only when CanViewQAScriptHistory returns True. The leading
                ' number is passed through unchanged and is distinct for each default in this
                ' method. The group, question and value repeat the literals used above, so edit
                ' them together.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(49776, "Frame", "Interior Frame Material", "PVC Capped Inside", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If (WindowInfo.iPType = 39) Then
            ' For product type 39, Door Knocker, Mail Slot and Peep Site each default to None.
            ' Each is checked separately, so a missing one does not stop the others.
            If WindowInfo.Q4_Hardware_DoorKnocker IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q4_Hardware_DoorKnocker.SetDefaultAndCurrentAnswer("None", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q4_Hardware_DoorKnocker.SetDefaultAndCurrentAnswer("None", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(50978, "Hardware", "Door Knocker", "None", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
            If WindowInfo.Q5_Hardware_MailSlot IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q5_Hardware_MailSlot.SetDefaultAndCurrentAnswer("None", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q5_Hardware_MailSlot.SetDefaultAndCurrentAnswer("None", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(50979, "Hardware", "Mail Slot", "None", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
            If WindowInfo.Q6_Hardware_PeepSite IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q6_Hardware_PeepSite.SetDefaultAndCurrentAnswer("None", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q6_Hardware_PeepSite.SetDefaultAndCurrentAnswer("None", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(50980, "Hardware", "Peep Site", "None", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If (WindowInfo.iPType = 1) Then
            ' Glass Strength defaults to Annealed only when the product type is exactly 1. The
            ' base product type plays no part here.
            If WindowInfo.Q8_Glass_GlassStrength IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q8_Glass_GlassStrength.SetDefaultAndCurrentAnswer("Annealed", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q8_Glass_GlassStrength.SetDefaultAndCurrentAnswer("Annealed", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(56026, "Glass", "Glass Strength", "Annealed", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If ((WindowInfo.iBasePType = 39) _
                    OrElse (WindowInfo.iBasePType = 35)) Then
            ' Staining Kit Quantity depends on the base product type: 39 or 35 give 1, 37 gives 3,
            ' 38 gives 4, and 36, 28 or 31 give 2. Any other base type, including the 0 left by a
            ' missing window, leaves the question untouched. For example, base type 28 fails the
            ' first three tests and matches the fourth, giving 2.
            If WindowInfo.Q10_ColorFinish_StainingKitQuantity IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q10_ColorFinish_StainingKitQuantity.SetDefaultAndCurrentAnswer("1", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q10_ColorFinish_StainingKitQuantity.SetDefaultAndCurrentAnswer("1", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(60614, "Color / Finish", "Staining Kit Quantity", "1", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If (WindowInfo.iBasePType = 37) Then
            ' This block targets the same question as the one above with a different value. The
            ' value lists never overlap, so only one of the four blocks can set it.
            If WindowInfo.Q10_ColorFinish_StainingKitQuantity IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q10_ColorFinish_StainingKitQuantity.SetDefaultAndCurrentAnswer("3", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q10_ColorFinish_StainingKitQuantity.SetDefaultAndCurrentAnswer("3", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(60616, "Color / Finish", "Staining Kit Quantity", "3", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If (WindowInfo.iBasePType = 38) Then
            If WindowInfo.Q10_ColorFinish_StainingKitQuantity IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q10_ColorFinish_StainingKitQuantity.SetDefaultAndCurrentAnswer("4", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q10_ColorFinish_StainingKitQuantity.SetDefaultAndCurrentAnswer("4", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(60617, "Color / Finish", "Staining Kit Quantity", "4", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If ((WindowInfo.iBasePType = 36) _
                    OrElse (WindowInfo.iBasePType = 28) _
                    OrElse (WindowInfo.iBasePType = 31)) Then
            ' This is the last of the staining kit blocks. The quantity is passed as text, like
            ' the other answers.
            If WindowInfo.Q10_ColorFinish_StainingKitQuantity IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q10_ColorFinish_StainingKitQuantity.SetDefaultAndCurrentAnswer("2", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q10_ColorFinish_StainingKitQuantity.SetDefaultAndCurrentAnswer("2", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(60615, "Color / Finish", "Staining Kit Quantity", "2", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If True Then
            ' The If True block applies to every window that reaches this point. Both handle
            ' heights get H3, and the three glass thickness questions get 4 MM for the interior
            ' panel and 3 MM for the others, whenever those questions were found.
            If WindowInfo.Q11_Hardware_SliderHandleHeight IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q11_Hardware_SliderHandleHeight.SetDefaultAndCurrentAnswer("H3", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q11_Hardware_SliderHandleHeight.SetDefaultAndCurrentAnswer("H3", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(69035, "Hardware", "Slider Handle Height", "H3", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
            If WindowInfo.Q13_Screen_ScreenHandleHeight IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q13_Screen_ScreenHandleHeight.SetDefaultAndCurrentAnswer("H3", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q13_Screen_ScreenHandleHeight.SetDefaultAndCurrentAnswer("H3", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(69040, "Screen", "Screen Handle Height", "H3", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
            If WindowInfo.Q14_Glass_InteriorPanelGlassThickness IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q14_Glass_InteriorPanelGlassThickness.SetDefaultAndCurrentAnswer("4 MM", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q14_Glass_InteriorPanelGlassThickness.SetDefaultAndCurrentAnswer("4 MM", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(73172, "Glass", "Interior Panel Glass Thickness", "4 MM", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
            If WindowInfo.Q15_Glass_ExteriorPanelGlassThickness IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q15_Glass_ExteriorPanelGlassThickness.SetDefaultAndCurrentAnswer("3 MM", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q15_Glass_ExteriorPanelGlassThickness.SetDefaultAndCurrentAnswer("3 MM", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(73173, "Glass", "Exterior Panel Glass Thickness", "3 MM", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
            If WindowInfo.Q16_Glass_GlassThickness IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q16_Glass_GlassThickness.SetDefaultAndCurrentAnswer("3 MM", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q16_Glass_GlassThickness.SetDefaultAndCurrentAnswer("3 MM", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(73174, "Glass", "Glass Thickness", "3 MM", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If Not ((Me.UserObject Is Nothing) _
                OrElse Me.UserObject.Manufacturer) Then
            ' This runs only when a user object exists and its Manufacturer flag is False. With no
            ' user, or with a manufacturer user, Drawing Supplied by Customer keeps whatever the
            ' base defaulting left.
            If WindowInfo.Q18_UnitType_DrawingSuppliedbyCustomer IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q18_UnitType_DrawingSuppliedbyCustomer.SetDefaultAndCurrentAnswer("No", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q18_UnitType_DrawingSuppliedbyCustomer.SetDefaultAndCurrentAnswer("No", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(76829, "Unit Type", "Drawing Supplied by Customer", "No", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If True Then
            ' Another unconditional block: Liquidation and Demo Door default to No, and Scheduling
            ' Priority defaults to Not Specified, for every window.
            If WindowInfo.Q19_UnitType_Liquidation IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q19_UnitType_Liquidation.SetDefaultAndCurrentAnswer("No", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q19_UnitType_Liquidation.SetDefaultAndCurrentAnswer("No", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(79770, "Unit Type", "Liquidation", "No", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
            If WindowInfo.Q20_UnitType_DemoDoor IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q20_UnitType_DemoDoor.SetDefaultAndCurrentAnswer("No", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q20_UnitType_DemoDoor.SetDefaultAndCurrentAnswer("No", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(80233, "Unit Type", "Demo Door", "No", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
            If WindowInfo.Q21_UnitType_SchedulingPriority IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q21_UnitType_SchedulingPriority.SetDefaultAndCurrentAnswer("Not Specified", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q21_UnitType_SchedulingPriority.SetDefaultAndCurrentAnswer("Not Specified", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(79800, "Unit Type", "Scheduling Priority", "Not Specified", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If (WindowInfo.iPType = 26) Then
            ' Assembly is defaulted only when the product type, not the base product type, is 26.
            If WindowInfo.Q22_UnitType_Assembly IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q22_UnitType_Assembly.SetDefaultAndCurrentAnswer("FA Mobile panel Loose Handle Installed", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q22_UnitType_Assembly.SetDefaultAndCurrentAnswer("FA Mobile panel Loose Handle Installed", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(80281, "Unit Type", "Assembly", "FA Mobile panel Loose Handle Installed", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
        'no lookup found
        If (WindowInfo.iSeriesID = 18) Then
            ' Slider Screen Color is defaulted only for series 18, a series that the Interior
            ' Frame Material test earlier does not include.
            If WindowInfo.Q23_Screen_SliderScreenColor IsNot Nothing Then
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig IsNot Nothing Then
                    WindowInfo.Q23_Screen_SliderScreenColor.SetDefaultAndCurrentAnswer("Follow Exterior Panel Color", DirectCast(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)
                Else
                    WindowInfo.Q23_Screen_SliderScreenColor.SetDefaultAndCurrentAnswer("Follow Exterior Panel Color", False)
                End If
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(80700, "Screen", "Slider Screen Color ", "Follow Exterior Panel Color", SharedLibrary.QAHistoryActions.Defaulted, "", WindowInfo.oWindow)
            End If
        End If
    End Sub

End Class
