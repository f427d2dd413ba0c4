' Builds snapshot objects that read a pricing configuration once and keep what later pricing code
' needs in public fields: windows, grille applications and window sets, plus their questions,
' current answer backend names, dimension values and product attributes. Each class's constructor
' stores its source object first and then calls its Init methods in a fixed order. Every Init
' method returns at once when that source is Nothing, so a Nothing source leaves every field at
' its initial value. A window question is looked up first in the window's own question group, and
' only when that fails and a parent window exists, through the parent's FindQuestion.
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    Partial Friend Class WindowInfo_PB1
        ''' <summary>
        ''' Resolves the "Screen Option" question and caches its answer. The window's own "Screen"
        ''' group is tried first, and the parent window only as a fallback, so an answer on this
        ''' window takes precedence over one inherited from the parent.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions7()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' The group field is stored even when the lookup yields Nothing, which is why the
            ' question lookup below is guarded.
            Group108_Screen = oWindow.QuestionGroups("Screen")
            If Not Group108_Screen Is Nothing Then
                Q109_Screen_ScreenOption = Group108_Screen.Questions("Screen Option")
            End If
            ' The parent is consulted only when the window has one and only when the question is
            ' still unresolved. The question field is passed directly as the last argument and is
            ' tested again right after, so the parent lookup is expected to fill it.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q109_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", parentQuestionGroup, Q109_Screen_ScreenOption)
            End If
            ' The answer is copied only when some lookup resolved the question. Otherwise the
            ' answer field is left untouched rather than cleared.
            If Not Q109_Screen_ScreenOption Is Nothing Then
                QV109_Screen_ScreenOptionAnswer = Q109_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Follows the same own-group-then-parent sequence as InitQuestions7, here for "Part
        ''' Reason" in the "Parts" group.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions8()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group165_Parts = oWindow.QuestionGroups("Parts")
            If Not Group165_Parts Is Nothing Then
                Q166_Parts_PartReason = Group165_Parts.Questions("Part Reason")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q166_Parts_PartReason Is Nothing Then oWindow.ParentWindow.FindQuestion("Parts", "Part Reason", parentQuestionGroup, Q166_Parts_PartReason)
            End If
            If Not Q166_Parts_PartReason Is Nothing Then
                QV166_Parts_PartReasonAnswer = Q166_Parts_PartReason.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Caches dimension objects and their values from the window alone, with no parent
        ''' fallback, unlike the question initializers. Two names are resolved twice into different
        ''' fields: "Call Height" into D1 (read as a numeric Value) and D96 (read as
        ''' CurrentAnswerBackendName), and "Sidelite Call Width" into D10 (Value) and D7 (answer
        ''' name). A window that has "Call Height" therefore fills both DV1_CallHeightValue and
        ''' DV96_CallHeightAnswer from lookups by the same name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' The dimension field is passed as the output of FindDimension and tested right after.
            ' Its value is read only when the lookup produced an object, so a missing dimension
            ' leaves the value field unchanged.
            oWindow.FindDimension("Call Height", D1_CallHeightFree)
            If Not D1_CallHeightFree Is Nothing Then
                DV1_CallHeightValue = D1_CallHeightFree.Value
            End If
            oWindow.FindDimension("Call Width", D6_CallWidthFree)
            If Not D6_CallWidthFree Is Nothing Then
                DV6_CallWidthValue = D6_CallWidthFree.Value
            End If
            ' Same name as the lookup for D10 below. Here the answer backend name is read, not the
            ' numeric Value.
            oWindow.FindDimension("Sidelite Call Width", D7_SideliteCallWidth)
            If Not D7_SideliteCallWidth Is Nothing Then
                DV7_SideliteCallWidthAnswer = D7_SideliteCallWidth.CurrentAnswerBackendName
            End If
            oWindow.FindDimension("Sidelite Call Width", D10_SideliteCallWidthFree)
            If Not D10_SideliteCallWidthFree Is Nothing Then
                DV10_SideliteCallWidthValue = D10_SideliteCallWidthFree.Value
            End If
            oWindow.FindDimension("Panel Width", D62_PanelWidthFree)
            If Not D62_PanelWidthFree Is Nothing Then
                DV62_PanelWidthValue = D62_PanelWidthFree.Value
            End If
            oWindow.FindDimension("Panel Height", D63_PanelHeightFree)
            If Not D63_PanelHeightFree Is Nothing Then
                DV63_PanelHeightValue = D63_PanelHeightFree.Value
            End If
            oWindow.FindDimension("Frame Height", D66_FrameHeightFree)
            If Not D66_FrameHeightFree Is Nothing Then
                DV66_FrameHeightValue = D66_FrameHeightFree.Value
            End If
            oWindow.FindDimension("Frame Width", D67_FrameWidthFree)
            If Not D67_FrameWidthFree Is Nothing Then
                DV67_FrameWidthValue = D67_FrameWidthFree.Value
            End If
            ' Repeats the "Call Height" lookup from the start of this method, this time keeping
            ' the answer backend name instead of the numeric value.
            oWindow.FindDimension("Call Height", D96_CallHeight)
            If Not D96_CallHeight Is Nothing Then
                DV96_CallHeightAnswer = D96_CallHeight.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window must be stored before any initializer runs, because each one exits early when
        ''' oWindow is Nothing. The calls then run in a fixed sequence, with dimensions last.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()
            InitQuestions7()
            InitQuestions8()
            InitDimensions()
        End Sub

    End Class

    ''' <summary>
    ''' Holds one grille application's GAI number and five of its questions with their current
    ''' answer backend names. The questions are read straight from the grille application's own
    ''' Questions collection, with no group level and no parent fallback.
    ''' </summary>
    Private Class GrilleAppInfo_PB1
        ''' <summary>
        ''' Source object. Every initializer exits when it is Nothing, which leaves iGAI at 0 and
        ''' all question and answer fields at Nothing.
        ''' </summary>
        Public ga As AGrilleApp
        Public iGAI As Integer

        ''' <summary>
        ''' Each Question field is paired with a string field that receives that question's
        ''' CurrentAnswerBackendName at construction.
        ''' </summary>
        Public Q134_ga_GrilleColor As Question
        Public QV134_ga_GrilleColorAnswer As String
        Public Q145_ga_PaintGrilles As Question
        Public QV145_ga_PaintGrillesAnswer As String
        Public Q146_ga_SpacerBarIncluded As Question
        Public QV146_ga_SpacerBarIncludedAnswer As String
        Public Q147_ga_Paintedgrillconfiguration As Question
        Public QV147_ga_PaintedgrillconfigurationAnswer As String
        Public Q148_ga_GlassType As Question
        Public QV148_ga_GlassTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then
                Exit Sub
            End If
            ' Copied once at construction, so later changes to the grille application are not
            ' reflected here.
            iGAI = ga.GAI
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If ga Is Nothing Then
                Exit Sub
            End If
            ' All five lookups run before any answer is read. A question that is missing only
            ' leaves its own pair of fields empty and does not affect the others.
            Q134_ga_GrilleColor = ga.Questions("Grille Color")
            Q145_ga_PaintGrilles = ga.Questions("Paint Grilles")
            Q146_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            Q147_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
            Q148_ga_GlassType = ga.Questions("Glass Type")
            ' Each answer is copied only when its question was found, so a missing question leaves
            ' its answer string as Nothing.
            If Not Q134_ga_GrilleColor Is Nothing Then
                QV134_ga_GrilleColorAnswer = Q134_ga_GrilleColor.CurrentAnswerBackendName
            End If
            If Not Q145_ga_PaintGrilles Is Nothing Then
                QV145_ga_PaintGrillesAnswer = Q145_ga_PaintGrilles.CurrentAnswerBackendName
            End If
            If Not Q146_ga_SpacerBarIncluded Is Nothing Then
                QV146_ga_SpacerBarIncludedAnswer = Q146_ga_SpacerBarIncluded.CurrentAnswerBackendName
            End If
            If Not Q147_ga_Paintedgrillconfiguration Is Nothing Then
                QV147_ga_PaintedgrillconfigurationAnswer = Q147_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
            End If
            If Not Q148_ga_GlassType Is Nothing Then
                QV148_ga_GlassTypeAnswer = Q148_ga_GlassType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the grille application first, then takes the GAI number before reading the
        ''' questions.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Caches, for one window, its shape, product type and grille pattern GPI, plus the unit type,
    ''' door panel, sidelite panel and frame questions with their answer backend names.
    ''' </summary>
    Private Class GlassInfo_PB1
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts at the zero member of each enum and keeps it when the window is Nothing.
        ''' </summary>
        Public iShape As WindowTypes = CType(0, WindowTypes)
        Public iPType As ProductTypes = CType(0, ProductTypes)
        Public iGPI As Integer

        ''' <summary>
        ''' Each CF_ value is paired with a CFNotSet_ flag. Here the flag starts True while the CF_
        ''' value starts False, unlike WindowInfo_PB4, where both flags default to False.
        ''' </summary>
        Public CFNotSet_IsTypicalGrillePattern As Boolean = True
        Public CF_IsTypicalGrillePattern As Boolean

        Public CFNotSet_IsClientIDM2525 As Boolean = True
        Public CF_IsClientIDM2525 As Boolean

        ''' <summary>
        ''' Group fields keep whatever the window's QuestionGroups lookup returned, which may be
        ''' Nothing, and are not filled from the parent.
        ''' </summary>
        Public Group126_UnitType As QuestionGroup
        Public Q127_UnitType_CommodityDoor As Question
        Public QV127_UnitType_CommodityDoorAnswer As String

        Public Group128_DoorPanel As QuestionGroup
        Public Q129_DoorPanel_DoorGlassFamily As Question
        Public QV129_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q130_DoorPanel_StandardGlazingMethod As Question
        Public QV130_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q131_DoorPanel_StandardGlazingType As Question
        Public QV131_DoorPanel_StandardGlazingTypeAnswer As String
        Public Q132_DoorPanel_GlassSize As Question
        Public QV132_DoorPanel_GlassSizeAnswer As String
        Public Q133_DoorPanel_EnergeticGlass As Question
        Public QV133_DoorPanel_EnergeticGlassAnswer As String

        Public Group149_SidelitePanel As QuestionGroup
        Public Q150_SidelitePanel_SideliteGlassSize As Question
        Public QV150_SidelitePanel_SideliteGlassSizeAnswer As String

        Public Group151_Frame As QuestionGroup
        Public Q152_Frame_FrameThickness As Question
        Public QV152_Frame_FrameThicknessAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' Shape and product type are copied as of construction.
            iShape = oWindow.Shape
            iPType = oWindow.ProductType
            ' The grille pattern may come from this window or its parent. When neither has one,
            ' iGPI stays 0.
            Dim oGP As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            If Not oGP Is Nothing Then
                iGPI = oGP.GPI
            End If
        End Sub

        ''' <summary>
        ''' Resolves "Commodity Door" in the "Unit Type" group using the usual own-group-then-parent
        ''' sequence.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group126_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group126_UnitType Is Nothing Then
                Q127_UnitType_CommodityDoor = Group126_UnitType.Questions("Commodity Door")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q127_UnitType_CommodityDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", parentQuestionGroup, Q127_UnitType_CommodityDoor)
            End If
            If Not Q127_UnitType_CommodityDoor Is Nothing Then
                QV127_UnitType_CommodityDoorAnswer = Q127_UnitType_CommodityDoor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group128_DoorPanel = oWindow.QuestionGroups("Door Panel")
            ' When the window has no "Door Panel" group, all five questions stay Nothing here and
            ' every one is then tried on the parent.
            If Not Group128_DoorPanel Is Nothing Then
                Q129_DoorPanel_DoorGlassFamily = Group128_DoorPanel.Questions("Door Glass Family")
                Q130_DoorPanel_StandardGlazingMethod = Group128_DoorPanel.Questions("Standard Glazing Method")
                Q131_DoorPanel_StandardGlazingType = Group128_DoorPanel.Questions("Standard Glazing Type")
                Q132_DoorPanel_GlassSize = Group128_DoorPanel.Questions("Glass Size")
                Q133_DoorPanel_EnergeticGlass = Group128_DoorPanel.Questions("Energetic Glass")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                ' One local group variable is passed to all five parent lookups in this block.
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q129_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", parentQuestionGroup, Q129_DoorPanel_DoorGlassFamily)
                If Q130_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", parentQuestionGroup, Q130_DoorPanel_StandardGlazingMethod)
                If Q131_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", parentQuestionGroup, Q131_DoorPanel_StandardGlazingType)
                If Q132_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", parentQuestionGroup, Q132_DoorPanel_GlassSize)
                If Q133_DoorPanel_EnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", parentQuestionGroup, Q133_DoorPanel_EnergeticGlass)
            End If
            ' Answers are copied after all lookups finish, so each one reflects whichever source,
            ' the window or its parent, resolved its question.
            If Not Q129_DoorPanel_DoorGlassFamily Is Nothing Then
                QV129_DoorPanel_DoorGlassFamilyAnswer = Q129_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q130_DoorPanel_StandardGlazingMethod Is Nothing Then
                QV130_DoorPanel_StandardGlazingMethodAnswer = Q130_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Not Q131_DoorPanel_StandardGlazingType Is Nothing Then
                QV131_DoorPanel_StandardGlazingTypeAnswer = Q131_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            End If
            If Not Q132_DoorPanel_GlassSize Is Nothing Then
                QV132_DoorPanel_GlassSizeAnswer = Q132_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If
            If Not Q133_DoorPanel_EnergeticGlass Is Nothing Then
                QV133_DoorPanel_EnergeticGlassAnswer = Q133_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves "Sidelite Glass Size" in the "Sidelite Panel" group, falling back to the parent
        ''' window.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group149_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group149_SidelitePanel Is Nothing Then
                Q150_SidelitePanel_SideliteGlassSize = Group149_SidelitePanel.Questions("Sidelite Glass Size")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q150_SidelitePanel_SideliteGlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", parentQuestionGroup, Q150_SidelitePanel_SideliteGlassSize)
            End If
            If Not Q150_SidelitePanel_SideliteGlassSize Is Nothing Then
                QV150_SidelitePanel_SideliteGlassSizeAnswer = Q150_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves "Frame Thickness" in the "Frame" group, falling back to the parent window.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group151_Frame = oWindow.QuestionGroups("Frame")
            If Not Group151_Frame Is Nothing Then
                Q152_Frame_FrameThickness = Group151_Frame.Questions("Frame Thickness")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q152_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", parentQuestionGroup, Q152_Frame_FrameThickness)
            End If
            If Not Q152_Frame_FrameThickness Is Nothing Then
                QV152_Frame_FrameThicknessAnswer = Q152_Frame_FrameThickness.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window first because every initializer tests it, then reads the product
        ''' attributes before the four question groups.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
        End Sub

    End Class

    ''' <summary>
    ''' Keeps the product type of a window set. When the set is Nothing, iWSPType stays at the
    ''' enum's zero member.
    ''' </summary>
    Friend Class WindowSetInfo_PB1
        Public windowSet As AWindowset
        Public iWSPType As ProductTypes = CType(0, ProductTypes)

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If windowSet Is Nothing Then
                Exit Sub
            End If
            iWSPType = windowSet.ProductType
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal windowSet As AWindowset)
            Me.windowSet = windowSet
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Keeps a window's product type as text, produced by ToString at construction. When the window
    ''' is Nothing, sPType stays Nothing.
    ''' </summary>
    Private Class WindowInfo_ChoosePB4
        Public oWindow As AWindow
        Public sPType As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            sPType = oWindow.ProductType.ToString()
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Keeps a window set's series ID and its base product type as text. When the set is Nothing,
    ''' these stay 0 and Nothing.
    ''' </summary>
    Private Class WindowSetInfo_ChoosePB4
        Public windowSet As AWindowset
        Public iWSSeries As Integer
        Public sWSBasePType As String


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If windowSet Is Nothing Then
                Exit Sub
            End If
            iWSSeries = windowSet.SeriesID
            ' Converted to text once at construction, so later changes to the set are not seen.
            sWSBasePType = windowSet.BaseProductType.ToString()
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal windowSet As AWindowset)
            Me.windowSet = windowSet
            InitOtherFields()
        End Sub

    End Class

    Partial Friend Class WindowInfo_PB4
        ''' <summary>
        ''' Source window for every field in this class. It must be assigned before InitOtherFields
        ''' or any question initializer runs, since each of them exits when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iShape As WindowTypes
        Public iPType As ProductTypes
        Public iBasePType As ProductTypes
        Public iGPI As Integer

        ''' <summary>
        ''' Filled by the window's GetGlassObjects call in InitOtherFields. It stays Nothing when
        ''' the window is Nothing.
        ''' </summary>
        Public oGlassList As GlassList

        ''' <summary>
        ''' These flags, unlike those in GlassInfo_PB1, have no initializer, so they start False
        ''' together with their CF_ values.
        ''' </summary>
        Public CFNotSet_IsTypicalGrillePattern As Boolean
        Public CF_IsTypicalGrillePattern As Boolean

        Public CFNotSet_isTopliteJamb55925 As Boolean
        Public CF_isTopliteJamb55925 As Boolean

        Public CFNotSet_isTopliteJamb9261225 As Boolean
        Public CF_isTopliteJamb9261225 As Boolean

        Public CFNotSet_isTopliteJamb055 As Boolean
        Public CF_isTopliteJamb055 As Boolean

        Public CFNotSet_isTopliteJamb63758825 As Boolean
        Public CF_isTopliteJamb63758825 As Boolean

        Public CFNotSet_isTopliteJamb9975 As Boolean
        Public CF_isTopliteJamb9975 As Boolean

        Public CFNotSet_isTopliteJamb9825115 As Boolean
        Public CF_isTopliteJamb9825115 As Boolean

        Public CFNotSet_isTopliteJamb11625135 As Boolean
        Public CF_isTopliteJamb11625135 As Boolean

        Public CFNotSet_isTopliteJamb0975 As Boolean
        Public CF_isTopliteJamb0975 As Boolean

        Public CFNotSet_isTopliteJamb9825135 As Boolean
        Public CF_isTopliteJamb9825135 As Boolean

        Public CFNotSet_ConfigurationContainsTransomRectangle As Boolean
        Public CF_ConfigurationContainsTransomRectangle As Boolean

        ''' <summary>
        ''' Groups and questions follow the Q/QV pairing used throughout. A QV field holds the
        ''' answer backend name, or for free numeric questions, a Single value.
        ''' </summary>
        Public Group1_Garden As QuestionGroup
        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String

        Public Group3_Glass As QuestionGroup
        Public Q4_Glass_GlassType As Question
        Public QV4_Glass_GlassTypeAnswer As String
        Public Q5_Glass_GlazingMethod As Question
        Public QV5_Glass_GlazingMethodAnswer As String
        Public Q30_Glass_ExteriorPanelGlassType As Question
        Public QV30_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q31_Glass_InteriorPanelGlassType As Question
        Public QV31_Glass_InteriorPanelGlassTypeAnswer As String

        Public Group6_Frame As QuestionGroup
        Public Q7_Frame_BaseJambDepth As Question
        Public QV7_Frame_BaseJambDepthAnswer As String
        Public Q14_Frame_InteriorPVCJTrim34 As Question
        Public QV14_Frame_InteriorPVCJTrim34Answer As String
        Public Q15_Frame_InteriorFrameMaterial As Question
        Public QV15_Frame_InteriorFrameMaterialAnswer As String
        Public Q16_Frame_SillFinish As Question
        Public QV16_Frame_SillFinishAnswer As String
        Public Q19_Frame_SillType As Question
        Public QV19_Frame_SillTypeAnswer As String
        Public Q20_Frame_AnodizedSillExtension As Question
        Public QV20_Frame_AnodizedSillExtensionAnswer As String
        Public Q21_Frame_BrickmouldorNailFin As Question
        Public QV21_Frame_BrickmouldorNailFinAnswer As String
        Public Q22_Frame_JambWidth As Question
        Public QV22_Frame_JambWidthAnswer As String
        Public Q23_Frame_OtherJambExtensionWidth As Question
        Public QV23_Frame_OtherJambExtensionWidthAnswer As String
        Public Q24_Frame_InteriorJambExtensionApplicationMethod As Question
        Public QV24_Frame_InteriorJambExtensionApplicationMethodAnswer As String
        Public Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric As Question
        ''' <summary>
        ''' Stored as Single rather than as an answer name.
        ''' </summary>
        Public QV25_Frame_CustomInteriorJambExtensionWidthFloatValue As Single
        Public Q32_Frame_ExteriorFrameMaterial As Question
        Public QV32_Frame_ExteriorFrameMaterialAnswer As String
        Public Q47_Frame_CustomJambOverallWidthFreeNumeric As Question
        Public QV47_Frame_CustomJambOverallWidthFloatValue As Single
        Public Q52_Frame_TransomFrameMaterial As Question
        Public QV52_Frame_TransomFrameMaterialAnswer As String

        Public Group10_Hardware As QuestionGroup
        Public Q11_Hardware_LockType As Question
        Public QV11_Hardware_LockTypeAnswer As String
        Public Q12_Hardware_KeyedOption As Question
        Public QV12_Hardware_KeyedOptionAnswer As String
        Public Q13_Hardware_LockColor As Question
        Public QV13_Hardware_LockColorAnswer As String
        Public Q17_Hardware_SecurityBar As Question
        Public QV17_Hardware_SecurityBarAnswer As String
        Public Q18_Hardware_Footlock As Question
        Public QV18_Hardware_FootlockAnswer As String
        Public Q36_Hardware_ReinforcedMeetingSash As Question
        Public QV36_Hardware_ReinforcedMeetingSashAnswer As String

        Public Group26_BaseColor As QuestionGroup
        Public Q27_BaseColor_BaseColor As Question
        Public QV27_BaseColor_BaseColorAnswer As String
        Public Q28_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV28_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q29_BaseColor_InteriorAluminumBaseColor As Question
        Public QV29_BaseColor_InteriorAluminumBaseColorAnswer As String

        Public Group33_Screen As QuestionGroup
        Public Q34_Screen_ScreenOption As Question
        Public QV34_Screen_ScreenOptionAnswer As String
        Public Q35_Screen_ScreenMesh As Question
        Public QV35_Screen_ScreenMeshAnswer As String

        Public Group37_UnitType As QuestionGroup
        Public Q38_UnitType_ProductBranding As Question
        Public QV38_UnitType_ProductBrandingAnswer As String
        Public Q46_UnitType_OperationVenting As Question
        Public QV46_UnitType_OperationVentingAnswer As String

        Public Group39_ColorFinish As QuestionGroup
        Public Q40_ColorFinish_Paint As Question
        Public QV40_ColorFinish_PaintAnswer As String
        Public Q54_ColorFinish_ExteriorPaintColor As Question
        Public QV54_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q55_ColorFinish_InteriorPaintColor As Question
        Public QV55_ColorFinish_InteriorPaintColorAnswer As String
        Public Q56_ColorFinish_ExteriorColor As Question
        Public QV56_ColorFinish_ExteriorColorAnswer As String
        Public Q57_ColorFinish_InteriorColor As Question
        Public QV57_ColorFinish_InteriorColorAnswer As String
        Public Q58_ColorFinish_PaintColor As Question
        Public QV58_ColorFinish_PaintColorAnswer As String

        Public Group48_DoorPanel As QuestionGroup
        Public Q49_DoorPanel_StandardGlazingType As Question
        Public QV49_DoorPanel_StandardGlazingTypeAnswer As String
        Public Q50_DoorPanel_StandardGlazingMethod As Question
        Public QV50_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q51_DoorPanel_EnergeticGlass As Question
        Public QV51_DoorPanel_EnergeticGlassAnswer As String
        Public Q53_DoorPanel_DoorGlassFamily As Question
        Public QV53_DoorPanel_DoorGlassFamilyAnswer As String

        ''' <summary>
        ''' Dimension objects paired with their Single values.
        ''' </summary>
        Public D8_FrameHeightFree As Dimension
        Public DV8_FrameHeightValue As Single
        Public D9_FrameWidthFree As Dimension
        Public DV9_FrameWidthValue As Single
        Public D44_CallWidthFree As Dimension
        Public DV44_CallWidthValue As Single
        Public D45_CallHeightFree As Dimension
        Public DV45_CallHeightValue As Single

        ''' <summary>
        ''' Copies series, shape, product type and base product type from the window, then the
        ''' grille pattern GPI, which stays 0 when neither this window nor its parent has a pattern.
        ''' The glass list is gathered last.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
            iShape = oWindow.Shape
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
            Dim oGP As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            If Not oGP Is Nothing Then
                iGPI = oGP.GPI
            End If
            ' The field is passed as the first argument, and the two False arguments are fixed for
            ' every call made here.
            oWindow.GetGlassObjects(oGlassList, False, False)
        End Sub

        ''' <summary>
        ''' Resolves "Door Model" in the "Garden" group, trying the window's own group first and the
        ''' parent window only when that fails. The answer is copied only when one of them resolved
        ''' the question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Garden = oWindow.QuestionGroups("Garden")
            If Not Group1_Garden Is Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q2_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", parentQuestionGroup, Q2_Garden_DoorModel)
            End If
            If Not Q2_Garden_DoorModel Is Nothing Then
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub

    End Class

End Class
