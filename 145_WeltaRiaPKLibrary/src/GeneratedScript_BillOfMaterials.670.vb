' Builds small per-window snapshot objects for the bill-of-materials script. Each nested class
' takes an AWindow and, in its constructor, copies out what later code reads: series ID or product
' type, named question groups, specific questions, and each question's current backend answer
' name. A question is looked up in the window's own group first. Only if that fails, and the
' window has a parent, is the parent asked through FindQuestion. Constructors store the window
' before calling the Init methods, and each Init method returns at once on a Nothing window,
' leaving every field at its default.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " WindowInfo_WNPE302 Class "
    Partial Private Class WindowInfo_WNPE302
        ''' <summary>
        ''' Stores the window first because InitOtherFields and InitQuestions1 both read Me.oWindow;
        ''' calling them before the assignment would leave every snapshot field at its default.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE324 Class "
    ''' <summary>
    ''' Captures the "Sill Type" answer from the "Frame" group, falling back to the parent window
    ''' when this window lacks it.
    ''' </summary>
    Private Class WindowInfo_WNPE324
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String
        ''' <summary>
        ''' Resolves the question and then its answer in three stages: own group, parent fallback,
        ''' answer read. Each stage tolerates a Nothing result from the one before, so no stage
        ''' throws on a missing group or question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' On a Nothing window the group, question and answer fields all stay Nothing.
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            ' A window without a "Frame" group skips the direct lookup, which leaves the question
            ' Nothing and hands the job to the parent fallback below.
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If
            ' The parent is consulted only when this window's own lookup found nothing. Example:
            ' the window has a "Frame" group containing "Sill Type", so the parent is never asked;
            ' the window has no "Frame" group but its parent does, so FindQuestion supplies the
            ' question.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_Frame As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then
                    ' The group found through the parent goes into a local that is thrown away, so
                    ' Group1_Frame only ever holds this window's own group, never the parent's.
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oQuestionGroup_Frame, Q2_Frame_SillType)
                End If
            End If
            ' The answer string is read once, here. If no question was found it stays Nothing, and
            ' later changes to the question's answer are not reflected in this field.
            If Not Q2_Frame_SillType Is Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Runs the question lookup as soon as the window is stored, so a finished instance already
        ''' holds its answer.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE297 Class "
    ''' <summary>
    ''' Same lookup pattern, for the "Anodized Sill Extension" question in the "Frame" group.
    ''' </summary>
    Private Class WindowInfo_WNPE297
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_AnodizedSillExtension As Question
        Public QV2_Frame_AnodizedSillExtensionAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_AnodizedSillExtension = Group1_Frame.Questions("Anodized Sill Extension")
            End If
            ' With no parent window a missing question is final, and
            ' QV2_Frame_AnodizedSillExtensionAnswer stays Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_Frame As QuestionGroup = Nothing
                If Q2_Frame_AnodizedSillExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", oQuestionGroup_Frame, Q2_Frame_AnodizedSillExtension)
                End If
            End If
            If Not Q2_Frame_AnodizedSillExtension Is Nothing Then
                QV2_Frame_AnodizedSillExtensionAnswer = Q2_Frame_AnodizedSillExtension.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE39 Class "
    ''' <summary>
    ''' Captures the "Unit Type" question inside the "Unit Type" group. The group and the question
    ''' share a name, so both strings go to FindQuestion unchanged.
    ''' </summary>
    Private Class WindowInfo_WNPE39
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            ' The parent lookup runs only when the own-group lookup left the question Nothing. A
            ' question found directly is never replaced by the parent's.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_UnitType As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup_UnitType, Q2_UnitType_UnitType)
                End If
            End If
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE43 Class "
    ''' <summary>
    ''' Combines a series ID snapshot with two independent question lookups, "Product Branding"
    ''' under "Unit Type" and "Screen Handle Model" under "Screen". Each lookup has its own parent
    ''' fallback.
    ''' </summary>
    Private Class WindowInfo_WNPE43
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when the window is Nothing, because InitOtherFields returns before the
        ''' assignment.
        ''' </summary>
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question
        Public QV2_UnitType_ProductBrandingAnswer As String
        Public Group3_Screen As QuestionGroup
        Public Q4_Screen_ScreenHandleModel As Question
        Public QV4_Screen_ScreenHandleModelAnswer As String
        ''' <summary>
        ''' Copies SeriesID once at construction, so the field does not follow later changes to the
        ''' window's series.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Handles only the "Unit Type" group. The "Screen" question is resolved separately in
        ''' InitQuestions2, so a miss in one group does not affect the other.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_ProductBranding = Group1_UnitType.Questions("Product Branding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_UnitType As QuestionGroup = Nothing
                If Q2_UnitType_ProductBranding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oQuestionGroup_UnitType, Q2_UnitType_ProductBranding)
                End If
            End If
            If Not Q2_UnitType_ProductBranding Is Nothing Then
                QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Works like InitQuestions1 but for the "Screen" group. A window with a "Unit Type" group
        ''' and no "Screen" group still gets its branding answer, while the handle model may come
        ''' from the parent.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_Screen = oWindow.QuestionGroups("Screen")
            If Not Group3_Screen Is Nothing Then
                Q4_Screen_ScreenHandleModel = Group3_Screen.Questions("Screen Handle Model")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_Screen As QuestionGroup = Nothing
                If Q4_Screen_ScreenHandleModel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Model", oQuestionGroup_Screen, Q4_Screen_ScreenHandleModel)
                End If
            End If
            If Not Q4_Screen_ScreenHandleModel Is Nothing Then
                QV4_Screen_ScreenHandleModelAnswer = Q4_Screen_ScreenHandleModel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Calls the steps in the order other fields, then group 1, then group 2. They share no
        ''' data except oWindow, so only the assignment before them is required.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE148 Class "
    ''' <summary>
    ''' Captures "Direct Set Sidelite Options" from the "Unit Type" group, with the same
    ''' own-group-then-parent resolution.
    ''' </summary>
    Private Class WindowInfo_WNPE148
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If
            ' The local group variable exists only to satisfy FindQuestion's parameter list.
            ' Group1_UnitType is not updated from it.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_UnitType As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oQuestionGroup_UnitType, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If
            ' The answer is left Nothing when neither the window nor its parent supplied the
            ' question.
            If Not Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE138 Class "
    ''' <summary>
    ''' Holds only a series ID plus two pairs of Boolean fields. No question lookup happens here.
    ''' </summary>
    Private Class WindowInfo_WNPE138
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Each pair starts with the NotSet flag True and its companion False. This class's
        ''' constructor assigns neither, so their values change only when other code writes to these
        ''' public fields.
        ''' </summary>
        Public CFNotSet_AcI877Cmto As Boolean = True
        Public CF_AcI877Cmto As Boolean
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        ''' <summary>
        ''' The only data taken from the window here. On a Nothing window iSeriesID keeps its
        ''' default of 0.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Fills only iSeriesID; the Boolean pairs keep their declared initial values.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE259 Class "
    ''' <summary>
    ''' Captures the same "Unit Type"/"Unit Type" question as WindowInfo_WNPE39, through the same
    ''' lookup sequence.
    ''' </summary>
    Private Class WindowInfo_WNPE259
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            ' The fallback is skipped for a top-level window, whose ParentWindow is Nothing, so a
            ' missing question there leaves the answer Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_UnitType As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup_UnitType, Q2_UnitType_UnitType)
                End If
            End If
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE264 Class "
    ''' <summary>
    ''' Another copy of the "Unit Type"/"Unit Type" snapshot. Its fields are independent of the
    ''' other classes, so changes to one class do not carry over.
    ''' </summary>
    Private Class WindowInfo_WNPE264
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_UnitType As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup_UnitType, Q2_UnitType_UnitType)
                End If
            End If
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Assigns the window before resolving, since InitQuestions1 reads it through Me.oWindow.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE109 Class "
    ''' <summary>
    ''' Captures the product type as text, three "Unit Type" questions and the "Frame" group's
    ''' "Brickmould or Nail Fin" question. Each question falls back to the parent on its own.
    ''' </summary>
    Private Class WindowInfo_WNPE109
        Public oWindow As AWindow
        ''' <summary>
        ''' Holds the text form of ProductType, produced with ToString. It stays Nothing when the
        ''' window is Nothing.
        ''' </summary>
        Public sPType As String
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SlabMaterial As Question
        Public QV2_UnitType_SlabMaterialAnswer As String
        Public Q3_UnitType_FiberglassDoorManufacturer As Question
        Public QV3_UnitType_FiberglassDoorManufacturerAnswer As String
        Public Q4_UnitType_MastergrainFrame As Question
        Public QV4_UnitType_MastergrainFrameAnswer As String
        Public Group5_Frame As QuestionGroup
        Public Q6_Frame_BrickmouldorNailFin As Question
        Public QV6_Frame_BrickmouldorNailFinAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            sPType = oWindow.ProductType.ToString()
        End Sub
        ''' <summary>
        ''' All three questions are tried in the window's own "Unit Type" group first. A window may
        ''' supply some directly and leave others to the parent. Example: "Slab Material" found
        ''' locally, "Mastergrain Frame" missing, so only the third FindQuestion call runs.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
                Q3_UnitType_FiberglassDoorManufacturer = Group1_UnitType.Questions("Fiberglass Door Manufacturer")
                Q4_UnitType_MastergrainFrame = Group1_UnitType.Questions("Mastergrain Frame")
            End If
            ' Each question gets its own Nothing check, so the parent is asked only for questions
            ' still unresolved, never for ones already found.
            If Not oWindow.ParentWindow Is Nothing Then
                ' The same local group variable is passed to all three FindQuestion calls and is
                ' not reset between them.
                Dim oQuestionGroup_UnitType As QuestionGroup = Nothing
                If Q2_UnitType_SlabMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", oQuestionGroup_UnitType, Q2_UnitType_SlabMaterial)
                End If
                If Q3_UnitType_FiberglassDoorManufacturer Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Manufacturer", oQuestionGroup_UnitType, Q3_UnitType_FiberglassDoorManufacturer)
                End If
                If Q4_UnitType_MastergrainFrame Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", oQuestionGroup_UnitType, Q4_UnitType_MastergrainFrame)
                End If
            End If
            ' Each answer is read only for a resolved question. An unresolved one leaves only its
            ' own answer Nothing and does not stop the others.
            If Not Q2_UnitType_SlabMaterial Is Nothing Then
                QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_FiberglassDoorManufacturer Is Nothing Then
                QV3_UnitType_FiberglassDoorManufacturerAnswer = Q3_UnitType_FiberglassDoorManufacturer.CurrentAnswerBackendName
            End If
            If Not Q4_UnitType_MastergrainFrame Is Nothing Then
                QV4_UnitType_MastergrainFrameAnswer = Q4_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves the "Frame" question separately from the "Unit Type" ones, so a missing "Frame"
        ''' group does not affect the three answers already read.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group5_Frame = oWindow.QuestionGroups("Frame")
            If Not Group5_Frame Is Nothing Then
                Q6_Frame_BrickmouldorNailFin = Group5_Frame.Questions("Brickmould or Nail Fin")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_Frame As QuestionGroup = Nothing
                If Q6_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oQuestionGroup_Frame, Q6_Frame_BrickmouldorNailFin)
                End If
            End If
            If Not Q6_Frame_BrickmouldorNailFin Is Nothing Then
                QV6_Frame_BrickmouldorNailFinAnswer = Q6_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Fills sPType before the question lookups, though neither lookup reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE110 Class "
    ''' <summary>
    ''' Takes the same fields and lookups as WindowInfo_WNPE109, question for question.
    ''' </summary>
    Private Class WindowInfo_WNPE110
        Public oWindow As AWindow
        Public sPType As String
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SlabMaterial As Question
        Public QV2_UnitType_SlabMaterialAnswer As String
        Public Q3_UnitType_FiberglassDoorManufacturer As Question
        Public QV3_UnitType_FiberglassDoorManufacturerAnswer As String
        Public Q4_UnitType_MastergrainFrame As Question
        Public QV4_UnitType_MastergrainFrameAnswer As String
        Public Group5_Frame As QuestionGroup
        Public Q6_Frame_BrickmouldorNailFin As Question
        Public QV6_Frame_BrickmouldorNailFinAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            sPType = oWindow.ProductType.ToString()
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
                Q3_UnitType_FiberglassDoorManufacturer = Group1_UnitType.Questions("Fiberglass Door Manufacturer")
                Q4_UnitType_MastergrainFrame = Group1_UnitType.Questions("Mastergrain Frame")
            End If
            ' Parent fallback for the three "Unit Type" questions, asked one at a time and only
            ' for those still Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_UnitType As QuestionGroup = Nothing
                If Q2_UnitType_SlabMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", oQuestionGroup_UnitType, Q2_UnitType_SlabMaterial)
                End If
                If Q3_UnitType_FiberglassDoorManufacturer Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Manufacturer", oQuestionGroup_UnitType, Q3_UnitType_FiberglassDoorManufacturer)
                End If
                If Q4_UnitType_MastergrainFrame Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", oQuestionGroup_UnitType, Q4_UnitType_MastergrainFrame)
                End If
            End If
            If Not Q2_UnitType_SlabMaterial Is Nothing Then
                QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_FiberglassDoorManufacturer Is Nothing Then
                QV3_UnitType_FiberglassDoorManufacturerAnswer = Q3_UnitType_FiberglassDoorManufacturer.CurrentAnswerBackendName
            End If
            If Not Q4_UnitType_MastergrainFrame Is Nothing Then
                QV4_UnitType_MastergrainFrameAnswer = Q4_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group5_Frame = oWindow.QuestionGroups("Frame")
            If Not Group5_Frame Is Nothing Then
                Q6_Frame_BrickmouldorNailFin = Group5_Frame.Questions("Brickmould or Nail Fin")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_Frame As QuestionGroup = Nothing
                If Q6_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oQuestionGroup_Frame, Q6_Frame_BrickmouldorNailFin)
                End If
            End If
            If Not Q6_Frame_BrickmouldorNailFin Is Nothing Then
                QV6_Frame_BrickmouldorNailFinAnswer = Q6_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Runs the same three-step sequence as WindowInfo_WNPE109's constructor.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE95 Class "
    ''' <summary>
    ''' A third copy of the slab-material, door-manufacturer, frame and nail-fin snapshot. Its
    ''' behaviour matches WindowInfo_WNPE109.
    ''' </summary>
    Private Class WindowInfo_WNPE95
        Public oWindow As AWindow
        Public sPType As String
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SlabMaterial As Question
        Public QV2_UnitType_SlabMaterialAnswer As String
        Public Q3_UnitType_FiberglassDoorManufacturer As Question
        Public QV3_UnitType_FiberglassDoorManufacturerAnswer As String
        Public Q4_UnitType_MastergrainFrame As Question
        Public QV4_UnitType_MastergrainFrameAnswer As String
        Public Group5_Frame As QuestionGroup
        Public Q6_Frame_BrickmouldorNailFin As Question
        Public QV6_Frame_BrickmouldorNailFinAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            sPType = oWindow.ProductType.ToString()
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
                Q3_UnitType_FiberglassDoorManufacturer = Group1_UnitType.Questions("Fiberglass Door Manufacturer")
                Q4_UnitType_MastergrainFrame = Group1_UnitType.Questions("Mastergrain Frame")
            End If
            ' Parent fallback for each "Unit Type" question still unresolved after the direct
            ' lookup.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_UnitType As QuestionGroup = Nothing
                If Q2_UnitType_SlabMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", oQuestionGroup_UnitType, Q2_UnitType_SlabMaterial)
                End If
                If Q3_UnitType_FiberglassDoorManufacturer Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Manufacturer", oQuestionGroup_UnitType, Q3_UnitType_FiberglassDoorManufacturer)
                End If
                If Q4_UnitType_MastergrainFrame Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", oQuestionGroup_UnitType, Q4_UnitType_MastergrainFrame)
                End If
            End If
            If Not Q2_UnitType_SlabMaterial Is Nothing Then
                QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_FiberglassDoorManufacturer Is Nothing Then
                QV3_UnitType_FiberglassDoorManufacturerAnswer = Q3_UnitType_FiberglassDoorManufacturer.CurrentAnswerBackendName
            End If
            If Not Q4_UnitType_MastergrainFrame Is Nothing Then
                QV4_UnitType_MastergrainFrameAnswer = Q4_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group5_Frame = oWindow.QuestionGroups("Frame")
            If Not Group5_Frame Is Nothing Then
                Q6_Frame_BrickmouldorNailFin = Group5_Frame.Questions("Brickmould or Nail Fin")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_Frame As QuestionGroup = Nothing
                If Q6_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oQuestionGroup_Frame, Q6_Frame_BrickmouldorNailFin)
                End If
            End If
            If Not Q6_Frame_BrickmouldorNailFin Is Nothing Then
                QV6_Frame_BrickmouldorNailFinAnswer = Q6_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores the window, then fills product type and both question groups in turn.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE335 Class "
    ''' <summary>
    ''' Keeps the product type as a ProductTypes value rather than text. It captures the steel slab
    ''' style from "Door Panel" and the steel sidelite style from "Sidelite Panel".
    ''' </summary>
    Private Class WindowInfo_WNPE335
        Public oWindow As AWindow
        ''' <summary>
        ''' Keeps its declared default when the window is Nothing, because InitOtherFields returns
        ''' before assigning.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub
        ''' <summary>
        ''' Resolves the "Door Panel" question with the usual own-group-then-parent fallback.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_DoorPanel As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oQuestionGroup_DoorPanel, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            If Not Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves the "Sidelite Panel" question independently. A door with a panel group but no
        ''' sidelite group still gets its slab style from InitQuestions1.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_SidelitePanel As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oQuestionGroup_SidelitePanel, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Fills iPType before either lookup; the two question groups do not depend on each other.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region " WindowInfo_WNPE329 Class "
    Partial Private Class WindowInfo_WNPE329
        ''' <summary>
        ''' Read by InitQuestions1, which returns at once while this is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Declared without initial values, so both start False. Nothing in this class's code
        ''' assigns them.
        ''' </summary>
        Public CF_AcI621Cf As Boolean
        Public CF_AcI621Csa As Boolean
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_Level40SecurityPackage As Question
        Public QV2_Hardware_Level40SecurityPackageAnswer As String
        ''' <summary>
        ''' InitQuestions1 does not touch these unit-type fields, so they keep their defaults unless
        ''' other code assigns them.
        ''' </summary>
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        ''' <summary>
        ''' Resolves the "Level 40 Security Package" question from the "Hardware" group, asking the
        ''' parent window only when the window's own group lacks it.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_Level40SecurityPackage = Group1_Hardware.Questions("Level 40 Security Package")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup_Hardware As QuestionGroup = Nothing
                If Q2_Hardware_Level40SecurityPackage Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", oQuestionGroup_Hardware, Q2_Hardware_Level40SecurityPackage)
                End If
            End If
            ' The answer stays Nothing when neither the window nor its parent has the question.
            If Not Q2_Hardware_Level40SecurityPackage Is Nothing Then
                QV2_Hardware_Level40SecurityPackageAnswer = Q2_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
            End If
        End Sub
    End Class
#End Region

End Class
