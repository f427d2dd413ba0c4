' Nested window-info classes each take one WeltaRia.AWindow and, when constructed, copy selected
' data from it into public fields, so that bill-of-materials code in the enclosing class can read
' plain values instead of querying the window each time. Each constructor stores the window first
' and then runs its Init methods in a fixed order. Every Init method returns at once when the
' window is Nothing, which leaves fields at their declared defaults. Questions are looked up by
' group and question name on the window itself, and any not found there are then searched through
' ParentWindow.FindQuestion. The current backend answer name of each found question is copied into
' a matching string field, while dimensions are read from the window only.
Imports System
Imports WeltaRia
Imports WeltaRia.DBInterface
Imports WeltaRia.DBInterface_Constants
Imports WeltaRia.DBInterface_Functions
Imports WeltaRia.DBInterface_Stored_Procedures
Imports ZALDETIA.Visualization
Imports VB = Microsoft.VisualBasic

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
#Region "Orphaned Windows Script"

    Partial Private Class WindowInfo_WNAIV22
        ''' <summary>
        ''' Starts True, like the CFNotSet_ flags of the sibling classes; InitQuestions1 and the
        ''' constructor here neither read nor change it.
        ''' </summary>
        Public [CFNotSet_IsSillExtended] As Boolean = True

#Region "Questions"

#End Region

        ''' <summary>
        ''' Resolves the four Frame sill questions and snapshots their answers in three passes: look
        ''' them up in this window's own Frame group, fill any still Nothing from the parent window,
        ''' then copy CurrentAnswerBackendName for each one found. The passes must run in this
        ''' order, because the answer copy only sees questions that one of the two lookups produced.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' With no window there is nothing to query, so every question and answer field keeps
            ' its current value.
            If (Me.oWindow Is Nothing) Then Exit Sub
            ' If the window has no Frame group, the local lookups are skipped and all four
            ' questions depend on the parent fallback below.
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not Me.Group1_Frame Is Nothing) Then
                Me.Q2_Frame_SillDepth = Me.Group1_Frame.Questions("Sill Depth")
                Me.Q3_Frame_SillType = Me.Group1_Frame.Questions("Sill Type")
                Me.Q4_Frame_SillExtendedtositbrickmould = Me.Group1_Frame.Questions("Sill Extended to sit brickmould")
                Me.Q5_Frame_SillFinish = Me.Group1_Frame.Questions("Sill Finish")
            End If
            ' The fallback runs only for windows that have a parent, and each call is guarded so a
            ' question found locally is never replaced by the parent's. Example: if the local
            ' Frame group has Sill Type but not Sill Depth, only Sill Depth is searched in the
            ' parent.
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                ' The same variable is passed to every FindQuestion call in this block and is not
                ' read afterward.
                Dim owner_of_question As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_SillDepth Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", owner_of_question, Me.Q2_Frame_SillDepth)
                If (Me.Q3_Frame_SillType Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", owner_of_question, Me.Q3_Frame_SillType)
                If (Me.Q4_Frame_SillExtendedtositbrickmould Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Extended to sit brickmould", owner_of_question, Me.Q4_Frame_SillExtendedtositbrickmould)
                If (Me.Q5_Frame_SillFinish Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", owner_of_question, Me.Q5_Frame_SillFinish)
            End If

            If (Not Me.Q2_Frame_SillDepth Is Nothing) Then
                Me.QV2_Frame_SillDepthAnswer = Me.Q2_Frame_SillDepth.CurrentAnswerBackendName
            End If
            If (Not Me.Q3_Frame_SillType Is Nothing) Then
                Me.QV3_Frame_SillTypeAnswer = Me.Q3_Frame_SillType.CurrentAnswerBackendName
            End If
            If (Not Me.Q4_Frame_SillExtendedtositbrickmould Is Nothing) Then
                Me.QV4_Frame_SillExtendedtositbrickmouldAnswer = Me.Q4_Frame_SillExtendedtositbrickmould.CurrentAnswerBackendName
            End If
            If (Not Me.Q5_Frame_SillFinish Is Nothing) Then
                Me.QV5_Frame_SillFinishAnswer = Me.Q5_Frame_SillFinish.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' oWindow must be stored before InitQuestions1 runs, because InitQuestions1 exits
        ''' immediately when oWindow is Nothing.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the window's series ID and its Frame Sill Type answer.
    ''' </summary>
    Private Class WindowInfo_WNAIV203
        ''' <summary>
        ''' Window given to the constructor; every Init method checks it for Nothing before use.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Series ID read from the window once, at construction; it stays 0 when the window is
        ''' Nothing.
        ''' </summary>
        Public [iSeriesID] As Integer

#Region "Questions"
        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_SillType As WeltaRia.Question
        Public QV2_Frame_SillTypeAnswer As String

#End Region

        ''' <summary>
        ''' Copies scalar window properties. The constructor runs it before InitQuestions1, though
        ''' neither method uses the other's results.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Uses the same local-then-parent lookup as the other classes, here for the single Frame
        ''' Sill Type question.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not Me.Group1_Frame Is Nothing) Then
                Me.Q2_Frame_SillType = Me.Group1_Frame.Questions("Sill Type")
            End If
            ' The parent is searched only when the local Frame group lacked Sill Type or was
            ' itself absent.
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim owner_of_question As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_SillType Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", owner_of_question, Me.Q2_Frame_SillType)
            End If

            ' The answer is read once, here. If the question's answer changes later, this string
            ' keeps the old value until a new instance is built. When neither window had the
            ' question, the string stays Nothing.
            If (Not Me.Q2_Frame_SillType Is Nothing) Then
                Me.QV2_Frame_SillTypeAnswer = Me.Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Order matters only in that oWindow is set first; the two Init methods then fill
        ''' independent fields.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshots the window's base product type as text, together with the Frame Jamb Width and
    ''' Other Jamb Extension Width answers.
    ''' </summary>
    Private Class WindowInfo_WNAIV17
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Text of BaseProductType taken at construction; it stays Nothing when the window is
        ''' Nothing.
        ''' </summary>
        Public [sBasePType] As String

#Region "Questions"
        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_JambWidth As WeltaRia.Question
        Public QV2_Frame_JambWidthAnswer As String

        Public Q3_Frame_OtherJambExtensionWidth As WeltaRia.Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String

#End Region

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.sBasePType = Me.oWindow.BaseProductType.ToString
        End Sub
        ''' <summary>
        ''' Looks up both jamb questions in the window's Frame group, falls back to the parent
        ''' window for either one still missing, then copies the answer of each question found.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not Me.Group1_Frame Is Nothing) Then
                Me.Q2_Frame_JambWidth = Me.Group1_Frame.Questions("Jamb Width")
                Me.Q3_Frame_OtherJambExtensionWidth = Me.Group1_Frame.Questions("Other Jamb Extension Width")
            End If
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim owner_of_question As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_JambWidth Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", owner_of_question, Me.Q2_Frame_JambWidth)
                If (Me.Q3_Frame_OtherJambExtensionWidth Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", owner_of_question, Me.Q3_Frame_OtherJambExtensionWidth)
            End If

            ' The two answers are copied independently, so one can be filled while the other stays
            ' Nothing.
            If (Not Me.Q2_Frame_JambWidth Is Nothing) Then
                Me.QV2_Frame_JambWidthAnswer = Me.Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If (Not Me.Q3_Frame_OtherJambExtensionWidth Is Nothing) Then
                Me.QV3_Frame_OtherJambExtensionWidthAnswer = Me.Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If

        End Sub
        <Global.WeltaRia.JitInPKCaching()> _
Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the Frame Jamb Width and Sill Type answers. This class has no InitOtherFields, so only
    ''' question fields are filled.
    ''' </summary>
    Private Class WindowInfo_WNAIV931
        Public oWindow As WeltaRia.AWindow

#Region "Questions"
        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_JambWidth As WeltaRia.Question
        Public QV2_Frame_JambWidthAnswer As String

        Public Q3_Frame_SillType As WeltaRia.Question
        Public QV3_Frame_SillTypeAnswer As String

#End Region

        ''' <summary>
        ''' Same three-pass pattern: local Frame group, parent fallback for missing questions, then
        ''' the answer copy.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not Me.Group1_Frame Is Nothing) Then
                Me.Q2_Frame_JambWidth = Me.Group1_Frame.Questions("Jamb Width")
                Me.Q3_Frame_SillType = Me.Group1_Frame.Questions("Sill Type")
            End If
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim owner_of_question As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_JambWidth Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", owner_of_question, Me.Q2_Frame_JambWidth)
                If (Me.Q3_Frame_SillType Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", owner_of_question, Me.Q3_Frame_SillType)
            End If

            If (Not Me.Q2_Frame_JambWidth Is Nothing) Then
                Me.QV2_Frame_JambWidthAnswer = Me.Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If (Not Me.Q3_Frame_SillType Is Nothing) Then
                Me.QV3_Frame_SillTypeAnswer = Me.Q3_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window before InitQuestions1, which depends on it being set.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshots the Unit Type answers for Mulling Construction Method and Swing Orientation. Its
    ''' CF_/CFNotSet_ pairs are only declared and initialised in this class.
    ''' </summary>
    Private Class WindowInfo_WNAIV513
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Each condition has two fields: the CFNotSet_ member starts True and the CF_ member
        ''' starts False, the Boolean default. No member of this class reads or writes either one
        ''' after initialisation.
        ''' </summary>
        Public [CFNotSet_A11I519Cac] As Boolean = True
        Public [CF_A11I519Cac] As Boolean
        Public [CFNotSet_A11I519Csa] As Boolean = True
        Public [CF_A11I519Csa] As Boolean
        Public [CFNotSet_A11I519Cf] As Boolean = True
        Public [CF_A11I519Cf] As Boolean
        Public [CFNotSet_A11I519Csl] As Boolean = True
        Public [CF_A11I519Csl] As Boolean
        Public [CFNotSet_IsHingedOnLeftSL] As Boolean = True
        Public [CF_IsHingedOnLeftSL] As Boolean
        Public [CFNotSet_IsHingedOnRightSL] As Boolean = True
        Public [CF_IsHingedOnRightSL] As Boolean
        Public [CFNotSet_A13I509Cclp] As Boolean = True
        Public [CF_A13I509Cclp] As Boolean
        Public [CFNotSet_A11I481Cas] As Boolean = True
        Public [CF_A11I481Cas] As Boolean
        Public [CFNotSet_A11I520Cac] As Boolean = True
        Public [CF_A11I520Cac] As Boolean
        Public [CFNotSet_A11I520Csa] As Boolean = True
        Public [CF_A11I520Csa] As Boolean
        Public [CFNotSet_A11I520Cf] As Boolean = True
        Public [CF_A11I520Cf] As Boolean
        Public [CFNotSet_A11I520Csl] As Boolean = True
        Public [CF_A11I520Csl] As Boolean

#Region "Questions"
        ''' <summary>
        ''' Questions here come from the Unit Type group rather than Frame, and the parent fallback
        ''' below searches the same group name.
        ''' </summary>
        Public Group1_UnitType As WeltaRia.QuestionGroup

        Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        Public Q3_UnitType_SwingOrientation As WeltaRia.Question
        Public QV3_UnitType_SwingOrientationAnswer As String

#End Region

        ''' <summary>
        ''' Looks up both Unit Type questions on the window, fills any missing one from the parent,
        ''' then copies each found answer.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If (Not Me.Group1_UnitType Is Nothing) Then
                Me.Q2_UnitType_MullingConstructionMethod = Me.Group1_UnitType.Questions("Mulling Construction Method")
                Me.Q3_UnitType_SwingOrientation = Me.Group1_UnitType.Questions("Swing Orientation")
            End If
            ' Each parent lookup is guarded individually, so a window that has only Swing
            ' Orientation locally still gets Mulling Construction Method from its parent.
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim owner_of_question As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_UnitType_MullingConstructionMethod Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", owner_of_question, Me.Q2_UnitType_MullingConstructionMethod)
                If (Me.Q3_UnitType_SwingOrientation Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", owner_of_question, Me.Q3_UnitType_SwingOrientation)
            End If

            If (Not Me.Q2_UnitType_MullingConstructionMethod Is Nothing) Then
                Me.QV2_UnitType_MullingConstructionMethodAnswer = Me.Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
            If (Not Me.Q3_UnitType_SwingOrientation Is Nothing) Then
                Me.QV3_UnitType_SwingOrientationAnswer = Me.Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' The window is assigned first, so that InitQuestions1 does not exit early.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Collects the most data of any class in this file: the product type, three Frame answers, one
    ''' Door Panel answer and the Door Call Width dimension. Each kind of data is filled by its own
    ''' Init method.
    ''' </summary>
    Private Class WindowInfo_WNAIV509
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts at the ProductTypes value cast from 0 and is overwritten by InitOtherFields
        ''' whenever a window is given.
        ''' </summary>
        Public [iPType] As WeltaRia.ProductTypes = CType(0, WeltaRia.ProductTypes)
        ''' <summary>
        ''' The flag pairs follow the same pattern as in the other classes: CFNotSet_ starts True
        ''' and CF_ starts False. No member of this class changes them.
        ''' </summary>
        Public [CFNotSet_A11I519Cdr] As Boolean = True
        Public [CF_A11I519Cdr] As Boolean
        Public [CFNotSet_A11I519Cfx] As Boolean = True
        Public [CF_A11I519Cfx] As Boolean
        Public [CFNotSet_A11I519Csl] As Boolean = True
        Public [CF_A11I519Csl] As Boolean
        Public [CFNotSet_HasCustomLeftSidelite] As Boolean = True
        Public [CF_HasCustomLeftSidelite] As Boolean
        Public [CFNotSet_IsSideliteCutSlab] As Boolean = True
        Public [CF_IsSideliteCutSlab] As Boolean
        Public [CFNotSet_A11I519Cfd] As Boolean = True
        Public [CF_A11I519Cfd] As Boolean
        Public [CFNotSet_A11I481Cas] As Boolean = True
        Public [CF_A11I481Cas] As Boolean
        Public [CFNotSet_A11I482Cas] As Boolean = True
        Public [CF_A11I482Cas] As Boolean
        Public [CFNotSet_A11I483Cas] As Boolean = True
        Public [CF_A11I483Cas] As Boolean

#Region "Questions"
        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_PVCMultipurposemoulding As WeltaRia.Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String

        Public Q3_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String


        Public Q7_Frame_Weatherstrip As WeltaRia.Question
        Public QV7_Frame_WeatherstripAnswer As String

        ''' <summary>
        ''' Second question group, filled by InitQuestions2 rather than InitQuestions1.
        ''' </summary>
        Public Group5_DoorPanel As WeltaRia.QuestionGroup

        Public Q6_DoorPanel_CustomSlabMadeToOrder As WeltaRia.Question
        Public QV6_DoorPanel_CustomSlabMadeToOrderAnswer As String

#End Region

#Region "Dimensions"
        ''' <summary>
        ''' Dimension object found by name on the window; it stays Nothing when the window has no
        ''' Door Call Width.
        ''' </summary>
        Public D4_DoorCallWidthFree As WeltaRia.Dimension
        ''' <summary>
        ''' A value of -1 means no width was read, and it stays -1 when there is no window or no
        ''' Door Call Width dimension. Example: a window without that dimension leaves -1, while one
        ''' whose dimension Value is 36 gives 36.
        ''' </summary>
        Public DV4_DoorCallWidthValue As Single = (-1)

#End Region

        ''' <summary>
        ''' Copies the window's product type into iPType before any question lookups run.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.iPType = Me.oWindow.ProductType
        End Sub
        ''' <summary>
        ''' Handles the three Frame questions with the usual local lookup, then the parent fallback,
        ''' then the answer copy.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not Me.Group1_Frame Is Nothing) Then
                Me.Q2_Frame_PVCMultipurposemoulding = Me.Group1_Frame.Questions("PVC Multipurpose moulding")
                Me.Q3_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions("Exterior Frame Material")

                Me.Q7_Frame_Weatherstrip = Me.Group1_Frame.Questions("Weatherstrip")
            End If
            ' Only questions still Nothing after the local pass are sought in the parent, so local
            ' answers take precedence.
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim owner_of_question As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_PVCMultipurposemoulding Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", owner_of_question, Me.Q2_Frame_PVCMultipurposemoulding)
                If (Me.Q3_Frame_ExteriorFrameMaterial Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", owner_of_question, Me.Q3_Frame_ExteriorFrameMaterial)
                If (Me.Q7_Frame_Weatherstrip Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", owner_of_question, Me.Q7_Frame_Weatherstrip)
            End If

            If (Not Me.Q2_Frame_PVCMultipurposemoulding Is Nothing) Then
                Me.QV2_Frame_PVCMultipurposemouldingAnswer = Me.Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If (Not Me.Q3_Frame_ExteriorFrameMaterial Is Nothing) Then
                Me.QV3_Frame_ExteriorFrameMaterialAnswer = Me.Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If (Not Me.Q7_Frame_Weatherstrip Is Nothing) Then
                Me.QV7_Frame_WeatherstripAnswer = Me.Q7_Frame_Weatherstrip.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Handles the Door Panel group separately with the same local-then-parent pattern. It uses
        ''' its own owner_of_question and does not depend on what InitQuestions1 found.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (Me.oWindow Is Nothing) Then Exit Sub
            ' If the window has no Door Panel group, the question can still come from the parent
            ' below.
            Me.Group5_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If (Not Me.Group5_DoorPanel Is Nothing) Then
                Me.Q6_DoorPanel_CustomSlabMadeToOrder = Me.Group5_DoorPanel.Questions("Custom Slab Made To Order")
            End If
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim owner_of_question As WeltaRia.QuestionGroup = Nothing
                If (Me.Q6_DoorPanel_CustomSlabMadeToOrder Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", owner_of_question, Me.Q6_DoorPanel_CustomSlabMadeToOrder)
            End If

            If (Not Me.Q6_DoorPanel_CustomSlabMadeToOrder Is Nothing) Then
                Me.QV6_DoorPanel_CustomSlabMadeToOrderAnswer = Me.Q6_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Unlike the questions, the dimension is searched only on this window through
        ''' FindDimension, with no parent fallback. The Dimension object found is read once into
        ''' DV4_DoorCallWidthValue.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitDimensions()
            If (Me.oWindow Is Nothing) Then Exit Sub
            ' FindDimension receives D4_DoorCallWidthFree as its second argument, and the check
            ' below treats a Nothing result as not found.
            Me.oWindow.FindDimension("Door Call Width", Me.D4_DoorCallWidthFree)
            If (Not Me.D4_DoorCallWidthFree Is Nothing) Then
                Me.DV4_DoorCallWidthValue = Me.D4_DoorCallWidthFree.Value
            End If
        End Sub
        ''' <summary>
        ''' Runs all four Init methods in sequence. Each one checks oWindow on its own, so a Nothing
        ''' window leaves every field at its declared default, including DV4_DoorCallWidthValue at
        ''' -1.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitDimensions()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the Unit Type Mulling Construction Method answer and declares a set of condition
    ''' flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIV514
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' CFNotSet_ members start True and CF_ members start False; no member of this class reads
        ''' or writes them.
        ''' </summary>
        Public [CFNotSet_A11I520Cac] As Boolean = True
        Public [CF_A11I520Cac] As Boolean
        Public [CFNotSet_A11I520Csa] As Boolean = True
        Public [CF_A11I520Csa] As Boolean
        Public [CFNotSet_A11I520Cf] As Boolean = True
        Public [CF_A11I520Cf] As Boolean
        Public [CFNotSet_A11I520Csl] As Boolean = True
        Public [CF_A11I520Csl] As Boolean
        Public [CFNotSet_IsHingedOnLeftSL] As Boolean = True
        Public [CF_IsHingedOnLeftSL] As Boolean
        Public [CFNotSet_IsHingedOnRightSL] As Boolean = True
        Public [CF_IsHingedOnRightSL] As Boolean
        Public [CFNotSet_A13I510Cclp] As Boolean = True
        Public [CF_A13I510Cclp] As Boolean
        Public [CFNotSet_A11I482Cas] As Boolean = True
        Public [CF_A11I482Cas] As Boolean
        Public [CFNotSet_A11I517C3] As Boolean = True
        Public [CF_A11I517C3] As Boolean
        Public [CFNotSet_A11I517C4] As Boolean = True
        Public [CF_A11I517C4] As Boolean
        Public [CFNotSet_A11I483Cas] As Boolean = True
        Public [CF_A11I483Cas] As Boolean
        Public [CFNotSet_A11I521Cac] As Boolean = True
        Public [CF_A11I521Cac] As Boolean
        Public [CFNotSet_A11I521Csa] As Boolean = True
        Public [CF_A11I521Csa] As Boolean
        Public [CFNotSet_A11I521Cf] As Boolean = True
        Public [CF_A11I521Cf] As Boolean
        Public [CFNotSet_A11I521Csl] As Boolean = True
        Public [CF_A11I521Csl] As Boolean

#Region "Questions"
        Public Group1_UnitType As WeltaRia.QuestionGroup

        Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

#End Region

        ''' <summary>
        ''' Single-question version of the Unit Type lookup: local group first, then the parent
        ''' window, then the answer copy.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If (Not Me.Group1_UnitType Is Nothing) Then
                Me.Q2_UnitType_MullingConstructionMethod = Me.Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim owner_of_question As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_UnitType_MullingConstructionMethod Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", owner_of_question, Me.Q2_UnitType_MullingConstructionMethod)
            End If

            If (Not Me.Q2_UnitType_MullingConstructionMethod Is Nothing) Then
                Me.QV2_UnitType_MullingConstructionMethodAnswer = Me.Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' oWindow is set before InitQuestions1, which needs it.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Mirrors WindowInfo_WNAIV509 in its questions and dimension, but it has no product type field
    ''' and no InitOtherFields. Its flag names refer to the right sidelite where WindowInfo_WNAIV509
    ''' refers to the left.
    ''' </summary>
    Private Class WindowInfo_WNAIV510
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Flag pairs start with CFNotSet_ True and CF_ False, and this class never changes them.
        ''' </summary>
        Public [CFNotSet_A11I520Cdr] As Boolean = True
        Public [CF_A11I520Cdr] As Boolean
        Public [CFNotSet_A11I520Cfx] As Boolean = True
        Public [CF_A11I520Cfx] As Boolean
        Public [CFNotSet_A11I520Csl] As Boolean = True
        Public [CF_A11I520Csl] As Boolean
        Public [CFNotSet_HasCustomRightSidelite] As Boolean = True
        Public [CF_HasCustomRightSidelite] As Boolean
        Public [CFNotSet_IsSideliteCutSlab] As Boolean = True
        Public [CF_IsSideliteCutSlab] As Boolean
        Public [CFNotSet_A11I520Cfd] As Boolean = True
        Public [CF_A11I520Cfd] As Boolean
        Public [CFNotSet_A11I481Cas] As Boolean = True
        Public [CF_A11I481Cas] As Boolean
        Public [CFNotSet_A11I482Cas] As Boolean = True
        Public [CF_A11I482Cas] As Boolean
        Public [CFNotSet_A11I483Cas] As Boolean = True
        Public [CF_A11I483Cas] As Boolean

#Region "Questions"
        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_PVCMultipurposemoulding As WeltaRia.Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String

        Public Q3_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String


        Public Q7_Frame_Weatherstrip As WeltaRia.Question
        Public QV7_Frame_WeatherstripAnswer As String

        Public Group5_DoorPanel As WeltaRia.QuestionGroup

        Public Q6_DoorPanel_CustomSlabMadeToOrder As WeltaRia.Question
        Public QV6_DoorPanel_CustomSlabMadeToOrderAnswer As String

#End Region

#Region "Dimensions"
        Public D4_DoorCallWidthFree As WeltaRia.Dimension
        ''' <summary>
        ''' Keeps -1 unless InitDimensions finds Door Call Width on this window; the parent window
        ''' is not consulted.
        ''' </summary>
        Public DV4_DoorCallWidthValue As Single = (-1)

#End Region

        ''' <summary>
        ''' Resolves the three Frame questions locally, fills gaps from the parent window, then
        ''' copies the answers.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not Me.Group1_Frame Is Nothing) Then
                Me.Q2_Frame_PVCMultipurposemoulding = Me.Group1_Frame.Questions("PVC Multipurpose moulding")
                Me.Q3_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions("Exterior Frame Material")

                Me.Q7_Frame_Weatherstrip = Me.Group1_Frame.Questions("Weatherstrip")
            End If
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim owner_of_question As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_PVCMultipurposemoulding Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", owner_of_question, Me.Q2_Frame_PVCMultipurposemoulding)
                If (Me.Q3_Frame_ExteriorFrameMaterial Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", owner_of_question, Me.Q3_Frame_ExteriorFrameMaterial)
                If (Me.Q7_Frame_Weatherstrip Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", owner_of_question, Me.Q7_Frame_Weatherstrip)
            End If

            If (Not Me.Q2_Frame_PVCMultipurposemoulding Is Nothing) Then
                Me.QV2_Frame_PVCMultipurposemouldingAnswer = Me.Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If (Not Me.Q3_Frame_ExteriorFrameMaterial Is Nothing) Then
                Me.QV3_Frame_ExteriorFrameMaterialAnswer = Me.Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If (Not Me.Q7_Frame_Weatherstrip Is Nothing) Then
                Me.QV7_Frame_WeatherstripAnswer = Me.Q7_Frame_Weatherstrip.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Door Panel lookup, kept separate from the Frame lookups and independent of their
        ''' results.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.Group5_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If (Not Me.Group5_DoorPanel Is Nothing) Then
                Me.Q6_DoorPanel_CustomSlabMadeToOrder = Me.Group5_DoorPanel.Questions("Custom Slab Made To Order")
            End If
            If (Not Me.oWindow.ParentWindow Is Nothing) Then
                Dim owner_of_question As WeltaRia.QuestionGroup = Nothing
                If (Me.Q6_DoorPanel_CustomSlabMadeToOrder Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", owner_of_question, Me.Q6_DoorPanel_CustomSlabMadeToOrder)
            End If

            If (Not Me.Q6_DoorPanel_CustomSlabMadeToOrder Is Nothing) Then
                Me.QV6_DoorPanel_CustomSlabMadeToOrderAnswer = Me.Q6_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Reads the Door Call Width only from this window and copies its Value when the dimension
        ''' is found.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitDimensions()
            If (Me.oWindow Is Nothing) Then Exit Sub
            Me.oWindow.FindDimension("Door Call Width", Me.D4_DoorCallWidthFree)
            If (Not Me.D4_DoorCallWidthFree Is Nothing) Then
                Me.DV4_DoorCallWidthValue = Me.D4_DoorCallWidthFree.Value
            End If
        End Sub
        ''' <summary>
        ''' Same call order as WindowInfo_WNAIV509's constructor, minus InitOtherFields.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitDimensions()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAIV515
        ''' <summary>
        ''' Unlike the other classes, these CF_ flags have no CFNotSet_ partners and all start
        ''' False.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public [CF_A11I521Cac] As Boolean
        Public [CF_A11I521Csa] As Boolean
        Public [CF_A11I521Cf] As Boolean
        Public [CF_A11I521Csl] As Boolean
        Public [CF_IsHingedOnLeftSL] As Boolean
        Public [CF_IsHingedOnRightSL] As Boolean
        Public [CF_A13I511Cclp] As Boolean
        Public [CF_A11I517C4] As Boolean
        Public [CF_A11I482Cas] As Boolean
        Public [CF_A11I522Cac] As Boolean
        Public [CF_A11I522Csa] As Boolean
        Public [CF_A11I522Cf] As Boolean
        Public [CF_A11I522Csl] As Boolean
        Public [CF_A11I549Csa] As Boolean
        Public [CF_A11I550Cac] As Boolean
        Public [CF_A11I549Cac] As Boolean
        Public [CF_A11I550Csa] As Boolean
        Public [CF_A11I550Cdr] As Boolean
        Public [CF_A11I549Cdr] As Boolean

#Region "Questions"
        ''' <summary>
        ''' Follows the same naming as the other classes: the group, the question, and the copied
        ''' backend answer name for Mulling Construction Method.
        ''' </summary>
        Public Group1_UnitType As WeltaRia.QuestionGroup

        Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

#End Region

    End Class
#End Region

End Class
