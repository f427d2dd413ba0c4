' Nested per-window holder classes each take an AWindow in their constructor, store it, and then
' run Init routines that copy named question groups, questions, a dimension, grille data or the
' product type from that window into public fields. A question is looked up first in the window's
' own group by name. Any question still Nothing is then sought through the parent window's
' FindQuestion with the same group and question names, and only after that is each found
' question's CurrentAnswerBackendName copied into its answer string field. Every Init routine
' first checks oWindow for Nothing, so the constructor must assign oWindow before calling them,
' and a Nothing window leaves every field at its default.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPC251
        ''' <summary>
        ''' Window read by the Init routines for its question groups and parent; it has to be set
        ''' before they run, because each one does no work while it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' The CFNotSet_ flags start True; no Init routine in this class assigns them.
        ''' </summary>
        Public CFNotSet_A13I512Cclp As Boolean = True
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CFNotSet_A11I522Cfd As Boolean = True
        ''' <summary>
        ''' Taken from this window's own "Color / Finish" group. When that group is absent it stays
        ''' Nothing, and every question below is then sought only through the parent window.
        ''' </summary>
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        ''' <summary>
        ''' Each QV answer field holds the question's CurrentAnswerBackendName as read during
        ''' construction, or Nothing when the question was not found either here or via the parent.
        ''' </summary>
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String
        Public Q5_ColorFinish_PaintColor As Question
        Public QV5_ColorFinish_PaintColorAnswer As String
        Public Q6_ColorFinish_ExteriorColor As Question
        Public QV6_ColorFinish_ExteriorColorAnswer As String
        Public Q7_ColorFinish_ExteriorFrameStopperColor As Question
        Public QV7_ColorFinish_ExteriorFrameStopperColorAnswer As String
        Public Q8_ColorFinish_ExteriorFramePaintColors As Question
        Public QV8_ColorFinish_ExteriorFramePaintColorsAnswer As String

        ''' <summary>
        ''' Fills the five Color / Finish questions and their answers in three passes: a direct
        ''' lookup by name in this window's group, a parent lookup for each question still Nothing,
        ''' then an answer read for each question now found. For example, if this window's group has
        ''' "Paint Color" but not "Exterior Color", only "Exterior Color" triggers a FindQuestion
        ''' call on the parent. Its answer field stays Nothing if the field is still Nothing after
        ''' that call.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) = False Then
                ' The Nothing check that follows allows for Item yielding Nothing, which skips all
                ' five direct lookups and leaves the parent pass to find them.
                Group3_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
                If (Group3_ColorFinish Is Nothing) = False Then
                    Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions.Item("Frame Options Color")
                    Q5_ColorFinish_PaintColor = Group3_ColorFinish.Questions.Item("Paint Color")
                    Q6_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions.Item("Exterior Color")
                    Q7_ColorFinish_ExteriorFrameStopperColor = Group3_ColorFinish.Questions.Item("Exterior Frame Stopper Color")
                    Q8_ColorFinish_ExteriorFramePaintColors = Group3_ColorFinish.Questions.Item("Exterior Frame Paint Colors")
                End If
                ' The parent pass is skipped entirely for a window whose ParentWindow is Nothing.
                ' Otherwise it runs only for questions the direct lookup left Nothing, so a
                ' question present in this window always wins over the parent's question of the
                ' same name.
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    If (Q4_ColorFinish_FrameOptionsColor Is Nothing) = True Then
                        ' The question field itself is the last argument. The Nothing checks
                        ' further down decide from that field alone whether an answer is read.
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", QG, Q4_ColorFinish_FrameOptionsColor)
                    End If
                    If (Q5_ColorFinish_PaintColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", QG, Q5_ColorFinish_PaintColor)
                    End If
                    If (Q6_ColorFinish_ExteriorColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", QG, Q6_ColorFinish_ExteriorColor)
                    End If
                    If (Q7_ColorFinish_ExteriorFrameStopperColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", QG, Q7_ColorFinish_ExteriorFrameStopperColor)
                    End If
                    If (Q8_ColorFinish_ExteriorFramePaintColors Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", QG, Q8_ColorFinish_ExteriorFramePaintColors)
                    End If
                End If
                ' Answers are read only after both lookup passes, so a question found through the
                ' parent also gets its answer copied. Reading them before the fallback would leave
                ' those answer fields Nothing.
                If (Q4_ColorFinish_FrameOptionsColor Is Nothing) = False Then
                    QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
                End If
                If (Q5_ColorFinish_PaintColor Is Nothing) = False Then
                    QV5_ColorFinish_PaintColorAnswer = Q5_ColorFinish_PaintColor.CurrentAnswerBackendName
                End If
                If (Q6_ColorFinish_ExteriorColor Is Nothing) = False Then
                    QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
                End If
                If (Q7_ColorFinish_ExteriorFrameStopperColor Is Nothing) = False Then
                    QV7_ColorFinish_ExteriorFrameStopperColorAnswer = Q7_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
                End If
                If (Q8_ColorFinish_ExteriorFramePaintColors Is Nothing) = False Then
                    QV8_ColorFinish_ExteriorFramePaintColorsAnswer = Q8_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Runs base construction, then stores oWindow so that both Init routines can see it.
        ''' Calling them before the assignment would leave every lookup field at its default.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds one window's "Frame / Weatherstrip Color" and "Color / Finish / Frame Options Color"
    ''' questions and answers, plus three pairs of Boolean flags. WindowInfo_WNPC253 and
    ''' WindowInfo_WNPC254 repeat this layout and logic and differ only in their flag field names.
    ''' </summary>
    Private Class WindowInfo_WNPC252
        Public oWindow As AWindow
        ''' <summary>
        ''' Each CFNotSet_ flag starts True and its CF_ partner starts False, the Boolean default;
        ''' neither Init routine here assigns either of them.
        ''' </summary>
        Public CFNotSet_AcI494Cfx As Boolean = True
        Public CF_AcI494Cfx As Boolean
        Public CFNotSet_AcI494Ccomp As Boolean = True
        Public CF_AcI494Ccomp As Boolean
        Public CFNotSet_AcI494Cmag As Boolean = True
        Public CF_AcI494Cmag As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Resolves "Weatherstrip Color" from this window's "Frame" group, falls back to the
        ''' parent's FindQuestion when the group or the question is missing, and then copies the
        ''' answer. With no parent and no such question here, both the question and its answer stay
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) = False Then
                Group1_Frame = oWindow.QuestionGroups.Item("Frame")
                If (Group1_Frame Is Nothing) = False Then
                    Q2_Frame_WeatherstripColor = Group1_Frame.Questions.Item("Weatherstrip Color")
                End If
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    ' Only reached when the window has a parent; the field is left as it is when
                    ' the direct lookup already found the question.
                    If (Q2_Frame_WeatherstripColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", QG, Q2_Frame_WeatherstripColor)
                    End If
                End If
                ' This check comes after the fallback so that a question found on the parent still
                ' has its answer copied.
                If (Q2_Frame_WeatherstripColor Is Nothing) = False Then
                    QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Applies the same three steps as InitQuestions1 to "Frame Options Color" in "Color /
        ''' Finish". The two routines assign disjoint fields.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) = False Then
                Group3_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
                If (Group3_ColorFinish Is Nothing) = False Then
                    Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions.Item("Frame Options Color")
                End If
                ' As in InitQuestions1, the parent is consulted only when this window has one and
                ' the direct lookup left the question Nothing.
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    If (Q4_ColorFinish_FrameOptionsColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", QG, Q4_ColorFinish_FrameOptionsColor)
                    End If
                End If
                If (Q4_ColorFinish_FrameOptionsColor Is Nothing) = False Then
                    QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' oWindow must be assigned before the Init calls, because each of them returns without
        ''' work while it is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same structure and lookups as WindowInfo_WNPC252; only the names of the flag fields differ.
    ''' </summary>
    Private Class WindowInfo_WNPC253
        Public oWindow As AWindow
        ''' <summary>
        ''' The CFNotSet_ flags start True and the CF_ flags start False; the Init routines in this
        ''' class assign neither.
        ''' </summary>
        Public CFNotSet_AcI495Cfx As Boolean = True
        Public CF_AcI495Cfx As Boolean
        Public CFNotSet_AcI495Ccomp As Boolean = True
        Public CF_AcI495Ccomp As Boolean
        Public CFNotSet_AcI495Cmag As Boolean = True
        Public CF_AcI495Cmag As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Direct lookup of "Weatherstrip Color" in this window's "Frame" group, parent fallback
        ''' when it is still Nothing, then the answer copy. When the window lacks the "Frame" group,
        ''' the parent lookup is the only source.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) = False Then
                Group1_Frame = oWindow.QuestionGroups.Item("Frame")
                If (Group1_Frame Is Nothing) = False Then
                    Q2_Frame_WeatherstripColor = Group1_Frame.Questions.Item("Weatherstrip Color")
                End If
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    If (Q2_Frame_WeatherstripColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", QG, Q2_Frame_WeatherstripColor)
                    End If
                End If
                If (Q2_Frame_WeatherstripColor Is Nothing) = False Then
                    QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same pattern for "Frame Options Color"; it fills only Group3_ColorFinish, Q4 and QV4,
        ''' and does not touch the fields that InitQuestions1 fills.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) = False Then
                Group3_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
                If (Group3_ColorFinish Is Nothing) = False Then
                    Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions.Item("Frame Options Color")
                End If
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    If (Q4_ColorFinish_FrameOptionsColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", QG, Q4_ColorFinish_FrameOptionsColor)
                    End If
                End If
                ' Reading the answer after the parent pass lets a question inherited from the
                ' parent supply its answer too.
                If (Q4_ColorFinish_FrameOptionsColor Is Nothing) = False Then
                    QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Stores the window first, because both routines return without work when oWindow is
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same structure and lookups as WindowInfo_WNPC252; only the names of the flag fields differ.
    ''' </summary>
    Private Class WindowInfo_WNPC254
        Public oWindow As AWindow
        ''' <summary>
        ''' The CFNotSet_ flags start True and the CF_ flags start False; the Init routines in this
        ''' class assign neither.
        ''' </summary>
        Public CFNotSet_AcI496Cfx As Boolean = True
        Public CF_AcI496Cfx As Boolean
        Public CFNotSet_AcI496Ccomp As Boolean = True
        Public CF_AcI496Ccomp As Boolean
        Public CFNotSet_AcI496Cmag As Boolean = True
        Public CF_AcI496Cmag As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Resolves "Weatherstrip Color" directly from this window's "Frame" group, then through
        ''' the parent when still Nothing, and copies the answer only if one of the two lookups
        ''' produced a question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) = False Then
                Group1_Frame = oWindow.QuestionGroups.Item("Frame")
                If (Group1_Frame Is Nothing) = False Then
                    Q2_Frame_WeatherstripColor = Group1_Frame.Questions.Item("Weatherstrip Color")
                End If
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    If (Q2_Frame_WeatherstripColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", QG, Q2_Frame_WeatherstripColor)
                    End If
                End If
                If (Q2_Frame_WeatherstripColor Is Nothing) = False Then
                    QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same pattern for "Frame Options Color" in "Color / Finish". If the group is missing here
        ''' but the parent has the question, Group3_ColorFinish stays Nothing while Q4 and QV4 are
        ''' filled.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) = False Then
                Group3_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
                If (Group3_ColorFinish Is Nothing) = False Then
                    Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions.Item("Frame Options Color")
                End If
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    If (Q4_ColorFinish_FrameOptionsColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", QG, Q4_ColorFinish_FrameOptionsColor)
                    End If
                End If
                If (Q4_ColorFinish_FrameOptionsColor Is Nothing) = False Then
                    QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Stores the window before the Init calls so that their Nothing checks pass for a real
        ''' window.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Reads one window's "Unit Type / Product Branding" question and its "Sidelite Call Width"
    ''' dimension. It declares ten flag pairs named after call widths (24, 28, 29, 30, 32, 12, 14,
    ''' 34, 35, 36), each with CFNotSet_ starting True and CF_ starting False.
    ''' </summary>
    Private Class WindowInfo_WNPC236
        Public oWindow As AWindow
        Public CFNotSet_IsSlabCallWidth24 As Boolean = True
        Public CF_IsSlabCallWidth24 As Boolean
        Public CFNotSet_IsSlabCallWidth28 As Boolean = True
        Public CF_IsSlabCallWidth28 As Boolean
        Public CFNotSet_IsSlabCallWidth29 As Boolean = True
        Public CF_IsSlabCallWidth29 As Boolean
        Public CFNotSet_IsSlabCallWidth30 As Boolean = True
        Public CF_IsSlabCallWidth30 As Boolean
        Public CFNotSet_IsSlabCallWidth32 As Boolean = True
        Public CF_IsSlabCallWidth32 As Boolean
        Public CFNotSet_IsSlabCallWidth12 As Boolean = True
        Public CF_IsSlabCallWidth12 As Boolean
        Public CFNotSet_IsSlabCallWidth14 As Boolean = True
        Public CF_IsSlabCallWidth14 As Boolean
        Public CFNotSet_IsSlabCallWidth34 As Boolean = True
        Public CF_IsSlabCallWidth34 As Boolean
        Public CFNotSet_IsSlabCallWidth35 As Boolean = True
        Public CF_IsSlabCallWidth35 As Boolean
        Public CFNotSet_IsSlabCallWidth36 As Boolean = True
        Public CF_IsSlabCallWidth36 As Boolean
        Public Group2_UnitType As QuestionGroup
        Public Q3_UnitType_ProductBranding As Question
        Public QV3_UnitType_ProductBrandingAnswer As String
        ''' <summary>
        ''' Filled only from this window by FindDimension; unlike the questions, it gets no parent
        ''' fallback.
        ''' </summary>
        Public D1_SideliteCallWidth As Dimension
        Public DV1_SideliteCallWidthAnswer As String

        ''' <summary>
        ''' Looks up "Product Branding" in this window's "Unit Type" group, falls back to the parent
        ''' when it is still Nothing, then copies its answer into
        ''' QV3_UnitType_ProductBrandingAnswer.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) = False Then
                Group2_UnitType = oWindow.QuestionGroups.Item("Unit Type")
                If (Group2_UnitType Is Nothing) = False Then
                    Q3_UnitType_ProductBranding = Group2_UnitType.Questions.Item("Product Branding")
                End If
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    If (Q3_UnitType_ProductBranding Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", QG, Q3_UnitType_ProductBranding)
                    End If
                End If
                If (Q3_UnitType_ProductBranding Is Nothing) = False Then
                    QV3_UnitType_ProductBrandingAnswer = Q3_UnitType_ProductBranding.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Looks up the dimension by name on this window alone and copies its
        ''' CurrentAnswerBackendName. If the lookup leaves D1_SideliteCallWidth Nothing,
        ''' DV1_SideliteCallWidthAnswer stays Nothing as well.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If (oWindow Is Nothing) = False Then
                ' The dimension field is passed directly as the second argument, and the Nothing
                ' check right after decides from that field whether an answer is read.
                oWindow.FindDimension("Sidelite Call Width", D1_SideliteCallWidth)
                If (D1_SideliteCallWidth Is Nothing) = False Then
                    DV1_SideliteCallWidthAnswer = D1_SideliteCallWidth.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' InitQuestions1 and InitDimensions assign disjoint fields, and both rely on oWindow
        ''' having been stored first.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the display name of the window's grille application and the GPI value of its grille
    ''' pattern; it does no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNPC241
        Public oWindow As AWindow
        ''' <summary>
        ''' Keeps 0 when the window or its grille pattern is missing, so 0 covers both a missing
        ''' pattern and a pattern whose GPI is 0.
        ''' </summary>
        Public iGPI As Integer
        ''' <summary>
        ''' Keeps Nothing when the window or its Grilleapp is missing.
        ''' </summary>
        Public sGA As String
        Public CFNotSet_AcI255C1x As Boolean = True
        Public CF_AcI255C1x As Boolean
        Public CFNotSet_AcI255Cx1 As Boolean = True
        Public CF_AcI255Cx1 As Boolean

        ''' <summary>
        ''' The two reads are independent: each has its own Nothing check, so a missing Grilleapp
        ''' does not stop the pattern lookup, and the reverse also holds.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) = False Then
                Dim oGrilleapp As AGrilleApp = oWindow.Grilleapp
                If (oGrilleapp Is Nothing) = False Then
                    sGA = oGrilleapp.DisplayName
                End If
                ' The pattern comes from GetGrillePatternFromThisOrParent, whereas the grille
                ' application is read only from this window's Grilleapp property.
                Dim oGrillePattern As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
                If (oGrillePattern Is Nothing) = False Then
                    iGPI = oGrillePattern.GPI
                End If
            End If
        End Sub

        ''' <summary>
        ''' Stores the window before InitOtherFields, which otherwise leaves iGPI at 0 and sGA at
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the product type, three Frame questions and five Color / Finish questions with their
    ''' answers for one window, plus five flag pairs in which CFNotSet_ starts True and CF_ starts
    ''' False.
    ''' </summary>
    Private Class WindowInfo_WNPC242
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts as 0 and keeps that value when oWindow is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = 0
        Public CFNotSet_A13I509Cclp As Boolean = True
        Public CF_A13I509Cclp As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public CFNotSet_A11I519Cfd As Boolean = True
        Public CF_A11I519Cfd As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
        Public Q5_Frame_ExteriorFrameMaterial As Question
        Public QV5_Frame_ExteriorFrameMaterialAnswer As String
        Public Q10_Frame_Weatherstrip As Question
        Public QV10_Frame_WeatherstripAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String
        Public Q6_ColorFinish_PaintColor As Question
        Public QV6_ColorFinish_PaintColorAnswer As String
        Public Q7_ColorFinish_ExteriorColor As Question
        Public QV7_ColorFinish_ExteriorColorAnswer As String
        Public Q8_ColorFinish_ExteriorFrameStopperColor As Question
        Public QV8_ColorFinish_ExteriorFrameStopperColorAnswer As String
        Public Q9_ColorFinish_ExteriorFramePaintColors As Question
        Public QV9_ColorFinish_ExteriorFramePaintColorsAnswer As String

        ''' <summary>
        ''' Copies the window's ProductType. It is the only routine here that sets iPType, and it
        ''' does so only for a non-Nothing window.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) = False Then
                Me.iPType = Me.oWindow.ProductType
            End If
        End Sub

        ''' <summary>
        ''' Resolves "PVC Multipurpose moulding", "Exterior Frame Material" and "Weatherstrip" from
        ''' the "Frame" group. For example, if this window has only "Weatherstrip", the other two go
        ''' to the parent's FindQuestion one by one, and each answer is copied only if its question
        ''' was found.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) = False Then
                Group1_Frame = oWindow.QuestionGroups.Item("Frame")
                If (Group1_Frame Is Nothing) = False Then
                    Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions.Item("PVC Multipurpose moulding")
                    Q5_Frame_ExteriorFrameMaterial = Group1_Frame.Questions.Item("Exterior Frame Material")
                    Q10_Frame_Weatherstrip = Group1_Frame.Questions.Item("Weatherstrip")
                End If
                ' A separate Nothing check guards each FindQuestion call, so questions already
                ' found here are never replaced by the parent's.
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    If (Q2_Frame_PVCMultipurposemoulding Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", QG, Q2_Frame_PVCMultipurposemoulding)
                    End If
                    If (Q5_Frame_ExteriorFrameMaterial Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", QG, Q5_Frame_ExteriorFrameMaterial)
                    End If
                    If (Q10_Frame_Weatherstrip Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", QG, Q10_Frame_Weatherstrip)
                    End If
                End If
                ' Answers are read after the fallback so that parent-supplied questions also yield
                ' answers; an unresolved question leaves its answer field Nothing.
                If (Q2_Frame_PVCMultipurposemoulding Is Nothing) = False Then
                    QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
                End If
                If (Q5_Frame_ExteriorFrameMaterial Is Nothing) = False Then
                    QV5_Frame_ExteriorFrameMaterialAnswer = Q5_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
                End If
                If (Q10_Frame_Weatherstrip Is Nothing) = False Then
                    QV10_Frame_WeatherstripAnswer = Q10_Frame_Weatherstrip.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same three passes for the five Color / Finish questions, in the same order as in
        ''' InitQuestions1: direct lookup, parent lookup for each one still Nothing, then answer
        ''' copy.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) = False Then
                Group3_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
                If (Group3_ColorFinish Is Nothing) = False Then
                    Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions.Item("Frame Options Color")
                    Q6_ColorFinish_PaintColor = Group3_ColorFinish.Questions.Item("Paint Color")
                    Q7_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions.Item("Exterior Color")
                    Q8_ColorFinish_ExteriorFrameStopperColor = Group3_ColorFinish.Questions.Item("Exterior Frame Stopper Color")
                    Q9_ColorFinish_ExteriorFramePaintColors = Group3_ColorFinish.Questions.Item("Exterior Frame Paint Colors")
                End If
                ' Without a parent, any Color / Finish question missing from this window stays
                ' Nothing along with its answer.
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    If (Q4_ColorFinish_FrameOptionsColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", QG, Q4_ColorFinish_FrameOptionsColor)
                    End If
                    If (Q6_ColorFinish_PaintColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", QG, Q6_ColorFinish_PaintColor)
                    End If
                    If (Q7_ColorFinish_ExteriorColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", QG, Q7_ColorFinish_ExteriorColor)
                    End If
                    If (Q8_ColorFinish_ExteriorFrameStopperColor Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", QG, Q8_ColorFinish_ExteriorFrameStopperColor)
                    End If
                    If (Q9_ColorFinish_ExteriorFramePaintColors Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", QG, Q9_ColorFinish_ExteriorFramePaintColors)
                    End If
                End If
                If (Q4_ColorFinish_FrameOptionsColor Is Nothing) = False Then
                    QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
                End If
                If (Q6_ColorFinish_PaintColor Is Nothing) = False Then
                    QV6_ColorFinish_PaintColorAnswer = Q6_ColorFinish_PaintColor.CurrentAnswerBackendName
                End If
                If (Q7_ColorFinish_ExteriorColor Is Nothing) = False Then
                    QV7_ColorFinish_ExteriorColorAnswer = Q7_ColorFinish_ExteriorColor.CurrentAnswerBackendName
                End If
                If (Q8_ColorFinish_ExteriorFrameStopperColor Is Nothing) = False Then
                    QV8_ColorFinish_ExteriorFrameStopperColorAnswer = Q8_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
                End If
                If (Q9_ColorFinish_ExteriorFramePaintColors Is Nothing) = False Then
                    QV9_ColorFinish_ExteriorFramePaintColorsAnswer = Q9_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Stores the window first, then runs InitOtherFields, InitQuestions1 and InitQuestions2.
        ''' Each of the three assigns its own fields, and all three need oWindow set beforehand.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPC243
        ''' <summary>
        ''' Window read by the routines below for its product type, question groups and parent; each
        ''' routine does nothing while it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' These CF_ flags have no CFNotSet_ partners in this class and all start False.
        ''' </summary>
        Public CF_A15I431Cclp As Boolean
        Public CF_A16I431Cclp As Boolean
        Public CF_AcI431Cf As Boolean
        Public CF_A13I509Cstp1 As Boolean
        Public CF_A11I517C1 As Boolean
        Public CF_A11I517C2 As Boolean
        Public CF_A13I510Cstp1 As Boolean
        Public CF_A11I517C3 As Boolean
        Public CF_A13I511Cstp1 As Boolean
        Public CF_A11I517C4 As Boolean
        Public CF_A13I512Cstp1 As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
        Public Q11_Frame_Weatherstrip As Question
        Public QV11_Frame_WeatherstripAnswer As String
        ''' <summary>
        ''' Taken from this window's "Color / Finish" group, under field numbers that differ from
        ''' WindowInfo_WNPC242 (Group4, Q5, Q7 to Q10) for the same question names.
        ''' </summary>
        Public Group4_ColorFinish As QuestionGroup
        Public Q5_ColorFinish_FrameOptionsColor As Question
        Public QV5_ColorFinish_FrameOptionsColorAnswer As String
        Public Q7_ColorFinish_PaintColor As Question
        Public QV7_ColorFinish_PaintColorAnswer As String
        Public Q8_ColorFinish_ExteriorColor As Question
        Public QV8_ColorFinish_ExteriorColorAnswer As String
        Public Q9_ColorFinish_ExteriorFrameStopperColor As Question
        Public QV9_ColorFinish_ExteriorFrameStopperColorAnswer As String
        Public Q10_ColorFinish_ExteriorFramePaintColors As Question
        Public QV10_ColorFinish_ExteriorFramePaintColorsAnswer As String
        Public D6_FrameHeightFree As Dimension

        ''' <summary>
        ''' Copies the window's ProductType into iPType; with no window, iPType is left unchanged.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) = False Then
                Me.iPType = Me.oWindow.ProductType
            End If
        End Sub

        ''' <summary>
        ''' Looks up the same three Frame questions as WindowInfo_WNPC242.InitQuestions1, stored
        ''' here as Q3 for "Exterior Frame Material" and Q11 for "Weatherstrip". It uses the same
        ''' sequence: direct lookup, parent fallback for each question still Nothing, then answer
        ''' copy.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) = False Then
                Group1_Frame = oWindow.QuestionGroups.Item("Frame")
                If (Group1_Frame Is Nothing) = False Then
                    Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions.Item("PVC Multipurpose moulding")
                    Q3_Frame_ExteriorFrameMaterial = Group1_Frame.Questions.Item("Exterior Frame Material")
                    Q11_Frame_Weatherstrip = Group1_Frame.Questions.Item("Weatherstrip")
                End If
                ' The parent is asked only for Frame questions this window lacks; when there is no
                ' parent they stay Nothing.
                If (oWindow.ParentWindow Is Nothing) = False Then
                    Dim QG As QuestionGroup = Nothing
                    If (Q2_Frame_PVCMultipurposemoulding Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", QG, Q2_Frame_PVCMultipurposemoulding)
                    End If
                    If (Q3_Frame_ExteriorFrameMaterial Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", QG, Q3_Frame_ExteriorFrameMaterial)
                    End If
                    If (Q11_Frame_Weatherstrip Is Nothing) = True Then
                        oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", QG, Q11_Frame_Weatherstrip)
                    End If
                End If
                ' Each answer is copied only after both lookups, so an answer field is Nothing
                ' exactly when its question was not found in either place.
                If (Q2_Frame_PVCMultipurposemoulding Is Nothing) = False Then
                    QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
                End If
                If (Q3_Frame_ExteriorFrameMaterial Is Nothing) = False Then
                    QV3_Frame_ExteriorFrameMaterialAnswer = Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
                End If
                If (Q11_Frame_Weatherstrip Is Nothing) = False Then
                    QV11_Frame_WeatherstripAnswer = Q11_Frame_Weatherstrip.CurrentAnswerBackendName
                End If
            End If
        End Sub
    End Class

End Class
