' Builds read-only snapshots of door configuration windows for the bill-of-materials script, one
' nested class per window kind, each filled in its constructor from an AWindow. Each constructor
' stores the window first and then runs its init steps in a fixed order. Each step shown returns
' at once when the window is Nothing, leaving every field at its declared default. Questions are
' found by group and question name on the window itself, and any still missing are sought through
' the parent window. Only after both lookups is each found question's current backend answer name
' copied into a string field. Check-formula flag pairs are only declared here, with every
' CFNotSet_ flag starting True.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports ZALDETIA.Data
Imports ZALDETIA.Interface
Imports WeltaRia
Imports ZALDETIA.Language
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Partial Private Class WindowInfo_WNAIV426

    ' CheckFormulas
    Public CFNotSet_A11I481Cas As Boolean = True
    ''' <summary>
    ''' These CFNotSet_ flags start True, the same starting value their namesakes have in
    ''' WindowInfo_WNAIV431.
    ''' </summary>
    Public CFNotSet_A11I482Cas As Boolean = True
    Public CFNotSet_A11I483Cas As Boolean = True

    ''' <summary>
    ''' Stores the window before any init step runs, then calls InitQuestions1 before
    ''' InitQuestions2, the same order the other window classes in this file use.
    ''' </summary>
    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
      InitQuestions2()
    End Sub
  End Class

  ''' <summary>
  ''' Snapshot of Frame, Door Panel and Unit Type answers plus the Door Call Width dimension, all
  ''' taken at construction time.
  ''' </summary>
  Private Class WindowInfo_WNAIV431
    ''' <summary>
    ''' Window every init step reads; when it is Nothing, each step returns before touching any
    ''' other field, so answers stay Nothing and the width stays -1.
    ''' </summary>
    Public oWindow As AWindow

    ' Groups

    ' Questions
    ' Group1: Frame
    Public Group1_Frame As QuestionGroup
    'Q2: PVC Multipurpose moulding
    Public Q2_Frame_PVCMultipurposemoulding As [Question]
    ''' <summary>
    ''' Backend name of the answer as it stood when the constructor ran; nothing here refreshes it
    ''' if the question is answered differently later. It stays Nothing when the question is found
    ''' neither on this window nor through the parent.
    ''' </summary>
    Public QV2_Frame_PVCMultipurposemouldingAnswer As String
    'Q6: Exterior Frame Material
    Public Q6_Frame_ExteriorFrameMaterial As [Question]
    Public QV6_Frame_ExteriorFrameMaterialAnswer As String
    'Q7: Transom Frame Material
    Public Q7_Frame_TransomFrameMaterial As [Question]
    Public QV7_Frame_TransomFrameMaterialAnswer As String
    ' Group4: Door Panel
    Public Group4_DoorPanel As QuestionGroup
    'Q5: Custom Slab Made To Order
    Public Q5_DoorPanel_CustomSlabMadeToOrder As [Question]
    Public QV5_DoorPanel_CustomSlabMadeToOrderAnswer As String
    ' Group8: Unit Type
    Public Group8_UnitType As QuestionGroup
    'Q9: Mastergrain Frame
    Public Q9_UnitType_MastergrainFrame As [Question]
    Public QV9_UnitType_MastergrainFrameAnswer As String

    ' Other Fields

    ' Dimensions
    Public D3_DoorCallWidthFree As Dimension
    ''' <summary>
    ''' Starts at -1 and is overwritten only when the dimension is found, so -1 stands for "no Door
    ''' Call Width on this window". For example, a found dimension whose Value is 36 leaves 36 here,
    ''' while a missing one leaves -1.
    ''' </summary>
    Public DV3_DoorCallWidthValue As Single = -1

    ' CheckFormulas
    Public CFNotSet_A11I519Cdr As Boolean = True
    Public CF_A11I519Cdr As Boolean
    Public CFNotSet_A11I519Cfx As Boolean = True
    Public CF_A11I519Cfx As Boolean
    Public CFNotSet_A11I519Csl As Boolean = True
    Public CF_A11I519Csl As Boolean
    Public CFNotSet_HasCustomLeftSidelite As Boolean = True
    Public CF_HasCustomLeftSidelite As Boolean
    Public CFNotSet_IsSideliteCutSlab As Boolean = True
    Public CF_IsSideliteCutSlab As Boolean
    Public CFNotSet_A11I519Cfd As Boolean = True
    Public CF_A11I519Cfd As Boolean
    Public CFNotSet_A11I517C2 As Boolean = True
    Public CF_A11I517C2 As Boolean
    Public CFNotSet_A11I520Cdr As Boolean = True
    Public CF_A11I520Cdr As Boolean
    Public CFNotSet_A11I520Cfx As Boolean = True
    Public CF_A11I520Cfx As Boolean
    Public CFNotSet_A11I520Csl As Boolean = True
    Public CF_A11I520Csl As Boolean
    Public CFNotSet_HasCustomRightSidelite As Boolean = True
    Public CF_HasCustomRightSidelite As Boolean
    Public CFNotSet_A11I520Cfd As Boolean = True
    Public CF_A11I520Cfd As Boolean
    Public CFNotSet_A11I517C3 As Boolean = True
    Public CF_A11I517C3 As Boolean
    Public CFNotSet_A11I521Cdr As Boolean = True
    Public CF_A11I521Cdr As Boolean
    Public CFNotSet_A11I521Cfx As Boolean = True
    Public CF_A11I521Cfx As Boolean
    Public CFNotSet_A11I521Csl As Boolean = True
    Public CF_A11I521Csl As Boolean
    Public CFNotSet_A11I521Cfd As Boolean = True
    Public CF_A11I521Cfd As Boolean
    Public CFNotSet_A11I517C4 As Boolean = True
    Public CF_A11I517C4 As Boolean
    Public CFNotSet_A11I522Cdr As Boolean = True
    Public CF_A11I522Cdr As Boolean
    Public CFNotSet_A11I522Cfx As Boolean = True
    Public CF_A11I522Cfx As Boolean
    Public CFNotSet_A11I522Csl As Boolean = True
    Public CF_A11I522Csl As Boolean
    Public CFNotSet_A11I522Cfd As Boolean = True
    Public CF_A11I522Cfd As Boolean
    Public CFNotSet_A11I481Cas As Boolean = True
    Public CF_A11I481Cas As Boolean
    Public CFNotSet_A11I482Cas As Boolean = True
    Public CF_A11I482Cas As Boolean
    Public CFNotSet_A11I483Cas As Boolean = True
    Public CF_A11I483Cas As Boolean

    ' *** formula prerequisites ***

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group1_Frame
      Group1_Frame = oWindow.QuestionGroups("Frame")
      ' The group is fetched by display name. If this window has no Frame group, all three
      ' questions stay Nothing here and are passed on to the parent lookup below.
      If Group1_Frame IsNot Nothing Then
        ' Q2_Frame_PVCMultipurposemoulding
        Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
        ' Q6_Frame_ExteriorFrameMaterial
        Q6_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
        ' Q7_Frame_TransomFrameMaterial
        Q7_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
      End If
      ' Parent fallback: only questions still Nothing are looked up on the parent window by group
      ' and question name, so a question found locally is never replaced by the parent's copy.
      If oWindow.ParentWindow IsNot Nothing Then
        ' One group variable, starting as Nothing, is handed to all three FindQuestion calls in
        ' this block and is not read again in this method.
        Dim group_11 As QuestionGroup = Nothing
        ' Q2_Frame_PVCMultipurposemoulding
        If Q2_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", group_11, Q2_Frame_PVCMultipurposemoulding)
        ' Q6_Frame_ExteriorFrameMaterial
        If Q6_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", group_11, Q6_Frame_ExteriorFrameMaterial)
        ' Q7_Frame_TransomFrameMaterial
        If Q7_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", group_11, Q7_Frame_TransomFrameMaterial)
      End If
      ' Answers are copied only after both lookups have run, so a question found on either the
      ' window or its parent yields its backend answer name. A question found on neither leaves
      ' its answer field Nothing.
      If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then
        ' QV2_Frame_PVCMultipurposemouldingAnswer
        QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
      End If
      If Q6_Frame_ExteriorFrameMaterial IsNot Nothing Then
        ' QV6_Frame_ExteriorFrameMaterialAnswer
        QV6_Frame_ExteriorFrameMaterialAnswer = Q6_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
      End If
      If Q7_Frame_TransomFrameMaterial IsNot Nothing Then
        ' QV7_Frame_TransomFrameMaterialAnswer
        QV7_Frame_TransomFrameMaterialAnswer = Q7_Frame_TransomFrameMaterial.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Same two-stage lookup as InitQuestions1, applied to the Door Panel group; it reads none of
    ''' the fields InitQuestions1 fills.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub InitQuestions2()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group4_DoorPanel
      Group4_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group4_DoorPanel IsNot Nothing Then
        ' Q5_DoorPanel_CustomSlabMadeToOrder
        Q5_DoorPanel_CustomSlabMadeToOrder = Group4_DoorPanel.Questions("Custom Slab Made To Order")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        ' group_41 is local to this method, so the parent lookup here shares no group variable
        ' with the one in InitQuestions1.
        Dim group_41 As QuestionGroup = Nothing
        ' Q5_DoorPanel_CustomSlabMadeToOrder
        If Q5_DoorPanel_CustomSlabMadeToOrder Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", group_41, Q5_DoorPanel_CustomSlabMadeToOrder)
      End If
      ' Guard against a question missing from both the window and its parent; reading
      ' CurrentAnswerBackendName on Nothing would throw.
      If Q5_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
        ' QV5_DoorPanel_CustomSlabMadeToOrderAnswer
        QV5_DoorPanel_CustomSlabMadeToOrderAnswer = Q5_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Unit Type lookup for the Mastergrain Frame question, following the same local-then-parent
    ''' order as the other question steps.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub InitQuestions3()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group8_UnitType
      Group8_UnitType = oWindow.QuestionGroups("Unit Type")
      If Group8_UnitType IsNot Nothing Then
        ' Q9_UnitType_MastergrainFrame
        Q9_UnitType_MastergrainFrame = Group8_UnitType.Questions("Mastergrain Frame")
      End If
      ' Reached even when the local Unit Type group exists but lacks the question, because the
      ' parent lookup is keyed on the question being Nothing, not on the group.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim group_81 As QuestionGroup = Nothing
        ' Q9_UnitType_MastergrainFrame
        If Q9_UnitType_MastergrainFrame Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", group_81, Q9_UnitType_MastergrainFrame)
      End If
      If Q9_UnitType_MastergrainFrame IsNot Nothing Then
        ' QV9_UnitType_MastergrainFrameAnswer
        QV9_UnitType_MastergrainFrameAnswer = Q9_UnitType_MastergrainFrame.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Unlike the question steps, the dimension is sought only on this window through
    ''' FindDimension; there is no parent fallback, so a parent-only dimension leaves the value at
    ''' -1.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub InitDimensions()
      ' remove: remove this line, if the dimensions are put on the entity manually
      If oWindow Is Nothing Then Return

      ' D3_DoorCallWidthFree
      oWindow.FindDimension("Door Call Width", D3_DoorCallWidthFree)

      ' The value is copied only when a dimension was found; otherwise DV3_DoorCallWidthValue
      ' keeps its -1 start.
      If D3_DoorCallWidthFree IsNot Nothing Then
        ' DV3_DoorCallWidthValue
        DV3_DoorCallWidthValue = D3_DoorCallWidthFree.Value
      End If
    End Sub
    ''' <summary>
    ''' Runs three question steps and then InitDimensions. Each step writes only its own fields, so
    ''' each is a no-op when oWindow is Nothing.
    ''' </summary>
    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      ' Must come first: every init step below starts by testing oWindow and would otherwise
      ' always see Nothing.
      Me.oWindow = oWindow
      InitQuestions1()
      InitQuestions2()
      InitQuestions3()
      InitDimensions()
    End Sub
  End Class

  ''' <summary>
  ''' Snapshot of the two storm door preparation answers from the Frame group, plus one
  ''' check-formula pair.
  ''' </summary>
  Private Class WindowInfo_WNAIV408
    Public oWindow As AWindow

    ' Groups

    ' Questions
    ' Group1: Frame
    Public Group1_Frame As QuestionGroup
    'Q2: Prep Frame for Storm Door
    Public Q2_Frame_PrepFrameforStormDoor As [Question]
    Public QV2_Frame_PrepFrameforStormDoorAnswer As String
    'Q3: Prep Brickmould for Storm Door
    Public Q3_Frame_PrepBrickmouldforStormDoor As [Question]
    Public QV3_Frame_PrepBrickmouldforStormDoorAnswer As String

    ' Other Fields

    ' Dimensions

    ' CheckFormulas
    Public CFNotSet_IsClientFrench As Boolean = True
    Public CF_IsClientFrench As Boolean

    ' *** formula prerequisites ***

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group1_Frame
      Group1_Frame = oWindow.QuestionGroups("Frame")
      ' Both questions come from one Frame group fetch; if that group is missing, both stay
      ' Nothing and move to the parent lookup.
      If Group1_Frame IsNot Nothing Then
        ' Q2_Frame_PrepFrameforStormDoor
        Q2_Frame_PrepFrameforStormDoor = Group1_Frame.Questions("Prep Frame for Storm Door")
        ' Q3_Frame_PrepBrickmouldforStormDoor
        Q3_Frame_PrepBrickmouldforStormDoor = Group1_Frame.Questions("Prep Brickmould for Storm Door")
      End If
      ' Parent lookup only for whichever of the two questions this window did not supply; group_11
      ' starts as Nothing and is shared by both calls.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim group_11 As QuestionGroup = Nothing
        ' Q2_Frame_PrepFrameforStormDoor
        If Q2_Frame_PrepFrameforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Frame for Storm Door", group_11, Q2_Frame_PrepFrameforStormDoor)
        ' Q3_Frame_PrepBrickmouldforStormDoor
        If Q3_Frame_PrepBrickmouldforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Brickmould for Storm Door", group_11, Q3_Frame_PrepBrickmouldforStormDoor)
      End If
      ' Copied only after the parent lookup, so an answer from a parent-held question is captured
      ' as well.
      If Q2_Frame_PrepFrameforStormDoor IsNot Nothing Then
        ' QV2_Frame_PrepFrameforStormDoorAnswer
        QV2_Frame_PrepFrameforStormDoorAnswer = Q2_Frame_PrepFrameforStormDoor.CurrentAnswerBackendName
      End If
      If Q3_Frame_PrepBrickmouldforStormDoor IsNot Nothing Then
        ' QV3_Frame_PrepBrickmouldforStormDoorAnswer
        QV3_Frame_PrepBrickmouldforStormDoorAnswer = Q3_Frame_PrepBrickmouldforStormDoor.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' This class has a single question step, so construction is the window assignment followed by
    ''' InitQuestions1.
    ''' </summary>
    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Snapshot of five Hardware group answers; it declares no dimensions and no check formulas.
  ''' </summary>
  Private Class WindowInfo_WNAIV206
    Public oWindow As AWindow

    ' Groups

    ' Questions
    ' Group1: Hardware
    Public Group1_Hardware As QuestionGroup
    'Q2: Prep Wood Frame for Security Plate
    Public Q2_Hardware_PrepWoodFrameforSecurityPlate As [Question]
    Public QV2_Hardware_PrepWoodFrameforSecurityPlateAnswer As String
    'Q3: Level 40 Security Package
    Public Q3_Hardware_Level40SecurityPackage As [Question]
    Public QV3_Hardware_Level40SecurityPackageAnswer As String
    'Q4: Hinge Type
    Public Q4_Hardware_HingeType As [Question]
    Public QV4_Hardware_HingeTypeAnswer As String
    'Q5: Frame Deadbolt Prep
    Public Q5_Hardware_FrameDeadboltPrep As [Question]
    Public QV5_Hardware_FrameDeadboltPrepAnswer As String
    'Q6: Hardware Type
    Public Q6_Hardware_HardwareType As [Question]
    Public QV6_Hardware_HardwareTypeAnswer As String

    ' Other Fields

    ' Dimensions

    ' CheckFormulas

    ' *** formula prerequisites ***

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group1_Hardware
      Group1_Hardware = oWindow.QuestionGroups("Hardware")
      ' All five questions are read from one group fetch. If the Hardware group is missing
      ' locally, all five go to the parent lookup.
      If Group1_Hardware IsNot Nothing Then
        ' Q2_Hardware_PrepWoodFrameforSecurityPlate
        Q2_Hardware_PrepWoodFrameforSecurityPlate = Group1_Hardware.Questions("Prep Wood Frame for Security Plate")
        ' Q3_Hardware_Level40SecurityPackage
        Q3_Hardware_Level40SecurityPackage = Group1_Hardware.Questions("Level 40 Security Package")
        ' Q4_Hardware_HingeType
        Q4_Hardware_HingeType = Group1_Hardware.Questions("Hinge Type")
        ' Q5_Hardware_FrameDeadboltPrep
        Q5_Hardware_FrameDeadboltPrep = Group1_Hardware.Questions("Frame Deadbolt Prep")
        ' Q6_Hardware_HardwareType
        Q6_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
      End If
      ' Each question still Nothing is sought on the parent in turn. For example, if the local
      ' group lacks only Hinge Type, that is the only FindQuestion call that runs.
      If oWindow.ParentWindow IsNot Nothing Then
        ' The same group variable is passed to all five calls in sequence and is not used after
        ' the block.
        Dim group_11 As QuestionGroup = Nothing
        ' Q2_Hardware_PrepWoodFrameforSecurityPlate
        If Q2_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Prep Wood Frame for Security Plate", group_11, Q2_Hardware_PrepWoodFrameforSecurityPlate)
        ' Q3_Hardware_Level40SecurityPackage
        If Q3_Hardware_Level40SecurityPackage Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", group_11, Q3_Hardware_Level40SecurityPackage)
        ' Q4_Hardware_HingeType
        If Q4_Hardware_HingeType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", group_11, Q4_Hardware_HingeType)
        ' Q5_Hardware_FrameDeadboltPrep
        If Q5_Hardware_FrameDeadboltPrep Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Frame Deadbolt Prep", group_11, Q5_Hardware_FrameDeadboltPrep)
        ' Q6_Hardware_HardwareType
        If Q6_Hardware_HardwareType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", group_11, Q6_Hardware_HardwareType)
      End If
      ' Each answer is guarded separately, so a missing question leaves only its own answer field
      ' Nothing while the other four are still filled.
      If Q2_Hardware_PrepWoodFrameforSecurityPlate IsNot Nothing Then
        ' QV2_Hardware_PrepWoodFrameforSecurityPlateAnswer
        QV2_Hardware_PrepWoodFrameforSecurityPlateAnswer = Q2_Hardware_PrepWoodFrameforSecurityPlate.CurrentAnswerBackendName
      End If
      If Q3_Hardware_Level40SecurityPackage IsNot Nothing Then
        ' QV3_Hardware_Level40SecurityPackageAnswer
        QV3_Hardware_Level40SecurityPackageAnswer = Q3_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
      End If
      If Q4_Hardware_HingeType IsNot Nothing Then
        ' QV4_Hardware_HingeTypeAnswer
        QV4_Hardware_HingeTypeAnswer = Q4_Hardware_HingeType.CurrentAnswerBackendName
      End If
      If Q5_Hardware_FrameDeadboltPrep IsNot Nothing Then
        ' QV5_Hardware_FrameDeadboltPrepAnswer
        QV5_Hardware_FrameDeadboltPrepAnswer = Q5_Hardware_FrameDeadboltPrep.CurrentAnswerBackendName
      End If
      If Q6_Hardware_HardwareType IsNot Nothing Then
        ' QV6_Hardware_HardwareTypeAnswer
        QV6_Hardware_HardwareTypeAnswer = Q6_Hardware_HardwareType.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Stores the window and then fills all five hardware answers through the single init step.
    ''' </summary>
    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Snapshot of the door and sidelite glass family answers, with the two groups split across two
  ''' init steps.
  ''' </summary>
  Private Class WindowInfo_WNAIV472
    Public oWindow As AWindow

    ' Groups

    ' Questions
    ' Group1: Door Panel
    Public Group1_DoorPanel As QuestionGroup
    'Q2: Door Glass Family
    Public Q2_DoorPanel_DoorGlassFamily As [Question]
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ' Group3: Sidelite Panel
    Public Group3_SidelitePanel As QuestionGroup
    'Q4: Sidelite Glass Family
    Public Q4_SidelitePanel_SideliteGlassFamily As [Question]
    Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String

    ' Other Fields

    ' Dimensions

    ' CheckFormulas

    ' *** formula prerequisites ***

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group1_DoorPanel
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      ' A missing Door Panel group leaves the Door Glass Family question Nothing for the parent
      ' lookup to try.
      If Group1_DoorPanel IsNot Nothing Then
        ' Q2_DoorPanel_DoorGlassFamily
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
      End If
      ' The parent is consulted only when the window has one; a top-level window with no local
      ' question leaves the answer Nothing.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim group_11 As QuestionGroup = Nothing
        ' Q2_DoorPanel_DoorGlassFamily
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", group_11, Q2_DoorPanel_DoorGlassFamily)
      End If
      ' The answer string is set only when a question was found locally or on the parent.
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        ' QV2_DoorPanel_DoorGlassFamilyAnswer
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Handles the Sidelite Panel group independently of the Door Panel step, so a missing door
    ''' group does not stop the sidelite answer being found.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub InitQuestions2()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group3_SidelitePanel
      Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
      ' The group name here differs from the one used in InitQuestions1, so the two steps never
      ' read the same group.
      If Group3_SidelitePanel IsNot Nothing Then
        ' Q4_SidelitePanel_SideliteGlassFamily
        Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        ' group_31 is local to this method and separate from group_11 in InitQuestions1.
        Dim group_31 As QuestionGroup = Nothing
        ' Q4_SidelitePanel_SideliteGlassFamily
        If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", group_31, Q4_SidelitePanel_SideliteGlassFamily)
      End If
      ' Leaves the sidelite answer Nothing when neither the window nor its parent has the
      ' question.
      If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
        ' QV4_SidelitePanel_SideliteGlassFamilyAnswer
        QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Fills the door glass answer before the sidelite one; neither step reads the other's fields.
    ''' </summary>
    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
      InitQuestions2()
    End Sub
  End Class

  ''' <summary>
  ''' Snapshot of the prestige moulding style for the door panel and for the sidelite panel.
  ''' </summary>
  Private Class WindowInfo_WNAIV965
    Public oWindow As AWindow

    ' Groups

    ' Questions
    ' Group1: Door Panel
    Public Group1_DoorPanel As QuestionGroup
    'Q2: Prestige Moulding Style
    Public Q2_DoorPanel_PrestigeMouldingStyle As [Question]
    Public QV2_DoorPanel_PrestigeMouldingStyleAnswer As String
    ' Group3: Sidelite Panel
    Public Group3_SidelitePanel As QuestionGroup
    'Q4: Sidelite Prestige Moulding Style
    Public Q4_SidelitePanel_SidelitePrestigeMouldingStyle As [Question]
    Public QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String

    ' Other Fields

    ' Dimensions

    ' CheckFormulas

    ' *** formula prerequisites ***

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group1_DoorPanel
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      ' The door moulding question is read from the local Door Panel group only when that group
      ' exists.
      If Group1_DoorPanel IsNot Nothing Then
        ' Q2_DoorPanel_PrestigeMouldingStyle
        Q2_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions("Prestige Moulding Style")
      End If
      ' Fallback to the parent window for the door moulding question when it is still Nothing.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim group_11 As QuestionGroup = Nothing
        ' Q2_DoorPanel_PrestigeMouldingStyle
        If Q2_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", group_11, Q2_DoorPanel_PrestigeMouldingStyle)
      End If
      ' Copies the door moulding answer once, at construction; the field does not follow later
      ' answer changes.
      If Q2_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
        ' QV2_DoorPanel_PrestigeMouldingStyleAnswer
        QV2_DoorPanel_PrestigeMouldingStyleAnswer = Q2_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Same pattern as InitQuestions1 for the sidelite moulding question in the Sidelite Panel
    ''' group.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub InitQuestions2()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group3_SidelitePanel
      Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
      If Group3_SidelitePanel IsNot Nothing Then
        ' Q4_SidelitePanel_SidelitePrestigeMouldingStyle
        Q4_SidelitePanel_SidelitePrestigeMouldingStyle = Group3_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
      End If
      ' The parent lookup runs only when the window has a parent and the local lookup left the
      ' question Nothing.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim group_31 As QuestionGroup = Nothing
        ' Q4_SidelitePanel_SidelitePrestigeMouldingStyle
        If Q4_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", group_31, Q4_SidelitePanel_SidelitePrestigeMouldingStyle)
      End If
      ' A sidelite moulding question found nowhere leaves its answer Nothing, independently of the
      ' door answer.
      If Q4_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
        ' QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer
        QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q4_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Stores the window, then fills the door and sidelite moulding answers in that order.
    ''' </summary>
    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
      InitQuestions2()
    End Sub
  End Class

  ''' <summary>
  ''' Snapshot of the window's product type and of seven answers spread over the Unit Type, Color /
  ''' Finish and Frame groups.
  ''' </summary>
  Private Class WindowInfo_WNAIV976
    Public oWindow As AWindow

    ''' <summary>
    ''' Set from the window's ProductType by InitOtherFields; it keeps its declared Nothing default
    ''' when the window is Nothing.
    ''' </summary>
    Public iPType As WeltaRia.ProductTypes = Nothing

    ' Groups

    ' Questions
    ' Group1: Unit Type
    Public Group1_UnitType As QuestionGroup
    'Q2: Slab Material
    Public Q2_UnitType_SlabMaterial As [Question]
    Public QV2_UnitType_SlabMaterialAnswer As String
    'Q8: Fiberglass Door Texture
    Public Q8_UnitType_FiberglassDoorTexture As [Question]
    Public QV8_UnitType_FiberglassDoorTextureAnswer As String
    ' Group3: Color / Finish
    Public Group3_ColorFinish As QuestionGroup
    'Q4: Exterior Fiberglass Slab Painting
    Public Q4_ColorFinish_ExteriorFiberglassSlabPainting As [Question]
    Public QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer As String
    'Q10: Interior Fiberglass Slab Painting
    Public Q10_ColorFinish_InteriorFiberglassSlabPainting As [Question]
    Public QV10_ColorFinish_InteriorFiberglassSlabPaintingAnswer As String
    ' Group5: Frame
    Public Group5_Frame As QuestionGroup
    'Q6: Exterior Frame Material
    Public Q6_Frame_ExteriorFrameMaterial As [Question]
    Public QV6_Frame_ExteriorFrameMaterialAnswer As String
    'Q7: PVC Multipurpose moulding
    Public Q7_Frame_PVCMultipurposemoulding As [Question]
    Public QV7_Frame_PVCMultipurposemouldingAnswer As String
    'Q9: Sill Type
    Public Q9_Frame_SillType As [Question]
    Public QV9_Frame_SillTypeAnswer As String

    ' Other Fields

    ' Dimensions

    ' CheckFormulas

    ' *** formula prerequisites ***

    <JitInPKCaching()>
    Private Sub InitOtherFields()
      ' The same early return as the question steps, so a Nothing window leaves iPType at its
      ' default instead of throwing.
      If oWindow Is Nothing Then Return
      ' Read straight from the window, with no parent fallback, unlike the questions.
      iPType = oWindow.ProductType
    End Sub
    ''' <summary>
    ''' Reads the Unit Type group for slab material and door texture, trying the window first and
    ''' then its parent.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub InitQuestions1()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group1_UnitType
      Group1_UnitType = oWindow.QuestionGroups("Unit Type")
      ' Both Unit Type questions come from one local group fetch; a missing group sends both to
      ' the parent lookup.
      If Group1_UnitType IsNot Nothing Then
        ' Q2_UnitType_SlabMaterial
        Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
        ' Q8_UnitType_FiberglassDoorTexture
        Q8_UnitType_FiberglassDoorTexture = Group1_UnitType.Questions("Fiberglass Door Texture")
      End If
      ' Only questions still Nothing after the local fetch trigger a FindQuestion call on the
      ' parent.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim group_11 As QuestionGroup = Nothing
        ' Q2_UnitType_SlabMaterial
        If Q2_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", group_11, Q2_UnitType_SlabMaterial)
        ' Q8_UnitType_FiberglassDoorTexture
        If Q8_UnitType_FiberglassDoorTexture Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", group_11, Q8_UnitType_FiberglassDoorTexture)
      End If
      ' Captures the slab material answer after both lookups, or leaves it Nothing if no question
      ' was found.
      If Q2_UnitType_SlabMaterial IsNot Nothing Then
        ' QV2_UnitType_SlabMaterialAnswer
        QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
      End If
      If Q8_UnitType_FiberglassDoorTexture IsNot Nothing Then
        ' QV8_UnitType_FiberglassDoorTextureAnswer
        QV8_UnitType_FiberglassDoorTextureAnswer = Q8_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Color / Finish step for the exterior and interior fiberglass slab painting questions.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub InitQuestions2()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group3_ColorFinish
      Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
      ' If the window has no Color / Finish group, both painting questions stay Nothing here and
      ' go to the parent lookup.
      If Group3_ColorFinish IsNot Nothing Then
        ' Q4_ColorFinish_ExteriorFiberglassSlabPainting
        Q4_ColorFinish_ExteriorFiberglassSlabPainting = Group3_ColorFinish.Questions("Exterior Fiberglass Slab Painting")
        ' Q10_ColorFinish_InteriorFiberglassSlabPainting
        Q10_ColorFinish_InteriorFiberglassSlabPainting = Group3_ColorFinish.Questions("Interior Fiberglass Slab Painting")
      End If
      ' group_31 is shared by the two painting lookups and is local to this method.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim group_31 As QuestionGroup = Nothing
        ' Q4_ColorFinish_ExteriorFiberglassSlabPainting
        If Q4_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Fiberglass Slab Painting", group_31, Q4_ColorFinish_ExteriorFiberglassSlabPainting)
        ' Q10_ColorFinish_InteriorFiberglassSlabPainting
        If Q10_ColorFinish_InteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Fiberglass Slab Painting", group_31, Q10_ColorFinish_InteriorFiberglassSlabPainting)
      End If
      ' The exterior and interior painting answers are guarded separately, so one can be filled
      ' while the other stays Nothing.
      If Q4_ColorFinish_ExteriorFiberglassSlabPainting IsNot Nothing Then
        ' QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer
        QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = Q4_ColorFinish_ExteriorFiberglassSlabPainting.CurrentAnswerBackendName
      End If
      If Q10_ColorFinish_InteriorFiberglassSlabPainting IsNot Nothing Then
        ' QV10_ColorFinish_InteriorFiberglassSlabPaintingAnswer
        QV10_ColorFinish_InteriorFiberglassSlabPaintingAnswer = Q10_ColorFinish_InteriorFiberglassSlabPainting.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Frame step for exterior frame material, the PVC multipurpose moulding and the sill type.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub InitQuestions3()
      ' remove: remove this line, if the question is put on the entity manually
      If oWindow Is Nothing Then Return

      ' Group5_Frame
      Group5_Frame = oWindow.QuestionGroups("Frame")
      ' All three Frame questions come from one local group fetch.
      If Group5_Frame IsNot Nothing Then
        ' Q6_Frame_ExteriorFrameMaterial
        Q6_Frame_ExteriorFrameMaterial = Group5_Frame.Questions("Exterior Frame Material")
        ' Q7_Frame_PVCMultipurposemoulding
        Q7_Frame_PVCMultipurposemoulding = Group5_Frame.Questions("PVC Multipurpose moulding")
        ' Q9_Frame_SillType
        Q9_Frame_SillType = Group5_Frame.Questions("Sill Type")
      End If
      ' Each Frame question still Nothing is sought on the parent. For example, a window whose own
      ' Frame group lacks only Sill Type makes one FindQuestion call.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim group_51 As QuestionGroup = Nothing
        ' Q6_Frame_ExteriorFrameMaterial
        If Q6_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", group_51, Q6_Frame_ExteriorFrameMaterial)
        ' Q7_Frame_PVCMultipurposemoulding
        If Q7_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", group_51, Q7_Frame_PVCMultipurposemoulding)
        ' Q9_Frame_SillType
        If Q9_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", group_51, Q9_Frame_SillType)
      End If
      ' Each Frame answer is copied separately, after the parent lookup, and stays Nothing when
      ' its question was not found.
      If Q6_Frame_ExteriorFrameMaterial IsNot Nothing Then
        ' QV6_Frame_ExteriorFrameMaterialAnswer
        QV6_Frame_ExteriorFrameMaterialAnswer = Q6_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
      End If
      If Q7_Frame_PVCMultipurposemoulding IsNot Nothing Then
        ' QV7_Frame_PVCMultipurposemouldingAnswer
        QV7_Frame_PVCMultipurposemouldingAnswer = Q7_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
      End If
      If Q9_Frame_SillType IsNot Nothing Then
        ' QV9_Frame_SillTypeAnswer
        QV9_Frame_SillTypeAnswer = Q9_Frame_SillType.CurrentAnswerBackendName
      End If
    End Sub
    ''' <summary>
    ''' Fills the product type first, then the three question groups in order; each step returns at
    ''' once when oWindow is Nothing.
    ''' </summary>
    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      ' Must precede every init call, since each one tests oWindow before doing anything.
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
      InitQuestions2()
      InitQuestions3()
    End Sub
  End Class

End Class
