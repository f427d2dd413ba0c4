' Gathers, for one window object at a time, the configuration questions, their current answers and
' selected dimensions, using nested helper classes inside the GeneratedScript_BillOfMaterials
' partial class. Each helper's constructor stores the AWindow and then runs its Init methods in a
' fixed order. Every Init method returns early when the window is Nothing, which leaves its fields
' at their declared defaults. A question is looked up first in the window's own named group and,
' only if it is not found there, through the parent window's FindQuestion; the answer's backend
' name is then copied into a string field. Dimensions are requested from the window alone by name,
' and their value fields stay -1 when nothing is found.
Imports WeltaRia.DALDataBaseInterface
Imports [Interface] = WeltaRia.PKInterface.Type
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    Partial Private Class WindowInfo_WNAIV515
        ''' <summary>
        ''' The constructor stores the window and then runs the single lookup pass, so the Unit Type
        ''' answer is already filled in once the object exists.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be assigned before InitQuestions1 runs, because that method reads
            ' oWindow and returns at once when it is Nothing. Putting the call first would leave
            ' every question field empty.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        ''' <summary>
        ''' Each CFNotSet_ flag starts True. In the sibling helpers a CFNotSet_ field sits next to a
        ''' CF_ field with the same suffix, so a reader can tell a value that was never assigned
        ''' from one that was assigned False. Only the True-initialised flags are declared in this
        ''' class.
        ''' </summary>
        Public CFNotSet_A11I521Cac As Boolean = True
        Public CFNotSet_A11I521Csa As Boolean = True
        Public CFNotSet_A11I521Cf As Boolean = True
        Public CFNotSet_A11I521Csl As Boolean = True
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        Public CFNotSet_A13I511Cclp As Boolean = True
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CFNotSet_A11I522Cac As Boolean = True
        Public CFNotSet_A11I522Csa As Boolean = True
        Public CFNotSet_A11I522Cf As Boolean = True
        Public CFNotSet_A11I522Csl As Boolean = True
        Public CFNotSet_A11I549Csa As Boolean = True
        Public CFNotSet_A11I550Cac As Boolean = True
        Public CFNotSet_A11I549Cac As Boolean = True
        Public CFNotSet_A11I550Csa As Boolean = True
        Public CFNotSet_A11I550Cdr As Boolean = True
        Public CFNotSet_A11I549Cdr As Boolean = True
        ''' <summary>
        ''' Finds the Mulling Construction Method question of the Unit Type group and copies its
        ''' current backend answer name. The window's own group is searched first, then the parent
        ''' window. If both lookups fail, the question field and the answer field both stay Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' With a Nothing window every field keeps its default, and the QuestionGroups access
            ' below is never reached.
            If oWindow Is Nothing Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            ' The parent fallback runs only when a parent exists and only for a question the local
            ' lookup left as Nothing. A question defined on the window itself therefore takes
            ' precedence over the parent's question of the same name.
            If oWindow.ParentWindow IsNot Nothing Then
                ' parentQuestionGroup only receives FindQuestion's group result. It is never
                ' copied into Group1_UnitType, so that field stays Nothing even when the question
                ' was found through the parent.
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", parentQuestionGroup, Q2_UnitType_MullingConstructionMethod)
            End If
            ' The answer is read once, at construction. Later changes to the question's answer do
            ' not update the string field, but the Question reference can be read again.
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds, for one window, three Frame questions, the Custom Slab Made To Order question of the
    ''' Door Panel group and the Door Call Width dimension, each with a cached value, plus nine
    ''' CFNotSet_/CF_ Boolean pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIV511
        Public oWindow As AWindow
        ''' <summary>
        ''' Sets oWindow first, then fills the Frame questions, the Door Panel question and the
        ''' dimension. The three Init methods write separate sets of fields, so their relative order
        ''' does not change which fields are filled, but all three need oWindow to be set already.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
            InitDimensions()
        End Sub
        ''' <summary>
        ''' Flag pairs: each CFNotSet_ field starts True, and its CF_ partner holds False until
        ''' assigned. Reading CF_ alone cannot tell a stored False from a value that was never set.
        ''' </summary>
        Public CFNotSet_A11I521Cdr As Boolean = True
        Public CF_A11I521Cdr As Boolean
        Public CFNotSet_A11I521Cfx As Boolean = True
        Public CF_A11I521Cfx As Boolean
        Public CFNotSet_A11I521Csl As Boolean = True
        Public CF_A11I521Csl As Boolean
        Public CFNotSet_HasCustomRightSidelite As Boolean = True
        Public CF_HasCustomRightSidelite As Boolean
        Public CFNotSet_IsSideliteCutSlab As Boolean = True
        Public CF_IsSideliteCutSlab As Boolean
        Public CFNotSet_A11I521Cfd As Boolean = True
        Public CF_A11I521Cfd As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
        Public Q7_Frame_Weatherstrip As Question
        Public QV7_Frame_WeatherstripAnswer As String
        ''' <summary>
        ''' Looks up the three Frame questions in one pass. All local lookups run before any parent
        ''' fallback, and each fallback is separate, so in a single call one question can come from
        ''' the window and another from the parent.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
                Q3_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q7_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' The three FindQuestion calls share one group variable. Whatever group the last
                ' call leaves in it is discarded when the method ends, and Group1_Frame is not
                ' updated from it.
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", parentQuestionGroup, Q2_Frame_PVCMultipurposemoulding)
                If Q3_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", parentQuestionGroup, Q3_Frame_ExteriorFrameMaterial)
                If Q7_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", parentQuestionGroup, Q7_Frame_Weatherstrip)
            End If
            ' Each answer string is filled only when its question was found. A question missing
            ' from both the window and the parent leaves its QV field Nothing.
            If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If Q3_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV3_Frame_ExteriorFrameMaterialAnswer = Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q7_Frame_Weatherstrip IsNot Nothing Then
                QV7_Frame_WeatherstripAnswer = Q7_Frame_Weatherstrip.CurrentAnswerBackendName
            End If
        End Sub
        Public Group5_DoorPanel As QuestionGroup
        Public Q6_DoorPanel_CustomSlabMadeToOrder As Question
        Public QV6_DoorPanel_CustomSlabMadeToOrderAnswer As String
        ''' <summary>
        ''' Uses the same two-stage lookup, local group first and then the parent, for the single
        ''' Door Panel question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group5_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group5_DoorPanel IsNot Nothing Then
                Q6_DoorPanel_CustomSlabMadeToOrder = Group5_DoorPanel.Questions("Custom Slab Made To Order")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q6_DoorPanel_CustomSlabMadeToOrder Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", parentQuestionGroup, Q6_DoorPanel_CustomSlabMadeToOrder)
            End If
            If Q6_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
                QV6_DoorPanel_CustomSlabMadeToOrderAnswer = Q6_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
            End If
        End Sub
        Public D4_DoorCallWidthFree As Dimension
        ''' <summary>
        ''' -1 is the starting value. It stays -1 when oWindow is Nothing or when FindDimension
        ''' yields no Dimension, so a caller can check this field without touching
        ''' D4_DoorCallWidthFree.
        ''' </summary>
        Public DV4_DoorCallWidthValue As System.Single = -1
        ''' <summary>
        ''' Unlike the question lookups, this method has no parent fallback step. The dimension is
        ''' requested from the window only, by name, and D4_DoorCallWidthFree is passed for
        ''' FindDimension to fill.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            oWindow.FindDimension("Door Call Width", D4_DoorCallWidthFree)
            If D4_DoorCallWidthFree IsNot Nothing Then
                ' Example: a found dimension whose Value is 36 gives DV4_DoorCallWidthValue = 36.
                ' If no dimension is found, the field keeps -1.
                DV4_DoorCallWidthValue = D4_DoorCallWidthFree.Value
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds the Mulling Construction Method question of the Unit Type group for one window, using
    ''' the same lookup as WindowInfo_WNAIV515, plus seven CFNotSet_/CF_ pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIV516
        Public oWindow As AWindow
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The constructor stores the window and runs the one lookup pass. With a Nothing
            ' window, the question, its group and the answer all stay Nothing.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        Public CFNotSet_A11I522Cac As Boolean = True
        Public CF_A11I522Cac As Boolean
        Public CFNotSet_A11I522Csa As Boolean = True
        Public CF_A11I522Csa As Boolean
        Public CFNotSet_A11I522Cf As Boolean = True
        Public CF_A11I522Cf As Boolean
        Public CFNotSet_A11I522Csl As Boolean = True
        Public CF_A11I522Csl As Boolean
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CF_IsHingedOnLeftSL As Boolean
        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        Public CF_IsHingedOnRightSL As Boolean
        Public CFNotSet_A13I512Cclp As Boolean = True
        Public CF_A13I512Cclp As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        ''' <summary>
        ''' Fallback example: suppose the window has a Unit Type group without a Mulling
        ''' Construction Method question, and its parent has that question. The Question field then
        ''' refers to the parent's question, and the answer field holds the parent's current backend
        ''' name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", parentQuestionGroup, Q2_UnitType_MullingConstructionMethod)
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Mirrors WindowInfo_WNAIV511 line for line, with 522 in place of 521 in four of the flag pair
    ''' names. The Frame, Door Panel and Door Call Width lookups are identical.
    ''' </summary>
    Private Class WindowInfo_WNAIV512
        Public oWindow As AWindow
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' oWindow is assigned first because all three Init methods return immediately on a
            ' Nothing window.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
            InitDimensions()
        End Sub
        Public CFNotSet_A11I522Cdr As Boolean = True
        Public CF_A11I522Cdr As Boolean
        Public CFNotSet_A11I522Cfx As Boolean = True
        Public CF_A11I522Cfx As Boolean
        Public CFNotSet_A11I522Csl As Boolean = True
        Public CF_A11I522Csl As Boolean
        Public CFNotSet_HasCustomRightSidelite As Boolean = True
        Public CF_HasCustomRightSidelite As Boolean
        Public CFNotSet_IsSideliteCutSlab As Boolean = True
        Public CF_IsSideliteCutSlab As Boolean
        Public CFNotSet_A11I522Cfd As Boolean = True
        Public CF_A11I522Cfd As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
        Public Q7_Frame_Weatherstrip As Question
        Public QV7_Frame_WeatherstripAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' A Nothing result from QuestionGroups is treated as an absent group. Each Frame
            ' question then goes straight to the parent fallback.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
                Q3_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q7_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", parentQuestionGroup, Q2_Frame_PVCMultipurposemoulding)
                If Q3_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", parentQuestionGroup, Q3_Frame_ExteriorFrameMaterial)
                If Q7_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", parentQuestionGroup, Q7_Frame_Weatherstrip)
            End If
            If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If Q3_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV3_Frame_ExteriorFrameMaterialAnswer = Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q7_Frame_Weatherstrip IsNot Nothing Then
                QV7_Frame_WeatherstripAnswer = Q7_Frame_Weatherstrip.CurrentAnswerBackendName
            End If
        End Sub
        Public Group5_DoorPanel As QuestionGroup
        Public Q6_DoorPanel_CustomSlabMadeToOrder As Question
        Public QV6_DoorPanel_CustomSlabMadeToOrderAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group5_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group5_DoorPanel IsNot Nothing Then
                Q6_DoorPanel_CustomSlabMadeToOrder = Group5_DoorPanel.Questions("Custom Slab Made To Order")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q6_DoorPanel_CustomSlabMadeToOrder Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", parentQuestionGroup, Q6_DoorPanel_CustomSlabMadeToOrder)
            End If
            If Q6_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
                QV6_DoorPanel_CustomSlabMadeToOrderAnswer = Q6_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
            End If
        End Sub
        Public D4_DoorCallWidthFree As Dimension
        Public DV4_DoorCallWidthValue As System.Single = -1
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            ' FindDimension fills D4_DoorCallWidthFree. The Value is copied only when that call
            ' produced a Dimension; otherwise DV4_DoorCallWidthValue keeps its -1 default.
            oWindow.FindDimension("Door Call Width", D4_DoorCallWidthFree)
            If D4_DoorCallWidthFree IsNot Nothing Then
                DV4_DoorCallWidthValue = D4_DoorCallWidthFree.Value
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds, for one window, its product type, four Frame questions with cached answers, the Call
    ''' Height dimension and one CFNotSet_/CF_ pair. The four questions are Sill Type, Transom Frame
    ''' Material and the top and bottom Prep for BM choices.
    ''' </summary>
    Private Class WindowInfo_WNAIV13

        Public oWindow As AWindow
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs first, so iPType is set before the question and dimension
            ' passes, although those passes do not read it.
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub
        ''' <summary>
        ''' CType(Nothing, ProductTypes) gives the default value of ProductTypes. It remains the
        ''' default when oWindow is Nothing, so the default value alone does not show that a product
        ''' type was read from the window.
        ''' </summary>
        Public iPType As ProductTypes = CType(Nothing, ProductTypes)
        Public CFNotSet_IsGroundLevelDirectSetSeparateSidelite As Boolean = True
        Public CF_IsGroundLevelDirectSetSeparateSidelite As Boolean
        ''' <summary>
        ''' Reads the window's ProductType into iPType once, during construction.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
        End Sub
        Public Group2_Frame As QuestionGroup
        Public Q3_Frame_SillType As Question
        Public QV3_Frame_SillTypeAnswer As String
        Public Q4_Frame_TransomFrameMaterial As Question
        Public QV4_Frame_TransomFrameMaterialAnswer As String
        Public Q5_Frame_PrepforBMTop As Question
        Public QV5_Frame_PrepforBMTopAnswer As String
        Public Q6_Frame_PrepforBMBottom As Question
        Public QV6_Frame_PrepforBMBottomAnswer As String
        ''' <summary>
        ''' Resolves four Frame questions with the same local-then-parent rule. This pass reads the
        ''' top and bottom Prep for BM questions, whereas WindowInfo_WNAIV14 reads the left and
        ''' right ones from the same Frame group.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group2_Frame = oWindow.QuestionGroups("Frame")
            If Group2_Frame IsNot Nothing Then
                Q3_Frame_SillType = Group2_Frame.Questions("Sill Type")
                Q4_Frame_TransomFrameMaterial = Group2_Frame.Questions("Transom Frame Material")
                Q5_Frame_PrepforBMTop = Group2_Frame.Questions("Prep for BM (Top)")
                Q6_Frame_PrepforBMBottom = Group2_Frame.Questions("Prep for BM (Bottom)")
            End If
            ' Each missing question gets its own FindQuestion call on the parent. A failed parent
            ' lookup for Sill Type therefore does not prevent the Transom Frame Material lookup.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q3_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", parentQuestionGroup, Q3_Frame_SillType)
                If Q4_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", parentQuestionGroup, Q4_Frame_TransomFrameMaterial)
                If Q5_Frame_PrepforBMTop Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Top)", parentQuestionGroup, Q5_Frame_PrepforBMTop)
                If Q6_Frame_PrepforBMBottom Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Bottom)", parentQuestionGroup, Q6_Frame_PrepforBMBottom)
            End If
            If Q3_Frame_SillType IsNot Nothing Then
                QV3_Frame_SillTypeAnswer = Q3_Frame_SillType.CurrentAnswerBackendName
            End If
            If Q4_Frame_TransomFrameMaterial IsNot Nothing Then
                QV4_Frame_TransomFrameMaterialAnswer = Q4_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
            If Q5_Frame_PrepforBMTop IsNot Nothing Then
                QV5_Frame_PrepforBMTopAnswer = Q5_Frame_PrepforBMTop.CurrentAnswerBackendName
            End If
            If Q6_Frame_PrepforBMBottom IsNot Nothing Then
                QV6_Frame_PrepforBMBottomAnswer = Q6_Frame_PrepforBMBottom.CurrentAnswerBackendName
            End If
        End Sub
        Public D1_CallHeightFree As Dimension
        ''' <summary>
        ''' Starts at -1. For example, a window with no Call Height dimension leaves
        ''' DV1_CallHeightValue at -1 while D1_CallHeightFree stays Nothing.
        ''' </summary>
        Public DV1_CallHeightValue As System.Single = -1
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            ' Call Height is looked up on this window only. There is no parent fallback step here
            ' as there is for questions.
            oWindow.FindDimension("Call Height", D1_CallHeightFree)
            If D1_CallHeightFree IsNot Nothing Then
                DV1_CallHeightValue = D1_CallHeightFree.Value
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds two Frame questions, Frame Thickness and Transom Frame Material, with their cached
    ''' answers, plus four CFNotSet_/CF_ pairs. This helper has no dimension fields.
    ''' </summary>
    Private Class WindowInfo_WNAIV27
        Public oWindow As AWindow
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        Public CFNotSet_A11I681Cstructural As Boolean = True
        Public CF_A11I681Cstructural As Boolean
        Public CFNotSet_A11I652Cleft As Boolean = True
        Public CF_A11I652Cleft As Boolean
        Public CFNotSet_A11I652Cright As Boolean = True
        Public CF_A11I652Cright As Boolean
        Public CFNotSet_A11I652Ccenter As Boolean = True
        Public CF_A11I652Ccenter As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_FrameThickness As Question
        Public QV2_Frame_FrameThicknessAnswer As String
        Public Q3_Frame_TransomFrameMaterial As Question
        Public QV3_Frame_TransomFrameMaterialAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_FrameThickness = Group1_Frame.Questions("Frame Thickness")
                Q3_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            ' Both questions share one fallback block. If the window has no Frame group at all,
            ' both are taken from the parent when it has them, or both stay Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", parentQuestionGroup, Q2_Frame_FrameThickness)
                If Q3_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", parentQuestionGroup, Q3_Frame_TransomFrameMaterial)
            End If
            If Q2_Frame_FrameThickness IsNot Nothing Then
                QV2_Frame_FrameThicknessAnswer = Q2_Frame_FrameThickness.CurrentAnswerBackendName
            End If
            If Q3_Frame_TransomFrameMaterial IsNot Nothing Then
                QV3_Frame_TransomFrameMaterialAnswer = Q3_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV14

        ''' <summary>
        ''' These fields use the same suffixes as the four pairs in WindowInfo_WNAIV27. Each holds
        ''' False until it is assigned.
        ''' </summary>
        Public oWindow As AWindow
        Public CF_A11I681Cstructural As Boolean
        Public CF_A11I652Cleft As Boolean
        Public CF_A11I652Cright As Boolean
        Public CF_A11I652Ccenter As Boolean
        ''' <summary>
        ''' Reads the window's ProductType into iPType. A Nothing window leaves iPType unchanged.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        ''' <summary>
        ''' Uses the same Unit Type lookup as WindowInfo_WNAIV515 and WindowInfo_WNAIV516.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", parentQuestionGroup, Q2_UnitType_MullingConstructionMethod)
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_SillType As Question
        Public QV4_Frame_SillTypeAnswer As String
        Public Q7_Frame_FrameThickness As Question
        Public QV7_Frame_FrameThicknessAnswer As String
        Public Q8_Frame_TransomFrameMaterial As Question
        Public QV8_Frame_TransomFrameMaterialAnswer As String
        Public Q9_Frame_PrepforBMLeft As Question
        Public QV9_Frame_PrepforBMLeftAnswer As String
        Public Q10_Frame_PrepforBMRight As Question
        Public QV10_Frame_PrepforBMRightAnswer As String
        ''' <summary>
        ''' Resolves five Frame questions in one pass, including the left and right Prep for BM
        ''' choices. Frame Thickness and Transom Frame Material are looked up by the same group and
        ''' question names that WindowInfo_WNAIV27 uses.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Fetches the group by the same "Frame" name the other helpers use. Each helper keeps
            ' its own reference in its own field.
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_SillType = Group3_Frame.Questions("Sill Type")
                Q7_Frame_FrameThickness = Group3_Frame.Questions("Frame Thickness")
                Q8_Frame_TransomFrameMaterial = Group3_Frame.Questions("Transom Frame Material")
                Q9_Frame_PrepforBMLeft = Group3_Frame.Questions("Prep for BM (Left)")
                Q10_Frame_PrepforBMRight = Group3_Frame.Questions("Prep for BM (Right)")
            End If
            ' Example: a window whose own Frame group has Sill Type but not Prep for BM (Left)
            ' gets Sill Type locally and requests only Prep for BM (Left) from the parent, along
            ' with any other question still Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q4_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", parentQuestionGroup, Q4_Frame_SillType)
                If Q7_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", parentQuestionGroup, Q7_Frame_FrameThickness)
                If Q8_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", parentQuestionGroup, Q8_Frame_TransomFrameMaterial)
                If Q9_Frame_PrepforBMLeft Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Left)", parentQuestionGroup, Q9_Frame_PrepforBMLeft)
                If Q10_Frame_PrepforBMRight Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Right)", parentQuestionGroup, Q10_Frame_PrepforBMRight)
            End If
            If Q4_Frame_SillType IsNot Nothing Then
                QV4_Frame_SillTypeAnswer = Q4_Frame_SillType.CurrentAnswerBackendName
            End If
            If Q7_Frame_FrameThickness IsNot Nothing Then
                QV7_Frame_FrameThicknessAnswer = Q7_Frame_FrameThickness.CurrentAnswerBackendName
            End If
            If Q8_Frame_TransomFrameMaterial IsNot Nothing Then
                QV8_Frame_TransomFrameMaterialAnswer = Q8_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
            If Q9_Frame_PrepforBMLeft IsNot Nothing Then
                QV9_Frame_PrepforBMLeftAnswer = Q9_Frame_PrepforBMLeft.CurrentAnswerBackendName
            End If
            If Q10_Frame_PrepforBMRight IsNot Nothing Then
                QV10_Frame_PrepforBMRightAnswer = Q10_Frame_PrepforBMRight.CurrentAnswerBackendName
            End If
        End Sub
        Public Group5_Hardware As QuestionGroup
        Public Q6_Hardware_HingesonSidelite As Question
        Public QV6_Hardware_HingesonSideliteAnswer As String
        ''' <summary>
        ''' Looks up Hinges on Sidelite in the Hardware group with the same local-then-parent rule.
        ''' It caches the backend answer name, or leaves the answer Nothing when neither the window
        ''' nor the parent has the question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            Group5_Hardware = oWindow.QuestionGroups("Hardware")
            If Group5_Hardware IsNot Nothing Then
                Q6_Hardware_HingesonSidelite = Group5_Hardware.Questions("Hinges on Sidelite")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentQuestionGroup As QuestionGroup = Nothing
                If Q6_Hardware_HingesonSidelite Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hinges on Sidelite", parentQuestionGroup, Q6_Hardware_HingesonSidelite)
            End If
            ' The answer string is copied only when the question was found, so
            ' QV6_Hardware_HingesonSideliteAnswer stays Nothing otherwise.
            If Q6_Hardware_HingesonSidelite IsNot Nothing Then
                QV6_Hardware_HingesonSideliteAnswer = Q6_Hardware_HingesonSidelite.CurrentAnswerBackendName
            End If
        End Sub
    End Class

End Class
