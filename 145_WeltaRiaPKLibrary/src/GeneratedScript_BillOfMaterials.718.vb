' Snapshots the questions and dimensions of one window or one grille app, caching both the
' question objects and their current backend answer names as strings. Each constructor here stores
' the AWindow or AGrilleApp it is given and then runs its Init methods in a fixed order: other
' cached values such as product type or series id first, then question groups, then dimensions.
' Window question lookups first search the window's own named group. Then, for any question still
' Nothing, they call ParentWindow.FindQuestion with the same group and question names. Answer
' strings are read once at construction, so a later change to an answer is only picked up by
' building a new instance.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials



#Region "Window Scope Settings Info Classes - Part 746"

#Region "Windows and Grilles Applications Nested Classes"

    Partial Private Class WindowInfo_WNAIV755

#Region "Init Question Fields"

        ''' <summary>
        ''' Resolves the eight Glass questions for this window and caches their backend answer
        ''' names; the direct group lookup wins, and the parent-window search only fills questions
        ''' the window itself did not yield.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            Group1_Glass = oWindow.QuestionGroups.Item("Glass")
            ' When the window has no Glass group, the question fields are not touched here and all
            ' eight go to the parent-window search, provided a parent exists.
            If Not Group1_Glass Is Nothing Then
                'Find the first occurring question by question name
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                ' Example: if the Glass group holds only Glazing Method, Q2 is set from it and the
                ' other seven come back Nothing, so each of those seven is then sought under Glass
                ' on the parent window.
                Q6_Glass_DMAGlassVintage = Group1_Glass.Questions("DMA Glass Vintage")
                Q7_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
                Q8_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
                Q9_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                Q12_Glass_ExteriorPanelGlassPurchasing = Group1_Glass.Questions("Exterior Panel Glass Purchasing")
                Q13_Glass_InteriorPanelGlassPurchasing = Group1_Glass.Questions("Interior Panel Glass Purchasing")
                Q15_Glass_GlassPurchasing = Group1_Glass.Questions("Glass Purchasing")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                ' One QuestionGroup local, starting as Nothing, is handed to every FindQuestion
                ' call in this block; the group and question names passed are the same strings
                ' used in the direct lookup above, so renaming one without the other splits the
                ' two searches.
                Dim oQGroup3271 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                ' Each fallback has its own Nothing test, so a question already found on the
                ' window is never replaced by the parent's; the question field goes in as the last
                ' argument and is the same field read when answers are set.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oQGroup3271, Q2_Glass_GlazingMethod)
                If Q6_Glass_DMAGlassVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "DMA Glass Vintage", oQGroup3271, Q6_Glass_DMAGlassVintage)
                If Q7_Glass_ExteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", oQGroup3271, Q7_Glass_ExteriorPanelGlassType)
                If Q8_Glass_InteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", oQGroup3271, Q8_Glass_InteriorPanelGlassType)
                If Q9_Glass_GlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oQGroup3271, Q9_Glass_GlassType)
                If Q12_Glass_ExteriorPanelGlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Purchasing", oQGroup3271, Q12_Glass_ExteriorPanelGlassPurchasing)
                If Q13_Glass_InteriorPanelGlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Purchasing", oQGroup3271, Q13_Glass_InteriorPanelGlassPurchasing)
                If Q15_Glass_GlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Purchasing", oQGroup3271, Q15_Glass_GlassPurchasing)
            End If

            'Set the answer fields
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            ' An answer field is written only when its question was found; otherwise it keeps its
            ' prior value rather than being cleared.
            If Not Q6_Glass_DMAGlassVintage Is Nothing Then QV6_Glass_DMAGlassVintageAnswer = Q6_Glass_DMAGlassVintage.CurrentAnswerBackendName
            If Not Q7_Glass_ExteriorPanelGlassType Is Nothing Then QV7_Glass_ExteriorPanelGlassTypeAnswer = Q7_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            If Not Q8_Glass_InteriorPanelGlassType Is Nothing Then QV8_Glass_InteriorPanelGlassTypeAnswer = Q8_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            If Not Q9_Glass_GlassType Is Nothing Then QV9_Glass_GlassTypeAnswer = Q9_Glass_GlassType.CurrentAnswerBackendName
            If Not Q12_Glass_ExteriorPanelGlassPurchasing Is Nothing Then QV12_Glass_ExteriorPanelGlassPurchasingAnswer = Q12_Glass_ExteriorPanelGlassPurchasing.CurrentAnswerBackendName
            If Not Q13_Glass_InteriorPanelGlassPurchasing Is Nothing Then QV13_Glass_InteriorPanelGlassPurchasingAnswer = Q13_Glass_InteriorPanelGlassPurchasing.CurrentAnswerBackendName
            If Not Q15_Glass_GlassPurchasing Is Nothing Then QV15_Glass_GlassPurchasingAnswer = Q15_Glass_GlassPurchasing.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Same two-stage lookup as InitQuestions1, for the two questions in the Unit Type group;
        ''' Group4_UnitType is assigned the window's group even when neither question is in it.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                'Find the first occurring question by question name
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
                ' The question name has two spaces before the parenthesis; this lookup and the
                ' fallback below pass that exact text, so both must change together.
                Q14_UnitType_ShowAdditionalOptionsInternalOnly = Group4_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                ' A separate local from InitQuestions1, so the Glass search leaves nothing behind
                ' in this Unit Type search.
                Dim oQGroup3311 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                ' Group and question name are both Unit Type here; the first argument picks the
                ' group, the second the question inside it.
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroup3311, Q5_UnitType_UnitType)
                If Q14_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oQGroup3311, Q14_UnitType_ShowAdditionalOptionsInternalOnly)
            End If

            'Set the answer fields
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            If Not Q14_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then QV14_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q14_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName

        End Sub

#End Region

#Region "Init Dimension Fields"

        ''' <summary>
        ''' Caches the Call Width and Call Height dimensions and their backend answer names; unlike
        ''' the question methods there is no ParentWindow fallback, so a dimension not found on this
        ''' window stays unresolved.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub

            ' The dimension field is passed as FindDimension's second argument and tested right
            ' after, so it is the field the answer step relies on.
            oWindow.FindDimension("Call Width", D10_CallWidth)
            If Not D10_CallWidth Is Nothing Then DV10_CallWidthAnswer = D10_CallWidth.CurrentAnswerBackendName
            ' Each dimension's answer is read right after its own lookup, so a failed Call Width
            ' lookup does not stop Call Height from being resolved.
            oWindow.FindDimension("Call Height", D11_CallHeight)
            If Not D11_CallHeight Is Nothing Then DV11_CallHeightAnswer = D11_CallHeight.CurrentAnswerBackendName
        End Sub

#End Region

        ''' <summary>
        ''' Builds the info for one window: the CFNotSet flags are raised first, then the window is
        ''' stored and the Init methods run in order.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' All eighteen CFNotSet flags are set True before any lookup, so they are raised even
            ' when the window is Nothing and every Init method exits early.
            CFNotSet_IsPartInTrackPoint754 = True
            CFNotSet_DoesAssemblyNameContainExteriorRow = True
            CFNotSet_DoesAssemblyNameContainInteriorRow = True
            CFNotSet_IsInstLength79910 = True
            CFNotSet_ISINSTEND79923 = True
            CFNotSet_IsInstLength79913 = True
            CFNotSet_IsInstLength79810 = True
            CFNotSet_ISINSTEND79823 = True
            CFNotSet_IsInstLength79813 = True
            CFNotSet_ISINSTEND798Di89 = True
            CFNotSet_ISINSTEND798366 = True
            CFNotSet_ISINSTEND799366 = True
            CFNotSet_ISINSTEND800366 = True
            CFNotSet_IsInstLength80013 = True
            CFNotSet_IsInstLength80010 = True
            CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing = True
            CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing = True
            CFNotSet_isQuestVisibleGlassGlassPurchasing = True
            ' Must come before the Init calls: InitQuestions1, InitQuestions2 and InitDimensions
            ' each exit at once when oWindow is Nothing, which would leave every question,
            ' dimension and answer field unset.
            Me.oWindow = oWindow
            InitOtherFields()
            ' The question methods write disjoint fields and each re-checks oWindow itself, so
            ' their order among themselves does not change the results.
            InitQuestions1()
            InitQuestions2()
            InitDimensions()
        End Sub

    End Class

    ''' <summary>
    ''' Holds one grille app, its GAI value and the Spacer Bar Included question with its backend
    ''' answer, all captured at construction.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV755

        Public ga As WeltaRia.AGrilleApp
        ''' <summary>
        ''' Copied from ga.GAI once in InitOtherFields; it stays 0 when ga is Nothing, and a later
        ''' change to the grille app is not seen here.
        ''' </summary>
        Public iGAI As Integer

        'Question(s)
        Public Q3_ga_SpacerBarIncluded As Question
        ''' <summary>
        ''' Backend answer name read at construction; Nothing when the question was not found or ga
        ''' is Nothing.
        ''' </summary>
        Public QV3_ga_SpacerBarIncludedAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

#Region "Init Question Fields"

        ''' <summary>
        ''' Looks the question up directly in the grille app's Questions, with no group and no
        ''' parent fallback, so a missing question leaves both Q3 and its answer Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()

            If ga Is Nothing Then Exit Sub
            'Find the first occurring question by question name
            Q3_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            ' The answer is read only after a non-Nothing lookup, so no member is called on
            ' Nothing.
            If Not Q3_ga_SpacerBarIncluded Is Nothing Then QV3_ga_SpacerBarIncludedAnswer = Q3_ga_SpacerBarIncluded.CurrentAnswerBackendName

        End Sub

#End Region

        ''' <summary>
        ''' Stores the grille app first because both Init methods test ga before reading from it.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

#End Region

#Region "Windows and Mulied Nested Classes"

    ''' <summary>
    ''' Per-window snapshot of product type, two CF flag pairs and four questions spread over the
    ''' Base Color, Unit Type and Color / Finish groups.
    ''' </summary>
    Private Class WindowInfo_WNAIV938

        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Holds the enum's default until InitOtherFields copies the window's ProductType, and
        ''' keeps that default when oWindow is Nothing.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing

        're-execute CF Test?
        Public CFNotSet_AcI821Cfx As Boolean = True
        ''' <summary>
        ''' Each CFNotSet flag starts True while its CF_ partner starts False; the constructor
        ''' leaves both as initialized.
        ''' </summary>
        Public CF_AcI821Cfx As Boolean
        Public CFNotSet_AcI631Cmo As Boolean = True
        Public CF_AcI631Cmo As Boolean

        'Question(s)
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q7_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV7_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group5_ColorFinish As QuestionGroup
        Public Q6_ColorFinish_PaintBellevueMobileSashExterior As Question
        Public QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

#Region "Init Question Fields"

        ''' <summary>
        ''' Two Base Color questions: the window's own group first, then the parent window for
        ''' whichever is still Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            ' The group is stored even when it lacks both questions; when it is Nothing, both
            ' questions fall through to the parent search.
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                'Find the first occurring question by question name
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q7_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                ' Shared by both Base Color fallback calls below and reset to Nothing on every run
                ' of this method.
                Dim oQGroup3631 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                ' Group and question name are both Base Color; the first argument chooses the
                ' group, the second the question within it.
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQGroup3631, Q2_BaseColor_BaseColor)
                If Q7_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oQGroup3631, Q7_BaseColor_ExteriorAluminumBaseColor)
            End If

            'Set the answer fields
            If Not Q2_BaseColor_BaseColor Is Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            ' The two Base Color answers are set independently, so one can be filled while the
            ' other stays Nothing.
            If Not Q7_BaseColor_ExteriorAluminumBaseColor Is Nothing Then QV7_BaseColor_ExteriorAluminumBaseColorAnswer = Q7_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Single-question form of the same lookup, for Operating Panel (Exterior View) in the Unit
        ''' Type group.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            ' WindowInfo_WNAIV755 reads the same Unit Type group name, but each class keeps its
            ' own group reference.
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                'Find the first occurring question by question name
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroup4361 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                ' The parentheses are part of the question name and must match the direct lookup
                ' above exactly.
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQGroup4361, Q4_UnitType_OperatingPanelExteriorView)
            End If

            'Set the answer fields
            If Not Q4_UnitType_OperatingPanelExteriorView Is Nothing Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Reads the sash exterior paint question from the Color / Finish group, falling back to
        ''' the parent window as the other question methods do.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions3()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            ' The group name includes the spaces around the slash and is passed unchanged to both
            ' lookups.
            Group5_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Not Group5_ColorFinish Is Nothing Then
                'Find the first occurring question by question name
                Q6_ColorFinish_PaintBellevueMobileSashExterior = Group5_ColorFinish.Questions("Paint Bellevue Mobile Sash Exterior")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroup4463 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                If Q6_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Bellevue Mobile Sash Exterior", oQGroup4463, Q6_ColorFinish_PaintBellevueMobileSashExterior)
            End If

            'Set the answer fields
            If Not Q6_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Q6_ColorFinish_PaintBellevueMobileSashExterior.CurrentAnswerBackendName

        End Sub

#End Region

        ''' <summary>
        ''' Stores the window, then fills product type before the three question methods; none of
        ''' those methods reads iPType, so their order among themselves does not affect the results.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub

    End Class

    ''' <summary>
    ''' Same fields, lookups and constructor order as WindowInfo_WNAIV938; a change to the questions
    ''' read by one does not carry over to the other.
    ''' </summary>
    Private Class WindowInfo_WNAIV939

        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = Nothing

        're-execute CF Test?
        Public CFNotSet_AcI821Cfx As Boolean = True
        ''' <summary>
        ''' Same CF pairing as in WindowInfo_WNAIV938: CFNotSet starts True, CF_ starts False.
        ''' </summary>
        Public CF_AcI821Cfx As Boolean
        Public CFNotSet_AcI631Cmo As Boolean = True
        Public CF_AcI631Cmo As Boolean

        'Question(s)
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q7_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV7_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group5_ColorFinish As QuestionGroup
        Public Q6_ColorFinish_PaintBellevueMobileSashExterior As Question
        Public QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer As String

        ''' <summary>
        ''' Leaves iPType at its default when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

#Region "Init Question Fields"

        ''' <summary>
        ''' Base Color lookup identical to WindowInfo_WNAIV938.InitQuestions1, including the group
        ''' and question names.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                'Find the first occurring question by question name
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q7_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroup3631 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                ' Fallback runs only for questions the window's own Base Color group did not
                ' supply.
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQGroup3631, Q2_BaseColor_BaseColor)
                If Q7_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oQGroup3631, Q7_BaseColor_ExteriorAluminumBaseColor)
            End If

            'Set the answer fields
            If Not Q2_BaseColor_BaseColor Is Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If Not Q7_BaseColor_ExteriorAluminumBaseColor Is Nothing Then QV7_BaseColor_ExteriorAluminumBaseColorAnswer = Q7_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Operating Panel (Exterior View) from the Unit Type group, with the parent-window
        ''' fallback.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                'Find the first occurring question by question name
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroup4361 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQGroup4361, Q4_UnitType_OperatingPanelExteriorView)
            End If

            'Set the answer fields
            If Not Q4_UnitType_OperatingPanelExteriorView Is Nothing Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions3()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            Group5_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Not Group5_ColorFinish Is Nothing Then
                'Find the first occurring question by question name
                Q6_ColorFinish_PaintBellevueMobileSashExterior = Group5_ColorFinish.Questions("Paint Bellevue Mobile Sash Exterior")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroup4463 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                ' Runs only if the window's own Color / Finish group did not yield the question.
                If Q6_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Bellevue Mobile Sash Exterior", oQGroup4463, Q6_ColorFinish_PaintBellevueMobileSashExterior)
            End If

            'Set the answer fields
            If Not Q6_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Q6_ColorFinish_PaintBellevueMobileSashExterior.CurrentAnswerBackendName

        End Sub

#End Region

        ''' <summary>
        ''' Stores the window before the Init calls, each of which exits when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub

    End Class

#End Region

#Region "Windows All Nested Classes"

    ''' <summary>
    ''' Carries only the window and its series id; there are no question fields to resolve.
    ''' </summary>
    Private Class WindowInfo_WNAIV758

        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Copied once from oWindow.SeriesID; stays 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

#End Region

#Region "Windows and Halo Nested Classes"

    ''' <summary>
    ''' Resolves the single Anodized Sill Extension question from the Frame group.
    ''' </summary>
    Private Class WindowInfo_WNAIV922

        Public oWindow As WeltaRia.AWindow

        'Question(s)
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_AnodizedSillExtension As Question
        Public QV2_Frame_AnodizedSillExtensionAnswer As String

#Region "Init Question Fields"

        ''' <summary>
        ''' Window's own Frame group first, then the parent window if the question is still Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                'Find the first occurring question by question name
                Q2_Frame_AnodizedSillExtension = Group1_Frame.Questions("Anodized Sill Extension")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroup3191 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                ' Same group and question text as the Anodized Sill Extension lookup in
                ' WindowInfo_WNAIV796, so both classes resolve it the same way for a given window.
                If Q2_Frame_AnodizedSillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", oQGroup3191, Q2_Frame_AnodizedSillExtension)
            End If

            'Set the answer fields
            If Not Q2_Frame_AnodizedSillExtension Is Nothing Then QV2_Frame_AnodizedSillExtensionAnswer = Q2_Frame_AnodizedSillExtension.CurrentAnswerBackendName

        End Sub

#End Region

        ''' <summary>
        ''' Runs only the question lookup; this class caches no other values.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Resolves three Frame questions: Brickmould Installation, Brickmould or Nail Fin, and
    ''' Anodized Sill Extension.
    ''' </summary>
    Private Class WindowInfo_WNAIV796

        Public oWindow As WeltaRia.AWindow

        'Question(s)
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldInstallation As Question
        Public QV2_Frame_BrickmouldInstallationAnswer As String
        Public Q3_Frame_BrickmouldorNailFin As Question
        Public QV3_Frame_BrickmouldorNailFinAnswer As String
        Public Q4_Frame_AnodizedSillExtension As Question
        Public QV4_Frame_AnodizedSillExtensionAnswer As String

#Region "Init Question Fields"

        ''' <summary>
        ''' Example: if the window's Frame group holds Brickmould Installation but not the other
        ''' two, Q2 comes from the window and, when a parent exists, Q3 and Q4 are sought under
        ''' Frame there.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                'Find the first occurring question by question name
                Q2_Frame_BrickmouldInstallation = Group1_Frame.Questions("Brickmould Installation")
                Q3_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
                Q4_Frame_AnodizedSillExtension = Group1_Frame.Questions("Anodized Sill Extension")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroup3191 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                ' All three fallbacks share one group local and each is skipped when the direct
                ' lookup already found its question.
                If Q2_Frame_BrickmouldInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", oQGroup3191, Q2_Frame_BrickmouldInstallation)
                If Q3_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oQGroup3191, Q3_Frame_BrickmouldorNailFin)
                If Q4_Frame_AnodizedSillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", oQGroup3191, Q4_Frame_AnodizedSillExtension)
            End If

            'Set the answer fields
            If Not Q2_Frame_BrickmouldInstallation Is Nothing Then QV2_Frame_BrickmouldInstallationAnswer = Q2_Frame_BrickmouldInstallation.CurrentAnswerBackendName
            If Not Q3_Frame_BrickmouldorNailFin Is Nothing Then QV3_Frame_BrickmouldorNailFinAnswer = Q3_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            ' Each answer is set on its own, so an unresolved question leaves only its own answer
            ' Nothing.
            If Not Q4_Frame_AnodizedSillExtension Is Nothing Then QV4_Frame_AnodizedSillExtensionAnswer = Q4_Frame_AnodizedSillExtension.CurrentAnswerBackendName

        End Sub

#End Region

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Holds the Keyed Option question from the Hardware group and its backend answer.
    ''' </summary>
    Private Class WindowInfo_WNAIV793

        Public oWindow As WeltaRia.AWindow

        'Question(s)
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_KeyedOption As Question
        Public QV2_Hardware_KeyedOptionAnswer As String

#Region "Init Question Fields"

        <JitInPKCaching()>
        Private Sub InitQuestions1()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                'Find the first occurring question by question name
                Q2_Hardware_KeyedOption = Group1_Hardware.Questions("Keyed Option")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroup3091 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                ' A window without a Hardware group still resolves Keyed Option when its parent
                ' window has it.
                If Q2_Hardware_KeyedOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", oQGroup3091, Q2_Hardware_KeyedOption)
            End If

            'Set the answer fields
            If Not Q2_Hardware_KeyedOption Is Nothing Then QV2_Hardware_KeyedOptionAnswer = Q2_Hardware_KeyedOption.CurrentAnswerBackendName

        End Sub

#End Region

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Same shape as WindowInfo_WNAIV793, but for the Footlock question in the Hardware group.
    ''' </summary>
    Private Class WindowInfo_WNAIV790

        Public oWindow As WeltaRia.AWindow

        'Question(s)
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_Footlock As Question
        Public QV2_Hardware_FootlockAnswer As String

#Region "Init Question Fields"

        <JitInPKCaching()>
        Private Sub InitQuestions1()

            'Find the first occurring group by group name
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                'Find the first occurring question by question name
                Q2_Hardware_Footlock = Group1_Hardware.Questions("Footlock")
            End If

            'OK now fallback to also checking the window area
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQGroup3091 As QuestionGroup = Nothing

#Enable Warning BC42016, BC42016
                ' Searched on the parent only when the window's Hardware group is absent or gave
                ' back Nothing for Footlock.
                If Q2_Hardware_Footlock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", oQGroup3091, Q2_Hardware_Footlock)
            End If

            'Set the answer fields
            If Not Q2_Hardware_Footlock Is Nothing Then QV2_Hardware_FootlockAnswer = Q2_Hardware_Footlock.CurrentAnswerBackendName

        End Sub

#End Region

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    Partial Private Class WindowInfo_WNAIV795

        ''' <summary>
        ''' Holds the window, its series id and five Frame questions, each paired with a string
        ''' field for its backend answer.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        'Question(s)
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorJambExtensionApplicationMethod As Question
        Public QV2_Frame_InteriorJambExtensionApplicationMethodAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        Public Q4_Frame_JambWidth As Question
        Public QV4_Frame_JambWidthAnswer As String
        Public Q5_Frame_LumaExteriorFrameExtension As Question
        Public QV5_Frame_LumaExteriorFrameExtensionAnswer As String
        Public Q6_Frame_LumaExtensionMaterial As Question
        Public QV6_Frame_LumaExtensionMaterialAnswer As String

        ''' <summary>
        ''' Copies SeriesID only when a window is present; otherwise iSeriesID keeps its default of
        ''' 0.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

    End Class

#End Region

#End Region

End Class
