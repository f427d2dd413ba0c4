' Reads a window's, grille application's or window set's configuration once, at construction, into
' plain public fields that can be read later without going back to the source object. Each
' constructor stores its source object and then runs its Init methods in a fixed order: other
' fields such as series or product type, then question groups, their questions and each question's
' current answer backend name, then named dimensions and their values. In the window classes, a
' question missing from the window's own group is sought through the parent window, so the
' window's own question wins over the parent's. When the source object is Nothing the Init methods
' exit at once, leaving the defaults: Nothing for questions and answers, 0 for integers, True for
' the not-set flags and -1 for dimension values.
Option Explicit On
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    'WNAIV754
    Partial Private Class WindowInfo_WNAIV754

        ''' <summary>
        ''' Resolves the Garden group's Door Model question and copies its answer. The window's own
        ''' group is tried first, and the parent lookup runs only if the question is still Nothing.
        ''' For example, a child window with no Garden group of its own takes the parent's Door
        ''' Model question, and the answer is then read from that parent question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' Returning here leaves the group, question and answer fields untouched.
            If oWindow Is Nothing Then Exit Sub

            ' The group is checked for Nothing before any question is read from it, so a window
            ' lacking the group goes straight to the parent lookup.
            Group1_Garden = oWindow.QuestionGroups.Item("Garden")
            If Not Group1_Garden Is Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions.Item("Door Model")
            End If

            ' The fallback needs a parent; a top-level window whose group lacks the question keeps
            ' the question Nothing, and its answer field is then not assigned.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Receives whatever group the parent lookup hands back. Nothing below reads it;
                ' only the question field passed alongside it matters.
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q2_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", oQGroupForFindQuestion, Q2_Garden_DoorModel)
            End If


            ' The answer is copied as a string at this moment, so a later change to the question's
            ' answer does not update this field.
            If Not Q2_Garden_DoorModel Is Nothing Then
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Same pattern as InitQuestions1 for eight Glass questions: the window's own group first,
        ''' then one parent lookup per question still Nothing, then one answer copy per question
        ''' found. Each question is resolved on its own, so they can come from different windows.
        ''' For example, if the window's Glass group has Glass Type but not Glazing Method, Q7 is
        ''' the window's own question and Q12 is the parent's.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' If the window has no Glass group, all eight questions stay Nothing here and depend
            ' wholly on the parent lookup below.
            Group3_Glass = oWindow.QuestionGroups.Item("Glass")
            If Not Group3_Glass Is Nothing Then
                Q4_Glass_DMAGlassVintage = Group3_Glass.Questions.Item("DMA Glass Vintage")
                Q7_Glass_GlassType = Group3_Glass.Questions.Item("Glass Type")
                Q8_Glass_ExteriorPanelGlassPurchasing = Group3_Glass.Questions.Item("Exterior Panel Glass Purchasing")
                Q9_Glass_InteriorPanelGlassPurchasing = Group3_Glass.Questions.Item("Interior Panel Glass Purchasing")
                Q10_Glass_ExteriorPanelGlassType = Group3_Glass.Questions.Item("Exterior Panel Glass Type")
                Q11_Glass_InteriorPanelGlassType = Group3_Glass.Questions.Item("Interior Panel Glass Type")
                Q12_Glass_GlazingMethod = Group3_Glass.Questions.Item("Glazing Method")
                Q15_Glass_GlassPurchasing = Group3_Glass.Questions.Item("Glass Purchasing")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' One receiving group variable serves all eight parent lookups; whatever an
                ' earlier lookup left in it is not read.
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q4_Glass_DMAGlassVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "DMA Glass Vintage", oQGroupForFindQuestion, Q4_Glass_DMAGlassVintage)
                If Q7_Glass_GlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oQGroupForFindQuestion, Q7_Glass_GlassType)
                If Q8_Glass_ExteriorPanelGlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Purchasing", oQGroupForFindQuestion, Q8_Glass_ExteriorPanelGlassPurchasing)
                If Q9_Glass_InteriorPanelGlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Purchasing", oQGroupForFindQuestion, Q9_Glass_InteriorPanelGlassPurchasing)
                If Q10_Glass_ExteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", oQGroupForFindQuestion, Q10_Glass_ExteriorPanelGlassType)
                If Q11_Glass_InteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", oQGroupForFindQuestion, Q11_Glass_InteriorPanelGlassType)
                If Q12_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oQGroupForFindQuestion, Q12_Glass_GlazingMethod)
                If Q15_Glass_GlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Purchasing", oQGroupForFindQuestion, Q15_Glass_GlassPurchasing)
            End If


            ' Each answer copy is guarded separately, so one missing question does not stop the
            ' others from being copied; an unfound question leaves its answer field as it was.
            If Not Q4_Glass_DMAGlassVintage Is Nothing Then
                QV4_Glass_DMAGlassVintageAnswer = Q4_Glass_DMAGlassVintage.CurrentAnswerBackendName
            End If

            If Not Q7_Glass_GlassType Is Nothing Then
                QV7_Glass_GlassTypeAnswer = Q7_Glass_GlassType.CurrentAnswerBackendName
            End If

            If Not Q8_Glass_ExteriorPanelGlassPurchasing Is Nothing Then
                QV8_Glass_ExteriorPanelGlassPurchasingAnswer = Q8_Glass_ExteriorPanelGlassPurchasing.CurrentAnswerBackendName
            End If

            If Not Q9_Glass_InteriorPanelGlassPurchasing Is Nothing Then
                QV9_Glass_InteriorPanelGlassPurchasingAnswer = Q9_Glass_InteriorPanelGlassPurchasing.CurrentAnswerBackendName
            End If

            If Not Q10_Glass_ExteriorPanelGlassType Is Nothing Then
                QV10_Glass_ExteriorPanelGlassTypeAnswer = Q10_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If

            If Not Q11_Glass_InteriorPanelGlassType Is Nothing Then
                QV11_Glass_InteriorPanelGlassTypeAnswer = Q11_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If

            If Not Q12_Glass_GlazingMethod Is Nothing Then
                QV12_Glass_GlazingMethodAnswer = Q12_Glass_GlazingMethod.CurrentAnswerBackendName
            End If

            If Not Q15_Glass_GlassPurchasing Is Nothing Then
                QV15_Glass_GlassPurchasingAnswer = Q15_Glass_GlassPurchasing.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Resolves two Unit Type questions in the same local-then-parent order and copies their
        ''' answers.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub

            Group13_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group13_UnitType Is Nothing Then
                ' The key is passed exactly as written, including the double space before the
                ' parenthesis. The parent lookup below uses the same spelling, so both must change
                ' together.
                Q14_UnitType_ShowAdditionalOptionsInternalOnly = Group13_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
                Q17_UnitType_OperatingPanelExteriorView = Group13_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q14_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oQGroupForFindQuestion, Q14_UnitType_ShowAdditionalOptionsInternalOnly)
                If Q17_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQGroupForFindQuestion, Q17_UnitType_OperatingPanelExteriorView)
            End If

            If Not Q14_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                QV14_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q14_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If

            If Not Q17_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV17_UnitType_OperatingPanelExteriorViewAnswer = Q17_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Looks up Call Width and Call Height on the window itself, with no parent fallback, and
        ''' copies their values. A dimension that is not found leaves its value at the -1 set by the
        ''' constructor. For example, a window with a Call Width of 36 and no Call Height ends with
        ''' DV5 = 36 and DV6 = -1.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub

            ' FindDimension is handed the field to fill; the Nothing check after it decides
            ' whether a value is copied.
            oWindow.FindDimension("Call Width", D5_CallWidthFree)
            If Not D5_CallWidthFree Is Nothing Then
                DV5_CallWidthValue = D5_CallWidthFree.Value
            End If

            oWindow.FindDimension("Call Height", D6_CallHeightFree)
            If Not D6_CallHeightFree Is Nothing Then
                DV6_CallHeightValue = D6_CallHeightFree.Value
            End If

        End Sub
        ''' <summary>
        ''' Sets every default before storing the window and running the Init methods, so the -1
        ''' dimension values and the True not-set flags hold even when oWindow is Nothing and the
        ''' Init methods exit early. The -1 assignments must come before InitDimensions, because
        ''' assigning them afterwards would overwrite any value it found.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            ' Set before InitOtherFields runs, so any product type it assigns is not overwritten.
            iPType = 0
            ' Each CFNotSet_ flag starts True here; the CF_ value of the same suffix is not
            ' assigned by this constructor.
            CFNotSet_DoesAssemblyNameContainExteriorRow = True
            CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing = True
            CFNotSet_DoesAssemblyNameContainInteriorRow = True
            CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing = True
            CFNotSet_ValidateExtGlassThicknessIsAtMinimum = True
            CFNotSet_isQuestVisibleGlassGlassPurchasing = True
            CFNotSet_DoesAssemblyNameContainSliderLeft = True
            CFNotSet_DoesAssemblyNameContainSliderRight = True
            ' -1 marks a dimension that InitDimensions did not find.
            DV5_CallWidthValue = -1
            DV6_CallHeightValue = -1
            ' Stored before the Init calls, because each of them reads oWindow and returns at once
            ' when it is Nothing.
            Me.oWindow = oWindow
            InitOtherFields()
            ' The three question passes are independent of each other; each one resolves its own
            ' group and questions.
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()

            InitDimensions()

        End Sub

    End Class

    'WNAIV754
    Private Class GrilleAppInfo_WNAIV754
        ''' <summary>
        ''' The grille application this object reads; when it is Nothing, the fields below keep
        ''' their defaults.
        ''' </summary>
        Public ga As AGrilleApp
        ''' <summary>
        ''' Copied from ga.GAI; it stays 0 when ga is Nothing.
        ''' </summary>
        Public iGAI As Integer

        'Questions
        Public Q16_ga_SpacerBarIncluded As Question
        ''' <summary>
        ''' Copied once from the question's current answer backend name; it is Nothing when the
        ''' question is not found.
        ''' </summary>
        Public QV16_ga_SpacerBarIncludedAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub

            iGAI = ga.GAI

        End Sub
        ''' <summary>
        ''' Unlike the window classes, this reads the question straight from the grille
        ''' application's Questions, with no group and no parent fallback. A grille application
        ''' without Spacer Bar Included therefore leaves both the question and its answer Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If ga Is Nothing Then Exit Sub

            Q16_ga_SpacerBarIncluded = ga.Questions.Item("Spacer Bar Included")
            If Not Q16_ga_SpacerBarIncluded Is Nothing Then
                QV16_ga_SpacerBarIncludedAnswer = Q16_ga_SpacerBarIncluded.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores ga first because both Init methods read it and return early when it is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)

            Me.ga = ga

            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    'WNAIV1137
    Private Class WindowInfo_WNAIV1137
        ''' <summary>
        ''' The window whose Glass answers this object copies; it is stored as given and may be
        ''' Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from the window's SeriesID; it stays 0 when oWindow is Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' The not-set flags start True and their CF_ values start False; nothing in this class
        ''' changes either of them.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_ExteriorPanelGlassType As Question
        Public QV2_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q3_Glass_InteriorPanelGlassType As Question
        Public QV3_Glass_InteriorPanelGlassTypeAnswer As String
        Public Q4_Glass_GlassType As Question
        Public QV4_Glass_GlassTypeAnswer As String

        ''' <summary>
        ''' Copies the series ID only; the question pass follows in the constructor.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Resolves three Glass questions, first from the window's own Glass group and then from
        ''' the parent for any still Nothing, and copies each found question's answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups.Item("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_ExteriorPanelGlassType = Group1_Glass.Questions.Item("Exterior Panel Glass Type")
                Q3_Glass_InteriorPanelGlassType = Group1_Glass.Questions.Item("Interior Panel Glass Type")
                Q4_Glass_GlassType = Group1_Glass.Questions.Item("Glass Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q2_Glass_ExteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", oQGroupForFindQuestion, Q2_Glass_ExteriorPanelGlassType)
                If Q3_Glass_InteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", oQGroupForFindQuestion, Q3_Glass_InteriorPanelGlassType)
                If Q4_Glass_GlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oQGroupForFindQuestion, Q4_Glass_GlassType)
            End If

            If Not Q2_Glass_ExteriorPanelGlassType Is Nothing Then
                QV2_Glass_ExteriorPanelGlassTypeAnswer = Q2_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If

            If Not Q3_Glass_InteriorPanelGlassType Is Nothing Then
                QV3_Glass_InteriorPanelGlassTypeAnswer = Q3_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If

            If Not Q4_Glass_GlassType Is Nothing Then
                QV4_Glass_GlassTypeAnswer = Q4_Glass_GlassType.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Stores the window before the Init calls, since both return early on Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    'WNAIV635
    Private Class WindowInfo_WNAIV635
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ''' <summary>
        ''' Starts True with CF_isQuestVisibleFrameSillType False; this class does not assign either
        ''' one.
        ''' </summary>
        Public CFNotSet_isQuestVisibleFrameSillType As Boolean = True
        Public CF_isQuestVisibleFrameSillType As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_DMAGlassVintage As Question
        Public QV2_Glass_DMAGlassVintageAnswer As String
        Public Group4_Frame As QuestionGroup
        Public Q5_Frame_SillType As Question
        Public QV5_Frame_SillTypeAnswer As String
        Public Group6_UnitType As QuestionGroup
        Public Q7_UnitType_UnitType As Question
        Public QV7_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Found on the window itself by name in InitDimensions; it stays Nothing if the window has
        ''' no Call Height.
        ''' </summary>
        Public D3_CallHeightFree As Dimension
        ''' <summary>
        ''' The field initializer sets -1 before the constructor body runs, so the value is already
        ''' -1 when InitDimensions decides whether to overwrite it.
        ''' </summary>
        Public DV3_CallHeightValue As Single = -1

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Resolves DMA Glass Vintage from the Glass group, using the parent as a fallback, and
        ''' copies its answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups.Item("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_DMAGlassVintage = Group1_Glass.Questions.Item("DMA Glass Vintage")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q2_Glass_DMAGlassVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "DMA Glass Vintage", oQGroupForFindQuestion, Q2_Glass_DMAGlassVintage)
            End If

            If Not Q2_Glass_DMAGlassVintage Is Nothing Then
                QV2_Glass_DMAGlassVintageAnswer = Q2_Glass_DMAGlassVintage.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Resolves Sill Type from the Frame group in the same local-then-parent order and copies
        ''' its answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group4_Frame Is Nothing Then
                Q5_Frame_SillType = Group4_Frame.Questions.Item("Sill Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q5_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oQGroupForFindQuestion, Q5_Frame_SillType)
            End If

            If Not Q5_Frame_SillType Is Nothing Then
                QV5_Frame_SillTypeAnswer = Q5_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Both the group and the question are named Unit Type, so the group lookup and the
        ''' question lookup use the same string.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub

            Group6_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group6_UnitType Is Nothing Then
                Q7_UnitType_UnitType = Group6_UnitType.Questions.Item("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                ' The first argument names the group and the second names the question; both are
                ' Unit Type here.
                If Q7_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroupForFindQuestion, Q7_UnitType_UnitType)
            End If

            If Not Q7_UnitType_UnitType Is Nothing Then
                QV7_UnitType_UnitTypeAnswer = Q7_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Only Call Height is read here; a window without it keeps DV3 at -1.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub

            oWindow.FindDimension("Call Height", D3_CallHeightFree)
            If Not D3_CallHeightFree Is Nothing Then
                DV3_CallHeightValue = D3_CallHeightFree.Value
            End If

        End Sub
        ''' <summary>
        ''' Runs the three question passes and then the dimension pass; no pass depends on another's
        ''' result.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()

            InitDimensions()

        End Sub

    End Class

    'WNAIV636
    Private Class WindowInfo_WNAIV636
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ''' <summary>
        ''' Starts True with CF_DoesAssemblyNameContainInteriorRow False; the exterior pair below
        ''' works the same way.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV2_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group3_Glass As QuestionGroup
        Public Q4_Glass_DMAGlassVintage As Question
        Public QV4_Glass_DMAGlassVintageAnswer As String
        Public Q5_Glass_GlazingMethod As Question
        Public QV5_Glass_GlazingMethodAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Resolves Show Additional Options (Internal Only) with the double-spaced key used
        ''' elsewhere in this file, then falls back to the parent and copies the answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q2_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oQGroupForFindQuestion, Q2_UnitType_ShowAdditionalOptionsInternalOnly)
            End If

            If Not Q2_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                QV2_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q2_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Resolves DMA Glass Vintage and Glazing Method from the Glass group; each one missing
        ''' locally gets its own parent lookup.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_Glass = oWindow.QuestionGroups.Item("Glass")
            If Not Group3_Glass Is Nothing Then
                Q4_Glass_DMAGlassVintage = Group3_Glass.Questions.Item("DMA Glass Vintage")
                Q5_Glass_GlazingMethod = Group3_Glass.Questions.Item("Glazing Method")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q4_Glass_DMAGlassVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "DMA Glass Vintage", oQGroupForFindQuestion, Q4_Glass_DMAGlassVintage)
                If Q5_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oQGroupForFindQuestion, Q5_Glass_GlazingMethod)
            End If

            If Not Q4_Glass_DMAGlassVintage Is Nothing Then
                QV4_Glass_DMAGlassVintageAnswer = Q4_Glass_DMAGlassVintage.CurrentAnswerBackendName
            End If

            If Not Q5_Glass_GlazingMethod Is Nothing Then
                QV5_Glass_GlazingMethodAnswer = Q5_Glass_GlazingMethod.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' This class has no dimensions, so construction ends after the two question passes.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class

    'WNAIV750
    Private Class WindowInfo_WNAIV750
        ''' <summary>
        ''' The window whose Glazing Method answer and series ID this object copies.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ''' <summary>
        ''' The not-set flags start True and their CF_ values start False; this class does not
        ''' assign them.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Resolves Glazing Method from the Glass group, with the parent window as a fallback, and
        ''' copies its answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups.Item("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions.Item("Glazing Method")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oQGroupForFindQuestion, Q2_Glass_GlazingMethod)
            End If

            If Not Q2_Glass_GlazingMethod Is Nothing Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Series ID is copied first, then the single question pass runs.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    'WNAIV634
    Private Class WindowInfo_WNAIV634
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts at 0 and keeps that value when oWindow is Nothing; otherwise InitOtherFields
        ''' replaces it with the window's product type.
        ''' </summary>
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' The window's base product type, kept apart from iPType; it also starts at 0.
        ''' </summary>
        Public iBasePType As ProductTypes = 0

        ''' <summary>
        ''' Starts True with CF_IsCallWidth8 False; this class does not assign either one.
        ''' </summary>
        Public CFNotSet_IsCallWidth8 As Boolean = True
        Public CF_IsCallWidth8 As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group3_Glass As QuestionGroup
        Public Q4_Glass_DMAGlassVintage As Question
        Public QV4_Glass_DMAGlassVintageAnswer As String
        Public D5_CallWidthFree As Dimension
        ''' <summary>
        ''' -1 until InitDimensions finds Call Width on the window.
        ''' </summary>
        Public DV5_CallWidthValue As Single = -1

        ''' <summary>
        ''' Copies series, product type and base product type in one pass.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType

        End Sub

        ''' <summary>
        ''' Resolves Operating Panel (Exterior View) from the Unit Type group, with the parent as a
        ''' fallback, and copies its answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQGroupForFindQuestion, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Resolves DMA Glass Vintage from the Glass group in the same local-then-parent order.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_Glass = oWindow.QuestionGroups.Item("Glass")
            If Not Group3_Glass Is Nothing Then
                Q4_Glass_DMAGlassVintage = Group3_Glass.Questions.Item("DMA Glass Vintage")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroupForFindQuestion As QuestionGroup = Nothing
                If Q4_Glass_DMAGlassVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "DMA Glass Vintage", oQGroupForFindQuestion, Q4_Glass_DMAGlassVintage)
            End If


            If Not Q4_Glass_DMAGlassVintage Is Nothing Then
                QV4_Glass_DMAGlassVintageAnswer = Q4_Glass_DMAGlassVintage.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Reads Call Width from the window only; a missing dimension leaves DV5 at -1.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub

            oWindow.FindDimension("Call Width", D5_CallWidthFree)
            If Not D5_CallWidthFree Is Nothing Then
                DV5_CallWidthValue = D5_CallWidthFree.Value
            End If

        End Sub
        ''' <summary>
        ''' Stores the window, copies its type fields, runs both question passes and then reads the
        ''' dimension.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()

            InitDimensions()

        End Sub

    End Class

    'WNAIV634
    Private Class WindowSetInfo_WNAIV634
        ''' <summary>
        ''' The window set read at construction; it may be Nothing.
        ''' </summary>
        Public windowSet As AWindowset
        ''' <summary>
        ''' The window set's SeriesID; it stays 0 when windowSet is Nothing.
        ''' </summary>
        Public iWSSeries As Integer

        ''' <summary>
        ''' Copies the series ID only; this class reads no questions or dimensions.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If windowSet Is Nothing Then Exit Sub

            iWSSeries = windowSet.SeriesID

        End Sub
        ''' <summary>
        ''' Stores the window set before InitOtherFields reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal windowSet As AWindowset)
            Me.windowSet = windowSet
            InitOtherFields()

        End Sub

    End Class

    'WNAIV638
    Private Class WindowInfo_WNAIV638
        ''' <summary>
        ''' The window whose series ID is copied; nothing else is read from it here.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID

        End Sub


        ''' <summary>
        ''' Construction only copies the series ID; iSeriesID stays 0 for a Nothing window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitOtherFields()


        End Sub
    End Class

    'WNAIV983
    Partial Private Class WindowInfo_WNAIV983
        ''' <summary>
        ''' The window this class reads; its questions are declared below without any lookup code in
        ''' this class body.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ''' <summary>
        ''' Holds both base color questions, Q2 and Q5, while Q4 sits in the separate Color Finish
        ''' group below.
        ''' </summary>
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        ''' <summary>
        ''' Meant to hold a copy of the exterior base color question's current answer backend name;
        ''' it starts as Nothing.
        ''' </summary>
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q5_BaseColor_InteriorAluminumBaseColor As Question
        Public QV5_BaseColor_InteriorAluminumBaseColorAnswer As String
        ''' <summary>
        ''' The Color Finish group, which holds the paint question Q4.
        ''' </summary>
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_Paint As Question
        Public QV4_ColorFinish_PaintAnswer As String


        ''' <summary>
        ''' Copies the window's series ID and leaves it at 0 when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID

        End Sub

    End Class

End Class
