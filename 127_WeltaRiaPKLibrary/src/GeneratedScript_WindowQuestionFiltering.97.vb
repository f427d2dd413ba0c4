' Captures window, wrapping, window-set and grille configuration data into flat info objects, so
' filtering logic can read plain fields instead of querying the object model repeatedly. Each info
' class keeps the object passed to its constructor and then runs its init steps in a fixed order.
' Every step exits early when that object is Nothing, which leaves the field defaults in place.
' Question lookups first search the window's own named group and then fall back to the parent
' window through FindQuestion. Only after that is each answer's CurrentAnswerBackendName cached as
' a string. Anything not found stays Nothing, 0 or -1, and callers must treat those values as
' "absent".
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia
Imports ZALDETIA.DataAccess

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering
    Partial Private Class WindowInfo_WNF
        ''' <summary>
        ''' Runs general field set-up first, then the sixteen numbered question steps, and reads
        ''' dimensions last. Keep this order when adding a step. In the sibling WindowInfo_GAF, a
        ''' question step reads a list that its field step fills, so running them out of order would
        ''' silently leave fields empty.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Call InitOtherFields()
            Call InitQuestions1()
            Call InitQuestions2()
            Call InitQuestions3()
            Call InitQuestions4()
            Call InitQuestions5()
            Call InitQuestions6()
            Call InitQuestions7()
            Call InitQuestions8()
            Call InitQuestions9()
            Call InitQuestions10()
            Call InitQuestions11()
            Call InitQuestions12()
            Call InitQuestions13()
            Call InitQuestions14()
            Call InitQuestions15()
            Call InitQuestions16()
            Call InitDimensions()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshots a wrapping's width and height once, at construction time. Later changes to the
    ''' wrapping are not reflected in these fields.
    ''' </summary>
    Private Class WrapInfo_WNF
        Public oWrap As MIREVELWrapping
        ''' <summary>
        ''' Both values stay 0 when no wrapping was passed in, so a zero size can mean either
        ''' "missing" or a real zero.
        ''' </summary>
        Public fWrapWidth, fWrapHeight As Single
        <JitInPKCaching()> Private Sub InitOtherFields()
            ' With a Nothing wrapping the method returns at once, and width and height keep their
            ' default of 0.
            If oWrap Is Nothing Then Exit Sub
            fWrapWidth = oWrap.GetWidth()
            fWrapHeight = oWrap.GetHeight()
        End Sub
        ''' <summary>
        ''' Stores the wrapping before calling InitOtherFields, because that method reads the field
        ''' and would otherwise always see Nothing and exit.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWrap As WeltaRia.MIREVELWrapping)
            Me.oWrap = oWrap
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Copies series, product type, base product type and configuration from a window set, along
    ''' with its overall frame width dimension.
    ''' </summary>
    Private Class WindowSetInfo_WNF
        Public windowSet As AWindowset
        Public iWSSeries As Integer
        ''' <summary>
        ''' CType(0, ...) gives the enum's zero member as a default. It is replaced only when a
        ''' window set is present.
        ''' </summary>
        Public iWSPType As ProductTypes = CType(0, ProductTypes)
        Public iWSBasePType As ProductTypes = CType(0, ProductTypes)
        Public iWSPConf As ProductConfigurations = CType(0, ProductConfigurations)
        Public D89_OverallFrameWidthFree As Dimension
        ''' <summary>
        ''' A value of -1 marks that no "Overall Frame Width" dimension was read, either because the
        ''' set was Nothing or because the dimension lookup returned Nothing.
        ''' </summary>
        Public DV89_OverallFrameWidthValue As Single = -1
        <JitInPKCaching()> Private Sub InitOtherFields()
            If windowSet Is Nothing Then Exit Sub
            iWSSeries = windowSet.SeriesID
            iWSPType = windowSet.ProductType
            iWSBasePType = windowSet.BaseProductType
            iWSPConf = windowSet.ProductConfiguration
        End Sub
        <JitInPKCaching()> Private Sub InitDimensions()
            If windowSet Is Nothing Then Exit Sub
            ' The dimension is looked up by its display name. The string must match the name
            ' stored on the window set exactly.
            D89_OverallFrameWidthFree = windowSet.Dimensions("Overall Frame Width")
            ' When the lookup finds nothing, the -1 default is kept, so the value field can be
            ' tested alone without checking the Dimension field.
            If Not D89_OverallFrameWidthFree Is Nothing Then
                DV89_OverallFrameWidthValue = D89_OverallFrameWidthFree.Value
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal windowSet As AWindowset)
            Me.windowSet = windowSet

            ' InitOtherFields and InitDimensions each check windowSet themselves, so both are safe
            ' to call when the constructor receives Nothing.
            Call InitOtherFields()
            Call InitDimensions()
        End Sub
    End Class
    ''' <summary>
    ''' Caches a window's series, product type and grille pattern index, its glass objects, and the
    ''' answers to its door panel, sidelite panel, unit type and glass questions. It also caches the
    ''' grille-count answers of its first glass object.
    ''' </summary>
    Private Class WindowInfo_GAF
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = CType(0, ProductTypes)
        Public iGPI As Integer
        ''' <summary>
        ''' The list is created at field initialisation, so it exists even when oWindow is Nothing.
        ''' InitQuestions5 can therefore test Count without a null check.
        ''' </summary>
        Public oGlassList As New GlassList
        Public Group8_DoorPanel As QuestionGroup
        Public Q9_DoorPanel_StandardGlazingMethod As Question
        ''' <summary>
        ''' Each QV…Answer string holds the question's backend answer name. It stays Nothing when
        ''' neither the window nor its parent has the question.
        ''' </summary>
        Public QV9_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q10_DoorPanel_StandardGlazingType As Question
        Public QV10_DoorPanel_StandardGlazingTypeAnswer As String
        Public Q14_DoorPanel_EnergeticGlass As Question
        Public QV14_DoorPanel_EnergeticGlassAnswer As String
        Public Group11_SidelitePanel As QuestionGroup
        Public Q12_SidelitePanel_SideliteStandardGlazingType As Question
        Public QV12_SidelitePanel_SideliteStandardGlazingTypeAnswer As String
        Public Q15_SidelitePanel_SideliteEnergeticGlass As Question
        Public QV15_SidelitePanel_SideliteEnergeticGlassAnswer As String
        Public Q21_SidelitePanel_SideliteStandardGlazingMethod As Question
        Public QV21_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
        Public Group17_UnitType As QuestionGroup
        Public Q18_UnitType_CommodityDoor As Question
        Public QV18_UnitType_CommodityDoorAnswer As String
        Public Q19_UnitType_UnitType As Question
        Public QV19_UnitType_UnitTypeAnswer As String
        Public Q20_UnitType_DirectSetSideliteOptions As Question
        Public QV20_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q30_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV30_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group22_Glass As QuestionGroup
        Public Q23_Glass_GlazingMethod As Question
        Public QV23_Glass_GlazingMethodAnswer As String
        Public GPQA As Glass
        Public Q25_GPQA_NumberWide As Question
        Public QV25_GPQA_NumberWideAnswer As String
        Public Q26_GPQA_NumberHigh As Question
        Public QV26_GPQA_NumberHighAnswer As String
        Public Q27_GPQA_GrilleDivisionType As Question
        Public QV27_GPQA_GrilleDivisionTypeAnswer As String
        Public Q28_GPQA_NumberWideFreeNumeric As Question
        ''' <summary>
        ''' The two float fields use -1 to mean no numeric answer was read, because there was no
        ''' glass object or no matching question.
        ''' </summary>
        Public QV28_GPQA_NumberWideFloatValue As Single = -1
        Public Q29_GPQA_NumberHighFreeNumeric As Question
        Public QV29_GPQA_NumberHighFloatValue As Single = -1
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            ' The grille pattern may come from this window or from its parent. When neither has
            ' one, iGPI keeps its default of 0.
            Dim oGrilleProd As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent
            If Not oGrilleProd Is Nothing Then
                iGPI = oGrilleProd.GPI
            End If
            ' Fills oGlassList in place, with both flags passed as False. InitQuestions5 depends
            ' on this list, which is why this method must run before it.
            Call oWindow.GetGlassObjects(oGlassList, False, False)
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' The question group is looked up on the window itself. The three questions are read
            ' only when the group exists here.
            Group8_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group8_DoorPanel Is Nothing Then
                Q9_DoorPanel_StandardGlazingMethod = Group8_DoorPanel.Questions("Standard Glazing Method")
                Q10_DoorPanel_StandardGlazingType = Group8_DoorPanel.Questions("Standard Glazing Type")
                Q14_DoorPanel_EnergeticGlass = Group8_DoorPanel.Questions("Energetic Glass")
            End If
            ' Any question still missing after the window's own lookup is searched for under the
            ' same group and question name on the parent window.
            If Not oWindow.ParentWindow Is Nothing Then
                ' A scratch variable that receives the group found by FindQuestion. It is shared
                ' by the three calls and discarded afterwards; only the question is kept.
                Dim oQuestionGroupTemp As QuestionGroup = Nothing
                If Q9_DoorPanel_StandardGlazingMethod Is Nothing Then
                    ' The question field is passed directly so the parent lookup can set it. If
                    ' the parent lacks the question too, the field remains Nothing.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", oQuestionGroupTemp, Q9_DoorPanel_StandardGlazingMethod)
                End If
                If Q10_DoorPanel_StandardGlazingType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", oQuestionGroupTemp, Q10_DoorPanel_StandardGlazingType)
                End If
                If Q14_DoorPanel_EnergeticGlass Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", oQuestionGroupTemp, Q14_DoorPanel_EnergeticGlass)
                End If
            End If
            ' Answers are read only after both the local and the parent lookups have run, so an
            ' answer inherited from the parent is cached as well.
            If Not Q9_DoorPanel_StandardGlazingMethod Is Nothing Then
                QV9_DoorPanel_StandardGlazingMethodAnswer = Q9_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Not Q10_DoorPanel_StandardGlazingType Is Nothing Then
                QV10_DoorPanel_StandardGlazingTypeAnswer = Q10_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            End If
            If Not Q14_DoorPanel_EnergeticGlass Is Nothing Then
                QV14_DoorPanel_EnergeticGlassAnswer = Q14_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' Follows the same local-then-parent pattern as the door panel step, applied to the
            ' three sidelite questions.
            Group11_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group11_SidelitePanel Is Nothing Then
                Q12_SidelitePanel_SideliteStandardGlazingType = Group11_SidelitePanel.Questions("Sidelite Standard Glazing Type")
                Q15_SidelitePanel_SideliteEnergeticGlass = Group11_SidelitePanel.Questions("Sidelite Energetic Glass")
                Q21_SidelitePanel_SideliteStandardGlazingMethod = Group11_SidelitePanel.Questions("Sidelite Standard Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroupTemp As QuestionGroup = Nothing
                If Q12_SidelitePanel_SideliteStandardGlazingType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", oQuestionGroupTemp, Q12_SidelitePanel_SideliteStandardGlazingType)
                End If
                If Q15_SidelitePanel_SideliteEnergeticGlass Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Energetic Glass", oQuestionGroupTemp, Q15_SidelitePanel_SideliteEnergeticGlass)
                End If
                If Q21_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", oQuestionGroupTemp, Q21_SidelitePanel_SideliteStandardGlazingMethod)
                End If
            End If
            If Not Q12_SidelitePanel_SideliteStandardGlazingType Is Nothing Then
                QV12_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q12_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
            End If
            If Not Q15_SidelitePanel_SideliteEnergeticGlass Is Nothing Then
                QV15_SidelitePanel_SideliteEnergeticGlassAnswer = Q15_SidelitePanel_SideliteEnergeticGlass.CurrentAnswerBackendName
            End If
            If Not Q21_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then
                QV21_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q21_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub
            ' Looks up the unit type group locally; its four questions each fall back to the
            ' parent window separately below.
            Group17_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group17_UnitType Is Nothing Then
                Q18_UnitType_CommodityDoor = Group17_UnitType.Questions("Commodity Door")
                Q19_UnitType_UnitType = Group17_UnitType.Questions("Unit Type")
                Q20_UnitType_DirectSetSideliteOptions = Group17_UnitType.Questions("Direct Set Sidelite Options")
                ' The question name is matched exactly as written, including the double space
                ' before the parenthesis. This applies both here and in the parent lookup.
                Q30_UnitType_ShowAdditionalOptionsInternalOnly = Group17_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroupTemp As QuestionGroup = Nothing
                If Q18_UnitType_CommodityDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", oQuestionGroupTemp, Q18_UnitType_CommodityDoor)
                End If
                If Q19_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroupTemp, Q19_UnitType_UnitType)
                End If
                If Q20_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oQuestionGroupTemp, Q20_UnitType_DirectSetSideliteOptions)
                End If
                If Q30_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oQuestionGroupTemp, Q30_UnitType_ShowAdditionalOptionsInternalOnly)
                End If
            End If
            If Not Q18_UnitType_CommodityDoor Is Nothing Then
                QV18_UnitType_CommodityDoorAnswer = Q18_UnitType_CommodityDoor.CurrentAnswerBackendName
            End If
            If Not Q19_UnitType_UnitType Is Nothing Then
                QV19_UnitType_UnitTypeAnswer = Q19_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Not Q20_UnitType_DirectSetSideliteOptions Is Nothing Then
                QV20_UnitType_DirectSetSideliteOptionsAnswer = Q20_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If Not Q30_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                QV30_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q30_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions4()
            If oWindow Is Nothing Then Exit Sub
            ' Only one question is read from the Glass group, but it still gets the same parent
            ' fallback as the larger groups.
            Group22_Glass = oWindow.QuestionGroups("Glass")
            If Not Group22_Glass Is Nothing Then
                Q23_Glass_GlazingMethod = Group22_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroupTemp As QuestionGroup = Nothing
                If Q23_Glass_GlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oQuestionGroupTemp, Q23_Glass_GlazingMethod)
                End If
            End If
            If Not Q23_Glass_GlazingMethod Is Nothing Then
                QV23_Glass_GlazingMethodAnswer = Q23_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Reads grille-count questions from the first glass object only. For example, a list
        ''' holding three glass objects uses Item(0) alone. With an empty list, GPQA stays Nothing,
        ''' both answer strings stay Nothing, and both float values stay -1.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions5()
            If oWindow Is Nothing Then Exit Sub
            If oGlassList.Count > 0 Then
                GPQA = oGlassList.Item(0)
            End If
            If Not GPQA Is Nothing Then
                Q25_GPQA_NumberWide = GPQA.Questions("Number Wide")
                Q26_GPQA_NumberHigh = GPQA.Questions("Number High")
                Q27_GPQA_GrilleDivisionType = GPQA.Questions("Grille Division Type")
                ' The same "Number Wide" and "Number High" questions are fetched a second time.
                ' This lets the same answers also be read as numbers through CurrentFloatValue.
                Q28_GPQA_NumberWideFreeNumeric = GPQA.Questions("Number Wide")
                Q29_GPQA_NumberHighFreeNumeric = GPQA.Questions("Number High")
            End If
            If Not Q25_GPQA_NumberWide Is Nothing Then
                QV25_GPQA_NumberWideAnswer = Q25_GPQA_NumberWide.CurrentAnswerBackendName
            End If
            If Not Q26_GPQA_NumberHigh Is Nothing Then
                QV26_GPQA_NumberHighAnswer = Q26_GPQA_NumberHigh.CurrentAnswerBackendName
            End If
            If Not Q27_GPQA_GrilleDivisionType Is Nothing Then
                QV27_GPQA_GrilleDivisionTypeAnswer = Q27_GPQA_GrilleDivisionType.CurrentAnswerBackendName
            End If
            If Not Q28_GPQA_NumberWideFreeNumeric Is Nothing Then
                ' The float value is stored alongside the backend name from the same question. An
                ' answer can therefore be compared either as text or as a number.
                QV28_GPQA_NumberWideFloatValue = Q28_GPQA_NumberWideFreeNumeric.CurrentFloatValue
            End If
            If Not Q29_GPQA_NumberHighFreeNumeric Is Nothing Then
                QV29_GPQA_NumberHighFloatValue = Q29_GPQA_NumberHighFreeNumeric.CurrentFloatValue
            End If
        End Sub
        ''' <summary>
        ''' Sets oWindow first, then runs the field step before InitQuestions5, because that step
        ''' takes its glass object from the list InitOtherFields fills.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Call InitOtherFields()
            Call InitQuestions1()
            Call InitQuestions2()
            Call InitQuestions3()
            Call InitQuestions4()
            Call InitQuestions5()
        End Sub
    End Class
    ''' <summary>
    ''' Caches the GAI value and a set of named questions from the object passed in as ga. Answer
    ''' strings are cached for only four of those questions.
    ''' </summary>
    Private Class GrilleAppInfo_GAF
        Public ga As AGrilleApp
        Public iGAI As Integer
        Public Q1_ga_PaintGrilles As Question
        Public QV1_ga_PaintGrillesAnswer As String
        Public Q2_ga_Paintedgrillconfiguration As Question
        Public QV2_ga_PaintedgrillconfigurationAnswer As String
        Public Q3_ga_PaintedColor As Question
        Public QV3_ga_PaintedColorAnswer As String
        ''' <summary>
        ''' For this question and for Q6, Q7, Q13, Q16 and Q24, only the Question object is stored.
        ''' No answer string is cached for any of them.
        ''' </summary>
        Public Q4_ga_PaintedColorDescription As Question
        Public Q5_ga_ExteriorPaintColor As Question
        Public QV5_ga_ExteriorPaintColorAnswer As String
        Public Q6_ga_ExteriorPaintColorDescription As Question
        Public Q7_ga_GrilleColor As Question
        Public Q13_ga_GlassType As Question
        Public Q16_ga_InteriorPaintColor As Question
        Public Q24_ga_SpacerBarIncluded As Question
        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            ' iGAI stays 0 when the constructor receives Nothing.
            iGAI = ga.GAI
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If ga Is Nothing Then Exit Sub
            ' Unlike the window classes, these lookups have no parent fallback, so a question
            ' missing here stays Nothing.
            Q1_ga_PaintGrilles = ga.Questions("Paint Grilles")
            Q2_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
            Q3_ga_PaintedColor = ga.Questions("Painted Color")
            Q4_ga_PaintedColorDescription = ga.Questions("Painted Color Description")
            Q5_ga_ExteriorPaintColor = ga.Questions("Exterior Paint Color")
            Q6_ga_ExteriorPaintColorDescription = ga.Questions("Exterior Paint Color Description")
            Q7_ga_GrilleColor = ga.Questions("Grille Color")
            Q13_ga_GlassType = ga.Questions("Glass Type")
            Q16_ga_InteriorPaintColor = ga.Questions("Interior Paint Color")
            Q24_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            If Not Q1_ga_PaintGrilles Is Nothing Then
                QV1_ga_PaintGrillesAnswer = Q1_ga_PaintGrilles.CurrentAnswerBackendName
            End If
            If Not Q2_ga_Paintedgrillconfiguration Is Nothing Then
                QV2_ga_PaintedgrillconfigurationAnswer = Q2_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
            End If
            If Not Q3_ga_PaintedColor Is Nothing Then
                QV3_ga_PaintedColorAnswer = Q3_ga_PaintedColor.CurrentAnswerBackendName
            End If
            If Not Q5_ga_ExteriorPaintColor Is Nothing Then
                QV5_ga_ExteriorPaintColorAnswer = Q5_ga_ExteriorPaintColor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores ga before both init steps, since each of them returns immediately when ga is
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga

            Call InitOtherFields()
            Call InitQuestions1()
        End Sub
    End Class
    Partial Private Class WindowInfo_GAPF
        ''' <summary>
        ''' Holds garden door model, glass, unit type, door panel and sidelite panel questions and
        ''' their cached answers, following the same field pattern as the other window info classes.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' sPType holds the text form of the window's product type, for callers that compare
        ''' against names rather than numeric values.
        ''' </summary>
        Public sPType As String
        Public Group1_Garden As QuestionGroup
        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String
        Public Group3_Glass As QuestionGroup
        Public Q4_Glass_GlassType As Question
        Public QV4_Glass_GlassTypeAnswer As String
        Public Q5_Glass_ExteriorPanelGlassType As Question
        Public QV5_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q6_Glass_InteriorPanelGlassType As Question
        Public QV6_Glass_InteriorPanelGlassTypeAnswer As String
        Public Q7_Glass_GlazingMethod As Question
        Public QV7_Glass_GlazingMethodAnswer As String
        Public Q8_Glass_DMAGlassVintage As Question
        Public QV8_Glass_DMAGlassVintageAnswer As String
        Public Group9_UnitType As QuestionGroup
        Public Q10_UnitType_UnitType As Question
        Public QV10_UnitType_UnitTypeAnswer As String
        Public Q15_UnitType_OperationVenting As Question
        Public QV15_UnitType_OperationVentingAnswer As String
        Public Q16_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Q22_UnitType_DirectSetSideliteOptions As Question
        Public QV22_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q23_UnitType_CommodityDoor As Question
        Public QV23_UnitType_CommodityDoorAnswer As String
        Public Group11_DoorPanel As QuestionGroup
        Public Q12_DoorPanel_StandardGlazingMethod As Question
        Public QV12_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q17_DoorPanel_GlassSize As Question
        Public QV17_DoorPanel_GlassSizeAnswer As String
        Public Q19_DoorPanel_DoorGlassFamily As Question
        Public QV19_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q21_DoorPanel_StandardGlazingType As Question
        Public QV21_DoorPanel_StandardGlazingTypeAnswer As String
        Public Group13_SidelitePanel As QuestionGroup
        Public Q14_SidelitePanel_SideliteStandardGlazingMethod As Question
        Public QV14_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
        Public Q18_SidelitePanel_SideliteGlassSize As Question
        Public QV18_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q20_SidelitePanel_SideliteGlassFamily As Question
        Public QV20_SidelitePanel_SideliteGlassFamilyAnswer As String
        ''' <summary>
        ''' Copies series, shape and product type from the window. It leaves every field at its
        ''' default when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iShape = oWindow.Shape
            iPType = oWindow.ProductType
            ' ToString yields the product type as text, so sPType and iPType describe the same
            ' value in two forms.
            sPType = oWindow.ProductType.ToString
        End Sub
    End Class
End Class
