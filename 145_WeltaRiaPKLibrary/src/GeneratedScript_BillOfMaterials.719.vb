Imports WeltaRia.PKLibrary.Types


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    Partial Private Class WindowInfo_WNAIV795

        ''' <summary>
        ''' Fills the Frame fields. The window's own Frame group is tried first and the parent
        ''' window second, for each question separately, and then answers are read from
        ''' whichever questions were found.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                ' With no window, the constructor still returns an object, and every group,
                ' question and answer field in it stays Nothing.
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_Frame = oWindow.QuestionGroups("Frame")
            ' Without a Frame group on the window, Group1_Frame stays Nothing and every Frame
            ' question goes to the parent lookup. Calling Questions on Nothing would throw a
            ' NullReferenceException, which is why this guard is needed.
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions("Interior Jamb Extension Application Method")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q4_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q5_Frame_LumaExteriorFrameExtension = Group1_Frame.Questions("Luma Exterior Frame Extension")
                Q6_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                ' qg is scratch storage shared by every FindQuestion call below. Its value is
                ' never read in this method; only the question argument is used.
                Dim qg As QuestionGroup = Nothing
                ' Each question falls back on its own. When the window has a Frame group that
                ' lacks only some of these questions, some answers come from the window and
                ' others from the parent.
                If Q2_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then
                    ' Runs only for a question the window's own group did not supply, so an
                    ' answer set on the window always takes precedence over the parent's.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", qg, Q2_Frame_InteriorJambExtensionApplicationMethod)
                End If
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", qg, Q3_Frame_OtherJambExtensionWidth)
                End If
                If Q4_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", qg, Q4_Frame_JambWidth)
                End If
                If Q5_Frame_LumaExteriorFrameExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Exterior Frame Extension", qg, Q5_Frame_LumaExteriorFrameExtension)
                End If
                If Q6_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", qg, Q6_Frame_LumaExtensionMaterial)
                End If
            End If
            'Assign answer variables
            If Not Q2_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then
                ' The answer string is copied once, while the object is built. A later change
                ' to the question's answer shows up only by reading the question field again,
                ' not this copy.
                QV2_Frame_InteriorJambExtensionApplicationMethodAnswer = Q2_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_OtherJambExtensionWidth Is Nothing Then
                QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q4_Frame_JambWidth Is Nothing Then
                QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q5_Frame_LumaExteriorFrameExtension Is Nothing Then
                QV5_Frame_LumaExteriorFrameExtensionAnswer = Q5_Frame_LumaExteriorFrameExtension.CurrentAnswerBackendName
            End If
            If Not Q6_Frame_LumaExtensionMaterial Is Nothing Then
                QV6_Frame_LumaExtensionMaterialAnswer = Q6_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs before InitQuestions1, and both run inside the constructor.
            ' Everything is read once, at construction.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV992
        ''' <summary>
        ''' Holds a single Color / Finish question, Glazing Vinyl Color, looked up on the window
        ''' first and then on the parent window.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_GlazingVinylColor As Question
        Public QV2_ColorFinish_GlazingVinylColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Not Group1_ColorFinish Is Nothing Then
                Q2_ColorFinish_GlazingVinylColor = Group1_ColorFinish.Questions("Glazing Vinyl Color")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_ColorFinish_GlazingVinylColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Glazing Vinyl Color", qg, Q2_ColorFinish_GlazingVinylColor)
                End If
            End If
            'Assign answer variables
            If Not Q2_ColorFinish_GlazingVinylColor Is Nothing Then
                QV2_ColorFinish_GlazingVinylColorAnswer = Q2_ColorFinish_GlazingVinylColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV993
        ''' <summary>
        ''' The Unit Type / Assembly lookup is also made in WindowInfo_WNAIV797 and
        ''' WindowInfo_WNAIV794. Each class looks it up separately, so a renamed question has to
        ''' be changed in all three.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question
        Public QV2_UnitType_AssemblyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", qg, Q2_UnitType_Assembly)
                End If
            End If
            'Assign answer variables
            If Not Q2_UnitType_Assembly Is Nothing Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV923
        ''' <summary>
        ''' Holds the Frame group's Sill Finish question and its answer.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillFinish As Question
        Public QV2_Frame_SillFinishAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_SillFinish = Group1_Frame.Questions("Sill Finish")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_Frame_SillFinish Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", qg, Q2_Frame_SillFinish)
                End If
            End If
            'Assign answer variables
            If Not Q2_Frame_SillFinish Is Nothing Then
                QV2_Frame_SillFinishAnswer = Q2_Frame_SillFinish.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV797
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question
        Public QV2_UnitType_AssemblyAnswer As String
        ''' <summary>
        ''' Group and question numbers run across the whole class, so the Frame group is Group3
        ''' and its question is Q4 even though they are the first Frame fields.
        ''' </summary>
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_InteriorPVCJTrim34 As Question
        Public QV4_Frame_InteriorPVCJTrim34Answer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", qg, Q2_UnitType_Assembly)
                End If
            End If
            'Assign answer variables
            If Not Q2_UnitType_Assembly Is Nothing Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Repeats the window check and reads the Frame group by itself. It relies on nothing
        ''' set by InitQuestions1.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Not Group3_Frame Is Nothing Then
                Q4_Frame_InteriorPVCJTrim34 = Group3_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q4_Frame_InteriorPVCJTrim34 Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", qg, Q4_Frame_InteriorPVCJTrim34)
                End If
            End If
            'Assign answer variables
            If Not Q4_Frame_InteriorPVCJTrim34 Is Nothing Then
                QV4_Frame_InteriorPVCJTrim34Answer = Q4_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Each phase reads its own group and writes only its own fields, so running them
            ' in either order gives the same result.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV792
        ''' <summary>
        ''' Holds the Hardware group's Keyed Alike question. WindowInfo_WNAIV794 reads the same
        ''' question by itself.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_KeyedAlike As Question
        Public QV2_Hardware_KeyedAlikeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_KeyedAlike = Group1_Hardware.Questions("Keyed Alike")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_Hardware_KeyedAlike Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Alike", qg, Q2_Hardware_KeyedAlike)
                End If
            End If
            'Assign answer variables
            If Not Q2_Hardware_KeyedAlike Is Nothing Then
                QV2_Hardware_KeyedAlikeAnswer = Q2_Hardware_KeyedAlike.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV981
        ''' <summary>
        ''' Holds only the window and a flag pair. Constructing it reads no questions, unlike
        ''' the other window classes.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True while CF_isQuestVisibleHardwareKeyedAlikewith starts False. Nothing in
        ''' this class changes either field, so a False in the CF_ field is only its default
        ''' until other code sets the pair.
        ''' </summary>
        Public CFNotSet_isQuestVisibleHardwareKeyedAlikewith As Boolean = True
        Public CF_isQuestVisibleHardwareKeyedAlikewith As Boolean

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    Private Class WindowInfo_WNAIV794
        ''' <summary>
        ''' Numbers run across the class: the Hardware questions are Q2, Q3, Q6 and Q7, and the
        ''' Unit Type question is Q5. The numbers only name the fields; lookup order follows the
        ''' statements.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockColor As Question
        Public QV2_Hardware_LockColorAnswer As String
        Public Q3_Hardware_LockType As Question
        Public QV3_Hardware_LockTypeAnswer As String
        Public Q6_Hardware_KeyedOption As Question
        Public QV6_Hardware_KeyedOptionAnswer As String
        Public Q7_Hardware_KeyedAlike As Question
        Public QV7_Hardware_KeyedAlikeAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_Assembly As Question
        Public QV5_UnitType_AssemblyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                ' All four Hardware questions come from the same group object, so when the
                ' window has no Hardware group all four depend on the parent lookup.
                Q2_Hardware_LockColor = Group1_Hardware.Questions("Lock Color")
                Q3_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
                Q6_Hardware_KeyedOption = Group1_Hardware.Questions("Keyed Option")
                Q7_Hardware_KeyedAlike = Group1_Hardware.Questions("Keyed Alike")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_Hardware_LockColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", qg, Q2_Hardware_LockColor)
                End If
                If Q3_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", qg, Q3_Hardware_LockType)
                End If
                If Q6_Hardware_KeyedOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", qg, Q6_Hardware_KeyedOption)
                End If
                If Q7_Hardware_KeyedAlike Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Alike", qg, Q7_Hardware_KeyedAlike)
                End If
            End If
            'Assign answer variables
            If Not Q2_Hardware_LockColor Is Nothing Then
                QV2_Hardware_LockColorAnswer = Q2_Hardware_LockColor.CurrentAnswerBackendName
            End If
            If Not Q3_Hardware_LockType Is Nothing Then
                QV3_Hardware_LockTypeAnswer = Q3_Hardware_LockType.CurrentAnswerBackendName
            End If
            If Not Q6_Hardware_KeyedOption Is Nothing Then
                QV6_Hardware_KeyedOptionAnswer = Q6_Hardware_KeyedOption.CurrentAnswerBackendName
            End If
            If Not Q7_Hardware_KeyedAlike Is Nothing Then
                QV7_Hardware_KeyedAlikeAnswer = Q7_Hardware_KeyedAlike.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_Assembly = Group4_UnitType.Questions("Assembly")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q5_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", qg, Q5_UnitType_Assembly)
                End If
            End If
            'Assign answer variables
            If Not Q5_UnitType_Assembly Is Nothing Then
                QV5_UnitType_AssemblyAnswer = Q5_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Hardware is read in the first phase and Unit Type in the second. Neither phase
            ' uses the other's fields.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV925
        Public oWindow As AWindow
        ''' <summary>
        ''' Holds four Color / Finish questions from one group along with their answer strings.
        ''' </summary>
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q3_ColorFinish_ExteriorColor As Question
        Public QV3_ColorFinish_ExteriorColorAnswer As String
        Public Q4_ColorFinish_InteriorColor As Question
        Public QV4_ColorFinish_InteriorColorAnswer As String
        Public Q5_ColorFinish_PaintColor As Question
        Public QV5_ColorFinish_PaintColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Not Group1_ColorFinish Is Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q3_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
                Q4_ColorFinish_InteriorColor = Group1_ColorFinish.Questions("Interior Color")
                Q5_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                ' As with the Frame questions, each colour question falls back separately, so
                ' Paint, Exterior Color, Interior Color and Paint Color can come from
                ' different windows.
                If Q2_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qg, Q2_ColorFinish_Paint)
                End If
                If Q3_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", qg, Q3_ColorFinish_ExteriorColor)
                End If
                If Q4_ColorFinish_InteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", qg, Q4_ColorFinish_InteriorColor)
                End If
                If Q5_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", qg, Q5_ColorFinish_PaintColor)
                End If
            End If
            'Assign answer variables
            If Not Q2_ColorFinish_Paint Is Nothing Then
                QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Not Q3_ColorFinish_ExteriorColor Is Nothing Then
                QV3_ColorFinish_ExteriorColorAnswer = Q3_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Not Q4_ColorFinish_InteriorColor Is Nothing Then
                QV4_ColorFinish_InteriorColorAnswer = Q4_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            If Not Q5_ColorFinish_PaintColor Is Nothing Then
                QV5_ColorFinish_PaintColorAnswer = Q5_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV966
        ''' <summary>
        ''' Reads Screen in the first phase and Unit Type in the second. Each phase has its own
        ''' group and its own fallback.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenHandleHeight As Question
        Public QV2_Screen_ScreenHandleHeightAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Not Group1_Screen Is Nothing Then
                Q2_Screen_ScreenHandleHeight = Group1_Screen.Questions("Screen Handle Height")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_Screen_ScreenHandleHeight Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Height", qg, Q2_Screen_ScreenHandleHeight)
                End If
            End If
            'Assign answer variables
            If Not Q2_Screen_ScreenHandleHeight Is Nothing Then
                QV2_Screen_ScreenHandleHeightAnswer = Q2_Screen_ScreenHandleHeight.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                ' The question key here is the same as the group name, Unit Type. The outer
                ' lookup selects the group and this one selects the question inside it.
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    ' The group and the question are both named Unit Type. Both arguments are
                    ' still required, group first and question second, as in every other
                    ' FindQuestion call here.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", qg, Q4_UnitType_UnitType)
                End If
            End If
            'Assign answer variables
            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Private Class GrilleAppInfo_WNAIV955
        ''' <summary>
        ''' Holds one grille app, its GAI number and the Spacer Bar Included answer. It does not
        ''' hold a window.
        ''' </summary>
        Public ga As AGrilleApp
        Public iGAI As Integer
        Public Q1_ga_SpacerBarIncluded As Question
        Public QV1_ga_SpacerBarIncludedAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            'If initializations for phase 1 haven't been done or did not work, return now
            If ga Is Nothing Then
                Exit Sub
            End If
            ' iGAI is a copy of ga.GAI taken at construction. It stays 0 when ga is Nothing.
            iGAI = ga.GAI
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If ga Is Nothing Then
                Exit Sub
            End If
            ' Grille app questions have no parent fallback. If this grille app lacks Spacer
            ' Bar Included, both the question and its answer stay Nothing.
            Q1_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            'Assign answer variables
            If Not Q1_ga_SpacerBarIncluded Is Nothing Then
                QV1_ga_SpacerBarIncludedAnswer = Q1_ga_SpacerBarIncluded.CurrentAnswerBackendName()
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            ' InitOtherFields and InitQuestions1 each check ga separately, so a Nothing grille
            ' app leaves iGAI at 0 and the question and answer at Nothing.
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV791
        ''' <summary>
        ''' Holds the Hardware group's Security Bar question, looked up on the window first and
        ''' then on the parent.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_SecurityBar As Question
        Public QV2_Hardware_SecurityBarAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_SecurityBar = Group1_Hardware.Questions("Security Bar")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_Hardware_SecurityBar Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", qg, Q2_Hardware_SecurityBar)
                End If
            End If
            'Assign answer variables
            If Not Q2_Hardware_SecurityBar Is Nothing Then
                QV2_Hardware_SecurityBarAnswer = Q2_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV967
        ''' <summary>
        ''' Holds the Toplite Installation answer along with a flag pair. The constructor sets
        ''' only the question fields, never the flags.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Same pairing as the Keyed Alike flags: starts True beside CF_IsToplitePresent at
        ''' False, and this class never writes either one.
        ''' </summary>
        Public CFNotSet_IsToplitePresent As Boolean = True
        Public CF_IsToplitePresent As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_TopliteInstallation As Question
        Public QV2_UnitType_TopliteInstallationAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If initializations for phase 1 haven't been done or did not work, return now
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Assign the QuestionGroup object
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                ' If the window has a Unit Type group without this question, the parent lookup
                ' below still runs for it.
                Q2_UnitType_TopliteInstallation = Group1_UnitType.Questions("Toplite Installation")
            End If
            'In case the question is not found on the window look on the parent window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_UnitType_TopliteInstallation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Toplite Installation", qg, Q2_UnitType_TopliteInstallation)
                End If
            End If
            'Assign answer variables
            If Not Q2_UnitType_TopliteInstallation Is Nothing Then
                QV2_UnitType_TopliteInstallationAnswer = Q2_UnitType_TopliteInstallation.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


End Class
