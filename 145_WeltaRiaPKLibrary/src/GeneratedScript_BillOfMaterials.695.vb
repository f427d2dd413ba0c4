Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Holds one unit's series ID, product type, product configuration and its Frame and Unit Type
    ''' answers. Each question is looked up on this unit first and then, only if missing, through
    ''' its parent. All values are read once in the constructor, so later answer changes are not
    ''' seen until a new instance is built.
    ''' </summary>
    Private Class WindowInfo_WNAIV574 'Door Guard Bar Size
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = Nothing
        Public iPConf As ProductConfigurations = Nothing
        'Other fields
        Public CFNotSet_A11I681Cstructural As Boolean = True, CF_A11I681Cstructural As Boolean
        ''' <summary>
        ''' Each CFNotSet_ flag starts True and its CF_ partner starts False. Nothing in this class
        ''' changes them, so a caller must check CFNotSet_ before relying on CF_. The pair declared
        ''' just above follows the same rule.
        ''' </summary>
        Public CFNotSet_A11I652Cleft As Boolean = True, CF_A11I652Cleft As Boolean
        Public CFNotSet_A11I652Cright As Boolean = True, CF_A11I652Cright As Boolean
        Public CFNotSet_A11I652Ccenter As Boolean = True, CF_A11I652Ccenter As Boolean
        Public CFNotSet_isQuestVisibleDoorPanelGlassSize As Boolean = True, CF_isQuestVisibleDoorPanelGlassSize As Boolean
        'Questions
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        Public Q3_Frame_FrameThickness As Question
        Public QV3_Frame_FrameThicknessAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_OperationVenting As Question
        Public QV5_UnitType_OperationVentingAnswer As String
        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q7_UnitType_MullingConstructionMethod As Question
        Public QV7_UnitType_MullingConstructionMethodAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            'oWindow is part part of WindowInfo but not part of Window itself
            If oWindow Is Nothing Then Exit Sub
            'Initialize other fields that windows does not have
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iPConf = oWindow.ProductConfiguration
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group1_Frame = oWindow.QuestionGroups("Frame")
            'check to make sure group exists first
            If Group1_Frame Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
                Q3_Frame_FrameThickness = Group1_Frame.Questions("Frame Thickness")
            End If
            ' The parent lookup runs only for questions this unit does not have itself. A question
            ' found on this unit always wins, even if it has no answer yet, so a parent answer
            ' never overrides a child's. The group and question names are passed as text because
            ' Group1_Frame may be Nothing here.
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                ' ReturnGroup is only a scratch argument for FindQuestion. It is reused across
                ' these calls and never stored, so Group1_Frame keeps this unit's own group,
                ' possibly Nothing, even when the question came from the parent. Test the question
                ' field, not the group field, to see whether an answer exists.
                If Q2_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", ReturnGroup, Q2_Frame_TransomFrameMaterial)
                If Q3_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", ReturnGroup, Q3_Frame_FrameThickness)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q2_Frame_TransomFrameMaterial Is Nothing = False Then QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            ' Answers are read only after the parent fallback, so inherited questions are
            ' included. When no question was found, the answer field keeps its default Nothing.
            ' VB's = and <> treat Nothing as equal to "", but calling a String method on it
            ' throws.
            If Q3_Frame_FrameThickness Is Nothing = False Then QV3_Frame_FrameThicknessAnswer = Q3_Frame_FrameThickness.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Reads the Unit Type group with the same own-then-parent pattern. This method is
        ''' independent of InitQuestions1, so a missing Frame group does not stop these answers from
        ''' being read.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            'check to make sure group exists first
            If Group4_UnitType Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q5_UnitType_OperationVenting = Group4_UnitType.Questions("Operation / Venting")
                Q6_UnitType_DirectSetSideliteOptions = Group4_UnitType.Questions("Direct Set Sidelite Options")
                Q7_UnitType_MullingConstructionMethod = Group4_UnitType.Questions("Mulling Construction Method")
            End If
            ' Same fallback as in InitQuestions1. Each of the three Unit Type questions is taken
            ' from the parent on its own, so one answer can come from this unit and another from
            ' the parent.
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", ReturnGroup, Q5_UnitType_OperationVenting)
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", ReturnGroup, Q6_UnitType_DirectSetSideliteOptions)
                If Q7_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", ReturnGroup, Q7_UnitType_MullingConstructionMethod)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q5_UnitType_OperationVenting Is Nothing = False Then QV5_UnitType_OperationVentingAnswer = Q5_UnitType_OperationVenting.CurrentAnswerBackendName
            If Q6_UnitType_DirectSetSideliteOptions Is Nothing = False Then QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            If Q7_UnitType_MullingConstructionMethod Is Nothing = False Then QV7_UnitType_MullingConstructionMethodAnswer = Q7_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Each Init method checks oWindow for Nothing itself. A Nothing window therefore leaves
        ''' every field at its default: 0 for IDs, Nothing for questions and answers, and the CF
        ''' flags as declared. The order of the Init calls does not matter, because none reads a
        ''' field set by another.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class

    ''' <summary>
    ''' Holds one unit's product type plus the Sidelite Panel and Door Panel glass answers. The
    ''' numbers in the field names (Q2, Q8, Q9, Q4 to Q7) are identifiers only and do not give any
    ''' reading order.
    ''' </summary>
    Private Class WindowInfo_WNAIV480 'Door Glazing
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        'Other fields
        'Questions
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassMoulding As Question
        Public QV2_SidelitePanel_SideliteGlassMouldingAnswer As String
        Public Q8_SidelitePanel_SideliteGlassFamily As Question
        Public QV8_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q9_SidelitePanel_SideliteODLGlassName As Question
        Public QV9_SidelitePanel_SideliteODLGlassNameAnswer As String
        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_GlassMoulding As Question
        Public QV4_DoorPanel_GlassMouldingAnswer As String
        Public Q5_DoorPanel_ODLGlassName As Question
        Public QV5_DoorPanel_ODLGlassNameAnswer As String
        Public Q6_DoorPanel_DoorGlassFamily As Question
        Public QV6_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q7_DoorPanel_StandardGlazingMethod As Question
        Public QV7_DoorPanel_StandardGlazingMethodAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            'oWindow is part part of WindowInfo but not part of Window itself
            If oWindow Is Nothing Then Exit Sub
            'Initialize other fields that windows does not have
            iPType = oWindow.ProductType
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            'check to make sure group exists first
            If Group1_SidelitePanel Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q2_SidelitePanel_SideliteGlassMoulding = Group1_SidelitePanel.Questions("Sidelite Glass Moulding")
                Q8_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
                Q9_SidelitePanel_SideliteODLGlassName = Group1_SidelitePanel.Questions("Sidelite ODL Glass Name")
            End If
            ' Each sidelite question falls back to the parent separately, so a unit can mix its
            ' own moulding answer with a parent's glass family answer.
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", ReturnGroup, Q2_SidelitePanel_SideliteGlassMoulding)
                If Q8_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", ReturnGroup, Q8_SidelitePanel_SideliteGlassFamily)
                If Q9_SidelitePanel_SideliteODLGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite ODL Glass Name", ReturnGroup, Q9_SidelitePanel_SideliteODLGlassName)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q2_SidelitePanel_SideliteGlassMoulding Is Nothing = False Then QV2_SidelitePanel_SideliteGlassMouldingAnswer = Q2_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
            If Q8_SidelitePanel_SideliteGlassFamily Is Nothing = False Then QV8_SidelitePanel_SideliteGlassFamilyAnswer = Q8_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            If Q9_SidelitePanel_SideliteODLGlassName Is Nothing = False Then QV9_SidelitePanel_SideliteODLGlassNameAnswer = Q9_SidelitePanel_SideliteODLGlassName.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            'check to make sure group exists first
            If Group3_DoorPanel Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q4_DoorPanel_GlassMoulding = Group3_DoorPanel.Questions("Glass Moulding")
                Q5_DoorPanel_ODLGlassName = Group3_DoorPanel.Questions("ODL Glass Name")
                Q6_DoorPanel_DoorGlassFamily = Group3_DoorPanel.Questions("Door Glass Family")
                Q7_DoorPanel_StandardGlazingMethod = Group3_DoorPanel.Questions("Standard Glazing Method")
            End If
            ' The door panel questions use the same fallback. The name passed here must match the
            ' one used on this unit's group above, or the parent lookup searches for a different
            ' question.
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", ReturnGroup, Q4_DoorPanel_GlassMoulding)
                If Q5_DoorPanel_ODLGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "ODL Glass Name", ReturnGroup, Q5_DoorPanel_ODLGlassName)
                If Q6_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", ReturnGroup, Q6_DoorPanel_DoorGlassFamily)
                If Q7_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", ReturnGroup, Q7_DoorPanel_StandardGlazingMethod)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q4_DoorPanel_GlassMoulding Is Nothing = False Then QV4_DoorPanel_GlassMouldingAnswer = Q4_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            If Q5_DoorPanel_ODLGlassName Is Nothing = False Then QV5_DoorPanel_ODLGlassNameAnswer = Q5_DoorPanel_ODLGlassName.CurrentAnswerBackendName
            If Q6_DoorPanel_DoorGlassFamily Is Nothing = False Then QV6_DoorPanel_DoorGlassFamilyAnswer = Q6_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Q7_DoorPanel_StandardGlazingMethod Is Nothing = False Then QV7_DoorPanel_StandardGlazingMethodAnswer = Q7_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Sidelite and door panel groups are read independently. Either group may be missing
        ''' without affecting the other's answers.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class

    ''' <summary>
    ''' Holds the series ID and the Color / Finish and Base Color answers. The exterior and interior
    ''' base colours are looked up separately, so one may come from the parent while the other comes
    ''' from this unit.
    ''' </summary>
    Private Class WindowInfo_WNAIV872 'Door Panel Top Thickness Used In Gini Tara
        Public oWindow As AWindow
        Public iSeriesID As Integer
        'Other fields
        'Questions
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_GlazingVinylColor As Question
        Public QV2_ColorFinish_GlazingVinylColorAnswer As String
        Public Group3_BaseColor As QuestionGroup
        Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q5_BaseColor_InteriorAluminumBaseColor As Question
        Public QV5_BaseColor_InteriorAluminumBaseColorAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            'oWindow is part part of WindowInfo but not part of Window itself
            If oWindow Is Nothing Then Exit Sub
            'Initialize other fields that windows does not have
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            'check to make sure group exists first
            If Group1_ColorFinish Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q2_ColorFinish_GlazingVinylColor = Group1_ColorFinish.Questions("Glazing Vinyl Color")
            End If
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_GlazingVinylColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Glazing Vinyl Color", ReturnGroup, Q2_ColorFinish_GlazingVinylColor)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q2_ColorFinish_GlazingVinylColor Is Nothing = False Then QV2_ColorFinish_GlazingVinylColorAnswer = Q2_ColorFinish_GlazingVinylColor.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group3_BaseColor = oWindow.QuestionGroups("Base Color")
            'check to make sure group exists first
            If Group3_BaseColor Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions("Exterior Aluminum Base Color")
                Q5_BaseColor_InteriorAluminumBaseColor = Group3_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            ' The fallback applies per question. When this unit has the Base Color group but only
            ' one of the two questions, the other is still taken from the parent.
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", ReturnGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
                If Q5_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", ReturnGroup, Q5_BaseColor_InteriorAluminumBaseColor)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing = False Then QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Q5_BaseColor_InteriorAluminumBaseColor Is Nothing = False Then QV5_BaseColor_InteriorAluminumBaseColorAnswer = Q5_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class

    ''' <summary>
    ''' Holds the product type and the single Unit Type answer. There is only one group, so the
    ''' constructor calls only InitQuestions1.
    ''' </summary>
    Private Class WindowInfo_WNAIV929 'Window Unit Type Descriptor
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        'Other fields
        'Questions
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            'oWindow is part part of WindowInfo but not part of Window itself
            If oWindow Is Nothing Then Exit Sub
            'Initialize other fields that windows does not have
            iPType = oWindow.ProductType
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            'check to make sure group exists first
            If Group1_UnitType Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                ' The group and the question are both named "Unit Type". The first argument is the
                ' group and the second is the question inside it.
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", ReturnGroup, Q2_UnitType_UnitType)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q2_UnitType_UnitType Is Nothing = False Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class

    ''' <summary>
    ''' Holds only the grille pattern's GPI. No questions are read.
    ''' </summary>
    Private Class WindowInfo_WNAIV470
        Public oWindow As AWindow
        Public iGPI As Integer
        'Other fields
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            'oWindow is part part of WindowInfo but not part of Window itself
            If oWindow Is Nothing Then Exit Sub
            'Initialize other fields that windows does not have
            Dim gstyle As WeltaRia.AGrillePattern = oWindow.GetGrillePatternFromThisOrParent
            ' When no grille pattern is returned, iGPI keeps its default of 0.
            If gstyle Is Nothing = False Then
                iGPI = gstyle.GPI
            End If
        End Sub
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub


    End Class

    ''' <summary>
    ''' Holds the series ID and the Glass group's Glazing Method answer. WindowInfo_WNAIV256 and
    ''' WindowInfo_WNAIV590 read the same data in the same way.
    ''' </summary>
    Private Class WindowInfo_WNAIV251 'Glazing Material
        Public oWindow As AWindow
        Public iSeriesID As Integer
        'Other fields
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True, CF_DoesAssemblyNameContainInteriorRow As Boolean
        'Questions
        Public Group2_Glass As QuestionGroup
        ''' <summary>
        ''' The CFNotSet_/CF_ pair above starts unset, as in the other classes, and nothing here
        ''' sets it.
        ''' </summary>
        Public Q3_Glass_GlazingMethod As Question
        Public QV3_Glass_GlazingMethodAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            'oWindow is part part of WindowInfo but not part of Window itself
            If oWindow Is Nothing Then Exit Sub
            'Initialize other fields that windows does not have
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group2_Glass = oWindow.QuestionGroups("Glass")
            'check to make sure group exists first
            If Group2_Glass Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q3_Glass_GlazingMethod = Group2_Glass.Questions("Glazing Method")
            End If
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                If Q3_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", ReturnGroup, Q3_Glass_GlazingMethod)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q3_Glass_GlazingMethod Is Nothing = False Then QV3_Glass_GlazingMethodAnswer = Q3_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' A snapshot of one grille app. Unlike the window classes, it uses no question group and no
    ''' parent fallback. The question is read straight from the grille app, so if it is absent
    ''' there, the answer stays Nothing.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV251
        Public ga As WeltaRia.AGrilleApp
        Public iGAI As Integer
        'Questions
        Public Q1_ga_SpacerBarIncluded As Question
        Public QV1_ga_SpacerBarIncludedAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            'ga is part part of WindowInfo but not part of Window itself
            If ga Is Nothing Then Exit Sub
            'Initialize other fields that windows does not have
            iGAI = ga.GAI
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            ' iGAI is set in InitOtherFields, and this method does not depend on it. A Nothing
            ' grille app leaves iGAI at 0 and the answer at Nothing.
            If ga Is Nothing Then Exit Sub
            'Initialize questions that are children of this grille app
            'note that only the first matching question by name will be initialized
            Q1_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            'check existence of question object and if not, answer will be empty string
            If Q1_ga_SpacerBarIncluded Is Nothing = False Then QV1_ga_SpacerBarIncludedAnswer = Q1_ga_SpacerBarIncluded.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class

    Private Class WindowInfo_WNAIV256 'Exterior Grill Color - aluminum material
        Public oWindow As AWindow
        Public iSeriesID As Integer
        'Other fields
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True, CF_DoesAssemblyNameContainInteriorRow As Boolean
        'Questions
        Public Group3_Glass As QuestionGroup
        Public Q4_Glass_GlazingMethod As Question
        Public QV4_Glass_GlazingMethodAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            'oWindow is part part of WindowInfo but not part of Window itself
            If oWindow Is Nothing Then Exit Sub
            'Initialize other fields that windows does not have
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group3_Glass = oWindow.QuestionGroups("Glass")
            'check to make sure group exists first
            If Group3_Glass Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q4_Glass_GlazingMethod = Group3_Glass.Questions("Glazing Method")
            End If
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", ReturnGroup, Q4_Glass_GlazingMethod)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q4_Glass_GlazingMethod Is Nothing = False Then QV4_Glass_GlazingMethodAnswer = Q4_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' Grille app answers only. There are no other fields, so the constructor has no
    ''' InitOtherFields step.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV256
        Public ga As WeltaRia.AGrilleApp
        'Questions
        Public Q1_ga_GrilleColor As Question
        Public QV1_ga_GrilleColorAnswer As String
        Public Q2_ga_Paintedgrillconfiguration As Question
        Public QV2_ga_PaintedgrillconfigurationAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If ga Is Nothing Then Exit Sub
            'Initialize questions that are children of this grille app
            'note that only the first matching question by name will be initialized
            Q1_ga_GrilleColor = ga.Questions("Grille Color")
            ' The name must match the configured question text exactly as written here. The code
            ' expects Nothing back for an unknown name and then leaves the answer as Nothing
            ' without an error.
            Q2_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
            'check existence of question object and if not, answer will be empty string
            If Q1_ga_GrilleColor Is Nothing = False Then QV1_ga_GrilleColorAnswer = Q1_ga_GrilleColor.CurrentAnswerBackendName
            If Q2_ga_Paintedgrillconfiguration Is Nothing = False Then QV2_ga_PaintedgrillconfigurationAnswer = Q2_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            InitQuestions1()
        End Sub


    End Class

    ''' <summary>
    ''' The same data as WindowInfo_WNAIV251: the series ID, the Glass group's Glazing Method
    ''' answer, and an unset CF pair.
    ''' </summary>
    Private Class WindowInfo_WNAIV590 'Spacer bar included
        Public oWindow As AWindow
        Public iSeriesID As Integer
        'Other fields
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True, CF_DoesAssemblyNameContainInteriorRow As Boolean
        'Questions
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            'oWindow is part part of WindowInfo but not part of Window itself
            If oWindow Is Nothing Then Exit Sub
            'Initialize other fields that windows does not have
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group1_Glass = oWindow.QuestionGroups("Glass")
            'check to make sure group exists first
            If Group1_Glass Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", ReturnGroup, Q2_Glass_GlazingMethod)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q2_Glass_GlazingMethod Is Nothing = False Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class

    ''' <summary>
    ''' Holds the series ID, the Unit Type group's Commodity Door answer and the Glass group's
    ''' Glazing Method answer. Each group has its own Init step and its own parent fallback.
    ''' </summary>
    Private Class WindowInfo_WNAIV253 'Gini Tara Cell Leg Length
        Public oWindow As AWindow
        Public iSeriesID As Integer
        'Other fields
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True, CF_DoesAssemblyNameContainInteriorRow As Boolean
        'Questions
        Public Group2_UnitType As QuestionGroup
        Public Q3_UnitType_CommodityDoor As Question
        Public QV3_UnitType_CommodityDoorAnswer As String
        Public Group8_Glass As QuestionGroup
        Public Q9_Glass_GlazingMethod As Question
        Public QV9_Glass_GlazingMethodAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            'oWindow is part part of WindowInfo but not part of Window itself
            If oWindow Is Nothing Then Exit Sub
            'Initialize other fields that windows does not have
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group2_UnitType = oWindow.QuestionGroups("Unit Type")
            'check to make sure group exists first
            If Group2_UnitType Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q3_UnitType_CommodityDoor = Group2_UnitType.Questions("Commodity Door")
            End If
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                ' Commodity Door is taken from the parent only when this unit has no such
                ' question, whether or not this unit has a Unit Type group.
                If Q3_UnitType_CommodityDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", ReturnGroup, Q3_UnitType_CommodityDoor)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q3_UnitType_CommodityDoor Is Nothing = False Then QV3_UnitType_CommodityDoorAnswer = Q3_UnitType_CommodityDoor.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            'Initialize question groups
            Group8_Glass = oWindow.QuestionGroups("Glass")
            'check to make sure group exists first
            If Group8_Glass Is Nothing = False Then
                'Initialize questions that are children of this window
                'note that only the first matching question by name will be initialized
                Q9_Glass_GlazingMethod = Group8_Glass.Questions("Glazing Method")
            End If
            If oWindow.ParentWindow Is Nothing = False Then
                'Initialize other questions that belong to the parent window above this one
                Dim ReturnGroup As WeltaRia.QuestionGroup = Nothing
                ' The Glazing Method fallback is independent of the Commodity Door lookup above.
                ' One answer can come from the parent while the other comes from this unit.
                If Q9_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", ReturnGroup, Q9_Glass_GlazingMethod)
            End If
            'check existence of question object and if not, answer will be empty string
            If Q9_Glass_GlazingMethod Is Nothing = False Then QV9_Glass_GlazingMethodAnswer = Q9_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' InitQuestions1 and InitQuestions2 touch separate fields. Swapping their order does not
        ''' change any result.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class

End Class
