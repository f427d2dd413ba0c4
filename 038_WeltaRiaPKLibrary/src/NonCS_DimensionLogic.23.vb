Imports ZALDETIA.BOMBase
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Components
Imports ZALDETIA.PartsList
Imports WeltaRia
Imports WeltaRia.DefaultBehaviors
Imports WeltaRia.Plugin
Imports WeltaRia.PopupMenu.MenuItemTypes

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Call Sizes"

    ''' <summary>
    ''' Checks if the ExtraDimensionCallSizeAnswers table has Call Width or Call Height answers for the window short description restricted to a specific measurement type
    ''' Sets the  CallSizeMeasurementKind to TEW (5) or TOW (6) for Call Width or Call Height
    ''' </summary>
    ''' <param name="Window"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetCallSizeMeasurementKind(ByRef Window As AWindow)
        'this could cause a performance issue, or maybe not
        If Window.DataAccess.HasWindowExtraDimensionCallSizeAnswers(Window.ShortDescription, MeasurementTypes.TEW) Then
            ' The kind is set only when the catalog has answers limited to that type. Otherwise it
            ' keeps its current value.
            Window.Dimensions("Call Width").CallSizeMeasurementKind = MeasurementTypes.TEW
        End If

        If Window.DataAccess.HasWindowExtraDimensionCallSizeAnswers(Window.ShortDescription, MeasurementTypes.TOW) Then
            Window.Dimensions("Call Height").CallSizeMeasurementKind = MeasurementTypes.TOW
        End If

    End Sub

    Public Overridable Sub SyncFrameSizeToExtraDimensionCallSize(ByRef Window As AWindow)
        If Window Is Nothing Then
            Return
        End If

        ' Frame sizes live on the parent windowset, so a window without one is skipped.
        Dim oWindowset As AWindowset = Window.ParentWindowset
        If oWindowset Is Nothing Then
            Return
        End If

        Dim oWidthDimension As Dimension = Window.Dimensions("Call Width")
        If oWidthDimension IsNot Nothing AndAlso oWidthDimension.CurrentAnswer IsNot Nothing AndAlso oWidthDimension.CallSizeMeasurementKind = MeasurementTypes.TEW Then
            Dim oWidth As Dimension = oWindowset.Dimensions("Overall Frame Width")
            If oWidth IsNot Nothing Then
                For Each oRow As DimensionAnswerTargetValue In GetWindowExtraDimensionCallSizeAnswers(Window, MeasurementTypes.TEW)
                    If oRow.AnswerID = oWidthDimension.CurrentAnswer.ID Then
                        ' Only the first row for the current answer is used. The frame is left
                        ' unchanged when it already equals the target or when the target is not
                        ' positive.
                        If oWidth.Value = oRow.TargetValue OrElse Not (oRow.TargetValue > 0) Then Exit For
                        ' Recorded as a user change through the windowset, not by setting the
                        ' value directly.
                        oWindowset.TrackDimensionChange(oWidth, oRow.TargetValue, AnsweredBy.User)
                        Exit For
                    End If
                Next
            End If
        End If

        Dim oHeightDimension As Dimension = Window.Dimensions("Call Height")
        If oHeightDimension IsNot Nothing AndAlso oHeightDimension.CurrentAnswer IsNot Nothing AndAlso oHeightDimension.CallSizeMeasurementKind = MeasurementTypes.TOW Then
            For Each oRow As DimensionAnswerTargetValue In GetWindowExtraDimensionCallSizeAnswers(Window, MeasurementTypes.TOW)
                If oRow.AnswerID = oHeightDimension.CurrentAnswer.ID Then
                    Dim oHeight As Dimension = oWindowset.Dimensions("Overall Frame Height")
                    ' The frame height is set from the row's target value. Nothing changes
                    ' when that value already matches or is not positive.
                    If oHeight Is Nothing OrElse oHeight.Value = oRow.TargetValue OrElse Not (oRow.TargetValue > 0) Then Exit For
                    oWindowset.TrackDimensionChange(oHeight, oRow.TargetValue, AnsweredBy.User)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Handles filtering call sizes for catalogs that restrict sizes based on each other.
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="SourceWindow"></param>
    ''' <remarks></remarks>
    Public Overridable Sub CallSizeFiltering(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows -> CallSizeFiltering>  Beginning standard call size filtering for window """ & SourceWindow.ShortDescription & """.")

        'Get a list of valid size combinations
        Dim oCallSizesList As CallWidthToCallHeightList = GetWindowCallSizeAnswers(SourceWindowset, SourceWindow)

        Dim CurrentWidthOfTallerSize As Guid
        CurrentWidthOfTallerSize = Guid.Empty

        Dim oWidthDimension As Dimension = SourceWindow.Dimensions("Call Width")
        Dim oHeightDimension As Dimension = SourceWindow.Dimensions("Call Height")

        ' The measurement kind is set before filtering so later sync steps see the kind that
        ' matches the catalog.
        SetCallSizeMeasurementKind(SourceWindow)

        'Set available values for call width and call height depending on current call height and width
        ResetDimensionAvailability(oWidthDimension, True)
        ResetDimensionAvailability(oHeightDimension, True)

        ' Every answer is hidden first, so only sizes present in the valid size list can become
        ' visible again.
        For Each oAnswer As Answer In oWidthDimension.Answers
            oAnswer.Visible = False
        Next
        For Each oAnswer As Answer In oHeightDimension.Answers
            oAnswer.Visible = False
        Next

        'Set available sizes for width
        Dim bUsingShortTermFix As Boolean = False
        Dim oShortestCallHeight As Single = 0

        Dim oWidthAnswer As Answer
        For Each oCurrentValidSizes As CallWidthToCallHeight In oCallSizesList
            oWidthAnswer = oWidthDimension.Answers(oCurrentValidSizes.WidthAnswerID)
            If oWidthAnswer IsNot Nothing Then

                If bUsingShortTermFix Then
                    If oWidthAnswer.BackendName <> "Custom" AndAlso (oWidthAnswer.FloatValue * 2) < oShortestCallHeight Then
                        oWidthAnswer.Visible = True
                    End If
                Else
                    oWidthAnswer.Visible = True
                End If
            End If
        Next

        'Fix the current answer for width
        Dim bIsNomenclatureBrand As Boolean = SharedLibrary.IsNomenclatureBrand(Me)
        ' Width must be validated before the heights are filtered. Heights are taken from the
        ' subset for the resulting current width. With no current width, the subset is requested
        ' for Guid.Empty.
        SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(oWidthDimension, bIsNomenclatureBrand)
        If oWidthDimension.CurrentAnswer IsNot Nothing Then CurrentWidthOfTallerSize = oWidthDimension.CurrentAnswer.ID

        'Set available sizes for height based on the user's current choice for width
        For Each oCurrentValidSizes As CallWidthToCallHeight In oCallSizesList.SubSetByWidth(CurrentWidthOfTallerSize)
            Dim oHeightAnswer As Answer = oHeightDimension.Answers(oCurrentValidSizes.HeightAnswerID)
            If oHeightAnswer IsNot Nothing Then
                oHeightAnswer.Visible = True
            End If
        Next

        'Fix the current answer for height
        Dim bHeightChanged As Boolean = SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(oHeightDimension, bIsNomenclatureBrand)
        ' The height is pushed to the other units only when validation returns True and the
        ' dimension requires all units selected. It is never pushed for system upgrade
        ' configurations.
        If bHeightChanged AndAlso oHeightDimension.RequireAllUnitsInWindowSetSelected Then
            If SourceWindowset.ProductConfiguration <> ProductConfigurations.systemupgrade Then
                SharedLibrary.QnAHelpers.SyncDimensionAcrossWindowSet(SourceWindow, SourceWindowset, oHeightDimension)
            End If
        End If

        'If there are no visible sizes for width or height, make that dimension invisible
        If oWidthDimension.Answers.VisibleAnswerCount() <= 0 Then oWidthDimension.Visible = False
        If oHeightDimension.Answers.VisibleAnswerCount() <= 0 Then oHeightDimension.Visible = False

        Dim oWorkflowSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindowset)

        ' Workflow-specific filtering runs after the standard visibility pass and works on its
        ' result.
        Select Case oWorkflowSettings.CurrentWorkFlow
            Case DimensionWorkflowSettingsTS.WorkflowTypes.Vendor
                VendorWF_CacheEDSCallSizes(SourceWindowset, SourceWindow, oWorkflowSettings)
                VendorWF_CallSizeFiltering(SourceWindowset, SourceWindow, oWorkflowSettings)
            Case DimensionWorkflowSettingsTS.WorkflowTypes.InHome
                DimensionWF_SpecialCallSizeAnswersVisiblity(SourceWindowset, SourceWindow, False)
                InHomeWF_CallSizeFiltering(SourceWindowset, SourceWindow, oWorkflowSettings)
            Case DimensionWorkflowSettingsTS.WorkflowTypes.InStore
                DimensionWF_SpecialCallSizeAnswersVisiblity(SourceWindowset, SourceWindow, False)
                InStoreWF_CallSizeFiltering(SourceWindowset, SourceWindow, oWorkflowSettings)
            Case Else
                DimensionWF_SpecialCallSizeAnswersVisiblity(SourceWindowset, SourceWindow, False)
        End Select
    End Sub


    ''' <summary>
    ''' Handles filtering call sizes for Bow window units once the first unit is selected. This is because the unit will sync
    ''' its size calls with the other units of the same type in the window set.
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <remarks></remarks>
    Public Overridable Sub BowCallSizeFiltering(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)

        Dim CallWidth As Dimension
        Dim CallHeight As Dimension

        CallWidth = SourceWindow.Dimensions("Call Width")
        CallHeight = SourceWindow.Dimensions("Call Height")

        Dim oCurrentAnswer As Answer

        ' A width answer on this unit stays visible only if every other unit has a visible answer
        ' with the same BackendName. Units are matched by BackendName, not by ID. Custom is never
        ' hidden by this check.
        For Each oWindow As AWindow In SourceWindowset.Windows
            If oWindow IsNot SourceWindow Then
                Dim oCurrentDimension As Dimension = oWindow.Dimensions("Call Width")
                ' If any other unit has no visible Call Width, this unit's Call Width is hidden
                ' outright and the loop stops.
                If oCurrentDimension IsNot Nothing AndAlso oCurrentDimension.Visible = True Then

                    Dim oCurrentAnswerToUnset As Answer
                    For Each oCurrentAnswer In CallWidth.Answers
                        If oCurrentAnswer.Visible = True And oCurrentAnswer.BackendName <> "Custom" Then
                            oCurrentAnswerToUnset = oCurrentDimension.Answers(oCurrentAnswer.BackendName)
                            If oCurrentAnswerToUnset Is Nothing OrElse oCurrentAnswerToUnset.Visible = False Then oCurrentAnswer.Visible = False
                        End If
                    Next
                Else
                    ' Once Call Width is hidden, the remaining units need not be checked.
                    CallWidth.Visible = False
                    Exit For
                End If
            End If
        Next

        For Each oWindow As AWindow In SourceWindowset.Windows
            If oWindow IsNot SourceWindow Then
                Dim oCurrentDimension As Dimension = oWindow.Dimensions("Call Height")
                If oCurrentDimension IsNot Nothing AndAlso oCurrentDimension.Visible = True Then
                    Dim oCurrentAnswerToUnset As Answer
                    For Each oCurrentAnswer In CallHeight.Answers
                        If oCurrentAnswer.Visible = True And oCurrentAnswer.BackendName <> "Custom" Then
                            oCurrentAnswerToUnset = oCurrentDimension.Answers(oCurrentAnswer.BackendName)
                            If oCurrentAnswerToUnset Is Nothing OrElse oCurrentAnswerToUnset.Visible = False Then oCurrentAnswer.Visible = False
                        End If
                    Next
                Else
                    CallHeight.Visible = False
                    Exit For
                End If
            End If
        Next

        ' The current answers are validated only after narrowing, so a selection hidden by another
        ' unit gets corrected.
        Dim bIsNomenclatureBrand As Boolean = SharedLibrary.IsNomenclatureBrand(Me)
        SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(CallWidth, bIsNomenclatureBrand)
        If CallWidth.Answers.VisibleAnswerCount() <= 0 Then
            CallWidth.Visible = False
        End If

        SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(CallHeight, bIsNomenclatureBrand)
        If CallHeight.Answers.VisibleAnswerCount() <= 0 Then
            CallHeight.Visible = False
        End If

    End Sub

    Public Overridable Function GetWindowCallSizesForGrid(ByVal windows As WindowList) As WindowCallSizeAnswerDictionary

        Dim Win As AWindow
        Dim Result As WindowCallSizeAnswerDictionary = Nothing

        Dim first As Boolean = False

        For Each Win In windows
            Dim oWindowCallSizeAnswers As WindowCallSizeAnswerDictionary = New WindowCallSizeAnswerDictionary()
            Dim oWidthDimension As Dimension = Win.Dimensions("Call Width")
            Dim oHeightDimension As Dimension = Win.Dimensions("Call Height")
            If oWidthDimension IsNot Nothing AndAlso oHeightDimension IsNot Nothing Then
                Dim oCallSizeLists As CallWidthToCallHeightList = GetWindowCallSizeAnswers(Win.ParentWindowset, Win)
                For Each oValidSizes As CallWidthToCallHeight In oCallSizeLists
                    Dim oWidthAnswer As Answer = oWidthDimension.Answers(oValidSizes.WidthAnswerID)
                    Dim oHeightAnswer As Answer = oHeightDimension.Answers(oValidSizes.HeightAnswerID)

                    'make sure the answer values are valid.
                    If oWidthAnswer IsNot Nothing AndAlso oHeightAnswer IsNot Nothing AndAlso
                       oWidthAnswer.FloatValue > 0 AndAlso oWidthAnswer.FloatValue <> -99 AndAlso
                       oHeightAnswer.FloatValue > 0 AndAlso oHeightAnswer.FloatValue <> -99 Then
                        'we have valid answers so continue;
                        Dim oWindowCallSize As New WindowCallSizeAnswer(oWidthAnswer, oHeightAnswer, oValidSizes.MeetsEgress)
                        ' A repeated width and height pair is added only once.
                        If Not oWindowCallSizeAnswers.ContainsKey(oWindowCallSize) Then
                            oWindowCallSizeAnswers.Add(oWindowCallSize, oWindowCallSize)
                        End If
                    End If

                Next
            End If
            ' The first window's pairs seed Result. Each later window removes any pair it lacks,
            ' so Result ends as the pairs common to every window. A window without both call
            ' dimensions adds an empty set, which empties Result. An empty window list returns
            ' Nothing.
            If Not first Then
                Result = oWindowCallSizeAnswers
                first = True
            Else
                'compare
                'Place any objects that are not in this list in another list. These will be removed from the master list.
                Dim removeList As New List(Of WindowCallSizeAnswer)
                ' Removals are collected first and applied after this loop, so Result is not
                ' changed while its keys are being enumerated.
                For Each oKey As WindowCallSizeAnswer In Result.Keys
                    If Not oWindowCallSizeAnswers.ContainsKey(oKey) Then removeList.Add(oKey)
                Next
                'remove items that are in the remove list
                For Each item As WindowCallSizeAnswer In removeList
                    If Result.ContainsKey(item) Then Result.Remove(item)
                Next
            End If
        Next

        Return Result

    End Function


    ''' <summary>
    ''' When the custom call size is chosen on the grid, it automatically needs to change the associated dimension.
    ''' </summary>
    ''' <param name="SourceDimension">Call Width or Call Height</param>
    ''' <param name="SourceWindow">The Window object that we want to check and see if we need to change the opposite dimension.</param>
    ''' <remarks></remarks>
    Public Overridable Sub SyncCustomCallSizesAnswerChanged(ByVal SourceDimension As Dimension, ByVal SourceWindow As AWindow)

        If SourceDimension Is Nothing OrElse SourceWindow Is Nothing Then Exit Sub
        Select Case SourceDimension.BackendName
            Case "Call Height"
                ' Choosing a height syncs the width, and choosing a width syncs the height. In
                ' each case the value comes from the opposite frame dimension.
                SyncCallSizeDimensionAnswer(SourceWindow.Dimensions("Call Width"), SourceWindow.Dimensions.GetDimensionValue("Frame Width"))
            Case "Call Width"
                SyncCallSizeDimensionAnswer(SourceWindow.Dimensions("Call Height"), SourceWindow.Dimensions.GetDimensionValue("Frame Height"))
        End Select

    End Sub


    ''' <summary>
    ''' When the custom call size is chosen on the grid, it automatically needs to change the associated dimension.
    ''' </summary>
    ''' <param name="SourceDimension">Overall Call Width or Overall Call Height</param>
    ''' <param name="SourceWindowset">The Windowset object that we want to check and see if we need to change the opposite dimension.</param>
    ''' <remarks></remarks>
    Public Overridable Sub SyncCustomCallSizesAnswerChanged(ByVal SourceDimension As Dimension, ByVal SourceWindowset As AWindowset)

        If SourceDimension Is Nothing OrElse SourceWindowset Is Nothing Then Exit Sub
        Select Case SourceDimension.BackendName
            Case "Overall Call Height"
                SyncCallSizeDimensionAnswer(SourceWindowset.Dimensions("Overall Call Width"), SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width"))
            Case "Overall Call Width"
                SyncCallSizeDimensionAnswer(SourceWindowset.Dimensions("Overall Call Height"), SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height"))
        End Select

    End Sub

    ''' <summary>
    ''' Sync Call Size Dimension based on the Answer's Frame Size - Used by several events that handle both Windows/WindowSets and Grid/QAndA
    ''' </summary>
    ''' <param name="oCallSize">Call Height or Call Width dimension for either the Windows/WindowSets</param>
    ''' <param name="oFrameSize">Frame Height or Width dimensions for either the Windows/WindowSets</param>
    ''' <remarks></remarks>
    Private Sub SyncCallSizeDimensionAnswer(ByVal oCallSize As Dimension, ByVal oFrameSize As Single)

        If oCallSize Is Nothing Then Exit Sub

        ' -99 is the Custom answer's value. Only Custom is replaced. Any other current answer is
        ' left alone.
        If oCallSize.Value = -99 Then
            'Call Size is equal to Custom - Set it to the Frame Dimension Value
            For Each oAnswer As Answer In oCallSize.Answers
                ' The first visible answer whose value equals the frame size exactly is chosen.
                ' For example, a frame value of 36 selects a visible 36 answer.
                If oAnswer.Visible AndAlso oAnswer.FloatValue = oFrameSize Then
                    oCallSize.SetCurrentAnswerAndAnsweredBy(oAnswer, AnsweredBy.User)
                    Exit For
                End If
            Next
            ' If no visible answer matches the frame size, the dimension falls back to the
            ' unanswered answer rather than staying on Custom.
            If oCallSize.Value = -99 Then 'We couldn't find an answer for the frame width/height
                oCallSize.SetCurrentAnswerAndAnsweredBy(SharedLibrary.QnAHelpers.GetUnansweredAnswer(oCallSize), AnsweredBy.User)
            End If
        End If

    End Sub

    ''' <summary>
    ''' This occurs after Filtering should have taken place in the Answer Grid when a custom call size is chosen.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SyncCustomCallSizes(ByVal SourceWindow As AWindow)
        If SourceWindow Is Nothing Then Exit Sub

        Dim oWidthDimension As Dimension = SourceWindow.Dimensions("Call Width")
        Dim oHeightDimension As Dimension = SourceWindow.Dimensions("Call Height")
        If oWidthDimension Is Nothing OrElse oHeightDimension Is Nothing Then Exit Sub
        SyncCustomCallSizeDimensions(oWidthDimension, oHeightDimension)
    End Sub

    Public Overridable Sub SyncCustomCallSizes(ByVal SourceWindowset As AWindowset)
        If SourceWindowset Is Nothing Then Exit Sub
        Dim oWidthDimension As Dimension = SourceWindowset.Dimensions("Overall Call Width")
        Dim oHeightDimension As Dimension = SourceWindowset.Dimensions("Overall Call Height")
        If oWidthDimension Is Nothing OrElse oHeightDimension Is Nothing Then Exit Sub
        SyncCustomCallSizeDimensions(oWidthDimension, oHeightDimension)
    End Sub

    Private Sub SyncCustomCallSizeDimensions(ByVal Width As Dimension, ByVal Height As Dimension)
        If Width Is Nothing OrElse Height Is Nothing Then Exit Sub

        Dim oCustomWidth As Answer = SharedLibrary.QnAHelpers.GetCustomCallSize(Width)
        Dim oCustomHeight As Answer = SharedLibrary.QnAHelpers.GetCustomCallSize(Height)

        ' If either dimension is on Custom, both are set to Custom. Each one keeps its existing
        ' AnsweredBy.
        If (oCustomWidth IsNot Nothing AndAlso Width.CurrentAnswerBackendName = oCustomWidth.BackendName) OrElse
           (oCustomHeight IsNot Nothing AndAlso Height.CurrentAnswerBackendName = oCustomHeight.BackendName) Then
            If oCustomWidth IsNot Nothing Then
                Width.SetCurrentAnswerAndAnsweredBy(oCustomWidth, Width.AnsweredBy)
            End If
            If oCustomHeight IsNot Nothing Then
                Height.SetCurrentAnswerAndAnsweredBy(oCustomHeight, Height.AnsweredBy)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a list of answers from the callsizes to filter the call size grid with.
    ''' </summary>
    ''' <param name="windowset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCallSizeGrid(windowset As AWindowset) As AnswerGrid
        Dim filtered As Boolean = False
        ' filtered can only become True through BeforeGetCallSizeGrid. When it does, no grid is
        ' built. AfterGetCallSizeGrid still runs, then Nothing is returned.
        BeforeGetCallSizeGrid(windowset, filtered)
        Dim callsizes As AnswerGrid = Nothing
        If Not filtered Then
            If SharedLibrary.QnAHelpers.UsingWindowsetCallSizes(windowset) Then
                If windowset.DataAccess.UsesCallSizeGridForWindowset(windowset.ShortDescription) Then
                    Dim gridSizes As CallWidthToCallHeightList = GetWindowsetCallSizeGridSizes(windowset)
                    callsizes = getCallSizeGridForUnit(gridSizes, windowset, Nothing, False)
                End If
            Else
                Dim sizes As New Dictionary(Of AWindow, CallWidthToCallHeightList)
                'is there windowset wide consistency
                Dim useWindowsetGrid As Boolean = True
                Dim size As CallWidthToCallHeightList
                Dim wsize As CallWidthToCallHeightList
                Dim name As String = String.Empty
                For Each Win As AWindow In windowset.Windows
                    ' name keeps the short description only while every window shares it. It is
                    ' reset to empty at the first window that differs, and it also stays empty
                    ' when there are no windows.
                    If name = String.Empty Then
                        name = Win.ShortDescription
                    ElseIf name <> Win.ShortDescription Then
                        name = String.Empty
                        Exit For
                    End If
                Next
                size = Nothing
                If name <> String.Empty Then
                    ' All windows share one short description, so the first window's sizes stand
                    ' for the whole set.
                    size = GetWindowCallSizeGridSizes(windowset, windowset.Windows(0))
                Else
                    For Each Win As AWindow In windowset.Windows
                        wsize = GetWindowCallSizeGridSizes(windowset, Win)
                        ' In a single-line If, both "useWindowsetGrid = False" and "Exit For"
                        ' belong to the Else. So the first window with no grid sizes, or an empty
                        ' list, cancels the shared grid and ends the loop.
                        If wsize IsNot Nothing AndAlso wsize.Count > 0 Then sizes.Add(Win, wsize) Else useWindowsetGrid = False : Exit For
                    Next
                    If useWindowsetGrid Then
                        Dim l As CallWidthToCallHeightList
                        ' A shared grid needs every window's list to have the same count as the
                        ' first window's and to contain each of its entries. Equality is whatever
                        ' CallWidthToCallHeight defines for Contains.
                        If sizes.Count > 1 Then
                            l = sizes(windowset.Windows(0))
                            For i As Integer = 1 To windowset.Windows.Count - 1
                                Dim b As CallWidthToCallHeightList = sizes(windowset.Windows(i))
                                If l.Count = b.Count Then
                                    For z As Integer = 0 To l.Count - 1
                                        ' This Exit For leaves only the inner loop. The outer loop
                                        ' keeps going, but useWindowsetGrid stays False.
                                        If Not b.Contains(l(z)) Then useWindowsetGrid = False : Exit For
                                    Next
                                Else
                                    useWindowsetGrid = False
                                End If
                            Next
                        ElseIf sizes.Count < 1 Then
                            useWindowsetGrid = False
                        End If
                        If useWindowsetGrid Then
                            size = sizes(windowset.Windows(0))
                        End If
                    End If
                End If

                ' Every window's catalog entry must use the call size grid. If any one does not,
                ' no grid is returned, even when all windows share a short description.
                For Each Win As AWindow In windowset.Windows
                    If Not windowset.DataAccess.UsesCallSizeGridForWindow(Win.ShortDescription) Then useWindowsetGrid = False : Exit For
                Next
                ' The grid is built from the first window's sizes, which the checks above show are
                ' common to all.
                If useWindowsetGrid Then callsizes = getCallSizeGridForUnit(size, windowset, windowset.Windows(0), False)
            End If
        End If
        ' The grid names which dimension drives entry by overall size.
        If callsizes IsNot Nothing Then callsizes.EnterByLookDimensionsDimensionName = "Enter By Overall Size"
        AfterGetCallSizeGrid(windowset, callsizes, filtered)
        If filtered Then Return Nothing
        Return callsizes
    End Function
    ''' <summary>
    ''' This hook is empty here and is meant to be overridden to adjust the call size list.
    ''' </summary>
    Public Overridable Sub CallSizeGridCustomFiltering(ByRef oCallSizes As CallWidthToCallHeightList, windowset As AWindowset, window As AWindow)
    End Sub
#End Region

End Class
