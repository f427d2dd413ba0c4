' Each nested class takes an AWindow and copies selected facts about it into public fields, so
' that later code can read plain values instead of querying the window again. A constructor stores
' the window and then runs its Init methods in a fixed order. Every Init method returns at once
' when the window is Nothing, which leaves the fields at their defaults. A question is first
' looked up in the window's own group by its display name, and then through the parent window's
' FindQuestion if it is still missing. An answer string is filled from CurrentAnswerBackendName
' only when its question was found, so a missing question leaves its answer as Nothing.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " NonCS_BillOfMaterials sCatPart_WNAIV1041_0 "
    ''' <summary>
    ''' Holds the window's product type and the "Unit Type" and "Scheduling Priority" questions of
    ''' the "Unit Type" group, each with its answer read once when the object is built.
    ''' </summary>
    Private Class WindowInfo_WNAIV1041
        Public oWindow As AWindow
        Public iPType As ProductTypes
        ''' <summary>
        ''' Each pair works as a lazily filled flag: the NotSet member starts True and its CF value
        ''' starts False. No member of this class assigns either one, so they keep those starting
        ''' values until other code writes them.
        ''' </summary>
        Public CFNotSet_IsClientM6262 As Boolean = True : Public CF_IsClientM6262 As Boolean
        Public CFNotSet_IsClientV1045 As Boolean = True : Public CF_IsClientV1045 As Boolean
        Public CFNotSet_IsClientP6682 As Boolean = True : Public CF_IsClientP6682 As Boolean
        Public CFNotSet_isClientA3293 As Boolean = True : Public CF_isClientA3293 As Boolean
        Public CFNotSet_IsGroupClientLOWES As Boolean = True : Public CF_IsGroupClientLOWES As Boolean
        Public CFNotSet_IsGroupClientPELVEVEX As Boolean = True : Public CF_IsGroupClientPELVEVEX As Boolean
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Each line pairs a Question reference with a cached copy of its answer's backend name.
        ''' The answer stays Nothing when neither the window nor its parent supplies the question.
        ''' </summary>
        Public Q2_UnitType_UnitType As Question : Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_SchedulingPriority As Question : Public QV3_UnitType_SchedulingPriorityAnswer As String
        ''' <summary>
        ''' Copies the product type off the window. The constructor calls it before the question
        ''' lookups, although neither depends on the other.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            ' With no window, iPType stays at the enum's default value of zero, and callers cannot
            ' tell that case apart from a real type whose value is zero.
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' tmpQG only receives the group that FindQuestion passes back. It is never read,
            ' because only the question reference is kept.
            Dim tmpQG As QuestionGroup : If oWindow Is Nothing Then Exit Sub
            ' The group is looked up by its display name on this window. The Nothing test that
            ' follows means a group this window lacks is treated as an expected case, not an
            ' error.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_SchedulingPriority = Group1_UnitType.Questions("Scheduling Priority")
            End If
            ' The parent lookup runs only for questions still Nothing after the local search, so a
            ' question on this window always wins over the parent's. With no parent, a missing
            ' question stays Nothing.
            If Not (oWindow.ParentWindow Is Nothing) Then
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpQG, Q2_UnitType_UnitType)
                If Q3_UnitType_SchedulingPriority Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Scheduling Priority", tmpQG, Q3_UnitType_SchedulingPriority)
            End If
            ' The answer is read only once, at construction. If the user changes the answer later,
            ' this field keeps the old backend name until a new WindowInfo object is built.
            If Not (Q2_UnitType_UnitType Is Nothing) Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Not (Q3_UnitType_SchedulingPriority Is Nothing) Then QV3_UnitType_SchedulingPriorityAnswer = Q3_UnitType_SchedulingPriority.CurrentAnswerBackendName
        End Sub 'InitQuestions1
        ''' <summary>
        ''' The window must be stored before the Init calls, because both of them read Me.oWindow
        ''' and not the parameter.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region
#Region " NonCS_BillOfMaterials sCatPart_WNAIV1042_0 "
    ''' <summary>
    ''' Has the same fields and lookups as WindowInfo_WNAIV1041; only the order of the CF pair
    ''' declarations differs, which does not change behaviour.
    ''' </summary>
    Private Class WindowInfo_WNAIV1042
        Public oWindow As AWindow
        Public iPType As ProductTypes
        ''' <summary>
        ''' These pairs follow the same rule: NotSet starts True, the CF value starts False, and
        ''' nothing in this class changes them.
        ''' </summary>
        Public CFNotSet_IsClientV1045 As Boolean = True : Public CF_IsClientV1045 As Boolean
        Public CFNotSet_IsClientM6262 As Boolean = True : Public CF_IsClientM6262 As Boolean
        Public CFNotSet_IsClientP6682 As Boolean = True : Public CF_IsClientP6682 As Boolean
        Public CFNotSet_isClientA3293 As Boolean = True : Public CF_isClientA3293 As Boolean
        Public CFNotSet_IsGroupClientLOWES As Boolean = True : Public CF_IsGroupClientLOWES As Boolean
        Public CFNotSet_IsGroupClientPELVEVEX As Boolean = True : Public CF_IsGroupClientPELVEVEX As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question : Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_SchedulingPriority As Question : Public QV3_UnitType_SchedulingPriorityAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
        ''' <summary>
        ''' Follows the same local-then-parent lookup for the two "Unit Type" questions as the class
        ''' above.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            Dim tmpQG As QuestionGroup : If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_SchedulingPriority = Group1_UnitType.Questions("Scheduling Priority")
            End If
            ' The parent fallback fills only the questions that the window's own "Unit Type" group
            ' did not supply.
            If Not (oWindow.ParentWindow Is Nothing) Then
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpQG, Q2_UnitType_UnitType)
                If Q3_UnitType_SchedulingPriority Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Scheduling Priority", tmpQG, Q3_UnitType_SchedulingPriority)
            End If
            If Not (Q2_UnitType_UnitType Is Nothing) Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Not (Q3_UnitType_SchedulingPriority Is Nothing) Then QV3_UnitType_SchedulingPriorityAnswer = Q3_UnitType_SchedulingPriority.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Stores the window first, then fills the product type, then the question answers.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region
#Region " NonCS_BillOfMaterials sCatPart_WNAIV1045_0 "
    ''' <summary>
    ''' Asks no questions; it keeps only the series number, the product type and one CF pair, all
    ''' taken straight from the window.
    ''' </summary>
    Private Class WindowInfo_WNAIV1045
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes
        ''' <summary>
        ''' The flag starts True and the value starts False; this class never computes the value.
        ''' </summary>
        Public CFNotSet_isCallHeight80 As Boolean = True : Public CF_isCallHeight80 As Boolean
        ''' <summary>
        ''' With a Nothing window, both iSeriesID and iPType stay zero.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub 'InitOtherFields
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region
#Region " NonCS_BillOfMaterials sCatPart_WNAIV546_0 "
    ''' <summary>
    ''' Records the window's product configuration, not its product type, together with four
    ''' questions from the "Unit Type" group.
    ''' </summary>
    Private Class WindowInfo_WNAIV546
        Public oWindow As AWindow
        Public iPConf As ProductConfigurations
        ''' <summary>
        ''' There are six CF pairs in the same pattern, each with NotSet starting True and the value
        ''' starting False.
        ''' </summary>
        Public CFNotSet_A11I546C1l As Boolean = True : Public CF_A11I546C1l As Boolean
        Public CFNotSet_A11I546C2l As Boolean = True : Public CF_A11I546C2l As Boolean
        Public CFNotSet_A11I546C3l As Boolean = True : Public CF_A11I546C3l As Boolean
        Public CFNotSet_A11I546C2r As Boolean = True : Public CF_A11I546C2r As Boolean
        Public CFNotSet_A11I546C1r As Boolean = True : Public CF_A11I546C1r As Boolean
        Public CFNotSet_A11I546C3r As Boolean = True : Public CF_A11I546C3r As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ConfigurationOperationVenting As Question : Public QV2_UnitType_ConfigurationOperationVentingAnswer As String
        Public Q3_UnitType_MullingConstructionMethod As Question : Public QV3_UnitType_MullingConstructionMethodAnswer As String
        Public Q4_UnitType_OperationVenting As Question : Public QV4_UnitType_OperationVentingAnswer As String
        Public Q5_UnitType_SwingOrientation As Question : Public QV5_UnitType_SwingOrientationAnswer As String
        ''' <summary>
        ''' Reads only ProductConfiguration; this class never reads the product type or the series.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPConf = oWindow.ProductConfiguration
        End Sub ' InitOtherFields
        <JitInPKCaching()> Private Sub InitQuestions1()
            Dim tmpQG As QuestionGroup : If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                ' The lookup names must match the configured question names exactly, including the
                ' spaces around the slash. A name that differs yields Nothing here and then falls
                ' through to the parent search.
                Q2_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions("Configuration Operation / Venting")
                Q3_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
                Q4_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
                Q5_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
            End If
            ' Each of the four questions falls back to the parent on its own, so some answers can
            ' come from this window and others from its parent.
            If Not (oWindow.ParentWindow Is Nothing) Then
                If Q2_UnitType_ConfigurationOperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", tmpQG, Q2_UnitType_ConfigurationOperationVenting)
                If Q3_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tmpQG, Q3_UnitType_MullingConstructionMethod)
                If Q4_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", tmpQG, Q4_UnitType_OperationVenting)
                If Q5_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tmpQG, Q5_UnitType_SwingOrientation)
            End If
            ' Each answer is copied only when its question exists; the others stay Nothing rather
            ' than an empty string.
            If Not (Q2_UnitType_ConfigurationOperationVenting Is Nothing) Then QV2_UnitType_ConfigurationOperationVentingAnswer = Q2_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
            If Not (Q3_UnitType_MullingConstructionMethod Is Nothing) Then QV3_UnitType_MullingConstructionMethodAnswer = Q3_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Not (Q4_UnitType_OperationVenting Is Nothing) Then QV4_UnitType_OperationVentingAnswer = Q4_UnitType_OperationVenting.CurrentAnswerBackendName
            If Not (Q5_UnitType_SwingOrientation Is Nothing) Then QV5_UnitType_SwingOrientationAnswer = Q5_UnitType_SwingOrientation.CurrentAnswerBackendName
        End Sub 'InitQuestions1
        ''' <summary>
        ''' Runs InitOtherFields and then InitQuestions1, and both need oWindow to be set first.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region
#Region " NonCS_BillOfMaterials sCatPart_WNAIV241_0 "
    ''' <summary>
    ''' This is the widest snapshot in the file: series, product type and base product type,
    ''' questions from four groups ("Unit Type", "Base Color", "Screen", "Frame"), and two
    ''' dimensions.
    ''' </summary>
    Private Class WindowInfo_WNAIV241
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes
        ''' <summary>
        ''' The base product type is kept both as the enum value and as its text from ToString, so
        ''' callers can compare either form without converting.
        ''' </summary>
        Public iBasePType As ProductTypes : Public sBasePType As String
        ''' <summary>
        ''' Two CF pairs, each starting with NotSet True and the value False.
        ''' </summary>
        Public CFNotSet_AcI240Cl As Boolean = True : Public CF_AcI240Cl As Boolean
        Public CFNotSet_AcI240Cr As Boolean = True : Public CF_AcI240Cr As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperationVenting As Question : Public QV2_UnitType_OperationVentingAnswer As String
        Public Q3_UnitType_ProductBranding As Question : Public QV3_UnitType_ProductBrandingAnswer As String
        ''' <summary>
        ''' The numbers in the field names do not follow the order of the groups; for example Q15
        ''' and Q16 belong to the "Unit Type" group (Group1). Each field is still matched to its
        ''' question by name in the Init methods.
        ''' </summary>
        Public Q15_UnitType_UnitType As Question : Public QV15_UnitType_UnitTypeAnswer As String
        Public Q16_UnitType_ShowAdditionalOptionsInternalOnly As Question : Public QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group6_BaseColor As QuestionGroup
        Public Q7_BaseColor_ExteriorAluminumBaseColor As Question : Public QV7_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q8_BaseColor_BaseColor As Question : Public QV8_BaseColor_BaseColorAnswer As String
        Public Q13_BaseColor_InteriorAluminumBaseColor As Question : Public QV13_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group9_Screen As QuestionGroup
        Public Q10_Screen_SliderScreenColor As Question : Public QV10_Screen_SliderScreenColorAnswer As String
        Public Q14_Screen_ScreenHandleModel As Question : Public QV14_Screen_ScreenHandleModelAnswer As String
        Public Q17_Screen_DMAScreenVintage As Question : Public QV17_Screen_DMAScreenVintageAnswer As String
        Public Q18_Screen_LumaScreenConfiguration As Question : Public QV18_Screen_LumaScreenConfigurationAnswer As String
        Public Q19_Screen_ScreenCenterMullion As Question : Public QV19_Screen_ScreenCenterMullionAnswer As String
        Public Group11_Frame As QuestionGroup
        Public Q12_Frame_CompleteDoor As Question : Public QV12_Frame_CompleteDoorAnswer As String
        ''' <summary>
        ''' Each dimension value starts at -1, so a call height that was not found reads -1 instead
        ''' of zero. For example, a window without "Call Height" leaves DV4_CallHeightValue at -1
        ''' while D4_CallHeightFree stays Nothing.
        ''' </summary>
        Public D4_CallHeightFree As Dimension : Public DV4_CallHeightValue As Single = -1
        Public D5_CallWidthFree As Dimension : Public DV5_CallWidthValue As Single = -1
        ''' <summary>
        ''' Fills all three product fields from the window; sBasePType uses the same BaseProductType
        ''' that iBasePType reads.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
            ' Enum ToString gives the member's name, or its number as text when the value matches
            ' no named member.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub 'InitOtherFields
        ''' <summary>
        ''' Looks up the four "Unit Type" questions, then falls back to the parent for any still
        ''' missing, then caches their answers.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            Dim tmpQG As QuestionGroup : If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
                Q3_UnitType_ProductBranding = Group1_UnitType.Questions("Product Branding")
                Q15_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                ' The question name has two spaces before "(Internal Only)". The parent lookup
                ' below uses the same string, so both searches must be changed together if the
                ' name changes.
                Q16_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                If Q2_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", tmpQG, Q2_UnitType_OperationVenting)
                If Q3_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", tmpQG, Q3_UnitType_ProductBranding)
                If Q15_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpQG, Q15_UnitType_UnitType)
                If Q16_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", tmpQG, Q16_UnitType_ShowAdditionalOptionsInternalOnly)
            End If
            If Not (Q2_UnitType_OperationVenting Is Nothing) Then QV2_UnitType_OperationVentingAnswer = Q2_UnitType_OperationVenting.CurrentAnswerBackendName
            If Not (Q3_UnitType_ProductBranding Is Nothing) Then QV3_UnitType_ProductBrandingAnswer = Q3_UnitType_ProductBranding.CurrentAnswerBackendName
            If Not (Q15_UnitType_UnitType Is Nothing) Then QV15_UnitType_UnitTypeAnswer = Q15_UnitType_UnitType.CurrentAnswerBackendName
            If Not (Q16_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q16_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
        End Sub 'InitQuestions1
        ''' <summary>
        ''' Does the same lookups for the "Base Color" group. It is independent of InitQuestions1,
        ''' so a missing "Unit Type" group does not stop these questions from being found.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            Dim tmpQG As QuestionGroup : If oWindow Is Nothing Then Exit Sub
            ' Both the group and one of its questions are named "Base Color", so both the group
            ' lookup and the question lookup use that text.
            Group6_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Not Group6_BaseColor Is Nothing) Then
                Q7_BaseColor_ExteriorAluminumBaseColor = Group6_BaseColor.Questions("Exterior Aluminum Base Color")
                Q8_BaseColor_BaseColor = Group6_BaseColor.Questions("Base Color")
                Q13_BaseColor_InteriorAluminumBaseColor = Group6_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                If Q7_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", tmpQG, Q7_BaseColor_ExteriorAluminumBaseColor)
                If Q8_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tmpQG, Q8_BaseColor_BaseColor)
                If Q13_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", tmpQG, Q13_BaseColor_InteriorAluminumBaseColor)
            End If
            If Not (Q7_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then QV7_BaseColor_ExteriorAluminumBaseColorAnswer = Q7_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Not (Q8_BaseColor_BaseColor Is Nothing) Then QV8_BaseColor_BaseColorAnswer = Q8_BaseColor_BaseColor.CurrentAnswerBackendName
            If Not (Q13_BaseColor_InteriorAluminumBaseColor Is Nothing) Then QV13_BaseColor_InteriorAluminumBaseColorAnswer = Q13_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub 'InitQuestions2
        ''' <summary>
        ''' Loads the five "Screen" questions using the same three steps: local lookup, parent
        ''' fallback, then answer copy.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            Dim tmpQG As QuestionGroup : If oWindow Is Nothing Then Exit Sub
            Group9_Screen = oWindow.QuestionGroups("Screen")
            If (Not Group9_Screen Is Nothing) Then
                ' The name "Slider Screen Color " ends with a space, and the parent lookup uses
                ' the same spelling. Trimming it in one place only would make that search miss.
                Q10_Screen_SliderScreenColor = Group9_Screen.Questions("Slider Screen Color ")
                Q14_Screen_ScreenHandleModel = Group9_Screen.Questions("Screen Handle Model")
                Q17_Screen_DMAScreenVintage = Group9_Screen.Questions("DMA Screen Vintage")
                Q18_Screen_LumaScreenConfiguration = Group9_Screen.Questions("Luma Screen Configuration")
                Q19_Screen_ScreenCenterMullion = Group9_Screen.Questions("Screen Center Mullion")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                If Q10_Screen_SliderScreenColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", tmpQG, Q10_Screen_SliderScreenColor)
                If Q14_Screen_ScreenHandleModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Model", tmpQG, Q14_Screen_ScreenHandleModel)
                If Q17_Screen_DMAScreenVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "DMA Screen Vintage", tmpQG, Q17_Screen_DMAScreenVintage)
                If Q18_Screen_LumaScreenConfiguration Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", tmpQG, Q18_Screen_LumaScreenConfiguration)
                If Q19_Screen_ScreenCenterMullion Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Center Mullion", tmpQG, Q19_Screen_ScreenCenterMullion)
            End If
            If Not (Q10_Screen_SliderScreenColor Is Nothing) Then QV10_Screen_SliderScreenColorAnswer = Q10_Screen_SliderScreenColor.CurrentAnswerBackendName
            If Not (Q14_Screen_ScreenHandleModel Is Nothing) Then QV14_Screen_ScreenHandleModelAnswer = Q14_Screen_ScreenHandleModel.CurrentAnswerBackendName
            If Not (Q17_Screen_DMAScreenVintage Is Nothing) Then QV17_Screen_DMAScreenVintageAnswer = Q17_Screen_DMAScreenVintage.CurrentAnswerBackendName
            If Not (Q18_Screen_LumaScreenConfiguration Is Nothing) Then QV18_Screen_LumaScreenConfigurationAnswer = Q18_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
            If Not (Q19_Screen_ScreenCenterMullion Is Nothing) Then QV19_Screen_ScreenCenterMullionAnswer = Q19_Screen_ScreenCenterMullion.CurrentAnswerBackendName
        End Sub 'InitQuestions3
        ''' <summary>
        ''' Covers the "Frame" group, which holds only the "Complete Door" question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions4()
            Dim tmpQG As QuestionGroup : If oWindow Is Nothing Then Exit Sub
            Group11_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group11_Frame Is Nothing) Then
                Q12_Frame_CompleteDoor = Group11_Frame.Questions("Complete Door")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                If Q12_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", tmpQG, Q12_Frame_CompleteDoor)
            End If
            If Not (Q12_Frame_CompleteDoor Is Nothing) Then QV12_Frame_CompleteDoorAnswer = Q12_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub 'InitQuestions4
        ''' <summary>
        ''' Dimensions are searched only on this window, never on its parent, so a dimension defined
        ''' only on the parent leaves its value at -1.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub
            ' The field is passed to FindDimension and tested afterwards, so the lookup fills it
            ' or leaves it Nothing. The value is read only when the lookup succeeds.
            oWindow.FindDimension("Call Height", D4_CallHeightFree)
            If Not (D4_CallHeightFree Is Nothing) Then DV4_CallHeightValue = D4_CallHeightFree.Value
            oWindow.FindDimension("Call Width", D5_CallWidthFree)
            If Not (D5_CallWidthFree Is Nothing) Then DV5_CallWidthValue = D5_CallWidthFree.Value
        End Sub 'InitDimensions
        ''' <summary>
        ''' Each step fills its own separate fields, so their order among themselves does not
        ''' matter. All of them need oWindow to be stored first, and with a Nothing window every
        ''' field keeps its default.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitDimensions()
        End Sub
    End Class
#End Region
#Region " NonCS_BillOfMaterials sCatPart_WNAIV478_0 "
    Partial Private Class WindowInfo_WNAIV478
        ''' <summary>
        ''' Holds only the series number and the base product type as text, together with questions
        ''' from the color, base color, screen and frame groups.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' sBasePType keeps only the text form of the base product type; this class has no enum
        ''' field for it.
        ''' </summary>
        Public iSeriesID As Integer : Public sBasePType As String
        ''' <summary>
        ''' "Color / Finish" has the most questions here: paint, frame options, exterior, interior
        ''' and screen colors.
        ''' </summary>
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question : Public QV2_ColorFinish_PaintAnswer As String
        Public Q3_ColorFinish_FrameOptionsColor As Question : Public QV3_ColorFinish_FrameOptionsColorAnswer As String
        Public Q4_ColorFinish_ExteriorPaintColor As Question : Public QV4_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q5_ColorFinish_ExteriorColor As Question : Public QV5_ColorFinish_ExteriorColorAnswer As String
        Public Q6_ColorFinish_PaintColor As Question : Public QV6_ColorFinish_PaintColorAnswer As String
        Public Q7_ColorFinish_ScreenColor As Question : Public QV7_ColorFinish_ScreenColorAnswer As String
        Public Q17_ColorFinish_InteriorColor As Question : Public QV17_ColorFinish_InteriorColorAnswer As String
        Public Group8_BaseColor As QuestionGroup
        Public Q9_BaseColor_BaseColor As Question : Public QV9_BaseColor_BaseColorAnswer As String
        Public Q10_BaseColor_ExteriorAluminumBaseColor As Question : Public QV10_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q13_BaseColor_InteriorAluminumBaseColor As Question : Public QV13_BaseColor_InteriorAluminumBaseColorAnswer As String
        ''' <summary>
        ''' The screen group here has two questions, a subset of the five that WindowInfo_WNAIV241
        ''' reads.
        ''' </summary>
        Public Group11_Screen As QuestionGroup
        Public Q12_Screen_SliderScreenColor As Question : Public QV12_Screen_SliderScreenColorAnswer As String
        Public Q16_Screen_LumaScreenConfiguration As Question : Public QV16_Screen_LumaScreenConfigurationAnswer As String
        Public Group14_Frame As QuestionGroup
        Public Q15_Frame_CompleteDoor As Question : Public QV15_Frame_CompleteDoorAnswer As String
        ''' <summary>
        ''' Copies the series number and the base product type's name from the window. With a
        ''' Nothing window, iSeriesID stays zero and sBasePType stays Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            sBasePType = oWindow.BaseProductType.ToString
        End Sub 'InitOtherFields
    End Class
#End Region

End Class
