' Keeps window and windowset dimensions consistent, both for look-driven windowsets and for plain
' grid layouts. The look helpers filter ratio answers and lock the frame and call dimensions.
' Before a windowset dimension changes, they push the new value into the look model and copy it
' onto the matching base-look dimensions, using BaseLookRatioDriver to find the first base look
' with more than one window. UpdateWindowAssignedMulls rebuilds the links between each window and
' its neighbouring mulls, with garden windows linked by location instead of plain position.
' SyncWindowToWindowsetDimensions then walks the windows left to right, building a running StartX
' and the tallest height, and writes the overall frame width and height back to the windowset.
Imports SharedLibrary

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Look"

#Region "Do Not Map Lookspace Helpers"
    ''' <summary>
    ''' Hides every answer first and then shows again only those whose ID matches a ratio's
    ''' AnswerID, so the visible answers are exactly the ones named by the ratios. Ratio IDs with no
    ''' matching answer are skipped, and a null dimension makes this a no-op.
    ''' </summary>
    Private Sub LookRatioAnswerFiltering(ratioDimension As Dimension, ratios As List(Of Ratio))
        If ratioDimension Is Nothing Then Exit Sub
        ratioDimension.Answers.HideAllAnswers()
        Dim currentAnswer As Answer = Nothing
        For Each currentRatio As Ratio In ratios
            currentAnswer = ratioDimension.Answers(currentRatio.AnswerID)
            If currentAnswer IsNot Nothing Then currentAnswer.Visible = True
        Next
    End Sub

    ''' <summary>
    ''' Acts only when the look workflow is on for the parent windowset: frame width and height are
    ''' locked but stay visible, while call width and height are locked and hidden. When the
    ''' workflow is off nothing is changed, so earlier locks are not undone here, and each missing
    ''' dimension is skipped on its own.
    ''' </summary>
    Private Sub LookDimensionFiltering(sourceWindow As AWindow)
        Dim windowset = sourceWindow.ParentWindowset
        If windowset Is Nothing Then Exit Sub

        Dim currentDimension As Dimension = Nothing
        If PkLook.LookWorkflowEnabled(windowset) Then
            ' Frame
            currentDimension = sourceWindow.Dimensions("Frame Width")
            If currentDimension IsNot Nothing Then currentDimension.Locked = True
            currentDimension = sourceWindow.Dimensions("Frame Height")
            If currentDimension IsNot Nothing Then currentDimension.Locked = True
            'call
            currentDimension = sourceWindow.Dimensions("Call Width")
            If currentDimension IsNot Nothing Then
                currentDimension.Locked = True
                currentDimension.Visible = False
            End If
            currentDimension = sourceWindow.Dimensions("Call Height")
            If currentDimension IsNot Nothing Then
                currentDimension.Locked = True
                currentDimension.Visible = False
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Works in two phases. First the new dimension's value or answer is pushed into the look model
    ''' according to its backend name. Then the same change is mirrored onto the matching
    ''' per-base-look dimension of the qualifying base looks. GetBaseLookDimensions supplies, per
    ''' base look index, a map from short names such as Width Ratio to the dimension. Returns early
    ''' when the windowset has no look.
    ''' </summary>
    Private Sub LookBeforeWindowsetDimensionChangeLogic(newDimension As Dimension, oldDimension As Dimension, windowset As AWindowset)
        Dim look = windowset.Look
        If look Is Nothing Then Exit Sub

        Dim baseLookName As String = String.Empty
        Dim baseLooksWithBaseLookDimensions = PkLook.GetBaseLookDimensions(windowset)
        ' Assigning Nothing to an Integer gives 0; the value is replaced by BaseLookRatioDriver
        ' before it is read.
        Dim routeRatio As Integer = Nothing
        Select Case newDimension.BackendName
            Case "Look Width"
                look.SetWidth(newDimension.Value)
            Case "Look Height"
                look.SetHeight(newDimension.Value)
            ' Either ratio dimension sets the single look ratio from its current answer ID, so
            ' that answer must already be set when this runs.
            Case "Look Width Ratio", "Look Height Ratio"
                look.SetRatio(newDimension.CurrentAnswer.ID)
            Case "Enter By Overall Size"

                ' set the ratio
                Select Case look.LookConfiguration
                    Case LookConfigurations.Horizontal
                        baseLookName = "Look Height Ratio"
                    Case LookConfigurations.Vertical
                        baseLookName = "Look Width Ratio"
                End Select
                ' Guarded by a lookup for the ratio dimension, so a windowset without it leaves
                ' the look ratio as is; CurrentAnswer is read without a null check, so the
                ' dimension must hold an answer.
                If windowset.Dimensions(baseLookName) IsNot Nothing Then look.SetRatio(windowset.Dimensions(baseLookName).CurrentAnswer.ID)

                ' set the base look ratios
                ' if we are using look needs (enter by overall size)
                If newDimension.CurrentAnswer.BackendName.Equals("Yes") Then
                    For i As Integer = 0 To look.BaseLooks.Count - 1
                        If baseLooksWithBaseLookDimensions.ContainsKey(i) Then

                            ' pick the dimension base on the orientaiton of the look
                            baseLookName = String.Empty
                            Select Case look.BaseLooks(i).LookConfiguration
                                Case LookConfigurations.Horizontal
                                    baseLookName = "Width Ratio"
                                Case LookConfigurations.Vertical
                                    baseLookName = "Height Ratio"
                            End Select

                            ' if this base look has dimenu=sions then make sure the dimension is in there and then
                            ' pick off the ratio
                            If baseLooksWithBaseLookDimensions(i).ContainsKey(baseLookName) Then
                                If baseLooksWithBaseLookDimensions(i).ContainsKey(baseLookName) = True AndAlso baseLooksWithBaseLookDimensions(i)(baseLookName).CurrentAnswer IsNot Nothing Then
                                    look.SetBaseLookRatio(baseLooksWithBaseLookDimensions(i)(baseLookName).CurrentAnswer.ID, i)
                                End If
                            End If
                        End If
                    Next
                End If

            ' The four size cases copy the numeric value straight into the look; no answer is
            ' consulted.
            Case "Look Center Size"
                look.SetCenterSize(newDimension.Value)
            Case "Look Flanker Size"
                look.SetFlankerSize(newDimension.Value)
            Case "Look First Size"
                look.SetFirstSize(newDimension.Value)
            Case "Look Second Size"
                look.SetSecondSize(newDimension.Value)
        End Select

        'find which  base look dimension this newDimension is actually tied to. 
        baseLookName = String.Empty
        For i As Integer = 0 To look.BaseLooks.Count - 1
            If baseLooksWithBaseLookDimensions.ContainsKey(i) Then
                For Each x As String In baseLooksWithBaseLookDimensions(i).Keys
                    If baseLooksWithBaseLookDimensions(i)(x).BackendName = newDimension.BackendName Then
                        baseLookName = x
                    End If
                Next
            End If
        Next

        'at this point we know that the base and base dimension name
        routeRatio = BaseLookRatioDriver(look)
        For i As Integer = 0 To look.BaseLooks.Count - 1
            If baseLooksWithBaseLookDimensions.ContainsKey(i) Then
                If baseLooksWithBaseLookDimensions(i).ContainsKey(baseLookName) Then

                    ' now we are going to pick off the partition base look dimension based off of the 
                    ' CurrentAnswerIndex. For rations we set the ratio and then get the  current answer id. For sizes we
                    '[must set the value and then set the size.
                    If i = routeRatio OrElse look.BaseLooks(i).WindowsCount > 1 Then

                        ' The base-look dimension takes the AnsweredBy of the changed dimension
                        ' along with its value or answer.
                        Dim [dim] As Dimension = baseLooksWithBaseLookDimensions(i)(baseLookName)
                        Select Case baseLookName
                            Case "Height Ratio", "Width Ratio"
                                ' Ratios are matched by answer ID. If the base-look dimension has
                                ' no answer with the new answer's ID, neither that dimension nor
                                ' the look's base look ratio is changed.
                                If [dim] IsNot Nothing AndAlso newDimension.CurrentAnswer IsNot Nothing Then
                                    Dim newAnswer = [dim].Answers(newDimension.CurrentAnswer.ID)
                                    If newAnswer IsNot Nothing Then
                                        [dim].SetCurrentAnswerAndAnsweredBy(newAnswer, newDimension.AnsweredBy)
                                        look.SetBaseLookRatio(newDimension.CurrentAnswer.ID, i)
                                    End If
                                End If
                            ' Each size case copies the value into the base-look dimension and
                            ' then records it on the look as the specified size of the matching
                            ' RatioTypes member for base look i. No range check is made on the
                            ' value.
                            Case "Center Size"
                                If [dim] IsNot Nothing Then
                                    [dim].SetValueAndAnsweredBy(newDimension.Value, newDimension.AnsweredBy)
                                    look.SetBaseLookSpecifySize(i, RatioTypes.Center, newDimension.Value)
                                End If
                            Case "Flanker Size"
                                If [dim] IsNot Nothing Then
                                    [dim].SetValueAndAnsweredBy(newDimension.Value, newDimension.AnsweredBy)
                                    look.SetBaseLookSpecifySize(i, RatioTypes.Flanker, newDimension.Value)
                                End If
                            Case "First Size"
                                If [dim] IsNot Nothing Then
                                    [dim].SetValueAndAnsweredBy(newDimension.Value, newDimension.AnsweredBy)
                                    look.SetBaseLookSpecifySize(i, RatioTypes.First, newDimension.Value)
                                End If
                            Case "Second Size"
                                If [dim] IsNot Nothing Then
                                    [dim].SetValueAndAnsweredBy(newDimension.Value, newDimension.AnsweredBy)
                                    look.SetBaseLookSpecifySize(i, RatioTypes.Second, newDimension.Value)
                                End If
                        End Select

                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scans from index 0 and returns the index of the first base look whose WindowsCount exceeds
    ''' 1, or -1 when none does or the list is empty.
    ''' </summary>
    Private Function BaseLookRatioDriver(sourceLook As ALook(Of ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection)) As Integer
        For l As Integer = 0 To sourceLook.BaseLooks.Count - 1
            If sourceLook.BaseLooks(l).WindowsCount > 1 Then Return l
        Next
        Return -1
    End Function
#End Region

#Region "Update Window"
    ''' <summary>
    ''' The obsolete attribute has its error flag set, so any call to this method fails to compile;
    ''' the body is empty.
    ''' </summary>
    <System.Obsolete("This was never implemented in standard. This never did anything.", True)> _
    Public Sub UpdateWindowGrid(ByVal sourceWindowset As AWindowset)
        ' not implimented
    End Sub

    ''' <summary>
    ''' Rebuilds which mull sits left and right of each window and which windows each mull borders,
    ''' but only for windowsets more than one window wide. Windowsets whose parent group uses the
    ''' CurrentStandard start-Y calculation return right after logging.
    ''' </summary>
    Public Overridable Sub UpdateWindowAssignedMulls(ByVal SourceWindowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows -> UpdateWindowAssignedMulls>  Began Updating Assigned Mulls for WSID " & SourceWindowset.WSID)

        If SourceWindowset.ParentWindowGroup IsNot Nothing AndAlso SourceWindowset.ParentWindowGroup.CalculateStartYsVersion = CalculateStartYsVersions.CurrentStandard Then
            Exit Sub
        End If

        If SourceWindowset.NumberWide > 1 Then

            ' first cler the window references for these mulls, these will be reassigned
            SourceWindowset.mulls.ClearWindowReferences()
            Dim index As Integer = 0
            If SourceWindowset.ProductConfiguration = ProductConfigurations.GardenWindowBlock Then
                ' All garden window mulls are walked through sourceWindowset.Windows in the below call
                GardenWindowUpdateWindowAssignedMulls(SourceWindowset)
            Else
                For Each wwindow As AWindow In SourceWindowset.Windows
                    ' Windows are linked by position, with mull k between window k and window k+1.
                    ' Example with NumberWide 3 and mulls 0 and 1: window 0 gets right mull 0,
                    ' window 1 gets left mull 0 and right mull 1, and window 2 gets left mull 1.
                    ' The indexing therefore needs at least NumberWide - 1 mulls.
                    Select Case index
                        Case 0
                            wwindow.LeftMull = Nothing
                            wwindow.RightMull = SourceWindowset.mulls(index)
                            SourceWindowset.mulls(index).LeftWindows.Add(wwindow)
                            '---------------------------------------------------------
                        Case SourceWindowset.NumberWide - 1
                            wwindow.LeftMull = SourceWindowset.mulls(index - 1)
                            SourceWindowset.mulls(index - 1).RightWindows.Add(wwindow)
                            wwindow.RightMull = Nothing
                            '---------------------------------------------------------
                        Case Else
                            wwindow.LeftMull = SourceWindowset.mulls(index - 1)
                            SourceWindowset.mulls(index - 1).RightWindows.Add(wwindow)
                            wwindow.RightMull = SourceWindowset.mulls(index)
                            SourceWindowset.mulls(index).LeftWindows.Add(wwindow)
                    End Select
                    index += 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Links garden window parts by their location, while the window's position in Windows still
    ''' selects the vertical mull. The single horizontal mull becomes the top mull of the
    ''' transom-row windows and the bottom mull of the posts.
    ''' </summary>
    Private Sub GardenWindowUpdateWindowAssignedMulls(ByVal SourceWindowset As AWindowset)
        Dim index As Integer = 0
        Dim horizontalMullIndex = 0
        Dim verticalMullIndex As Integer = 0
        ' Counts the non-horizontal mulls that come before the first horizontal one, which gives
        ' that horizontal mull's index. Example: vertical, vertical, horizontal gives 2.
        For Each m As Mull In SourceWindowset.mulls
            If m.MullOrientation <> MullOrientations.Horizontal Then
                horizontalMullIndex += 1
            Else
                Exit For
            End If
        Next

        'when there is no horizontal mull then create one and add it to grid.
        If horizontalMullIndex > SourceWindowset.mulls.Count - 1 Then
            Dim horzMull As Mull = CType(SourceWindowset.DataAccess.GetWindowSetHMull(SourceWindowset.WSID), Mull)
            SourceWindowset.mulls.Add(horzMull)
        End If

        For Each wwindow As AWindow In SourceWindowset.Windows
            Select Case wwindow.WindowLocation
                ' Front right has only a right mull, a plain transom has only a left mull, and the
                ' transom extension and side transoms get both plus the horizontal mull above
                ' them.
                Case StandardWindowLocations.FrontRight
                    wwindow.LeftMull = Nothing
                    wwindow.RightMull = SourceWindowset.mulls(index)
                    SourceWindowset.mulls(index).LeftWindows.Add(wwindow)
                Case StandardWindowLocations.Transom
                    wwindow.LeftMull = SourceWindowset.mulls(index - 1)
                    SourceWindowset.mulls(index - 1).RightWindows.Add(wwindow)
                    wwindow.RightMull = Nothing
                Case StandardWindowLocations.TransomExtension, StandardWindowLocations.TransomRight, StandardWindowLocations.TransomLeft
                    wwindow.LeftMull = SourceWindowset.mulls(index - 1)
                    SourceWindowset.mulls(index - 1).RightWindows.Add(wwindow)
                    wwindow.RightMull = SourceWindowset.mulls(index)
                    SourceWindowset.mulls(index).LeftWindows.Add(wwindow)
                    wwindow.TopMull = SourceWindowset.mulls(horizontalMullIndex)
                    SourceWindowset.mulls(horizontalMullIndex).BottomWindows.Add(wwindow)
                ' verticalMullIndex counts the posts seen so far. The first post has no left mull,
                ' the post at position transom count minus 1 has no right mull, and the others get
                ' both.
                Case StandardWindowLocations.Post
                    If verticalMullIndex = 0 Then
                        wwindow.LeftMull = Nothing
                        wwindow.RightMull = SourceWindowset.mulls(index)
                        SourceWindowset.mulls(index).LeftWindows.Add(wwindow)
                    ElseIf verticalMullIndex = BayBowGWHelpers.GetGardenWindowTransomCount(SourceWindowset) - 1 Then
                        wwindow.LeftMull = SourceWindowset.mulls(index - 1)
                        SourceWindowset.mulls(index - 1).RightWindows.Add(wwindow)
                        wwindow.RightMull = Nothing
                    Else
                        wwindow.LeftMull = SourceWindowset.mulls(index - 1)
                        SourceWindowset.mulls(index - 1).RightWindows.Add(wwindow)
                        wwindow.RightMull = SourceWindowset.mulls(index)
                        SourceWindowset.mulls(index).LeftWindows.Add(wwindow)
                    End If
                    wwindow.BottomMull = SourceWindowset.mulls(horizontalMullIndex)
                    SourceWindowset.mulls(horizontalMullIndex).TopWindows.Add(wwindow)
                    verticalMullIndex += 1
            End Select
            index += 1
        Next
    End Sub

    ''' <summary>
    ''' Look-workflow windowsets are handed to SyncWindowToWindowsetLook. Otherwise the windows are
    ''' laid out from the windowset's StartX, with each window and its right mull advancing a
    ''' running startX while ThisHeight tracks the tallest window or shaped mull. The spans measured
    ''' this way become the overall frame width and height.
    ''' </summary>
    Public Overridable Sub SyncWindowToWindowsetDimensions(ByVal SourceWindowSet As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows -> SyncWindowToWindowsetDimensions>  Began Windowset to Window Dimension Sync for WSID " & SourceWindowSet.WSID)

        If PkLook.LookWorkflowEnabled(SourceWindowSet) Then
            SyncWindowToWindowsetLook(SourceWindowSet)

        Else
            Dim startX As Single = SourceWindowSet.StartX
            Dim StartY As Single = SourceWindowSet.StartY
            Dim overallFrameHeight As Single
            Dim overallFrameWidth As Single = SourceWindowSet.Width
            Dim ProductHeight As Single = SourceWindowSet.Height
            ' Single.MinValue guarantees that the first window's height wins the maximum test
            ' below.
            Dim ThisHeight As Single = Single.MinValue
            Dim ThisWidth As Single = Single.MinValue
            Dim widthIsChanging As Boolean = True
            Dim heightIsChanging As Boolean = True
            ' Unless the windowset grows to fit, two sums are built to compare with the windowset
            ' size. One adds the top-row window widths (all windows when there are fewer than two
            ' rows) plus their own right mulls; the other adds the heights plus the top mulls.
            If Not SourceWindowSet.GrowSize Then
                Dim sumOfWindowWidths As Single = 0
                Dim sumOfWindowHeights As Single = 0
                For Each testWindow As AWindow In SourceWindowSet.Windows
                    If SourceWindowSet.NumberHigh < 2 OrElse testWindow.GridPositions.InRowZero Then
                        sumOfWindowWidths += testWindow.Width
                        If testWindow.RightMull IsNot Nothing AndAlso SourceWindowSet.mulls.Contains(testWindow.RightMull) Then
                            sumOfWindowWidths += testWindow.RightMull.Value
                        End If
                    End If
                    Dim allowedToAddHeight As Boolean = True
                    Select Case SourceWindowSet.ProductConfiguration
                        Case ProductConfigurations.Stack, ProductConfigurations.Skywall
                            ' In stack and skywall layouts only windows with a grid column below 1
                            ' add height, so each row is counted once.
                            allowedToAddHeight = testWindow.GridPositions.HasColumnLessThan(1)
                    End Select
                    If allowedToAddHeight Then
                        sumOfWindowHeights += testWindow.Height
                        If testWindow.TopMull IsNot Nothing Then
                            ' A top mull counts when it belongs to the windowset or, if the parent
                            ' group keeps windowset mulls, to the group's mull list.
                            If SourceWindowSet.mulls.Contains(testWindow.TopMull) OrElse
                              (SourceWindowSet.ParentWindowGroup IsNot Nothing AndAlso
                              SourceWindowSet.ParentWindowGroup.WSMullsInWindowGroup AndAlso
                              SourceWindowSet.ParentWindowGroup.mulls.Contains(testWindow.TopMull)) Then
                                sumOfWindowHeights += testWindow.TopMull.Value
                            End If

                        End If
                    End If
                Next
                ' Each flag is True when the summed size equals the windowset size. Example:
                ' windows 30 and 30 with a right mull of 2 sum to 62, so with Width 62
                ' widthIsChanging is True. With GrowSize both flags stay True.
                widthIsChanging = sumOfWindowWidths = SourceWindowSet.Width
                heightIsChanging = sumOfWindowHeights = SourceWindowSet.Height
            End If

            ' Stack and skywall use the right mulls of row-zero windows and the top mulls of
            ' column-zero windows, each collected once, plus every windowset mull.
            Dim RowZeroMulls As New MullList
            Dim CornerColumnZeroMulls As New MullList
            ' contains all mulls in the windowset regardless of shape
            Dim AllmullsList As New MullList


            ' for stack|skywall
            Select Case SourceWindowSet.ProductConfiguration
                Case ProductConfigurations.Stack, ProductConfigurations.Skywall
                    AllmullsList.AddRange(SourceWindowSet.mulls)
                    For Each wWindow As AWindow In SourceWindowSet.Windows
                        If wWindow.GridPositions.InRowZero Then
                            For Each RZmull As Mull In wWindow.RightMulls
                                If Not RowZeroMulls.Contains(RZmull) Then
                                    RowZeroMulls.Add(RZmull)
                                End If
                            Next
                        End If

                        If wWindow.GridPositions.InColumnZero Then
                            For Each CCzMull As Mull In wWindow.TopMulls
                                If Not CornerColumnZeroMulls.Contains(CCzMull) Then
                                    CornerColumnZeroMulls.Add(CCzMull)
                                End If
                            Next
                        End If
                    Next
            End Select

            ' before we begin syncing, we need to mirror in the 2 x 1 for multi panels
            ' when the mirror is on, then every option is behaving like a full window opener
            If SourceWindowSet.NumberWide = 2 Then
                Dim mirrorIsOn As Boolean = False
                For Each window As AWindow In SourceWindowSet.Windows
                    mirrorIsOn = mirrorIsOn Or window.AllwaysMirror
                Next
                If mirrorIsOn Then

                    ' set all the windows to not be sticky width
                    For Each window As AWindow In SourceWindowSet.Windows
                        window.StickyWidth = False
                    Next
                End If
            End If

            ' begin the dimension syncing
            If SourceWindowSet.ProductConfiguration = ProductConfigurations.CornerUnit Then
                SyncWindowToWindowsetDimensions_CornerUnit(SourceWindowSet)
            Else

                ' walk each window and make sure the dimensions are synced
                For Each wWindow As AWindow In SourceWindowSet.Windows
                    wWindow.StartX = startX
                    wWindow.StartY = StartY
                    ' A lone window never keeps a sticky width.
                    If SourceWindowSet.Windows.Count = 1 Then wWindow.StickyWidth = False
                    Select Case SourceWindowSet.ProductConfiguration
                        Case ProductConfigurations.Stack
                            SyncWindowToWindowsetDimensions_Stack(SourceWindowSet, wWindow, widthIsChanging, heightIsChanging, RowZeroMulls,
                                                                  AllmullsList, startX, StartY, ThisWidth, ThisHeight)
                        Case ProductConfigurations.Skywall
                            SyncWindowToWindowsetDimensions_Skywall(SourceWindowSet, wWindow, widthIsChanging, RowZeroMulls,
                                                                  AllmullsList, startX, StartY, ThisHeight)
                        Case Else
                            ' Window widths are taken from the windowset only when the size is
                            ' fixed, the summed widths differ from the windowset width, and the
                            ' width is not -1. In every other case each window keeps its own
                            ' width.
                            If Not SourceWindowSet.GrowSize AndAlso Not widthIsChanging AndAlso SourceWindowSet.Width <> -1 Then
                                Dim pullInGridPostWidthFromDimensions = False
                                Dim pullInCallSizesFromWindowset As Boolean = False
                                Dim windowsetDims = DimensionWorkflowSettingsTS.GetSettings(SourceWindowSet)
                                ' For the call, frame and installation size workflows, when
                                ' windowset call sizes are not in use, the window keeps its own
                                ' width unless its width answer is custom.
                                Select Case windowsetDims.CurrentWorkFlow
                                    Case DimensionWorkflowSettingsTS.WorkflowTypes.AnswerByCallSize, DimensionWorkflowSettingsTS.WorkflowTypes.AnswerByFrameSize,
                                        DimensionWorkflowSettingsTS.WorkflowTypes.AnswerByInstallationSize
                                        ' override mcnamer if we are dimensioning the windowset call sizes
                                        If (Not QnAHelpers.UsingWindowsetCallSizes(SourceWindowSet)) Then pullInCallSizesFromWindowset = Not QnAHelpers.DimensionAnswerIsCustom(wWindow.Dimensions.FindByType(MeasurementTypes.Width))
                                End Select
                                ' Bay, bow and garden window block layouts always keep each
                                ' window's own width; other layouts take the partition width from
                                ' the windowset.
                                Dim UseMcnamer As Boolean = (SourceWindowSet.ProductConfiguration = ProductConfigurations.Bay OrElse
                                                             SourceWindowSet.ProductConfiguration = ProductConfigurations.Bow OrElse
                                                             SourceWindowSet.ProductConfiguration = ProductConfigurations.GardenWindowBlock OrElse
                                                             pullInGridPostWidthFromDimensions OrElse
                                                             pullInCallSizesFromWindowset)

                                If UseMcnamer Then
                                    startX += wWindow.Width
                                Else
                                    ' get the width from windowset
                                    Dim partitionWidth = SourceWindowSet.GetWidth(SourceWindowSet.Windows.IndexOf(wWindow))
                                    ' A non-positive partition width neither moves startX nor
                                    ' changes the window's Frame Width; a positive one is written
                                    ' as an Import answer.
                                    If partitionWidth > 0 Then
                                        startX += partitionWidth
                                        wWindow.Dimensions("Frame Width").SetValueAndAnsweredBy(partitionWidth, AnsweredBy.Import)
                                    End If
                                End If
                            Else
                                startX += wWindow.Width
                            End If

                            'original code from mcnamer: begin
                            If wWindow.Height > ThisHeight Then
                                ThisHeight = wWindow.Height
                            End If

                            ' After the loop this holds only the width of the last windowset mull
                            ' on the window's right, and that width is added to startX.
                            Dim sumOfVMullHeights As Single = 0


                            ' Right mulls missing from the windowset's own list are ignored, so
                            ' they neither move nor widen the layout.
                            For Each wMull As Mull In wWindow.RightMulls
                                ' changed here to have a shape associated with the mull 
                                If SourceWindowSet.mulls.Contains(wMull) Then
                                    wMull.StartX = startX
                                    sumOfVMullHeights = wMull.Width
                                    '-It's a shape-less mull  AND the mull's height is bigger than the THIS/sized based on this window then
                                    '-set the mull's height to the height of the window  it's aligned with   AND set the mulls start y to the one of the widnows it aligns to,
                                    If wMull.GetShape Is Nothing AndAlso Not WindowsetsShareVMulls(SourceWindowSet) Then
                                        '' set the mull originally sized when the window was sized, pulled out of move look 
                                        wMull.Height = wWindow.Height
                                        wMull.StartY = SourceWindowSet.StartY
                                    End If

                                    Dim heightToEvaluate As Single = wMull.Height
                                    If WindowsetsShareVMulls(SourceWindowSet) Then
                                        ' When vertical mulls are shared between windowsets, the
                                        ' mull may start above this windowset, so the part above
                                        ' it is subtracted. Example: a mull of height 60 at StartY
                                        ' 10 with windowset StartY 20 is evaluated as 50.
                                        Dim differenceBetweenYs = SourceWindowSet.StartY - wMull.StartY
                                        heightToEvaluate -= differenceBetweenYs
                                    End If

                                    ' Rectangles never take their height from a mull; other shapes
                                    ' let a shaped mull taller than every window so far set
                                    ' ThisHeight.
                                    Select Case SourceWindowSet.Shape
                                        Case WindowTypes.Rectangle
                                        Case Else
                                            If heightToEvaluate > ThisHeight AndAlso wMull.GetShape IsNot Nothing Then
                                                ThisHeight = heightToEvaluate
                                            End If
                                    End Select
                                End If
                            Next

                            ' Zero-width windows do not advance startX by their mull width.
                            If wWindow.Width > 0 Then startX += sumOfVMullHeights
                            'original code from mcnamer: end
                    End Select
                Next
            End If

            ' The running startX minus the windowset's own StartX gives the width spanned by all
            ' windows and mulls.
            overallFrameWidth = startX - SourceWindowSet.StartX
            overallFrameHeight = ThisHeight
            Select Case SourceWindowSet.ProductConfiguration
                Case ProductConfigurations.Stack
                    overallFrameHeight = StartY - SourceWindowSet.StartY
                Case ProductConfigurations.Skywall
                    ' Skywall gets -1, so the positive check below leaves its overall frame height
                    ' alone.
                    overallFrameHeight = -1
                Case ProductConfigurations.GardenWindowBlock
                    ' Garden window FW
                    overallFrameWidth = 0F
                    Dim sumOfTransomMullHeights As Single = 0.0
                    ' Garden window block width is the sum of the transom-row windows and their
                    ' right mulls, less the last mull seen. Example: transom windows 20, 30 and
                    ' 20, each with a right mull of 2, give 20+2+30+2+20+2-2 = 74.
                    For Each wWindow As AWindow In SourceWindowSet.Windows
                        Select Case wWindow.WindowLocation
                            Case StandardWindowLocations.TransomExtension, StandardWindowLocations.TransomRight, StandardWindowLocations.TransomLeft
                                overallFrameWidth += wWindow.Width
                                If wWindow.RightMull IsNot Nothing Then
                                    sumOfTransomMullHeights = wWindow.RightMull.Value
                                    overallFrameWidth += sumOfTransomMullHeights
                                End If
                        End Select
                    Next
                    overallFrameWidth -= sumOfTransomMullHeights

                Case ProductConfigurations.CornerUnit
                    ' Corner units take both overall sizes from CornerUnitOverallSizeValues
                    ' instead of the running totals.
                    Dim cuOFW_H As New CornerUnitOverallSizeValues
                    cuOFW_H.CalculateOverallSizeValues(SourceWindowSet)
                    overallFrameWidth = cuOFW_H.OverallFrameWidth
                    overallFrameHeight = cuOFW_H.OverallFrameHeight

            End Select

            ' Only positive results are written, each passed together with the windowset's current
            ' size.
            If overallFrameWidth > 0 Then
                UpdateWindowsetSize(SourceWindowSet, SourceWindowSet.Dimensions("Overall Frame Width"), overallFrameWidth, SourceWindowSet.Width)
            End If
            If overallFrameHeight > 0 Then
                UpdateWindowsetSize(SourceWindowSet, SourceWindowSet.Dimensions("Overall Frame Height"), overallFrameHeight, SourceWindowSet.Height)
            End If

        End If
    End Sub

#End Region


End Class
