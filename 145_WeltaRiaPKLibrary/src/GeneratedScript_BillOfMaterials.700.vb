' Builds per-window snapshots for the bill-of-materials script. Each nested WindowInfo class takes
' an AWindow, looks up by display name the question groups, questions and dimensions it needs, and
' copies their current backend answer names and numeric values into public fields. Question lookup
' runs in two passes: first in the window's own named group, then, for any field still Nothing,
' through ParentWindow.FindQuestion, so questions held on a parent window are also picked up. Each
' constructor stores the window before calling its Init methods, and each of those returns at once
' on a Nothing window, leaving every field at its declared default.
Imports WeltaRia.PKCommon.JitCachingExtensionMethods

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    Partial Private Class WindowInfo_WNAIV34
        ''' <summary>
        ''' Fills the four Sidelite Panel glass fields of this snapshot. The group lookup, the
        ''' parent fallback and the answer copy must run in that order, because the answer step
        ''' reads whichever Question the two earlier steps produced. A question found in neither
        ''' place leaves its QV answer field at Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions4()
            ' With no window there is nothing to read. Returning here also keeps the ParentWindow
            ' access below from running against a null reference.
            If Me.oWindow Is Nothing Then Return
            Group18_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            ' Questions are read from the group only when the window itself carries a Sidelite
            ' Panel group. Otherwise all four Q fields keep their current values and fall through
            ' to the parent lookup.
            If Group18_SidelitePanel IsNot Nothing Then
                Q19_SidelitePanel_SideliteNovatechGlassName = Group18_SidelitePanel.Questions("Sidelite Novatech Glass Name")
                Q20_SidelitePanel_SideliteSpecialtyGlassName = Group18_SidelitePanel.Questions("Sidelite Specialty Glass Name")
                Q21_SidelitePanel_SideliteVerreSelectGlassName = Group18_SidelitePanel.Questions("Sidelite Verre Select Glass Name")
                Q23_SidelitePanel_SideliteGlassMoulding = Group18_SidelitePanel.Questions("Sidelite Glass Moulding")
            End If
            ' Fallback pass. Only questions still Nothing after the local lookup are searched for
            ' on the parent window, so a question found locally always wins over a parent question
            ' with the same group and name.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One holder variable is shared by every FindQuestion call in this block. It is
                ' passed along with each question field so that the call can fill them.
                Dim rParentQG As QuestionGroup = Nothing
                If Q19_SidelitePanel_SideliteNovatechGlassName Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Novatech Glass Name", rParentQG, Q19_SidelitePanel_SideliteNovatechGlassName)
                If Q20_SidelitePanel_SideliteSpecialtyGlassName Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Specialty Glass Name", rParentQG, Q20_SidelitePanel_SideliteSpecialtyGlassName)
                If Q21_SidelitePanel_SideliteVerreSelectGlassName Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Verre Select Glass Name", rParentQG, Q21_SidelitePanel_SideliteVerreSelectGlassName)
                If Q23_SidelitePanel_SideliteGlassMoulding Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", rParentQG, Q23_SidelitePanel_SideliteGlassMoulding)
            End If
            ' Copies the backend name of each found answer as it stands at this moment. The string
            ' does not follow later answer changes, while the Q field keeps the Question object
            ' itself.
            If Q19_SidelitePanel_SideliteNovatechGlassName IsNot Nothing Then QV19_SidelitePanel_SideliteNovatechGlassNameAnswer = Q19_SidelitePanel_SideliteNovatechGlassName.CurrentAnswerBackendName
            If Q20_SidelitePanel_SideliteSpecialtyGlassName IsNot Nothing Then QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer = Q20_SidelitePanel_SideliteSpecialtyGlassName.CurrentAnswerBackendName
            If Q21_SidelitePanel_SideliteVerreSelectGlassName IsNot Nothing Then QV21_SidelitePanel_SideliteVerreSelectGlassNameAnswer = Q21_SidelitePanel_SideliteVerreSelectGlassName.CurrentAnswerBackendName
            If Q23_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then QV23_SidelitePanel_SideliteGlassMouldingAnswer = Q23_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Stores the window first, because every initializer reads Me.oWindow. It then runs the
        ''' four question initializers in numeric order, each of which returns early on a Nothing
        ''' window.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the seven Color / Finish questions of one window, with each Question kept beside
    ''' the answer string copied from it.
    ''' </summary>
    Private Class WindowInfo_WNAIV704
        Public oWindow As AWindow
        ''' <summary>
        ''' Set from the window's own Color / Finish group. When the questions come only from the
        ''' parent, the Q fields are filled anyway while this group field still reflects the local
        ''' lookup.
        ''' </summary>
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q3_ColorFinish_FrameOptionsColor As Question
        Public QV3_ColorFinish_FrameOptionsColorAnswer As String
        Public Q4_ColorFinish_PaintColor As Question
        Public QV4_ColorFinish_PaintColorAnswer As String
        Public Q5_ColorFinish_InteriorPaintColor As Question
        Public QV5_ColorFinish_InteriorPaintColorAnswer As String
        Public Q6_ColorFinish_InteriorColor As Question
        Public QV6_ColorFinish_InteriorColorAnswer As String
        Public Q7_ColorFinish_InteriorKickPanelColor As Question
        Public QV7_ColorFinish_InteriorKickPanelColorAnswer As String
        Public Q8_ColorFinish_ExteriorKickPanelColor As Question
        Public QV8_ColorFinish_ExteriorKickPanelColorAnswer As String
        ''' <summary>
        ''' Worked case: the window has its own Color / Finish group, but Q7 is still Nothing after
        ''' the group lookup. The parent pass then searches for Interior Kick Panel Color, and if
        ''' the parent has it, QV7 takes that parent question's backend answer name. Questions
        ''' already found locally are not searched for again.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q3_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
                Q4_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
                Q5_ColorFinish_InteriorPaintColor = Group1_ColorFinish.Questions("Interior Paint Color")
                Q6_ColorFinish_InteriorColor = Group1_ColorFinish.Questions("Interior Color")
                Q7_ColorFinish_InteriorKickPanelColor = Group1_ColorFinish.Questions("Interior Kick Panel Color")
                Q8_ColorFinish_ExteriorKickPanelColor = Group1_ColorFinish.Questions("Exterior Kick Panel Color")
            End If
            ' Parent fallback for whichever of the seven questions the local group did not supply.
            ' The group and question names passed here must match the ones used above for the same
            ' field, or the two passes would fill a field from different questions.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim rParentQG As QuestionGroup = Nothing
                If Q2_ColorFinish_Paint Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", rParentQG, Q2_ColorFinish_Paint)
                If Q3_ColorFinish_FrameOptionsColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", rParentQG, Q3_ColorFinish_FrameOptionsColor)
                If Q4_ColorFinish_PaintColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", rParentQG, Q4_ColorFinish_PaintColor)
                If Q5_ColorFinish_InteriorPaintColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", rParentQG, Q5_ColorFinish_InteriorPaintColor)
                If Q6_ColorFinish_InteriorColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", rParentQG, Q6_ColorFinish_InteriorColor)
                If Q7_ColorFinish_InteriorKickPanelColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Kick Panel Color", rParentQG, Q7_ColorFinish_InteriorKickPanelColor)
                If Q8_ColorFinish_ExteriorKickPanelColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Kick Panel Color", rParentQG, Q8_ColorFinish_ExteriorKickPanelColor)
            End If
            ' Answer strings are written only for questions that were found. A missing question
            ' leaves its string at Nothing rather than setting it to an empty value.
            If Q2_ColorFinish_Paint IsNot Nothing Then QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            If Q3_ColorFinish_FrameOptionsColor IsNot Nothing Then QV3_ColorFinish_FrameOptionsColorAnswer = Q3_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            If Q4_ColorFinish_PaintColor IsNot Nothing Then QV4_ColorFinish_PaintColorAnswer = Q4_ColorFinish_PaintColor.CurrentAnswerBackendName
            If Q5_ColorFinish_InteriorPaintColor IsNot Nothing Then QV5_ColorFinish_InteriorPaintColorAnswer = Q5_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            If Q6_ColorFinish_InteriorColor IsNot Nothing Then QV6_ColorFinish_InteriorColorAnswer = Q6_ColorFinish_InteriorColor.CurrentAnswerBackendName
            If Q7_ColorFinish_InteriorKickPanelColor IsNot Nothing Then QV7_ColorFinish_InteriorKickPanelColorAnswer = Q7_ColorFinish_InteriorKickPanelColor.CurrentAnswerBackendName
            If Q8_ColorFinish_ExteriorKickPanelColor IsNot Nothing Then QV8_ColorFinish_ExteriorKickPanelColorAnswer = Q8_ColorFinish_ExteriorKickPanelColor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' This class has a single initializer, so construction is one two-pass lookup over the
        ''' Color / Finish group.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same Color / Finish snapshot as WNAIV704, except that its seventh question is Interior Post
    ''' Color and it has no kick panel questions. The lookup order and the defaults are identical.
    ''' </summary>
    Private Class WindowInfo_WNAIV266
        Public oWindow As AWindow
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q3_ColorFinish_FrameOptionsColor As Question
        Public QV3_ColorFinish_FrameOptionsColorAnswer As String
        Public Q4_ColorFinish_PaintColor As Question
        Public QV4_ColorFinish_PaintColorAnswer As String
        Public Q5_ColorFinish_InteriorPaintColor As Question
        Public QV5_ColorFinish_InteriorPaintColorAnswer As String
        Public Q6_ColorFinish_InteriorColor As Question
        Public QV6_ColorFinish_InteriorColorAnswer As String
        Public Q7_ColorFinish_InteriorPostColor As Question
        Public QV7_ColorFinish_InteriorPostColorAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q3_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
                Q4_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
                Q5_ColorFinish_InteriorPaintColor = Group1_ColorFinish.Questions("Interior Paint Color")
                Q6_ColorFinish_InteriorColor = Group1_ColorFinish.Questions("Interior Color")
                Q7_ColorFinish_InteriorPostColor = Group1_ColorFinish.Questions("Interior Post Color")
            End If
            ' As in the other classes, the parent is consulted only for the questions left
            ' Nothing, here up to six of them.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim rParentQG As QuestionGroup = Nothing
                If Q2_ColorFinish_Paint Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", rParentQG, Q2_ColorFinish_Paint)
                If Q3_ColorFinish_FrameOptionsColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", rParentQG, Q3_ColorFinish_FrameOptionsColor)
                If Q4_ColorFinish_PaintColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", rParentQG, Q4_ColorFinish_PaintColor)
                If Q5_ColorFinish_InteriorPaintColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", rParentQG, Q5_ColorFinish_InteriorPaintColor)
                If Q6_ColorFinish_InteriorColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", rParentQG, Q6_ColorFinish_InteriorColor)
                If Q7_ColorFinish_InteriorPostColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Post Color", rParentQG, Q7_ColorFinish_InteriorPostColor)
            End If
            If Q2_ColorFinish_Paint IsNot Nothing Then QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            If Q3_ColorFinish_FrameOptionsColor IsNot Nothing Then QV3_ColorFinish_FrameOptionsColorAnswer = Q3_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            If Q4_ColorFinish_PaintColor IsNot Nothing Then QV4_ColorFinish_PaintColorAnswer = Q4_ColorFinish_PaintColor.CurrentAnswerBackendName
            If Q5_ColorFinish_InteriorPaintColor IsNot Nothing Then QV5_ColorFinish_InteriorPaintColorAnswer = Q5_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            If Q6_ColorFinish_InteriorColor IsNot Nothing Then QV6_ColorFinish_InteriorColorAnswer = Q6_ColorFinish_InteriorColor.CurrentAnswerBackendName
            If Q7_ColorFinish_InteriorPostColor IsNot Nothing Then QV7_ColorFinish_InteriorPostColorAnswer = Q7_ColorFinish_InteriorPostColor.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds seven Boolean flag pairs plus the Unit Type and Sidelite Panel questions of one
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNAIV709
        Public oWindow As AWindow
        ''' <summary>
        ''' Each CFNotSet_ flag starts True while its CF_ partner starts False. The constructor
        ''' changes none of them, so every new instance begins with all seven pairs in that state.
        ''' </summary>
        Public CFNotSet_IsSideliteCutSlab As Boolean = True
        Public CF_IsSideliteCutSlab As Boolean
        Public CFNotSet_HasCustomLeftSidelite As Boolean = True
        Public CF_HasCustomLeftSidelite As Boolean
        Public CFNotSet_HasCustomRightSidelite As Boolean = True
        Public CF_HasCustomRightSidelite As Boolean
        Public CFNotSet_HasLeftSidelite As Boolean = True
        Public CF_HasLeftSidelite As Boolean
        Public CFNotSet_HasRightSidelite As Boolean = True
        Public CF_HasRightSidelite As Boolean
        Public CFNotSet_IsParentModularRightSidelite As Boolean = True
        Public CF_IsParentModularRightSidelite As Boolean
        Public CFNotSet_IsParentModularLeftSidelite As Boolean = True
        Public CF_IsParentModularLeftSidelite As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Q3_UnitType_DirectSetSideliteOptions As Question
        Public QV3_UnitType_DirectSetSideliteOptionsAnswer As String
        ''' <summary>
        ''' Reads the two Unit Type questions. Either one is searched for on the parent window when
        ''' it is missing locally, and its answer is copied only when it was found.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
                Q3_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim rParentQG As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", rParentQG, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_DirectSetSideliteOptions Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", rParentQG, Q3_UnitType_DirectSetSideliteOptions)
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_DirectSetSideliteOptions IsNot Nothing Then QV3_UnitType_DirectSetSideliteOptionsAnswer = Q3_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The fields for the second initializer are declared next to it. Group4 is looked up
        ''' independently of Group1, so either may be Nothing while the other is set.
        ''' </summary>
        Public Group4_SidelitePanel As QuestionGroup
        Public Q5_SidelitePanel_SideliteCustomSlabMadeToOrder As Question
        Public QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String
        ''' <summary>
        ''' Same local-then-parent lookup, applied to the single Sidelite Custom Slab Made To Order
        ''' question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return
            Group4_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group4_SidelitePanel IsNot Nothing Then
                Q5_SidelitePanel_SideliteCustomSlabMadeToOrder = Group4_SidelitePanel.Questions("Sidelite Custom Slab Made To Order")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim rParentQG As QuestionGroup = Nothing
                If Q5_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", rParentQG, Q5_SidelitePanel_SideliteCustomSlabMadeToOrder)
            End If
            If Q5_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Q5_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' InitQuestions1 and InitQuestions2 write disjoint fields and read only the window, so
        ''' swapping their call order would not change the resulting snapshot.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the window and two flag pairs. The constructor performs no lookups at all.
    ''' </summary>
    Private Class WindowInfo_WNAIV698
        Public oWindow As AWindow
        ''' <summary>
        ''' Both pairs start with the NotSet flag True and the value False.
        ''' </summary>
        Public CFNotSet_ICAP28 As Boolean = True
        Public CF_ICAP28 As Boolean
        Public CFNotSet_ICAP432 As Boolean = True
        Public CF_ICAP432 As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of one dimension, Panel Width, together with its numeric value.
    ''' </summary>
    Private Class WindowInfo_WNAIV679
        Public oWindow As AWindow
        Public D1_PanelWidthFree As Dimension
        ''' <summary>
        ''' The value -1 marks a width that was not read: it stays -1 when the window is Nothing or
        ''' the dimension is not found. For example, a found Panel Width whose Value is 36 sets this
        ''' field to 36.
        ''' </summary>
        Public DV1_PanelWidthValue As Single = -1
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then Return
            oWindow.FindDimension("Panel Width", D1_PanelWidthFree)
            If D1_PanelWidthFree IsNot Nothing Then DV1_PanelWidthValue = D1_PanelWidthFree.Value
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the single Unit Type / Slab Material question and its answer.
    ''' </summary>
    Private Class WindowInfo_WNAIV57
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SlabMaterial As Question
        Public QV2_UnitType_SlabMaterialAnswer As String
        ''' <summary>
        ''' Looks the question up in the window's own Unit Type group first, then on the parent
        ''' window if it is still Nothing. The backend answer name is copied only when the question
        ''' was found.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
            If oWindow.ParentWindow IsNot Nothing Then
                Dim rParentQG As QuestionGroup = Nothing
                If Q2_UnitType_SlabMaterial Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", rParentQG, Q2_UnitType_SlabMaterial)
            End If
            If Q2_UnitType_SlabMaterial IsNot Nothing Then QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Collects the product type, the door and sidelite custom-slab questions, and two width
    ''' dimensions of one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV51
        Public oWindow As AWindow
        ''' <summary>
        ''' Explicitly initialized to Nothing, which gives this field its type's default value. It
        ''' keeps that default when the window is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_CustomSlabMadeToOrder As Question
        Public QV4_DoorPanel_CustomSlabMadeToOrderAnswer As String
        Public Group5_SidelitePanel As QuestionGroup
        Public Q6_SidelitePanel_SideliteCustomSlabMadeToOrder As Question
        Public QV6_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String
        Public D1_CallWidthFree As Dimension
        ''' <summary>
        ''' Both width values start at -1 and keep it for any dimension that is not found. One width
        ''' can therefore be -1 while the other holds a real value.
        ''' </summary>
        Public DV1_CallWidthValue As Single = -1
        Public D2_PanelWidthFree As Dimension
        Public DV2_PanelWidthValue As Single = -1
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group3_DoorPanel IsNot Nothing Then Q4_DoorPanel_CustomSlabMadeToOrder = Group3_DoorPanel.Questions("Custom Slab Made To Order")
            If oWindow.ParentWindow IsNot Nothing Then
                Dim rParentQG As QuestionGroup = Nothing
                If Q4_DoorPanel_CustomSlabMadeToOrder Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", rParentQG, Q4_DoorPanel_CustomSlabMadeToOrder)
            End If
            If Q4_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then QV4_DoorPanel_CustomSlabMadeToOrderAnswer = Q4_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return
            Group5_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group5_SidelitePanel IsNot Nothing Then Q6_SidelitePanel_SideliteCustomSlabMadeToOrder = Group5_SidelitePanel.Questions("Sidelite Custom Slab Made To Order")
            If oWindow.ParentWindow IsNot Nothing Then
                Dim rParentQG As QuestionGroup = Nothing
                If Q6_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", rParentQG, Q6_SidelitePanel_SideliteCustomSlabMadeToOrder)
            End If
            If Q6_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then QV6_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Q6_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then Return
            oWindow.FindDimension("Call Width", D1_CallWidthFree)
            If D1_CallWidthFree IsNot Nothing Then DV1_CallWidthValue = D1_CallWidthFree.Value
            oWindow.FindDimension("Panel Width", D2_PanelWidthFree)
            If D2_PanelWidthFree IsNot Nothing Then DV2_PanelWidthValue = D2_PanelWidthFree.Value
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the window and one flag pair. Both flags keep their declared defaults after
    ''' construction.
    ''' </summary>
    Private Class WindowInfo_WNAIV383
        Public oWindow As AWindow
        Public CFNotSet_IsGlassMouldingShaped As Boolean = True
        Public CF_IsGlassMouldingShaped As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Holds the window and a single flag pair whose NotSet flag starts True. Nothing else is
    ''' computed at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIV124
        Public oWindow As AWindow
        Public CFNotSet_ICAP223 As Boolean = True
        Public CF_ICAP223 As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV125
        ''' <summary>
        ''' Door Panel and Sidelite Panel fields of this snapshot. The four FreeNumeric questions
        ''' have no matching answer string fields, unlike the other questions here.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Declared without an initializer, so iPType holds its type's default until
        ''' InitOtherFields assigns the window's product type.
        ''' </summary>
        Public iPType As ProductTypes
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassSize As Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Q5_DoorPanel_SteelSlabStyle As Question
        Public QV5_DoorPanel_SteelSlabStyleAnswer As String
        Public Q7_DoorPanel_CustomDoorGlassSizeFreeNumeric As Question
        Public Q8_DoorPanel_CustomDoorGlassHeightFreeNumeric As Question
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q6_SidelitePanel_SteelSideliteStyle As Question
        Public QV6_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q9_SidelitePanel_SideliteCustomGlassSizeFreeNumeric As Question
        Public Q10_SidelitePanel_SideliteCustomGlassHeightFreeNumeric As Question
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub
    End Class

End Class
