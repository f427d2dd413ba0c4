Imports WeltaRia.Interface
Imports WeltaRia.Core
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Snapshot of one window's Hardware questions and their answers, taken once in the
    ''' constructor. Later changes to the window's answers are not reflected here.
    ''' </summary>
    Private Class WindowInfo_WNAIV220
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts True while CF_AcI621Cac holds its default False. No method in this class
        ''' changes either field.
        ''' </summary>
        Public CFNotSet_AcI621Cac As Boolean = True
        Public CF_AcI621Cac As Boolean
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_BoreRequirements As WeltaRia.Question
        Public QV2_Hardware_BoreRequirementsAnswer As String
        Public Q3_Hardware_SemiActivePanelBoreRequirements As WeltaRia.Question
        Public QV3_Hardware_SemiActivePanelBoreRequirementsAnswer As String
        Public Q4_Hardware_Deadboltdiameter As WeltaRia.Question
        Public QV4_Hardware_DeadboltdiameterAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Checked before any lookup, because the own-group and parent lookups below both
            ' dereference oWindow.
            If (Me.oWindow Is Nothing) Then
                Exit Sub
            End If
            '-- Initialize questions for QuestionGroup Hardware
            Me.Group1_Hardware = Me.oWindow.QuestionGroups("Hardware")
            ' The group is checked for Nothing before use. When the group is absent, all three
            ' questions stay Nothing here and rely on the parent fallback.
            If (Me.Group1_Hardware IsNot Nothing) Then
                '  Initialize question [Bore Requirements] 
                Me.Q2_Hardware_BoreRequirements = Me.Group1_Hardware.Questions("Bore Requirements")
                '  Initialize question [Semi Active Panel Bore Requirements] 
                Me.Q3_Hardware_SemiActivePanelBoreRequirements = Me.Group1_Hardware.Questions("Semi Active Panel Bore Requirements")
                '  Initialize question [Deadbolt diameter] 
                Me.Q4_Hardware_Deadboltdiameter = Me.Group1_Hardware.Questions("Deadbolt diameter")
            End If
            'Try get questions from parent window, in case of named details
            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                ' The group variable is shared by every parent lookup in this block and is
                ' then discarded, so Group1_Hardware holds only this window's own group. It
                ' stays Nothing even when every question here comes from the parent.
                Dim group As WeltaRia.QuestionGroup = Nothing
                '-- Initialize questions for QuestionGroup Hardware
                ' Try getting question [Bore Requirements] from parent window
                If (Me.Q2_Hardware_BoreRequirements Is Nothing) Then
                    ' Reached only when this window's own Hardware group did not supply the
                    ' question, so a question on the window itself always wins over the
                    ' parent's. The fallback is decided per question: one question may come
                    ' from the window and the next from the parent.
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", group, Me.Q2_Hardware_BoreRequirements)
                End If
                ' Try getting question [Semi Active Panel Bore Requirements] from parent window
                If (Me.Q3_Hardware_SemiActivePanelBoreRequirements Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Semi Active Panel Bore Requirements", group, Me.Q3_Hardware_SemiActivePanelBoreRequirements)
                End If
                ' Try getting question [Deadbolt diameter] from parent window
                If (Me.Q4_Hardware_Deadboltdiameter Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Deadbolt diameter", group, Me.Q4_Hardware_Deadboltdiameter)
                End If
            End If
            '-- Initialize Question Values for QuestionGroup Hardware
            ' Question [Bore Requirements] Type [SingleSelect] 
            If (Not Me.Q2_Hardware_BoreRequirements Is Nothing) Then
                ' If neither the window nor the parent has the question, this answer stays
                ' Nothing rather than an empty string. Callers must test for Nothing before
                ' comparing.
                Me.QV2_Hardware_BoreRequirementsAnswer = Me.Q2_Hardware_BoreRequirements.CurrentAnswerBackendName
            End If
            ' Question [Semi Active Panel Bore Requirements] Type [SingleSelect] 
            If (Not Me.Q3_Hardware_SemiActivePanelBoreRequirements Is Nothing) Then
                Me.QV3_Hardware_SemiActivePanelBoreRequirementsAnswer = Me.Q3_Hardware_SemiActivePanelBoreRequirements.CurrentAnswerBackendName
            End If
            ' Question [Deadbolt diameter] Type [SingleSelect] 
            If (Not Me.Q4_Hardware_Deadboltdiameter Is Nothing) Then
                Me.QV4_Hardware_DeadboltdiameterAnswer = Me.Q4_Hardware_Deadboltdiameter.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' This assignment must come first, because InitQuestions1 reads Me.oWindow and
            ' exits at once when it is Nothing.
            Me.oWindow = oWindow
            ' With a Nothing window, every question and answer field keeps its default:
            ' Nothing for objects and strings.
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of one window's Hardware questions, taken once in the constructor. It holds two
    ''' SingleSelect answers and one FreeNumeric value.
    ''' </summary>
    Private Class WindowInfo_WNAIV221
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts True while CF_AcI621Cac holds its default False. No method in this class
        ''' changes either field.
        ''' </summary>
        Public CFNotSet_AcI621Cac As Boolean = True
        Public CF_AcI621Cac As Boolean
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_BoreRequirements As WeltaRia.Question
        Public QV2_Hardware_BoreRequirementsAnswer As String
        Public Q3_Hardware_CentertoCenterdistanceinchesFreeNumeric As WeltaRia.Question
        ''' <summary>
        ''' Starts at -1 and keeps that value when the question is found on neither the window
        ''' nor its parent, or when oWindow is Nothing. An answered 0 can therefore be told
        ''' apart from a missing question.
        ''' </summary>
        Public QV3_Hardware_CentertoCenterdistanceinchesFloatValue As Single = -1.0F
        Public Q4_Hardware_SemiActivePanelBoreRequirements As WeltaRia.Question
        Public QV4_Hardware_SemiActivePanelBoreRequirementsAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Exit Sub
            End If
            '-- Initialize questions for QuestionGroup Hardware
            Me.Group1_Hardware = Me.oWindow.QuestionGroups("Hardware")
            ' When the Hardware group is absent, all three questions stay Nothing here and
            ' rely on the parent fallback.
            If (Me.Group1_Hardware IsNot Nothing) Then
                '  Initialize question [Bore Requirements] 
                Me.Q2_Hardware_BoreRequirements = Me.Group1_Hardware.Questions("Bore Requirements")
                '  Initialize question [Center to Center distance (inches)] 
                Me.Q3_Hardware_CentertoCenterdistanceinchesFreeNumeric = Me.Group1_Hardware.Questions("Center to Center distance (inches)")
                '  Initialize question [Semi Active Panel Bore Requirements] 
                Me.Q4_Hardware_SemiActivePanelBoreRequirements = Me.Group1_Hardware.Questions("Semi Active Panel Bore Requirements")
            End If
            'Try get questions from parent window, in case of named details
            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                ' The group variable is reused by every FindQuestion call below and is not
                ' stored. Group1_Hardware therefore reflects only this window's own group.
                Dim group As WeltaRia.QuestionGroup = Nothing
                '-- Initialize questions for QuestionGroup Hardware
                ' Try getting question [Bore Requirements] from parent window
                If (Me.Q2_Hardware_BoreRequirements Is Nothing) Then
                    ' Reached only when the window's own group did not supply the question, so
                    ' the window's question always takes precedence over the parent's.
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", group, Me.Q2_Hardware_BoreRequirements)
                End If
                ' Try getting question [Center to Center distance (inches)] from parent window
                If (Me.Q3_Hardware_CentertoCenterdistanceinchesFreeNumeric Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Center to Center distance (inches)", group, Me.Q3_Hardware_CentertoCenterdistanceinchesFreeNumeric)
                End If
                ' Try getting question [Semi Active Panel Bore Requirements] from parent window
                If (Me.Q4_Hardware_SemiActivePanelBoreRequirements Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Semi Active Panel Bore Requirements", group, Me.Q4_Hardware_SemiActivePanelBoreRequirements)
                End If
            End If
            '-- Initialize Question Values for QuestionGroup Hardware
            ' Question [Bore Requirements] Type [SingleSelect] 
            If (Not Me.Q2_Hardware_BoreRequirements Is Nothing) Then
                Me.QV2_Hardware_BoreRequirementsAnswer = Me.Q2_Hardware_BoreRequirements.CurrentAnswerBackendName
            End If
            ' Question [Center to Center distance (inches)] Type [FreeNumeric] 
            If (Not Me.Q3_Hardware_CentertoCenterdistanceinchesFreeNumeric Is Nothing) Then
                ' This FreeNumeric question is read through CurrentFloatValue, while the
                ' SingleSelect questions around it are read through CurrentAnswerBackendName.
                ' Reading it the other way would yield the wrong kind of value.
                Me.QV3_Hardware_CentertoCenterdistanceinchesFloatValue = Me.Q3_Hardware_CentertoCenterdistanceinchesFreeNumeric.CurrentFloatValue
            End If
            ' Question [Semi Active Panel Bore Requirements] Type [SingleSelect] 
            If (Not Me.Q4_Hardware_SemiActivePanelBoreRequirements Is Nothing) Then
                Me.QV4_Hardware_SemiActivePanelBoreRequirementsAnswer = Me.Q4_Hardware_SemiActivePanelBoreRequirements.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' This assignment must come first, because InitQuestions1 reads Me.oWindow and
            ' does nothing when it is Nothing.
            Me.oWindow = oWindow
            ' With a Nothing window, the float answer stays -1 and every other field stays
            ' Nothing.
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of one window's product type and its Door Panel and Sidelite Panel glass
    ''' questions, taken once in the constructor.
    ''' </summary>
    Private Class WindowInfo_WNAIV571
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts at 0 and stays 0 when oWindow is Nothing, since only InitOtherFields assigns
        ''' it.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q6_DoorPanel_GlassSize As WeltaRia.Question
        Public QV6_DoorPanel_GlassSizeAnswer As String
        Public Q7_DoorPanel_NovatechGlassName As WeltaRia.Question
        Public QV7_DoorPanel_NovatechGlassNameAnswer As String
        Public Q8_DoorPanel_SpecialtyGlassName As WeltaRia.Question
        Public QV8_DoorPanel_SpecialtyGlassNameAnswer As String
        Public Q9_DoorPanel_TrimliteGlassName As WeltaRia.Question
        Public QV9_DoorPanel_TrimliteGlassNameAnswer As String
        Public Q10_DoorPanel_VerreSelectGlassName As WeltaRia.Question
        Public QV10_DoorPanel_VerreSelectGlassNameAnswer As String
        Public Q11_DoorPanel_VitreArtGlassName As WeltaRia.Question
        Public QV11_DoorPanel_VitreArtGlassNameAnswer As String
        Public Q12_DoorPanel_ODLGlassName As WeltaRia.Question
        Public QV12_DoorPanel_ODLGlassNameAnswer As String
        Public Q13_DoorPanel_FusionGlassName As WeltaRia.Question
        Public QV13_DoorPanel_FusionGlassNameAnswer As String
        Public Q21_DoorPanel_CamingOptions As WeltaRia.Question
        Public QV21_DoorPanel_CamingOptionsAnswer As String
        Public Q23_DoorPanel_EnergeticGlass As WeltaRia.Question
        Public QV23_DoorPanel_EnergeticGlassAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q5_SidelitePanel_SideliteGlassSize As WeltaRia.Question
        Public QV5_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q14_SidelitePanel_SideliteNovatechGlassName As WeltaRia.Question
        Public QV14_SidelitePanel_SideliteNovatechGlassNameAnswer As String
        Public Q15_SidelitePanel_SideliteSpecialtyGlassName As WeltaRia.Question
        Public QV15_SidelitePanel_SideliteSpecialtyGlassNameAnswer As String
        Public Q16_SidelitePanel_SideliteTrimliteGlassName As WeltaRia.Question
        Public QV16_SidelitePanel_SideliteTrimliteGlassNameAnswer As String
        Public Q17_SidelitePanel_SideliteVitreArtGlassName As WeltaRia.Question
        Public QV17_SidelitePanel_SideliteVitreArtGlassNameAnswer As String
        Public Q18_SidelitePanel_SideliteVerreSelectGlassName As WeltaRia.Question
        Public QV18_SidelitePanel_SideliteVerreSelectGlassNameAnswer As String
        Public Q19_SidelitePanel_SideliteODLGlassName As WeltaRia.Question
        Public QV19_SidelitePanel_SideliteODLGlassNameAnswer As String
        Public Q20_SidelitePanel_SideliteFusionGlassName As WeltaRia.Question
        Public QV20_SidelitePanel_SideliteFusionGlassNameAnswer As String
        Public Q22_SidelitePanel_SideliteCamingOptions As WeltaRia.Question
        Public QV22_SidelitePanel_SideliteCamingOptionsAnswer As String
        Public Q24_SidelitePanel_SideliteEnergeticGlass As WeltaRia.Question
        Public QV24_SidelitePanel_SideliteEnergeticGlassAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then
                Exit Sub
            End If
            ' This is the only place iPType is set. It is independent of the question lookups
            ' that follow in the constructor.
            Me.iPType = Me.oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Exit Sub
            End If
            '-- Initialize questions for QuestionGroup Door Panel
            Me.Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            ' When the Door Panel group is absent, every door question stays Nothing here and
            ' relies on the parent fallback.
            If (Me.Group1_DoorPanel IsNot Nothing) Then
                '  Initialize question [Door Glass Family] 
                Me.Q2_DoorPanel_DoorGlassFamily = Me.Group1_DoorPanel.Questions("Door Glass Family")
                '  Initialize question [Glass Size] 
                Me.Q6_DoorPanel_GlassSize = Me.Group1_DoorPanel.Questions("Glass Size")
                '  Initialize question [Novatech Glass Name] 
                Me.Q7_DoorPanel_NovatechGlassName = Me.Group1_DoorPanel.Questions("Novatech Glass Name")
                '  Initialize question [Specialty Glass Name] 
                Me.Q8_DoorPanel_SpecialtyGlassName = Me.Group1_DoorPanel.Questions("Specialty Glass Name")
                '  Initialize question [Trimlite Glass Name] 
                Me.Q9_DoorPanel_TrimliteGlassName = Me.Group1_DoorPanel.Questions("Trimlite Glass Name")
                '  Initialize question [Verre Select Glass Name] 
                Me.Q10_DoorPanel_VerreSelectGlassName = Me.Group1_DoorPanel.Questions("Verre Select Glass Name")
                '  Initialize question [Vitre-Art Glass Name] 
                Me.Q11_DoorPanel_VitreArtGlassName = Me.Group1_DoorPanel.Questions("Vitre-Art Glass Name")
                '  Initialize question [ODL Glass Name] 
                Me.Q12_DoorPanel_ODLGlassName = Me.Group1_DoorPanel.Questions("ODL Glass Name")
                '  Initialize question [Fusion Glass Name] 
                Me.Q13_DoorPanel_FusionGlassName = Me.Group1_DoorPanel.Questions("Fusion Glass Name")
                '  Initialize question [Caming Options] 
                Me.Q21_DoorPanel_CamingOptions = Me.Group1_DoorPanel.Questions("Caming Options")
                '  Initialize question [Energetic Glass] 
                Me.Q23_DoorPanel_EnergeticGlass = Me.Group1_DoorPanel.Questions("Energetic Glass")
            End If
            'Try get questions from parent window, in case of named details
            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                ' The group variable is shared by all of the Door Panel parent lookups and is
                ' then dropped. Group1_DoorPanel keeps only this window's own group.
                Dim group As WeltaRia.QuestionGroup = Nothing
                '-- Initialize questions for QuestionGroup Door Panel
                ' Try getting question [Door Glass Family] from parent window
                If (Me.Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group, Me.Q2_DoorPanel_DoorGlassFamily)
                End If
                ' Try getting question [Glass Size] from parent window
                If (Me.Q6_DoorPanel_GlassSize Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", group, Me.Q6_DoorPanel_GlassSize)
                End If
                ' Try getting question [Novatech Glass Name] from parent window
                If (Me.Q7_DoorPanel_NovatechGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Novatech Glass Name", group, Me.Q7_DoorPanel_NovatechGlassName)
                End If
                ' Try getting question [Specialty Glass Name] from parent window
                If (Me.Q8_DoorPanel_SpecialtyGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Specialty Glass Name", group, Me.Q8_DoorPanel_SpecialtyGlassName)
                End If
                ' Try getting question [Trimlite Glass Name] from parent window
                If (Me.Q9_DoorPanel_TrimliteGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Trimlite Glass Name", group, Me.Q9_DoorPanel_TrimliteGlassName)
                End If
                ' Try getting question [Verre Select Glass Name] from parent window
                If (Me.Q10_DoorPanel_VerreSelectGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Verre Select Glass Name", group, Me.Q10_DoorPanel_VerreSelectGlassName)
                End If
                ' Try getting question [Vitre-Art Glass Name] from parent window
                If (Me.Q11_DoorPanel_VitreArtGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Vitre-Art Glass Name", group, Me.Q11_DoorPanel_VitreArtGlassName)
                End If
                ' Try getting question [ODL Glass Name] from parent window
                If (Me.Q12_DoorPanel_ODLGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "ODL Glass Name", group, Me.Q12_DoorPanel_ODLGlassName)
                End If
                ' Try getting question [Fusion Glass Name] from parent window
                If (Me.Q13_DoorPanel_FusionGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Fusion Glass Name", group, Me.Q13_DoorPanel_FusionGlassName)
                End If
                ' Try getting question [Caming Options] from parent window
                If (Me.Q21_DoorPanel_CamingOptions Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Caming Options", group, Me.Q21_DoorPanel_CamingOptions)
                End If
                ' Try getting question [Energetic Glass] from parent window
                If (Me.Q23_DoorPanel_EnergeticGlass Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", group, Me.Q23_DoorPanel_EnergeticGlass)
                End If
            End If
            '-- Initialize Question Values for QuestionGroup Door Panel
            ' Question [Door Glass Family] Type [ChooseOneOrChooseNone] 
            If (Not Me.Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
                ' This ChooseOneOrChooseNone question is read through
                ' CurrentAnswerBackendName, the same as the SingleSelect questions. The answer
                ' stays Nothing when the question is found nowhere.
                Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Me.Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            ' Question [Glass Size] Type [SingleSelect] 
            If (Not Me.Q6_DoorPanel_GlassSize Is Nothing) Then
                Me.QV6_DoorPanel_GlassSizeAnswer = Me.Q6_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If
            ' Question [Novatech Glass Name] Type [SingleSelect] 
            If (Not Me.Q7_DoorPanel_NovatechGlassName Is Nothing) Then
                Me.QV7_DoorPanel_NovatechGlassNameAnswer = Me.Q7_DoorPanel_NovatechGlassName.CurrentAnswerBackendName
            End If
            ' Question [Specialty Glass Name] Type [SingleSelect] 
            If (Not Me.Q8_DoorPanel_SpecialtyGlassName Is Nothing) Then
                Me.QV8_DoorPanel_SpecialtyGlassNameAnswer = Me.Q8_DoorPanel_SpecialtyGlassName.CurrentAnswerBackendName
            End If
            ' Question [Trimlite Glass Name] Type [SingleSelect] 
            If (Not Me.Q9_DoorPanel_TrimliteGlassName Is Nothing) Then
                Me.QV9_DoorPanel_TrimliteGlassNameAnswer = Me.Q9_DoorPanel_TrimliteGlassName.CurrentAnswerBackendName
            End If
            ' Question [Verre Select Glass Name] Type [SingleSelect] 
            If (Not Me.Q10_DoorPanel_VerreSelectGlassName Is Nothing) Then
                Me.QV10_DoorPanel_VerreSelectGlassNameAnswer = Me.Q10_DoorPanel_VerreSelectGlassName.CurrentAnswerBackendName
            End If
            ' Question [Vitre-Art Glass Name] Type [SingleSelect] 
            If (Not Me.Q11_DoorPanel_VitreArtGlassName Is Nothing) Then
                Me.QV11_DoorPanel_VitreArtGlassNameAnswer = Me.Q11_DoorPanel_VitreArtGlassName.CurrentAnswerBackendName
            End If
            ' Question [ODL Glass Name] Type [SingleSelect] 
            If (Not Me.Q12_DoorPanel_ODLGlassName Is Nothing) Then
                Me.QV12_DoorPanel_ODLGlassNameAnswer = Me.Q12_DoorPanel_ODLGlassName.CurrentAnswerBackendName
            End If
            ' Question [Fusion Glass Name] Type [SingleSelect] 
            If (Not Me.Q13_DoorPanel_FusionGlassName Is Nothing) Then
                Me.QV13_DoorPanel_FusionGlassNameAnswer = Me.Q13_DoorPanel_FusionGlassName.CurrentAnswerBackendName
            End If
            ' Question [Caming Options] Type [SingleSelect] 
            If (Not Me.Q21_DoorPanel_CamingOptions Is Nothing) Then
                Me.QV21_DoorPanel_CamingOptionsAnswer = Me.Q21_DoorPanel_CamingOptions.CurrentAnswerBackendName
            End If
            ' Question [Energetic Glass] Type [SingleSelect] 
            If (Not Me.Q23_DoorPanel_EnergeticGlass Is Nothing) Then
                Me.QV23_DoorPanel_EnergeticGlassAnswer = Me.Q23_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            ' Each Init method repeats this guard because it dereferences oWindow on its own.
            If (Me.oWindow Is Nothing) Then
                Exit Sub
            End If
            '-- Initialize questions for QuestionGroup Sidelite Panel
            Me.Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            ' When the Sidelite Panel group is absent, every sidelite question stays Nothing
            ' here and relies on the parent fallback.
            If (Me.Group3_SidelitePanel IsNot Nothing) Then
                '  Initialize question [Sidelite Glass Family] 
                Me.Q4_SidelitePanel_SideliteGlassFamily = Me.Group3_SidelitePanel.Questions("Sidelite Glass Family")
                '  Initialize question [Sidelite Glass Size] 
                Me.Q5_SidelitePanel_SideliteGlassSize = Me.Group3_SidelitePanel.Questions("Sidelite Glass Size")
                '  Initialize question [Sidelite Novatech Glass Name] 
                Me.Q14_SidelitePanel_SideliteNovatechGlassName = Me.Group3_SidelitePanel.Questions("Sidelite Novatech Glass Name")
                '  Initialize question [Sidelite Specialty Glass Name] 
                Me.Q15_SidelitePanel_SideliteSpecialtyGlassName = Me.Group3_SidelitePanel.Questions("Sidelite Specialty Glass Name")
                '  Initialize question [Sidelite Trimlite Glass Name] 
                Me.Q16_SidelitePanel_SideliteTrimliteGlassName = Me.Group3_SidelitePanel.Questions("Sidelite Trimlite Glass Name")
                '  Initialize question [Sidelite Vitre-Art Glass Name] 
                Me.Q17_SidelitePanel_SideliteVitreArtGlassName = Me.Group3_SidelitePanel.Questions("Sidelite Vitre-Art Glass Name")
                '  Initialize question [Sidelite Verre Select Glass Name] 
                Me.Q18_SidelitePanel_SideliteVerreSelectGlassName = Me.Group3_SidelitePanel.Questions("Sidelite Verre Select Glass Name")
                '  Initialize question [Sidelite ODL Glass Name] 
                Me.Q19_SidelitePanel_SideliteODLGlassName = Me.Group3_SidelitePanel.Questions("Sidelite ODL Glass Name")
                '  Initialize question [Sidelite Fusion Glass Name] 
                Me.Q20_SidelitePanel_SideliteFusionGlassName = Me.Group3_SidelitePanel.Questions("Sidelite Fusion Glass Name")
                '  Initialize question [Sidelite Caming Options] 
                Me.Q22_SidelitePanel_SideliteCamingOptions = Me.Group3_SidelitePanel.Questions("Sidelite Caming Options")
                '  Initialize question [Sidelite Energetic Glass] 
                Me.Q24_SidelitePanel_SideliteEnergeticGlass = Me.Group3_SidelitePanel.Questions("Sidelite Energetic Glass")
            End If
            'Try get questions from parent window, in case of named details
            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                ' The group variable is shared by all of the Sidelite Panel parent lookups and
                ' is then dropped. Group3_SidelitePanel keeps only this window's own group.
                Dim group As WeltaRia.QuestionGroup = Nothing
                '-- Initialize questions for QuestionGroup Sidelite Panel
                ' Try getting question [Sidelite Glass Family] from parent window
                If (Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", group, Me.Q4_SidelitePanel_SideliteGlassFamily)
                End If
                ' Try getting question [Sidelite Glass Size] from parent window
                If (Me.Q5_SidelitePanel_SideliteGlassSize Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", group, Me.Q5_SidelitePanel_SideliteGlassSize)
                End If
                ' Try getting question [Sidelite Novatech Glass Name] from parent window
                If (Me.Q14_SidelitePanel_SideliteNovatechGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Novatech Glass Name", group, Me.Q14_SidelitePanel_SideliteNovatechGlassName)
                End If
                ' Try getting question [Sidelite Specialty Glass Name] from parent window
                If (Me.Q15_SidelitePanel_SideliteSpecialtyGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Specialty Glass Name", group, Me.Q15_SidelitePanel_SideliteSpecialtyGlassName)
                End If
                ' Try getting question [Sidelite Trimlite Glass Name] from parent window
                If (Me.Q16_SidelitePanel_SideliteTrimliteGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Trimlite Glass Name", group, Me.Q16_SidelitePanel_SideliteTrimliteGlassName)
                End If
                ' Try getting question [Sidelite Vitre-Art Glass Name] from parent window
                If (Me.Q17_SidelitePanel_SideliteVitreArtGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Vitre-Art Glass Name", group, Me.Q17_SidelitePanel_SideliteVitreArtGlassName)
                End If
                ' Try getting question [Sidelite Verre Select Glass Name] from parent window
                If (Me.Q18_SidelitePanel_SideliteVerreSelectGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Verre Select Glass Name", group, Me.Q18_SidelitePanel_SideliteVerreSelectGlassName)
                End If
                ' Try getting question [Sidelite ODL Glass Name] from parent window
                If (Me.Q19_SidelitePanel_SideliteODLGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite ODL Glass Name", group, Me.Q19_SidelitePanel_SideliteODLGlassName)
                End If
                ' Try getting question [Sidelite Fusion Glass Name] from parent window
                If (Me.Q20_SidelitePanel_SideliteFusionGlassName Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Fusion Glass Name", group, Me.Q20_SidelitePanel_SideliteFusionGlassName)
                End If
                ' Try getting question [Sidelite Caming Options] from parent window
                If (Me.Q22_SidelitePanel_SideliteCamingOptions Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Caming Options", group, Me.Q22_SidelitePanel_SideliteCamingOptions)
                End If
                ' Try getting question [Sidelite Energetic Glass] from parent window
                If (Me.Q24_SidelitePanel_SideliteEnergeticGlass Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Energetic Glass", group, Me.Q24_SidelitePanel_SideliteEnergeticGlass)
                End If
            End If
            '-- Initialize Question Values for QuestionGroup Sidelite Panel
            ' Question [Sidelite Glass Family] Type [ChooseOneOrChooseNone] 
            If (Not Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing) Then
                Me.QV4_SidelitePanel_SideliteGlassFamilyAnswer = Me.Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            ' Question [Sidelite Glass Size] Type [SingleSelect] 
            If (Not Me.Q5_SidelitePanel_SideliteGlassSize Is Nothing) Then
                Me.QV5_SidelitePanel_SideliteGlassSizeAnswer = Me.Q5_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            End If
            ' Question [Sidelite Novatech Glass Name] Type [SingleSelect] 
            If (Not Me.Q14_SidelitePanel_SideliteNovatechGlassName Is Nothing) Then
                Me.QV14_SidelitePanel_SideliteNovatechGlassNameAnswer = Me.Q14_SidelitePanel_SideliteNovatechGlassName.CurrentAnswerBackendName
            End If
            ' Question [Sidelite Specialty Glass Name] Type [SingleSelect] 
            If (Not Me.Q15_SidelitePanel_SideliteSpecialtyGlassName Is Nothing) Then
                Me.QV15_SidelitePanel_SideliteSpecialtyGlassNameAnswer = Me.Q15_SidelitePanel_SideliteSpecialtyGlassName.CurrentAnswerBackendName
            End If
            ' Question [Sidelite Trimlite Glass Name] Type [SingleSelect] 
            If (Not Me.Q16_SidelitePanel_SideliteTrimliteGlassName Is Nothing) Then
                Me.QV16_SidelitePanel_SideliteTrimliteGlassNameAnswer = Me.Q16_SidelitePanel_SideliteTrimliteGlassName.CurrentAnswerBackendName
            End If
            ' Question [Sidelite Vitre-Art Glass Name] Type [SingleSelect] 
            If (Not Me.Q17_SidelitePanel_SideliteVitreArtGlassName Is Nothing) Then
                Me.QV17_SidelitePanel_SideliteVitreArtGlassNameAnswer = Me.Q17_SidelitePanel_SideliteVitreArtGlassName.CurrentAnswerBackendName
            End If
            ' Question [Sidelite Verre Select Glass Name] Type [SingleSelect] 
            If (Not Me.Q18_SidelitePanel_SideliteVerreSelectGlassName Is Nothing) Then
                Me.QV18_SidelitePanel_SideliteVerreSelectGlassNameAnswer = Me.Q18_SidelitePanel_SideliteVerreSelectGlassName.CurrentAnswerBackendName
            End If
            ' Question [Sidelite ODL Glass Name] Type [SingleSelect] 
            If (Not Me.Q19_SidelitePanel_SideliteODLGlassName Is Nothing) Then
                Me.QV19_SidelitePanel_SideliteODLGlassNameAnswer = Me.Q19_SidelitePanel_SideliteODLGlassName.CurrentAnswerBackendName
            End If
            ' Question [Sidelite Fusion Glass Name] Type [SingleSelect] 
            If (Not Me.Q20_SidelitePanel_SideliteFusionGlassName Is Nothing) Then
                Me.QV20_SidelitePanel_SideliteFusionGlassNameAnswer = Me.Q20_SidelitePanel_SideliteFusionGlassName.CurrentAnswerBackendName
            End If
            ' Question [Sidelite Caming Options] Type [SingleSelect] 
            If (Not Me.Q22_SidelitePanel_SideliteCamingOptions Is Nothing) Then
                Me.QV22_SidelitePanel_SideliteCamingOptionsAnswer = Me.Q22_SidelitePanel_SideliteCamingOptions.CurrentAnswerBackendName
            End If
            ' Question [Sidelite Energetic Glass] Type [SingleSelect] 
            If (Not Me.Q24_SidelitePanel_SideliteEnergeticGlass Is Nothing) Then
                Me.QV24_SidelitePanel_SideliteEnergeticGlassAnswer = Me.Q24_SidelitePanel_SideliteEnergeticGlass.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Set before the three Init methods run, since each one reads Me.oWindow and
            ' returns early when it is Nothing.
            Me.oWindow = oWindow
            ' With a Nothing window, iPType keeps its initial 0 and every question and answer
            ' stays Nothing.
            InitOtherFields()
            InitQuestions1()
            ' The sidelite questions are loaded separately from the door panel questions. Each
            ' method does its own window lookup, parent fallback and answer reads for one
            ' group.
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of one window's series ID and its Unit Type Demo Door answer, taken once in the
    ''' constructor.
    ''' </summary>
    Private Class WindowInfo_WNAIV1050
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Stays at the Integer default 0 when oWindow is Nothing, since only InitOtherFields
        ''' assigns it.
        ''' </summary>
        Public iSeriesID As Integer
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_DemoDoor As WeltaRia.Question
        Public QV2_UnitType_DemoDoorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then
                Exit Sub
            End If
            ' This is the only place iSeriesID is set. It is independent of the Demo Door
            ' lookup that follows in the constructor.
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Exit Sub
            End If
            '-- Initialize questions for QuestionGroup Unit Type
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            ' When the Unit Type group is absent, the Demo Door question is looked up only on
            ' the parent.
            If (Me.Group1_UnitType IsNot Nothing) Then
                '  Initialize question [Demo Door] 
                Me.Q2_UnitType_DemoDoor = Me.Group1_UnitType.Questions("Demo Door")
            End If
            'Try get questions from parent window, in case of named details
            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                '-- Initialize questions for QuestionGroup Unit Type
                ' Try getting question [Demo Door] from parent window
                If (Me.Q2_UnitType_DemoDoor Is Nothing) Then
                    ' Reached only when the window's own Unit Type group lacked Demo Door.
                    ' Group1_UnitType stays as found on the window itself.
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Demo Door", group, Me.Q2_UnitType_DemoDoor)
                End If
            End If
            '-- Initialize Question Values for QuestionGroup Unit Type
            ' Question [Demo Door] Type [ChooseOneOrChooseNone] 
            If (Not Me.Q2_UnitType_DemoDoor Is Nothing) Then
                ' Stays Nothing when Demo Door exists on neither the window nor its parent.
                Me.QV2_UnitType_DemoDoorAnswer = Me.Q2_UnitType_DemoDoor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Set before the Init methods run, since both return early when oWindow is
            ' Nothing.
            Me.oWindow = oWindow
            ' With a Nothing window, iSeriesID keeps the Integer default 0 and the Demo Door
            ' answer stays Nothing.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of one window's product type and its two FreeText part questions, taken once in
    ''' the constructor.
    ''' </summary>
    Private Class WindowInfo_WNAIV672
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts at 0 and stays 0 when oWindow is Nothing, since only InitOtherFields assigns
        ''' it.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
        Public Group1_Parts As WeltaRia.QuestionGroup
        Public Q2_Parts_PartCategoryFreeText As WeltaRia.Question
        ''' <summary>
        ''' Stays Nothing, not an empty string, when the Part Category question is found on
        ''' neither the window nor its parent.
        ''' </summary>
        Public QV2_Parts_PartCategoryStringValue As String
        Public Q3_Parts_PartNumberFreeText As WeltaRia.Question
        Public QV3_Parts_PartNumberStringValue As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then
                Exit Sub
            End If
            ' This is the only place iPType is set. It is independent of the part question
            ' lookups that follow in the constructor.
            Me.iPType = Me.oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Exit Sub
            End If
            '-- Initialize questions for QuestionGroup Parts
            Me.Group1_Parts = Me.oWindow.QuestionGroups("Parts")
            If (Me.Group1_Parts IsNot Nothing) Then
                '  Initialize question [Part Category] 
                Me.Q2_Parts_PartCategoryFreeText = Me.Group1_Parts.Questions("Part Category")
                '  Initialize question [Part Number] 
                Me.Q3_Parts_PartNumberFreeText = Me.Group1_Parts.Questions("Part Number")
            End If
            'Try get questions from parent window, in case of named details
            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim group As WeltaRia.QuestionGroup = Nothing
                '-- Initialize questions for QuestionGroup Parts
                ' Try getting question [Part Category] from parent window
                If (Me.Q2_Parts_PartCategoryFreeText Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Parts", "Part Category", group, Me.Q2_Parts_PartCategoryFreeText)
                End If
                ' Try getting question [Part Number] from parent window
                If (Me.Q3_Parts_PartNumberFreeText Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Parts", "Part Number", group, Me.Q3_Parts_PartNumberFreeText)
                End If
            End If
            '-- Initialize Question Values for QuestionGroup Parts
            ' Question [Part Category] Type [FreeText] 
            If (Not Me.Q2_Parts_PartCategoryFreeText Is Nothing) Then
                ' FreeText questions are read through CurrentStringValue, not
                ' CurrentAnswerBackendName.
                Me.QV2_Parts_PartCategoryStringValue = Me.Q2_Parts_PartCategoryFreeText.CurrentStringValue
            End If
            ' Question [Part Number] Type [FreeText] 
            If (Not Me.Q3_Parts_PartNumberFreeText Is Nothing) Then
                ' FreeText is read through CurrentStringValue. The field stays Nothing when
                ' Part Number is found nowhere.
                Me.QV3_Parts_PartNumberStringValue = Me.Q3_Parts_PartNumberFreeText.CurrentStringValue
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Set before the Init methods run, since both return early when oWindow is
            ' Nothing.
            Me.oWindow = oWindow
            ' With a Nothing window, iPType keeps its initial 0 and both part strings stay
            ' Nothing.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV1111
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_DoorForProject As WeltaRia.Question
        Public QV2_UnitType_DoorForProjectAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Exit Sub
            End If
            '-- Initialize questions for QuestionGroup Unit Type
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            ' When the Unit Type group is absent, Door For Project is looked up only on the
            ' parent.
            If (Me.Group1_UnitType IsNot Nothing) Then
                '  Initialize question [Door For Project] 
                Me.Q2_UnitType_DoorForProject = Me.Group1_UnitType.Questions("Door For Project")
            End If
            'Try get questions from parent window, in case of named details
            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                ' The group variable exists only for the parent lookup and is dropped
                ' afterwards. Group1_UnitType keeps only this window's own group.
                Dim group As WeltaRia.QuestionGroup = Nothing
                '-- Initialize questions for QuestionGroup Unit Type
                ' Try getting question [Door For Project] from parent window
                If (Me.Q2_UnitType_DoorForProject Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Door For Project", group, Me.Q2_UnitType_DoorForProject)
                End If
            End If
            '-- Initialize Question Values for QuestionGroup Unit Type
            ' Question [Door For Project] Type [ChooseOneOrChooseNone] 
            If (Not Me.Q2_UnitType_DoorForProject Is Nothing) Then
                ' Read after the parent fallback so that a parent question still supplies the
                ' answer. The answer stays Nothing when the question is found nowhere.
                Me.QV2_UnitType_DoorForProjectAnswer = Me.Q2_UnitType_DoorForProject.CurrentAnswerBackendName
            End If
        End Sub
    End Class
End Class
