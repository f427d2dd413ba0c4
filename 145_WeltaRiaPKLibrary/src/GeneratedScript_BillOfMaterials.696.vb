' Nested helper classes that each snapshot selected facts about one window or one grille
' application at construction time, so bill-of-materials logic can read plain fields instead of
' repeating lookups. Window snapshots copy scalar data such as product type, series ID or the
' grille pattern's GPI, then resolve named questions. Each question is searched first in the
' window's own question group and then through the parent window, and its current backend answer
' name is cached. Grille application snapshots read questions straight from the application. Every
' constructor stores its source object before running its init steps, and a missing source leaves
' all fields at their defaults.
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Snapshot of a window that keeps only the GPI of its preferred grille pattern; the window
    ''' itself is kept so callers can reach it too.
    ''' </summary>
    Private Class WindowInfo_WNAIV868
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when the window is Nothing or no grille pattern is found, so 0 is what callers
        ''' see for "no pattern".
        ''' </summary>
        Public iGPI As System.Int32
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' A Nothing window is accepted: construction still succeeds and iGPI keeps its default
            ' of 0.
            If oWindow Is Nothing Then Exit Sub
            Dim oPreferredPattern As AGrillePattern
            ' The lookup may return Nothing, which is checked before GPI is read; for example a
            ' pattern with GPI 5 gives iGPI = 5.
            oPreferredPattern = oWindow.GetGrillePatternFromThisOrParent
            If oPreferredPattern IsNot Nothing Then
                iGPI = oPreferredPattern.GPI
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Same shape and behaviour as WindowInfo_WNAIV868: it caches only the preferred grille
    ''' pattern's GPI.
    ''' </summary>
    Private Class WindowInfo_WNAIV869
        Public oWindow As AWindow
        Public iGPI As System.Int32
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Dim oPreferredPattern As AGrillePattern
            oPreferredPattern = oWindow.GetGrillePatternFromThisOrParent
            If oPreferredPattern IsNot Nothing Then
                iGPI = oPreferredPattern.GPI
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Window snapshot for door units with sidelites: caches the product type and the answers to
    ''' glass questions in the "Sidelite Panel" and "Door Panel" groups.
    ''' </summary>
    Private Class WindowInfo_WNAIV874
        Public oWindow As AWindow
        ''' <summary>
        ''' Assigning Nothing gives the enum its default value, which it keeps when the window is
        ''' Nothing.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        ''' <summary>
        ''' Each answer string stays Nothing when its question cannot be found on the window or its
        ''' parent, so callers must allow for Nothing as well as real answer names.
        ''' </summary>
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_DoorGlassFamily As Question
        Public QV4_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q5_DoorPanel_StandardGlazingMethod As Question
        Public QV5_DoorPanel_StandardGlazingMethodAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Copied once here; later changes to the window's product type are not reflected in
            ' this snapshot.
            iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Each init step guards on its own, so the steps work in any order and do nothing for
            ' a Nothing window.
            If oWindow Is Nothing Then Exit Sub
            ' Question group objects
            Group1_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            ' Question objects
            If Group1_SidelitePanel IsNot Nothing Then
                ' Only searched when the window has its own "Sidelite Panel" group; otherwise the
                ' question stays Nothing until the parent fallback below.
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If
            ' Fallback to the parent window is tried only for questions still unresolved, so a
            ' question on the window itself always wins over one on the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Scratch group for FindQuestion; its value is not read afterwards in this method.
                Dim oQG As QuestionGroup = Nothing
                ' The question field itself is handed to FindQuestion as the target of the lookup,
                ' so a hit fills it directly.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", oQG, Q2_SidelitePanel_SideliteGlassFamily)
            End If
            ' Answer objects
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            ' Door-panel questions are resolved separately from sidelite ones; a window may have
            ' one group, both or neither.
            If oWindow Is Nothing Then Exit Sub
            ' Question group objects
            Group3_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            ' Question objects
            If Group3_DoorPanel IsNot Nothing Then
                ' Both door questions come from the same group, so if "Door Panel" is missing both
                ' depend on the parent fallback.
                Q4_DoorPanel_DoorGlassFamily = Group3_DoorPanel.Questions.Item("Door Glass Family")
                Q5_DoorPanel_StandardGlazingMethod = Group3_DoorPanel.Questions.Item("Standard Glazing Method")
            End If
            ' If the window has neither the question nor a parent, the question and its answer
            ' stay Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q4_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQG, Q4_DoorPanel_DoorGlassFamily)
                ' The same oQG variable is reused across lookups and is not reset between them.
                If Q5_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", oQG, Q5_DoorPanel_StandardGlazingMethod)
            End If
            ' Answer objects
            If Q4_DoorPanel_DoorGlassFamily IsNot Nothing Then QV4_DoorPanel_DoorGlassFamilyAnswer = Q4_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            ' Answers are read only after both the local and parent lookups, so an answer from the
            ' parent is cached the same way as a local one.
            If Q5_DoorPanel_StandardGlazingMethod IsNot Nothing Then QV5_DoorPanel_StandardGlazingMethodAnswer = Q5_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Init order: scalar fields, then sidelite questions, then door questions; each step
            ' reads only the window, so none depends on another.
            Me.oWindow = oWindow
            Call InitOtherFields()
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAIV876
        ''' <summary>
        ''' Partial snapshot for sidelite and door glass questions, including a sidelite
        ''' glazing-method question.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteStandardGlazingMethod As Question
        Public QV3_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
        Public Group4_DoorPanel As QuestionGroup
        Public Q5_DoorPanel_DoorGlassFamily As Question
        Public QV5_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q6_DoorPanel_StandardGlazingMethod As Question
        Public QV6_DoorPanel_StandardGlazingMethodAnswer As String
        ''' <summary>
        ''' Copies the window's product type, skipping the copy when the window is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
    End Class
    ''' <summary>
    ''' Window snapshot that caches product type and four glass questions from each of the "Sidelite
    ''' Panel" and "Door Panel" groups: family, glazing type, energetic glass and glass size.
    ''' </summary>
    Private Class WindowInfo_WNAIV875
        Public oWindow As AWindow
        Public iPType As WeltaRia.ProductTypes = Nothing
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteStandardGlazingType As Question
        Public QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer As String
        Public Q4_SidelitePanel_SideliteEnergeticGlass As Question
        Public QV4_SidelitePanel_SideliteEnergeticGlassAnswer As String
        ''' <summary>
        ''' Belongs to the sidelite group even though its number follows the door questions; the
        ''' numbers in field names do not give the lookup order.
        ''' </summary>
        Public Q9_SidelitePanel_SideliteGlassSize As Question
        Public QV9_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Group5_DoorPanel As QuestionGroup
        Public Q6_DoorPanel_DoorGlassFamily As Question
        Public QV6_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q7_DoorPanel_StandardGlazingType As Question
        Public QV7_DoorPanel_StandardGlazingTypeAnswer As String
        Public Q8_DoorPanel_EnergeticGlass As Question
        Public QV8_DoorPanel_EnergeticGlassAnswer As String
        Public Q10_DoorPanel_GlassSize As Question
        Public QV10_DoorPanel_GlassSizeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Exits early for a Nothing window, leaving all sidelite fields unset.
            If oWindow Is Nothing Then Exit Sub
            ' Question group objects
            Group1_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            ' Question objects
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions.Item("Sidelite Glass Family")
                Q3_SidelitePanel_SideliteStandardGlazingType = Group1_SidelitePanel.Questions.Item("Sidelite Standard Glazing Type")
                Q4_SidelitePanel_SideliteEnergeticGlass = Group1_SidelitePanel.Questions.Item("Sidelite Energetic Glass")
                ' All four sidelite questions are read from the same group, so a missing group
                ' leaves all four for the parent fallback.
                Q9_SidelitePanel_SideliteGlassSize = Group1_SidelitePanel.Questions.Item("Sidelite Glass Size")
            End If
            ' Each question is looked up on the parent only if it is still Nothing, so a window
            ' can mix local and inherited questions.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", oQG, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteStandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", oQG, Q3_SidelitePanel_SideliteStandardGlazingType)
                If Q4_SidelitePanel_SideliteEnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Energetic Glass", oQG, Q4_SidelitePanel_SideliteEnergeticGlass)
                ' Example: if the window's "Sidelite Panel" holds only "Sidelite Glass Family",
                ' this line fetches "Sidelite Glass Size" from the parent while the family
                ' question stays local.
                If Q9_SidelitePanel_SideliteGlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", oQG, Q9_SidelitePanel_SideliteGlassSize)
            End If
            ' Answer objects
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            If Q3_SidelitePanel_SideliteStandardGlazingType IsNot Nothing Then QV3_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q3_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
            If Q4_SidelitePanel_SideliteEnergeticGlass IsNot Nothing Then QV4_SidelitePanel_SideliteEnergeticGlassAnswer = Q4_SidelitePanel_SideliteEnergeticGlass.CurrentAnswerBackendName
            ' Every answer is guarded individually, so one unresolved question leaves only its own
            ' answer Nothing.
            If Q9_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV9_SidelitePanel_SideliteGlassSizeAnswer = Q9_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            ' Door-panel resolution mirrors the sidelite step but uses the door question names,
            ' which lack the "Sidelite" prefix.
            If oWindow Is Nothing Then Exit Sub
            ' Question group objects
            Group5_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            ' Question objects
            If Group5_DoorPanel IsNot Nothing Then
                Q6_DoorPanel_DoorGlassFamily = Group5_DoorPanel.Questions.Item("Door Glass Family")
                Q7_DoorPanel_StandardGlazingType = Group5_DoorPanel.Questions.Item("Standard Glazing Type")
                Q8_DoorPanel_EnergeticGlass = Group5_DoorPanel.Questions.Item("Energetic Glass")
                ' The door glass-size question is looked up under "Glass Size", not "Door Glass
                ' Size".
                Q10_DoorPanel_GlassSize = Group5_DoorPanel.Questions.Item("Glass Size")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q6_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQG, Q6_DoorPanel_DoorGlassFamily)
                If Q7_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", oQG, Q7_DoorPanel_StandardGlazingType)
                If Q8_DoorPanel_EnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", oQG, Q8_DoorPanel_EnergeticGlass)
                ' Group and question names must match the parent's names exactly, since they are
                ' passed to FindQuestion unchanged.
                If Q10_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", oQG, Q10_DoorPanel_GlassSize)
            End If
            ' Answer objects
            If Q6_DoorPanel_DoorGlassFamily IsNot Nothing Then QV6_DoorPanel_DoorGlassFamilyAnswer = Q6_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Q7_DoorPanel_StandardGlazingType IsNot Nothing Then QV7_DoorPanel_StandardGlazingTypeAnswer = Q7_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            If Q8_DoorPanel_EnergeticGlass IsNot Nothing Then QV8_DoorPanel_EnergeticGlassAnswer = Q8_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            ' After this step, each of the eight answer fields holds either a backend answer name
            ' or Nothing.
            If Q10_DoorPanel_GlassSize IsNot Nothing Then QV10_DoorPanel_GlassSizeAnswer = Q10_DoorPanel_GlassSize.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window is stored before the init steps so each can check it for Nothing.
            Me.oWindow = oWindow
            Call InitOtherFields()
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Window snapshot for a garden-door unit: caches the preferred grille pattern's GPI and the
    ''' "Door Model" answer from the "Garden" group.
    ''' </summary>
    Private Class WindowInfo_WNAIV1044
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when no grille pattern is found for the window.
        ''' </summary>
        Public iGPI As System.Int32
        Public Group1_Garden As QuestionGroup
        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Dim oPreferredPattern As AGrillePattern
            ' The pattern may be Nothing, so GPI is read only after the check below.
            oPreferredPattern = oWindow.GetGrillePatternFromThisOrParent
            If oPreferredPattern IsNot Nothing Then
                iGPI = oPreferredPattern.GPI
            End If
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Runs after InitOtherFields, but neither depends on the other's results.
            If oWindow Is Nothing Then Exit Sub
            ' Question group objects
            Group1_Garden = oWindow.QuestionGroups.Item("Garden")
            ' Question objects
            If Group1_Garden IsNot Nothing Then
                ' Looked up only when the window has a "Garden" group; otherwise the parent
                ' fallback is tried.
                Q2_Garden_DoorModel = Group1_Garden.Questions.Item("Door Model")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                ' Without a local question and without a parent window, the door model answer
                ' stays Nothing.
                If Q2_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", oQG, Q2_Garden_DoorModel)
            End If
            ' Answer objects
            If Q2_Garden_DoorModel IsNot Nothing Then QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Store the window first; both init steps exit early when it is Nothing.
            Me.oWindow = oWindow
            Call InitOtherFields()
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot of a grille application that caches five questions about grille colour and
    ''' painting, including exterior paint colour, and their current backend answers.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV253
        Public ga As AGrilleApp
        Public Q1_ga_GrilleColor As Question
        Public QV1_ga_GrilleColorAnswer As String
        Public Q4_ga_Paintedgrillconfiguration As Question
        Public QV4_ga_PaintedgrillconfigurationAnswer As String
        Public Q5_ga_PaintedColor As Question
        Public QV5_ga_PaintedColorAnswer As String
        Public Q6_ga_PaintGrilles As Question
        Public QV6_ga_PaintGrillesAnswer As String
        Public Q7_ga_ExteriorPaintColor As Question
        Public QV7_ga_ExteriorPaintColorAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' A Nothing grille application leaves all questions and answers as Nothing.
            If ga Is Nothing Then Exit Sub
            ' Question objects
            Q1_ga_GrilleColor = ga.Questions("Grille Color")
            Q4_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
            Q5_ga_PaintedColor = ga.Questions("Painted Color")
            Q6_ga_PaintGrilles = ga.Questions("Paint Grilles")
            ' Questions are read directly from the application by name, with no question group and
            ' no parent fallback.
            Q7_ga_ExteriorPaintColor = ga.Questions("Exterior Paint Color")
            ' Answer objects
            If Q1_ga_GrilleColor IsNot Nothing Then QV1_ga_GrilleColorAnswer = Q1_ga_GrilleColor.CurrentAnswerBackendName
            If Q4_ga_Paintedgrillconfiguration IsNot Nothing Then QV4_ga_PaintedgrillconfigurationAnswer = Q4_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
            If Q5_ga_PaintedColor IsNot Nothing Then QV5_ga_PaintedColorAnswer = Q5_ga_PaintedColor.CurrentAnswerBackendName
            If Q6_ga_PaintGrilles IsNot Nothing Then QV6_ga_PaintGrillesAnswer = Q6_ga_PaintGrilles.CurrentAnswerBackendName
            ' Each answer is read only when its question was found, so one missing question does
            ' not block the others.
            If Q7_ga_ExteriorPaintColor IsNot Nothing Then QV7_ga_ExteriorPaintColorAnswer = Q7_ga_ExteriorPaintColor.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            ' The application must be stored before InitQuestions1, which reads and guards on it.
            Me.ga = ga
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Same as GrilleAppInfo_WNAIV253 except that the fifth question is interior paint colour
    ''' instead of exterior paint colour.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV252
        Public ga As AGrilleApp
        Public Q1_ga_GrilleColor As Question
        Public QV1_ga_GrilleColorAnswer As String
        Public Q4_ga_Paintedgrillconfiguration As Question
        Public QV4_ga_PaintedgrillconfigurationAnswer As String
        Public Q5_ga_PaintedColor As Question
        Public QV5_ga_PaintedColorAnswer As String
        Public Q6_ga_PaintGrilles As Question
        Public QV6_ga_PaintGrillesAnswer As String
        Public Q7_ga_InteriorPaintColor As Question
        Public QV7_ga_InteriorPaintColorAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If ga Is Nothing Then Exit Sub
            ' Question objects
            Q1_ga_GrilleColor = ga.Questions("Grille Color")
            Q4_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
            Q5_ga_PaintedColor = ga.Questions("Painted Color")
            Q6_ga_PaintGrilles = ga.Questions("Paint Grilles")
            ' The only lookup that differs from GrilleAppInfo_WNAIV253; the other four question
            ' names are the same.
            Q7_ga_InteriorPaintColor = ga.Questions("Interior Paint Color")
            ' Answer objects
            If Q1_ga_GrilleColor IsNot Nothing Then QV1_ga_GrilleColorAnswer = Q1_ga_GrilleColor.CurrentAnswerBackendName
            If Q4_ga_Paintedgrillconfiguration IsNot Nothing Then QV4_ga_PaintedgrillconfigurationAnswer = Q4_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
            If Q5_ga_PaintedColor IsNot Nothing Then QV5_ga_PaintedColorAnswer = Q5_ga_PaintedColor.CurrentAnswerBackendName
            If Q6_ga_PaintGrilles IsNot Nothing Then QV6_ga_PaintGrillesAnswer = Q6_ga_PaintGrilles.CurrentAnswerBackendName
            If Q7_ga_InteriorPaintColor IsNot Nothing Then QV7_ga_InteriorPaintColorAnswer = Q7_ga_InteriorPaintColor.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Window snapshot that caches the series ID, the "Commodity Door" answer from "Unit Type" and
    ''' the "Glazing Method" answer from "Glass", plus a pair of flags about the assembly name.
    ''' </summary>
    Private Class WindowInfo_WNAIV252
        Public oWindow As AWindow
        Public iSeriesID As System.Int32
        ''' <summary>
        ''' Starts True while its companion below starts False; neither is assigned inside this
        ''' class.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        ''' <summary>
        ''' Defaults to False and is never assigned inside this class, so it holds a meaningful
        ''' value only after outside code sets it.
        ''' </summary>
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group2_UnitType As QuestionGroup
        Public Q3_UnitType_CommodityDoor As Question
        Public QV3_UnitType_CommodityDoorAnswer As String
        Public Group8_Glass As QuestionGroup
        Public Q9_Glass_GlazingMethod As Question
        Public QV9_Glass_GlazingMethodAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Copied once; a Nothing window leaves the series ID at 0.
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' Question group objects
            Group2_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            ' Question objects
            If Group2_UnitType IsNot Nothing Then
                Q3_UnitType_CommodityDoor = Group2_UnitType.Questions.Item("Commodity Door")
            End If
            ' Parent lookup only when the window has a parent; a window with no "Unit Type" group
            ' and no parent leaves the commodity door answer Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q3_UnitType_CommodityDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", oQG, Q3_UnitType_CommodityDoor)
            End If
            ' Answer objects
            If Q3_UnitType_CommodityDoor IsNot Nothing Then QV3_UnitType_CommodityDoorAnswer = Q3_UnitType_CommodityDoor.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            ' Resolves the glazing method from the "Glass" group, on its own, after the unit type
            ' question.
            If oWindow Is Nothing Then Exit Sub
            ' Question group objects
            Group8_Glass = oWindow.QuestionGroups.Item("Glass")
            ' Question objects
            If Group8_Glass IsNot Nothing Then
                Q9_Glass_GlazingMethod = Group8_Glass.Questions.Item("Glazing Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                ' Falls back to the parent's "Glass" group only when the window lacks the
                ' question.
                If Q9_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oQG, Q9_Glass_GlazingMethod)
            End If
            ' Answer objects
            If Q9_Glass_GlazingMethod IsNot Nothing Then QV9_Glass_GlazingMethodAnswer = Q9_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Init order: series ID, unit type question, glass question; all three guard on the
            ' window being set.
            Call InitOtherFields()
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Window snapshot holding the series ID, the assembly-name flag pair and the "Glazing Method"
    ''' answer from the "Glass" group.
    ''' </summary>
    Private Class WindowInfo_WNAIV254
        Public oWindow As AWindow
        Public iSeriesID As System.Int32
        ''' <summary>
        ''' Same flag pair as in WindowInfo_WNAIV252: starts True, companion starts False, and
        ''' neither is changed here.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Series ID stays 0 for a Nothing window.
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' Question group objects
            Group1_Glass = oWindow.QuestionGroups.Item("Glass")
            ' Question objects
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions.Item("Glazing Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                ' Fallback to the parent's "Glass" group when the window's own group or question
                ' is missing.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oQG, Q2_Glass_GlazingMethod)
            End If
            ' Answer objects
            If Q2_Glass_GlazingMethod IsNot Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window is stored before the init steps so each can check it for Nothing.
            Me.oWindow = oWindow
            Call InitOtherFields()
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Combines WindowInfo_WNAIV254's fields with the preferred grille pattern's GPI.
    ''' </summary>
    Private Class WindowInfo_WNAIV255
        Public oWindow As AWindow
        Public iSeriesID As System.Int32
        ''' <summary>
        ''' Stays 0 when no pattern is found, independently of whether the series ID was read.
        ''' </summary>
        Public iGPI As System.Int32
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' The series ID is read before the pattern lookup, so it is set even when no pattern
            ' exists.
            iSeriesID = oWindow.SeriesID
            Dim oPreferredPattern As AGrillePattern
            ' A Nothing result leaves iGPI at 0; a pattern with GPI 3, for example, gives iGPI =
            ' 3.
            oPreferredPattern = oWindow.GetGrillePatternFromThisOrParent
            If oPreferredPattern IsNot Nothing Then
                iGPI = oPreferredPattern.GPI
            End If
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' Question group objects
            Group1_Glass = oWindow.QuestionGroups.Item("Glass")
            ' Question objects
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions.Item("Glazing Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oQG, Q2_Glass_GlazingMethod)
            End If
            ' Answer objects
            If Q2_Glass_GlazingMethod IsNot Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Store the window first, then fill the scalars, then the glazing-method question.
            Me.oWindow = oWindow
            Call InitOtherFields()
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot of a grille application that caches only the "Spacer Bar Included" question and its
    ''' backend answer.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV1124
        Public ga As AGrilleApp
        Public Q1_ga_SpacerBarIncluded As Question
        Public QV1_ga_SpacerBarIncludedAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' With no application, the question and its answer stay Nothing.
            If ga Is Nothing Then Exit Sub
            ' Question objects
            Q1_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            ' Answer objects
            If Q1_ga_SpacerBarIncluded IsNot Nothing Then QV1_ga_SpacerBarIncludedAnswer = Q1_ga_SpacerBarIncluded.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            ' Assign the application before reading its question.
            Me.ga = ga
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot of a grille application that keeps only its GAI value.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV1044
        Public ga As AGrilleApp
        ''' <summary>
        ''' Stays 0 when the grille application is Nothing.
        ''' </summary>
        Public iGAI As System.Int32
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            ' Copied once at construction; later changes to the application's GAI are not
            ' reflected here.
            iGAI = ga.GAI
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            ' The application must be stored first, because InitOtherFields exits when it is
            ' Nothing.
            Call InitOtherFields()
        End Sub
    End Class
End Class
