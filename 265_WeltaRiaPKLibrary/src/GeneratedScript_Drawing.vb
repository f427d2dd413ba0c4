' Fills in glass offset parameters for a parametric window shape, on top of what the base drawing
' logic already supplies. GetParameters first lets the base class fill DrawingInfo. It then builds
' one WindowInfo_GPS snapshot of three question answers: transom frame material, frame thickness
' and operation/venting. Finally it hands DrawingInfo and that snapshot to the one routine whose
' shape name matches ParametricName. Each routine writes through Parameters.AddOrSetValue, so a
' value set here replaces any base value of the same name. GetDetailDrawings passes the base
' sections through and returns an empty list instead of Nothing.
Imports WeltaRia.FrameworkLibrary


Public Class GeneratedScript_Drawing
  Inherits NonCS_DrawingLogic

  ''' <summary>
  '''   Forcing the return of parameters
  ''' </summary>
  ''' <param name="SourceWindow"></param>
  ''' <param name="DrawingInfo"></param>
  ''' <param name="DetailDrawingID"></param>
  ''' <remarks></remarks>
  Public Overrides Sub GetParameters(ByVal SourceWindow As WeltaRia.AWindow, ByRef DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer)
    ' The base call must come first: the shape routines below overwrite its values by name, and
    ' moving this call after them would let the base values win instead.
    MyBase.GetParameters(SourceWindow, DrawingInfo, DetailDrawingID)

    ' Answers are read once here and shared by whichever shape routine runs, so no routine queries
    ' the window itself.
    Dim winProps As New WindowInfo_GPS(SourceWindow)

    ' Shape names are compared as exact strings and are all distinct, so at most one routine runs.
    ' A name not listed here leaves DrawingInfo with only the base values.
    If DrawingInfo.ParametricName = "Rectangle" Then
      GetParameters_S1(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "HalfRound" Then
      GetParameters_S2(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "Eyebrow" Then
      GetParameters_S3(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "Ellipse" Then
      GetParameters_S4(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "ClipCorner" Then
      GetParameters_S5(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "IsoscelesTriangle" Then
      GetParameters_S6(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "FullOval" Then
      GetParameters_S7(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "PitchedParallelogram" Then
      GetParameters_S8(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "QuarterCircle" Then
      GetParameters_S9(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "Parallelogram" Then
      GetParameters_S10(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "FullCircle" Then
      GetParameters_S11(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "GothicEyebrow" Then
      GetParameters_S12(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "Hexagon" Then
      GetParameters_S13(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "Diamond" Then
      GetParameters_S14(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "DoubleClipCorner" Then
      GetParameters_S15(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

    If DrawingInfo.ParametricName = "Octagon" Then
      GetParameters_S16(SourceWindow, DrawingInfo, DetailDrawingID, winProps)
    End If

  End Sub

  ''' <summary>
  ''' Holds question objects and their answers for one window, all resolved in the constructor. Any
  ''' question that cannot be found leaves its fields as Nothing.
  ''' </summary>
  Private Class WindowInfo_GPS
    ''' <summary>
    '''   Sorted JIT pattern
    ''' </summary>
    ''' <param name="oWindow"></param>
    ''' <remarks></remarks>
    <JitInPKCaching()> _
    Sub New(ByVal oWindow As WeltaRia.AWindow)
      ' oWindow must be set before the Init calls, because both read it and return early when it
      ' is Nothing.
      Me.oWindow = oWindow
      InitQuestions1()
      InitQuestions2()
    End Sub

    Public oWindow As WeltaRia.AWindow

    Public Group1_Frame As WeltaRia.QuestionGroup

    Public Q2_Frame_TransomFrameMaterial As WeltaRia.Question
    ''' <summary>
    ''' Holds the answer's backend name, or Nothing when the question was not found. A VB string
    ''' comparison treats Nothing like an empty string, so every answer test in the shape routines
    ''' is simply false in that case.
    ''' </summary>
    Public QV2_Frame_TransomFrameMaterialAnswer As String
    Public Q3_Frame_FrameThickness As WeltaRia.Question
    Public QV3_Frame_FrameThicknessAnswer As String

    <JitInPKCaching()> _
    Private Sub InitQuestions1()
      ' With no window, every question and answer field stays Nothing. Rectangle and HalfRound
      ' then add no offsets, while the unconditional shapes still write theirs.
      If Me.oWindow Is Nothing Then Exit Sub

      ' The window's own "Frame" group is tried first, and the parent window is searched only for
      ' questions still missing after this lookup.
      Group1_Frame = Me.oWindow.QuestionGroups("Frame")
      If Not Me.Group1_Frame Is Nothing Then
        Me.Q2_Frame_TransomFrameMaterial = Me.Group1_Frame.Questions("Transom Frame Material")
        Me.Q3_Frame_FrameThickness = Me.Group1_Frame.Questions("Frame Thickness")
      End If

      ' The parent fallback runs per question, so one question can come from the window and the
      ' other from its parent.
      If Not Me.oWindow.ParentWindow Is Nothing Then
        ' Receives the group that FindQuestion reports through its ByRef argument. That group is
        ' never used afterwards.
        Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing
        If Me.Q2_Frame_TransomFrameMaterial Is Nothing Then
          Me.oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oTmpGroup, Me.Q2_Frame_TransomFrameMaterial)
        End If
        If Me.Q3_Frame_FrameThickness Is Nothing Then
          Me.oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", oTmpGroup, Me.Q3_Frame_FrameThickness)
        End If
      End If
      ' The answer is copied at construction, so a later change to the question is not seen by
      ' this snapshot.
      If Not Me.Q2_Frame_TransomFrameMaterial Is Nothing Then _
          Me.QV2_Frame_TransomFrameMaterialAnswer = Me.Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
      If Not Me.Q3_Frame_FrameThickness Is Nothing Then _
          Me.QV3_Frame_FrameThicknessAnswer = Me.Q3_Frame_FrameThickness.CurrentAnswerBackendName
    End Sub

    Public Group4_UnitType As WeltaRia.QuestionGroup

    Public Q5_UnitType_OperationVenting As WeltaRia.Question
    Public QV5_UnitType_OperationVentingAnswer As String

    <JitInPKCaching()> _
    Private Sub InitQuestions2()
      If Me.oWindow Is Nothing Then Exit Sub

      ' Same lookup pattern as InitQuestions1: the window's own "Unit Type" group first, then the
      ' parent window only if the question is still missing.
      Group4_UnitType = Me.oWindow.QuestionGroups("Unit Type")
      If Not Me.Group4_UnitType Is Nothing Then
        Me.Q5_UnitType_OperationVenting = Me.Group4_UnitType.Questions("Operation / Venting")
      End If

      If Not Me.oWindow.ParentWindow Is Nothing Then
        Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing
        If Me.Q5_UnitType_OperationVenting Is Nothing Then
          Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", oTmpGroup, Me.Q5_UnitType_OperationVenting)
        End If
      End If
      If Not Me.Q5_UnitType_OperationVenting Is Nothing Then _
          Me.QV5_UnitType_OperationVentingAnswer = Me.Q5_UnitType_OperationVenting.CurrentAnswerBackendName
    End Sub
  End Class

  ''' <summary>
  ''' Rectangle offsets. A "Wood" material or a "Direct Set Sidelite" operation both follow the same
  ''' path. For example, with Wood and 1 5/8" frame thickness, Sill and Head become 0.84375, and
  ''' Left and Right become 0.84375 + 0.4375 = 1.28125. With 1 1/2" thickness, Left and Right become
  ''' 0.84375 + 0.25 = 1.09375, and Sill and Head keep their base values.
  ''' </summary>
  Private Sub GetParameters_S1(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)
    ' The doubled quote is VB's escape, so the compared answer ends in an inch mark, as in 1 5/8".
    If (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 5/8""") OrElse (winProps.QV5_UnitType_OperationVentingAnswer = "Direct Set Sidelite" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 5/8""") Then
      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 0.84375F)
    End If

    If winProps.QV2_Frame_TransomFrameMaterialAnswer = "Wood" OrElse winProps.QV5_UnitType_OperationVentingAnswer = "Direct Set Sidelite" Then
      ' This base side value must be set before the increments below, which read it back and add
      ' to it.
      DrawingInfo.Parameters.AddOrSetValue("Glass Left Side Offset", 0.84375F)
    End If

    If (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 1/2""") OrElse (winProps.QV5_UnitType_OperationVentingAnswer = "Direct Set Sidelite" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 1/2""") Then
      ' This condition implies the one guarding the set above it, so the current value is always
      ' 0.84375 here. The GetFloatValue default of 0 is therefore not reached through this path.
      DrawingInfo.Parameters.AddOrSetValue("Glass Left Side Offset", DrawingInfo.Parameters.GetFloatValue("Glass Left Side Offset", 0.0F) + 0.25F)
    End If

    If (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 5/8""") OrElse (winProps.QV5_UnitType_OperationVentingAnswer = "Direct Set Sidelite" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 5/8""") Then
      ' The 1 1/2" and 1 5/8" increments exclude each other, because the thickness has only one
      ' answer. The left side therefore gets at most one of them.
      DrawingInfo.Parameters.AddOrSetValue("Glass Left Side Offset", DrawingInfo.Parameters.GetFloatValue("Glass Left Side Offset", 0.0F) + 0.4375F)
    End If

    If winProps.QV2_Frame_TransomFrameMaterialAnswer = "Wood" OrElse winProps.QV5_UnitType_OperationVentingAnswer = "Direct Set Sidelite" Then
      ' The right side mirrors the left: the same base value, followed by the same thickness
      ' increments.
      DrawingInfo.Parameters.AddOrSetValue("Glass Right Side Offset", 0.84375F)
    End If

    If (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 5/8""") OrElse (winProps.QV5_UnitType_OperationVentingAnswer = "Direct Set Sidelite" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 5/8""") Then
      DrawingInfo.Parameters.AddOrSetValue("Glass Right Side Offset", DrawingInfo.Parameters.GetFloatValue("Glass Right Side Offset", 0.0F) + 0.4375F)
    End If

    If (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 1/2""") OrElse (winProps.QV5_UnitType_OperationVentingAnswer = "Direct Set Sidelite" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 1/2""") Then
      DrawingInfo.Parameters.AddOrSetValue("Glass Right Side Offset", DrawingInfo.Parameters.GetFloatValue("Glass Right Side Offset", 0.0F) + 0.25F)
    End If

    If (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 5/8""") OrElse (winProps.QV5_UnitType_OperationVentingAnswer = "Direct Set Sidelite" AndAlso winProps.QV3_Frame_FrameThicknessAnswer = "1 5/8""") Then
      ' The head gets a value only for 1 5/8" thickness. In the other cases it keeps whatever the
      ' base supplied.
      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 0.84375F)
    End If

    ' This block runs last, so for "Welded PVC" it replaces every side offset with 1.5. That
    ' includes values computed above through the "Direct Set Sidelite" path.
    If (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Welded PVC") Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Left Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Right Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' HalfRound changes only Sill and Head, and only for "Welded PVC". Any other answer keeps the
  ''' base values.
  ''' </summary>
  Private Sub GetParameters_S2(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Welded PVC") Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
    End If

  End Sub

  Private Sub GetParameters_S3(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    ' Eyebrow sets Sill and Head to 1.5 regardless of any answer.
    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' Ellipse follows the same rule as HalfRound: only "Welded PVC" sets Sill and Head to 1.5.
  ''' </summary>
  Private Sub GetParameters_S4(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Welded PVC") Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' ClipCorner sets the combined "Glass Side Offset" as well as the separate left and right
  ''' offsets, all to 1.5, whatever the answers.
  ''' </summary>
  Private Sub GetParameters_S5(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Left Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Right Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 1.5F)
      ' The daylight opening head offset is forced to zero for this shape only, replacing any base
      ' value.
      DrawingInfo.Parameters.AddOrSetValue("Daylight Opening Head Offset from Glass", 0.0F)
    End If

  End Sub

  ''' <summary>
  ''' IsoscelesTriangle sets all five side-related offsets to 1.5 unconditionally, like ClipCorner
  ''' but without the daylight value.
  ''' </summary>
  Private Sub GetParameters_S6(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Left Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Right Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Side Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' FullOval sets only the head offset. Every other offset keeps its base value.
  ''' </summary>
  Private Sub GetParameters_S7(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' PitchedParallelogram uses the combined side offset, not separate left and right ones, together
  ''' with head and sill.
  ''' </summary>
  Private Sub GetParameters_S8(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' QuarterCircle sets only the head offset, as FullOval does.
  ''' </summary>
  Private Sub GetParameters_S9(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' Parallelogram writes the same three values as PitchedParallelogram.
  ''' </summary>
  Private Sub GetParameters_S10(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' FullCircle sets only the head offset.
  ''' </summary>
  Private Sub GetParameters_S11(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' GothicEyebrow writes head, side and sill, unlike Eyebrow, which writes sill and head only.
  ''' </summary>
  Private Sub GetParameters_S12(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' Hexagon sets only the combined side offset.
  ''' </summary>
  Private Sub GetParameters_S13(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Side Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' Diamond sets only the combined side offset, as Hexagon does.
  ''' </summary>
  Private Sub GetParameters_S14(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Side Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' DoubleClipCorner writes the same five offsets as IsoscelesTriangle.
  ''' </summary>
  Private Sub GetParameters_S15(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Head Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Left Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Right Side Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Sill Offset", 1.5F)
      DrawingInfo.Parameters.AddOrSetValue("Glass Side Offset", 1.5F)
    End If

  End Sub

  ''' <summary>
  ''' Octagon sets only the combined side offset.
  ''' </summary>
  Private Sub GetParameters_S16(ByVal SourceWindow As WeltaRia.AWindow, ByVal DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer, ByVal winProps As GeneratedScript_Drawing.WindowInfo_GPS)

    If (True) Then

      DrawingInfo.Parameters.AddOrSetValue("Glass Side Offset", 1.5F)
    End If

  End Sub


#Region "GetDetailDrawings"

  ''' <summary>
  ''' Adds no sections of its own. It returns the base list so that callers can iterate it without a
  ''' Nothing check.
  ''' </summary>
  Public Overrides Function GetDetailDrawings(ByVal SourceWindow As WeltaRia.AWindow) As WeltaRia.DrawingSectionList
    Dim GeneratedSections As WeltaRia.DrawingSectionList = MyBase.GetDetailDrawings(SourceWindow)
    ' A Nothing result from the base becomes an empty list, so the return value is never Nothing.
    If (GeneratedSections Is Nothing) Then
      GeneratedSections = New WeltaRia.DrawingSectionList()
    End If


    Return GeneratedSections

  End Function


#End Region

End Class
