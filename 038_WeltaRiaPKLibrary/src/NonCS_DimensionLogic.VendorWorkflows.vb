' Decides which call-size answers a vendor-workflow window may show, chiefly for a door with one
' or two sidelites. It also holds helpers that size the cut-down and custom-mull options, convert
' tip-to-tip entries, cache catalog call sizes, keep slabs and frame in step, and check for a
' single window set. VendorWF_CallSizeFiltering_DoorWithSidelites takes each unit type's catalog
' widths from VendorWF_GetValidCallWidths, pairs door widths with sidelite widths, narrows the
' pairs to the desired width, and hides call-size answers outside the result. The Custom Mull-98
' and Cut Down-97 answers are decided afterwards, from totals that the cut-down and custom-mull
' helpers compute from the window set's Desired Width. These steps share state only through the
' answers' Visible flags and the dimensions they read and write. The standard-answer pass must
' therefore run before the custom-mull count, which reads the visibility that pass leaves.
Imports WeltaRia

Partial Public Class NonCS_DimensionLogic
  Inherits VSAPKLibrary

#Region " Call Size Filtering - Meant to be called from the INI from the Vendor WF Call Sizes(Estimating) dimension workflow"

  ''' <summary>
  ''' Handles the filtering / showing of call dimension answers for door+sidelite estimating configurations.
  ''' </summary>
  ''' <param name="sourceWindow"></param>
  ''' <param name="callSizeDimension"></param>
  ''' <param name="filterSize"></param>
  ''' <param name="wfSettings"></param>
  ''' <remarks></remarks>
  Private Sub VendorWF_CallSizeFiltering_DoorWithSidelites(ByVal sourceWindow As AWindow, ByVal callSizeDimension As Dimension, ByVal filterSize As Single, ByVal wfSettings As DimensionWorkflowSettingsTS)
    ' Every later step reads sibling windows through ParentWindowset, so without a window or a
    ' window set the method returns and leaves all answers as they are.
    If sourceWindow Is Nothing Then Return
    If (sourceWindow.ParentWindowset Is Nothing) Then Return
    Dim maxCutDown As Single
    Dim maxSize As Single
    Dim maxMull As Single
    Dim ggMinSize As Single
    Dim configuredTotalWidth As Single
    Dim sidelightCount As Integer

    Dim sideliteWindow As AWindow = Nothing
    Dim doorWindow As AWindow = Nothing

    'Get the number of sidelites in the configuration
    sidelightCount = SharedLibrary.GetSideliteCount(sourceWindow.ParentWindowset.ProductConfiguration)

    ' configurationSizes gets one ConfigurationCallSizes for each door/sidelite width pairing, and
    ' callsByProductType holds the valid call widths for each product type, so each type is looked
    ' up once.
    Dim configurationSizes As New NonCS_DimensionLogic.ConfigCallSizesList
    Dim callsByProductType As New Dictionary(Of ProductTypes, AnswerList)
    Dim doorCallSizeQA As Answer = Nothing
    Dim sideliteProductType As ProductTypes
    Dim doorProductType As ProductTypes

    ' Lower bound passed to GetValidSizes, for example a filterSize of 72 with a tolerance of 2
    ' accepts overall sizes down to 70.
    ggMinSize = filterSize - wfSettings.DesiredSizeTolerance

    'Get current sidelite (or any sidelite) and current door in the configuration
    For Each w As AWindow In sourceWindow.ParentWindowset.Windows
      If w.ProductType.IsSidelite Then
        If sideliteWindow Is Nothing Then
          sideliteWindow = w
        End If
      ElseIf w.ProductType.IsDoor Then
        If doorWindow Is Nothing Then
          doorWindow = w
        End If
      End If
    Next

    '####################################################################################
    ' Get the valid call widths for every sidelite and door product type in the configuration
    doorProductType = Nothing
    ' Both types start unset; the ContainsKey checks below keep the pairing step from running when
    ' no door or no sidelite with a call width was found.
    sideliteProductType = Nothing
    For Each w As AWindow In sourceWindow.ParentWindowset.Windows
      If w.ProductType.IsSidelite Then
        If w.Dimensions.FindByType(MeasurementTypes.CallWidth) IsNot Nothing Then

          ' Only the first window of a product type fetches its widths. If two different sidelite
          ' types appear, sideliteProductType ends on the last new one.
          If callsByProductType.ContainsKey(w.ProductType) = False Then
            sideliteProductType = w.ProductType
            callsByProductType.Add(sideliteProductType, VendorWF_GetValidCallWidths(w))
          End If

        End If
      ElseIf w.ProductType.IsDoor Then
        Dim dw As Dimension = w.Dimensions.FindByType(MeasurementTypes.CallWidth)
        If dw IsNot Nothing Then
          If callsByProductType.ContainsKey(w.ProductType) = False Then
            doorProductType = w.ProductType
            callsByProductType.Add(w.ProductType, VendorWF_GetValidCallWidths(w))
          End If
          ' Set for every door with a call width, so the current answer of the last such door
          ' wins, even when its type was already recorded.
          doorCallSizeQA = dw.CurrentAnswer
        End If
      End If
    Next
    '####################################################################################

    '####################################################################################
    'Build the valid call size widths for this configuration 
    If (callsByProductType.ContainsKey(doorProductType) = True) AndAlso (callsByProductType.ContainsKey(sideliteProductType) = True) AndAlso
       (callsByProductType(doorProductType).Count > 0) AndAlso (callsByProductType(sideliteProductType).Count > 0) AndAlso (SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(doorCallSizeQA) = False) Then

      'The door call size is not custom, gather the valid configured call sizes we can choose from
      For Each doorCall As Answer In callsByProductType(doorProductType)
        ' A door with 3 valid widths and a sidelite with 4 yield 12 combinations, one for each
        ' door/sidelite pair.
        Dim callSize1 As New DoorWFCallSize(doorProductType, doorCall)
        For Each sidelitecall As Answer In callsByProductType(sideliteProductType)
          Dim callSize2 As New DoorWFCallSize(sideliteProductType, sidelitecall)

          Dim configToAdd As New ConfigurationCallSizes()

          ' Units are added in layout order, sidelite then door, plus a second sidelite when there
          ' are two. For example, a 12 sidelite and a 36 door with two sidelites give 12, 36, 12.
          configToAdd.Add(callSize2)
          configToAdd.Add(callSize1)

          If (sidelightCount = 2) Then
            configToAdd.Add(callSize2)
          End If

          'Add this to our list of configured widths / sizes for this configuration
          configurationSizes.Add(configToAdd)
        Next
      Next
    End If
    '####################################################################################

    '####################################################################################
    'Turn the valid widths for the configuration on or off (If we have any)
    If configurationSizes.Count > 0 Then

      Dim activeWindowAnswer As Answer = Nothing
      Dim sizeKey As Single
      Dim actualOverallWidth As Single
      Dim backendValue As String
      Dim sideliteAnswer As Answer
      Dim dw As SortedDictionary(Of Single, String)
      Dim answerToCheck As Answer
      Dim actualSideliteWidth As Single
      Dim availableAnswers As AnswerList

      ' When a sidelite is being filtered and the door already has an answer, that answer is
      ' handed to GetValidSizes and to the fit check below, so only pairings with the chosen door
      ' remain.
      If (sourceWindow.ProductType = sideliteProductType) AndAlso (doorCallSizeQA.IsBlankAnswer = False) Then
        activeWindowAnswer = doorCallSizeQA
      End If

      ' Sums the per-window allowance; the base overload gives 0 for every window, so without an
      ' override there is no cut-down room.
      maxCutDown = GetMaxCutDown(sourceWindow.ParentWindowset)

      ' Upper bound for the overall size, for example 72 desired plus a total cut-down of 2 allows
      ' combinations up to 74.
      actualOverallWidth = filterSize + maxCutDown
      Dim validSizes = configurationSizes.GetValidSizes(actualOverallWidth, ggMinSize, activeWindowAnswer)

      availableAnswers = validSizes.GetAnswersByProductType(sourceWindow.ProductType)

      ' Maps each available size to its backend name in ascending size order. Sizes must be
      ' distinct, since SortedDictionary.Add throws on a repeated key.
      dw = New SortedDictionary(Of Single, String)
      For Each sideliteAnswer In availableAnswers
        dw.Add(sideliteAnswer.FloatValue, sideliteAnswer.BackendName)
      Next

      'Without a cut down, only the largest available size is offered
      If (sourceWindow.ProductType = sideliteProductType) AndAlso (dw.Count > 1) AndAlso (doorCallSizeQA.IsBlankAnswer = False) AndAlso (SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(doorCallSizeQA) = False) AndAlso (maxCutDown <= 0.0!) Then
        ' Because keys iterate in ascending order, the loop ends holding the largest size's
        ' backend name. For example, available 10, 12 and 14 leave only 14 in dw, under the key 0.
        backendValue = String.Empty
        For Each sizeKey In dw.Keys
          backendValue = dw(sizeKey)
        Next
        If String.IsNullOrEmpty(backendValue) = False Then
          dw.Clear()
          dw.Add(0.0!, backendValue)
        End If
      End If

      'Go through the filtered answers, turn them on/off
      For Each answerToCheck In callSizeDimension.Answers.GetVisibleAnswers
        If (answerToCheck.IsBlankAnswer = False) AndAlso (SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(answerToCheck) = False) Then
          If (answerToCheck.BackendName <> "Custom Mull-98") AndAlso (answerToCheck.BackendName <> "Cut Down-97") Then
            answerToCheck.Visible = dw.ContainsValue(answerToCheck.BackendName)

            If (activeWindowAnswer IsNot Nothing) Then
              ' Door plus every sidelite must fit the desired size. For example, with a door of
              ' 36, two sidelites and 72 desired, a 14 sidelite gives 64 and stays visible, while
              ' 20 gives 76 and is hidden.
              actualSideliteWidth = activeWindowAnswer.FloatValue + ((answerToCheck.FloatValue) * sidelightCount)
              answerToCheck.Visible = answerToCheck.Visible AndAlso (actualSideliteWidth <= filterSize)
            End If

          End If
        End If
      Next
    End If
    '####################################################################################

    configuredTotalWidth = sourceWindow.ParentWindowset.Dimensions.GetDimensionValue("Desired Width", -1)
    maxMull = 0.0!

    'Turn on/off the custom mull call size answer
    Dim customMullCallSize As Answer = callSizeDimension.Answers("Custom Mull-98")
    ' Only an answer that is visible now is reconsidered, so one already hidden stays hidden in
    ' this pass.
    If (customMullCallSize IsNot Nothing) AndAlso (customMullCallSize.Visible = True) Then
      Dim ffCount As Integer = 0

      'Only display the custom call size answer option if we have only 1 non placeholder answer available in the call size dimension
      For Each a As Answer In callSizeDimension.Answers.GetVisibleAnswers
        ' Counts visible, positive, non-blank answers. The display name ends with the last one
        ' counted, which matters only when that count is one.
        If (a.FloatValue > 0) AndAlso (a.IsBlankAnswer = False) Then
          customMullCallSize.DisplayName = a.DisplayName & " With Custom Mull"
          ffCount += 1
        End If
      Next

      'Calculate custom mull call size
      maxMull = GetConfiguredSizeForCustomMullCallSize(sourceWindow.ParentWindowset)

      ' Shown with exactly one standard answer and only when the summed call sizes differ from the
      ' desired width. For example, a door of 36 and two sidelites of 18 summing to 72 against a
      ' desired 72 hide it.
      customMullCallSize.Visible = (ffCount = 1)
      customMullCallSize.Visible = customMullCallSize.Visible AndAlso (configuredTotalWidth <> maxMull)
    End If

    'Turn on/off the cut down call size answer
    Dim cutDownCallSize As Answer = callSizeDimension.Answers("Cut Down-97")
    If (cutDownCallSize IsNot Nothing) AndAlso (cutDownCallSize.Visible = True) Then
      maxSize = GetConfiguredSizeForCutDownCallSize(sourceWindow.ParentWindowset)

      ' With zero total cut-down, the test here needs maxSize ≤ desired while the visibility below
      ' needs maxSize > desired, so the answer stays hidden. With a cut-down of 2, a maxSize of 74
      ' against 72 desired passes both tests.
      If (CType(sourceWindow.ProductType, ProductTypes).ToString.Contains("Sidelite")) AndAlso (configuredTotalWidth > 0.0!) AndAlso ((maxSize - GetMaxCutDown(sourceWindow.ParentWindowset)) <= configuredTotalWidth) Then
        Dim stdCallSize2 As Answer = GetStandardCallSizeAnswerForCutDown(sourceWindow.ParentWindowset)
        If stdCallSize2 IsNot Nothing Then
          cutDownCallSize.DisplayName = stdCallSize2.DisplayName & " Cut Down"
        End If
        cutDownCallSize.Visible = (maxSize > configuredTotalWidth)
      Else
        cutDownCallSize.Visible = False
      End If
    End If
  End Sub

#Region " Cut Down Size Methods "

  ''Returns the maximum cut down amount for a given window
  Public Overridable Function GetMaxCutDown(ByVal sourceWindow As AWindow) As Single
    ' Base allowance is zero for every window; overrides supply a real amount, which the
    ' window-set overload adds up.
    Return 0.0!
  End Function

  ''Returns the cumulative maximum cut down for all windows in the window group
  Public Overridable Function GetMaxCutDown(ByVal sourceWindowset As AWindowset) As Single
    ' Each window goes through the overridable single-window overload; a missing window set gives
    ' 0.
    Dim cutDown As Single = 0.0!
    If sourceWindowset IsNot Nothing Then
      For Each w As AWindow In sourceWindowset.Windows
        cutDown += GetMaxCutDown(w)
      Next
    End If
    Return cutDown
  End Function

  ''Calculates max width for call size dimensions that have the custom mull-98 answer available
  Private Function GetConfiguredSizeForCustomMullCallSize(ByVal sourceWindowset As AWindowset) As Single
    ' For each window with a Call Width dimension, adds the standard size matching its custom-mull
    ' answer, or else the positive value the user entered. For example, a door at 36 and two
    ' sidelites at 12 give 60.
    Dim configSizeForCustomMull As Single = 0.0!

    If (sourceWindowset IsNot Nothing) Then
      For Each w As AWindow In sourceWindowset.Windows
        Dim callSizeQA As Dimension = w.Dimensions("Call Width")
        If (callSizeQA IsNot Nothing) Then
          Dim selectedCallSize As Answer = SharedLibrary.QnAHelpers.GetStandardCallSizeAnswerForCustomMullCallSizeAnswer(callSizeQA)
          If selectedCallSize IsNot Nothing Then
            configSizeForCustomMull += selectedCallSize.FloatValue
          ElseIf callSizeQA.Value > 0.0! Then
            'Use the custom call size the user entered
            configSizeForCustomMull += callSizeQA.Value
          End If
        End If
      Next
    End If

    Return configSizeForCustomMull
  End Function

  ''Calculates max width for call size dimensions that have cut down-97 answer available
  Private Function GetConfiguredSizeForCutDownCallSize(ByVal windowset As AWindowset) As Single
    'determine the size for the options with cut down
    Dim maxSize As Single = 0.0!

    If windowset Is Nothing Then
      Return maxSize
    End If

    ' Total equals the chosen sidelite width times the sidelite count plus the door size, for
    ' example 14 × 2 + 36 = 64. It stays 0 when no standard answer fits.
    Dim sideLightCnt As Integer = SharedLibrary.GetSideliteCount(windowset.ProductConfiguration)

    Dim stdCallSize As Answer = GetStandardCallSizeAnswerForCutDown(windowset)
    If stdCallSize IsNot Nothing Then
      maxSize = CType(stdCallSize.FloatValue * sideLightCnt, Single) + GetDoorSizeForCutDown(windowset)
    End If

    Return maxSize
  End Function

  'Finds the sidelite call width that exceeds the desired width by the smallest amount, so that it can be cut down to fit.
  '------------------------------------------------------------------------------------
  Private Function GetStandardCallSizeAnswerForCutDown(ByVal windowset As AWindowset) As Answer
    ' Needs a positive Desired Width, otherwise returns Nothing. Sidelites are found by a product
    ' type name containing "Sidelite", not by IsSidelite.
    Dim stdCallSize As Answer = Nothing

    If windowset Is Nothing Then
      Return stdCallSize
    End If

    Dim configuredWidth As Single = windowset.Dimensions.GetDimensionValue("Desired Width", -1)
    If (configuredWidth > 0.0!) Then
      Dim dimValues As New Dictionary(Of Answer, Single)
      Dim lightCount As Integer = SharedLibrary.GetSideliteCount(windowset.ProductConfiguration)
      Dim doorSizeForCutDown As Single = GetDoorSizeForCutDown(windowset)

      Dim actualValue As Single
      Dim bestFit As Single = Single.MaxValue
      Dim bestAnswer As Answer = Nothing
      For Each w As AWindow In windowset.Windows
        If CType(w.ProductType, ProductTypes).ToString.Contains("Sidelite") Then
          Dim callwidths As AnswerList = VendorWF_GetValidCallWidths(w)
          For Each ans As Answer In callwidths
            If ans.FloatValue > 0.0! AndAlso Not ans.IsBlankAnswer Then
              ' Keyed by Answer instance, so two different answers with the same size are both
              ' kept.
              If Not dimValues.ContainsKey(ans) Then
                dimValues.Add(ans, ans.FloatValue)
              End If
            End If
          Next
        End If
      Next

      'Find best answer if any
      For Each de As KeyValuePair(Of Answer, Single) In dimValues
        ' Overshoot = door + count × width − desired. With 72 desired, a door of 36, two sidelites
        ' and widths 14 and 20: 14 gives −8 and is rejected, 20 gives 4 and is chosen. An exact
        ' fit (0) is never chosen, since it needs no cut-down.
        actualValue = doorSizeForCutDown + (lightCount * de.Value) - configuredWidth
        If (actualValue > 0.0!) AndAlso (actualValue < bestFit) Then
          bestFit = actualValue
          bestAnswer = de.Key
        End If
      Next

      'Discard the answer when the remainder matches another call width
      If (bestAnswer IsNot Nothing) AndAlso (dimValues.ContainsValue(bestAnswer.FloatValue - bestFit) = True) Then
        bestAnswer = Nothing
      End If

      stdCallSize = bestAnswer
    End If

    Return stdCallSize
  End Function

  ''' <summary>
  ''' Adds up the call widths of every non-sidelite window, and returns 0 unless Desired Width is
  ''' positive. A window contributes its answer only when its Call Width dimension has exactly one
  ''' visible, positive, non-blank answer; otherwise it contributes the positive value the user
  ''' entered, if there is one.
  ''' </summary>
  Private Function GetDoorSizeForCutDown(ByVal windowset As AWindowset) As Single
    Dim doorSize As Single = 0.0!

    If windowset Is Nothing Then
      Return doorSize
    End If

    Dim configuredWidth As Single = windowset.Dimensions.GetDimensionValue("Desired Width", -1)
    If (configuredWidth > 0.0!) Then
      Dim dimValues As New Dictionary(Of Answer, Single)
      Dim lightCount As Integer = 0

      For Each w As AWindow In windowset.Windows
        If Not CType(w.ProductType, ProductTypes).ToString.Contains("Sidelite") Then
          Dim cwdim As Dimension = w.Dimensions("Call Width")
          If cwdim IsNot Nothing Then
            Dim availAnswerCount As Integer = 0
            Dim doorWidth As Answer = Nothing
            For Each ans As Answer In cwdim.Answers.GetVisibleAnswers
              If (ans.FloatValue > 0.0!) AndAlso Not ans.IsBlankAnswer Then
                doorWidth = ans
                availAnswerCount += 1
              End If
              ' A second usable answer clears the choice and stops the scan, so a door that still
              ' offers several widths falls back to its entered value.
              If (availAnswerCount > 1) Then
                doorWidth = Nothing
                Exit For
              End If
            Next
            If doorWidth IsNot Nothing Then
              doorSize += doorWidth.FloatValue
            ElseIf (cwdim.Value > 0.0!) Then
              'Consider the user entered value if there is one available
              doorSize += cwdim.Value
            End If
          End If
        End If
      Next
    End If

    Return doorSize
  End Function

#End Region

  ''' <summary>
  ''' Maps the catalog call sizes for the window's ShortDescription to answers in its call-width
  ''' dimension, in catalog order. A width may appear once for each paired height, so IDs are
  ''' de-duplicated, and only answers with a positive size are kept. The list is empty when the
  ''' window has no call-width dimension.
  ''' </summary>
  Private Function VendorWF_GetValidCallWidths(ByVal sourceWindow As AWindow) As AnswerList
    Dim actualValidCallWidths As New AnswerList
    Dim callSizes As CallWidthToCallHeightList = sourceWindow.DataAccess.GetWindowCallSizeAnswers(sourceWindow.ShortDescription)

    Dim callWidthDim As Dimension = sourceWindow.Dimensions.FindByType(MeasurementTypes.CallWidth)
    If callWidthDim IsNot Nothing Then
      Dim lookup As New Dictionary(Of Guid, Boolean)
      For Each cw As CallWidthToCallHeight In callSizes
        If lookup.ContainsKey(cw.WidthAnswerID) = False Then
          lookup.Add(cw.WidthAnswerID, True)
          Dim ans As Answer = callWidthDim.Answers.Item(cw.WidthAnswerID)
          If (ans IsNot Nothing) AndAlso (ans.FloatValue > 0.0!) Then
            actualValidCallWidths.Add(ans)
          End If
        End If
      Next
    End If

    Return actualValidCallWidths
  End Function

  Protected Overridable Sub VendorWF_TipToTipUserEnteredDimensionLogic(ByVal SourceWindowset As AWindowset, ByVal CurrentTipToTipMeasurement As TipToTipTypes)
    ' None and PocketAssemblyInPlace need no conversion. Every other type turns the entered
    ' tip-to-tip width and height into Desired Width and Height through the inverse of the
    ' tip-to-tip offsets.
    Select Case CurrentTipToTipMeasurement
      Case TipToTipTypes.None, TipToTipTypes.PocketAssemblyInPlace
        Return
      Case Else

        'Cache the desired tip to tip width or height (the dimension that was just entered by the GUI or worksheet)
        Dim desiredTipToTipSize As Single = SourceWindowset.Dimensions.GetDimensionValue("Desired TipToTip Width")
        Dim desiredTipToTipHeight As Single = SourceWindowset.Dimensions.GetDimensionValue("Desired TipToTip Height")

        'Get the window dimensions from the frame measurement types
        Dim widthQuestionToSet As Dimension = SourceWindowset.Dimensions("Desired Width")
        Dim heightQuestionToSet As Dimension = SourceWindowset.Dimensions("Desired Height")

        If (widthQuestionToSet IsNot Nothing) OrElse (heightQuestionToSet IsNot Nothing) Then
          Dim TipToTipOffsetSettings As OffsetSettings = GetTipToTipOffsets(SourceWindowset, CurrentTipToTipMeasurement).GenerateInverseOffsetSettings

          If (widthQuestionToSet IsNot Nothing) Then
            Dim tipToTipValue As Double = desiredTipToTipSize
            ' For a frame group the entered width applies to each sash pocket of the first window,
            ' for example 30 × 2 pockets = 60 before the offset. A first window with no pockets
            ' makes the value 0.
            If CurrentTipToTipMeasurement = TipToTipTypes.FrameGroup Then
              Dim sgCnt As Integer = 1
              If SourceWindowset IsNot Nothing Then
                If SourceWindowset.Windows.Count > 0 Then
                  sgCnt = SourceWindowset.Windows.Item(0).SubUnits.GetByType(SubUnitTypes.SashPocket).Count
                End If
              End If
              tipToTipValue *= sgCnt
            End If
            TipToTipSetDimensionValue(widthQuestionToSet, tipToTipValue, TipToTipOffsetSettings.WidthOffset)
          End If

          If (heightQuestionToSet IsNot Nothing) Then
            TipToTipSetDimensionValue(heightQuestionToSet, desiredTipToTipHeight, TipToTipOffsetSettings.HeightOffset)
          End If

        End If
    End Select
  End Sub

  ''' <summary>
  ''' Copies non-custom call width and height answers into Frame Width and Frame Height, so that
  ''' GetCallSizeAnswer resolves against them. The results are stored per window through
  ''' EDSCallSizeAnswerSet, and then the frame values are put back. The window's own width and
  ''' height are captured first because the copy overwrites them.
  ''' </summary>
  Private Sub VendorWF_CacheEDSCallSizes(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal wfSettings As DimensionWorkflowSettingsTS)
    Dim EDSCallSizeAnswers As Dictionary(Of Guid, Dictionary(Of MeasurementTypes, Answer)) = wfSettings.EDSCallSizeAnswers
    If EDSCallSizeAnswers Is Nothing Then
      EDSCallSizeAnswers = New Dictionary(Of Guid, Dictionary(Of MeasurementTypes, Answer))
    End If

    Dim csAnswer As Answer = Nothing
    Dim cvAnswer As Answer = Nothing

    Dim callWidthQuestion As Dimension = SourceWindow.Dimensions.FindByType(MeasurementTypes.CallWidth)
    Dim callHeightQuestion As Dimension = SourceWindow.Dimensions.FindByType(MeasurementTypes.CallHeight)

    Dim frameWidthQuestion As Dimension = SourceWindow.Dimensions.Item("Frame Width")
    Dim frameHeightQuestion As Dimension = SourceWindow.Dimensions.Item("Frame Height")
    Dim actualFrameWidth As Single = SourceWindow.Width
    Dim actualFrameHeight As Single = SourceWindow.Height

    'Transfer the current answers to the frame, as they will be overwritten below to match the catalog window
    If (SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(callWidthQuestion) = False) AndAlso (frameWidthQuestion IsNot Nothing) AndAlso (callWidthQuestion IsNot Nothing) AndAlso (callWidthQuestion.CurrentAnswer IsNot Nothing) AndAlso (callWidthQuestion.CurrentAnswer.FloatValue > 0.0!) Then
      frameWidthQuestion.SetValueAndAnsweredBy(callWidthQuestion.CurrentAnswer.FloatValue, AnsweredBy.Accepted)
    End If

    If (SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(callHeightQuestion) = False) AndAlso (frameHeightQuestion IsNot Nothing) AndAlso (callHeightQuestion IsNot Nothing) AndAlso (callHeightQuestion.CurrentAnswer IsNot Nothing) AndAlso (callHeightQuestion.CurrentAnswer.FloatValue > 0.0!) Then
      frameHeightQuestion.SetValueAndAnsweredBy(callHeightQuestion.CurrentAnswer.FloatValue, AnsweredBy.Accepted)
    End If

    cvAnswer = SharedLibrary.QnAHelpers.GetCallSizeAnswer(SourceWindow, MeasurementTypes.CallWidth, SourceWindow.Dimensions.FindByType(MeasurementTypes.CallWidth), True)
    wfSettings.EDSCallSizeAnswerSet(SourceWindow, MeasurementTypes.CallWidth, cvAnswer)

    csAnswer = SharedLibrary.QnAHelpers.GetCallSizeAnswer(SourceWindow, MeasurementTypes.CallHeight, SourceWindow.Dimensions.FindByType(MeasurementTypes.CallHeight), True)
    wfSettings.EDSCallSizeAnswerSet(SourceWindow, MeasurementTypes.CallHeight, csAnswer)

    'Reset the frame call size, as it was changed above to match the catalog window call size
    If (frameWidthQuestion IsNot Nothing) Then frameWidthQuestion.Value = actualFrameWidth
    If (frameHeightQuestion IsNot Nothing) Then frameHeightQuestion.Value = actualFrameHeight
  End Sub

  ''' <summary>
  ''' Vendor Workflows Call Sizing Business Logic
  ''' </summary>
  ''' <remarks>
  ''' Call width filtering and call height filtering share the same code.
  ''' </remarks>
  Private Sub VendorWF_CallSizeFiltering(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal wfSettings As DimensionWorkflowSettingsTS)
    ' Runs the per-dimension filter twice: call width against Desired Width, then call height
    ' against Desired Height, each -1 when unset.
    Dim tipToTipType As TipToTipTypes = SharedLibrary.GetTipToTipType(SourceWindowset)
    Dim windowsetTotalSize As Single

    windowsetTotalSize = SourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1)
    VendorWF_CallSizeFiltering(SourceWindow, SourceWindow.Dimensions("Call Width"), windowsetTotalSize, wfSettings)
    windowsetTotalSize = SourceWindowset.Dimensions.GetDimensionValue("Desired Height", -1)
    VendorWF_CallSizeFiltering(SourceWindow, SourceWindow.Dimensions("Call Height"), windowsetTotalSize, wfSettings)
  End Sub

  Private Sub VendorWF_CallSizeFilteringWindowset(ByVal SourceWindowset As AWindowset, ByVal wfSettings As DimensionWorkflowSettingsTS)
    ' The same width-then-height pass as the per-window version, applied to the window set's
    ' overall call dimensions through the simple filter.
    Const CallWidthQuestion As String = "Overall Call Width"
    Const CallHeightQuestion As String = "Overall Call Height"

    Dim windowsetTotalSize As Single = SourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1)
    VendorWF_CallSizeFiltering_Simple(SourceWindowset.Dimensions(CallWidthQuestion), windowsetTotalSize, wfSettings)

    windowsetTotalSize = SourceWindowset.Dimensions.GetDimensionValue("Desired Height", -1)
    VendorWF_CallSizeFiltering_Simple(SourceWindowset.Dimensions(CallHeightQuestion), windowsetTotalSize, wfSettings)
  End Sub

#End Region
  ''' <summary>
  ''' Only a sash pocket triggers this. Its slab width or height is first copied to every other
  ''' pocket of the main window; then the frame size is derived and written to the window set when
  ''' it differs.
  ''' </summary>
  Private Sub DimensionWF_SyncFrameFromSlab(ByVal sourceSubUnit As AWindow, ByVal dimensionType As MeasurementTypes)
    If sourceSubUnit Is Nothing Then Return
    If (sourceSubUnit.SubUnitType <> SubUnitTypes.SashPocket) Then Return
    Dim parentWindow As AWindow = SharedLibrary.GetMainWindow(sourceSubUnit)
    Dim sashOrPanelList As WindowList = parentWindow.SubUnits.GetByType(SubUnitTypes.SashPocket)
    For Each po As AWindow In sashOrPanelList
      If (po Is sourceSubUnit) Then Continue For
      Select Case dimensionType
        Case MeasurementTypes.Width
          SharedLibrary.QnAHelpers.SetDimensionValue(po, "Slab Width", sourceSubUnit.Width)
        Case MeasurementTypes.Height
          SharedLibrary.QnAHelpers.SetDimensionValue(po, "Slab Height", sourceSubUnit.Height)
      End Select
    Next

    Dim callSizeQA As Dimension = sourceSubUnit.Dimensions.FindByType(dimensionType)
    Dim FrameCallSizeQA As Dimension = parentWindow.Dimensions.FindByType(dimensionType)
    If (callSizeQA IsNot Nothing) AndAlso (FrameCallSizeQA IsNot Nothing) Then
      Dim actualCallSize As Single
      Dim offSetPerSubunit As Single
      Dim offSetPerSubunit2 As Single
      Dim OffsetSettingsOfSubUnits As OffsetSettings = GetSubUnitOffsetSettings(parentWindow, sourceSubUnit)
      Dim OffsetSettingsOfFrame As New OffsetSettings
      OffsetSettingsOfFrame = SharedLibrary.QnAHelpers.DoorVendorWF_GetQADimensionOffsets(parentWindow, SharedLibrary.QnAHelpers.VendorWFOffsetTypes.FrameCalls)
      ' The initial 2 and 0 remain only when dimensionType is neither Width nor Height.
      offSetPerSubunit = 2
      offSetPerSubunit2 = 0
      Select Case dimensionType
        Case MeasurementTypes.Width
          offSetPerSubunit = OffsetSettingsOfSubUnits.WidthOffset
          offSetPerSubunit2 = OffsetSettingsOfFrame.WidthOffset
        Case MeasurementTypes.Height
          offSetPerSubunit = OffsetSettingsOfSubUnits.HeightOffset
          offSetPerSubunit2 = OffsetSettingsOfFrame.HeightOffset
      End Select

      actualCallSize = callSizeQA.Value
      actualCallSize += offSetPerSubunit2
      If dimensionType = MeasurementTypes.Width Then
        ' Width = (slab call + frame offset) × pocket count + special slab offset + subunit
        ' offset. For example, (30 + 1) × 2 + 0.5 + 2 = 64.5. Height gets no multiplication or
        ' special offset, for example 80 + 1 + 2 = 83.
        actualCallSize = actualCallSize * sashOrPanelList.Count 'Overall width- offset due to number of sashes  * callsize of slab
        actualCallSize += GetSpecialSlabOffsetValue(parentWindow, 0.0!) 'Adds the special slab offset for the frame
      End If
      actualCallSize += offSetPerSubunit
      ' Nothing is written for a non-positive result, for a missing window set, or when the value
      ' already matches, which avoids a redundant tracked change.
      If actualCallSize > 0 AndAlso Not (parentWindow.ParentWindowset Is Nothing) Then
        Select Case dimensionType
          Case MeasurementTypes.Width
            If parentWindow.ParentWindowset.Width <> actualCallSize Then
              parentWindow.ParentWindowset.TrackDimensionChange(parentWindow.ParentWindowset.Dimensions("Overall Frame Width"), actualCallSize, AnsweredBy.Accepted)
            End If
          Case MeasurementTypes.Height
            If parentWindow.ParentWindowset.Height <> actualCallSize Then
              parentWindow.ParentWindowset.TrackDimensionChange(parentWindow.ParentWindowset.Dimensions("Overall Frame Height"), actualCallSize, AnsweredBy.Accepted)
            End If
        End Select
      End If
    End If

  End Sub

  ''' <summary>
  ''' Valid only when the window, its window set and its window group all exist and the group holds
  ''' at most one window set; any missing parent gives False.
  ''' </summary>
  Private Overloads Function VendorWF_ConfigurationValid(ByVal sourceWindow As AWindow) As Boolean
    If sourceWindow Is Nothing Then
      Return False
    End If
    Return (VendorWF_ConfigurationValid(sourceWindow.ParentWindowset))
  End Function

  Private Overloads Function VendorWF_ConfigurationValid(ByVal sourceWindowset As AWindowset) As Boolean
    If sourceWindowset Is Nothing Then
      Return False
    End If
    Return (VendorWF_ConfigurationValid(sourceWindowset.ParentWindowGroup))
  End Function

  Private Overloads Function VendorWF_ConfigurationValid(ByVal sourceWindowGroup As AWindowGroup) As Boolean
    If sourceWindowGroup Is Nothing Then
      Return False
    End If

    Return (sourceWindowGroup.WindowSets.Count <= 1)
  End Function

  ''' <summary>
  ''' Applies only to a window set with exactly one window. Each frame dimension is filtered only
  ''' when its desired counterpart is positive, so an unset (-1) desired size leaves that dimension
  ''' untouched.
  ''' </summary>
  Private Sub InHomeWF_StandardWindowDimensionFiltering(ByVal sourceWindowset As AWindowset, ByVal sourceWindow As AWindow)
    If (sourceWindowset.Windows.Count <> 1) Then Exit Sub

    Dim desiredSize As Single

    desiredSize = sourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1)
    If desiredSize > 0 Then
      SharedLibrary.QnAHelpers.Filter(sourceWindow, "Frame Width", True, True)
    End If

    desiredSize = sourceWindowset.Dimensions.GetDimensionValue("Desired Height", -1)
    If desiredSize > 0 Then
      SharedLibrary.QnAHelpers.Filter(sourceWindow, "Frame Height", True, True)
    End If
  End Sub

End Class
