' Nested classes that take an AWindow and copy selected parts of its configuration into public
' fields when constructed. The constructor must store oWindow before it calls any Init method,
' because each Init method exits at once when oWindow is Nothing and then leaves every field at
' its default. InitOtherFields copies scalar window properties such as ProductType, SeriesID or
' BaseProductType. Each InitQuestions method looks up named question groups and questions on the
' window, asks the parent window for any question still missing, and then stores the backend name
' of each found question's current answer as a string.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports System.Windows.Forms

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "Cacheable Window Info Classes"

  Partial Private Class WindowInfo_WNAIE223
    ''' <summary>
    ''' Holds the value 0 until InitOtherFields copies oWindow.ProductType, and keeps it if oWindow
    ''' is Nothing.
    ''' </summary>
    Public iPType As ProductTypes = 0
    ''' <summary>
    ''' Each CFNotSet_ flag starts True. The constructor and InitQuestions1 shown here never change
    ''' them, so a new instance always has them all set.
    ''' </summary>
    Public CFNotSet_AcI621Cac As Boolean = True
    Public CFNotSet_A11I670C1 As Boolean = True
    Public CFNotSet_A11I670C2 As Boolean = True
    Public CFNotSet_A11I670C3 As Boolean = True
    Public CFNotSet_A11I670C4 As Boolean = True

    ''' <summary>
    ''' Resolves the "Hardware Type" question and its current answer. It looks in the window's own
    ''' "Hardware" group first and then in the parent window.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      ' Without a window there is nothing to look up, so the group, the question and the answer
      ' all stay Nothing.
      If oWindow Is Nothing Then Exit Sub

      ' The group lookup is by display text, so renaming the group in the window definition
      ' silently breaks this match and sends the lookup to the parent.
      Group1_Hardware = oWindow.QuestionGroups("Hardware")
      If Not Group1_Hardware Is Nothing Then
        Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
      End If

      ' The parent is searched only for a question that is still Nothing after the local lookup,
      ' so a question defined on this window always wins over the parent's copy.
      If Not oWindow.ParentWindow Is Nothing Then
        ' lParentGroup is a scratch argument for FindQuestion, and nothing here reads it
        ' afterwards.
        Dim lParentGroup As QuestionGroup = Nothing
        If Q2_Hardware_HardwareType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", lParentGroup, Q2_Hardware_HardwareType)
      End If

      ' If neither the window nor its parent has the question, QV2_Hardware_HardwareTypeAnswer
      ' stays Nothing rather than an empty string, so callers must test for Nothing.
      If Not Q2_Hardware_HardwareType Is Nothing Then
        QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
      End If

    End Sub


    ''' <summary>
    ''' InitOtherFields runs before InitQuestions1. The two touch different fields, so this order
    ''' does not change the result, but both need oWindow assigned first.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
    End Sub
  End Class


  ''' <summary>
  ''' Holds the same Hardware Type lookup as WindowInfo_WNAIE223, plus a longer set of CFNotSet_/CF_
  ''' pairs. Every pair leaves the constructor at True/False.
  ''' </summary>
  Private Class WindowInfo_WNAIE222
    Public oWindow As AWindow
    Public iPType As ProductTypes = 0
    ''' <summary>
    ''' Each CFNotSet_ flag (initially True) is paired with a CF_ Boolean of the same suffix
    ''' (initially False). Nothing in this class assigns either one.
    ''' </summary>
    Public CFNotSet_A11I519Crt As Boolean = True
    Public CF_A11I519Crt As Boolean
    Public CFNotSet_A11I517C1 As Boolean = True
    Public CF_A11I517C1 As Boolean
    Public CFNotSet_A11I519Clt As Boolean = True
    Public CF_A11I519Clt As Boolean
    Public CFNotSet_A11I517C2 As Boolean = True
    Public CF_A11I517C2 As Boolean
    Public CFNotSet_A11I520Clt As Boolean = True
    Public CF_A11I520Clt As Boolean
    Public CFNotSet_A11I517C3 As Boolean = True
    Public CF_A11I517C3 As Boolean
    Public CFNotSet_A11I521Clt As Boolean = True
    Public CF_A11I521Clt As Boolean
    Public CFNotSet_A11I517C4 As Boolean = True
    Public CF_A11I517C4 As Boolean
    Public CFNotSet_A11I522Clt As Boolean = True
    Public CF_A11I522Clt As Boolean
    Public CFNotSet_AcI621Cac As Boolean = True
    Public CF_AcI621Cac As Boolean
    Public CFNotSet_A11I670C1 As Boolean = True
    Public CF_A11I670C1 As Boolean
    Public CFNotSet_A11I670C2 As Boolean = True
    Public CF_A11I670C2 As Boolean
    Public CFNotSet_A11I670C3 As Boolean = True
    Public CF_A11I670C3 As Boolean
    Public CFNotSet_A11I670C4 As Boolean = True
    Public CF_A11I670C4 As Boolean
    Public CFNotSet_AcI532Cstkw As Boolean = True
    Public CF_AcI532Cstkw As Boolean
    Public CFNotSet_AcI532Cwstk As Boolean = True
    Public CF_AcI532Cwstk As Boolean
    ''' <summary>
    ''' The group, the question object and the answer string are kept separately. A caller can
    ''' therefore re-read the live question even though the answer string was fixed at construction.
    ''' </summary>
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_HardwareType As Question
    ''' <summary>
    ''' Captured once during construction and not refreshed by this class when the answer later
    ''' changes.
    ''' </summary>
    Public QV2_Hardware_HardwareTypeAnswer As String

    ''' <summary>
    ''' Copies the product type into iPType. When oWindow is Nothing it exits first, and iPType
    ''' keeps its initial 0.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then Exit Sub

      iPType = oWindow.ProductType
    End Sub


    ''' <summary>
    ''' Works the same way as the Hardware Type resolution in WindowInfo_WNAIE223: local group
    ''' first, then ParentWindow.FindQuestion, then the current answer backend name.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      Group1_Hardware = oWindow.QuestionGroups("Hardware")
      If Not Group1_Hardware Is Nothing Then
        Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        If Q2_Hardware_HardwareType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", lParentGroup, Q2_Hardware_HardwareType)
      End If

      If Not Q2_Hardware_HardwareType Is Nothing Then
        QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
      End If

    End Sub


    ''' <summary>
    ''' Assigns the window before both Init calls, because each of them checks oWindow for Nothing
    ''' before touching anything else.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
    End Sub
  End Class


  ''' <summary>
  ''' Holds a large set of CFNotSet_/CF_ pairs and resolves the "Swing Orientation" question in the
  ''' "Unit Type" group. It has no InitOtherFields, so no scalar window properties are copied.
  ''' </summary>
  Private Class WindowInfo_WNAIE432
    Public oWindow As AWindow
    ''' <summary>
    ''' Like the other flag pairs in this file, each CFNotSet_ starts True and each CF_ starts
    ''' False, and this class leaves them that way.
    ''' </summary>
    Public CFNotSet_A11I519Cf As Boolean = True
    Public CF_A11I519Cf As Boolean
    Public CFNotSet_A11I519Csl As Boolean = True
    Public CF_A11I519Csl As Boolean
    Public CFNotSet_IsHingedOnLeftSL As Boolean = True
    Public CF_IsHingedOnLeftSL As Boolean
    Public CFNotSet_IsHingedOnRightSL As Boolean = True
    Public CF_IsHingedOnRightSL As Boolean
    Public CFNotSet_A11I517C2 As Boolean = True
    Public CF_A11I517C2 As Boolean
    Public CFNotSet_A11I520Cf As Boolean = True
    Public CF_A11I520Cf As Boolean
    Public CFNotSet_A11I520Csl As Boolean = True
    Public CF_A11I520Csl As Boolean
    Public CFNotSet_A11I517C3 As Boolean = True
    Public CF_A11I517C3 As Boolean
    Public CFNotSet_A11I521Cf As Boolean = True
    Public CF_A11I521Cf As Boolean
    Public CFNotSet_A11I521Csl As Boolean = True
    Public CF_A11I521Csl As Boolean
    Public CFNotSet_A11I517C4 As Boolean = True
    Public CF_A11I517C4 As Boolean
    Public CFNotSet_A11I522Cf As Boolean = True
    Public CF_A11I522Cf As Boolean
    Public CFNotSet_A11I522Csl As Boolean = True
    Public CF_A11I522Csl As Boolean
    Public CFNotSet_A11I519Cdr As Boolean = True
    Public CF_A11I519Cdr As Boolean
    Public CFNotSet_A11I519Clt As Boolean = True
    Public CF_A11I519Clt As Boolean
    Public CFNotSet_A11I517C1 As Boolean = True
    Public CF_A11I517C1 As Boolean
    Public CFNotSet_A11I519Crt As Boolean = True
    Public CF_A11I519Crt As Boolean
    Public CFNotSet_A11I520Cdr As Boolean = True
    Public CF_A11I520Cdr As Boolean
    Public CFNotSet_A11I520Crt As Boolean = True
    Public CF_A11I520Crt As Boolean
    Public CFNotSet_A11I521Cdr As Boolean = True
    Public CF_A11I521Cdr As Boolean
    Public CFNotSet_A11I521Crt As Boolean = True
    Public CF_A11I521Crt As Boolean
    Public CFNotSet_A11I522Cdr As Boolean = True
    Public CF_A11I522Cdr As Boolean
    Public CFNotSet_A11I522Crt As Boolean = True
    Public CF_A11I522Crt As Boolean
    Public CFNotSet_AcI532Chngw As Boolean = True
    Public CF_AcI532Chngw As Boolean
    Public CFNotSet_AcI532Cstkw As Boolean = True
    Public CF_AcI532Cstkw As Boolean
    Public CFNotSet_AcI532Cwstk As Boolean = True
    Public CF_AcI532Cwstk As Boolean
    Public CFNotSet_AcI532Cwhng As Boolean = True
    Public CF_AcI532Cwhng As Boolean
    Public Group1_UnitType As QuestionGroup
    Public Q2_UnitType_SwingOrientation As Question
    Public QV2_UnitType_SwingOrientationAnswer As String

    ''' <summary>
    ''' Resolves "Swing Orientation" in the same order as the other lookups. If "Unit Type" is
    ''' missing locally, the group field stays Nothing, but the question can still come from the
    ''' parent.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      Group1_UnitType = oWindow.QuestionGroups("Unit Type")
      If Not Group1_UnitType Is Nothing Then
        Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        ' A parent match fills Q2_UnitType_SwingOrientation while Group1_UnitType stays Nothing.
        ' Code must not infer that the question is missing from a Nothing group field.
        If Q2_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", lParentGroup, Q2_UnitType_SwingOrientation)
      End If

      If Not Q2_UnitType_SwingOrientation Is Nothing Then
        QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
      End If

    End Sub


    ''' <summary>
    ''' Calls only InitQuestions1, because this class copies no scalar properties from the window.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class


  ''' <summary>
  ''' Resolves only "Prep/Groove Frame for Brick" in the "Frame" group and stores its current answer
  ''' backend name.
  ''' </summary>
  Private Class WindowInfo_WNAIE239
    Public oWindow As AWindow
    Public Group1_Frame As QuestionGroup
    Public Q2_Frame_PrepGrooveFrameforBrick As Question
    Public QV2_Frame_PrepGrooveFrameforBrickAnswer As String

    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      Group1_Frame = oWindow.QuestionGroups("Frame")
      If Not Group1_Frame Is Nothing Then
        ' The question text includes a slash and exact capitalisation. The lookup uses this
        ' literal, so the same literal must be used for the parent search below.
        Q2_Frame_PrepGrooveFrameforBrick = Group1_Frame.Questions("Prep/Groove Frame for Brick")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        If Q2_Frame_PrepGrooveFrameforBrick Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep/Groove Frame for Brick", lParentGroup, Q2_Frame_PrepGrooveFrameforBrick)
      End If

      If Not Q2_Frame_PrepGrooveFrameforBrick Is Nothing Then
        QV2_Frame_PrepGrooveFrameforBrickAnswer = Q2_Frame_PrepGrooveFrameforBrick.CurrentAnswerBackendName
      End If

    End Sub


    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class


  ''' <summary>
  ''' Has the same fields and lookup sequence as WindowInfo_WNAIE239, so a change to one does not
  ''' carry over to the other.
  ''' </summary>
  Private Class WindowInfo_WNAIE540
    Public oWindow As AWindow
    Public Group1_Frame As QuestionGroup
    Public Q2_Frame_PrepGrooveFrameforBrick As Question
    Public QV2_Frame_PrepGrooveFrameforBrickAnswer As String

    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      Group1_Frame = oWindow.QuestionGroups("Frame")
      If Not Group1_Frame Is Nothing Then
        Q2_Frame_PrepGrooveFrameforBrick = Group1_Frame.Questions("Prep/Groove Frame for Brick")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        If Q2_Frame_PrepGrooveFrameforBrick Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep/Groove Frame for Brick", lParentGroup, Q2_Frame_PrepGrooveFrameforBrick)
      End If

      If Not Q2_Frame_PrepGrooveFrameforBrick Is Nothing Then
        QV2_Frame_PrepGrooveFrameforBrickAnswer = Q2_Frame_PrepGrooveFrameforBrick.CurrentAnswerBackendName
      End If

    End Sub


    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class


  ''' <summary>
  ''' Resolves "Brickmould or Nail Fin" in the "Frame" group, with the parent window as a fallback.
  ''' </summary>
  Private Class WindowInfo_WNAIE262
    Public oWindow As AWindow
    Public Group1_Frame As QuestionGroup
    Public Q2_Frame_BrickmouldorNailFin As Question
    Public QV2_Frame_BrickmouldorNailFinAnswer As String

    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      Group1_Frame = oWindow.QuestionGroups("Frame")
      If Not Group1_Frame Is Nothing Then
        Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        If Q2_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", lParentGroup, Q2_Frame_BrickmouldorNailFin)
      End If

      ' The answer is read only after both lookups, so it comes from whichever question was
      ' finally found, local or parent.
      If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then
        QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
      End If

    End Sub


    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class


  ''' <summary>
  ''' Has the same fields and lookup as WindowInfo_WNAIE262, with no scalar properties copied.
  ''' </summary>
  Private Class WindowInfo_WNAIE479
    Public oWindow As AWindow
    Public Group1_Frame As QuestionGroup
    Public Q2_Frame_BrickmouldorNailFin As Question
    Public QV2_Frame_BrickmouldorNailFinAnswer As String

    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      Group1_Frame = oWindow.QuestionGroups("Frame")
      If Not Group1_Frame Is Nothing Then
        Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        If Q2_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", lParentGroup, Q2_Frame_BrickmouldorNailFin)
      End If

      If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then
        QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
      End If

    End Sub


    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class


  ''' <summary>
  ''' Performs the "Brickmould or Nail Fin" lookup and also records the window's SeriesID.
  ''' </summary>
  Private Class WindowInfo_WNAIE476
    Public oWindow As AWindow
    ''' <summary>
    ''' Stays 0 when oWindow is Nothing, because InitOtherFields exits before assigning it.
    ''' </summary>
    Public iSeriesID As Integer
    Public Group1_Frame As QuestionGroup
    Public Q2_Frame_BrickmouldorNailFin As Question
    Public QV2_Frame_BrickmouldorNailFinAnswer As String

    <JitInPKCachingAttribute()> _
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then Exit Sub

      ' Copied once at construction, alongside the question lookup that follows in the
      ' constructor.
      iSeriesID = oWindow.SeriesID
    End Sub


    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      Group1_Frame = oWindow.QuestionGroups("Frame")
      If Not Group1_Frame Is Nothing Then
        Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        If Q2_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", lParentGroup, Q2_Frame_BrickmouldorNailFin)
      End If

      If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then
        QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
      End If

    End Sub


    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
    End Sub
  End Class


  ''' <summary>
  ''' Resolves three "Frame" questions about the sill extension and brickmould installation. Each
  ''' one has its own parent fallback and its own answer string.
  ''' </summary>
  Private Class WindowInfo_WNAIE663
    Public oWindow As AWindow
    Public Group1_Frame As QuestionGroup
    Public Q2_Frame_SillExtendedtositbrickmould As Question
    Public QV2_Frame_SillExtendedtositbrickmouldAnswer As String
    Public Q3_Frame_SillExtensionLength As Question
    Public QV3_Frame_SillExtensionLengthAnswer As String
    Public Q4_Frame_BrickmouldInstallation As Question
    Public QV4_Frame_BrickmouldInstallationAnswer As String

    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      ' All three questions are read from the same group in one block. A window that has the group
      ' but lacks one question leaves only that question Nothing here.
      Group1_Frame = oWindow.QuestionGroups("Frame")
      If Not Group1_Frame Is Nothing Then
        Q2_Frame_SillExtendedtositbrickmould = Group1_Frame.Questions("Sill Extended to sit brickmould")
        Q3_Frame_SillExtensionLength = Group1_Frame.Questions("Sill Extension Length")
        Q4_Frame_BrickmouldInstallation = Group1_Frame.Questions("Brickmould Installation")
      End If

      ' Suppose "Sill Extension Length" exists locally but "Brickmould Installation" does not.
      ' Then Q3 comes from the local group and Q4 from ParentWindow.FindQuestion. If the parent
      ' also lacks it, QV4 stays Nothing while QV3 is filled.
      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        ' All three parent lookups share one lParentGroup variable, and its value is overwritten
        ' on each call and never read.
        If Q2_Frame_SillExtendedtositbrickmould Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extended to sit brickmould", lParentGroup, Q2_Frame_SillExtendedtositbrickmould)
        If Q3_Frame_SillExtensionLength Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension Length", lParentGroup, Q3_Frame_SillExtensionLength)
        If Q4_Frame_BrickmouldInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", lParentGroup, Q4_Frame_BrickmouldInstallation)
      End If

      ' Each answer is guarded on its own, so one missing question never prevents the other two
      ' answers from being stored.
      If Not Q2_Frame_SillExtendedtositbrickmould Is Nothing Then
        QV2_Frame_SillExtendedtositbrickmouldAnswer = Q2_Frame_SillExtendedtositbrickmould.CurrentAnswerBackendName
      End If
      If Not Q3_Frame_SillExtensionLength Is Nothing Then
        QV3_Frame_SillExtensionLengthAnswer = Q3_Frame_SillExtensionLength.CurrentAnswerBackendName
      End If
      If Not Q4_Frame_BrickmouldInstallation Is Nothing Then
        QV4_Frame_BrickmouldInstallationAnswer = Q4_Frame_BrickmouldInstallation.CurrentAnswerBackendName
      End If

    End Sub


    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class


  ''' <summary>
  ''' Has the same SeriesID copy and "Brickmould or Nail Fin" lookup as WindowInfo_WNAIE476.
  ''' </summary>
  Private Class WindowInfo_WNAIE475
    Public oWindow As AWindow
    Public iSeriesID As Integer
    Public Group1_Frame As QuestionGroup
    Public Q2_Frame_BrickmouldorNailFin As Question
    Public QV2_Frame_BrickmouldorNailFinAnswer As String

    <JitInPKCachingAttribute()> _
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then Exit Sub

      ' Reads SeriesID from the window that the constructor has just assigned, so this line must
      ' not run before Me.oWindow is set.
      iSeriesID = oWindow.SeriesID
    End Sub


    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      Group1_Frame = oWindow.QuestionGroups("Frame")
      If Not Group1_Frame Is Nothing Then
        Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        If Q2_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", lParentGroup, Q2_Frame_BrickmouldorNailFin)
      End If

      If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then
        QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
      End If

    End Sub


    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
    End Sub
  End Class


  ''' <summary>
  ''' Copies the product type and resolves glass family and caming questions for two groups, "Door
  ''' Panel" and "Sidelite Panel". The two groups are handled by separate Init methods.
  ''' </summary>
  Private Class WindowInfo_WNAIE302
    Public oWindow As AWindow
    Public iPType As ProductTypes = 0
    ''' <summary>
    ''' The number in each field name ties a question to its lookup order and does not give the
    ''' group it belongs to. Q4 and Q6 belong to Group3_SidelitePanel, while Q2 and Q5 belong to
    ''' Group1_DoorPanel.
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_CamingOptions As Question
    Public QV2_DoorPanel_CamingOptionsAnswer As String
    Public Q5_DoorPanel_DoorGlassFamily As Question
    Public QV5_DoorPanel_DoorGlassFamilyAnswer As String
    Public Group3_SidelitePanel As QuestionGroup
    Public Q4_SidelitePanel_SideliteCamingOptions As Question
    Public QV4_SidelitePanel_SideliteCamingOptionsAnswer As String
    Public Q6_SidelitePanel_SideliteGlassFamily As Question
    Public QV6_SidelitePanel_SideliteGlassFamilyAnswer As String

    <JitInPKCachingAttribute()> _
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then Exit Sub

      iPType = oWindow.ProductType
    End Sub


    ''' <summary>
    ''' Resolves the door panel's "Caming Options" and "Door Glass Family", looking in the local
    ''' group first and then in the parent for each question that is still missing.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Not Group1_DoorPanel Is Nothing Then
        Q2_DoorPanel_CamingOptions = Group1_DoorPanel.Questions("Caming Options")
        Q5_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        ' Each parent lookup is guarded separately, so a locally found caming question is kept
        ' even when the glass family question has to come from the parent.
        If Q2_DoorPanel_CamingOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Caming Options", lParentGroup, Q2_DoorPanel_CamingOptions)
        If Q5_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", lParentGroup, Q5_DoorPanel_DoorGlassFamily)
      End If

      If Not Q2_DoorPanel_CamingOptions Is Nothing Then
        QV2_DoorPanel_CamingOptionsAnswer = Q2_DoorPanel_CamingOptions.CurrentAnswerBackendName
      End If
      If Not Q5_DoorPanel_DoorGlassFamily Is Nothing Then
        QV5_DoorPanel_DoorGlassFamilyAnswer = Q5_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If

    End Sub


    ''' <summary>
    ''' Does for the "Sidelite Panel" questions what InitQuestions1 does for the door panel. The two
    ''' methods write disjoint fields, so neither depends on the other having run.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions2()
      If oWindow Is Nothing Then Exit Sub

      Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
      If Not Group3_SidelitePanel Is Nothing Then
        Q4_SidelitePanel_SideliteCamingOptions = Group3_SidelitePanel.Questions("Sidelite Caming Options")
        Q6_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        ' The sidelite questions are searched in the parent under the "Sidelite Panel" group name,
        ' matching the local group lookup above.
        If Q4_SidelitePanel_SideliteCamingOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Caming Options", lParentGroup, Q4_SidelitePanel_SideliteCamingOptions)
        If Q6_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", lParentGroup, Q6_SidelitePanel_SideliteGlassFamily)
      End If

      If Not Q4_SidelitePanel_SideliteCamingOptions Is Nothing Then
        QV4_SidelitePanel_SideliteCamingOptionsAnswer = Q4_SidelitePanel_SideliteCamingOptions.CurrentAnswerBackendName
      End If
      If Not Q6_SidelitePanel_SideliteGlassFamily Is Nothing Then
        QV6_SidelitePanel_SideliteGlassFamilyAnswer = Q6_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
      End If

    End Sub


    ''' <summary>
    ''' Sets the window, then copies the product type, then resolves the door panel questions and
    ''' then the sidelite questions. Only the first step has an ordering requirement.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
      InitQuestions2()
    End Sub
  End Class


  ''' <summary>
  ''' Keeps only the string form of the window's base product type and does no question lookups.
  ''' </summary>
  Private Class WindowInfo_WNAIE827
    Public oWindow As AWindow
    ''' <summary>
    ''' Stays Nothing when the class is built without a window.
    ''' </summary>
    Public sBasePType As String

    <JitInPKCachingAttribute()> _
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then Exit Sub

      ' ToString turns the base product type into text at construction, and later comparisons
      ' against this field are plain string comparisons.
      sBasePType = oWindow.BaseProductType.ToString
    End Sub


    <JitInPKCachingAttribute()> _
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
    End Sub
  End Class


  Partial Private Class WindowInfo_WNAIE1048
    ''' <summary>
    ''' The window whose product type and sidelite glass family this class records.
    ''' </summary>
    Public oWindow As AWindow
    ''' <summary>
    ''' Has no initialiser here, but as a value type it still starts at 0 until InitOtherFields
    ''' assigns it.
    ''' </summary>
    Public iPType As ProductTypes
    Public Group1_SidelitePanel As QuestionGroup
    Public Q2_SidelitePanel_SideliteGlassFamily As Question
    Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
    ''' <summary>
    ''' These door panel and unit type fields are declared next to the sidelite fields, but
    ''' InitQuestions1 below does not assign them.
    ''' </summary>
    Public Group3_DoorPanel As QuestionGroup
    Public Q4_DoorPanel_DoorGlassFamily As Question
    Public QV4_DoorPanel_DoorGlassFamilyAnswer As String
    Public Group5_UnitType As QuestionGroup
    Public Q6_UnitType_UnitType As Question
    Public QV6_UnitType_UnitTypeAnswer As String

    ''' <summary>
    ''' Copies ProductType from the window into iPType, or exits without doing anything when the
    ''' window is Nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then Exit Sub

      iPType = oWindow.ProductType
    End Sub


    ''' <summary>
    ''' Resolves only the sidelite "Sidelite Glass Family" question and its answer, leaving the door
    ''' panel and unit type fields at their defaults.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then Exit Sub

      Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
      If Not Group1_SidelitePanel Is Nothing Then
        Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim lParentGroup As QuestionGroup = Nothing
        ' Runs only when the window has a parent and the question was not found locally. A
        ' top-level window without the question therefore leaves it Nothing.
        If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", lParentGroup, Q2_SidelitePanel_SideliteGlassFamily)
      End If

      ' The stored answer is the current answer backend name at the moment of this call, not a
      ' live link to the question.
      If Not Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
        QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
      End If

    End Sub

  End Class

#End Region

End Class
