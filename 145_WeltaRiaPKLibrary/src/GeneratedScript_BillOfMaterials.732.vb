' Builds small snapshot objects, nested in the bill-of-materials script class, that capture a
' window's or grille application's configuration at construction time: product type or series ID,
' question-group and question objects, each question's current answer as a string, and one
' dimension value. Each constructor stores the window or grille object first and then runs its
' Init routines in a fixed order, and those routines exit early when that object is Nothing,
' leaving fields at their defaults. Window question lookups search the window's own question group
' first and fall back to the parent window only for questions still unresolved. Answers are copied
' into strings once, so later changes to the window do not reach an existing instance.
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV587
        ''' <summary>
        ''' Initialized to the zero ProductTypes value, so it reads as 0 until something assigns it.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
        ''' <summary>
        ''' Starts True, unlike the CFNotSet_ fields of WindowInfo_WNAIV439, which have no
        ''' initializer and start False.
        ''' </summary>
        Public CFNotSet_AcI590Ctypical As Boolean = True

        ''' <summary>
        ''' Resolves the five Sidelite Panel questions in three passes: read them from the window's
        ''' own Sidelite Panel group, ask the parent window for any still Nothing, then copy each
        ''' resolved question's current answer backend name into its QV field. Example: if the
        ''' window's group lacks Sidelite Glass Size but the parent has it, only the Q6 lookup runs
        ''' in the second pass and QV6 receives the parent's answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            ' When the window has no Sidelite Panel group, none of the five questions is assigned
            ' here and the parent fallback below is the only source.
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteStandardGlazingMethod = Group3_SidelitePanel.Questions("Sidelite Standard Glazing Method")
                Q6_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
                Q8_SidelitePanel_SideliteStandardGlassStrength = Group3_SidelitePanel.Questions("Sidelite Standard Glass Strength")
                Q11_SidelitePanel_SideliteStandardGlazingType = Group3_SidelitePanel.Questions("Sidelite Standard Glazing Type")
                Q12_SidelitePanel_SideliteEnergeticGlass = Group3_SidelitePanel.Questions("Sidelite Energetic Glass")
            End If

            ' A window without a parent skips the fallback, so unresolved questions stay Nothing
            ' and their QV fields are not assigned.
            If oWindow.ParentWindow IsNot Nothing Then
                ' qg only receives the group found by each FindQuestion call; it is shared across
                ' the five calls and is not read afterwards.
                Dim qg As WeltaRia.QuestionGroup = Nothing
                ' Each guard limits the parent lookup to questions the window itself did not
                ' supply, so the window's own question takes precedence over the parent's.
                If Q4_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", qg, Q4_SidelitePanel_SideliteStandardGlazingMethod)
                If Q6_SidelitePanel_SideliteGlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", qg, Q6_SidelitePanel_SideliteGlassSize)
                If Q8_SidelitePanel_SideliteStandardGlassStrength Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glass Strength", qg, Q8_SidelitePanel_SideliteStandardGlassStrength)
                If Q11_SidelitePanel_SideliteStandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", qg, Q11_SidelitePanel_SideliteStandardGlazingType)
                If Q12_SidelitePanel_SideliteEnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Energetic Glass", qg, Q12_SidelitePanel_SideliteEnergeticGlass)
            End If

            ' A question still Nothing after both passes leaves its QV answer string untouched, so
            ' callers must expect Nothing there.
            If Q4_SidelitePanel_SideliteStandardGlazingMethod IsNot Nothing Then QV4_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q4_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
            If Q6_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV6_SidelitePanel_SideliteGlassSizeAnswer = Q6_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            If Q8_SidelitePanel_SideliteStandardGlassStrength IsNot Nothing Then QV8_SidelitePanel_SideliteStandardGlassStrengthAnswer = Q8_SidelitePanel_SideliteStandardGlassStrength.CurrentAnswerBackendName
            If Q11_SidelitePanel_SideliteStandardGlazingType IsNot Nothing Then QV11_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q11_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
            If Q12_SidelitePanel_SideliteEnergeticGlass IsNot Nothing Then QV12_SidelitePanel_SideliteEnergeticGlassAnswer = Q12_SidelitePanel_SideliteEnergeticGlass.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Stores the window before the Init calls because each of them exits immediately when
        ''' oWindow is Nothing; the three Init steps then run in this fixed order.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Captures a grille application's index and the answers of its Painted grill configuration and
    ''' Grille Color questions. Unlike the window snapshots there is no parent fallback: a question
    ''' that ga.Questions does not return leaves both its Q and QV fields Nothing.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV587
        Public ga As WeltaRia.AGrilleApp
        ''' <summary>
        ''' Copy of ga.GAI; stays 0 when the constructor receives Nothing.
        ''' </summary>
        Public iGAI As Integer
        Public Q13_ga_Paintedgrillconfiguration As WeltaRia.Question
        Public QV13_ga_PaintedgrillconfigurationAnswer As String
        Public Q14_ga_GrilleColor As WeltaRia.Question
        Public QV14_ga_GrilleColorAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub

            iGAI = ga.GAI
        End Sub

        ''' <summary>
        ''' Looks both questions up directly on the grille application and reads each answer's
        ''' backend name only when its question was found, so one answer can be filled while the
        ''' other stays Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If ga Is Nothing Then Exit Sub

            Q13_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
            Q14_ga_GrilleColor = ga.Questions("Grille Color")
            If Q13_ga_Paintedgrillconfiguration IsNot Nothing Then QV13_ga_PaintedgrillconfigurationAnswer = Q13_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
            If Q14_ga_GrilleColor IsNot Nothing Then QV14_ga_GrilleColorAnswer = Q14_ga_GrilleColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Assigns ga before the Init calls, which both exit early when it is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of a grille application's index and its Spacer Bar Included answer; it has the same
    ''' members and steps as GrilleAppInfo_WNAIV996.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV995
        Public ga As WeltaRia.AGrilleApp
        Public iGAI As Integer
        Public Q1_ga_SpacerBarIncluded As WeltaRia.Question
        Public QV1_ga_SpacerBarIncludedAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub

            iGAI = ga.GAI
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If ga Is Nothing Then Exit Sub

            ' Read straight from the grille application with no fallback; QV1 stays Nothing when
            ' the question is not returned.
            Q1_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            If Q1_ga_SpacerBarIncluded IsNot Nothing Then QV1_ga_SpacerBarIncludedAnswer = Q1_ga_SpacerBarIncluded.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and steps as GrilleAppInfo_WNAIV995: the grille index plus the Spacer Bar
    ''' Included answer.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV996
        Public ga As WeltaRia.AGrilleApp
        Public iGAI As Integer
        Public Q1_ga_SpacerBarIncluded As WeltaRia.Question
        Public QV1_ga_SpacerBarIncludedAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub

            iGAI = ga.GAI
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If ga Is Nothing Then Exit Sub

            Q1_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            If Q1_ga_SpacerBarIncluded IsNot Nothing Then QV1_ga_SpacerBarIncludedAnswer = Q1_ga_SpacerBarIncluded.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the Frame Thickness answer, using the same own-group-then-parent lookup as the
    ''' other window snapshots, with no product type or series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIV491
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_FrameThickness As WeltaRia.Question
        Public QV2_Frame_FrameThicknessAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_FrameThickness = Group1_Frame.Questions("Frame Thickness")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                ' Asks the parent window only when the window's own Frame group was missing or
                ' lacked Frame Thickness.
                If Q2_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", qg, Q2_Frame_FrameThickness)
            End If

            If Q2_Frame_FrameThickness IsNot Nothing Then QV2_Frame_FrameThicknessAnswer = Q2_Frame_FrameThickness.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds just the window and one flag pair; its constructor runs no lookups, so
    ''' CF_IsToplitePresent stays False and CFNotSet_IsToplitePresent stays True until other code
    ''' assigns them.
    ''' </summary>
    Private Class WindowInfo_WNAIV543
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_IsToplitePresent As Boolean = True
        Public CF_IsToplitePresent As Boolean

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Records only the window's product type; WindowInfo_WNAIV657, WindowInfo_WNAIV646 and
    ''' WindowInfo_WNAIV662 are built the same way.
    ''' </summary>
    Private Class WindowInfo_WNAIV658
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Keeps the zero ProductTypes value when the constructor receives Nothing, because
        ''' InitOtherFields exits before reading ProductType.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as WindowInfo_WNAIV658: window plus product type, read once in the constructor.
    ''' </summary>
    Private Class WindowInfo_WNAIV657
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as WindowInfo_WNAIV658; iPType is 0 for a Nothing window.
    ''' </summary>
    Private Class WindowInfo_WNAIV646
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures product type plus the Part Category and Part Number questions from the Parts group,
    ''' with the usual parent fallback.
    ''' </summary>
    Private Class WindowInfo_WNAIV1127
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0
        Public Group1_Parts As WeltaRia.QuestionGroup
        Public Q2_Parts_PartCategoryFreeText As WeltaRia.Question
        Public QV2_Parts_PartCategoryStringValue As String
        Public Q3_Parts_PartNumberFreeText As WeltaRia.Question
        Public QV3_Parts_PartNumberStringValue As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Parts = oWindow.QuestionGroups("Parts")
            If Group1_Parts IsNot Nothing Then
                Q2_Parts_PartCategoryFreeText = Group1_Parts.Questions("Part Category")
                Q3_Parts_PartNumberFreeText = Group1_Parts.Questions("Part Number")
            End If

            ' Parent fallback for each Parts question the window's own Parts group did not
            ' provide.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q2_Parts_PartCategoryFreeText Is Nothing Then oWindow.ParentWindow.FindQuestion("Parts", "Part Category", qg, Q2_Parts_PartCategoryFreeText)
                If Q3_Parts_PartNumberFreeText Is Nothing Then oWindow.ParentWindow.FindQuestion("Parts", "Part Number", qg, Q3_Parts_PartNumberFreeText)
            End If

            ' These two questions are read with CurrentStringValue rather than
            ' CurrentAnswerBackendName, so the QV fields hold the question's current string value
            ' instead of an answer backend name.
            If Q2_Parts_PartCategoryFreeText IsNot Nothing Then QV2_Parts_PartCategoryStringValue = Q2_Parts_PartCategoryFreeText.CurrentStringValue
            If Q3_Parts_PartNumberFreeText IsNot Nothing Then QV3_Parts_PartNumberStringValue = Q3_Parts_PartNumberFreeText.CurrentStringValue
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Records only the window's series ID; WindowInfo_WNAIV1115 and WindowInfo_WNAIV865 are built
    ''' the same way.
    ''' </summary>
    Private Class WindowInfo_WNAIV1117
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' iSeriesID stays 0 when oWindow is Nothing, because the Exit Sub above skips this
            ' read.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Combines series ID, product type, the Operating Panel (Exterior View) answer and the Call
    ''' Width dimension. Its two CFNotSet flags start True while their CF values start False, and
    ''' nothing in this class assigns them.
    ''' </summary>
    Private Class WindowInfo_WNAIV1116
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = 0
        Public CFNotSet_AcI631Cmo As Boolean = True
        Public CF_AcI631Cmo As Boolean
        Public CFNotSet_AcI1038CRen As Boolean = True
        Public CF_AcI1038CRen As Boolean
        Public Group2_UnitType As WeltaRia.QuestionGroup
        Public Q3_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV3_UnitType_OperatingPanelExteriorViewAnswer As String
        Public D1_CallWidthFree As WeltaRia.Dimension
        ''' <summary>
        ''' Stays -1.0 when the window is Nothing or FindDimension leaves D1_CallWidthFree Nothing,
        ''' so -1.0 is what callers see when no dimension was read.
        ''' </summary>
        Public DV1_CallWidthValue As Single = -1.0

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Unit Type group lookup with parent fallback, the same pattern used for the other
            ' window questions.
            Group2_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group2_UnitType IsNot Nothing Then
                Q3_UnitType_OperatingPanelExteriorView = Group2_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q3_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", qg, Q3_UnitType_OperatingPanelExteriorView)
            End If

            If Q3_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV3_UnitType_OperatingPanelExteriorViewAnswer = Q3_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Looks the Call Width dimension up by name on the window; unlike the questions there is
        ''' no explicit parent fallback, and the value is copied only when a dimension object comes
        ''' back.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub

            oWindow.FindDimension("Call Width", D1_CallWidthFree)
            If D1_CallWidthFree IsNot Nothing Then DV1_CallWidthValue = D1_CallWidthFree.Value
        End Sub

        ''' <summary>
        ''' Runs the three Init steps after storing the window; none of them reads a field set by
        ''' another, and each guards on oWindow itself.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV1115
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series ID only, filled the same way as in WindowInfo_WNAIV1117.
    ''' </summary>
    Private Class WindowInfo_WNAIV865
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Product type only, filled the same way as in WindowInfo_WNAIV658.
    ''' </summary>
    Private Class WindowInfo_WNAIV662
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures Sill Type and Weatherstrip from the Frame group and Swing Orientation from the Unit
    ''' Type group, each group resolved in its own own-group-then-parent pass.
    ''' </summary>
    Private Class WindowInfo_WNAIV429
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_SillType As WeltaRia.Question
        Public QV2_Frame_SillTypeAnswer As String
        Public Q3_Frame_Weatherstrip As WeltaRia.Question
        Public QV3_Frame_WeatherstripAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_SwingOrientation As WeltaRia.Question
        Public QV5_UnitType_SwingOrientationAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                Q3_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
            End If

            ' Only the Frame questions still Nothing are looked up on the parent; a window that
            ' has the group and both questions skips both calls.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", qg, Q2_Frame_SillType)
                If Q3_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", qg, Q3_Frame_Weatherstrip)
            End If

            If Q2_Frame_SillType IsNot Nothing Then QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            If Q3_Frame_Weatherstrip IsNot Nothing Then QV3_Frame_WeatherstripAnswer = Q3_Frame_Weatherstrip.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Second pass for the Unit Type group; it declares its own qg, so nothing from the Frame
        ''' lookups carries over.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_SwingOrientation = Group4_UnitType.Questions("Swing Orientation")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", qg, Q5_UnitType_SwingOrientation)
            End If

            If Q5_UnitType_SwingOrientation IsNot Nothing Then QV5_UnitType_SwingOrientationAnswer = Q5_UnitType_SwingOrientation.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The two question passes are independent; running Frame before Unit Type fixes only the
        ''' order of the lookups.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV439
        ''' <summary>
        ''' Holds the window, product type, a long list of CFNotSet_/CF_ Boolean pairs, and the
        ''' Weatherstrip, Mulling Construction Method and Direct Set Sidelite Options questions.
        ''' None of the Boolean fields has an initializer, so all start False, including the
        ''' CFNotSet_ flags, which differs from the classes above where such flags start True.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes
        Public CFNotSet_A11I519Clt As Boolean
        Public CF_A11I519Clt As Boolean
        Public CFNotSet_A11I519Cac As Boolean
        Public CF_A11I519Cac As Boolean
        Public CFNotSet_A11I519Csa As Boolean
        Public CF_A11I519Csa As Boolean
        Public CFNotSet_A11I517C1 As Boolean
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I519Crt As Boolean
        Public CF_A11I519Crt As Boolean
        Public CFNotSet_A11I517C2 As Boolean
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I520Crt As Boolean
        Public CF_A11I520Crt As Boolean
        Public CFNotSet_A11I520Cac As Boolean
        Public CF_A11I520Cac As Boolean
        Public CFNotSet_A11I520Csa As Boolean
        Public CF_A11I520Csa As Boolean
        Public CFNotSet_A11I517C3 As Boolean
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I521Crt As Boolean
        Public CF_A11I521Crt As Boolean
        Public CFNotSet_A11I521Cac As Boolean
        Public CF_A11I521Cac As Boolean
        Public CFNotSet_A11I521Csa As Boolean
        Public CF_A11I521Csa As Boolean
        Public CFNotSet_A11I517C4 As Boolean
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I522Crt As Boolean
        Public CF_A11I522Crt As Boolean
        Public CFNotSet_A11I522Cac As Boolean
        Public CF_A11I522Cac As Boolean
        Public CFNotSet_A11I522Csa As Boolean
        Public CF_A11I522Csa As Boolean
        Public CFNotSet_ICAP28 As Boolean
        Public CF_ICAP28 As Boolean
        Public CFNotSet_A11I519Csl As Boolean
        Public CF_A11I519Csl As Boolean
        Public CFNotSet_A11I520Csl As Boolean
        Public CF_A11I520Csl As Boolean
        Public CFNotSet_A11I521Csl As Boolean
        Public CF_A11I521Csl As Boolean
        Public CFNotSet_A11I522Csl As Boolean
        Public CF_A11I522Csl As Boolean
        Public CFNotSet_A11I547Cac As Boolean
        Public CF_A11I547Cac As Boolean
        Public CFNotSet_A11I547Clt As Boolean
        Public CF_A11I547Clt As Boolean
        Public CFNotSet_A11I547Csa As Boolean
        Public CF_A11I547Csa As Boolean
        Public CFNotSet_A11I547Crt As Boolean
        Public CF_A11I547Crt As Boolean
        Public CFNotSet_A11I548Cac As Boolean
        Public CF_A11I548Cac As Boolean
        Public CFNotSet_A11I548Crt As Boolean
        Public CF_A11I548Crt As Boolean
        Public CFNotSet_A11I548Csa As Boolean
        Public CF_A11I548Csa As Boolean
        Public CFNotSet_A11I549Cac As Boolean
        Public CF_A11I549Cac As Boolean
        Public CFNotSet_A11I549Crt As Boolean
        Public CF_A11I549Crt As Boolean
        Public CFNotSet_A11I549Csa As Boolean
        Public CF_A11I549Csa As Boolean
        Public CFNotSet_A11I550Cac As Boolean
        Public CF_A11I550Cac As Boolean
        Public CFNotSet_A11I550Crt As Boolean
        Public CF_A11I550Crt As Boolean
        Public CFNotSet_A11I550Csa As Boolean
        Public CF_A11I550Csa As Boolean
        Public CFNotSet_A11I519Cfd As Boolean
        Public CF_A11I519Cfd As Boolean
        Public CFNotSet_A11I520Cfd As Boolean
        Public CF_A11I520Cfd As Boolean
        Public CFNotSet_A11I521Cfd As Boolean
        Public CF_A11I521Cfd As Boolean
        Public CFNotSet_A11I522Cfd As Boolean
        Public CF_A11I522Cfd As Boolean
        'Slab 1
        Public CFNotSet_IsSlab1CustomCutWidth As Boolean
        ''' <summary>
        ''' Paired with CFNotSet_IsSlab1CustomCutWidth; both start False like the rest of this
        ''' class's flags.
        ''' </summary>
        Public CF_IsSlab1CustomCutWidth As Boolean
        'Slab 2
        Public CFNotSet_IsSlab2CustomCutWidth As Boolean
        Public CF_IsSlab2CustomCutWidth As Boolean
        'Slab 3
        Public CFNotSet_IsSlab3CustomCutWidth As Boolean
        Public CF_IsSlab3CustomCutWidth As Boolean
        'Slab 4
        Public CFNotSet_IsSlab4CustomCutWidth As Boolean
        Public CF_IsSlab4CustomCutWidth As Boolean
        Public CFNotSet_A11I520Clt As Boolean
        Public CF_A11I520Clt As Boolean
        Public CFNotSet_A11I521Clt As Boolean
        Public CF_A11I521Clt As Boolean
        Public CFNotSet_A11I522Clt As Boolean
        Public CF_A11I522Clt As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_Weatherstrip As WeltaRia.Question
        Public QV2_Frame_WeatherstripAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV4_UnitType_MullingConstructionMethodAnswer As String
        Public Q5_UnitType_DirectSetSideliteOptions As WeltaRia.Question
        Public QV5_UnitType_DirectSetSideliteOptionsAnswer As String

        ''' <summary>
        ''' Reads the product type; iPType keeps its default of 0 when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Weatherstrip lookup from the Frame group with parent fallback; QV2 stays Nothing when
        ''' neither the window nor its parent yields the question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", qg, Q2_Frame_Weatherstrip)
            End If

            If Q2_Frame_Weatherstrip IsNot Nothing Then QV2_Frame_WeatherstripAnswer = Q2_Frame_Weatherstrip.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves both Unit Type questions from the window's own group, then asks the parent for
        ''' whichever is still Nothing, sharing one qg receiver between the two calls.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_MullingConstructionMethod = Group3_UnitType.Questions("Mulling Construction Method")
                Q5_UnitType_DirectSetSideliteOptions = Group3_UnitType.Questions("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q4_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", qg, Q4_UnitType_MullingConstructionMethod)
                If Q5_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", qg, Q5_UnitType_DirectSetSideliteOptions)
            End If

            ' Each answer is read independently, so one question can come from the window and the
            ' other from the parent, and a missing one leaves only its own QV field Nothing.
            If Q4_UnitType_MullingConstructionMethod IsNot Nothing Then QV4_UnitType_MullingConstructionMethodAnswer = Q4_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q5_UnitType_DirectSetSideliteOptions IsNot Nothing Then QV5_UnitType_DirectSetSideliteOptionsAnswer = Q5_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub
    End Class
End Class
