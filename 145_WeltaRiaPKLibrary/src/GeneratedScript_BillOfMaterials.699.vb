Imports System
Imports ZALDETIA.Components
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Holds one unit's three frame-material questions and their backend answer names, looked
    ''' up once in the constructor. Each question is looked up on this unit first, then on its
    ''' parent.
    ''' </summary>
    Private Class WindowInfo_WNAIV232
        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.None
        ''' <summary>
        ''' CF_HasOutswingMainWindow starts False while CFNotSet_HasOutswingMainWindow starts
        ''' True. The CF_ and CFNotSet_ pairs below start the same way.
        ''' </summary>
        Public CFNotSet_HasOutswingMainWindow As Boolean = True
        Public CF_HasOutswingMainWindow As Boolean

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' ProductType is copied once at construction, so a later change on the window is
            ' not reflected here.
            iPType = oWindow.ProductType
        End Sub

        'QG [Group1_Frame]: Interior Frame Material, Exterior Frame Material, Transom Frame Material
        Public Group1_Frame As QuestionGroup                      'Frame
        Public Q2_Frame_InteriorFrameMaterial As Question         'Interior Frame Material
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As Question         'Exterior Frame Material
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
        Public Q4_Frame_TransomFrameMaterial As Question          'Transom Frame Material
        Public QV4_Frame_TransomFrameMaterialAnswer As String
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean

        'QG [Group1_Frame]: Interior Frame Material, Exterior Frame Material, Transom Frame Material
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' Exiting here leaves every question and answer field Nothing. Code reading the
            ' answer strings must handle Nothing for a missing window as well as for a missing
            ' question.
            If oWindow Is Nothing Then Exit Sub

            'QG [Group1_Frame]: Interior Frame Material, Exterior Frame Material, Transom Frame Material
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group1_Frame Is Nothing) Then
                ' These names are lookup keys and must match the configurator's text exactly.
                ' The same strings appear again in the parent fallback below, so a rename made
                ' in one place only would make local and inherited lookups disagree.
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Q3_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q4_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' QGTemp is shared by all three lookups and is never read afterwards here. So
                ' Group1_Frame keeps naming this unit's own group, or Nothing, even when the
                ' questions come from the parent. Don't use the group field to tell where a
                ' question was found.
                Dim QGTemp As QuestionGroup = Nothing
                ' A question is taken from the parent only when this unit's own Frame group
                ' lacks it. The check is made one question at a time, so a unit can mix its
                ' own answers with inherited ones. If the Frame group is missing here, all
                ' three lookups go to the parent.
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", QGTemp, Q2_Frame_InteriorFrameMaterial)
                If Q3_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", QGTemp, Q3_Frame_ExteriorFrameMaterial)
                If Q4_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", QGTemp, Q4_Frame_TransomFrameMaterial)
            End If

            ' Answers are read only after the parent fallback. If this block moved above it,
            ' any question inherited from the parent would leave its answer string Nothing. An
            ' answer also stays Nothing when neither this unit nor its parent has the
            ' question.
            If (Not Q2_Frame_InteriorFrameMaterial Is Nothing) Then QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q3_Frame_ExteriorFrameMaterial Is Nothing) Then QV3_Frame_ExteriorFrameMaterialAnswer = Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q4_Frame_TransomFrameMaterial Is Nothing) Then QV4_Frame_TransomFrameMaterialAnswer = Q4_Frame_TransomFrameMaterial.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
        End Sub

        ''' <summary>
        ''' Passing Nothing does not throw. iPType then stays ProductTypes.None, and every
        ''' question and answer field stays Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitQuestions1 does not read iPType, so these two steps do not depend on each
            ' other's order.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same layout and lookup order as WindowInfo_WNAIV232, applied to six questions in the
    ''' "Color / Finish" group.
    ''' </summary>
    Private Class WindowInfo_WNAIV264
        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.None
        Public CFNotSet_HasOutswingMainWindow As Boolean = True
        Public CF_HasOutswingMainWindow As Boolean

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Same as the Frame class: ProductType is copied once, and stays ProductTypes.None
            ' for a Nothing window.
            iPType = oWindow.ProductType
        End Sub

        'QG [Group1_ColorFinish]: Paint, Frame Options Color, Paint Color, Interior Paint Color, Interior Color, Interior Frame Paint Colors
        Public Group1_ColorFinish As QuestionGroup                      'Color / Finish
        Public Q2_ColorFinish_Paint As Question                         'Paint
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q3_ColorFinish_FrameOptionsColor As Question             'Frame Options Color
        Public QV3_ColorFinish_FrameOptionsColorAnswer As String
        Public Q4_ColorFinish_PaintColor As Question                    'Paint Color
        Public QV4_ColorFinish_PaintColorAnswer As String
        Public Q5_ColorFinish_InteriorPaintColor As Question            'Interior Paint Color
        Public QV5_ColorFinish_InteriorPaintColorAnswer As String
        Public Q6_ColorFinish_InteriorColor As Question                 'Interior Color
        Public QV6_ColorFinish_InteriorColorAnswer As String
        Public Q7_ColorFinish_InteriorFramePaintColors As Question      'Interior Frame Paint Colors
        Public QV7_ColorFinish_InteriorFramePaintColorsAnswer As String

        'QG [Group1_ColorFinish]: Paint, Frame Options Color, Paint Color, Interior Paint Color, Interior Color, Interior Frame Paint Colors
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' Exiting here leaves all six colour answers Nothing, as does a question found
            ' neither here nor on the parent.
            If oWindow Is Nothing Then Exit Sub

            'QG [Group1_ColorFinish]: Paint, Frame Options Color, Paint Color, Interior Paint Color, Interior Color, Interior Frame Paint Colors
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If (Not Group1_ColorFinish Is Nothing) Then
                ' The key is "Color / Finish", with spaces around the slash. It must match in
                ' both the local lookup and the parent fallback below.
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q3_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
                Q4_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
                Q5_ColorFinish_InteriorPaintColor = Group1_ColorFinish.Questions("Interior Paint Color")
                Q6_ColorFinish_InteriorColor = Group1_ColorFinish.Questions("Interior Color")
                Q7_ColorFinish_InteriorFramePaintColors = Group1_ColorFinish.Questions("Interior Frame Paint Colors")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' Same per-question fallback as the Frame lookup. Group1_ColorFinish still
                ' names only this unit's own group, whichever window each question came from.
                Dim QGTemp As QuestionGroup = Nothing
                If Q2_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", QGTemp, Q2_ColorFinish_Paint)
                If Q3_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", QGTemp, Q3_ColorFinish_FrameOptionsColor)
                If Q4_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", QGTemp, Q4_ColorFinish_PaintColor)
                If Q5_ColorFinish_InteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", QGTemp, Q5_ColorFinish_InteriorPaintColor)
                If Q6_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", QGTemp, Q6_ColorFinish_InteriorColor)
                If Q7_ColorFinish_InteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Frame Paint Colors", QGTemp, Q7_ColorFinish_InteriorFramePaintColors)
            End If

            ' Each answer is copied once, when the object is built. Changing the answer on the
            ' question later does not update these strings, so build a new object after the
            ' configuration changes.
            If (Not Q2_ColorFinish_Paint Is Nothing) Then QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q3_ColorFinish_FrameOptionsColor Is Nothing) Then QV3_ColorFinish_FrameOptionsColorAnswer = Q3_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q4_ColorFinish_PaintColor Is Nothing) Then QV4_ColorFinish_PaintColorAnswer = Q4_ColorFinish_PaintColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q5_ColorFinish_InteriorPaintColor Is Nothing) Then QV5_ColorFinish_InteriorPaintColorAnswer = Q5_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q6_ColorFinish_InteriorColor Is Nothing) Then QV6_ColorFinish_InteriorColorAnswer = Q6_ColorFinish_InteriorColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q7_ColorFinish_InteriorFramePaintColors Is Nothing) Then QV7_ColorFinish_InteriorFramePaintColorsAnswer = Q7_ColorFinish_InteriorFramePaintColors.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
        End Sub

        ''' <summary>
        ''' Same Nothing handling as the other constructor: iPType stays ProductTypes.None and
        ''' all six answers stay Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV34
        ''' <summary>
        ''' Holds one unit's questions and backend answer names for the colour/finish, unit
        ''' type, door panel and sidelite groups. Each InitQuestions method fills one group and
        ''' checks oWindow for Nothing on its own.
        ''' </summary>
        Public oWindow As AWindow

        'QG [Group1_ColorFinish]: Paint, Paint Color, Interior Paint Color, Interior Color, Exterior Paint Color, Exterior Color, Interior Glass Moulding Paint Colors, Exterior Glass Moulding Paint Colors, Interior Glass Moulding Painting, Stain, Staining mode, Interior Stain Color, Factory Stain Color, Interior Fiberglass Slab Painting
        Public Group1_ColorFinish As QuestionGroup                      'Color / Finish
        ''' <summary>
        ''' The number in each field name is not the question's position within its group. This
        ''' group uses 2, 3, 6, 8 and upward, while 5 and 7 sit under Unit Type, so rely on the
        ''' names rather than the numbers.
        ''' </summary>
        Public Q2_ColorFinish_Paint As Question                         'Paint
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q3_ColorFinish_PaintColor As Question                    'Paint Color
        Public QV3_ColorFinish_PaintColorAnswer As String
        Public Q6_ColorFinish_InteriorPaintColor As Question            'Interior Paint Color
        Public QV6_ColorFinish_InteriorPaintColorAnswer As String
        Public Q8_ColorFinish_InteriorColor As Question                 'Interior Color
        Public QV8_ColorFinish_InteriorColorAnswer As String
        Public Q9_ColorFinish_ExteriorPaintColor As Question            'Exterior Paint Color
        Public QV9_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q10_ColorFinish_ExteriorColor As Question                'Exterior Color
        Public QV10_ColorFinish_ExteriorColorAnswer As String
        Public Q11_ColorFinish_InteriorGlassMouldingPaintColors As Question 'Interior Glass Moulding Paint Colors
        Public QV11_ColorFinish_InteriorGlassMouldingPaintColorsAnswer As String
        Public Q12_ColorFinish_ExteriorGlassMouldingPaintColors As Question 'Exterior Glass Moulding Paint Colors
        Public QV12_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer As String
        Public Q24_ColorFinish_InteriorGlassMouldingPainting As Question 'Interior Glass Moulding Painting
        Public QV24_ColorFinish_InteriorGlassMouldingPaintingAnswer As String
        Public Q25_ColorFinish_Stain As Question                        'Stain
        Public QV25_ColorFinish_StainAnswer As String
        Public Q26_ColorFinish_Stainingmode As Question                 'Staining mode
        Public QV26_ColorFinish_StainingmodeAnswer As String
        Public Q28_ColorFinish_InteriorStainColor As Question           'Interior Stain Color
        Public QV28_ColorFinish_InteriorStainColorAnswer As String
        Public Q29_ColorFinish_FactoryStainColor As Question            'Factory Stain Color
        Public QV29_ColorFinish_FactoryStainColorAnswer As String
        Public Q30_ColorFinish_InteriorFiberglassSlabPainting As Question 'Interior Fiberglass Slab Painting
        Public QV30_ColorFinish_InteriorFiberglassSlabPaintingAnswer As String

        ''' <summary>
        ''' Looks up the fourteen Color / Finish questions. Each one is tried on this unit first
        ''' and on the parent only if missing here.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            'QG [Group1_ColorFinish]: Paint, Paint Color, Interior Paint Color, Interior Color, Exterior Paint Color, Exterior Color, Interior Glass Moulding Paint Colors, Exterior Glass Moulding Paint Colors, Interior Glass Moulding Painting, Stain, Staining mode, Interior Stain Color, Factory Stain Color, Interior Fiberglass Slab Painting
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            ' If the local group is missing, every question below stays Nothing and is then
            ' sought on the parent, provided one exists.
            If (Not Group1_ColorFinish Is Nothing) Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q3_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
                Q6_ColorFinish_InteriorPaintColor = Group1_ColorFinish.Questions("Interior Paint Color")
                Q8_ColorFinish_InteriorColor = Group1_ColorFinish.Questions("Interior Color")
                Q9_ColorFinish_ExteriorPaintColor = Group1_ColorFinish.Questions("Exterior Paint Color")
                Q10_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
                Q11_ColorFinish_InteriorGlassMouldingPaintColors = Group1_ColorFinish.Questions("Interior Glass Moulding Paint Colors")
                Q12_ColorFinish_ExteriorGlassMouldingPaintColors = Group1_ColorFinish.Questions("Exterior Glass Moulding Paint Colors")
                Q24_ColorFinish_InteriorGlassMouldingPainting = Group1_ColorFinish.Questions("Interior Glass Moulding Painting")
                Q25_ColorFinish_Stain = Group1_ColorFinish.Questions("Stain")
                Q26_ColorFinish_Stainingmode = Group1_ColorFinish.Questions("Staining mode")
                Q28_ColorFinish_InteriorStainColor = Group1_ColorFinish.Questions("Interior Stain Color")
                Q29_ColorFinish_FactoryStainColor = Group1_ColorFinish.Questions("Factory Stain Color")
                Q30_ColorFinish_InteriorFiberglassSlabPainting = Group1_ColorFinish.Questions("Interior Fiberglass Slab Painting")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' The fallback covers each of the fourteen questions separately, so a partly
                ' filled local group still inherits only the questions it lacks.
                Dim QGTemp As QuestionGroup = Nothing
                If Q2_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", QGTemp, Q2_ColorFinish_Paint)
                If Q3_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", QGTemp, Q3_ColorFinish_PaintColor)
                If Q6_ColorFinish_InteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", QGTemp, Q6_ColorFinish_InteriorPaintColor)
                If Q8_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", QGTemp, Q8_ColorFinish_InteriorColor)
                If Q9_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", QGTemp, Q9_ColorFinish_ExteriorPaintColor)
                If Q10_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", QGTemp, Q10_ColorFinish_ExteriorColor)
                If Q11_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Paint Colors", QGTemp, Q11_ColorFinish_InteriorGlassMouldingPaintColors)
                If Q12_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Paint Colors", QGTemp, Q12_ColorFinish_ExteriorGlassMouldingPaintColors)
                If Q24_ColorFinish_InteriorGlassMouldingPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Painting", QGTemp, Q24_ColorFinish_InteriorGlassMouldingPainting)
                If Q25_ColorFinish_Stain Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain", QGTemp, Q25_ColorFinish_Stain)
                If Q26_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", QGTemp, Q26_ColorFinish_Stainingmode)
                If Q28_ColorFinish_InteriorStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Stain Color", QGTemp, Q28_ColorFinish_InteriorStainColor)
                If Q29_ColorFinish_FactoryStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Factory Stain Color", QGTemp, Q29_ColorFinish_FactoryStainColor)
                If Q30_ColorFinish_InteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Fiberglass Slab Painting", QGTemp, Q30_ColorFinish_InteriorFiberglassSlabPainting)
            End If

            ' Stain and paint answers are read independently. Any of them can be Nothing while
            ' others hold values, depending on which questions this unit or its parent
            ' carries.
            If (Not Q2_ColorFinish_Paint Is Nothing) Then QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q3_ColorFinish_PaintColor Is Nothing) Then QV3_ColorFinish_PaintColorAnswer = Q3_ColorFinish_PaintColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q6_ColorFinish_InteriorPaintColor Is Nothing) Then QV6_ColorFinish_InteriorPaintColorAnswer = Q6_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q8_ColorFinish_InteriorColor Is Nothing) Then QV8_ColorFinish_InteriorColorAnswer = Q8_ColorFinish_InteriorColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q9_ColorFinish_ExteriorPaintColor Is Nothing) Then QV9_ColorFinish_ExteriorPaintColorAnswer = Q9_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q10_ColorFinish_ExteriorColor Is Nothing) Then QV10_ColorFinish_ExteriorColorAnswer = Q10_ColorFinish_ExteriorColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q11_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing) Then QV11_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = Q11_ColorFinish_InteriorGlassMouldingPaintColors.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q12_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing) Then QV12_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = Q12_ColorFinish_ExteriorGlassMouldingPaintColors.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q24_ColorFinish_InteriorGlassMouldingPainting Is Nothing) Then QV24_ColorFinish_InteriorGlassMouldingPaintingAnswer = Q24_ColorFinish_InteriorGlassMouldingPainting.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q25_ColorFinish_Stain Is Nothing) Then QV25_ColorFinish_StainAnswer = Q25_ColorFinish_Stain.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q26_ColorFinish_Stainingmode Is Nothing) Then QV26_ColorFinish_StainingmodeAnswer = Q26_ColorFinish_Stainingmode.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q28_ColorFinish_InteriorStainColor Is Nothing) Then QV28_ColorFinish_InteriorStainColorAnswer = Q28_ColorFinish_InteriorStainColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q29_ColorFinish_FactoryStainColor Is Nothing) Then QV29_ColorFinish_FactoryStainColorAnswer = Q29_ColorFinish_FactoryStainColor.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q30_ColorFinish_InteriorFiberglassSlabPainting Is Nothing) Then QV30_ColorFinish_InteriorFiberglassSlabPaintingAnswer = Q30_ColorFinish_InteriorFiberglassSlabPainting.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
        End Sub

        'QG [Group4_UnitType]: Swing Orientation, Unit Type, Slab Material, Fiberglass Door Texture
        Public Group4_UnitType As QuestionGroup                         'Unit Type
        ''' <summary>
        ''' Unit Type questions keep the same question-then-answer field pairing as the colour
        ''' fields above. Each answer string is filled only if its question is found.
        ''' </summary>
        Public Q5_UnitType_SwingOrientation As Question                 'Swing Orientation
        Public QV5_UnitType_SwingOrientationAnswer As String
        Public Q7_UnitType_UnitType As Question                         'Unit Type
        Public QV7_UnitType_UnitTypeAnswer As String
        Public Q27_UnitType_SlabMaterial As Question                    'Slab Material
        Public QV27_UnitType_SlabMaterialAnswer As String
        Public Q31_UnitType_FiberglassDoorTexture As Question           'Fiberglass Door Texture
        Public QV31_UnitType_FiberglassDoorTextureAnswer As String

        'QG [Group4_UnitType]: Swing Orientation, Unit Type, Slab Material, Fiberglass Door Texture
        <JitInPKCaching()> Private Sub InitQuestions2()
            ' This group's lookups do not depend on InitQuestions1. A Nothing window leaves
            ' all four Unit Type answers Nothing.
            If oWindow Is Nothing Then Exit Sub

            'QG [Group4_UnitType]: Swing Orientation, Unit Type, Slab Material, Fiberglass Door Texture
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            ' If the local Unit Type group is missing, all four questions are sought on the
            ' parent instead.
            If (Not Group4_UnitType Is Nothing) Then
                Q5_UnitType_SwingOrientation = Group4_UnitType.Questions("Swing Orientation")
                Q7_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
                Q27_UnitType_SlabMaterial = Group4_UnitType.Questions("Slab Material")
                Q31_UnitType_FiberglassDoorTexture = Group4_UnitType.Questions("Fiberglass Door Texture")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' Same per-question parent fallback as the other groups. Group4_UnitType keeps
                ' only this unit's own group.
                Dim QGTemp As QuestionGroup = Nothing
                If Q5_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", QGTemp, Q5_UnitType_SwingOrientation)
                ' "Unit Type" is both the group name and the name of a question inside it, so
                ' both arguments carry the same text on purpose.
                If Q7_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QGTemp, Q7_UnitType_UnitType)
                If Q27_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", QGTemp, Q27_UnitType_SlabMaterial)
                If Q31_UnitType_FiberglassDoorTexture Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", QGTemp, Q31_UnitType_FiberglassDoorTexture)
            End If

            ' Swing orientation and the other Unit Type answers are read after the fallback,
            ' so inherited questions still supply an answer.
            If (Not Q5_UnitType_SwingOrientation Is Nothing) Then QV5_UnitType_SwingOrientationAnswer = Q5_UnitType_SwingOrientation.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q7_UnitType_UnitType Is Nothing) Then QV7_UnitType_UnitTypeAnswer = Q7_UnitType_UnitType.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q27_UnitType_SlabMaterial Is Nothing) Then QV27_UnitType_SlabMaterialAnswer = Q27_UnitType_SlabMaterial.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q31_UnitType_FiberglassDoorTexture Is Nothing) Then QV31_UnitType_FiberglassDoorTextureAnswer = Q31_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
        End Sub

        'QG [Group13_DoorPanel]: Standard Glazing Method, Novatech Glass Name, Specialty Glass Name, Verre Select Glass Name, Glass Moulding
        Public Group13_DoorPanel As QuestionGroup                       'Door Panel
        Public Q14_DoorPanel_StandardGlazingMethod As Question          'Standard Glazing Method
        Public QV14_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q15_DoorPanel_NovatechGlassName As Question              'Novatech Glass Name
        Public QV15_DoorPanel_NovatechGlassNameAnswer As String
        Public Q16_DoorPanel_SpecialtyGlassName As Question            'Specialty Glass Name
        Public QV16_DoorPanel_SpecialtyGlassNameAnswer As String
        Public Q17_DoorPanel_VerreSelectGlassName As Question           'Verre Select Glass Name
        Public QV17_DoorPanel_VerreSelectGlassNameAnswer As String
        Public Q22_DoorPanel_GlassMoulding As Question                  'Glass Moulding
        Public QV22_DoorPanel_GlassMouldingAnswer As String

        'QG [Group13_DoorPanel]: Standard Glazing Method, Novatech Glass Name, Specialty Glass Name, Verre Select Glass Name, Glass Moulding
        <JitInPKCaching()> Private Sub InitQuestions3()
            ' A Nothing window leaves all five Door Panel answers Nothing.
            If oWindow Is Nothing Then Exit Sub

            'QG [Group13_DoorPanel]: Standard Glazing Method, Novatech Glass Name, Specialty Glass Name, Verre Select Glass Name, Glass Moulding
            Group13_DoorPanel = oWindow.QuestionGroups("Door Panel")
            ' If the local Door Panel group is missing, all five questions are sought on the
            ' parent instead.
            If (Not Group13_DoorPanel Is Nothing) Then
                Q14_DoorPanel_StandardGlazingMethod = Group13_DoorPanel.Questions("Standard Glazing Method")
                Q15_DoorPanel_NovatechGlassName = Group13_DoorPanel.Questions("Novatech Glass Name")
                Q16_DoorPanel_SpecialtyGlassName = Group13_DoorPanel.Questions("Specialty Glass Name")
                Q17_DoorPanel_VerreSelectGlassName = Group13_DoorPanel.Questions("Verre Select Glass Name")
                Q22_DoorPanel_GlassMoulding = Group13_DoorPanel.Questions("Glass Moulding")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' Each of the five Door Panel questions falls back to the parent on its own. A
                ' unit can hold its own glazing method while inheriting a glass name, or the
                ' reverse.
                Dim QGTemp As QuestionGroup = Nothing
                If Q14_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", QGTemp, Q14_DoorPanel_StandardGlazingMethod)
                If Q15_DoorPanel_NovatechGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Novatech Glass Name", QGTemp, Q15_DoorPanel_NovatechGlassName)
                If Q16_DoorPanel_SpecialtyGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Specialty Glass Name", QGTemp, Q16_DoorPanel_SpecialtyGlassName)
                If Q17_DoorPanel_VerreSelectGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Verre Select Glass Name", QGTemp, Q17_DoorPanel_VerreSelectGlassName)
                If Q22_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", QGTemp, Q22_DoorPanel_GlassMoulding)
            End If

            ' The three glass-name answers are separate strings, and any number of them may be
            ' Nothing at once, so code choosing among them must check each.
            If (Not Q14_DoorPanel_StandardGlazingMethod Is Nothing) Then QV14_DoorPanel_StandardGlazingMethodAnswer = Q14_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q15_DoorPanel_NovatechGlassName Is Nothing) Then QV15_DoorPanel_NovatechGlassNameAnswer = Q15_DoorPanel_NovatechGlassName.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q16_DoorPanel_SpecialtyGlassName Is Nothing) Then QV16_DoorPanel_SpecialtyGlassNameAnswer = Q16_DoorPanel_SpecialtyGlassName.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q17_DoorPanel_VerreSelectGlassName Is Nothing) Then QV17_DoorPanel_VerreSelectGlassNameAnswer = Q17_DoorPanel_VerreSelectGlassName.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
            If (Not Q22_DoorPanel_GlassMoulding Is Nothing) Then QV22_DoorPanel_GlassMouldingAnswer = Q22_DoorPanel_GlassMoulding.CurrentAnswerBackendName 'backend needed for taking care of white/black for sidecuttaken
        End Sub

        'QG [Group18_SidelitePanel]: Sidelite Novatech Glass Name, Sidelite Specialty Glass Name, Sidelite Verre Select Glass Name, Sidelite Glass Moulding
        Public Group18_SidelitePanel As QuestionGroup                   'Sidelite Panel
        ''' <summary>
        ''' Each sidelite question is paired with an answer string, as in the Door Panel group,
        ''' and the answer stays Nothing until a value is assigned.
        ''' </summary>
        Public Q19_SidelitePanel_SideliteNovatechGlassName As Question  'Sidelite Novatech Glass Name
        Public QV19_SidelitePanel_SideliteNovatechGlassNameAnswer As String
        Public Q20_SidelitePanel_SideliteSpecialtyGlassName As Question 'Sidelite Specialty Glass Name
        Public QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer As String
        Public Q21_SidelitePanel_SideliteVerreSelectGlassName As Question 'Sidelite Verre Select Glass Name
        Public QV21_SidelitePanel_SideliteVerreSelectGlassNameAnswer As String
        Public Q23_SidelitePanel_SideliteGlassMoulding As Question      'Sidelite Glass Moulding
        Public QV23_SidelitePanel_SideliteGlassMouldingAnswer As String
    End Class
End Class
