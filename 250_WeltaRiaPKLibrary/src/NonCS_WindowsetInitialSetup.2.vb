' Builds a windowset's layout while it loads and then prepares its windows, dimensions and ADP
' objects. BeforeWindowSetApplyLayoutChanges picks one of three builders: a look-based builder, a
' door-with-transom builder, or the standard wide-by-high grid. It then runs defaulting,
' validation, mull setup and call-size filtering for the windowset, its window group and each
' window. The builders share the windowset's mulls list: they clear it, refill it in a fixed
' order, split it by orientation, and use list positions to attach mulls to windows, so the order
' in which mulls are added decides which windows they touch. The layout-question helpers turn the
' Number Wide/High questions into grid counts.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.PKLibrary.SharedLibrary

Partial Public Class NonCS_WindowsetInitialSetup
  Inherits VSAPKLibrary

#Region "Windowset Loading - Apply Layout Changes"
  ''' <summary>
  ''' Runs in a fixed order: group combo answers, look loading, one layout builder, subunits,
  ''' windowset and group defaulting, windowset ADP, mull initialisation, per-window filtering and
  ''' validation, GrowSize, and finally the ADP sync. Later steps read the windows and mulls that
  ''' the builder creates, so the builder must run first.
  ''' </summary>
  Public Overridable Sub BeforeWindowSetApplyLayoutChanges(ByVal windowset As WeltaRia.AWindowset)
    StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges>")

    ' Starts True and can only be turned off: either when a window's Call Width filter leaves no
    ' visible answers, or when windowset call sizes are in use. The final value is written to
    ' GrowSize.
    Dim allWindowsCanGrowSize As Boolean = True

    ' Handle fixed sizes for windowsets in window groups (typically sweep units) - need to auto-select linked sizes
    If windowset.ParentWindowGroup IsNot Nothing Then
      ' Just handle the case when the windowgroup only has 1 windowset
      If windowset.ParentWindowGroup.WindowSets.Count < 2 Then
        ' Applies only when the group holds fewer than two windowsets. Each unanswered combo-box
        ' dimension is given the answer that matches its current float value, marked as answered
        ' by the rule engine.
        For Each dim1 As WeltaRia.Dimension In windowset.ParentWindowGroup.Dimensions
          If dim1.QuestionType = QuestionTypes.ComboBox AndAlso dim1.CurrentAnswer Is Nothing Then
            Dim ans As WeltaRia.Answer = dim1.Answers.FindByFloatValue(dim1.Value, 0)
            dim1.SetCurrentAnswerAndAnsweredBy(ans, WeltaRia.AnsweredBy.RuleEngine)
          End If
        Next
      End If
    End If

    ' Prepare the layout here.  This includes setting the layout questions at the window level that are filtered
    ' at the windowset level.
    Dim looksQuestion As WeltaRia.Question = windowset.LayoutQuestions("Looks")
    ' A look is loaded only when the Looks question has an answer; otherwise windowset.Look keeps
    ' whatever value it already held, and that value is what gets tested below.
    If (looksQuestion IsNot Nothing AndAlso (looksQuestion.CurrentAnswer IsNot Nothing)) Then
      windowset.Look = DataAccess.LoadLook(looksQuestion.CurrentAnswer.ID)
    End If

    ' The three builders are mutually exclusive, and a look takes priority over the
    ' door-with-transom check.
    If Not (windowset.Look Is Nothing) Then
      LookApplyLayoutChanges(windowset)
    ElseIf UseEdsAdpDoorWithTransom(windowset) Then
      EDSWithTransomApplyLayoutChanges(windowset)
    Else
      SetNumberWideAndHigh(windowset)
      ' Standard path: the grid counts come from the layout questions, and the vertical mulls for
      ' that grid are fetched before any product-specific replacement.
      windowset.mulls = windowset.DataAccess.GetWindowSetVMulls(windowset.WSID, windowset.NumberWide, windowset.NumberHigh)

      Select Case windowset.ProductConfiguration

        Case WeltaRia.ProductConfigurations.GardenWindow

          Dim tempMull As WeltaRia.Mull
          ' A garden window discards the grid mulls and builds one vertical mull per column plus
          ' one per transom, followed by a single horizontal mull. For example, 3 wide with 1
          ' transom gives 4 vertical mulls and 1 horizontal mull.
          windowset.mulls.Clear()

          For i As Integer = 1 To windowset.NumberWide + BayBowGWHelpers.GetGardenWindowTransomCount(windowset)
            tempMull = windowset.DataAccess.GetWindowSetVMull(windowset.WSID)
            windowset.mulls.Add(tempMull)
          Next

          tempMull = windowset.DataAccess.GetWindowSetHMull(windowset.WSID)
          windowset.mulls.Add(tempMull)

        Case WeltaRia.ProductConfigurations.StackedWindow
          ApplyStackConfigurationMulls(windowset)

        Case ProductConfigurations.Skywall
          SkywallUnit.ApplyMulls(windowset)

      End Select

      ' Windows are placed only on this standard path; the other two builders add their own
      ' windows.
      AddWindowsToGrid(windowset)
    End If

    ' Subunits are created only after the windows exist, because the detailed log message below
    ' describes the loaded template.
    CreateInitialSubUnits(windowset)
    StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges>  Windows Loaded Successfully for WSID " & windowset.WSID, StatusReportingHelpers.GenerateDetailedWindowsetTemplateInformation(windowset))

    WindowsetDimensionDefaulting(windowset)

    ' Group-level work runs only when the windowset belongs to a group that holds at least one
    ' windowset.
    If windowset.ParentWindowGroup Is Nothing = False AndAlso windowset.ParentWindowGroup.WindowSets.Count > 0 Then
      ' Remove the windowgroup ADP in cases where originally we thought there would only be 1 windowset
      If windowset.ParentWindowGroup.ADP Is Nothing = False AndAlso windowset.ParentWindowGroup.WindowSets.Count = 1 Then
        ' Both ends of the link are cleared, on the group side and on the ADP side. Leaving
        ' group.ADP as Nothing lets the initialisation below build a new group ADP.
        Dim winGroupADP As AAdvacnedDrawingParametric = windowset.ParentWindowGroup.ADP
        winGroupADP.AssignedWindowGroup = Nothing
        windowset.ParentWindowGroup.ADP = Nothing
      End If

      CreateInitialSubUnits(windowset.ParentWindowGroup)

      If windowset.ParentWindowGroup.WindowSets.Count = 1 Then
        ' Group dimension defaulting runs only when this windowset is the group's only member.
        WindowGroupDimensionDefaulting(windowset.ParentWindowGroup)
      End If

      'Initialize the window-group ADP (only if it has not been initialized before)
      If windowset.ParentWindowGroup.ADP Is Nothing Then
        InitializeWindowGroupAdp(windowset.ParentWindowGroup)
      End If
    End If

    'Initialize ADP on Windowset Level 
    Dim wsADP As AAdvacnedDrawingParametric = InitializeWindowsetAdp(windowset)
    ' The windowset ADP is created before dimensions are validated; the returned object is kept
    ' for the sync at the end.
    SharedLibrary.QnAHelpers.ValidateAllDimensions(windowset)

    For Each currentMull As WeltaRia.Mull In windowset.mulls
      ' Each mull is passed to library routine 210 together with its group, which may be Nothing,
      ' and its windowset.
      LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "InitializeMull", currentMull, windowset.ParentWindowGroup, windowset)
    Next
    ' Computed once for the whole windowset; when True, call-size filtering is skipped for every
    ' window.
    Dim edsADP As Boolean = UseEdsAdp(windowset)

    'calls dimension value defaulting 
    For Each win As WeltaRia.AWindow In windowset.Windows
      ' Filtering stops for all later windows once any window loses every visible Call Width
      ' answer. A window also needs both Call Width and Call Height dimensions before it is
      ' filtered.
      If allWindowsCanGrowSize AndAlso Not edsADP AndAlso
         SharedLibrary.QnAHelpers.DimensionExists(win, "Call Width") AndAlso SharedLibrary.QnAHelpers.DimensionExists(win, "Call Height") Then
        SharedLibrary.RunPKLibraryRoutine(win.LibraryObject, 215, "WindowDimensionLogic", "CallSizeFiltering", windowset, win)
        If SharedLibrary.QnAHelpers.DimensionExists(win, "Call Width") AndAlso win.Dimensions("Call Width").Answers.VisibleAnswerCount <= 0 Then
          allWindowsCanGrowSize = False
        End If
      End If


      'call window dimension and question filtering 
      WindowDimensionDefaulting(win, True)
      WindowQuestionDefaulting(win, True)

      SharedLibrary.QnAHelpers.ValidateAllDimensions(win, True)
      SharedLibrary.QnAHelpers.ValidateAllQuestions(win, True)

      InitializeWindowAdp(win)
    Next
    ' If GrowSize is based on a filter at the windowset level, we still want to check that condition first above to avoid
    ' running needless filters on the window level.
    SharedLibrary.RunPKLibraryRoutine(windowset.LibraryObject, 215, "WindowDimensionLogic", "CallSizeFilteringWindowset", windowset)
    ' Windowset-level call sizes switch growth off no matter what the per-window checks found.
    If SharedLibrary.QnAHelpers.UsingWindowsetCallSizes(windowset) Then
      allWindowsCanGrowSize = False
    End If

    ' GrowSize ends up True only when no window lost its Call Width answers, no windowset call
    ' sizes apply, and the EDS ADP check did not block filtering.
    If (windowset.GrowSize <> allWindowsCanGrowSize) Then
      windowset.GrowSize = allWindowsCanGrowSize
    End If

    ' The ADP pulls values from the objects assigned to it and recalculates only when syncing is
    ' enabled and it reports that it is valid to recalculate.
    If wsADP IsNot Nothing AndAlso wsADP.SyncingEnabled Then
      wsADP.SyncFromAssigned()
      If wsADP.IsValidToRecalculate Then
        wsADP.Recalculate()
      End If
    End If

  End Sub

#Region "Look Windowset Load"
  ''' <summary>
  ''' Builds mulls and windows from a look, where each base look describes one row.
  ''' </summary>
  Private Sub LookApplyLayoutChanges(ByVal sourceWindowset As WeltaRia.AWindowset)
    Dim Look As ALook(Of ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection) = sourceWindowset.Look
    If Look Is Nothing Then Exit Sub

    Dim look1 As PkLook = TryCast(Look, PkLook)
    ' Validation throws on the first error before the mulls are cleared, so a rejected look leaves
    ' the existing mulls in place.
    ValidateLookWindowsetBuildError(look1, sourceWindowset)

    'Clear all mulls on the sourceWindowset and recreate them below from the look definiton
    sourceWindowset.mulls.Clear()

    'Assume the wid for the first window is the next wid after the window that used the chord for this template and channel
    Dim nextWid As Integer = GetMappedWID(sourceWindowset)
    Select Case Look.LookConfiguration
      ' Row layout: NumberHigh is the number of base looks, and NumberWide is only ever raised to
      ' the widest row, never lowered.
      Case LookConfigurations.RowConfiguration
        sourceWindowset.NumberHigh = Look.BaseLooks.Count
        Dim baseLookIndex As Integer = 0
        For Each rowBaseLook As BaseLook In Look.BaseLooks
          If rowBaseLook.WindowsCount > sourceWindowset.NumberWide Then
            sourceWindowset.NumberWide = rowBaseLook.WindowsCount
          End If
          baseLookIndex += 1
          ' Mulls are added row by row: each row's vertical mulls first, then one horizontal mull
          ' after every row except the last. For rows of 3 and 1 windows the order is the 3-wide
          ' verticals, one horizontal mull, then the 1-wide verticals.
          sourceWindowset.mulls.AddRange(sourceWindowset.DataAccess.GetWindowSetVMulls(sourceWindowset.WSID, rowBaseLook.WindowsCount, 1))

          'Add horizontal mulls to connect baselooks across rows.  That is, for a window group, do not
          'add horizontal mulls at the end of the windowset (unit).
          If baseLookIndex < Look.BaseLooks.Count Then
            sourceWindowset.mulls.Add(sourceWindowset.DataAccess.GetWindowSetHMull(sourceWindowset.WSID))
          End If
        Next

        'Get lists of the horizontal and vertical mulls on the windowset
        Dim horizontalMulls As MullList = sourceWindowset.mulls.FilterByOrientation(MullOrientations.Horizontal)
        ' Horizontal mull k is treated as the mull between rows k and k+1. Vertical mulls are
        ' addressed by a running index across rows.
        Dim verticalMulls As MullList = sourceWindowset.mulls.FilterByOrientation(MullOrientations.Vertical)

        'Get the window series forecast information for the windows on the current sourceWindowset
        Dim windowSeriesForecastInformation As ForecastedWindowSeriesInformation(,) = GetAllWindowSeriesForecasts(sourceWindowset)
        ' The forecast arrays are indexed [row, column] and are read with the same indices that
        ' place each window.
        Dim windowProductTypeForecastInformation As ProductTypes(,) = GetAllWindowProductTypeForecasts(sourceWindowset)
        Dim windowShapeForecastInformation As ForecastedWindowShapeInformation(,) = GetAllWindowShapeForecasts(sourceWindowset)

        ' Shifts the vertical mull index back by NumberWide - 1 for every single-window row in a
        ' multi-row look.
        Dim mullOffset As Integer = 0

        'loop through each baselook on the look
        Dim rowIndex As Integer = 0
        Dim columnIndex As Integer = 0
        Dim window As AWindow = Nothing
        Dim baseLookRow As Integer = 0

        Dim gridPositionsForRow As New List(Of GridPosition)
        Dim mullIndex As Integer = 0

        While rowIndex < Look.BaseLooks.Count
          ' A row with one window spans the full grid width: that window gets positions (row, 0)
          ' through (row, NumberWide - 1) and uses the column-0 forecasts.
          If Look.BaseLooks(rowIndex).WindowsCount = 1 Then
            gridPositionsForRow = New List(Of GridPosition)

            For j As Integer = 0 To sourceWindowset.NumberWide - 1
              Dim position As GridPosition = New GridPosition(rowIndex, j)
              gridPositionsForRow.Add(position)
            Next

            window = AddWindowToGrid(sourceWindowset, gridPositionsForRow.ToArray, nextWid, windowSeriesForecastInformation(rowIndex, 0), windowProductTypeForecastInformation(rowIndex, 0), windowShapeForecastInformation(rowIndex, 0), sourceWindowset.ProductConfiguration)

            ' The mull below is horizontal index rowIndex and the mull above is rowIndex - 1, and
            ' out-of-range indices stay Nothing. With 3 rows there are 2 horizontal mulls: row 0
            ' gets only H0 below, and row 2 gets only H1 above.
            If (Look.BaseLooks.Count > 1) Then
              Dim horizontalMullBelow As Mull = Nothing
              Dim horizontalMullAbove As Mull = Nothing

              baseLookRow = rowIndex
              mullIndex = baseLookRow - 1

              If baseLookRow >= 0 And baseLookRow < horizontalMulls.Count Then horizontalMullBelow = horizontalMulls.Item(baseLookRow)
              If mullIndex >= 0 And mullIndex < horizontalMulls.Count Then horizontalMullAbove = horizontalMulls.Item(mullIndex)

              AssignMullsToWindow(window, horizontalMullBelow, horizontalMullAbove)
              mullOffset = mullOffset - (sourceWindowset.NumberWide - 1)
            End If
          Else
            For j As Integer = 0 To Look.BaseLooks.Item(rowIndex).WindowsCount - 1
              window = AddWindowToGrid(sourceWindowset, New GridPosition() {New GridPosition(rowIndex, j)}, nextWid, windowSeriesForecastInformation(rowIndex, j), windowProductTypeForecastInformation(rowIndex, j), windowShapeForecastInformation(rowIndex, j), sourceWindowset.ProductConfiguration)

              If Not window Is Nothing Then
                Dim verticalMullRight As Mull = Nothing
                Dim verticalMullLeft As Mull = Nothing

                ' Example with rows of [1, 3] and NumberWide 3: row 0 sets mullOffset to -2. In
                ' row 1, j = 0 gives 2*1+0-2 = 0 (right mull V0), j = 1 gives 1 (right V1, left
                ' V0), and j = 2 gives 2 (left V1 only).
                columnIndex = ((Look.BaseLooks.Item(rowIndex).WindowsCount - 1) * rowIndex) + j + mullOffset
                If columnIndex >= 0 And columnIndex < verticalMulls.Count Then
                  ' The last window in a row gets no right mull.
                  If j < Look.BaseLooks.Item(rowIndex).WindowsCount - 1 Then
                    verticalMullRight = verticalMulls.Item(columnIndex)
                  End If
                End If

                ' Vertical mull to left
                mullIndex = columnIndex - 1
                If mullIndex >= 0 And mullIndex < verticalMulls.Count Then
                  ' The first window in a row gets no left mull.
                  If j > 0 Then
                    verticalMullLeft = verticalMulls.Item(mullIndex)
                  End If
                End If


                ' The vertical pair is passed as (right, left), and the horizontal pair below as
                ' (below, above).
                AssignMullsToWindow(window, verticalMullRight, verticalMullLeft)

                If (Look.BaseLooks.Count > 1) Then
                  Dim horizontalMullBelow As Mull = Nothing
                  Dim horizontalMullAbove As Mull = Nothing

                  baseLookRow = rowIndex
                  mullIndex = baseLookRow - 1

                  If baseLookRow >= 0 And baseLookRow < horizontalMulls.Count Then horizontalMullBelow = horizontalMulls.Item(baseLookRow)
                  If mullIndex >= 0 And mullIndex < horizontalMulls.Count Then horizontalMullAbove = horizontalMulls.Item(mullIndex)

                  AssignMullsToWindow(window, horizontalMullBelow, horizontalMullAbove)
                End If
              End If
            Next
          End If
          rowIndex = rowIndex + 1
        End While
      Case LookConfigurations.ColumnConfiguration
        ' Only row configurations are built; a column look always stops the load with an error.
        Throw GenerateStandardPKError("Look column configurations are not implemented.")
    End Select
  End Sub

  ''' <summary>
  ''' Only the first validation error is reported. A shape error includes the windowset's shape name
  ''' in its message.
  ''' </summary>
  Private Sub ValidateLookWindowsetBuildError(ByVal look As PkLook, ByVal sourceWindowset As WeltaRia.AWindowset)
    Dim wsBuildError As LookWindowsetBuildError = ValidateLookWindowsetBuild(look, sourceWindowset).FirstOrDefault()
    If wsBuildError IsNot Nothing Then
      Dim errorMessage As String = Nothing
      If wsBuildError.Equals(LookWindowsetBuildError.ShapeNotSupported) Then
        errorMessage = wsBuildError.ErrorMessage(sourceWindowset.Shape.ToString())
      Else
        errorMessage = wsBuildError.ErrorMessage()
      End If
      Throw SharedLibrary.GenerateStandardPKError(errorMessage)
    End If
  End Sub

  ''' <summary>
  ''' Returns every build error it finds, and an empty list means the look can be built. Rectangles
  ''' never produce errors, and shapes other than half-round and rectangle always get
  ''' ShapeNotSupported.
  ''' </summary>
  Protected Overridable Function ValidateLookWindowsetBuild(ByVal look As PkLook, ByVal sourceWindowset As WeltaRia.AWindowset) As IList(Of LookWindowsetBuildError)
    Dim result As New List(Of LookWindowsetBuildError)

    Select Case sourceWindowset.Shape
      Case WindowTypes.HalfRound
        Dim ratioDimensionExists As Boolean = False
        Dim ratioDimension As Dimension = sourceWindowset.Dimensions("Look Height Ratio")
        If ratioDimension IsNot Nothing Then
          ' The half-round ratio check passes only if the Look Height Ratio dimension has an
          ' answer whose ID matches one of the look's possible ratios.
          For Each possibleRatio As Ratio In look.PossibleRatios.Where(Function(r) ratioDimension.Answers(r.AnswerID) IsNot Nothing)
            If ratioDimension.Answers(possibleRatio.AnswerID) IsNot Nothing Then
              ratioDimensionExists = True
              Exit For
            End If
          Next
        End If

        If Not ratioDimensionExists Then result.Add(LookWindowsetBuildError.HalfRoundTopRatio)

        ' A half-round look needs at least two rows, with a single window in the last row. Rows of
        ' [3, 1] pass, while [3] or [1, 3] fail.
        If look.BaseLooks.Count <= 1 OrElse look.BaseLooks.Last.WindowsCount <> 1 Then
          result.Add(LookWindowsetBuildError.HalfRoundAboveSpringlineLookLayout)
        End If

      Case WindowTypes.Rectangle
        'No errors for rectangles.
      Case Else
        result.Add(LookWindowsetBuildError.ShapeNotSupported) 'We don't support this shape yet.
    End Select

    Return result
  End Function

  ''' <summary>
  ''' Builds a two-row grid: the door row with edsAdpWide windows and a transom row above the split
  ''' with transomNumberWide windows. Mulls are added in the order: door verticals, one horizontal,
  ''' transom verticals.
  ''' </summary>
  Private Sub EDSWithTransomApplyLayoutChanges(ByVal sourceWindowset As AWindowset)
    sourceWindowset.mulls.Clear()

    'Assume the wid for the first window is the next wid after the window that used the chord for this template and channel
    Dim nextWid As Integer = GetMappedWID(sourceWindowset)

    SetNumberWideAndHigh(sourceWindowset)
    ' The door width is captured before NumberHigh and NumberWide are overwritten below.
    Dim edsAdpWide As Integer = sourceWindowset.NumberWide

    'EDS ADP - transom will always be 2 high
    sourceWindowset.NumberHigh = 2

    'transom NumberWide comes from a layout question
    Dim transomNumberWide As Integer = GetEdsTransomNumberWide(sourceWindowset)
    ' Example: a door 2 wide with a transom 3 wide gives NumberWide 3, so the door's last window
    ' also covers column 2.
    sourceWindowset.NumberWide = Math.Max(edsAdpWide, transomNumberWide)

    'Add the first set of vmulls for the EDS ADP and 1 hmull to separate the rails
    sourceWindowset.mulls.AddRange(sourceWindowset.DataAccess.GetWindowSetVMulls(sourceWindowset.WSID, edsAdpWide, 1))

    'hmull separating the rails
    sourceWindowset.mulls.Add(sourceWindowset.DataAccess.GetWindowSetHMull(sourceWindowset.WSID))

    'Add the second set of vmulls for the number of wide on the transom
    sourceWindowset.mulls.AddRange(sourceWindowset.DataAccess.GetWindowSetVMulls(sourceWindowset.WSID, transomNumberWide, 1))

    'Get lists of the horizontal and vertical mulls on the window
    Dim horizontalMulls As MullList = sourceWindowset.mulls.FilterByOrientation(MullOrientations.Horizontal)
    Dim verticalMulls As MullList = sourceWindowset.mulls.FilterByOrientation(MullOrientations.Vertical)

    'Get the window series forecast information for the windows on the current sourceWindowset
    Dim windowSeriesForecastInformation As ForecastedWindowSeriesInformation(,) = GetAllWindowSeriesForecasts(sourceWindowset)
    Dim windowProductTypeForecastInformation As ProductTypes(,) = GetAllWindowProductTypeForecasts(sourceWindowset)
    Dim windowShapeForecastInformation As ForecastedWindowShapeInformation(,) = GetAllWindowShapeForecasts(sourceWindowset)

    'Add all windows for the EDS portion of the ADP
    Dim window As AWindow = Nothing
    For i As Integer = 0 To edsAdpWide - 1
      Dim gridPositions As GridPosition() = GetGridPositions(0, i, edsAdpWide, sourceWindowset.NumberWide)

      ' Door windows use the windowset's product configuration, while transom windows are always
      ' created as SlidingSunflower.
      window = AddWindowToGrid(sourceWindowset, gridPositions, nextWid, windowSeriesForecastInformation(0, i), windowProductTypeForecastInformation(0, i), windowShapeForecastInformation(0, i), sourceWindowset.ProductConfiguration)
      If window IsNot Nothing Then
        Dim verticalMullRight As Mull = Nothing
        Dim verticalMullLeft As Mull = Nothing

        If i < edsAdpWide - 1 Then
          verticalMullRight = verticalMulls(i)
        End If
        If i > 0 Then
          verticalMullLeft = verticalMulls(i - 1)
        End If

        AssignMullsToWindow(window, verticalMullRight, verticalMullLeft)
        ' Door windows receive horizontal mull 0 in the first slot; transom windows below receive
        ' it in the second slot, so the one mull separates the two rows.
        AssignMullsToWindow(window, horizontalMulls(0), Nothing)
      End If
    Next

    'Add the windows for the transom
    For i As Integer = 0 To transomNumberWide - 1
      Dim gridPositions As GridPosition() = GetGridPositions(1, i, transomNumberWide, sourceWindowset.NumberWide)

      window = AddWindowToGrid(sourceWindowset, gridPositions, nextWid, windowSeriesForecastInformation(1, i), windowProductTypeForecastInformation(1, i), windowShapeForecastInformation(1, i), ProductConfigurations.SlidingSunflower)
      If window IsNot Nothing Then
        ' Transom vertical mulls are read starting at edsAdpWide - 1, which treats the first
        ' edsAdpWide - 1 vertical entries as the door row's. With a door 3 wide, transom window 0
        ' gets V2 on its right.
        Dim verticalMullRightOffset As Integer = edsAdpWide - 1
        Dim verticalMullRight As Mull = Nothing
        Dim verticalMullLeft As Mull = Nothing

        If i < transomNumberWide - 1 Then
          verticalMullRight = verticalMulls(i + verticalMullRightOffset)
        End If
        If i > 0 Then
          verticalMullLeft = verticalMulls(i - 1 + verticalMullRightOffset)
        End If

        AssignMullsToWindow(window, verticalMullRight, verticalMullLeft)
        AssignMullsToWindow(window, Nothing, horizontalMulls(0))
      End If
    Next

  End Sub

  ''' <summary>
  ''' Defaults to 1. Check-box and radio questions are rejected, and other question types keep the
  ''' default. Combo and list answers are used only when positive, with CInt rounding the float
  ''' value, and a value above 1 is allowed only for rectangles.
  ''' </summary>
  Private Function GetEdsTransomNumberWide(ByVal windowset As AWindowset) As Integer
    Dim numberWide As Integer = 1

    Dim numberWideQuestion As Question = windowset.LayoutQuestions(CStr(Nothing))
    If (numberWideQuestion IsNot Nothing) Then
      Select Case numberWideQuestion.QuestionType
        Case QuestionTypes.CheckBox, QuestionTypes.RadioButton
          Throw SharedLibrary.GenerateStandardPKError(" must be a numeric question type.")
        Case QuestionTypes.ComboBox, QuestionTypes.ListBox
          If numberWideQuestion.CurrentFloatValue > 0 Then
            numberWide = CInt(numberWideQuestion.CurrentFloatValue)
          End If

          If numberWide > 1 AndAlso windowset.Shape <> WindowTypes.Rectangle Then
            Throw GenerateStandardPKError(" greater than 1 is only supported for the rectangle shape.")
          End If
      End Select
    End If

    Return numberWide
  End Function

  ''' <summary>
  ''' Lets the last window in a narrower row absorb the spare columns. Example: row 1, index 1, row
  ''' width 2, overall width 4 gives extra = 2 and a 3-element array (VB bounds are inclusive)
  ''' holding (1,1), (1,2) and (1,3).
  ''' </summary>
  Private Function GetGridPositions(ByVal row As Integer, ByVal indexWithinRow As Integer, ByVal rowNumberWide As Integer, ByVal overallNumberWide As Integer) As GridPosition()
    Dim extraNumberWide As Integer = overallNumberWide - rowNumberWide
    Dim isLastInRow As Boolean = (indexWithinRow = rowNumberWide - 1)
    Dim result As GridPosition()

    If (extraNumberWide > 0 AndAlso isLastInRow) Then
      result = New GridPosition(extraNumberWide) {}
      For i As Integer = 0 To extraNumberWide Step 1
        result(i) = New GridPosition(row, indexWithinRow + i)
      Next
      Return result
    End If

    Return New GridPosition() {New GridPosition(row, indexWithinRow)}
  End Function

  ''' <summary>
  ''' True only for a template combination that uses the EDS ADP as a door and whose transom
  ''' question is answered with the back-end name Yes. An unanswered or missing question gives
  ''' False.
  ''' </summary>
  Private Function UseEdsAdpDoorWithTransom(ByVal windowset As AWindowset) As Boolean
    Dim templateCombo As WindowTemplateCombo = New WindowTemplateCombo(windowset.SeriesID, windowset.ProductType, windowset.Shape, windowset.BaseProductType, windowset.ProductConfiguration)
    If Not UseEdsAdpAsDoor(templateCombo) Then
      Return False
    End If

    'Windowset is an EDS Door
    Dim transomQuestion As Question = windowset.LayoutQuestions(CStr(Nothing))
    If transomQuestion Is Nothing OrElse transomQuestion.CurrentAnswer Is Nothing Then
      Return False
    End If

    Return (transomQuestion.CurrentAnswerBackendName = "Yes")
  End Function

#End Region

#Region "Shared Windowset Loading Methods"
  ''' <summary>
  ''' Resolution order: both the regular and the custom question, then the regular question alone,
  ''' then the custom question alone, then fallbacks. When both exist, the regular answer's value is
  ''' copied into the custom question unless that answer is Custom (case-insensitive), and the
  ''' custom value is returned.
  ''' </summary>
  Private Function GetWideHighFromLayoutQuestion(ByVal sourceWindowset As WeltaRia.AWindowset, ByVal type As StandardLayoutQuestionTypes) As Integer
    Dim questionBackEndName As String = String.Empty
    Dim customQuestionBackEndName As String = String.Empty

    Select Case type
      Case StandardLayoutQuestionTypes.Wide
        questionBackEndName = "Number Wide"
        customQuestionBackEndName = "Custom Number Wide"
      Case StandardLayoutQuestionTypes.High
        questionBackEndName = "Number High"
        customQuestionBackEndName = "Custom Number High"
    End Select

    Dim numWideHighQuestion As WeltaRia.Question = sourceWindowset.LayoutQuestions(questionBackEndName)
    Dim customNumWideHighQuestion As WeltaRia.Question = sourceWindowset.LayoutQuestions(customQuestionBackEndName)
    Dim numberWideHigh As Integer = 1

    'Setting current float value of custom number wide question.
    If numWideHighQuestion IsNot Nothing And customNumWideHighQuestion IsNot Nothing Then
      If numWideHighQuestion.CurrentAnswer IsNot Nothing AndAlso Not "Custom".Equals(numWideHighQuestion.CurrentAnswerBackendName, StringComparison.CurrentCultureIgnoreCase) Then
        customNumWideHighQuestion.SetCurrentFloatValueAndAnsweredBy(numWideHighQuestion.CurrentAnswer.FloatValue, WeltaRia.AnsweredBy.RuleEngine)
      End If
      numberWideHigh = Convert.ToInt32(customNumWideHighQuestion.CurrentFloatValue)

    ElseIf numWideHighQuestion IsNot Nothing Then

      If (numWideHighQuestion.CurrentAnswer IsNot Nothing) Then
        numberWideHigh = Convert.ToInt32(numWideHighQuestion.CurrentAnswer.FloatValue)
      End If

      'If window width or height is hidden, set width or height of the window
      If (numberWideHigh < 0) Then
        Dim lowestVisibleValueForQuestion As Integer = Integer.MaxValue
        If (numWideHighQuestion.Answers.VisibleAnswerCount > 0) Then
          Dim visibleAnswers As ANSWERArray = numWideHighQuestion.Answers.GetVisibleAnswers()
          For Each ans As ANSWER In visibleAnswers
            If ((ans.FloatValue > 0) AndAlso (ans.FloatValue < lowestVisibleValueForQuestion)) Then
              lowestVisibleValueForQuestion = Convert.ToInt32(ans.FloatValue)
            End If
          Next
        End If
        If (lowestVisibleValueForQuestion < Integer.MaxValue) Then
          numberWideHigh = lowestVisibleValueForQuestion
        Else
          numberWideHigh = 1
        End If
      End If

    ElseIf customNumWideHighQuestion IsNot Nothing Then
      numberWideHigh = Convert.ToInt32(customNumWideHighQuestion.CurrentFloatValue)

    Else
      ' With neither question present, a high count defaults to 2 for Skywall and 1 otherwise,
      ' while a wide count throws.
      If type = StandardLayoutQuestionTypes.High AndAlso sourceWindowset.ProductConfiguration = ProductConfigurations.Skywall Then
        'Speciality product guess at single high configurations
        numberWideHigh = 2
      ElseIf type = StandardLayoutQuestionTypes.High Then
        'Assume one high for vertical only configurations
        numberWideHigh = 1
      Else
        Throw SharedLibrary.GenerateStandardPKError("There is no " & questionBackEndName & " or " & customQuestionBackEndName & " question available on WSID" & sourceWindowset.WSID.ToString & _
                                                    ".  Every windowset must have one of these questions available.")
      End If
    End If

    Return numberWideHigh
  End Function

  ''' <summary>
  ''' Resets both ByRef side counts to 0, then returns their sum. It throws unless both side
  ''' questions and the Number Wide question exist. Sides of 2 and 3 select the Number Wide answer
  ''' whose value is 5; if none matches, Custom Number Wide, when present, is set to 5.
  ''' </summary>
  Private Function GetWideFromCornerUnitLayoutQuestion(ByVal windowset As AWindowset, ByRef side1NumberWide As Integer, ByRef side2NumberWide As Integer) As Integer
    Dim numWideQuestion As Question = windowset.LayoutQuestions("Number Wide")
    Dim customNumWideQuestion As Question = windowset.LayoutQuestions("Custom Number Wide")
    Dim side1NumWideQuestion As Question = windowset.LayoutQuestions("Side 1 Number Wide")
    Dim side2NumWideQuestion As Question = windowset.LayoutQuestions("Side 2 Number Wide")
    Dim numberWide As Integer = 1

    side1NumberWide = 0
    side2NumberWide = 0

    If side1NumWideQuestion IsNot Nothing AndAlso side2NumWideQuestion IsNot Nothing Then
      Dim answerMatched As Boolean = False
      side1NumberWide = Convert.ToInt32(side1NumWideQuestion.CurrentFloatValue)
      side2NumberWide = Convert.ToInt32(side2NumWideQuestion.CurrentFloatValue)
      numberWide = side1NumberWide + side2NumberWide

      If numWideQuestion IsNot Nothing Then
        For Each ans As WeltaRia.Answer In numWideQuestion.Answers
          If ans.FloatValue = numberWide Then
            numWideQuestion.SetCurrentAnswerAndAnsweredBy(ans, AnsweredBy.RuleEngine)
            answerMatched = True
            Exit For
          End If
        Next
        If answerMatched = False Then
          If customNumWideQuestion IsNot Nothing Then
            customNumWideQuestion.SetCurrentFloatValueAndAnsweredBy(CSng(numberWide), AnsweredBy.RuleEngine)
          End If
        End If
      Else
        Throw SharedLibrary.GenerateStandardPKError("There is no Number Wide or Custom Number Wide question available on WSID" & windowset.WSID.ToString & _
                                                      ".  Every windowset must have one of these questions available.")
      End If
    Else
      Throw SharedLibrary.GenerateStandardPKError("There is no Side 1 Number Wide or Side 2 Number Wide question available on WSID" & windowset.WSID.ToString & _
                                                  ".  Every " & windowset.ProductConfiguration.ToString & " windowset must have one of these questions available.")
    End If

    Return numberWide
  End Function
#End Region

#End Region

End Class
