' Declares private holder classes nested in the bill-of-materials script, each wrapping one
' AWindow and capturing selected configuration answers from it when it is constructed. Every
' constructor stores the window first and then calls its Init methods in sequence. Each Init
' method looks up a question group and question by name on the window, asks the parent window
' through FindQuestion only if the question is still missing, and then copies the question's
' CurrentAnswerBackendName into a string field. Some holders also copy the series ID, the product
' type or a dimension value. Others only declare boolean field pairs that nothing here assigns
' after their initialisers.
Option Strict Off
Option Explicit On
Imports ZALDETIA.Foundation
Imports ZALDETIA.Foundation.Utilities.DataUtils
Imports ZALDETIA.Foundation.Utilities.DataUtils.Oracle
Imports ZALDETIA.DataVaultPlugIn
Imports ZALDETIA.PostProcPlugIn
Imports WeltaRia
Imports WeltaRia.PartsDefaultsExtensions
Imports ZALDETIA.Services
Imports ZALDETIA.LaborModule
Imports ZALDETIA.WorksheetPlugIn



Partial Public Class GeneratedScript_BillOfMaterials
       Inherits NonCS_BillOfMaterials

       ''' <summary>
       ''' Holds the "Unit Type" and "Hinge Type" answers for one window, plus three flag pairs.
       ''' Both questions are resolved once, in the constructor, and the answer strings are copies.
       ''' The Question references are kept as well, so a caller can read a newer answer from them
       ''' instead of the stored string.
       ''' </summary>
       Private Class WindowInfo_WNPE22
           Public oWindow As AWindow
           ''' <summary>
           ''' In each pair on this and the next two lines, the CFNotSet_ flag starts True and its
           ''' CF_ value defaults to False. No code in this class writes either field after
           ''' construction.
           ''' </summary>
           Public CFNotSet_ICAP28 As Boolean = True, CF_ICAP28 As Boolean
           Public CFNotSet_AcI621Clt As Boolean = True, CF_AcI621Clt As Boolean
           Public CFNotSet_AcI621Crt As Boolean = True, CF_AcI621Crt As Boolean
           Public Group1_UnitType As QuestionGroup
           Public Q2_UnitType_UnitType As Question
           Public QV2_UnitType_UnitTypeAnswer As String
           Public Group3_Hardware As QuestionGroup
           Public Q4_Hardware_HingeType As Question
           Public QV4_Hardware_HingeTypeAnswer As String
           ''' <summary>
           ''' Resolves "Unit Type"/"Unit Type" in three steps: the window's own group, then the
           ''' parent window, then capture of the answer. A window of Nothing returns at once and
           ''' leaves every field at its default.
           ''' </summary>
           <JitInPKCaching()> Private Sub InitQuestions1()
               If oWindow Is Nothing Then
                   Return
               End If
               ' The group may come back Nothing, and the check below allows for that. If it does,
               ' the question stays Nothing and the parent-window fallback gets a chance to supply
               ' it.
               Group1_UnitType = oWindow.QuestionGroups("Unit Type")
               If Group1_UnitType IsNot Nothing Then
                   Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
               End If
               ' The parent is consulted only when one exists and the local lookup found nothing,
               ' so an answer on the window itself always takes precedence. The group variable
               ' passed along is local and is never read afterwards. Only the question matters.
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim Q2_UnitType_UnitType_Group As QuestionGroup = Nothing
                   If Q2_UnitType_UnitType Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", Q2_UnitType_UnitType_Group, Q2_UnitType_UnitType)
                   End If
               End If
               ' When neither the window nor its parent supplies the question, the answer stays
               ' Nothing, not an empty string. Readers must treat Nothing as "question not
               ' present".
               If Q2_UnitType_UnitType IsNot Nothing Then
                   QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
               End If
           End Sub
           ''' <summary>
           ''' Same lookup pattern for "Hardware"/"Hinge Type". It reads only oWindow and writes
           ''' only its own fields, so it does not depend on InitQuestions1 having run first.
           ''' </summary>
           <JitInPKCaching()> Private Sub InitQuestions2()
               If oWindow Is Nothing Then
                   Return
               End If
               Group3_Hardware = oWindow.QuestionGroups("Hardware")
               If Group3_Hardware IsNot Nothing Then
                   Q4_Hardware_HingeType = Group3_Hardware.Questions("Hinge Type")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim Q4_Hardware_HingeType_Group As QuestionGroup = Nothing
                   If Q4_Hardware_HingeType Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", Q4_Hardware_HingeType_Group, Q4_Hardware_HingeType)
                   End If
               End If
               If Q4_Hardware_HingeType IsNot Nothing Then
                   QV4_Hardware_HingeTypeAnswer = Q4_Hardware_HingeType.CurrentAnswerBackendName
               End If
           End Sub
           ''' <summary>
           ''' The window must be stored before the Init calls, because each of them reads oWindow
           ''' and bails out when it is Nothing. Passing Nothing therefore gives an object with both
           ''' answers Nothing and the flag pairs at their initial values.
           ''' </summary>
           <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
               Me.oWindow = oWindow

               InitQuestions1()
               InitQuestions2()
           End Sub
       End Class

       ''' <summary>
       ''' Captures two answers from the same "Unit Type" group, "Operation / Venting" and
       ''' "Configuration Operation / Venting", with one Init method handling both.
       ''' </summary>
       Private Class WindowInfo_WNPE23
           Public oWindow As AWindow
           Public Group1_UnitType As QuestionGroup
           Public Q2_UnitType_OperationVenting As Question
           Public QV2_UnitType_OperationVentingAnswer As String
           Public Q3_UnitType_ConfigurationOperationVenting As Question
           Public QV3_UnitType_ConfigurationOperationVentingAnswer As String
           <JitInPKCaching()> Private Sub InitQuestions1()
               If oWindow Is Nothing Then
                   Return
               End If
               Group1_UnitType = oWindow.QuestionGroups("Unit Type")
               If Group1_UnitType IsNot Nothing Then
                   ' Both questions are looked up from the same group reference. A missing group
                   ' therefore sends both questions to the parent fallback.
                   Q2_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
                   Q3_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions("Configuration Operation / Venting")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   ' A single throwaway group variable serves both parent lookups. Its value is
                   ' never read, so reusing it does not affect which question ends up in either
                   ' field.
                   Dim temp_Question_Group As QuestionGroup = Nothing
                   If Q2_UnitType_OperationVenting Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", temp_Question_Group, Q2_UnitType_OperationVenting)
                   End If
                   If Q3_UnitType_ConfigurationOperationVenting Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", temp_Question_Group, Q3_UnitType_ConfigurationOperationVenting)
                   End If
               End If
               ' Each answer is guarded separately. If one question is found and the other is not,
               ' the result is one populated string and one Nothing.
               If Q2_UnitType_OperationVenting IsNot Nothing Then
                   QV2_UnitType_OperationVentingAnswer = Q2_UnitType_OperationVenting.CurrentAnswerBackendName
               End If
               If Q3_UnitType_ConfigurationOperationVenting IsNot Nothing Then
                   QV3_UnitType_ConfigurationOperationVentingAnswer = Q3_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
               End If
           End Sub
           <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
               Me.oWindow = oWindow

               InitQuestions1()
           End Sub
       End Class

       ''' <summary>
       ''' Carries only the window and one flag pair. The constructor does nothing but store the
       ''' window, so CFNotSet_IsGlassMouldingShaped stays True and CF_IsGlassMouldingShaped stays
       ''' False unless something outside the constructor changes them.
       ''' </summary>
       Private Class WindowInfo_WNPE26
           Public oWindow As AWindow
           Public CFNotSet_IsGlassMouldingShaped As Boolean = True, CF_IsGlassMouldingShaped As Boolean
           <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
               Me.oWindow = oWindow

           End Sub
       End Class

       ''' <summary>
       ''' Captures the product type plus four answers from three groups: "Sweep Included" from Door
       ''' Panel, "Sidelite Sweep Included" from Sidelite Panel, and "Unit Type" and "Direct Set
       ''' Sidelite Options" from Unit Type.
       ''' </summary>
       Private Class WindowInfo_WNPE29
           Public oWindow As AWindow
           ''' <summary>
           ''' Starts as the ProductTypes value for zero. It keeps that value when the window is
           ''' Nothing, because InitOtherFields returns before assigning.
           ''' </summary>
           Public iPType As ProductTypes = CType(0, ProductTypes)
           Public Group1_DoorPanel As QuestionGroup
           Public Q2_DoorPanel_SweepIncluded As Question
           Public QV2_DoorPanel_SweepIncludedAnswer As String
           Public Group3_SidelitePanel As QuestionGroup
           Public Q4_SidelitePanel_SideliteSweepIncluded As Question
           Public QV4_SidelitePanel_SideliteSweepIncludedAnswer As String
           Public Group5_UnitType As QuestionGroup
           Public Q6_UnitType_UnitType As Question
           Public QV6_UnitType_UnitTypeAnswer As String
           Public Q7_UnitType_DirectSetSideliteOptions As Question
           Public QV7_UnitType_DirectSetSideliteOptionsAnswer As String
           ''' <summary>
           ''' Copies ProductType once, at construction. A later change on the window is not seen
           ''' through this field.
           ''' </summary>
           <JitInPKCaching()> Private Sub InitOtherFields()
               If oWindow Is Nothing Then
                   Return
               End If
               iPType = oWindow.ProductType
           End Sub
           ''' <summary>
           ''' Resolves the door-panel sweep question, falling back to the parent window only when
           ''' the local group or question is missing.
           ''' </summary>
           <JitInPKCaching()> Private Sub InitQuestions1()
               If oWindow Is Nothing Then
                   Return
               End If
               Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
               If Group1_DoorPanel IsNot Nothing Then
                   Q2_DoorPanel_SweepIncluded = Group1_DoorPanel.Questions("Sweep Included")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim Q2_DoorPanel_SweepIncluded_Group As QuestionGroup = Nothing
                   If Q2_DoorPanel_SweepIncluded Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Door Panel", "Sweep Included", Q2_DoorPanel_SweepIncluded_Group, Q2_DoorPanel_SweepIncluded)
                   End If
               End If
               If Q2_DoorPanel_SweepIncluded IsNot Nothing Then
                   QV2_DoorPanel_SweepIncludedAnswer = Q2_DoorPanel_SweepIncluded.CurrentAnswerBackendName
               End If
           End Sub
           ''' <summary>
           ''' Same pattern for the sidelite panel. The group and question names differ from those
           ''' in InitQuestions1, so the two lookups never collide.
           ''' </summary>
           <JitInPKCaching()> Private Sub InitQuestions2()
               If oWindow Is Nothing Then
                   Return
               End If
               Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
               If Group3_SidelitePanel IsNot Nothing Then
                   Q4_SidelitePanel_SideliteSweepIncluded = Group3_SidelitePanel.Questions("Sidelite Sweep Included")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim Q4_SidelitePanel_SideliteSweepIncluded_Group As QuestionGroup = Nothing
                   If Q4_SidelitePanel_SideliteSweepIncluded Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Sweep Included", Q4_SidelitePanel_SideliteSweepIncluded_Group, Q4_SidelitePanel_SideliteSweepIncluded)
                   End If
               End If
               If Q4_SidelitePanel_SideliteSweepIncluded IsNot Nothing Then
                   QV4_SidelitePanel_SideliteSweepIncludedAnswer = Q4_SidelitePanel_SideliteSweepIncluded.CurrentAnswerBackendName
               End If
           End Sub
           <JitInPKCaching()> Private Sub InitQuestions3()
               If oWindow Is Nothing Then
                   Return
               End If
               ' One group reference feeds both Unit Type questions. A window without this group
               ' relies entirely on its parent for both.
               Group5_UnitType = oWindow.QuestionGroups("Unit Type")
               If Group5_UnitType IsNot Nothing Then
                   Q6_UnitType_UnitType = Group5_UnitType.Questions("Unit Type")
                   Q7_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions("Direct Set Sidelite Options")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim Q6_UnitType_UnitType_Group As QuestionGroup = Nothing
                   If Q6_UnitType_UnitType Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", Q6_UnitType_UnitType_Group, Q6_UnitType_UnitType)
                   End If
                   If Q7_UnitType_DirectSetSideliteOptions Is Nothing Then
                       ' The Q6 group variable is reused as the group slot for the Q7 lookup.
                       ' Neither group value is read afterwards, so this has no effect on the
                       ' stored questions or answers.
                       oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Q6_UnitType_UnitType_Group, Q7_UnitType_DirectSetSideliteOptions)
                   End If
               End If
               ' Guarded capture of both answers. A question that was not found leaves its answer
               ' field Nothing.
               If Q6_UnitType_UnitType IsNot Nothing Then
                   QV6_UnitType_UnitTypeAnswer = Q6_UnitType_UnitType.CurrentAnswerBackendName
               End If
               If Q7_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                   QV7_UnitType_DirectSetSideliteOptionsAnswer = Q7_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
               End If
           End Sub
           ''' <summary>
           ''' Runs InitOtherFields and then the three question groups in order. Each method reads
           ''' only oWindow and writes its own fields, so the order has no bearing on the values
           ''' produced.
           ''' </summary>
           <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
               Me.oWindow = oWindow

               InitOtherFields()
               InitQuestions1()
               InitQuestions2()
               InitQuestions3()
           End Sub
       End Class

       ''' <summary>
       ''' Captures only the "Unit Type" answer, using the same lookup and fallback as the Unit Type
       ''' part of WindowInfo_WNPE22.
       ''' </summary>
       Private Class WindowInfo_WNPE32
           Public oWindow As AWindow
           Public Group1_UnitType As QuestionGroup
           Public Q2_UnitType_UnitType As Question
           Public QV2_UnitType_UnitTypeAnswer As String
           <JitInPKCaching()> Private Sub InitQuestions1()
               If oWindow Is Nothing Then
                   Return
               End If
               Group1_UnitType = oWindow.QuestionGroups("Unit Type")
               If Group1_UnitType IsNot Nothing Then
                   Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim Q2_UnitType_UnitType_Group As QuestionGroup = Nothing
                   If Q2_UnitType_UnitType Is Nothing Then
                       ' Parent fallback is attempted only when the window has a parent and the
                       ' local question is still Nothing.
                       oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", Q2_UnitType_UnitType_Group, Q2_UnitType_UnitType)
                   End If
               End If
               If Q2_UnitType_UnitType IsNot Nothing Then
                   QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
               End If
           End Sub
           ''' <summary>
           ''' A single Init call. With a Nothing window, the question, group and answer all remain
           ''' Nothing.
           ''' </summary>
           <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
               Me.oWindow = oWindow

               InitQuestions1()
           End Sub
       End Class

       ''' <summary>
       ''' Holds the window and the same ICAP28 flag pair that WindowInfo_WNPE22 declares, without
       ''' any question lookups. The constructor leaves the pair at True/False.
       ''' </summary>
       Private Class WindowInfo_WNPE33
           Public oWindow As AWindow
           Public CFNotSet_ICAP28 As Boolean = True, CF_ICAP28 As Boolean
           <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
               Me.oWindow = oWindow

           End Sub
       End Class

       ''' <summary>
       ''' Captures the "Fire Rated Door" answer from the Unit Type group, with the usual
       ''' parent-window fallback.
       ''' </summary>
       Private Class WindowInfo_WNPIE244
           Public oWindow As AWindow
           Public Group1_UnitType As QuestionGroup
           Public Q2_UnitType_FireRatedDoor As Question
           Public QV2_UnitType_FireRatedDoorAnswer As String
           <JitInPKCaching()> Private Sub InitQuestions1()
               If oWindow Is Nothing Then
                   Return
               End If
               Group1_UnitType = oWindow.QuestionGroups("Unit Type")
               If Group1_UnitType IsNot Nothing Then
                   Q2_UnitType_FireRatedDoor = Group1_UnitType.Questions("Fire Rated Door")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim Q2_UnitType_FireRatedDoor_Group As QuestionGroup = Nothing
                   ' Reached only when the local group or question was missing and a parent window
                   ' exists.
                   If Q2_UnitType_FireRatedDoor Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Unit Type", "Fire Rated Door", Q2_UnitType_FireRatedDoor_Group, Q2_UnitType_FireRatedDoor)
                   End If
               End If
               If Q2_UnitType_FireRatedDoor IsNot Nothing Then
                   QV2_UnitType_FireRatedDoorAnswer = Q2_UnitType_FireRatedDoor.CurrentAnswerBackendName
               End If
           End Sub
           <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
               Me.oWindow = oWindow

               InitQuestions1()
           End Sub
       End Class

       ''' <summary>
       ''' Captures the window's series ID and the "Luma Extension Material" answer from the Frame
       ''' group.
       ''' </summary>
       Private Class WindowInfo_WNPIE753
           Public oWindow As AWindow
           ''' <summary>
           ''' Defaults to 0 when the window is Nothing, since InitOtherFields returns before
           ''' reading SeriesID.
           ''' </summary>
           Public iSeriesID As Integer
           Public Group1_Frame As QuestionGroup
           Public Q2_Frame_LumaExtensionMaterial As Question
           Public QV2_Frame_LumaExtensionMaterialAnswer As String
           <JitInPKCaching()> Private Sub InitOtherFields()
               If oWindow Is Nothing Then
                   Return
               End If
               iSeriesID = oWindow.SeriesID
           End Sub
           <JitInPKCaching()> Private Sub InitQuestions1()
               If oWindow Is Nothing Then
                   Return
               End If
               ' A missing "Frame" group is tolerated here. The question then has to come from the
               ' parent window or stay Nothing.
               Group1_Frame = oWindow.QuestionGroups("Frame")
               If Group1_Frame IsNot Nothing Then
                   Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim Q2_Frame_LumaExtensionMaterial_Group As QuestionGroup = Nothing
                   If Q2_Frame_LumaExtensionMaterial Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", Q2_Frame_LumaExtensionMaterial_Group, Q2_Frame_LumaExtensionMaterial)
                   End If
               End If
               If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                   QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
               End If
           End Sub
           ''' <summary>
           ''' Series ID first, then the question. The two steps are independent, and both are
           ''' skipped when the window is Nothing.
           ''' </summary>
           <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
               Me.oWindow = oWindow

               InitOtherFields()
               InitQuestions1()
           End Sub
       End Class

       ''' <summary>
       ''' The largest holder here: eleven answers across four groups, with five from Color /
       ''' Finish, three from Door Panel, two from Unit Type and one from Frame. Each group has its
       ''' own Init method.
       ''' </summary>
       Private Class WindowInfo_WNPIE267
           Public oWindow As AWindow
           Public Group1_ColorFinish As QuestionGroup
           Public Q2_ColorFinish_ExteriorPaintColor As Question
           Public QV2_ColorFinish_ExteriorPaintColorAnswer As String
           Public Q3_ColorFinish_ExteriorFramePaintColors As Question
           Public QV3_ColorFinish_ExteriorFramePaintColorsAnswer As String
           Public Q4_ColorFinish_ExteriorColor As Question
           Public QV4_ColorFinish_ExteriorColorAnswer As String
           Public Q5_ColorFinish_Paint As Question
           Public QV5_ColorFinish_PaintAnswer As String
           Public Q6_ColorFinish_PaintColor As Question
           Public QV6_ColorFinish_PaintColorAnswer As String
           Public Group7_DoorPanel As QuestionGroup
           Public Q8_DoorPanel_StandardGlazingMethod As Question
           Public QV8_DoorPanel_StandardGlazingMethodAnswer As String
           ''' <summary>
           ''' Q14 and Q15 belong to the Door Panel group and are resolved in InitQuestions2
           ''' together with Q8, whatever their numbering.
           ''' </summary>
           Public Q14_DoorPanel_DoorGlassFamily As Question
           Public QV14_DoorPanel_DoorGlassFamilyAnswer As String
           Public Q15_DoorPanel_GlassSize As Question
           Public QV15_DoorPanel_GlassSizeAnswer As String
           Public Group9_UnitType As QuestionGroup
           Public Q10_UnitType_SlabMaterial As Question
           Public QV10_UnitType_SlabMaterialAnswer As String
           Public Q11_UnitType_FiberglassDoorTexture As Question
           Public QV11_UnitType_FiberglassDoorTextureAnswer As String
           Public Group12_Frame As QuestionGroup
           Public Q13_Frame_SillType As Question
           Public QV13_Frame_SillTypeAnswer As String
           <JitInPKCaching()> Private Sub InitQuestions1()
               If oWindow Is Nothing Then
                   Return
               End If
               ' The group name, slash and spaces included, is passed as a literal string and has
               ' to match the window's group name exactly.
               Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
               If Group1_ColorFinish IsNot Nothing Then
                   Q2_ColorFinish_ExteriorPaintColor = Group1_ColorFinish.Questions("Exterior Paint Color")
                   Q3_ColorFinish_ExteriorFramePaintColors = Group1_ColorFinish.Questions("Exterior Frame Paint Colors")
                   Q4_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
                   Q5_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                   Q6_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
               End If
               ' The five parent lookups are independent. Each fires only for a question still
               ' missing after the local lookup, so the answers can come from a mix of this window
               ' and its parent.
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim temp_Question_Group As QuestionGroup = Nothing
                   If Q2_ColorFinish_ExteriorPaintColor Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", temp_Question_Group, Q2_ColorFinish_ExteriorPaintColor)
                   End If
                   If Q3_ColorFinish_ExteriorFramePaintColors Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", temp_Question_Group, Q3_ColorFinish_ExteriorFramePaintColors)
                   End If
                   If Q4_ColorFinish_ExteriorColor Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", temp_Question_Group, Q4_ColorFinish_ExteriorColor)
                   End If
                   If Q5_ColorFinish_Paint Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", temp_Question_Group, Q5_ColorFinish_Paint)
                   End If
                   If Q6_ColorFinish_PaintColor Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", temp_Question_Group, Q6_ColorFinish_PaintColor)
                   End If
               End If
               ' Five separate guards, so any subset of the colour answers can be populated while
               ' the rest stay Nothing.
               If Q2_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                   QV2_ColorFinish_ExteriorPaintColorAnswer = Q2_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
               End If
               If Q3_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                   QV3_ColorFinish_ExteriorFramePaintColorsAnswer = Q3_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
               End If
               If Q4_ColorFinish_ExteriorColor IsNot Nothing Then
                   QV4_ColorFinish_ExteriorColorAnswer = Q4_ColorFinish_ExteriorColor.CurrentAnswerBackendName
               End If
               If Q5_ColorFinish_Paint IsNot Nothing Then
                   QV5_ColorFinish_PaintAnswer = Q5_ColorFinish_Paint.CurrentAnswerBackendName
               End If
               If Q6_ColorFinish_PaintColor IsNot Nothing Then
                   QV6_ColorFinish_PaintColorAnswer = Q6_ColorFinish_PaintColor.CurrentAnswerBackendName
               End If
           End Sub
           <JitInPKCaching()> Private Sub InitQuestions2()
               If oWindow Is Nothing Then
                   Return
               End If
               ' Same pattern for the Door Panel group. Its three questions share one group
               ' reference and one throwaway group variable for the parent lookups.
               Group7_DoorPanel = oWindow.QuestionGroups("Door Panel")
               If Group7_DoorPanel IsNot Nothing Then
                   Q8_DoorPanel_StandardGlazingMethod = Group7_DoorPanel.Questions("Standard Glazing Method")
                   Q14_DoorPanel_DoorGlassFamily = Group7_DoorPanel.Questions("Door Glass Family")
                   Q15_DoorPanel_GlassSize = Group7_DoorPanel.Questions("Glass Size")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim temp_Question_Group As QuestionGroup = Nothing
                   If Q8_DoorPanel_StandardGlazingMethod Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", temp_Question_Group, Q8_DoorPanel_StandardGlazingMethod)
                   End If
                   If Q14_DoorPanel_DoorGlassFamily Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", temp_Question_Group, Q14_DoorPanel_DoorGlassFamily)
                   End If
                   If Q15_DoorPanel_GlassSize Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", temp_Question_Group, Q15_DoorPanel_GlassSize)
                   End If
               End If
               If Q8_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                   QV8_DoorPanel_StandardGlazingMethodAnswer = Q8_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
               End If
               If Q14_DoorPanel_DoorGlassFamily IsNot Nothing Then
                   QV14_DoorPanel_DoorGlassFamilyAnswer = Q14_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
               End If
               If Q15_DoorPanel_GlassSize IsNot Nothing Then
                   QV15_DoorPanel_GlassSizeAnswer = Q15_DoorPanel_GlassSize.CurrentAnswerBackendName
               End If
           End Sub
           <JitInPKCaching()> Private Sub InitQuestions3()
               If oWindow Is Nothing Then
                   Return
               End If
               ' Resolves "Slab Material" and "Fiberglass Door Texture". A missing Unit Type group
               ' sends both to the parent.
               Group9_UnitType = oWindow.QuestionGroups("Unit Type")
               If Group9_UnitType IsNot Nothing Then
                   Q10_UnitType_SlabMaterial = Group9_UnitType.Questions("Slab Material")
                   Q11_UnitType_FiberglassDoorTexture = Group9_UnitType.Questions("Fiberglass Door Texture")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim temp_Question_Group As QuestionGroup = Nothing
                   If Q10_UnitType_SlabMaterial Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", temp_Question_Group, Q10_UnitType_SlabMaterial)
                   End If
                   If Q11_UnitType_FiberglassDoorTexture Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", temp_Question_Group, Q11_UnitType_FiberglassDoorTexture)
                   End If
               End If
               If Q10_UnitType_SlabMaterial IsNot Nothing Then
                   QV10_UnitType_SlabMaterialAnswer = Q10_UnitType_SlabMaterial.CurrentAnswerBackendName
               End If
               If Q11_UnitType_FiberglassDoorTexture IsNot Nothing Then
                   QV11_UnitType_FiberglassDoorTextureAnswer = Q11_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName
               End If
           End Sub
           <JitInPKCaching()> Private Sub InitQuestions4()
               If oWindow Is Nothing Then
                   Return
               End If
               ' Resolves the single "Sill Type" question from the Frame group.
               Group12_Frame = oWindow.QuestionGroups("Frame")
               If Group12_Frame IsNot Nothing Then
                   Q13_Frame_SillType = Group12_Frame.Questions("Sill Type")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim temp_Question_Group As QuestionGroup = Nothing
                   If Q13_Frame_SillType Is Nothing Then
                       oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", temp_Question_Group, Q13_Frame_SillType)
                   End If
               End If
               If Q13_Frame_SillType IsNot Nothing Then
                   QV13_Frame_SillTypeAnswer = Q13_Frame_SillType.CurrentAnswerBackendName
               End If
           End Sub
           ''' <summary>
           ''' Runs all four group resolvers. They share no state apart from oWindow, so reordering
           ''' them would not change any result.
           ''' </summary>
           <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
               Me.oWindow = oWindow

               InitQuestions1()
               InitQuestions2()
               InitQuestions3()
               InitQuestions4()
           End Sub
       End Class

       ''' <summary>
       ''' Captures the series ID, the "Base Color" answer and the "Frame Height" dimension value
       ''' for one window.
       ''' </summary>
       Private Class WindowInfo_WNPIE975
           Public oWindow As AWindow
           Public iSeriesID As Integer
           Public Group2_BaseColor As QuestionGroup
           Public Q3_BaseColor_BaseColor As Question
           Public QV3_BaseColor_BaseColorAnswer As String
           Public D1_FrameHeightFree As Dimension
           ''' <summary>
           ''' -1 marks "no Frame Height dimension found". It is kept when the window is Nothing and
           ''' when FindDimension leaves the dimension Nothing.
           ''' </summary>
           Public DV1_FrameHeightValue As Single = -1
           <JitInPKCaching()> Private Sub InitOtherFields()
               If oWindow Is Nothing Then
                   Return
               End If
               iSeriesID = oWindow.SeriesID
           End Sub
           <JitInPKCaching()> Private Sub InitQuestions1()
               If oWindow Is Nothing Then
                   Return
               End If
               Group2_BaseColor = oWindow.QuestionGroups("Base Color")
               If Group2_BaseColor IsNot Nothing Then
                   Q3_BaseColor_BaseColor = Group2_BaseColor.Questions("Base Color")
               End If
               If oWindow.ParentWindow IsNot Nothing Then
                   Dim Q3_BaseColor_BaseColor_Group As QuestionGroup = Nothing
                   If Q3_BaseColor_BaseColor Is Nothing Then
                       ' Group and question share the name "Base Color", and the parent fallback
                       ' is asked with that same pair.
                       oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Q3_BaseColor_BaseColor_Group, Q3_BaseColor_BaseColor)
                   End If
               End If
               If Q3_BaseColor_BaseColor IsNot Nothing Then
                   QV3_BaseColor_BaseColorAnswer = Q3_BaseColor_BaseColor.CurrentAnswerBackendName
               End If
           End Sub
           ''' <summary>
           ''' Looks up the dimension on the window itself only. Unlike the question lookups, there
           ''' is no parent-window fallback.
           ''' </summary>
           <JitInPKCaching()> Private Sub InitDimensions()
               If oWindow Is Nothing Then
                   Return
               End If
               ' The Dimension field is passed to FindDimension. The null check that follows
               ' covers the case where no dimension is returned.
               oWindow.FindDimension("Frame Height", D1_FrameHeightFree)
               If D1_FrameHeightFree IsNot Nothing Then
                   ' The Single value is copied once, so a later change to the dimension is
                   ' visible through D1_FrameHeightFree but not through this field.
                   DV1_FrameHeightValue = D1_FrameHeightFree.Value
               End If
           End Sub
           ''' <summary>
           ''' Series ID, then question, then dimension. Each step guards against a Nothing window
           ''' on its own, so the object is still built with default values in that case.
           ''' </summary>
           <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
               Me.oWindow = oWindow

               InitOtherFields()
               InitQuestions1()
               InitDimensions()
           End Sub
       End Class

       Private Partial Class WindowInfo_WNPIE417
           ''' <summary>
           ''' Declares fields only: a window, nine boolean flags with no CFNotSet_ partner, and
           ''' four question groups with their questions and answer strings.
           ''' </summary>
           Public oWindow As AWindow
           ''' <summary>
           ''' None of the CF_ flags on this and the following lines has an initialiser, so each
           ''' starts False.
           ''' </summary>
           Public CF_IsSlabInTrackPoint As Boolean
           Public CF_AcI959Cpto As Boolean
           Public CF_AcI799Cpto As Boolean
           Public CF_AcI776Cpto As Boolean
           Public CF_AcI877Cpto As Boolean
           Public CF_ISINSTEND800366 As Boolean
           Public CF_IsInstLength80013 As Boolean
           Public CF_ISINSTEND799366 As Boolean
           Public CF_IsInstLength79913 As Boolean
           ''' <summary>
           ''' The question, group and answer fields for Sidelite Panel, Door Panel, Parts and Glass
           ''' have no initialisers either, so each starts Nothing.
           ''' </summary>
           Public Group1_SidelitePanel As QuestionGroup
           Public Q2_SidelitePanel_SideliteCustomSlabMadeToOrder As Question
           Public QV2_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String
           Public Group3_DoorPanel As QuestionGroup
           Public Q4_DoorPanel_CustomSlabMadeToOrder As Question
           Public QV4_DoorPanel_CustomSlabMadeToOrderAnswer As String
           Public Group5_Parts As QuestionGroup
           Public Q6_Parts_SearchResults As Question
           Public QV6_Parts_SearchResultsAnswer As String
           Public Group7_Glass As QuestionGroup
           Public Q8_Glass_GlassType As Question
           Public QV8_Glass_GlassTypeAnswer As String
           Public Q9_Glass_GlazingMethod As Question
           Public QV9_Glass_GlazingMethodAnswer As String
       End Class

   End Class
