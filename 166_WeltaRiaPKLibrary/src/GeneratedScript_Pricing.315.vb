' Builds snapshot objects that pull configuration answers and sizes out of a window, a grille
' application or a window set once, at construction, so later pricing code can read plain fields.
' WindowInfo_PB9's constructor stores the window and then runs a fixed chain of init steps, ending
' with dimensions. Each question step looks up one named question group on the window, asks the
' parent window for any question still unresolved, then copies each found question's current
' answer backend name into a string field. GrilleAppInfo_PB9 reads six questions straight from the
' grille app with no parent fallback. WindowSetInfo_PB9 copies the set's series ID and product
' type.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    Partial Private Class WindowInfo_PB9
        ''' <summary>
        ''' Shape and both product types start at the unknown and base enum members, so a window
        ''' that never assigns them still carries a defined value rather than zero.
        ''' </summary>
        Public iShape As WindowTypes = WindowTypes.eWindowUnknown
        Public iPType As ProductTypes = ProductTypes.eBasePT
        Public iBasePType As ProductTypes = ProductTypes.eBasePT
        ''' <summary>
        ''' Each WindowInfo_PB9 instance gets its own new GlassList, so glass entries added for one
        ''' window are not shared with another instance.
        ''' </summary>
        Public oGlassList As New GlassList
        ''' <summary>
        ''' Every flag in this block starts True. The name suffixes are used as they stand and carry
        ''' no meaning that this code checks.
        ''' </summary>
        Public CFNotSet_IsIGLOOStockSize As Boolean = True
        Public CFNotSet_IsAllPVCSill As Boolean = True
        Public CFNotSet_IsTypicalGrillePattern As Boolean = True
        Public CFNotSet_IsClientIDR1101 As Boolean = True
        Public CFNotSet_IsClientGroupSYVALIX As Boolean = True
        Public CFNotSet_IsClientIDO4877 As Boolean = True
        Public CFNotSet_IsDirectSetMulledAsSidelite As Boolean = True
        Public CFNotSet_isTopliteJamb55925 As Boolean = True
        Public CFNotSet_isTopliteJamb9261225 As Boolean = True
        Public CFNotSet_isTopliteHeight61199 As Boolean = True
        Public CFNotSet_isTopliteHeight121999 As Boolean = True
        Public CFNotSet_isTopliteHeight202799 As Boolean = True
        Public CFNotSet_isTopliteHeight2836 As Boolean = True
        Public CFNotSet_isTopliteHeight101299 As Boolean = True
        Public CFNotSet_isTopliteHeight131999 As Boolean = True
        Public CFNotSet_isTopliteJamb055 As Boolean = True
        Public CFNotSet_isTopliteJamb63758825 As Boolean = True
        Public CFNotSet_isTopliteJamb9975 As Boolean = True
        Public CFNotSet_isTopliteJamb9825115 As Boolean = True
        Public CFNotSet_isTopliteJamb11625135 As Boolean = True
        Public CFNotSet_isTopliteJamb0975 As Boolean = True
        Public CFNotSet_isTopliteJamb9825135 As Boolean = True
        Public CFNotSet_ConfigurationContainsQuadSlider As Boolean = True
        ''' <summary>
        ''' The two frame-related floats start at -1, a value no real width would take, so readers
        ''' can tell whether a value was ever assigned.
        ''' </summary>
        Public QV12_Frame_JambWidthFloatValue As Single = -1
        Public QV32_Frame_CustomInteriorJambExtensionWidthFloatValue As Single = -1
        ''' <summary>
        ''' DV3 and DV9 are overwritten only when InitDimensions finds the matching dimension. If
        ''' oWindow is Nothing or the dimension is missing, they stay at -1.0 (the ! suffix makes
        ''' the literal a Single).
        ''' </summary>
        Public DV3_FrameHeightValue As Single = -1.0!
        Public DV9_FrameWidthValue As Single = -1.0!

        ''' <summary>
        ''' Resolves the eight Hardware questions. It tries the window's own Hardware group first,
        ''' then asks the parent window for each question still Nothing, then caches each found
        ''' question's answer backend name. Later fallback and answer steps depend on the question
        ''' fields assigned here.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions4()

            ' This guard must come first because every later step dereferences oWindow. Without a
            ' window, all question and answer fields keep their prior values.
            If (oWindow Is Nothing) Then Return
            ' The group may come back Nothing, which is checked next. In that case none of the
            ' group's questions are set here, and all eight go to the parent lookup.
            Group13_Hardware = oWindow.QuestionGroups().Item("Hardware")
            If (Not Group13_Hardware Is Nothing) Then
                Q14_Hardware_LockType = Group13_Hardware.Questions().Item("Lock Type")
                Q15_Hardware_KeyedOption = Group13_Hardware.Questions().Item("Keyed Option")
                Q16_Hardware_LockColor = Group13_Hardware.Questions().Item("Lock Color")
                Q23_Hardware_SecurityBar = Group13_Hardware.Questions().Item("Security Bar")
                Q24_Hardware_Footlock = Group13_Hardware.Questions().Item("Footlock")
                Q33_Hardware_KeyedAlike = Group13_Hardware.Questions().Item("Keyed Alike")
                Q42_Hardware_ReinforcedMeetingSash = Group13_Hardware.Questions().Item("Reinforced Meeting Sash")
                Q44_Hardware_SashLock = Group13_Hardware.Questions().Item("Sash Lock")
            End If

            ' The fallback is checked per question, not per group. A Hardware group that exists
            ' but lacks "Sash Lock" still gets that one question from the parent, while questions
            ' found locally are never replaced. A window with no parent leaves unresolved
            ' questions as Nothing.
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' This local only receives the group that FindQuestion reports through its third
                ' argument. The method never reads it, and it is reused across all eight calls.
                Dim TempGroup10 As QuestionGroup = Nothing

                ' FindQuestion fills the question field through its last argument. It runs only
                ' while the field is still Nothing, so a question on the window itself takes
                ' priority over the parent's.
                If (Q14_Hardware_LockType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", TempGroup10, Q14_Hardware_LockType)
                If (Q15_Hardware_KeyedOption Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", TempGroup10, Q15_Hardware_KeyedOption)
                If (Q16_Hardware_LockColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", TempGroup10, Q16_Hardware_LockColor)
                If (Q23_Hardware_SecurityBar Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", TempGroup10, Q23_Hardware_SecurityBar)
                If (Q24_Hardware_Footlock Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", TempGroup10, Q24_Hardware_Footlock)
                If (Q33_Hardware_KeyedAlike Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Alike", TempGroup10, Q33_Hardware_KeyedAlike)
                If (Q42_Hardware_ReinforcedMeetingSash Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Reinforced Meeting Sash", TempGroup10, Q42_Hardware_ReinforcedMeetingSash)
                If (Q44_Hardware_SashLock Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Sash Lock", TempGroup10, Q44_Hardware_SashLock)
            End If

            ' An answer is copied only for a question resolved by one of the two lookups. For a
            ' question found nowhere, the answer field is not touched and keeps whatever value it
            ' held before.
            If (Not Q14_Hardware_LockType Is Nothing) Then QV14_Hardware_LockTypeAnswer = Q14_Hardware_LockType.CurrentAnswerBackendName()
            If (Not Q15_Hardware_KeyedOption Is Nothing) Then QV15_Hardware_KeyedOptionAnswer = Q15_Hardware_KeyedOption.CurrentAnswerBackendName()
            If (Not Q16_Hardware_LockColor Is Nothing) Then QV16_Hardware_LockColorAnswer = Q16_Hardware_LockColor.CurrentAnswerBackendName()
            If (Not Q23_Hardware_SecurityBar Is Nothing) Then QV23_Hardware_SecurityBarAnswer = Q23_Hardware_SecurityBar.CurrentAnswerBackendName()
            If (Not Q24_Hardware_Footlock Is Nothing) Then QV24_Hardware_FootlockAnswer = Q24_Hardware_Footlock.CurrentAnswerBackendName()
            If (Not Q33_Hardware_KeyedAlike Is Nothing) Then QV33_Hardware_KeyedAlikeAnswer = Q33_Hardware_KeyedAlike.CurrentAnswerBackendName()
            If (Not Q42_Hardware_ReinforcedMeetingSash Is Nothing) Then QV42_Hardware_ReinforcedMeetingSashAnswer = Q42_Hardware_ReinforcedMeetingSash.CurrentAnswerBackendName()
            If (Not Q44_Hardware_SashLock Is Nothing) Then QV44_Hardware_SashLockAnswer = Q44_Hardware_SashLock.CurrentAnswerBackendName()
        End Sub

        ''' <summary>
        ''' Same local-then-parent lookup as the Hardware step, applied to the single Door Model
        ''' question of the Garden group.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions5()

            If (oWindow Is Nothing) Then Return
            Group19_Garden = oWindow.QuestionGroups().Item("Garden")
            If (Not Group19_Garden Is Nothing) Then
                Q20_Garden_DoorModel = Group19_Garden.Questions().Item("Door Model")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim TempGroup11 As QuestionGroup = Nothing

                ' If the window has no Garden group, or that group has no Door Model question, the
                ' parent's copy is used when the parent has one.
                If (Q20_Garden_DoorModel Is Nothing) Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", TempGroup11, Q20_Garden_DoorModel)
            End If

            If (Not Q20_Garden_DoorModel Is Nothing) Then QV20_Garden_DoorModelAnswer = Q20_Garden_DoorModel.CurrentAnswerBackendName()
        End Sub

        ''' <summary>
        ''' Resolves three Base Color questions, local group first and parent second. The group and
        ''' its first question share the name "Base Color", so both lookups below pass that same
        ''' string.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions6()

            If (oWindow Is Nothing) Then Return
            Group21_BaseColor = oWindow.QuestionGroups().Item("Base Color")
            If (Not Group21_BaseColor Is Nothing) Then
                Q22_BaseColor_BaseColor = Group21_BaseColor.Questions().Item("Base Color")
                Q38_BaseColor_ExteriorAluminumBaseColor = Group21_BaseColor.Questions().Item("Exterior Aluminum Base Color")
                Q39_BaseColor_InteriorAluminumBaseColor = Group21_BaseColor.Questions().Item("Interior Aluminum Base Color")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim TempGroup12 As QuestionGroup = Nothing

                ' The two names passed are the group name and the question name. Both are "Base
                ' Color" here, so this lookup is not a duplicated argument.
                If (Q22_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", TempGroup12, Q22_BaseColor_BaseColor)
                If (Q38_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", TempGroup12, Q38_BaseColor_ExteriorAluminumBaseColor)
                If (Q39_BaseColor_InteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", TempGroup12, Q39_BaseColor_InteriorAluminumBaseColor)
            End If

            ' Each of the three answers is cached independently. A missing exterior aluminum
            ' question, for example, does not stop the interior one from being read.
            If (Not Q22_BaseColor_BaseColor Is Nothing) Then QV22_BaseColor_BaseColorAnswer = Q22_BaseColor_BaseColor.CurrentAnswerBackendName()
            If (Not Q38_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then QV38_BaseColor_ExteriorAluminumBaseColorAnswer = Q38_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName()
            If (Not Q39_BaseColor_InteriorAluminumBaseColor Is Nothing) Then QV39_BaseColor_InteriorAluminumBaseColorAnswer = Q39_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName()
        End Sub

        ''' <summary>
        ''' Resolves the Screen Option and Screen Mesh questions in the same two-stage order, then
        ''' caches whichever answers were found.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions7()

            If (oWindow Is Nothing) Then Return
            Group34_Screen = oWindow.QuestionGroups().Item("Screen")
            If (Not Group34_Screen Is Nothing) Then
                Q35_Screen_ScreenOption = Group34_Screen.Questions().Item("Screen Option")
                Q41_Screen_ScreenMesh = Group34_Screen.Questions().Item("Screen Mesh")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim TempGroup13 As QuestionGroup = Nothing

                If (Q35_Screen_ScreenOption Is Nothing) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", TempGroup13, Q35_Screen_ScreenOption)
                If (Q41_Screen_ScreenMesh Is Nothing) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Mesh", TempGroup13, Q41_Screen_ScreenMesh)
            End If

            If (Not Q35_Screen_ScreenOption Is Nothing) Then QV35_Screen_ScreenOptionAnswer = Q35_Screen_ScreenOption.CurrentAnswerBackendName()
            If (Not Q41_Screen_ScreenMesh Is Nothing) Then QV41_Screen_ScreenMeshAnswer = Q41_Screen_ScreenMesh.CurrentAnswerBackendName()
        End Sub

        ''' <summary>
        ''' Resolves eight questions of the "Color / Finish" group. The slash and spaces are part of
        ''' the name string, so the group and the parent lookups must use that exact text.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions8()

            If (oWindow Is Nothing) Then Return
            Group47_ColorFinish = oWindow.QuestionGroups().Item("Color / Finish")
            If (Not Group47_ColorFinish Is Nothing) Then
                Q48_ColorFinish_Paint = Group47_ColorFinish.Questions().Item("Paint")
                Q49_ColorFinish_InteriorColor = Group47_ColorFinish.Questions().Item("Interior Color")
                Q50_ColorFinish_ExteriorColor = Group47_ColorFinish.Questions().Item("Exterior Color")
                Q51_ColorFinish_PaintMortiseHandle = Group47_ColorFinish.Questions().Item("Paint Mortise Handle")
                Q52_ColorFinish_PaintColor = Group47_ColorFinish.Questions().Item("Paint Color")
                Q59_ColorFinish_PaintBellevueMobileSashExterior = Group47_ColorFinish.Questions().Item("Paint Bellevue Mobile Sash Exterior")
                Q68_ColorFinish_ExteriorPaintColor = Group47_ColorFinish.Questions().Item("Exterior Paint Color")
                Q69_ColorFinish_InteriorPaintColor = Group47_ColorFinish.Questions().Item("Interior Paint Color")
            End If

            ' Questions found in the window's own Color / Finish group are kept. Only the ones
            ' still Nothing are requested from the parent, so a window can mix local and inherited
            ' answers within one group.
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim TempGroup14 As QuestionGroup = Nothing

                If (Q48_ColorFinish_Paint Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", TempGroup14, Q48_ColorFinish_Paint)
                If (Q49_ColorFinish_InteriorColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", TempGroup14, Q49_ColorFinish_InteriorColor)
                If (Q50_ColorFinish_ExteriorColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", TempGroup14, Q50_ColorFinish_ExteriorColor)
                If (Q51_ColorFinish_PaintMortiseHandle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Mortise Handle", TempGroup14, Q51_ColorFinish_PaintMortiseHandle)
                If (Q52_ColorFinish_PaintColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", TempGroup14, Q52_ColorFinish_PaintColor)
                If (Q59_ColorFinish_PaintBellevueMobileSashExterior Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Bellevue Mobile Sash Exterior", TempGroup14, Q59_ColorFinish_PaintBellevueMobileSashExterior)
                If (Q68_ColorFinish_ExteriorPaintColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", TempGroup14, Q68_ColorFinish_ExteriorPaintColor)
                If (Q69_ColorFinish_InteriorPaintColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", TempGroup14, Q69_ColorFinish_InteriorPaintColor)
            End If

            ' The cached strings are backend names, not display text. Any code that compares them
            ' must use the same backend values.
            If (Not Q48_ColorFinish_Paint Is Nothing) Then QV48_ColorFinish_PaintAnswer = Q48_ColorFinish_Paint.CurrentAnswerBackendName()
            If (Not Q49_ColorFinish_InteriorColor Is Nothing) Then QV49_ColorFinish_InteriorColorAnswer = Q49_ColorFinish_InteriorColor.CurrentAnswerBackendName()
            If (Not Q50_ColorFinish_ExteriorColor Is Nothing) Then QV50_ColorFinish_ExteriorColorAnswer = Q50_ColorFinish_ExteriorColor.CurrentAnswerBackendName()
            If (Not Q51_ColorFinish_PaintMortiseHandle Is Nothing) Then QV51_ColorFinish_PaintMortiseHandleAnswer = Q51_ColorFinish_PaintMortiseHandle.CurrentAnswerBackendName()
            If (Not Q52_ColorFinish_PaintColor Is Nothing) Then QV52_ColorFinish_PaintColorAnswer = Q52_ColorFinish_PaintColor.CurrentAnswerBackendName()
            If (Not Q59_ColorFinish_PaintBellevueMobileSashExterior Is Nothing) Then QV59_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Q59_ColorFinish_PaintBellevueMobileSashExterior.CurrentAnswerBackendName()
            If (Not Q68_ColorFinish_ExteriorPaintColor Is Nothing) Then QV68_ColorFinish_ExteriorPaintColorAnswer = Q68_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName()
            If (Not Q69_ColorFinish_InteriorPaintColor Is Nothing) Then QV69_ColorFinish_InteriorPaintColorAnswer = Q69_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName()
        End Sub

        ''' <summary>
        ''' Resolves four Door Panel glazing questions with the same pattern: local group, then
        ''' parent for each one still Nothing, then answer caching.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions9()

            If (oWindow Is Nothing) Then Return
            Group62_DoorPanel = oWindow.QuestionGroups().Item("Door Panel")
            If (Not Group62_DoorPanel Is Nothing) Then
                Q63_DoorPanel_StandardGlazingType = Group62_DoorPanel.Questions().Item("Standard Glazing Type")
                Q64_DoorPanel_StandardGlazingMethod = Group62_DoorPanel.Questions().Item("Standard Glazing Method")
                Q65_DoorPanel_EnergeticGlass = Group62_DoorPanel.Questions().Item("Energetic Glass")
                Q67_DoorPanel_DoorGlassFamily = Group62_DoorPanel.Questions().Item("Door Glass Family")
            End If

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim TempGroup15 As QuestionGroup = Nothing

                If (Q63_DoorPanel_StandardGlazingType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", TempGroup15, Q63_DoorPanel_StandardGlazingType)
                If (Q64_DoorPanel_StandardGlazingMethod Is Nothing) Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", TempGroup15, Q64_DoorPanel_StandardGlazingMethod)
                If (Q65_DoorPanel_EnergeticGlass Is Nothing) Then oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", TempGroup15, Q65_DoorPanel_EnergeticGlass)
                If (Q67_DoorPanel_DoorGlassFamily Is Nothing) Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", TempGroup15, Q67_DoorPanel_DoorGlassFamily)
            End If

            If (Not Q63_DoorPanel_StandardGlazingType Is Nothing) Then QV63_DoorPanel_StandardGlazingTypeAnswer = Q63_DoorPanel_StandardGlazingType.CurrentAnswerBackendName()
            If (Not Q64_DoorPanel_StandardGlazingMethod Is Nothing) Then QV64_DoorPanel_StandardGlazingMethodAnswer = Q64_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName()
            If (Not Q65_DoorPanel_EnergeticGlass Is Nothing) Then QV65_DoorPanel_EnergeticGlassAnswer = Q65_DoorPanel_EnergeticGlass.CurrentAnswerBackendName()
            If (Not Q67_DoorPanel_DoorGlassFamily Is Nothing) Then QV67_DoorPanel_DoorGlassFamilyAnswer = Q67_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName()
        End Sub

        ''' <summary>
        ''' Resolves the single Part Reason question of the Parts group, again falling back to the
        ''' parent window when it is not found locally.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions10()

            If (oWindow Is Nothing) Then Return
            Group70_Parts = oWindow.QuestionGroups().Item("Parts")
            ' The single-line If only assigns the question when the group exists. Otherwise the
            ' field stays as it was, and the parent lookup below decides it.
            If (Not Group70_Parts Is Nothing) Then Q71_Parts_PartReason = Group70_Parts.Questions().Item("Part Reason")

            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim TempGroup16 As QuestionGroup = Nothing

                If (Q71_Parts_PartReason Is Nothing) Then oWindow.ParentWindow.FindQuestion("Parts", "Part Reason", TempGroup16, Q71_Parts_PartReason)
            End If

            If (Not Q71_Parts_PartReason Is Nothing) Then QV71_Parts_PartReasonAnswer = Q71_Parts_PartReason.CurrentAnswerBackendName()
        End Sub

        ''' <summary>
        ''' Reads frame height and width as Single values. FindDimension fills the dimension field
        ''' through its second argument. The value is read only when a dimension came back, so a
        ''' missing "Frame Width" leaves DV9_FrameWidthValue at -1.0 while height can still be set.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitDimensions()

            ' Dimensions are taken only from this window, with no parent fallback, unlike the
            ' question steps above.
            If (oWindow Is Nothing) Then Return
            oWindow.FindDimension("Frame Height", D3_FrameHeightFree)
            If (Not D3_FrameHeightFree Is Nothing) Then DV3_FrameHeightValue = D3_FrameHeightFree.Value()
            oWindow.FindDimension("Frame Width", D9_FrameWidthFree)
            If (Not D9_FrameWidthFree Is Nothing) Then DV9_FrameWidthValue = D9_FrameWidthFree.Value()
        End Sub

        ''' <summary>
        ''' The parameter has the same name as the field, so Me.oWindow is needed to store it. The
        ''' assignment must come before the init calls, because the steps shown here each return at
        ''' once when oWindow is Nothing. The calls run in a fixed order, and any reordering must
        ''' keep later steps after the fields they read are set.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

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
            InitQuestions9()
            InitQuestions10()
            ' Dimensions are read last, after all question groups. A window passed as Nothing
            ' still yields an instance, with DV3 and DV9 left at -1.0.
            InitDimensions()
        End Sub 'Windowinfo_PB9
    End Class

    ''' <summary>
    ''' Holds one grille application and copies its index and six painting and spacer answers when
    ''' constructed. Unlike the window snapshot, it has no parent lookup: questions are read only
    ''' from the grille app itself.
    ''' </summary>
    Private Class GrilleAppInfo_PB9
        Public ga As AGrilleApp
        ''' <summary>
        ''' Filled from ga.GAI() in InitOtherFields. It stays 0 when the instance is built with
        ''' Nothing.
        ''' </summary>
        Public iGAI As Integer
        Public Q54_ga_PaintGrilles As Question
        ''' <summary>
        ''' Each answer string stays Nothing when its question is not found on the grille app,
        ''' because only found questions have their answer copied.
        ''' </summary>
        Public QV54_ga_PaintGrillesAnswer As String
        Public Q55_ga_Paintedgrillconfiguration As Question
        Public QV55_ga_PaintedgrillconfigurationAnswer As String
        Public Q56_ga_ExteriorPaintColor As Question
        Public QV56_ga_ExteriorPaintColorAnswer As String
        Public Q57_ga_InteriorPaintColor As Question
        Public QV57_ga_InteriorPaintColorAnswer As String
        Public Q58_ga_PaintedColor As Question
        Public QV58_ga_PaintedColorAnswer As String
        Public Q60_ga_SpacerBarIncluded As Question
        Public QV60_ga_SpacerBarIncludedAnswer As String

        ''' <summary>
        ''' Returns early without a grille app, so iGAI keeps its default of 0.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()

            If (ga Is Nothing) Then Return
            iGAI = ga.GAI()
        End Sub

        ''' <summary>
        ''' Looks each question up by exact name in the grille app's own question collection. There
        ''' is no group level and no fallback, so a name absent there leaves both the question and
        ''' its answer field Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()

            If (ga Is Nothing) Then Return
            ' "Painted grill configuration" below is spelled with a lowercase c and a single-l
            ' "grill". The lookup string must keep that exact text, or the question will not be
            ' found.
            Q54_ga_PaintGrilles = ga.Questions().Item("Paint Grilles")
            Q55_ga_Paintedgrillconfiguration = ga.Questions().Item("Painted grill configuration")
            Q56_ga_ExteriorPaintColor = ga.Questions().Item("Exterior Paint Color")
            Q57_ga_InteriorPaintColor = ga.Questions().Item("Interior Paint Color")
            Q58_ga_PaintedColor = ga.Questions().Item("Painted Color")
            Q60_ga_SpacerBarIncluded = ga.Questions().Item("Spacer Bar Included")
            ' Answers are copied only after all six lookups finish, and each one only if its own
            ' question was found. A missing question does not affect the others.
            If (Not Q54_ga_PaintGrilles Is Nothing) Then QV54_ga_PaintGrillesAnswer = Q54_ga_PaintGrilles.CurrentAnswerBackendName()
            If (Not Q55_ga_Paintedgrillconfiguration Is Nothing) Then QV55_ga_PaintedgrillconfigurationAnswer = Q55_ga_Paintedgrillconfiguration.CurrentAnswerBackendName()
            If (Not Q56_ga_ExteriorPaintColor Is Nothing) Then QV56_ga_ExteriorPaintColorAnswer = Q56_ga_ExteriorPaintColor.CurrentAnswerBackendName()
            If (Not Q57_ga_InteriorPaintColor Is Nothing) Then QV57_ga_InteriorPaintColorAnswer = Q57_ga_InteriorPaintColor.CurrentAnswerBackendName()
            If (Not Q58_ga_PaintedColor Is Nothing) Then QV58_ga_PaintedColorAnswer = Q58_ga_PaintedColor.CurrentAnswerBackendName()
            If (Not Q60_ga_SpacerBarIncluded Is Nothing) Then QV60_ga_SpacerBarIncludedAnswer = Q60_ga_SpacerBarIncluded.CurrentAnswerBackendName()
        End Sub

        ''' <summary>
        ''' Stores the grille app first, since both init steps return early when it is Nothing, and
        ''' then reads the index before the questions.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal ga As AGrilleApp)

            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds one window set and copies its series ID and product type at construction.
    ''' </summary>
    Private Class WindowSetInfo_PB9
        Public windowSet As AWindowset
        Public iWSSeries As Integer
        ''' <summary>
        ''' Starts at the base product type, and iWSSeries starts at 0. Both keep these defaults
        ''' when the window set is Nothing, because InitOtherFields returns before reading either
        ''' value.
        ''' </summary>
        Public iWSPType As ProductTypes = ProductTypes.eBasePT

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()

            If (windowSet Is Nothing) Then Return
            iWSSeries = windowSet.SeriesID()
            iWSPType = windowSet.ProductType()
        End Sub

        ''' <summary>
        ''' Assigns the field before calling InitOtherFields, because that step reads SeriesID and
        ''' ProductType from it and returns early when it is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal windowSet As AWindowset)

            Me.windowSet = windowSet
            InitOtherFields()
        End Sub 'Windowsetinfo_PB9
    End Class
End Class
