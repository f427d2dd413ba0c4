' Caches per-window configuration answers and one dimension for the bill-of-materials script. Each
' nested holder class wraps an AWindow, and its constructor stores that window and then runs its
' Init steps in a fixed order, so callers can read public fields instead of repeating lookups. A
' question is looked up by group and question name on the window first, and on its parent window
' only if that fails. The resolved question's CurrentAnswerBackendName is then copied into a
' matching string field. Anything that can't be resolved keeps its default: Nothing for questions
' and answers, -1.0 for the frame height, and 0 for the product type.
Imports WeltaRia
Imports ZALDETIA.PKLibrary
Imports WeltaRia.GeometryUtilities
Imports WeltaRia.BOMMessages
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV1128
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Both float fields start at -1.0F, and no method in this class assigns them, so they read
        ''' -1.0 unless a value is stored from elsewhere.
        ''' </summary>
        Public QV3_Frame_BaseJambDepthFloatValue As Single = -1.0F
        Public QV5_Frame_CustomJambOverallWidthFloatValue As Single = -1.0F
        ''' <summary>
        ''' InitDimensions fills this from the window's "Frame Height" dimension. It stays -1.0 when
        ''' the window is Nothing or no dimension results, so a reader has to treat -1.0 as "no
        ''' height" rather than as a measurement.
        ''' </summary>
        Public DV12_FrameHeightValue As Single = -1.0F

        ''' <summary>
        ''' Resolves the two "Unit Type" questions in three stages: a local lookup in the window's
        ''' own group, a parent-window fallback for any still missing, and then a copy of each
        ''' resolved question's backend answer name. The order matters, because reading answers
        ''' before the fallback would leave questions taken from the parent without an answer.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions3()
            ' With no window nothing is looked up, and every field this method sets keeps its
            ' previous value.
            If Not oWindow Is Nothing Then
                Group9_UnitType = oWindow.QuestionGroups("Unit Type")
                ' A group lookup that gives Nothing skips both local question lookups. Both
                ' questions stay Nothing, so the parent fallback below handles them.
                If Not Group9_UnitType Is Nothing Then
                    Q10_UnitType_OperatingPanelExteriorView = Group9_UnitType.Questions("Operating Panel (Exterior View)")
                    Q13_UnitType_ProductBranding = Group9_UnitType.Questions("Product Branding")
                End If
                ' Only questions still Nothing are requested from the parent, so a question found
                ' on this window always wins over the parent's. tmpQG is passed to both
                ' FindQuestion calls and is not read afterwards.
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q10_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", tmpQG, Q10_UnitType_OperatingPanelExteriorView)
                    If Q13_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", tmpQG, Q13_UnitType_ProductBranding)
                End If
                ' Answers are read only after both lookup stages. An unresolved question leaves
                ' its answer string unassigned rather than set to an empty string.
                If Not Q10_UnitType_OperatingPanelExteriorView Is Nothing Then
                    QV10_UnitType_OperatingPanelExteriorViewAnswer = Q10_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
                End If
                If Not Q13_UnitType_ProductBranding Is Nothing Then
                    QV13_UnitType_ProductBrandingAnswer = Q13_UnitType_ProductBranding.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Uses the same three-stage resolution as InitQuestions3, this time for the "Screen"
        ''' group's option and handle-height questions. The handle height is kept as a backend
        ''' answer name string and is not converted to a number.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions4()
            If Not oWindow Is Nothing Then
                Group14_Screen = oWindow.QuestionGroups("Screen")
                If Not Group14_Screen Is Nothing Then
                    Q15_Screen_ScreenOption = Group14_Screen.Questions("Screen Option")
                    Q16_Screen_ScreenHandleHeight = Group14_Screen.Questions("Screen Handle Height")
                End If
                ' For example, if this window's "Screen" group has "Screen Option" but lacks
                ' "Screen Handle Height", only the handle height is requested from the parent, so
                ' the two answers can come from different windows.
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q15_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", tmpQG, Q15_Screen_ScreenOption)
                    If Q16_Screen_ScreenHandleHeight Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Height", tmpQG, Q16_Screen_ScreenHandleHeight)
                End If
                If Not Q15_Screen_ScreenOption Is Nothing Then
                    QV15_Screen_ScreenOptionAnswer = Q15_Screen_ScreenOption.CurrentAnswerBackendName
                End If
                If Not Q16_Screen_ScreenHandleHeight Is Nothing Then
                    QV16_Screen_ScreenHandleHeightAnswer = Q16_Screen_ScreenHandleHeight.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Looks up the "Frame Height" dimension by name through FindDimension into
        ''' D12_FrameHeightFree, then copies its Value into DV12_FrameHeightValue. Unlike the
        ''' question steps, there is no parent-window fallback here, so a window without its own
        ''' "Frame Height" leaves DV12 at -1.0.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitDimensions()
            If Not oWindow Is Nothing Then
                oWindow.FindDimension("Frame Height", D12_FrameHeightFree)
                ' This guard keeps the Value read from running when no dimension object results
                ' from the lookup.
                If Not D12_FrameHeightFree Is Nothing Then
                    DV12_FrameHeightValue = D12_FrameHeightFree.Value
                End If
            End If
        End Sub

        ''' <summary>
        ''' The window is stored before any Init step because each step reads the oWindow field, not
        ''' the constructor parameter. The steps then run in a fixed order. InitQuestions3,
        ''' InitQuestions4 and InitDimensions each check oWindow first, so passing Nothing leaves
        ''' their fields at their defaults instead of failing.
        ''' </summary>
        <JitInPKCaching()> _
            Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' The smallest holder here: it keeps the window and its product type, and does no question or
    ''' dimension lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIV589
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when the constructor receives Nothing; otherwise InitOtherFields copies
        ''' oWindow.ProductType into it.
        ''' </summary>
        Public iPType As ProductTypes = 0

        <JitInPKCaching()> _
            Private Sub InitOtherFields()
            If Not oWindow Is Nothing Then
                iPType = oWindow.ProductType
            End If
        End Sub

        ''' <summary>
        ''' The field must be assigned before InitOtherFields runs, because that method tests and
        ''' reads Me.oWindow rather than the parameter.
        ''' </summary>
        <JitInPKCaching()> _
            Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Holds two "Unit Type" answers, "Operation / Venting" and "Direct Set Sidelite Options", both
    ''' resolved in a single step.
    ''' </summary>
    Private Class WindowInfo_WNAIV588
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperationVenting As Question
        ''' <summary>
        ''' Holds the backend answer name of the venting question. It stays Nothing when the window
        ''' is Nothing or when neither the window nor its parent provides the question.
        ''' </summary>
        Public QV2_UnitType_OperationVentingAnswer As String
        Public Q3_UnitType_DirectSetSideliteOptions As Question
        Public QV3_UnitType_DirectSetSideliteOptionsAnswer As String

        ''' <summary>
        ''' Looks up both questions in the window's own "Unit Type" group, asks the parent window
        ''' for whichever is still missing, and then copies their current backend answer names.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Not oWindow Is Nothing Then
                Group1_UnitType = oWindow.QuestionGroups("Unit Type")
                If Not Group1_UnitType Is Nothing Then
                    Q2_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
                    Q3_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
                End If
                ' Without a parent window, a question missing locally simply stays Nothing, and no
                ' error is raised here.
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q2_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", tmpQG, Q2_UnitType_OperationVenting)
                    If Q3_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", tmpQG, Q3_UnitType_DirectSetSideliteOptions)
                End If
                If Not Q2_UnitType_OperationVenting Is Nothing Then
                    QV2_UnitType_OperationVentingAnswer = Q2_UnitType_OperationVenting.CurrentAnswerBackendName
                End If
                If Not Q3_UnitType_DirectSetSideliteOptions Is Nothing Then
                    QV3_UnitType_DirectSetSideliteOptionsAnswer = Q3_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
                End If
            End If
        End Sub

        <JitInPKCaching()> _
            Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Reads one question from each of two groups, "Frame" and "Unit Type". Each group has its own
    ''' step, and neither step depends on the other's results.
    ''' </summary>
    Private Class WindowInfo_WNAIV531
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_MullingConstructionMethod As Question
        Public QV4_UnitType_MullingConstructionMethodAnswer As String

        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Not oWindow Is Nothing Then
                Group1_Frame = oWindow.QuestionGroups("Frame")
                If Not Group1_Frame Is Nothing Then
                    Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                End If
                ' The fallback works per question, so the sill type can come from the parent even
                ' when the "Frame" group exists locally but lacks "Sill Type".
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpQG, Q2_Frame_SillType)
                End If
                If Not Q2_Frame_SillType Is Nothing Then
                    QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
                End If
            End If
        End Sub

        <JitInPKCaching()> _
            Private Sub InitQuestions2()
            If Not oWindow Is Nothing Then
                ' "Unit Type" is resolved independently of "Frame", so one answer can come from
                ' this window while the other comes from the parent.
                Group3_UnitType = oWindow.QuestionGroups("Unit Type")
                If Not Group3_UnitType Is Nothing Then
                    Q4_UnitType_MullingConstructionMethod = Group3_UnitType.Questions("Mulling Construction Method")
                End If
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q4_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tmpQG, Q4_UnitType_MullingConstructionMethod)
                End If
                If Not Q4_UnitType_MullingConstructionMethod Is Nothing Then
                    QV4_UnitType_MullingConstructionMethodAnswer = Q4_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Runs the Frame step and then the Unit Type step. The two steps write disjoint fields, so
        ''' swapping them would not change any result.
        ''' </summary>
        <JitInPKCaching()> _
            Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the swing orientation from "Unit Type" and the two sill-extension questions from
    ''' "Frame".
    ''' </summary>
    Private Class WindowInfo_WNAIV484
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SwingOrientation As Question
        Public QV2_UnitType_SwingOrientationAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_SillExtendedtositbrickmould As Question
        Public QV4_Frame_SillExtendedtositbrickmouldAnswer As String
        Public Q5_Frame_SillHornLength As Question
        ''' <summary>
        ''' The sill horn length stays a backend answer string, and no numeric conversion happens in
        ''' this class.
        ''' </summary>
        Public QV5_Frame_SillHornLengthAnswer As String

        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Not oWindow Is Nothing Then
                Group1_UnitType = oWindow.QuestionGroups("Unit Type")
                If Not Group1_UnitType Is Nothing Then
                    Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
                End If
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q2_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tmpQG, Q2_UnitType_SwingOrientation)
                End If
                If Not Q2_UnitType_SwingOrientation Is Nothing Then
                    QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' One "Frame" group lookup feeds both questions, and each question still missing gets its
        ''' own parent request. For example, if the local group has only "Sill Horn Length", a
        ''' single FindQuestion call is made, for "Sill Extended to sit brickmould".
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions2()
            If Not oWindow Is Nothing Then
                Group3_Frame = oWindow.QuestionGroups("Frame")
                If Not Group3_Frame Is Nothing Then
                    Q4_Frame_SillExtendedtositbrickmould = Group3_Frame.Questions("Sill Extended to sit brickmould")
                    Q5_Frame_SillHornLength = Group3_Frame.Questions("Sill Horn Length")
                End If
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q4_Frame_SillExtendedtositbrickmould Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extended to sit brickmould", tmpQG, Q4_Frame_SillExtendedtositbrickmould)
                    If Q5_Frame_SillHornLength Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Horn Length", tmpQG, Q5_Frame_SillHornLength)
                End If
                If Not Q4_Frame_SillExtendedtositbrickmould Is Nothing Then
                    QV4_Frame_SillExtendedtositbrickmouldAnswer = Q4_Frame_SillExtendedtositbrickmould.CurrentAnswerBackendName
                End If
                If Not Q5_Frame_SillHornLength Is Nothing Then
                    QV5_Frame_SillHornLengthAnswer = Q5_Frame_SillHornLength.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Stores the window, then runs the "Unit Type" step before the "Frame" step. The steps
        ''' share no fields.
        ''' </summary>
        <JitInPKCaching()> _
            Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the "Frame" / "Sill Type" answer and carries one pair of Boolean fields.
    ''' </summary>
    Private Class WindowInfo_WNAIV530
        Public oWindow As AWindow
        ''' <summary>
        ''' The NotSet field starts True, while CF_A14I958C5 starts False, the Boolean default.
        ''' </summary>
        Public CFNotSet_A14I958C5 As Boolean = True
        Public CF_A14I958C5 As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        ''' <summary>
        ''' Uses the same local-then-parent resolution for "Sill Type" alone. If the window is
        ''' Nothing, the question and answer both stay Nothing.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Not oWindow Is Nothing Then
                Group1_Frame = oWindow.QuestionGroups("Frame")
                If Not Group1_Frame Is Nothing Then
                    Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                End If
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpQG, Q2_Frame_SillType)
                End If
                If Not Q2_Frame_SillType Is Nothing Then
                    QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
                End If
            End If
        End Sub

        <JitInPKCaching()> _
            Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches "Sill Type" and "Frame Thickness" from the "Frame" group, and carries two pairs of
    ''' Boolean fields.
    ''' </summary>
    Private Class WindowInfo_WNAIV529
        Public oWindow As AWindow
        ''' <summary>
        ''' Each NotSet field starts True, and its CF partner starts False.
        ''' </summary>
        Public CFNotSet_A14I958C4 As Boolean = True
        Public CF_A14I958C4 As Boolean
        Public CFNotSet_A14I958C6 As Boolean = True
        Public CF_A14I958C6 As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String
        Public Q3_Frame_FrameThickness As Question
        Public QV3_Frame_FrameThicknessAnswer As String

        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Not oWindow Is Nothing Then
                Group1_Frame = oWindow.QuestionGroups("Frame")
                If Not Group1_Frame Is Nothing Then
                    Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                    Q3_Frame_FrameThickness = Group1_Frame.Questions("Frame Thickness")
                End If
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpQG, Q2_Frame_SillType)
                    ' Frame thickness falls back to the parent independently of sill type. If the
                    ' parent is asked for both, the two answers may come from the parent while the
                    ' local "Frame" group supplies neither.
                    If Q3_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", tmpQG, Q3_Frame_FrameThickness)
                End If
                If Not Q2_Frame_SillType Is Nothing Then
                    QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
                End If
                If Not Q3_Frame_FrameThickness Is Nothing Then
                    QV3_Frame_FrameThicknessAnswer = Q3_Frame_FrameThickness.CurrentAnswerBackendName
                End If
            End If
        End Sub

        <JitInPKCaching()> _
            Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' The widest holder here, with seven "Frame" questions, two "Unit Type" questions and one
    ''' "Door Panel" question. Three steps resolve them, one step per group.
    ''' </summary>
    Private Class WindowInfo_WNAIV527
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String
        Public Q3_Frame_SillExtendedtositbrickmould As Question
        Public QV3_Frame_SillExtendedtositbrickmouldAnswer As String
        Public Q4_Frame_SillHornLength As Question
        Public QV4_Frame_SillHornLengthAnswer As String
        ''' <summary>
        ''' Jamb width, sill depth and base jamb depth are kept as backend answer strings, and
        ''' nothing in this class parses them into numbers.
        ''' </summary>
        Public Q7_Frame_JambWidth As Question
        Public QV7_Frame_JambWidthAnswer As String
        Public Q8_Frame_SillDepth As Question
        Public QV8_Frame_SillDepthAnswer As String
        Public Q11_Frame_BaseJambDepth As Question
        Public QV11_Frame_BaseJambDepthAnswer As String
        Public Q12_Frame_SillFinish As Question
        Public QV12_Frame_SillFinishAnswer As String
        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_ProductBranding As Question
        Public QV6_UnitType_ProductBrandingAnswer As String
        Public Q13_UnitType_MullingConstructionMethod As Question
        Public QV13_UnitType_MullingConstructionMethodAnswer As String
        Public Group9_DoorPanel As QuestionGroup
        Public Q10_DoorPanel_StandardGlazingType As Question
        Public QV10_DoorPanel_StandardGlazingTypeAnswer As String

        ''' <summary>
        ''' A single "Frame" group lookup supplies all seven questions. Each one the group lacks is
        ''' requested from the parent individually, so a window with no "Frame" group but with a
        ''' parent makes seven FindQuestion calls.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Not oWindow Is Nothing Then
                Group1_Frame = oWindow.QuestionGroups("Frame")
                If Not Group1_Frame Is Nothing Then
                    Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                    Q3_Frame_SillExtendedtositbrickmould = Group1_Frame.Questions("Sill Extended to sit brickmould")
                    Q4_Frame_SillHornLength = Group1_Frame.Questions("Sill Horn Length")
                    Q7_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                    Q8_Frame_SillDepth = Group1_Frame.Questions("Sill Depth")
                    Q11_Frame_BaseJambDepth = Group1_Frame.Questions("Base Jamb Depth")
                    Q12_Frame_SillFinish = Group1_Frame.Questions("Sill Finish")
                End If
                ' For example, if the local group holds five of the seven questions, exactly two
                ' parent requests follow, for the two that stayed Nothing.
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpQG, Q2_Frame_SillType)
                    If Q3_Frame_SillExtendedtositbrickmould Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extended to sit brickmould", tmpQG, Q3_Frame_SillExtendedtositbrickmould)
                    If Q4_Frame_SillHornLength Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Horn Length", tmpQG, Q4_Frame_SillHornLength)
                    If Q7_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", tmpQG, Q7_Frame_JambWidth)
                    If Q8_Frame_SillDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", tmpQG, Q8_Frame_SillDepth)
                    If Q11_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", tmpQG, Q11_Frame_BaseJambDepth)
                    If Q12_Frame_SillFinish Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", tmpQG, Q12_Frame_SillFinish)
                End If
                ' Each answer is copied behind its own null check, so one unresolved question
                ' leaves only its own answer string unassigned.
                If Not Q2_Frame_SillType Is Nothing Then
                    QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
                End If
                If Not Q3_Frame_SillExtendedtositbrickmould Is Nothing Then
                    QV3_Frame_SillExtendedtositbrickmouldAnswer = Q3_Frame_SillExtendedtositbrickmould.CurrentAnswerBackendName
                End If
                If Not Q4_Frame_SillHornLength Is Nothing Then
                    QV4_Frame_SillHornLengthAnswer = Q4_Frame_SillHornLength.CurrentAnswerBackendName
                End If
                If Not Q7_Frame_JambWidth Is Nothing Then
                    QV7_Frame_JambWidthAnswer = Q7_Frame_JambWidth.CurrentAnswerBackendName
                End If
                If Not Q8_Frame_SillDepth Is Nothing Then
                    QV8_Frame_SillDepthAnswer = Q8_Frame_SillDepth.CurrentAnswerBackendName
                End If
                If Not Q11_Frame_BaseJambDepth Is Nothing Then
                    QV11_Frame_BaseJambDepthAnswer = Q11_Frame_BaseJambDepth.CurrentAnswerBackendName
                End If
                If Not Q12_Frame_SillFinish Is Nothing Then
                    QV12_Frame_SillFinishAnswer = Q12_Frame_SillFinish.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Resolves "Product Branding" and "Mulling Construction Method" from the "Unit Type" group
        ''' with the same three stages. A missing "Frame" group from the previous step has no effect
        ''' here.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions2()
            If Not oWindow Is Nothing Then
                Group5_UnitType = oWindow.QuestionGroups("Unit Type")
                If Not Group5_UnitType Is Nothing Then
                    Q6_UnitType_ProductBranding = Group5_UnitType.Questions("Product Branding")
                    Q13_UnitType_MullingConstructionMethod = Group5_UnitType.Questions("Mulling Construction Method")
                End If
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q6_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", tmpQG, Q6_UnitType_ProductBranding)
                    If Q13_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tmpQG, Q13_UnitType_MullingConstructionMethod)
                End If
                If Not Q6_UnitType_ProductBranding Is Nothing Then
                    QV6_UnitType_ProductBrandingAnswer = Q6_UnitType_ProductBranding.CurrentAnswerBackendName
                End If
                If Not Q13_UnitType_MullingConstructionMethod Is Nothing Then
                    QV13_UnitType_MullingConstructionMethodAnswer = Q13_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' "Door Panel" is looked up under its own group name, and its standard glazing type
        ''' resolves the same local-then-parent way.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions3()
            If Not oWindow Is Nothing Then
                Group9_DoorPanel = oWindow.QuestionGroups("Door Panel")
                If Not Group9_DoorPanel Is Nothing Then
                    Q10_DoorPanel_StandardGlazingType = Group9_DoorPanel.Questions("Standard Glazing Type")
                End If
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q10_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", tmpQG, Q10_DoorPanel_StandardGlazingType)
                End If
                If Not Q10_DoorPanel_StandardGlazingType Is Nothing Then
                    QV10_DoorPanel_StandardGlazingTypeAnswer = Q10_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Runs the Frame, Unit Type and Door Panel steps after storing the window. Each step reads
        ''' only oWindow and writes only its own fields, so the results don't depend on their order.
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
    ''' Holds only the "Frame" / "Sill Type" question and its answer, both resolved in the
    ''' constructor.
    ''' </summary>
    Private Class WindowInfo_WNAIV958
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Not oWindow Is Nothing Then
                Group1_Frame = oWindow.QuestionGroups("Frame")
                If Not Group1_Frame Is Nothing Then
                    Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                End If
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpQG, Q2_Frame_SillType)
                End If
                ' If the question is found neither locally nor on the parent,
                ' QV2_Frame_SillTypeAnswer stays Nothing.
                If Not Q2_Frame_SillType Is Nothing Then
                    QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
                End If
            End If
        End Sub

        <JitInPKCaching()> _
            Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Has the same fields and single sill-type lookup as WindowInfo_WNAIV958.
    ''' </summary>
    Private Class WindowInfo_WNAIV24
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Not oWindow Is Nothing Then
                Group1_Frame = oWindow.QuestionGroups("Frame")
                If Not Group1_Frame Is Nothing Then
                    Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                End If
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpQG, Q2_Frame_SillType)
                End If
                If Not Q2_Frame_SillType Is Nothing Then
                    QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Stores the window, then resolves the sill type in a single step.
        ''' </summary>
        <JitInPKCaching()> _
            Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches "Sill Horn Length" from the "Frame" group and carries two pairs of Boolean fields.
    ''' </summary>
    Private Class WindowInfo_WNAIV544
        Public oWindow As AWindow
        ''' <summary>
        ''' Each NotSet field starts True, and its CF partner starts False.
        ''' </summary>
        Public CFNotSet_A14I958C2 As Boolean = True
        Public CF_A14I958C2 As Boolean
        Public CFNotSet_A14I958C3 As Boolean = True
        Public CF_A14I958C3 As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillHornLength As Question
        Public QV2_Frame_SillHornLengthAnswer As String

        ''' <summary>
        ''' Resolves "Sill Horn Length" from this window's "Frame" group, or from the parent if it's
        ''' missing there, and keeps its backend answer name as a string.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Not oWindow Is Nothing Then
                Group1_Frame = oWindow.QuestionGroups("Frame")
                If Not Group1_Frame Is Nothing Then
                    Q2_Frame_SillHornLength = Group1_Frame.Questions("Sill Horn Length")
                End If
                If Not oWindow.ParentWindow Is Nothing Then
                    Dim tmpQG As QuestionGroup = Nothing
                    If Q2_Frame_SillHornLength Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Horn Length", tmpQG, Q2_Frame_SillHornLength)
                End If
                If Not Q2_Frame_SillHornLength Is Nothing Then
                    QV2_Frame_SillHornLengthAnswer = Q2_Frame_SillHornLength.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' The window must be stored before InitQuestions1, because that method reads the field.
        ''' </summary>
        <JitInPKCaching()> _
            Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

End Class
