' Each nested class takes one AWindow or AGrilleApp and, in its constructor, copies product data,
' question answers and dimension values into public fields. Later code can then read plain values
' without looking them up again. Question lookups run in three phases. The first is an indexed
' lookup in the window's own group by question text. The second is ParentWindow.FindQuestion, run
' only for questions still Nothing. The last copies answers, but only from questions that were
' found. A field that nothing fills keeps its initializer (Nothing, 0 or -1), and that is how a
' reader tells that a lookup found nothing. Option Strict Off permits the implicit conversions
' used in this script.
Option Strict Off
Imports ZALDETIA.Language.RPNEvaluator
Imports ZALDETIA.Language.RPNTokens
Imports ZALDETIA.Language.RPNExecutors
Imports ZALDETIA.Language.RPNForthOperators
Imports System.Globalization.CultureInfo
Imports WeltaRia.PKNonCSLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Class: WindowInfo_WNPIV15"
    Partial Private Class WindowInfo_WNPIV15

        ''' <summary>
        ''' Both type fields start at ProductTypes.None, so a reader that sees None cannot tell an
        ''' unset field from a window whose type really is None.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.None
        Public iBasePType As ProductTypes = ProductTypes.None

        '
        ' CheckFail variables
        '

        Public CFNotSet_A15I709Cs As Boolean = True
        ''' <summary>
        ''' These flags start True, whereas the CFNotSet_ fields in WindowInfo_WNPIV267 have no
        ''' initializer and so start at the Boolean default False.
        ''' </summary>
        Public CFNotSet_A16I709Cs As Boolean = True
        Public CFNotSet_IsSillWithHorn As Boolean = True
        Public CFNotSet_AcI631Cmo As Boolean = True
        Public CFNotSet_AcI1038CRen As Boolean = True
        Public CFNotSet_IsClientM8733 As Boolean = True
        Public CFNotSet_IsToplitePresent As Boolean = True

        '
        ' Questions
        '

        ' (QuestionText = Jamb Width)

        ' (QuestionText = Base Sill Depth)

        ' (QuestionText = Base Sill Depth)
        Public QV4_Frame_BaseSillDepthFloatValue As Single = -1

        ' (QuestionText = Other Jamb Extension Width)

        ' (QuestionText = Sill Depth)

        ' (QuestionText = Brickmould or Nail Fin)

        ' (QuestionText = Complete Door)

        ' (QuestionText = Interior Frame Material)

        ' (QuestionText = Luma Extension Material)

        ' (QuestionText = Operating Panel (Exterior View))

        '
        ' Dimensions
        '

        Public DV10_CallWidthValue As Single = -1

        ''' <summary>
        ''' Fills the Frame-group question references and then their answers. It follows the
        ''' local-then-parent-then-copy order, so a question present on this window always takes
        ''' precedence over the parent's copy.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' With no window, the method exits here and every field keeps its initializer. For
            ' example, QV4_Frame_BaseSillDepthFloatValue stays -1.
            If oWindow Is Nothing Then Exit Sub

            ' If the window has no "Frame" group, this block is skipped and all nine references
            ' are left for the parent fallback below.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_BaseSillDepth = Group1_Frame.Questions("Base Sill Depth")
                ' The same question text is fetched a second time into a separate field. The
                ' reference on the line above is read as a backend answer name and this one as a
                ' float value, giving both views of one question.
                Q4_Frame_BaseSillDepthFreeNumeric = Group1_Frame.Questions("Base Sill Depth")
                Q5_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q6_Frame_SillDepth = Group1_Frame.Questions("Sill Depth")
                Q7_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
                Q11_Frame_CompleteDoor = Group1_Frame.Questions("Complete Door")
                Q12_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Q13_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If

            ' The fallback only runs when a parent window exists. Each FindQuestion call is
            ' guarded, so only references still Nothing after the local pass are searched for.
            If Not oWindow.ParentWindow Is Nothing Then
                ' qg is one scratch variable passed to every FindQuestion call. Its value is never
                ' read afterwards in this method.
                Dim qg As QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", qg, Q2_Frame_JambWidth)
                End If
                If Q3_Frame_BaseSillDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Sill Depth", qg, Q3_Frame_BaseSillDepth)
                End If
                If Q4_Frame_BaseSillDepthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Sill Depth", qg, Q4_Frame_BaseSillDepthFreeNumeric)
                End If
                If Q5_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", qg, Q5_Frame_OtherJambExtensionWidth)
                End If
                If Q6_Frame_SillDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", qg, Q6_Frame_SillDepth)
                End If
                If Q7_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", qg, Q7_Frame_BrickmouldorNailFin)
                End If
                If Q11_Frame_CompleteDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", qg, Q11_Frame_CompleteDoor)
                End If
                If Q12_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", qg, Q12_Frame_InteriorFrameMaterial)
                End If
                If Q13_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", qg, Q13_Frame_LumaExtensionMaterial)
                End If
            End If

            ' Copying happens after both lookup passes, so an answer comes from whichever window
            ' supplied the question. A question found nowhere leaves its answer field at its
            ' previous value.
            If Not Q2_Frame_JambWidth Is Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_BaseSillDepth Is Nothing Then
                QV3_Frame_BaseSillDepthAnswer = Q3_Frame_BaseSillDepth.CurrentAnswerBackendName
            End If
            If Not Q4_Frame_BaseSillDepthFreeNumeric Is Nothing Then
                ' This is the only numeric answer in this method. If "Base Sill Depth" is found
                ' neither locally nor on the parent, the value stays at the -1 initializer, which
                ' readers can treat as "not available".
                QV4_Frame_BaseSillDepthFloatValue = Q4_Frame_BaseSillDepthFreeNumeric.CurrentFloatValue
            End If
            If Not Q5_Frame_OtherJambExtensionWidth Is Nothing Then
                QV5_Frame_OtherJambExtensionWidthAnswer = Q5_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q6_Frame_SillDepth Is Nothing Then
                QV6_Frame_SillDepthAnswer = Q6_Frame_SillDepth.CurrentAnswerBackendName
            End If
            If Not Q7_Frame_BrickmouldorNailFin Is Nothing Then
                QV7_Frame_BrickmouldorNailFinAnswer = Q7_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If Not Q11_Frame_CompleteDoor Is Nothing Then
                QV11_Frame_CompleteDoorAnswer = Q11_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
            If Not Q12_Frame_InteriorFrameMaterial Is Nothing Then
                QV12_Frame_InteriorFrameMaterialAnswer = Q12_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q13_Frame_LumaExtensionMaterial Is Nothing Then
                QV13_Frame_LumaExtensionMaterialAnswer = Q13_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Applies the same three-phase lookup to the "Unit Type" group, which here supplies a
        ''' single question.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group8_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group8_UnitType Is Nothing Then
                Q9_UnitType_OperatingPanelExteriorView = Group8_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q9_UnitType_OperatingPanelExteriorView Is Nothing Then
                    ' The search uses the same group and question text as the local lookup above,
                    ' so the two passes can only find the same question.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", qg, _
                        Q9_UnitType_OperatingPanelExteriorView)
                End If
            End If

            If Not Q9_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV9_UnitType_OperatingPanelExteriorViewAnswer = _
                    Q9_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the "Call Width" dimension on this window only; there is no parent fallback for
        ''' dimensions.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub

            ' FindDimension fills D10_CallWidthFree through its argument, and the following check
            ' relies on that reference being left Nothing when no dimension matches.
            oWindow.FindDimension("Call Width", D10_CallWidthFree)
            If Not D10_CallWidthFree Is Nothing Then
                ' Without a match, DV10_CallWidthValue keeps its -1 initializer, which is distinct
                ' from any real width of zero or more.
                DV10_CallWidthValue = D10_CallWidthFree.Value
            End If
        End Sub

        ''' <summary>
        ''' The window must be stored before the Init calls, since each one exits at once when
        ''' oWindow is Nothing. The other-field, question and dimension steps then run in that fixed
        ''' order.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitDimensions()
        End Sub
    End Class
#End Region

#Region "Class: GrilleAppInfo_WNPIV15"
    ''' <summary>
    ''' Wraps one AGrilleApp and keeps its GAI value as a plain integer.
    ''' </summary>
    Private Class GrilleAppInfo_WNPIV15
        Public ga As AGrilleApp

        '
        ' Other fields
        '

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' With no grille app the method returns early, and iGAI keeps the Integer default 0.
            If ga Is Nothing Then Exit Sub

            iGAI = ga.GAI
        End Sub

        Public iGAI As Integer

        ''' <summary>
        ''' ga is assigned first because InitOtherFields reads it and returns without doing anything
        ''' when it is Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "Class: WindowInfo_WNPIV753"
    ''' <summary>
    ''' Keeps the window's base product type as text, together with the answer to the "Disable
    ''' Inventory Mode" question.
    ''' </summary>
    Private Class WindowInfo_WNPIV753
        Public oWindow As AWindow

        '
        ' Other fields
        '

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' Calling ToString on the enum gives the member name as text, so later checks compare
            ' strings rather than enum values.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        ''' <summary>
        ''' Nothing when the constructor received no window, because InitOtherFields returns before
        ''' assigning it.
        ''' </summary>
        Public sBasePType As String

        '
        ' Questions
        '

        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Resolved locally first and through the parent window otherwise. The answer field below
        ''' stays Nothing if neither lookup finds the question.
        ''' </summary>
        Public Q2_UnitType_DisableInventoryMode As Question
        ' (QuestionText = Disable Inventory Mode)
        Public QV2_UnitType_DisableInventoryModeAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' If the "Unit Type" group is absent here, the reference stays Nothing and the parent
            ' lookup below gets its chance.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_DisableInventoryMode = Group1_UnitType.Questions("Disable Inventory Mode")
            End If

            ' This guard means a window without a parent relies only on the local lookup.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_UnitType_DisableInventoryMode Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Disable Inventory Mode", qg, _
                        Q2_UnitType_DisableInventoryMode)
                End If
            End If

            ' The backend answer name is copied only when a question was resolved by one of the
            ' two passes.
            If Not Q2_UnitType_DisableInventoryMode Is Nothing Then
                QV2_UnitType_DisableInventoryModeAnswer = Q2_UnitType_DisableInventoryMode.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow is set before both Init calls because each one checks it first. The product-type
        ''' text is filled before the question answer.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Class: WindowInfo_WNPIV267"
    Partial Private Class WindowInfo_WNPIV267
        ''' <summary>
        ''' This is the only window source for every field in this class. Each Init method returns
        ''' at once when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow

        '
        ' Other fields
        '

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' ProductType is read twice, once as the enum and once as its name, so callers can
            ' compare either form. With no window, iSeriesID stays 0 and the strings stay Nothing.
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            sPType = oWindow.ProductType.ToString
            sBasePType = oWindow.BaseProductType.ToString

        End Sub

        Public iSeriesID As Integer
        Public iPType As ProductTypes
        Public sPType As String
        Public sBasePType As String

        '
        ' CheckFail variables
        '

        Public CFNotSet_AcI493Cfx As Boolean
        ''' <summary>
        ''' The fields come in pairs: a CFNotSet_ flag and a CF_ value with the same suffix. None
        ''' has an initializer, so both members of each pair start False.
        ''' </summary>
        Public CF_AcI493Cfx As Boolean
        Public CFNotSet_AcI494Cfx As Boolean
        Public CF_AcI494Cfx As Boolean
        Public CFNotSet_AcI495Cfx As Boolean
        Public CF_AcI495Cfx As Boolean
        Public CFNotSet_AcI496Cfx As Boolean
        Public CF_AcI496Cfx As Boolean
        Public CFNotSet_AcI439Cfx As Boolean
        Public CF_AcI439Cfx As Boolean
        Public CFNotSet_AcI532Cdsw As Boolean
        Public CF_AcI532Cdsw As Boolean
        Public CFNotSet_AcI532Cwds As Boolean
        Public CF_AcI532Cwds As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_AcI631Cmo As Boolean
        Public CF_AcI631Cmo As Boolean
        Public CFNotSet_AcI819Cms As Boolean
        Public CF_AcI819Cms As Boolean
        Public CFNotSet_AcI820Cms As Boolean
        Public CF_AcI820Cms As Boolean
        Public CFNotSet_HasPaintedOverride As Boolean
        Public CF_HasPaintedOverride As Boolean
        Public CFNotSet_IsMainUnitSeriesID19 As Boolean
        Public CF_IsMainUnitSeriesID19 As Boolean
        Public CFNotSet_IsMainUnitSeriesID24 As Boolean
        Public CF_IsMainUnitSeriesID24 As Boolean

        '
        ' Questions
        '

        Public Group1_Frame As QuestionGroup
        ''' <summary>
        ''' Each question reference is paired with a string that holds its CurrentAnswerBackendName
        ''' once resolved. The question text is recorded in the comment beside it.
        ''' </summary>
        Public Q2_Frame_ExteriorFrameMaterial As Question
        ' (QuestionText = Exterior Frame Material)
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String

        Public Q3_Frame_PVCMultipurposemoulding As Question
        ' (QuestionText = PVC Multipurpose moulding)
        Public QV3_Frame_PVCMultipurposemouldingAnswer As String

        Public Q11_Frame_BrickmouldorNailFin As Question
        ' (QuestionText = Brickmould or Nail Fin)
        Public QV11_Frame_BrickmouldorNailFinAnswer As String

        Public Q12_Frame_InteriorFrameMaterial As Question
        ' (QuestionText = Interior Frame Material)
        Public QV12_Frame_InteriorFrameMaterialAnswer As String

        Public Q13_Frame_InteriorPostMaterial As Question
        ' (QuestionText = Interior Post Material)
        Public QV13_Frame_InteriorPostMaterialAnswer As String

        Public Q42_Frame_LumaExtensionMaterial As Question
        ' (QuestionText = Luma Extension Material)
        Public QV42_Frame_LumaExtensionMaterialAnswer As String

        Public Q45_Frame_SillType As Question
        ' (QuestionText = Sill Type)
        Public QV45_Frame_SillTypeAnswer As String

        Public Q51_Frame_CompleteDoor As Question
        ' (QuestionText = Complete Door)
        Public QV51_Frame_CompleteDoorAnswer As String

        ''' <summary>
        ''' The Color Finish group and the groups after it follow the same pattern: one
        ''' QuestionGroup field, then a Question and answer-string pair for each question.
        ''' </summary>
        Public Group4_ColorFinish As QuestionGroup
        Public Q5_ColorFinish_PaintColor As Question
        Public QV5_ColorFinish_PaintColorAnswer As String

        Public Q6_ColorFinish_ExteriorColor As Question
        Public QV6_ColorFinish_ExteriorColorAnswer As String

        Public Q7_ColorFinish_ExteriorFrameStopperColor As Question
        Public QV7_ColorFinish_ExteriorFrameStopperColorAnswer As String

        Public Q8_ColorFinish_ExteriorFramePaintColors As Question
        Public QV8_ColorFinish_ExteriorFramePaintColorsAnswer As String

        Public Q14_ColorFinish_Paint As Question
        Public QV14_ColorFinish_PaintAnswer As String

        Public Q18_ColorFinish_FrameOptionsColor As Question
        Public QV18_ColorFinish_FrameOptionsColorAnswer As String

        Public Q19_ColorFinish_ExteriorPaintColor As Question
        Public QV19_ColorFinish_ExteriorPaintColorAnswer As String

        Public Q20_ColorFinish_ScreenColor As Question
        Public QV20_ColorFinish_ScreenColorAnswer As String

        Public Q21_ColorFinish_Stain As Question
        Public QV21_ColorFinish_StainAnswer As String

        Public Q25_ColorFinish_ExteriorFiberglassSlabPainting As Question
        Public QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer As String

        Public Q27_ColorFinish_InteriorFiberglassSlabPainting As Question
        Public QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer As String

        Public Q28_ColorFinish_ExteriorSlabStandardColor As Question
        Public QV28_ColorFinish_ExteriorSlabStandardColorAnswer As String

        Public Q29_ColorFinish_InteriorPaintColor As Question
        Public QV29_ColorFinish_InteriorPaintColorAnswer As String

        Public Q30_ColorFinish_InteriorColor As Question
        Public QV30_ColorFinish_InteriorColorAnswer As String

        Public Q31_ColorFinish_InteriorSlabColor As Question
        Public QV31_ColorFinish_InteriorSlabColorAnswer As String

        Public Q40_ColorFinish_PaintBellevueMobileSashExterior As Question
        Public QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer As String

        Public Q49_ColorFinish_PaintMortiseHandle As Question
        Public QV49_ColorFinish_PaintMortiseHandleAnswer As String

        Public Group9_UnitType As QuestionGroup
        Public Q10_UnitType_MullingConstructionMethod As Question
        Public QV10_UnitType_MullingConstructionMethodAnswer As String

        Public Q22_UnitType_SlabMaterial As Question
        Public QV22_UnitType_SlabMaterialAnswer As String

        Public Q26_UnitType_DirectSetSideliteOptions As Question
        Public QV26_UnitType_DirectSetSideliteOptionsAnswer As String

        Public Q41_UnitType_OperatingPanelExteriorView As Question
        Public QV41_UnitType_OperatingPanelExteriorViewAnswer As String

        Public Group15_BaseColor As QuestionGroup
        Public Q16_BaseColor_BaseColor As Question
        Public QV16_BaseColor_BaseColorAnswer As String

        Public Q17_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV17_BaseColor_ExteriorAluminumBaseColorAnswer As String

        Public Group23_DoorPanel As QuestionGroup
        Public Q24_DoorPanel_DecorativeShelf As Question
        Public QV24_DoorPanel_DecorativeShelfAnswer As String

        Public Q35_DoorPanel_DynastieMouldingInstallation As Question
        Public QV35_DoorPanel_DynastieMouldingInstallationAnswer As String

        Public Q38_DoorPanel_DoorGlassFamily As Question
        Public QV38_DoorPanel_DoorGlassFamilyAnswer As String

        Public Q39_DoorPanel_StandardGlazingMethod As Question
        Public QV39_DoorPanel_StandardGlazingMethodAnswer As String

        Public Group36_SidelitePanel As QuestionGroup
        Public Q37_SidelitePanel_SideliteDynastieMouldingInstallationOption As Question
        Public QV37_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer As String

        Public Group43_Screen As QuestionGroup
        Public Q44_Screen_SliderScreenColor As Question
        Public QV44_Screen_SliderScreenColorAnswer As String

        Public Group46_Hardware As QuestionGroup
        Public Q47_Hardware_LockColor As Question
        Public QV47_Hardware_LockColorAnswer As String

        Public Q48_Hardware_LockType As Question
        Public QV48_Hardware_LockTypeAnswer As String

        Public Q50_Hardware_KeyedOption As Question
        Public QV50_Hardware_KeyedOptionAnswer As String

        Public Q52_Hardware_LumaExteriorHandleColor As Question
        Public QV52_Hardware_LumaExteriorHandleColorAnswer As String

        Public Q53_Hardware_LumaInteriorHandleColor As Question
        Public QV53_Hardware_LumaInteriorHandleColorAnswer As String

        '
        ' Dimensions
        '

        Public D54_FrameHeightFree As Dimension
        ''' <summary>
        ''' This dimension value has no initializer, so it starts at 0. Unlike DV10_CallWidthValue's
        ''' -1, a 0 here cannot be told apart from a real zero height.
        ''' </summary>
        Public DV54_FrameHeightValue As Single

        ''' <summary>
        ''' Fills the eight Frame-group questions of this class through the same local, parent and
        ''' copy passes used elsewhere in this script.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' When the window lacks a "Frame" group, none of the eight indexed lookups run and
            ' every reference goes to the parent fallback.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q3_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
                Q11_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
                Q12_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Q13_Frame_InteriorPostMaterial = Group1_Frame.Questions("Interior Post Material")
                Q42_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
                Q45_Frame_SillType = Group1_Frame.Questions("Sill Type")
                Q51_Frame_CompleteDoor = Group1_Frame.Questions("Complete Door")
            End If

            ' Only references still Nothing are searched on the parent, so a question found on
            ' this window is never replaced by the parent's version.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", qg, Q2_Frame_ExteriorFrameMaterial)
                End If
                If Q3_Frame_PVCMultipurposemoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", qg, Q3_Frame_PVCMultipurposemoulding)
                End If
                If Q11_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", qg, Q11_Frame_BrickmouldorNailFin)
                End If
                If Q12_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", qg, Q12_Frame_InteriorFrameMaterial)
                End If
                If Q13_Frame_InteriorPostMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Post Material", qg, Q13_Frame_InteriorPostMaterial)
                End If
                If Q42_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", qg, Q42_Frame_LumaExtensionMaterial)
                End If
                If Q45_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", qg, Q45_Frame_SillType)
                End If
                If Q51_Frame_CompleteDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", qg, Q51_Frame_CompleteDoor)
                End If
            End If

            ' Answers are copied only after both lookup passes have finished. Any question still
            ' unresolved leaves its answer field Nothing.
            If Not Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_PVCMultipurposemoulding Is Nothing Then
                QV3_Frame_PVCMultipurposemouldingAnswer = Q3_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If Not Q11_Frame_BrickmouldorNailFin Is Nothing Then
                QV11_Frame_BrickmouldorNailFinAnswer = Q11_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If Not Q12_Frame_InteriorFrameMaterial Is Nothing Then
                QV12_Frame_InteriorFrameMaterialAnswer = Q12_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q13_Frame_InteriorPostMaterial Is Nothing Then
                QV13_Frame_InteriorPostMaterialAnswer = Q13_Frame_InteriorPostMaterial.CurrentAnswerBackendName
            End If
            If Not Q42_Frame_LumaExtensionMaterial Is Nothing Then
                QV42_Frame_LumaExtensionMaterialAnswer = Q42_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
            If Not Q45_Frame_SillType Is Nothing Then
                QV45_Frame_SillTypeAnswer = Q45_Frame_SillType.CurrentAnswerBackendName
            End If
            If Not Q51_Frame_CompleteDoor Is Nothing Then
                QV51_Frame_CompleteDoorAnswer = Q51_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub

    End Class
#End Region

End Class
