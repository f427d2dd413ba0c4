' Builds one snapshot object per configurator window for the bill-of-materials script. Each nested
' WindowInfo class wraps a WeltaRia.AWindow, copies chosen window properties such as product type,
' configuration or series, and resolves named questions to the backend name of their current
' answer. The constructor drives all of it: it stores the window first, then runs InitOtherFields
' and the InitQuestionsN routines that read that window, so every field is filled once and never
' refreshed. A question is taken from the window's own group, and only if that gives Nothing and a
' parent window exists is the parent asked through FindQuestion. Each class also carries
' CFNotSet_/CF_ Boolean pairs that start True and False.
Option Strict Off
Option Explicit On

Imports ZALDETIA.Tools.VBTranslations
Imports ZALDETIA.Tools
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.DataTransferObjects.Enumerations
Imports WeltaRia
Imports WeltaRia.AStringProviderExtensions

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIE265
        ''' <summary>
        ''' Starts True, like every CFNotSet_ flag in this file, so a fresh instance reports this
        ''' entry as not yet set.
        ''' </summary>
        Public CFNotSet_A11I706C1 As Boolean = True
        ''' <summary>
        ''' Stores the window before calling the initialisers, so any of them that reads oWindow
        ''' sees the one passed in; a Nothing window is stored as is.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
            InitQuestions1
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of one window's Frame / Sill Type question and the backend name of its answer,
    ''' taken once when the object is built.
    ''' </summary>
    Private Class WindowInfo_WNAIE22
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' CFNotSet_ starts True and CF_ starts False. Together they keep "not assigned yet" apart
        ''' from an assigned False, which the CF_ Boolean alone cannot show.
        ''' </summary>
        Public CFNotSet_A14I527C1 As Boolean = True
        Public CF_A14I527C1 As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_SillType As WeltaRia.Question
        ''' <summary>
        ''' Holds the answer's backend name as it was when InitQuestions1 ran. It stays Nothing when
        ''' the question could not be found on this window or its parent, and later answer changes
        ''' on the window are not copied here.
        ''' </summary>
        Public QV2_Frame_SillTypeAnswer As String
        ''' <summary>
        ''' Resolves the question in three steps: the window's own Frame group, then the parent
        ''' window if that failed, then reading the answer. For example, a window with no Frame
        ''' group but with a parent leaves Group1_Frame and Q2 Nothing, asks the parent for Frame /
        ''' Sill Type, and reads the answer only if the parent supplied the question.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Without a window there is nothing to look up, so every question and answer field
            ' keeps its Nothing default.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' Group1_Frame records only the window's own group. When the question is later found
            ' through the parent, this field still reflects the local lookup and may be Nothing.
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not (Me.Group1_Frame) Is Nothing) Then
                Me.Q2_Frame_SillType = Me.Group1_Frame.Questions("Sill Type")
            End If
            ' The parent fallback runs only when a parent exists and the own group did not supply
            ' the question. A top-level window with no Frame group therefore ends with no question
            ' and no answer.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                ' oGroup1 only receives FindQuestion's group argument; nothing reads it after the
                ' call.
                Dim oGroup1 As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_SillType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oGroup1, Me.Q2_Frame_SillType)
                End If
            End If
            ' The answer is read only after both lookup paths have run, so a question from either
            ' window is used. If neither found it, the answer field stays Nothing and nothing
            ' fails.
            If (Not (Me.Q2_Frame_SillType) Is Nothing) Then
                Me.QV2_Frame_SillTypeAnswer = Me.Q2_Frame_SillType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' oWindow must be assigned before InitQuestions1, because that routine returns early when
        ''' oWindow is Nothing; swapping the two lines would leave every question unresolved.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitQuestions1
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot carrying product type, product configuration, one Hardware question and two Unit
    ''' Type questions, plus the largest set of CFNotSet_/CF_ pairs in this file.
    ''' </summary>
    Private Class WindowInfo_WNAIE16
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Set to Nothing, the type's default value. It keeps that value when oWindow is Nothing,
        ''' because InitOtherFields then returns before copying from the window.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        Public iPConf As ProductConfigurations = Nothing
        ''' <summary>
        ''' Each CFNotSet_ field here starts True and pairs with the CF_ field of the same suffix,
        ''' which starts False.
        ''' </summary>
        Public CFNotSet_A11I519Clt As Boolean = True
        Public CF_A11I519Clt As Boolean
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I519Crt As Boolean = True
        Public CF_A11I519Crt As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I520Crt As Boolean = True
        Public CF_A11I520Crt As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I521Crt As Boolean = True
        Public CF_A11I521Crt As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I522Crt As Boolean = True
        Public CF_A11I522Crt As Boolean
        Public CFNotSet_A11I519Csl As Boolean = True
        Public CF_A11I519Csl As Boolean
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CF_IsHingedOnLeftSL As Boolean
        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        Public CF_IsHingedOnRightSL As Boolean
        Public CFNotSet_A11I547Clt As Boolean = True
        Public CF_A11I547Clt As Boolean
        Public CFNotSet_A11I547Crt As Boolean = True
        Public CF_A11I547Crt As Boolean
        Public CFNotSet_A11I548Crt As Boolean = True
        Public CF_A11I548Crt As Boolean
        Public CFNotSet_A11I549Crt As Boolean = True
        Public CF_A11I549Crt As Boolean
        Public CFNotSet_A11I550Crt As Boolean = True
        Public CF_A11I550Crt As Boolean
        Public CFNotSet_AcI532Chngw As Boolean = True
        Public CF_AcI532Chngw As Boolean
        Public CFNotSet_AcI532Cwhng As Boolean = True
        Public CF_AcI532Cwhng As Boolean
        ''' <summary>
        ''' The Group/Q/QV number prefixes only order the lookups inside this class. The same
        ''' question can carry a different number in another WindowInfo class.
        ''' </summary>
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_FinialTypeBallBearingHingesOnly As WeltaRia.Question
        Public QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV4_UnitType_MullingConstructionMethodAnswer As String
        Public Q5_UnitType_SwingOrientation As WeltaRia.Question
        Public QV5_UnitType_SwingOrientationAnswer As String
        ''' <summary>
        ''' Copies ProductType and ProductConfiguration once at construction; later changes on the
        ''' window do not reach iPType or iPConf.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.iPType = Me.oWindow.ProductType
            Me.iPConf = Me.oWindow.ProductConfiguration
        End Sub
        ''' <summary>
        ''' Resolves Hardware / "Finial Type (Ball-Bearing Hinges Only)" with the same
        ''' own-group-then-parent pattern as the other classes.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.Group1_Hardware = Me.oWindow.QuestionGroups("Hardware")
            If (Not (Me.Group1_Hardware) Is Nothing) Then
                ' The key includes the parenthesised text. The local lookup and the parent
                ' FindQuestion call must use the identical string, or one path would miss the
                ' question while the other found it.
                Me.Q2_Hardware_FinialTypeBallBearingHingesOnly = Me.Group1_Hardware.Questions("Finial Type (Ball-Bearing Hinges Only)")
            End If
            ' Runs only when a parent exists and the Hardware group did not supply the question,
            ' for example when this window has no Hardware group at all.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup1 As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Hardware_FinialTypeBallBearingHingesOnly Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Finial Type (Ball-Bearing Hinges Only)", oGroup1, Me.Q2_Hardware_FinialTypeBallBearingHingesOnly)
                End If
            End If
            If (Not (Me.Q2_Hardware_FinialTypeBallBearingHingesOnly) Is Nothing) Then
                Me.QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer = Me.Q2_Hardware_FinialTypeBallBearingHingesOnly.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Handles the Unit Type group on its own, with its own null guard and parent fallback. It
        ''' shares no state with InitQuestions1 beyond oWindow, so the two can run in either order.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.Group3_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group3_UnitType) Is Nothing) Then
                Me.Q4_UnitType_MullingConstructionMethod = Me.Group3_UnitType.Questions("Mulling Construction Method")
                ' Both questions come from the same group lookup. A missing Unit Type group leaves
                ' both Nothing and sends both to the parent fallback.
                Me.Q5_UnitType_SwingOrientation = Me.Group3_UnitType.Questions("Swing Orientation")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                ' Both parent calls share one oGroup1 receiver. The second call may overwrite what
                ' the first left there, which has no effect because it is never read.
                Dim oGroup1 As WeltaRia.QuestionGroup = Nothing
                If (Me.Q4_UnitType_MullingConstructionMethod Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oGroup1, Me.Q4_UnitType_MullingConstructionMethod)
                End If
                ' Checked separately from Q4. If the own group has Mulling Construction Method but
                ' lacks Swing Orientation, only Swing Orientation is fetched from the parent.
                If (Me.Q5_UnitType_SwingOrientation Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oGroup1, Me.Q5_UnitType_SwingOrientation)
                End If
            End If
            ' Each answer is read only for a question that was resolved, so one missing question
            ' leaves just its own answer Nothing.
            If (Not (Me.Q4_UnitType_MullingConstructionMethod) Is Nothing) Then
                Me.QV4_UnitType_MullingConstructionMethodAnswer = Me.Q4_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
            If (Not (Me.Q5_UnitType_SwingOrientation) Is Nothing) Then
                Me.QV5_UnitType_SwingOrientationAnswer = Me.Q5_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Sets oWindow first, then copies the window properties, then resolves the Hardware and
        ''' Unit Type questions. Every initialiser depends only on oWindow being set.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
            InitQuestions1
            InitQuestions2
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the Unit Type / Fire Rated Door question and its answer's backend name; no other
    ''' window properties are copied.
    ''' </summary>
    Private Class WindowInfo_WNAIE244
        Public oWindow As WeltaRia.AWindow
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_FireRatedDoor As WeltaRia.Question
        Public QV2_UnitType_FireRatedDoorAnswer As String
        ''' <summary>
        ''' Looks in the window's own Unit Type group first and falls back to the parent only when
        ''' that yields Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group1_UnitType) Is Nothing) Then
                Me.Q2_UnitType_FireRatedDoor = Me.Group1_UnitType.Questions("Fire Rated Door")
            End If
            ' With no parent window, a question missing from the own group stays Nothing and so
            ' does its answer.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup1 As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_UnitType_FireRatedDoor Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Fire Rated Door", oGroup1, Me.Q2_UnitType_FireRatedDoor)
                End If
            End If
            If (Not (Me.Q2_UnitType_FireRatedDoor) Is Nothing) Then
                ' Read once here; a later change of the door answer on the window is not reflected
                ' in this field.
                Me.QV2_UnitType_FireRatedDoorAnswer = Me.Q2_UnitType_FireRatedDoor.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitQuestions1
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the window and three CFNotSet_/CF_ pairs. Its constructor performs no lookups, so
    ''' creating it reads nothing from the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE203
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the product type, beside three CFNotSet_/CF_ pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIE513
        Public oWindow As WeltaRia.AWindow
        Public iPType As ProductTypes = Nothing
        Public CFNotSet_ICAP263 As Boolean = True
        Public CF_ICAP263 As Boolean
        Public CFNotSet_AcI45C1 As Boolean = True
        Public CF_AcI45C1 As Boolean
        Public CFNotSet_ICAP509 As Boolean = True
        Public CF_ICAP509 As Boolean
        ''' <summary>
        ''' Copies ProductType once. With a Nothing window, iPType keeps its Nothing default.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.iPType = Me.oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
        End Sub
    End Class

    ''' <summary>
    ''' Captures the product type and the Frame group's Exterior Frame Material and PVC Multipurpose
    ''' moulding questions with their answers.
    ''' </summary>
    Private Class WindowInfo_WNAIE509
        Public oWindow As WeltaRia.AWindow
        Public iPType As ProductTypes = Nothing
        Public CFNotSet_AcI45C1 As Boolean = True
        Public CF_AcI45C1 As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String
        Public Q3_Frame_PVCMultipurposemoulding As WeltaRia.Question
        Public QV3_Frame_PVCMultipurposemouldingAnswer As String
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.iPType = Me.oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not (Me.Group1_Frame) Is Nothing) Then
                ' Both questions depend on Group1_Frame. If the group exists but lacks one of
                ' them, only that question falls back to the parent.
                Me.Q2_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions("Exterior Frame Material")
                Me.Q3_Frame_PVCMultipurposemoulding = Me.Group1_Frame.Questions("PVC Multipurpose moulding")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup1 As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_ExteriorFrameMaterial Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oGroup1, Me.Q2_Frame_ExteriorFrameMaterial)
                End If
                If (Me.Q3_Frame_PVCMultipurposemoulding Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oGroup1, Me.Q3_Frame_PVCMultipurposemoulding)
                End If
            End If
            ' Reading the answers last means a question found through the parent is read the same
            ' way as a local one.
            If (Not (Me.Q2_Frame_ExteriorFrameMaterial) Is Nothing) Then
                Me.QV2_Frame_ExteriorFrameMaterialAnswer = Me.Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If (Not (Me.Q3_Frame_PVCMultipurposemoulding) Is Nothing) Then
                Me.QV3_Frame_PVCMultipurposemouldingAnswer = Me.Q3_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
            InitQuestions1
        End Sub
    End Class

    ''' <summary>
    ''' Holds the window and ten CFNotSet_/CF_ pairs only. The constructor does no lookup, so the
    ''' window is not read at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE514
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_ICAP263 As Boolean = True
        Public CF_ICAP263 As Boolean
        Public CFNotSet_ICAP510 As Boolean = True
        Public CF_ICAP510 As Boolean
        Public CFNotSet_A11I519Cf As Boolean = True
        Public CF_A11I519Cf As Boolean
        Public CFNotSet_A11I520Csa As Boolean = True
        Public CF_A11I520Csa As Boolean
        Public CFNotSet_A11I519Csa As Boolean = True
        Public CF_A11I519Csa As Boolean
        Public CFNotSet_A11I520Cf As Boolean = True
        Public CF_A11I520Cf As Boolean
        Public CFNotSet_AcI45C1 As Boolean = True
        Public CF_AcI45C1 As Boolean
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Reads the same two Frame questions as WindowInfo_WNAIE509, but numbered the other way round:
    ''' Q2 is PVC Multipurpose moulding and Q3 is Exterior Frame Material. Field names therefore
    ''' differ between the two classes.
    ''' </summary>
    Private Class WindowInfo_WNAIE510
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_ICAP263 As Boolean = True
        Public CF_ICAP263 As Boolean
        Public CFNotSet_A11I519Cf As Boolean = True
        Public CF_A11I519Cf As Boolean
        Public CFNotSet_A11I520Csa As Boolean = True
        Public CF_A11I520Csa As Boolean
        Public CFNotSet_A11I519Csa As Boolean = True
        Public CF_A11I519Csa As Boolean
        Public CFNotSet_A11I520Cf As Boolean = True
        Public CF_A11I520Cf As Boolean
        Public CFNotSet_AcI45C1 As Boolean = True
        Public CF_AcI45C1 As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As WeltaRia.Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not (Me.Group1_Frame) Is Nothing) Then
                Me.Q2_Frame_PVCMultipurposemoulding = Me.Group1_Frame.Questions("PVC Multipurpose moulding")
                Me.Q3_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions("Exterior Frame Material")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                ' A single receiver serves both parent calls and is discarded afterwards.
                Dim oGroup1 As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_PVCMultipurposemoulding Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oGroup1, Me.Q2_Frame_PVCMultipurposemoulding)
                End If
                If (Me.Q3_Frame_ExteriorFrameMaterial Is Nothing) Then
                    ' Checked separately, so a window whose own group has only the moulding
                    ' question asks the parent just for Exterior Frame Material.
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oGroup1, Me.Q3_Frame_ExteriorFrameMaterial)
                End If
            End If
            ' Neither answer is read unless its question is non-null, so a window with neither
            ' question ends with both answers Nothing.
            If (Not (Me.Q2_Frame_PVCMultipurposemoulding) Is Nothing) Then
                Me.QV2_Frame_PVCMultipurposemouldingAnswer = Me.Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If (Not (Me.Q3_Frame_ExteriorFrameMaterial) Is Nothing) Then
                Me.QV3_Frame_ExteriorFrameMaterialAnswer = Me.Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitQuestions1
        End Sub
    End Class

    ''' <summary>
    ''' Window plus nine CFNotSet_/CF_ pairs; nothing is read from the window at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE515
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_ICAP263 As Boolean = True
        Public CF_ICAP263 As Boolean
        Public CFNotSet_ICAP511 As Boolean = True
        Public CF_ICAP511 As Boolean
        Public CFNotSet_A11I521Csa As Boolean = True
        Public CF_A11I521Csa As Boolean
        Public CFNotSet_A11I520Cf As Boolean = True
        Public CF_A11I520Cf As Boolean
        Public CFNotSet_A11I520Csa As Boolean = True
        Public CF_A11I520Csa As Boolean
        Public CFNotSet_A11I521Cf As Boolean = True
        Public CF_A11I521Cf As Boolean
        Public CFNotSet_AcI45C1 As Boolean = True
        Public CF_AcI45C1 As Boolean
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Same Frame question lookup and numbering as WindowInfo_WNAIE510, with a different set of
    ''' CFNotSet_/CF_ pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIE511
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_ICAP263 As Boolean = True
        Public CF_ICAP263 As Boolean
        Public CFNotSet_A11I521Csa As Boolean = True
        Public CF_A11I521Csa As Boolean
        Public CFNotSet_A11I520Cf As Boolean = True
        Public CF_A11I520Cf As Boolean
        Public CFNotSet_A11I520Csa As Boolean = True
        Public CF_A11I520Csa As Boolean
        Public CFNotSet_A11I521Cf As Boolean = True
        Public CF_A11I521Cf As Boolean
        Public CFNotSet_AcI45C1 As Boolean = True
        Public CF_AcI45C1 As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As WeltaRia.Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not (Me.Group1_Frame) Is Nothing) Then
                Me.Q2_Frame_PVCMultipurposemoulding = Me.Group1_Frame.Questions("PVC Multipurpose moulding")
                Me.Q3_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions("Exterior Frame Material")
            End If
            ' With no parent, questions missing from the own Frame group stay Nothing.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup1 As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_PVCMultipurposemoulding Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oGroup1, Me.Q2_Frame_PVCMultipurposemoulding)
                End If
                If (Me.Q3_Frame_ExteriorFrameMaterial Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oGroup1, Me.Q3_Frame_ExteriorFrameMaterial)
                End If
            End If
            If (Not (Me.Q2_Frame_PVCMultipurposemoulding) Is Nothing) Then
                Me.QV2_Frame_PVCMultipurposemouldingAnswer = Me.Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If (Not (Me.Q3_Frame_ExteriorFrameMaterial) Is Nothing) Then
                Me.QV3_Frame_ExteriorFrameMaterialAnswer = Me.Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitQuestions1
        End Sub
    End Class

    ''' <summary>
    ''' Window plus eight CFNotSet_/CF_ pairs; the constructor only stores the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE516
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_ICAP263 As Boolean = True
        Public CF_ICAP263 As Boolean
        Public CFNotSet_ICAP512 As Boolean = True
        Public CF_ICAP512 As Boolean
        Public CFNotSet_A11I522Csa As Boolean = True
        Public CF_A11I522Csa As Boolean
        Public CFNotSet_A11I521Cf As Boolean = True
        Public CF_A11I521Cf As Boolean
        Public CFNotSet_A11I521Csa As Boolean = True
        Public CF_A11I521Csa As Boolean
        Public CFNotSet_A11I522Cf As Boolean = True
        Public CF_A11I522Cf As Boolean
        Public CFNotSet_AcI45C1 As Boolean = True
        Public CF_AcI45C1 As Boolean
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Same Frame question lookup as WindowInfo_WNAIE510 and WindowInfo_WNAIE511, with its own set
    ''' of CFNotSet_/CF_ pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIE512
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_ICAP263 As Boolean = True
        Public CF_ICAP263 As Boolean
        Public CFNotSet_A11I522Csa As Boolean = True
        Public CF_A11I522Csa As Boolean
        Public CFNotSet_A11I521Cf As Boolean = True
        Public CF_A11I521Cf As Boolean
        Public CFNotSet_A11I521Csa As Boolean = True
        Public CF_A11I521Csa As Boolean
        Public CFNotSet_A11I522Cf As Boolean = True
        Public CF_A11I522Cf As Boolean
        Public CFNotSet_AcI45C1 As Boolean = True
        Public CF_AcI45C1 As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As WeltaRia.Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not (Me.Group1_Frame) Is Nothing) Then
                Me.Q2_Frame_PVCMultipurposemoulding = Me.Group1_Frame.Questions("PVC Multipurpose moulding")
                Me.Q3_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions("Exterior Frame Material")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup1 As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_PVCMultipurposemoulding Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oGroup1, Me.Q2_Frame_PVCMultipurposemoulding)
                End If
                If (Me.Q3_Frame_ExteriorFrameMaterial Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oGroup1, Me.Q3_Frame_ExteriorFrameMaterial)
                End If
            End If
            ' Answers are read only for resolved questions, leaving the other answer fields
            ' Nothing.
            If (Not (Me.Q2_Frame_PVCMultipurposemoulding) Is Nothing) Then
                Me.QV2_Frame_PVCMultipurposemouldingAnswer = Me.Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If (Not (Me.Q3_Frame_ExteriorFrameMaterial) Is Nothing) Then
                Me.QV3_Frame_ExteriorFrameMaterialAnswer = Me.Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitQuestions1
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the window's product type.
    ''' </summary>
    Private Class WindowInfo_WNAIE13
        Public oWindow As WeltaRia.AWindow
        Public iPType As ProductTypes = Nothing
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.iPType = Me.oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIE27
        ''' <summary>
        ''' Holds the series identifier and the Frame / Transom Frame Material question with its
        ''' answer.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Integer default is 0. It stays 0 when oWindow is Nothing, because InitOtherFields
        ''' returns before copying SeriesID.
        ''' </summary>
        Public iSeriesID As Integer
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As WeltaRia.Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.iSeriesID = Me.oWindow.SeriesID
            Me.iPType = Me.oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If (Not (Me.Group1_Frame) Is Nothing) Then
                Me.Q2_Frame_TransomFrameMaterial = Me.Group1_Frame.Questions("Transom Frame Material")
            End If
            ' The parent is asked only when one exists and the local lookup failed. A window with
            ' neither ends with the question and answer Nothing.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup1 As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Frame_TransomFrameMaterial Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oGroup1, Me.Q2_Frame_TransomFrameMaterial)
                End If
            End If
            If (Not (Me.Q2_Frame_TransomFrameMaterial) Is Nothing) Then
                Me.QV2_Frame_TransomFrameMaterialAnswer = Me.Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class

End Class
