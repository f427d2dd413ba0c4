Option Explicit On
Option Infer On

Imports WeltaRia.Interface
Imports System.Xml
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.WindowClassLibrary
Imports WeltaRia
Imports PK = WeltaRia

''' <summary>
''' Keeps a window group's dimensions, sizing rules and wrapper ADPs in step. Wrapper sizing
''' applies only to a Manager Assigned WindowGroup.
''' </summary>
Public Class WindowGroupADPGroupManager
  Inherits AADPGroupManager

  ''' <summary>
  ''' Zero or more Wrapper ADPs with a Manager Assigned WindowGroup when SizeByWrapper = true
  ''' </summary>
  ''' <remarks></remarks>
  Private oWrapperADPs As New Dictionary(Of String, AAdvacnedDrawingParametric)
  ''' <summary>
  ''' This returns the live dictionary, so changes made by callers affect recalculation, drawing
  ''' and serialization directly.
  ''' </summary>
  Public ReadOnly Property WrapperADPs() As Dictionary(Of String, AAdvacnedDrawingParametric)
    Get
      Return oWrapperADPs
    End Get
  End Property

  ''' <summary>
  ''' Whether to use the controlling Wrapper ADP to size the group.  Only valid with a Manager Assigned WindowGroup
  ''' </summary>
  ''' <remarks></remarks>
  Private bSizeByWrapper As Boolean = False
  Public Property SizeByWrapper() As Boolean
    Get
      Return bSizeByWrapper
    End Get
    Set(ByVal value As Boolean)
      ' The change notification fires only when the value actually changes.
      If bSizeByWrapper <> value Then
        bSizeByWrapper = value
        OnPropertyChanged("SizeByWrapper")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The key in the WrapperADPs that should be used to size the group.  Only valid with a Manager Assigned WindowGroup and SizeByWrapper = true
  ''' </summary>
  ''' <remarks></remarks>
  Private oTargetWrapperADPKey As String = String.Empty
  Public Property TargetWrapperADPKey() As String
    Get
      Return oTargetWrapperADPKey
    End Get
    Set(ByVal value As String)
      If Not String.Equals(oTargetWrapperADPKey, value) Then
        oTargetWrapperADPKey = value
        OnPropertyChanged("TargetWrapperADPKey")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The wrapper ADP that sizes a group: the one under TargetWrapperADPKey of the group's manager; Nothing when the
  ''' group's ADP is no manager or holds no ADP under that key.
  ''' </summary>
  Public Shared Function GetTargetADP(ByVal WindowGroupADP As Object) As AAdvacnedDrawingParametric
    Dim manager = TryCast(WindowGroupADP, WindowGroupADPGroupManager)
    If manager Is Nothing OrElse Not manager.WrapperADPs.ContainsKey(manager.TargetWrapperADPKey) Then Return Nothing
    Return manager.WrapperADPs(manager.TargetWrapperADPKey)
  End Function

  ''' <summary>
  ''' Reset the various maps for linking Dimensions and Others with the ADPGroupManager
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overrides Sub ResetPropertyBindings()
    'First call our base class
    MyBase.ResetPropertyBindings()

    Dim DimensionToMap As PK.Dimension
    Select Case AssignedType
      Case ADPAssignedItemTypes.WindowGroup

        ' Dimensions are found by name. A missing dimension simply leaves that property unbound.
        DimensionToMap = AssignedWindowGroup.Dimensions.ItemByName("Manage Sizing")
        If DimensionToMap IsNot Nothing Then
          PropertyToDimension.Add("ManageSizing", DimensionToMap)
        End If
        DimensionToMap = AssignedWindowGroup.Dimensions.ItemByName("Sizing Method")
        If DimensionToMap IsNot Nothing Then
          PropertyToDimension.Add("SizingMethod", DimensionToMap)
        End If

        ' These keys have no target object. They exist so that the per-name cases in
        ' SyncFromAssignedOther and IsSyncRequiredForOther are driven.
        PropertyToOther.Add("RawADPs", Nothing)
        PropertyToOther.Add("SizingManager", Nothing)
        ' SizingMethod is bound both as a dimension and as an other. SyncFromAssignedOther
        ' leaves it to the dimension handler.
        PropertyToOther.Add("SizingMethod", AssignedWindowGroup.GrowSize)
        PropertyToOther.Add("StartYCalculationsPKManaged", Nothing)

    End Select
  End Sub

  ''' <summary>
  ''' Provide a way to sync values from the PropertyBindingsManager to the Assigned Dimension
  ''' </summary>
  ''' <param name="PropertyName"></param>
  ''' <param name="TargetDimension"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub SyncToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As PK.Dimension)

    MyBase.SyncToAssignedDimension(PropertyName, TargetDimension)

    Dim DesiredAnswer As PK.Answer
    Select Case PropertyName
      Case "ManageSizing"
        If ManageSizing Then
          DesiredAnswer = TargetDimension.Answers.ItemByName("Yes")
          If DesiredAnswer IsNot Nothing Then
            TargetDimension.SetCurrentAnswerAndAnsweredBy(DesiredAnswer, AnsweredBy.PKManaged)
          End If
        Else
          DesiredAnswer = TargetDimension.Answers.ItemByName("No")
          If DesiredAnswer IsNot Nothing Then
            TargetDimension.SetCurrentAnswerAndAnsweredBy(DesiredAnswer, AnsweredBy.PKManaged)
          End If
        End If

      Case "SizingMethod"
        'Set to the proper answer value
        DesiredAnswer = Nothing
        If SizingManager IsNot Nothing Then
          ' Columns control width and rows control height. Row KeepSize with Column GrowSize
          ' gives "Grow Width / Keep Height", and the reverse mapping in
          ' SyncFromAssignedDimension must stay its exact inverse.
          If SizingManager.RowSizingMethod = SizingManager.ColumnSizingMethod Then
            'They are the same, so use a 1 way answer
            Select Case SizingManager.RowSizingMethod
              Case ADPGridSizingMethods.KeepSize
                DesiredAnswer = TargetDimension.Answers.ItemByName("Keep Size")
              Case ADPGridSizingMethods.GrowSize
                DesiredAnswer = TargetDimension.Answers.ItemByName("Grow As Needed")
            End Select
          Else
            'They aren't the same, so use a 2 way answer
            'We have to base it on the Row Sizing Method
            Select Case SizingManager.RowSizingMethod
              Case ADPGridSizingMethods.KeepSize
                DesiredAnswer = TargetDimension.Answers.ItemByName("Grow Width / Keep Height")
              Case ADPGridSizingMethods.GrowSize
                DesiredAnswer = TargetDimension.Answers.ItemByName("Keep Width / Grow Height")
            End Select
          End If
        Else
          ' With no sizing manager the dimension defaults to "Grow As Needed".
          DesiredAnswer = TargetDimension.Answers.ItemByName("Grow As Needed")
        End If
        If DesiredAnswer IsNot Nothing Then
          TargetDimension.SetCurrentAnswerAndAnsweredBy(DesiredAnswer, AnsweredBy.PKManaged)
        End If

      Case "TargetWrapperADPKey"
        DesiredAnswer = TargetDimension.Answers.ItemByName(TargetWrapperADPKey)
        If DesiredAnswer IsNot Nothing Then
          TargetDimension.SetCurrentAnswerAndAnsweredBy(DesiredAnswer, AnsweredBy.PKManaged)
        End If
      Case "WrapperWidth"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          ' The wrapper value is narrowed to Single before it is stored on the dimension.
          TargetDimension.SetValueAndAnsweredBy(CType(WrapperADPs(TargetWrapperADPKey).Width, Single), AnsweredBy.PKManaged)
        End If
      Case "WrapperHeight"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          TargetDimension.SetValueAndAnsweredBy(CType(WrapperADPs(TargetWrapperADPKey).Height, Single), AnsweredBy.PKManaged)
        End If
      Case "WrapperShortSide"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          TargetDimension.SetValueAndAnsweredBy(CType(WrapperADPs(TargetWrapperADPKey).ShortSide, Single), AnsweredBy.PKManaged)
        End If
      Case "WrapperHeadLength"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          TargetDimension.SetValueAndAnsweredBy(CType(WrapperADPs(TargetWrapperADPKey).HeadLength, Single), AnsweredBy.PKManaged)
        End If
      Case "WrapperRadius"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          TargetDimension.SetValueAndAnsweredBy(CType(WrapperADPs(TargetWrapperADPKey).Radius, Single), AnsweredBy.PKManaged)
        End If
      Case "WrapperMinorRadius"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          TargetDimension.SetValueAndAnsweredBy(CType(WrapperADPs(TargetWrapperADPKey).MinorRadius, Single), AnsweredBy.PKManaged)
        End If
      Case "WrapperMajorRadius"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          TargetDimension.SetValueAndAnsweredBy(CType(WrapperADPs(TargetWrapperADPKey).MajorRadius, Single), AnsweredBy.PKManaged)
        End If
      Case "WrapperXAxis"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          TargetDimension.SetValueAndAnsweredBy(CType(WrapperADPs(TargetWrapperADPKey).XAxis, Single), AnsweredBy.PKManaged)
        End If
      Case "WrapperYAxis"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          TargetDimension.SetValueAndAnsweredBy(CType(WrapperADPs(TargetWrapperADPKey).YAxis, Single), AnsweredBy.PKManaged)
        End If
      ' Answers are looked up by the FacingTypes member names, which IsSyncRequiredForDimension
      ' also relies on through Facing.ToString.
      Case "WrapperFacing"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          Select Case WrapperADPs(TargetWrapperADPKey).Facing
            Case FacingTypes.Left
              DesiredAnswer = TargetDimension.Answers.ItemByName("Left")
              If DesiredAnswer IsNot Nothing Then
                TargetDimension.SetCurrentAnswerAndAnsweredBy(DesiredAnswer, AnsweredBy.PKManaged)
              End If
            Case FacingTypes.Right
              DesiredAnswer = TargetDimension.Answers.ItemByName("Right")
              If DesiredAnswer IsNot Nothing Then
                TargetDimension.SetCurrentAnswerAndAnsweredBy(DesiredAnswer, AnsweredBy.PKManaged)
              End If
            Case FacingTypes.NotSupported
              DesiredAnswer = TargetDimension.Answers.ItemByName("NotSupported")
              If DesiredAnswer IsNot Nothing Then
                TargetDimension.SetCurrentAnswerAndAnsweredBy(DesiredAnswer, AnsweredBy.PKManaged)
              End If
          End Select
        End If

      Case "CurrentTipToTipLayerType"
        ' The first answer whose BackendName maps to the current type wins. If none match, the
        ' dimension keeps its answer.
        For Each CurrentAnswer As PK.Answer In TargetDimension.Answers
          If SharedLibrary.GetTipToTipType(CurrentAnswer.BackendName) = CurrentTipToTipLayerType Then
            TargetDimension.SetCurrentAnswerAndAnsweredBy(CurrentAnswer, AnsweredBy.PKManaged)
            Exit Sub
          End If
        Next

      Case "CurrentTipToTipLayerName"
        ' Exact BackendName match. When no answer matches, the dimension is left unchanged.
        For Each CurrentAnswer As PK.Answer In TargetDimension.Answers
          If CurrentAnswer.BackendName = CurrentTipToTipLayerName Then
            TargetDimension.SetCurrentAnswerAndAnsweredBy(CurrentAnswer, AnsweredBy.PKManaged)
            Exit Sub
          End If
        Next

    End Select
  End Sub

  ''' <summary>
  ''' Provide a way to sync values from the PropertyBindingsManager to the Assigned PropetyOther
  ''' </summary>
  ''' <param name="PropertyName"></param>
  ''' <param name="TargetObject"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
    'Call our base class
    MyBase.SyncToAssignedOther(PropertyName, TargetObject)

    'Handle localized ones
    Select Case PropertyName
      Case "SizingManager"
        If SizingManager IsNot Nothing Then
          SizingManager.SyncToAssigned()
        End If
      Case "SizingMethod"
        'Set the Window to match
        Select Case SizingMethod
          Case ADPGroupSizingMethods.KeepSize
            AssignedWindowGroup.GrowSize = False
          Case ADPGroupSizingMethods.GrowSize
            AssignedWindowGroup.GrowSize = True
        End Select
      Case "StartYCalculationsPKManaged"
        ' StartYCalculationsPKManaged always mirrors ManageSizing.
        AssignedWindowGroup.StartYCalculationsPKManaged = ManageSizing
    End Select

  End Sub

  ''' <summary>
  ''' Provide a way to sync values from the Assigned Dimension to the PropertyBindingsManager
  ''' </summary>
  ''' <param name="PropertyName"></param>
  ''' <param name="TargetDimension"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub SyncFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As PK.Dimension)
    'Call the base class
    MyBase.SyncFromAssignedDimension(PropertyName, TargetDimension)

    'Handle localized ones
    Select Case PropertyName
      Case "ManageSizing"
        If TargetDimension.CurrentAnswer IsNot Nothing Then
          Select Case TargetDimension.CurrentAnswer.BackendName
            Case "Yes"
              Me.ManageSizing = True
            Case "No"
              Me.ManageSizing = False
          End Select
        End If
      Case "SizingMethod"
        If TargetDimension.CurrentAnswer IsNot Nothing Then
          If SizingManager IsNot Nothing Then
            ' These four answers set both axes together and invert the mapping used in
            ' SyncToAssignedDimension. Any other answer leaves the sizing manager unchanged.
            Select Case TargetDimension.CurrentAnswer.BackendName
              Case "Keep Size"
                SizingManager.RowSizingMethod = ADPGridSizingMethods.KeepSize
                SizingManager.ColumnSizingMethod = ADPGridSizingMethods.KeepSize
              Case "Grow Width / Keep Height"
                SizingManager.RowSizingMethod = ADPGridSizingMethods.KeepSize
                SizingManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize
              Case "Keep Width / Grow Height"
                SizingManager.RowSizingMethod = ADPGridSizingMethods.GrowSize
                SizingManager.ColumnSizingMethod = ADPGridSizingMethods.KeepSize
              Case "Grow As Needed"
                SizingManager.RowSizingMethod = ADPGridSizingMethods.GrowSize
                SizingManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize
            End Select
          End If
        End If
      Case "TargetWrapperADPKey"
        ' An answer is adopted only when it names an existing wrapper. Otherwise the previous
        ' key is kept.
        If TargetDimension.CurrentAnswer IsNot Nothing AndAlso WrapperADPs.ContainsKey(TargetDimension.CurrentAnswer.BackendName) Then
          TargetWrapperADPKey = TargetDimension.CurrentAnswer.BackendName
        End If
      Case "WrapperWidth"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          WrapperADPs(TargetWrapperADPKey).Width = TargetDimension.Value
        End If
      Case "WrapperHeight"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          WrapperADPs(TargetWrapperADPKey).Height = TargetDimension.Value
        End If
      Case "WrapperShortSide"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          WrapperADPs(TargetWrapperADPKey).ShortSide = TargetDimension.Value
        End If
      Case "WrapperHeadLength"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          WrapperADPs(TargetWrapperADPKey).HeadLength = TargetDimension.Value
        End If
      Case "WrapperRadius"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          WrapperADPs(TargetWrapperADPKey).Radius = TargetDimension.Value
        End If
      Case "WrapperMinorRadius"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          WrapperADPs(TargetWrapperADPKey).MinorRadius = TargetDimension.Value
        End If
      Case "WrapperMajorRadius"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          WrapperADPs(TargetWrapperADPKey).MajorRadius = TargetDimension.Value
        End If
      Case "WrapperXAxis"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          WrapperADPs(TargetWrapperADPKey).XAxis = TargetDimension.Value
        End If
      Case "WrapperYAxis"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          WrapperADPs(TargetWrapperADPKey).YAxis = TargetDimension.Value
        End If
      Case "WrapperFacing"
        If Not WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          ' No target wrapper is loaded, so there is nothing to update.
        ElseIf TargetDimension.CurrentAnswer IsNot Nothing Then
          Select Case TargetDimension.CurrentAnswer.BackendName
            Case "Left"
              WrapperADPs(TargetWrapperADPKey).Facing = FacingTypes.Left
            Case "Right"
              WrapperADPs(TargetWrapperADPKey).Facing = FacingTypes.Right
            Case "NotSupported"
              WrapperADPs(TargetWrapperADPKey).Facing = FacingTypes.NotSupported
          End Select
        Else
          ' A dimension with no answer resets the wrapper's facing to NotSupported.
          WrapperADPs(TargetWrapperADPKey).Facing = FacingTypes.NotSupported
        End If
      Case "CurrentTipToTipLayerType"
        If TargetDimension.CurrentAnswer IsNot Nothing Then
          SetCurrentTipToTipLayer(SharedLibrary.GetTipToTipType(TargetDimension.CurrentAnswer.BackendName))
        End If
      Case "CurrentTipToTipLayerName"
        If TargetDimension.CurrentAnswer IsNot Nothing Then
          SetCurrentTipToTipLayer(TargetDimension.CurrentAnswer.BackendName)
        End If
    End Select
  End Sub

  ''' <summary>
  ''' Provide a way to sync values from the Assigned PropertyOther to the PropertyBindingsManager
  ''' </summary>
  ''' <param name="PropertyName"></param>
  ''' <param name="TargetObject"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
    'Handle localized ones
    Select Case PropertyName
      Case "SizingManager"
        If SizingManager IsNot Nothing Then
          SizingManager.SyncFromAssigned()
        End If
      Case "SizingMethod"
        'Handled in localized SyncFromAssignedDimension
      Case "RawADPs"
        'We have to grab all of our Windowset ADPs and our Standalone Mull ADPs and no others will be found on the rawListofADPs
        RawADPs.Clear()
        ' Locked states are cleared with the list so that none refer to ADPs that were dropped.
        ' ResetSizingManager runs last because it needs the rebuilt list.
        ADPLockedStates.Clear()
        For Each CurrentADP As AAdvacnedDrawingParametric In GetWindowsetADPs()
          AddADP(CurrentADP, False)
        Next
        For Each CurrentADP As AAdvacnedDrawingParametric In GetMullADPs()
          AddADP(CurrentADP, True)
        Next
        ResetSizingManager()
      Case "SizeByWrapper"
        If AssignedType = ADPAssignedItemTypes.WindowGroup Then
          ' SizeByWrapper is derived from whether the group's dimensions carry a tip-to-tip
          ' type, never from a stored answer.
          Me.SizeByWrapper = SharedLibrary.GetTipToTipType(AssignedWindowGroup.Dimensions) <> PK.TipToTipTypes.NotSet
        End If
      Case Else
        MyBase.SyncFromAssignedOther(PropertyName, TargetObject)
    End Select

  End Sub

  ''' <summary>
  ''' Check to see if the specified dimension is out of whack with the assigned item 
  ''' </summary>
  ''' <param name="PropertyName"></param>
  ''' <param name="TargetDimension"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Friend Overrides Function IsSyncRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As PK.Dimension) As Boolean
    'Call the base class
    If MyBase.IsSyncRequiredForDimension(PropertyName, TargetDimension) Then
      Return True
    End If

    'Localized ones
    Dim CurrentAnswerBackendName As String
    Select Case PropertyName
      Case "ManageSizing"
        If TargetDimension.CurrentAnswer IsNot Nothing Then
          ' Answers other than "Yes" and "No" never request a sync.
          If TargetDimension.CurrentAnswer.BackendName = "Yes" And Not ManageSizing Then
            Return True
          ElseIf TargetDimension.CurrentAnswer.BackendName = "No" And ManageSizing Then
            Return True
          End If
        End If
      Case "SizingMethod"
        If TargetDimension.CurrentAnswer IsNot Nothing Then
          If SizingManager IsNot Nothing Then
            ' This mirrors the answer mapping in SyncToAssignedDimension, so a mismatch in
            ' either place makes the two disagree forever.
            If SizingManager.RowSizingMethod = SizingManager.ColumnSizingMethod Then
              'They are the same, so use a 1 way answer
              Select Case SizingManager.RowSizingMethod
                Case ADPGridSizingMethods.KeepSize
                  If TargetDimension.CurrentAnswer.BackendName <> "Keep Size" Then
                    Return True
                  End If
                Case ADPGridSizingMethods.GrowSize
                  If TargetDimension.CurrentAnswer.BackendName <> "Grow As Needed" Then
                    Return True
                  End If
              End Select
            Else
              'They aren't the same, so use a 2 way answer
              'We have to base it on the Row Sizing Method
              Select Case SizingManager.RowSizingMethod
                Case ADPGridSizingMethods.KeepSize
                  If TargetDimension.CurrentAnswer.BackendName <> "Grow Width / Keep Height" Then
                    Return True
                  End If
                Case ADPGridSizingMethods.GrowSize
                  If TargetDimension.CurrentAnswer.BackendName <> "Keep Width / Grow Height" Then
                    Return True
                  End If
              End Select
            End If
          End If
        End If
      Case "TargetWrapperADPKey"
        If TargetDimension.CurrentAnswer IsNot Nothing Then
          ' An answer naming an unknown wrapper never requests a sync, which matches
          ' SyncFromAssignedDimension ignoring such answers.
          If WrapperADPs.ContainsKey(TargetDimension.CurrentAnswer.BackendName) Then
            If TargetWrapperADPKey <> TargetDimension.CurrentAnswer.BackendName Then
              Return True
            End If
          End If
        End If
      Case "WrapperWidth"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          ' The 0.001 tolerance treats 36.0 against 36.0005 as equal, but 36.0 against 36.002
          ' triggers a sync.
          If Math.Abs(WrapperADPs(TargetWrapperADPKey).Width - TargetDimension.Value) > 0.001 Then
            Return True
          End If
        End If
      Case "WrapperHeight"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          If Math.Abs(WrapperADPs(TargetWrapperADPKey).Height - TargetDimension.Value) > 0.001 Then
            Return True
          End If
        End If
      Case "WrapperShortSide"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          If Math.Abs(WrapperADPs(TargetWrapperADPKey).ShortSide - TargetDimension.Value) > 0.001 Then
            Return True
          End If
        End If
      Case "WrapperHeadLength"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          If Math.Abs(WrapperADPs(TargetWrapperADPKey).HeadLength - TargetDimension.Value) > 0.001 Then
            Return True
          End If
        End If
      Case "WrapperRadius"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          If Math.Abs(WrapperADPs(TargetWrapperADPKey).Radius - TargetDimension.Value) > 0.001 Then
            Return True
          End If
        End If
      Case "WrapperMinorRadius"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          If Math.Abs(WrapperADPs(TargetWrapperADPKey).MinorRadius - TargetDimension.Value) > 0.001 Then
            Return True
          End If
        End If
      Case "WrapperMajorRadius"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          If Math.Abs(WrapperADPs(TargetWrapperADPKey).MajorRadius - TargetDimension.Value) > 0.001 Then
            Return True
          End If
        End If
      Case "WrapperXAxis"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          If Math.Abs(WrapperADPs(TargetWrapperADPKey).XAxis - TargetDimension.Value) > 0.001 Then
            Return True
          End If
        End If
      Case "WrapperYAxis"
        If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
          If Math.Abs(WrapperADPs(TargetWrapperADPKey).YAxis - TargetDimension.Value) > 0.001 Then
            Return True
          End If
        End If
      Case "WrapperFacing"
        Select Case Me.AssignedType
          Case ADPAssignedItemTypes.WindowGroup
            CurrentAnswerBackendName = String.Empty
            If TargetDimension.CurrentAnswer IsNot Nothing Then
              CurrentAnswerBackendName = TargetDimension.CurrentAnswer.BackendName
            End If
            If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then
              ' The answer names must match the FacingTypes member names exactly. A missing
              ' answer compares as empty, which matches no member, so a sync is always requested
              ' while a target wrapper exists.
              If WrapperADPs(TargetWrapperADPKey).Facing.ToString <> CurrentAnswerBackendName Then
                Return True
              End If
            End If
        End Select
      Case "CurrentTipToTipLayerType"
        If TargetDimension.CurrentAnswer IsNot Nothing Then
          If SharedLibrary.GetTipToTipType(TargetDimension.CurrentAnswer.BackendName) <> CurrentTipToTipLayerType Then
            Return True
          End If
        End If
      Case "CurrentTipToTipLayerName"
        If TargetDimension.CurrentAnswer IsNot Nothing Then
          If TargetDimension.CurrentAnswer.BackendName <> CurrentTipToTipLayerName Then
            Return True
          End If
        End If
    End Select

    'If we get here, then nothing says a sync is required
    Return False
  End Function

  ''' <summary>
  ''' Check to see if the specified other is out of whack with the assigned item 
  ''' </summary>
  ''' <param name="PropertyName"></param>
  ''' <param name="TargetOther"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
    'Call the base class
    If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then
      Return True
    End If

    'Localized ones
    Dim blnFoundOtherDifference As Boolean = False
    Select Case PropertyName
      Case "SizingManager"
        If SizingManager IsNot Nothing Then
          If SizingManager.IsSyncRequiredForOthers() Then
            Return True
          End If
        End If
      Case "SizingMethod"
        If AssignedWindowGroup.GrowSize Then
          If SizingMethod <> ADPGroupSizingMethods.GrowSize Then
            Return True
          End If
        Else
          If SizingMethod <> ADPGroupSizingMethods.KeepSize Then
            Return True
          End If
        End If
      Case "RawADPs"
        Dim lnglocation As Integer
        'Get the Advanced ADPs
        'We have to grab all of our Windowset ADPs and our Standalone Mull ADPs and no others will be found on the rawListofADPs
        Dim ListofADPs As List(Of AAdvacnedDrawingParametric) = GetWindowsetADPs()
        Dim ListofStandardMulls As List(Of AAdvacnedDrawingParametric) = GetMullADPs()
        ' The count check must stay before the loops. It guarantees that lnglocation never
        ' passes RawADPs.Count - 1, because each loop advances it at most once per item and the
        ' two lists together hold exactly that many items.
        If RawADPs.Count <> ListofStandardMulls.Count + ListofADPs.Count Then
          Return True
        End If
        lnglocation = 0
        For i As Integer = 0 To ListofADPs.Count - 1
          ' This is a reference check. RawADPs must hold the same objects in the same order as
          ' the lists: windowset ADPs first, then mull ADPs. Reordering either list forces a
          ' sync.
          If RawADPs(lnglocation) IsNot ListofADPs(i) Then
            Return True
          Else
            lnglocation += 1
          End If
        Next
        'Get the Standard Mulls as well
        For i As Integer = 0 To ListofStandardMulls.Count - 1
          If RawADPs(lnglocation) IsNot ListofStandardMulls(i) Then
            Return True
          Else
            lnglocation += 1
          End If
        Next
      Case "StartYCalculationsPKManaged"
        If ManageSizing Then
          If AssignedWindowGroup.StartYCalculationsPKManaged = False Then
            Return True
          End If
        Else
          If AssignedWindowGroup.StartYCalculationsPKManaged Then
            Return True
          End If
        End If
      Case "SizeByWrapper"
        If AssignedType = ADPAssignedItemTypes.WindowGroup Then
          ' Xor is true only when the stored flag and the presence of a tip-to-tip type on the
          ' group's dimensions disagree.
          blnFoundOtherDifference = SizeByWrapper Xor (SharedLibrary.GetTipToTipType(AssignedWindowGroup.Dimensions) <> PK.TipToTipTypes.NotSet)
        End If

    End Select

    'If we get here, then nothing says a sync is required
    Return blnFoundOtherDifference
  End Function

  ''' <summary>
  ''' Grab all of the ADPs from our Windowsets and return them as 1 collection
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function GetWindowsetADPs() As List(Of AAdvacnedDrawingParametric)
    ' The capacity is only an upper bound. Windowsets without an ADP are skipped, and the order
    ' follows WindowSets.
    Dim ListofADPs As New List(Of AAdvacnedDrawingParametric)(AssignedWindowGroup.Windowsets.Count)

    For Each CurrentWindowset As PK.AWindowset In AssignedWindowGroup.WindowSets
      'Get the ADP Record for this Windowset (If there is one)
      Dim WindowsetADP As AAdvacnedDrawingParametric = TryCast(CurrentWindowset.ADP, AAdvacnedDrawingParametric)

      If WindowsetADP IsNot Nothing Then
        ListofADPs.Add(WindowsetADP)
      End If
    Next

    Return ListofADPs
  End Function

  ''' <summary>
  ''' Grab all of the Mull ADPs and return them as 1 collection
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function GetMullADPs() As List(Of AAdvacnedDrawingParametric)
    'We will end up with a non Assigned Mull or a First...Last Segment (So only return thos items that don't have a Bounding ADP
    Dim ListofADPs As New List(Of AAdvacnedDrawingParametric)(AssignedWindowGroup.mulls.Count)

    For Each CurrentMull As PK.Mull In AssignedWindowGroup.mulls
      'Get the ADP Record for this Item (If there is one)
      Dim MullADP As AAdvacnedDrawingParametric = TryCast(CurrentMull.ADP, AAdvacnedDrawingParametric)

      'We could have a segmented Mull, so we will need to add each segment that doesn't have a bounding ADP
      If MullADP IsNot Nothing Then
        Dim SegMullADP As ASegmentedMullADP = TryCast(MullADP, ASegmentedMullADP)
        ' A plain mull ADP is kept only when no windowset owns that mull. A segmented mull
        ' contributes only the segments that have no bounding ADP.
        If SegMullADP Is Nothing Then
          'We could still have a scenario where we are dealing with a group of 3x4 mullADPs, but which only have 3 WindowSetADPs
          Dim blnNeedsMullADP As Boolean = True
          For Each CurrentWindowset As PK.AWindowset In AssignedWindowGroup.Windowsets
            If CurrentWindowset.mulls.Contains(CurrentMull) Then
              blnNeedsMullADP = False
              Exit For
            End If
          Next
          If blnNeedsMullADP Then
            ListofADPs.Add(MullADP)
          End If
        Else
          For Each CurrentSegment As AMullSegmentADP In SegMullADP.GetSegments
            If CurrentSegment.BoundingADP Is Nothing Then
              ListofADPs.Add(CurrentSegment)
            End If
          Next
        End If
      End If
    Next

    Return ListofADPs
  End Function

  Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
    Dim ControllingADP As AAdvacnedDrawingParametric
    'Check if we are a Wrapper
    If Me.WrapperADPs.ContainsKey(TargetWrapperADPKey) AndAlso Me.SizeByWrapper AndAlso Me.ManageSizing AndAlso RecalculationDirection <> PKLibrary.RecalculationDirections.FromChild Then
      'We need to have Group Manager sync our ADPs from the Window
      ControllingADP = WrapperADPs(TargetWrapperADPKey)
      ' Without a sizing manager, the base recalculation runs here and again below, so it runs
      ' twice.
      If Me.SizingManager Is Nothing Then
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
      End If

      'Recalculate our ADP
      ControllingADP.Recalculate()
      ' The shape is copied only when the wrapper has components and the same shape as the
      ' group. Otherwise the group keeps its current geometry.
      If ControllingADP.Components.Count > 0 And ControllingADP.Shape = Me.Shape Then
        'Copy the new offset shape over to our ADP
        Me.SimpleCopyFromExisting(ControllingADP.GenerateOffsetShape(ControllingADP.AssignedOffsetSettings))
      End If
    End If

    MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    'Recalculate all of our offset Wrapper ADPs
    For Each kvpWrapper As KeyValuePair(Of String, AAdvacnedDrawingParametric) In Me.WrapperADPs
      ' Every wrapper is regenerated from the group's shape using the inverse of its own offset
      ' settings. This undoes the offset applied when the wrapper drove the group, and it runs
      ' on every recalculation, including ones the wrapper started.
      kvpWrapper.Value.SimpleCopyFromExisting(Me.GenerateOffsetShape(kvpWrapper.Value.AssignedOffsetSettings.GenerateInverseOffsetSettings))
    Next

    'Raise the Recalculated event
    OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    'Check if we need to fire our Sync Event
    If SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
  End Sub

  Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
    Dim oMyGraphicsList As New System.Collections.ArrayList(MyBase.DrawMeLayers(oALLayers))

    'Add the Drawing of the Wrapper ADPs
    For Each CurrentWrapperADP As AAdvacnedDrawingParametric In Me.WrapperADPs.Values
      ' Wrapper drawings are appended after the group's own, in dictionary enumeration order.
      oMyGraphicsList.AddRange(CurrentWrapperADP.DrawMeLayers(oALLayers))
    Next

    'Return the List to the caller
    '----------------------------------
    Return oMyGraphicsList
  End Function

  Public Overrides Function IsValidToRecalculate() As Boolean
    Dim BlnIsValid As Boolean
    'Call our base class
    BlnIsValid = MyBase.IsValidToRecalculate()
    ' The shape check runs only when the base check passes.
    If BlnIsValid = False Then
      Return False
    End If

    'Call our shape class
    Return IsShapeValidToRecalculate()
  End Function

  Protected Overrides Sub FilterAssignedDimension(ByVal SourceDimension As PK.Dimension)
    'Call our base function first
    MyBase.FilterAssignedDimension(SourceDimension)

    Dim blnRowSizingMethodGrow As Boolean, blnColumnSizingMethodGrow As Boolean
    Select Case SourceDimension.BackendName
      Case "TipToTip Width", "TipToTip Height"
        'First assume that we can control our sizing
        blnColumnSizingMethodGrow = False
        blnRowSizingMethodGrow = False

        'We will need to see if our SizingManager has it's RowSizingMethod or ColumnSizingMethod set to GrowSize
        If SizingManager IsNot Nothing Then
          If SizingManager.RowSizingMethod = ADPGridSizingMethods.GrowSize Then
            blnRowSizingMethodGrow = True
          End If
          If SizingManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize Then
            blnColumnSizingMethodGrow = True
          End If
        End If

        ' Width follows the column method and height the row method. For example, "Grow Width /
        ' Keep Height" makes the column grow, so width is always locked while height is editable
        ' only when ManageSizing is on.
        If SourceDimension.BackendName = "TipToTip Width" Then
          If blnColumnSizingMethodGrow Then
            SourceDimension.Locked = True
          Else
            SourceDimension.Locked = Not ManageSizing
          End If
        ElseIf SourceDimension.BackendName = "TipToTip Height" Then
          If blnRowSizingMethodGrow Then
            SourceDimension.Locked = True
          Else
            SourceDimension.Locked = Not ManageSizing
          End If
        End If
    End Select

    'If we are sizing by wrapper, then only allow edits if the Wrapper ADP is on the same layer
    If WrapperADPs.ContainsKey(TargetWrapperADPKey) AndAlso WrapperADPs(TargetWrapperADPKey).Shape <> Shape AndAlso SharedLibrary.QnAHelpers.GetTipToTipDimensionMeasurementType(SourceDimension) <> PK.MeasurementTypes.Angle Then
      SourceDimension.Locked = True
    End If
  End Sub

  Public Overrides Sub AppendCustomSerialization(Writer As System.Xml.XmlWriter, ForStandard As Boolean, ForHashCode As Boolean)
    MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

    'Serialize our custom properties
    Writer.WriteStartElement("SizeByWrapper")
    Writer.WriteAttributeString(SerializationAttributeValue, Me.SizeByWrapper.ToString)
    Writer.WriteEndElement()

    'Serialize our WrapperADPs
    If Me.WrapperADPs.Count > 0 Then
      Writer.WriteStartElement("WrapperADPs")
      For Each kvpWrapper As KeyValuePair(Of String, AAdvacnedDrawingParametric) In Me.WrapperADPs
        Writer.WriteStartElement("WrapperADP")
        Writer.WriteAttributeString("Key", kvpWrapper.Key)
        Writer.WriteStartElement("ADP")
        ' The serialized ADP text is inserted unchanged. It must be well-formed XML with a
        ' single root, because loading reads only FirstChild.
        Writer.WriteRaw(kvpWrapper.Value.GetSerialization(ForStandard, ForHashCode))
        'Close off our ADP element
        Writer.WriteEndElement()
        'Close off our WrapperADP element
        Writer.WriteEndElement()
      Next
      'Close off our WrapperADPs element
      Writer.WriteEndElement()
    End If

    'Write our Current Wrapper ADP Key
    Writer.WriteStartElement("TargetWrapperADPKey")
    Writer.WriteAttributeString(SerializationAttributeValue, Me.TargetWrapperADPKey)
    Writer.WriteEndElement()
  End Sub

  Public Overrides Function LoadCustomSerialization(SourceNode As System.Xml.XmlNode, FoundStandardValue As String, CheckPKUpdate As Boolean) As String
    Dim StrErrorMessage As String = ""

    Select Case SourceNode.Name
      Case "SizeByWrapper"
        ' Boolean.Parse accepts only "True" or "False" (case-insensitive), which is what
        ' Boolean.ToString writes. Any other text throws.
        Me.SizeByWrapper = Boolean.Parse(FoundStandardValue)
      Case "WrapperADPs"
        'Clear out any existing
        Me.WrapperADPs.Clear()

        For Each CurrentChildNode As XmlNode In SourceNode.ChildNodes
          Dim oAttributetoValidate As XmlAttribute = Nothing
          Dim StrWrapperADPKey As String = String.Empty
          Dim WrapperADPToValidate As AAdvacnedDrawingParametric = Nothing

          'Attempt to capture the Key Value
          oAttributetoValidate = CurrentChildNode.Attributes.Item("Key")
          If oAttributetoValidate IsNot Nothing Then StrWrapperADPKey = oAttributetoValidate.Value

          'Search for the ADP Data
          For Each WrapperADPNode As XmlNode In CurrentChildNode.ChildNodes
            Select Case WrapperADPNode.Name
              Case "ADP"
                ' Only the first child of an ADP element is read. If several ADP elements are
                ' present, the last one wins.
                WrapperADPToValidate = AAdvacnedDrawingParametric.GetADPFromSerialization(WrapperADPNode.FirstChild, CheckPKUpdate)
            End Select
          Next

          'If we didn't find a matching Key or an ADP, then don't add it
          If StrWrapperADPKey <> String.Empty AndAlso WrapperADPToValidate IsNot Nothing Then
            'Add the loaded Wrapper ADP
            Me.WrapperADPs.Add(StrWrapperADPKey, WrapperADPToValidate)
          End If
        Next

      Case "TargetWrapperADPKey"
        ' The key is stored even when no wrapper with that key has loaded. Other members check
        ' ContainsKey before using it.
        Me.TargetWrapperADPKey = FoundStandardValue
      Case Else
        ' Error messages from the base loader are accumulated and returned to the caller.
        StrErrorMessage &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
    End Select

    Return StrErrorMessage
  End Function

  Public Overrides Function GetChangedDimensionSubADP(ChangedDimension As PK.Dimension) As AAdvacnedDrawingParametric
    'Get our base result first
    Dim TargetADP As AAdvacnedDrawingParametric = MyBase.GetChangedDimensionSubADP(ChangedDimension)

    'Check our specific dimensions
    If TargetADP Is Nothing Then
      Select Case ChangedDimension.BackendName
        Case "TipToTip Width", "TipToTip Height", "TipToTip Short Side", "TipToTip Head Length", "TipToTip Radius", _
             "TipToTip Minor Radius", "TipToTip Major Radius", "TipToTip X-Axis", "TipToTip Y-Axis", "TipToTip Facing"

          ' Tip-to-tip dimensions route to the target wrapper only when the base finds no ADP.
          ' No sub-ADP is returned if TargetWrapperADPKey is not present.
          If WrapperADPs.ContainsKey(TargetWrapperADPKey) Then TargetADP = WrapperADPs.Item(TargetWrapperADPKey)
      End Select
    End If

    Return TargetADP
  End Function

End Class
