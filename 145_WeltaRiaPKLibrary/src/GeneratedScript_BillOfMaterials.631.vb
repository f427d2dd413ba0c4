' Nested helper classes that each bind to one configurator window and, when constructed, resolve
' named questions and copy their current backend answer names into public fields. Each
' InitQuestions method looks up a question group on the window by its display name, then the
' question inside that group. Only if the question is still unresolved does it ask the window's
' ParentWindow to find it by the same group and question names. When a question is found, its
' CurrentAnswerBackendName is copied into the matching QV field; otherwise that field stays
' Nothing. Each constructor stores the window first and then runs its init methods, so callers
' read the fields only after construction.
Imports WeltaRia
Imports WeltaRia.PK
Imports WeltaRia.PKLibrary.ADO
Imports WeltaRia.PKLibrary.NonCS

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Partial Private Class WindowInfo_WNAIE1048

    ''' <summary>
    ''' Resolves the Door Glass Family question from the Door Panel group, falling back to the
    ''' parent window, and caches its backend answer name.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions2()
      ' With no window there is nothing to search, so the group, question and answer fields keep
      ' their current values. When called from the constructor, those are their defaults.
      If oWindow Is Nothing Then Return
      ' Names are matched as literal display strings. Renaming the group or question in the model
      ' means changing both this lookup and the parent fallback's arguments below.
      Group3_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
      If Group3_DoorPanel IsNot Nothing Then
        Q4_DoorPanel_DoorGlassFamily = Group3_DoorPanel.Questions.Item("Door Glass Family")
      End If
      ' The parent is searched only when one exists. On a top-level window with no local match,
      ' the question and its answer stay Nothing.
      If oWindow.ParentWindow IsNot Nothing Then
        ' DiscardGrp is a local that goes out of scope at End If, so any group the search reports
        ' is dropped and only the question argument is kept in the field.
        Dim DiscardGrp As QuestionGroup = Nothing
        ' The test is on the question, not the group, so a question found locally always wins over
        ' a same-named one on the parent. Example: if this window lacks a Door Panel group,
        ' Group3_DoorPanel is Nothing, the question is still Nothing here, and the parent's Door
        ' Glass Family question is used instead.
        If Q4_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", DiscardGrp, Q4_DoorPanel_DoorGlassFamily)
      End If
      ' Only a resolved question yields an answer. The QV field holds the String read at this
      ' moment, so a later change to the question's answer is not seen until this method runs
      ' again.
      If Q4_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV4_DoorPanel_DoorGlassFamilyAnswer = Q4_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' Same pattern as InitQuestions2 for the Unit Type question. The group and the question share
    ''' the name Unit Type, so both name arguments of the parent search are the same string.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions3()
      If oWindow Is Nothing Then Return
      Group5_UnitType = oWindow.QuestionGroups.Item("Unit Type")
      If Group5_UnitType IsNot Nothing Then
        Q6_UnitType_UnitType = Group5_UnitType.Questions.Item("Unit Type")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        If Q6_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", DiscardGrp, Q6_UnitType_UnitType)
      End If
      If Q6_UnitType_UnitType IsNot Nothing Then
        QV6_UnitType_UnitTypeAnswer = Q6_UnitType_UnitType.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' Binds the helper to a window and fills every cached field once. The init calls must come
    ''' after the window is stored.
    ''' </summary>
    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      ' Stored before anything else because each init method returns early when oWindow is
      ' Nothing. Calling them first would leave every lookup empty.
      Me.oWindow = oWindow
      ' Runs before the question lookups, so any fields it sets are already in place when the
      ' questions are resolved.
      Me.InitOtherFields()
      Me.InitQuestions1()
      ' InitQuestions2 and InitQuestions3 write disjoint sets of fields, so swapping these two
      ' calls would not change the result.
      Me.InitQuestions2()
      Me.InitQuestions3()
    End Sub

  End Class

  ''' <summary>
  ''' Holds the Hardware group's Slab Prep for Door Closer/Panic Bar question for one window, plus
  ''' two pairs of Boolean flags. The flags are declared here beside the question fields.
  ''' </summary>
  Private Class WindowInfo_WNAIE409
    Public oWindow As AWindow
    ''' <summary>
    ''' Each CFNotSet_ flag starts True while its CF_ partner starts False. The constructor assigns
    ''' neither, so both keep these starting values until something else sets them.
    ''' </summary>
    Public CFNotSet_AcI621Cf As Boolean = True
    Public CF_AcI621Cf As Boolean
    Public CFNotSet_AcI621Csa As Boolean = True
    Public CF_AcI621Csa As Boolean
    ''' <summary>
    ''' Filled in this order by InitQuestions1. After construction any of the three can be Nothing,
    ''' and the answer is Nothing whenever the question is.
    ''' </summary>
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_SlabPrepforDoorCloserPanicBar As Question
    Public QV2_Hardware_SlabPrepforDoorCloserPanicBarAnswer As String

    ''' <summary>
    ''' The question name contains a slash. It is passed unchanged both to the group's Questions
    ''' lookup and to the parent search, so both must match it exactly.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
      If Group1_Hardware IsNot Nothing Then
        Q2_Hardware_SlabPrepforDoorCloserPanicBar = Group1_Hardware.Questions.Item("Slab Prep for Door Closer/Panic Bar")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' Reached only when the Hardware group or its question is absent locally. The parent is
        ' then searched with the same two names.
        If Q2_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Slab Prep for Door Closer/Panic Bar", DiscardGrp, Q2_Hardware_SlabPrepforDoorCloserPanicBar)
      End If
      If Q2_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing Then
        QV2_Hardware_SlabPrepforDoorCloserPanicBarAnswer = Q2_Hardware_SlabPrepforDoorCloserPanicBar.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' Sets the window and then resolves the single question. Reading QV2 before this finishes
    ''' would give Nothing.
    ''' </summary>
    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Brickmould Paint Colors answer from the Color / Finish group. It uses the same
  ''' local-then-parent lookup as the other holders in this class.
  ''' </summary>
  Private Class WindowInfo_WNAIE1068
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_BrickmouldPaintColors As Question
    Public QV2_ColorFinish_BrickmouldPaintColorsAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      ' The group name has spaces around the slash. A lookup with a differently spaced name would
      ' find no group and rely wholly on the parent search.
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_BrickmouldPaintColors = Group1_ColorFinish.Questions.Item("Brickmould Paint Colors")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        If Q2_ColorFinish_BrickmouldPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Brickmould Paint Colors", DiscardGrp, Q2_ColorFinish_BrickmouldPaintColors)
      End If
      ' If neither this window nor its parent supplies the question, this is skipped and the
      ' answer field stays Nothing. Readers must allow for that.
      If Q2_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
        QV2_ColorFinish_BrickmouldPaintColorsAnswer = Q2_ColorFinish_BrickmouldPaintColors.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Paint Color answer from the Color / Finish group, searching this window first and
  ''' its parent only when the question is not found locally.
  ''' </summary>
  Private Class WindowInfo_WNAIE1067
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_PaintColor As Question
    Public QV2_ColorFinish_PaintColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_PaintColor = Group1_ColorFinish.Questions.Item("Paint Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' The fallback fills the question field only. Group1_ColorFinish stays whatever the local
        ' lookup returned, so it may be Nothing even though the question is set.
        If Q2_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", DiscardGrp, Q2_ColorFinish_PaintColor)
      End If
      If Q2_ColorFinish_PaintColor IsNot Nothing Then
        QV2_ColorFinish_PaintColorAnswer = Q2_ColorFinish_PaintColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Exterior Color answer from the Color / Finish group. A local question takes
  ''' precedence over the parent's question of the same name.
  ''' </summary>
  Private Class WindowInfo_WNAIE1065
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_ExteriorColor As Question
    Public QV2_ColorFinish_ExteriorColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions.Item("Exterior Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' Example: the window has a Color / Finish group with no Exterior Color question. The
        ' question is Nothing after the local lookup, so the parent's question is used if the
        ' parent has one.
        If Q2_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", DiscardGrp, Q2_ColorFinish_ExteriorColor)
      End If
      If Q2_ColorFinish_ExteriorColor IsNot Nothing Then
        QV2_ColorFinish_ExteriorColorAnswer = Q2_ColorFinish_ExteriorColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Exterior Frame Paint Colors answer. The group, question and answer fields are set
  ''' by InitQuestions1 during construction.
  ''' </summary>
  Private Class WindowInfo_WNAIE1074
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_ExteriorFramePaintColors As Question
    Public QV2_ColorFinish_ExteriorFramePaintColorsAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_ExteriorFramePaintColors = Group1_ColorFinish.Questions.Item("Exterior Frame Paint Colors")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' The search runs only for a window with a parent and an unresolved question. A question
        ' already set locally is never replaced by the parent's.
        If Q2_ColorFinish_ExteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", DiscardGrp, Q2_ColorFinish_ExteriorFramePaintColors)
      End If
      If Q2_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
        QV2_ColorFinish_ExteriorFramePaintColorsAnswer = Q2_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Exterior Glass Moulding Paint Colors answer from the Color / Finish group, with the
  ''' parent window as fallback.
  ''' </summary>
  Private Class WindowInfo_WNAIE1072
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_ExteriorGlassMouldingPaintColors As Question
    Public QV2_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_ExteriorGlassMouldingPaintColors = Group1_ColorFinish.Questions.Item("Exterior Glass Moulding Paint Colors")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        If Q2_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Paint Colors", DiscardGrp, Q2_ColorFinish_ExteriorGlassMouldingPaintColors)
      End If
      ' The answer is a copy taken at construction. Re-reading the question itself is needed to
      ' see a later change.
      If Q2_ColorFinish_ExteriorGlassMouldingPaintColors IsNot Nothing Then
        QV2_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = Q2_ColorFinish_ExteriorGlassMouldingPaintColors.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Exterior Kick Panel Color answer, looking on this window first and on its parent
  ''' second.
  ''' </summary>
  Private Class WindowInfo_WNAIE1079
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_ExteriorKickPanelColor As Question
    Public QV2_ColorFinish_ExteriorKickPanelColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_ExteriorKickPanelColor = Group1_ColorFinish.Questions.Item("Exterior Kick Panel Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' Both names must match the parent's group and question exactly. A mismatch leaves the
        ' question and answer Nothing.
        If Q2_ColorFinish_ExteriorKickPanelColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Kick Panel Color", DiscardGrp, Q2_ColorFinish_ExteriorKickPanelColor)
      End If
      If Q2_ColorFinish_ExteriorKickPanelColor IsNot Nothing Then
        QV2_ColorFinish_ExteriorKickPanelColorAnswer = Q2_ColorFinish_ExteriorKickPanelColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Exterior Post Color answer from the Color / Finish group. The fields stay Nothing
  ''' when the window itself is Nothing.
  ''' </summary>
  Private Class WindowInfo_WNAIE1077
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_ExteriorPostColor As Question
    Public QV2_ColorFinish_ExteriorPostColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_ExteriorPostColor = Group1_ColorFinish.Questions.Item("Exterior Post Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' Only the question is taken from the parent search. The local group field is not updated
        ' by it.
        If Q2_ColorFinish_ExteriorPostColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Post Color", DiscardGrp, Q2_ColorFinish_ExteriorPostColor)
      End If
      If Q2_ColorFinish_ExteriorPostColor IsNot Nothing Then
        QV2_ColorFinish_ExteriorPostColorAnswer = Q2_ColorFinish_ExteriorPostColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Exterior Slab Standard Color answer, resolved locally and then from the parent
  ''' window when needed.
  ''' </summary>
  Private Class WindowInfo_WNAIE1069
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_ExteriorSlabStandardColor As Question
    Public QV2_ColorFinish_ExteriorSlabStandardColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_ExteriorSlabStandardColor = Group1_ColorFinish.Questions.Item("Exterior Slab Standard Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        If Q2_ColorFinish_ExteriorSlabStandardColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Slab Standard Color", DiscardGrp, Q2_ColorFinish_ExteriorSlabStandardColor)
      End If
      ' With the question unresolved, the answer keeps its default of Nothing, not an empty
      ' string.
      If Q2_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
        QV2_ColorFinish_ExteriorSlabStandardColorAnswer = Q2_ColorFinish_ExteriorSlabStandardColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Exterior Frame Stopper Color answer from the Color / Finish group, with the parent
  ''' window as fallback.
  ''' </summary>
  Private Class WindowInfo_WNAIE1081
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_ExteriorFrameStopperColor As Question
    Public QV2_ColorFinish_ExteriorFrameStopperColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_ExteriorFrameStopperColor = Group1_ColorFinish.Questions.Item("Exterior Frame Stopper Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' The parent is tried only after the local group-then-question lookup has produced no
        ' question.
        If Q2_ColorFinish_ExteriorFrameStopperColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", DiscardGrp, Q2_ColorFinish_ExteriorFrameStopperColor)
      End If
      If Q2_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then
        QV2_ColorFinish_ExteriorFrameStopperColorAnswer = Q2_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Interior Color answer, the interior counterpart of the Exterior Color holder, using
  ''' the same local-then-parent lookup.
  ''' </summary>
  Private Class WindowInfo_WNAIE1066
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_InteriorColor As Question
    Public QV2_ColorFinish_InteriorColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_InteriorColor = Group1_ColorFinish.Questions.Item("Interior Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' A missing parent and a missing local question together leave both the question and the
        ' answer Nothing.
        If Q2_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", DiscardGrp, Q2_ColorFinish_InteriorColor)
      End If
      If Q2_ColorFinish_InteriorColor IsNot Nothing Then
        QV2_ColorFinish_InteriorColorAnswer = Q2_ColorFinish_InteriorColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Interior Frame Paint Colors answer from the Color / Finish group, resolved once in
  ''' the constructor.
  ''' </summary>
  Private Class WindowInfo_WNAIE1075
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_InteriorFramePaintColors As Question
    Public QV2_ColorFinish_InteriorFramePaintColorsAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_InteriorFramePaintColors = Group1_ColorFinish.Questions.Item("Interior Frame Paint Colors")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' The local match wins. This call only fills a question the window itself could not
        ' provide.
        If Q2_ColorFinish_InteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Frame Paint Colors", DiscardGrp, Q2_ColorFinish_InteriorFramePaintColors)
      End If
      If Q2_ColorFinish_InteriorFramePaintColors IsNot Nothing Then
        QV2_ColorFinish_InteriorFramePaintColorsAnswer = Q2_ColorFinish_InteriorFramePaintColors.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Interior Glass Moulding Paint Colors answer, searching this window and then its
  ''' parent.
  ''' </summary>
  Private Class WindowInfo_WNAIE1073
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_InteriorGlassMouldingPaintColors As Question
    Public QV2_ColorFinish_InteriorGlassMouldingPaintColorsAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_InteriorGlassMouldingPaintColors = Group1_ColorFinish.Questions.Item("Interior Glass Moulding Paint Colors")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        If Q2_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Paint Colors", DiscardGrp, Q2_ColorFinish_InteriorGlassMouldingPaintColors)
      End If
      ' The backend name is copied only when a question exists, so a Nothing answer here means the
      ' question was not found at all.
      If Q2_ColorFinish_InteriorGlassMouldingPaintColors IsNot Nothing Then
        QV2_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = Q2_ColorFinish_InteriorGlassMouldingPaintColors.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Interior Kick Panel Color answer from the Color / Finish group, with the parent
  ''' window as fallback.
  ''' </summary>
  Private Class WindowInfo_WNAIE1080
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_InteriorKickPanelColor As Question
    Public QV2_ColorFinish_InteriorKickPanelColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_InteriorKickPanelColor = Group1_ColorFinish.Questions.Item("Interior Kick Panel Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' The same group and question names are reused for the parent search, so both levels must
        ' use identical naming.
        If Q2_ColorFinish_InteriorKickPanelColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Kick Panel Color", DiscardGrp, Q2_ColorFinish_InteriorKickPanelColor)
      End If
      If Q2_ColorFinish_InteriorKickPanelColor IsNot Nothing Then
        QV2_ColorFinish_InteriorKickPanelColorAnswer = Q2_ColorFinish_InteriorKickPanelColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Interior Post Color answer, resolved locally first and from the parent only if
  ''' needed.
  ''' </summary>
  Private Class WindowInfo_WNAIE1078
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_InteriorPostColor As Question
    Public QV2_ColorFinish_InteriorPostColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_InteriorPostColor = Group1_ColorFinish.Questions.Item("Interior Post Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' The discarded group means Group1_ColorFinish can be Nothing while the question comes
        ' from the parent.
        If Q2_ColorFinish_InteriorPostColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Post Color", DiscardGrp, Q2_ColorFinish_InteriorPostColor)
      End If
      If Q2_ColorFinish_InteriorPostColor IsNot Nothing Then
        QV2_ColorFinish_InteriorPostColorAnswer = Q2_ColorFinish_InteriorPostColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Interior Slab Color answer from the Color / Finish group, using the shared
  ''' local-then-parent lookup.
  ''' </summary>
  Private Class WindowInfo_WNAIE1076
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_InteriorSlabColor As Question
    Public QV2_ColorFinish_InteriorSlabColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_InteriorSlabColor = Group1_ColorFinish.Questions.Item("Interior Slab Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        ' Skipped when the local lookup already found the question, so the parent's question is
        ' never consulted in that case.
        If Q2_ColorFinish_InteriorSlabColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Slab Color", DiscardGrp, Q2_ColorFinish_InteriorSlabColor)
      End If
      If Q2_ColorFinish_InteriorSlabColor IsNot Nothing Then
        QV2_ColorFinish_InteriorSlabColorAnswer = Q2_ColorFinish_InteriorSlabColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  ''' <summary>
  ''' Caches the Screen Color answer from the Color / Finish group, with the parent window as
  ''' fallback.
  ''' </summary>
  Private Class WindowInfo_WNAIE1070
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_ScreenColor As Question
    Public QV2_ColorFinish_ScreenColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group1_ColorFinish IsNot Nothing Then
        Q2_ColorFinish_ScreenColor = Group1_ColorFinish.Questions.Item("Screen Color")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim DiscardGrp As QuestionGroup = Nothing
        If Q2_ColorFinish_ScreenColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", DiscardGrp, Q2_ColorFinish_ScreenColor)
      End If
      ' The QV field stays Nothing unless a question was resolved by one of the two lookups above.
      If Q2_ColorFinish_ScreenColor IsNot Nothing Then
        QV2_ColorFinish_ScreenColorAnswer = Q2_ColorFinish_ScreenColor.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      Me.InitQuestions1()
    End Sub

  End Class

  Partial Private Class WindowInfo_WNAIE1071
    ''' <summary>
    ''' Fields for the Security Bar Color question of the Color / Finish group. They follow the same
    ''' window, group, question and answer layout as the other single-question holders.
    ''' </summary>
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_SecurityBarColor As Question
    Public QV2_ColorFinish_SecurityBarColorAnswer As String

  End Class
End Class
