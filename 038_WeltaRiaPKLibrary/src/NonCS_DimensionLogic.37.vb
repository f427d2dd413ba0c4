Imports System.Globalization
Imports ZALDETIA.CommonLibrary

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Dimension Workflow"


#Region "Apply Nomenclature Dimensions"

    Private Function ApplyNomenclatureDesiredSize(ByVal args As ApplyNomenclatureDimensionsParameters) As Boolean
        Dim sourceWindowset As AWindowset = args.WindowGroup.WindowSets(0)

        'Get choice measurement type, desired width and height
        Dim measurementType = sourceWindowset.Dimensions("TipToTip Measurement Type")
        Dim desiredWidth = sourceWindowset.Dimensions("Desired Width")
        Dim desiredHeight = sourceWindowset.Dimensions("Desired Height")
        Dim desiredTipToTipWidth = sourceWindowset.Dimensions("Desired TipToTip Width")
        Dim desiredTipToTipHeight = sourceWindowset.Dimensions("Desired TipToTip Height")

        ' All five choice dimensions must exist, even when the nomenclature supplies only one
        ' size, because the later writes may target either the frame-size or the tip-to-tip pair.
        If measurementType Is Nothing OrElse desiredWidth Is Nothing OrElse desiredHeight Is Nothing OrElse desiredTipToTipWidth Is Nothing OrElse desiredTipToTipHeight Is Nothing Then
            Return False
        End If

        'Get nomenclature measurement type, desired width and height
        Dim nomenclatureMeasurementType As Dimension = args.NomenclatureDimensions("TipToTip Measurement Type")
        Dim nomenclatureDesiredWidth As Dimension = args.NomenclatureDimensions("Desired Width")
        Dim nomenclatureDesiredHeight As Dimension = args.NomenclatureDimensions("Desired Height")

        Dim usingFrameSize As Boolean = False

        Dim switchBetweenFeetInches As Boolean = False
        'If the manufacturer sent a different unit of measure for the nomenclature
        If sourceWindowset.DataAccess.BackendMeasurementType <> args.NomenclatureUnitOfMeasure Then
            ' Conversion runs only when the nomenclature unit differs from the backend unit. Feet
            ' nomenclature is converted from inches to millimetres. Any other differing unit is
            ' taken as millimetres and converted to inches. Exactly one of the two flags can be
            ' True.
            switchBetweenFeetInches = (args.NomenclatureUnitOfMeasure = ManufacturerMeasurementTypes.Feet)
            usingFrameSize = Not switchBetweenFeetInches
        End If

        'TFS99882 - feet/inches nomenclature
        Dim preferredMeasureType As String = Nothing
        ' Stays True unless an answered nomenclature type names something other than "Frame Size".
        ' A missing or unanswered type therefore writes to Desired Width/Height, not the
        ' tip-to-tip dimensions.
        Dim frameSizePreferred As Boolean = True
        'Nomenclature measurement type is not null
        If nomenclatureMeasurementType IsNot Nothing AndAlso Not nomenclatureMeasurementType.IsNotAnswered(True) Then
            preferredMeasureType = nomenclatureMeasurementType.CurrentAnswerBackendName
            'The measuretype is not 'Frame Size'
            If preferredMeasureType <> "Frame Size" Then
                frameSizePreferred = False
            End If
        End If

        'TFS30027
        If preferredMeasureType Is Nothing AndAlso args.ApplyDefaults Then
            preferredMeasureType = "Frame Size"
        End If

        'Set measurement type if it was in the XML
        If preferredMeasureType IsNot Nothing Then
            ' The named answer must exist on the choice and be visible. Otherwise nothing is sized
            ' and the method returns False, but only after the measurement type check. No width or
            ' height has been written at this point.
            Dim frameSize As Answer = measurementType.Answers(preferredMeasureType)
            If frameSize IsNot Nothing AndAlso frameSize.Visible Then
                If Not measurementType.CurrentAnswer.Equals(frameSize) Then
                    sourceWindowset.TrackDimensionChange(measurementType, frameSize, AnsweredBy.Nomenclature)
                End If
                'Remove failed dimension
                If nomenclatureMeasurementType IsNot Nothing Then
                    ' Once the measurement type is applied, its nomenclature dimension is no
                    ' longer reported as failed.
                    args.FailedDimensions.Remove(nomenclatureMeasurementType)
                End If
            Else
                Return False
            End If
        End If

        'Setup desired width and height
        Dim newWidth As Single = -1.0F
        ' -1 marks "no size from nomenclature". A nomenclature value can never stay -1, because
        ' anything at or below zero returns False first, so the later default and write steps can
        ' rely on it.
        Dim newHeight As Single = -1.0F
        Dim defaults As List(Of Tuple(Of FullAttributeRecord, Integer)) = Nothing
        Dim defaultOffset As OffsetSettings = Nothing

        If nomenclatureDesiredWidth IsNot Nothing AndAlso Not nomenclatureDesiredWidth.IsNotAnswered(True) Then
            newWidth = nomenclatureDesiredWidth.Value


            'the nomenclature units of measure are not feet/inches - the choices are.
            If usingFrameSize Then
                newWidth = GeneralMath.ConvertMillimetersToInches(newWidth)

            ElseIf switchBetweenFeetInches Then
                newWidth = GeneralMath.ConvertInchesToMillimeters(newWidth)
            End If

            'See if the desired width is 0
            If newWidth <= 0.0F OrElse ValidFreeNumericDimensionInput(newWidth) = False Then
                'Can't set a dimension to 0
                Return False
            End If
        End If

        If nomenclatureDesiredHeight IsNot Nothing AndAlso Not nomenclatureDesiredHeight.IsNotAnswered(True) Then
            newHeight = nomenclatureDesiredHeight.Value

            'the nomenclature units of measure are not feet/inches - the choices are.
            If usingFrameSize Then
                newHeight = GeneralMath.ConvertMillimetersToInches(newHeight)

            ElseIf switchBetweenFeetInches Then
                newHeight = GeneralMath.ConvertInchesToMillimeters(newHeight)
            End If

            'See if the desired height is 0
            If newHeight <= 0.0F OrElse ValidFreeNumericDimensionInput(newHeight) = False Then
                'Can't set a dimension to 0
                Return False
            End If
        End If
        ' Defaults apply only with ApplyDefaults. Otherwise a size missing from the nomenclature
        ' leaves its dimension untouched.
        If newWidth = -1.0F AndAlso args.ApplyDefaults Then

            Dim defaultWidth = LoadNomenclatureDimensionDefault(sourceWindowset, desiredWidth.BackendName, defaults)
            Dim parsedVal As Single

            ' Parsed with the invariant culture, so a default such as "40.5" reads the same under
            ' any regional settings.
            If Not String.IsNullOrEmpty(defaultWidth) AndAlso Single.TryParse(defaultWidth, NumberStyles.Float, CultureInfo.InvariantCulture, parsedVal) Then
                newWidth = parsedVal
            Else
                ' Fallback used only when no default record parses. The constant depends on the
                ' backend unit. Default values are not converted and are not passed through
                ' ValidFreeNumericDimensionInput.
                newWidth = 40
                If sourceWindowset.DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.Metric Then
                    newWidth = 2000
                End If
            End If

        End If

        If newHeight = -1.0F AndAlso args.ApplyDefaults Then

            Dim defaultHeight = LoadNomenclatureDimensionDefault(sourceWindowset, desiredHeight.BackendName, defaults)
            Dim parsedVal As Single

            If Not String.IsNullOrEmpty(defaultHeight) AndAlso Single.TryParse(defaultHeight, NumberStyles.Float, CultureInfo.InvariantCulture, parsedVal) Then
                newHeight = parsedVal
            Else
                newHeight = 60
                If sourceWindowset.DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.Metric Then
                    newHeight = 3000
                End If
            End If

        End If

        ' frameSizePreferred chooses between the frame-size and tip-to-tip target for each size
        ' that was found or defaulted.
        If newWidth <> -1.0F Then
            If frameSizePreferred Then
                sourceWindowset.TrackDimensionChange(desiredWidth, newWidth, AnsweredBy.Nomenclature)
            Else
                sourceWindowset.TrackDimensionChange(desiredTipToTipWidth, newWidth, AnsweredBy.Nomenclature)
            End If
        End If

        If newHeight <> -1.0F Then
            If frameSizePreferred Then
                sourceWindowset.TrackDimensionChange(desiredHeight, newHeight, AnsweredBy.Nomenclature)
            Else
                sourceWindowset.TrackDimensionChange(desiredTipToTipHeight, newHeight, AnsweredBy.Nomenclature)
            End If
        End If

        Return True
    End Function

    Private Sub ApplyInStoreNomenclatureDimensions(ByVal args As ApplyNomenclatureDimensionsParameters, ByVal wfSettings As DimensionWorkflowSettingsTS)
        Dim sourceWindowset As AWindowset = args.WindowGroup.WindowSets(0)

        If sourceWindowset Is Nothing Then
            Return
        End If

        Dim currentTolerance As Single = 0.0F
        Dim usingTolerance As Boolean = False
        Dim toleranceNomenclature As Boolean = False
        Dim overallWidth As Single
        Dim overallHeight As Single

        'Determine the tolerance for the product search
        DetermineProductSearchCallSizeTolerance(args, currentTolerance, usingTolerance, wfSettings)

        'Determine whether we can use custom window sizes and mulls
        Dim successFullProductSearch As Boolean = Not usingTolerance

        'Use the search tolerance while applying the sizes
        Dim designTolerance As Single = wfSettings.DesiredSizeTolerance
        ' The search tolerance replaces the design tolerance only for the sizing calls below. It
        ' is put back before the failed dimensions are handled.
        wfSettings.DesiredSizeTolerance = currentTolerance

        'Read the desired size from the nomenclatures
        If DetermineNomenclatureDesiredSize(args, overallHeight, overallWidth) OrElse (Not args.ApplyDefaults AndAlso overallHeight > 0) Then
            ' Without defaults, a positive height read from the nomenclature is enough to try
            ' sizing, even when DetermineNomenclatureDesiredSize reports failure. Structures not
            ' listed here leave toleranceNomenclature False.
            Select Case DetermineDoorProductStructure(sourceWindowset)
                Case DoorProductStructure.DoorSidelite, DoorProductStructure.SideliteDoor, DoorProductStructure.SideliteDoorSidelite
                    'Determine what sizes CAD can handle based on tolerance
                    toleranceNomenclature = ApplyInStoreNomenclatureDimensionsDoorSidelite(args, sourceWindowset, overallHeight, overallWidth, successFullProductSearch, wfSettings)
                Case DoorProductStructure.MultiWideWindows, DoorProductStructure.MultiHighWindows
                    toleranceNomenclature = ApplyInStoreNomenclatureDimensionsMultiWideWindow(args, sourceWindowset, overallHeight, overallWidth, successFullProductSearch, wfSettings)
                Case DoorProductStructure.Door, DoorProductStructure.Sidelite, DoorProductStructure.SingleWindow
                    toleranceNomenclature = ApplyInStoreNomenclatureDimensionsSingleUnit(args, sourceWindowset, overallHeight, overallWidth, successFullProductSearch, wfSettings)
            End Select
        End If

        'Set the tolerance back to original
        wfSettings.DesiredSizeTolerance = designTolerance

        ' When defaults are off, the size dimensions are cleared from the failed list even if no
        ' sizing branch succeeded.
        If toleranceNomenclature OrElse Not args.ApplyDefaults Then
            'Remove failed dimension
            Dim dimHelper = args.NomenclatureDimensions("Desired Width")
            If dimHelper IsNot Nothing Then args.FailedDimensions.Remove(dimHelper)

            dimHelper = args.NomenclatureDimensions("Desired Height")
            If dimHelper IsNot Nothing Then args.FailedDimensions.Remove(dimHelper)
            dimHelper = args.NomenclatureDimensions("Tolerance")
            If dimHelper IsNot Nothing Then args.FailedDimensions.Remove(dimHelper)
        End If

    End Sub

    ''' <summary>
    ''' The order of attempts is: call sizes the manufacturer provided, then the best standard call
    ''' width, then the first visible custom call width. If the window has no visible Call Width,
    ''' the frame size from the nomenclature is used instead. If nomenclature call sizes were
    ''' provided but could not be set, none of the other attempts run.
    ''' </summary>
    Private Function ApplyInStoreNomenclatureDimensionsSingleUnit(ByVal args As ApplyNomenclatureDimensionsParameters, ByVal SourceWindowset As AWindowset, ByVal DesiredWidth As Single, _
                                                                  ByVal DesiredHeight As Single, ByVal ToleranceSearch As Boolean, ByVal wfSettings As DimensionWorkflowSettingsTS) As Boolean
        Dim setSizesSuccessful As Boolean = False

        'Determine the product configuration for this windowset
        Dim desiredNomenclatureCallSizes As Boolean = False
        Dim dwSettings = DimensionWorkflowSettingsTS.GetSettings(args.WindowGroup)

        'If the manufacturer provided the desired call sizes, set those
        If SetWindowsetCallSizes(SourceWindowset, DesiredWidth, DesiredHeight, desiredNomenclatureCallSizes, wfSettings) = True Then
            setSizesSuccessful = True
        ElseIf desiredNomenclatureCallSizes = False Then
            'Start with properties and set to the closest frame size higher than the desired width and height
            Dim window = SourceWindowset.Windows(0)
            Dim callWidth = window.Dimensions("Call Width")
            If callWidth IsNot Nothing AndAlso callWidth.Visible Then
                Dim bestAnswer = GetBestDimAnswer(callWidth, DesiredWidth, dwSettings, True)
                If bestAnswer IsNot Nothing Then
                    'So we're able to use a standard width higher than the desired width
                    window.TrackDimensionChange(callWidth, bestAnswer, AnsweredBy.Nomenclature)
                    'Set the window size
                    SourceWindowset.FillWindowsWrap()

                    'Try to set the height
                    If SetHeightForProductSearch(SourceWindowset, DesiredHeight) AndAlso TestDesiredSize(SourceWindowset, _
                                DesiredWidth, DesiredHeight, wfSettings) = True Then
                        setSizesSuccessful = True
                    End If
                Else
                    'Choose first custom answer
                    Dim customWidthAnswer As Answer = Nothing
                    ' Takes the first visible custom answer in the order the answers are listed,
                    ' not the one closest to the desired width.
                    For Each answer As Answer In callWidth.Answers
                        If answer.Visible AndAlso SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(answer) Then
                            customWidthAnswer = answer
                            Exit For
                        End If
                    Next

                    If customWidthAnswer IsNot Nothing Then
                        'Use the custom width answer
                        window.TrackDimensionChange(callWidth, customWidthAnswer, AnsweredBy.Nomenclature)
                        'Set the window size
                        SourceWindowset.FillWindowsWrap()

                        'Keep track of whether or not we set the measurement types
                        Dim wsMeasType As String = String.Empty

                        'The window isn't configured to use a standard answer from properties, so try and set it to
                        '   the frame size from nomenclature
                        SetWSMeasType(SourceWindowset, args.NomenclatureDimensions, "Frame Size", wsMeasType)

                        'Set the window widths
                        SetOverallDimension(SourceWindowset, DesiredWidth, wsMeasType, "Width")

                        'Try to set the height
                        If SetHeightForProductSearch(SourceWindowset, DesiredHeight) AndAlso TestDesiredSize(SourceWindowset, _
                                        DesiredWidth, DesiredHeight, wfSettings) = True Then
                            setSizesSuccessful = True
                        End If
                    End If
                End If
            Else
                'The window isn't configured to use a standard answer from properties, so try and set it to
                '   the frame size from nomenclature
                Dim wsMeasType As String = String.Empty
                'Keep track of whether or not we set the measurement types
                SetWSMeasType(SourceWindowset, args.NomenclatureDimensions, "Frame Size", wsMeasType)

                'Set the window widths
                SetOverallDimension(SourceWindowset, DesiredWidth, wsMeasType, "Width")

                'Try to set the height
                If SetHeightForProductSearch(SourceWindowset, DesiredHeight) AndAlso TestDesiredSize(SourceWindowset, _
                        DesiredWidth, DesiredHeight, wfSettings) = True Then
                    setSizesSuccessful = True
                End If
            End If
        End If

        Return setSizesSuccessful
    End Function

    Private Function ApplyInStoreNomenclatureDimensionsDoorSidelite(ByVal args As ApplyNomenclatureDimensionsParameters, ByVal SourceWindowset As AWindowset, ByVal DesiredWidth As Single, _
                                                                  ByVal DesiredHeight As Single, ByVal ToleranceSearch As Boolean, ByVal wfSettings As DimensionWorkflowSettingsTS) As Boolean
        Dim setSizesSuccessful As Boolean = False
        Dim usingStructure As Boolean = True


        'Determine the product configuration for this windowset
        Dim [structure] As DoorProductStructure = DetermineDoorProductStructure(SourceWindowset)
        ' Window positions depend on the structure. The door is index 0 only for DoorSidelite. For
        ' the other structures the first sidelite comes first. SideliteDoorSidelite needs three
        ' windows.
        Dim door As AWindow = Nothing, sidelite1 As AWindow = Nothing, sidelite2 As AWindow = Nothing


        '1021378: Set up windows based on the structure
        Select Case [structure]


            Case DoorProductStructure.DoorSidelite

                door = SourceWindowset.Windows(0)
                sidelite1 = SourceWindowset.Windows(1)


            Case DoorProductStructure.SideliteDoor

                sidelite1 = SourceWindowset.Windows(0)
                door = SourceWindowset.Windows(1)


            Case DoorProductStructure.SideliteDoorSidelite

                sidelite1 = SourceWindowset.Windows(0)
                door = SourceWindowset.Windows(1)
                sidelite2 = SourceWindowset.Windows(2)

            Case Else
                usingStructure = False
        End Select


        '1021378: Select the call sizes of the windows in order to accommodate the desired sizes


        If usingStructure AndAlso SelectCallSizesForDoorSideliteProductSearch(args, door, sidelite1, sidelite2, DesiredWidth, DesiredHeight, ToleranceSearch, wfSettings) Then


            ' The redraw must come before start Ys are computed. CalculateStartYs runs only when
            ' DrawMe does not already update them.
            args.WindowGroup.DrawMe()

            If Not args.WindowGroup.DrawMeUpdatesStartYs Then
                args.WindowGroup.CalculateStartYs()
            End If


            setSizesSuccessful = True
        End If


        Return setSizesSuccessful
    End Function

    Private Function ApplyInStoreNomenclatureDimensionsMultiWideWindow(ByVal args As ApplyNomenclatureDimensionsParameters, ByVal SourceWindowset As AWindowset, ByVal DesiredWidth As Single, _
                                                        ByVal DesiredHeight As Single, ByVal ToleranceSearch As Boolean, ByVal wfSettings As DimensionWorkflowSettingsTS) As Boolean

        Dim tolerance As Single

        'If a tolerance is specified, we can't change the window sizes
        tolerance = wfSettings.DesiredSizeTolerance / 2

        Dim tipToTipDim As Dimension = SourceWindowset.Dimensions("TipToTip Measurement Type")
        Dim tipToTipType As TipToTipTypes = GetTipToTipType(tipToTipDim)

        Dim successfulDrawing As Boolean = False
        'Check the mulltype and call widths (check for angle or empty), mulloptions, standard or custom widths to
        '   determine how flexible a multi-wide windowset is....
        Dim callWidth As Dimension = Nothing
        Dim callHeight As Dimension = Nothing

        '1952: If multiwide, and just call sizes are changing
        'First, check whether they are set to overall call sizes
        Dim usingOverallSizes As Boolean = True
        ' Fills callWidth and callHeight by reference. The tip-to-tip call size path is taken only
        ' when the width dimension it returns exists and is visible.
        GetOverallCallSizes(SourceWindowset, callWidth, callHeight, usingOverallSizes)
        Dim usingTipToTipWindowCallSizes As Boolean = (callWidth IsNot Nothing AndAlso callWidth.Visible)

        If args.ApplyDefaults Then

            If usingTipToTipWindowCallSizes Then

                'First, try to change the call width and height of any custom mulls/sidelites - TFS2268
                Dim widthChanged As Boolean = False
                Dim heightChanged As Boolean = False
                Dim widthSet As Boolean = SetWindowsetCallSizeDimension(SourceWindowset, callWidth, DesiredWidth, wfSettings.DesiredSizeTolerance, widthChanged)
                Dim heightSet As Boolean = SetWindowsetCallSizeDimension(SourceWindowset, callHeight, DesiredHeight, wfSettings.DesiredSizeTolerance, heightChanged)

                ' Both set means done. If each side was either set or at least changed, the result
                ' is tested and may be adjusted. If either side was neither set nor changed, the
                ' attempt fails.
                If widthSet AndAlso heightSet Then
                    successfulDrawing = True
                ElseIf (widthSet OrElse widthChanged) AndAlso (heightSet OrElse heightChanged) Then
                    'Do a product search for the call width, mull types and mull sizes
                    'Test the desired width and height
                    Dim needsAdjustment As Boolean = False
                    successfulDrawing = TestDesiredSize(SourceWindowset, DesiredWidth, DesiredHeight, wfSettings, needsAdjustment)
                    If needsAdjustment AndAlso AdjustDesiredSizeDuringProductSearch(args, True) Then
                        ' After an adjustment, success also needs a positive width and height and
                        ' no remaining hard limitation.
                        successfulDrawing = SourceWindowset.Width > 0 AndAlso SourceWindowset.Height > 0 AndAlso Not HasHardLimitationsDuringProductSearch(args.WindowGroup)
                    End If
                Else
                    successfulDrawing = False
                End If
            ElseIf SourceWindowset.ProductConfiguration = ProductConfigurations.MultipleWideDominantLeft OrElse SourceWindowset.ProductConfiguration = ProductConfigurations.MultipleWideDominantRight Then

                'Set the windowset height and width dimensions.
                If (GetOverallWidthDimension(SourceWindowset, tipToTipType).Value = DesiredWidth AndAlso GetOverallHeightDimension(SourceWindowset, tipToTipType).Value = DesiredHeight) Then
                    'Successful draw - but if there's a limitation on the windowset on reduce call sizes, this one still isn't right.
                    successfulDrawing = Not HasHardLimitationsDuringProductSearch(args.WindowGroup)

                    ' The dominant and complex configurations change no sizes. They succeed only
                    ' when the overall width and height already equal the desired values exactly
                    ' (float equality), and even then only if no hard limitation remains or a
                    ' tolerance-driven adjustment clears it.
                    If Not successfulDrawing Then
                        If ToleranceSearch AndAlso AdjustDesiredSizeDuringProductSearch(args, True) Then
                            successfulDrawing = SourceWindowset.Width > 0 AndAlso SourceWindowset.Height > 0 AndAlso Not HasHardLimitationsDuringProductSearch(args.WindowGroup)
                        End If
                    End If
                End If
            ElseIf SourceWindowset.ProductConfiguration = ProductConfigurations.ComplexOddLeft Then


                'Set the windowset height and width dimensions.
                If (GetOverallWidthDimension(SourceWindowset, tipToTipType).Value = DesiredWidth AndAlso GetOverallHeightDimension(SourceWindowset, tipToTipType).Value = DesiredHeight) Then
                    'Successful draw - but if there's a limitation on the windowset on reduce call sizes, this one still isn't right.
                    successfulDrawing = Not HasHardLimitationsDuringProductSearch(args.WindowGroup)

                    If Not successfulDrawing Then
                        If ToleranceSearch AndAlso AdjustDesiredSizeDuringProductSearch(args, True) Then
                            successfulDrawing = SourceWindowset.Width > 0 AndAlso SourceWindowset.Height > 0 AndAlso Not HasHardLimitationsDuringProductSearch(args.WindowGroup)
                        End If
                    End If
                End If
            ElseIf SourceWindowset.ProductConfiguration = ProductConfigurations.ComplexOddRight Then


                'Set the windowset height and width dimensions.
                If (GetOverallWidthDimension(SourceWindowset, tipToTipType).Value = DesiredWidth AndAlso GetOverallHeightDimension(SourceWindowset, tipToTipType).Value = DesiredHeight) Then
                    'Successful draw - but if there's a limitation on the windowset on reduce call sizes, this one still isn't right.
                    successfulDrawing = Not HasHardLimitationsDuringProductSearch(args.WindowGroup)

                    If Not successfulDrawing Then
                        If ToleranceSearch AndAlso AdjustDesiredSizeDuringProductSearch(args, True) Then
                            successfulDrawing = SourceWindowset.Width > 0 AndAlso SourceWindowset.Height > 0 AndAlso Not HasHardLimitationsDuringProductSearch(args.WindowGroup)
                        End If
                    End If
                End If
            Else
                'Use standard and custom mulls to make the windowset the correct size

                'Store the mulltype, mulloption and width before doing any changes, in case the change doesn't work out
                Dim mullAnchor As MullAnswer = TryCast(SourceWindowset.Mulls(0).CurrentAnswer, MullAnswer)
                ' Mull state is saved before any change, so the fallback below can put the first
                ' mull back when the standard-size attempts fail.
                Dim origMullType As MullTypes = SourceWindowset.Mulls(0).MullType
                Dim origMullOption As MullOption = SourceWindowset.Mulls(0).SelectedMullOption
                Dim origMullCustomWidthSize As Single = SourceWindowset.Mulls(0).Width

                'Try to use the mulloptions to get the widthdesire
                Dim mullType As MullTypes = Nothing
                ' Nothing gives 0 here, and 0 means "no mull option": it is applied only when it
                ' is non-zero.
                Dim mullOptionID As Integer = Nothing

                '1447: The window are of the same size as the window set.  Set the product configuration size first.
                Dim bestWindowAnswer As Answer = GetBestStandardWindowAnswer(SourceWindowset, "Call Width", DesiredWidth)
                Dim targetAnswerSet As Boolean = bestWindowAnswer IsNot Nothing AndAlso SetStandardWindowSizes(SourceWindowset, bestWindowAnswer, "Call Width")

                If targetAnswerSet Then
                    'If we can fill the windowset with the desired height and width
                    If SetHeightForProductSearch(SourceWindowset, DesiredHeight) Then
                        successfulDrawing = TestDesiredSize(SourceWindowset, DesiredWidth, DesiredHeight, wfSettings)


                        'Determine whether the custom mull width is available.
                        If Not successfulDrawing And Not SourceWindowset.Mulls(0).Locked Then

                            ' The width left for mulls is the desired width minus every window
                            ' width. For example, desired 100 with two windows of 48 leaves 4.
                            Dim remainingMullWidth As Single = DesiredWidth

                            For Each window As AWindow In SourceWindowset.Windows
                                remainingMullWidth -= window.Width
                            Next

                            'Use the standard mulls where the custom mull width can be used.
                            Dim closestMullTypes As New List(Of MullTypes)
                            Dim closestMullOptions As New List(Of Integer)
                            Dim closestSideLiteIDs As New List(Of Guid)

                            ' Tries standard mulls until one fits or ApplyNextStandardMull returns
                            ' False. The mullType and mullOptionID it leaves are then used for the
                            ' custom-width attempt.
                            While Not successfulDrawing AndAlso ApplyNextStandardMull(SourceWindowset, closestMullTypes, closestMullOptions, closestSideLiteIDs, mullType, mullOptionID, remainingMullWidth)
                                successfulDrawing = TestDesiredSize(SourceWindowset, DesiredWidth, DesiredHeight, wfSettings)
                            End While


                            If Not successfulDrawing AndAlso mullType <> MullTypes.NoMull Then

                                ApplyMullType(SourceWindowset, mullType)

                                If mullOptionID <> 0 Then
                                    ApplyMullOption(SourceWindowset, mullOptionID)
                                End If

                                'Only change the custom width if the custom width will help decrease the windowset size.
                                Dim customWidth As Single = SetMullSizeToIncrement(SourceWindowset, remainingMullWidth / (SourceWindowset.NumberWide - 1))

                                ' The remaining width is shared across the NumberWide - 1 mulls
                                ' and snapped to the mull increment. For example, 4 left over
                                ' three windows gives two mulls of 2 before snapping.
                                ApplyMullCustomWidth(SourceWindowset, customWidth)

                                successfulDrawing = TestDesiredSize(SourceWindowset, DesiredWidth, DesiredHeight, wfSettings)
                            End If
                        End If
                    End If
                End If

                If Not successfulDrawing Then

                    'Go back to the previous mull configuration
                    ApplyMullType(SourceWindowset, origMullType)

                    ' A standard width is restored when the saved answer was a MullAnswer.
                    ' Otherwise the saved custom width is restored.
                    If origMullOption IsNot Nothing Then
                        ApplyMullOption(SourceWindowset, origMullOption.MullID)
                    End If

                    If mullAnchor IsNot Nothing Then
                        ApplyMullStandardWidth(SourceWindowset, mullAnchor)
                    Else
                        ApplyMullCustomWidth(SourceWindowset, origMullCustomWidthSize)
                    End If

                    'If all else fails, set the window size to custom and set its width
                    Dim customCallWidth As Boolean = SetWindowToCustom(SourceWindowset, "Call Width", DesiredWidth)
                    Dim customCallHeight As Boolean = False

                    ' customCallHeight becomes True only when a standard call height failed and a
                    ' custom one was set. When Call Height is not visible, the height goes custom
                    ' but this flag stays False.
                    Dim heightSet As Boolean = SetHeightForProductSearch(SourceWindowset, DesiredHeight, customCallHeight)


                    'Keep the mulltype the same, go through the different mull sizes that can work here, and try
                    '   to find one that fits.
                    If customCallWidth AndAlso heightSet Then
                        'Test the desired size

                        successfulDrawing = SetAndTestCustomSizes(SourceWindowset, DesiredWidth, DesiredHeight, customCallHeight, wfSettings)

                        'Go through all of the standard mulls, try setting the customcallsize
                        If Not successfulDrawing And Not SourceWindowset.Mulls(0).Locked Then
                            'Use the standard mulls where the custom mull width can be used.
                            Dim closestMullTypes As New List(Of MullTypes)
                            Dim closestMullOptions As New List(Of Integer)
                            Dim closestSideLiteIDs As New List(Of Guid)

                            ' Single.MaxValue lifts the remaining-width limit for this second pass
                            ' over the standard mulls.
                            While Not successfulDrawing AndAlso ApplyNextStandardMull(SourceWindowset, closestMullTypes, closestMullOptions, closestSideLiteIDs, mullType, mullOptionID, Single.MaxValue)
                                successfulDrawing = SetAndTestCustomSizes(SourceWindowset, DesiredWidth, DesiredHeight, customCallHeight, wfSettings)
                            End While

                            If Not successfulDrawing And mullType <> MullTypes.NoMull Then
                                ApplyMullType(SourceWindowset, mullType)

                                If mullOptionID <> 0 Then
                                    ApplyMullOption(SourceWindowset, mullOptionID)
                                End If

                                'Go through all of the possible mull sizes and try to hit the desired width
                                'Do this until we run out of mull sizes 
                                For Each width As Single In GetCustomMullWidthsToTry()
                                    ' Only widths strictly between the mull's MinValue and
                                    ' MaxValue are tried. The bounds themselves are skipped.
                                    If SourceWindowset.Mulls(0).MinValue < width AndAlso width < SourceWindowset.Mulls(0).MaxValue Then
                                        ApplyMullCustomWidth(SourceWindowset, width)
                                        successfulDrawing = SetAndTestCustomSizes(SourceWindowset, DesiredWidth, DesiredHeight, customCallHeight, wfSettings)
                                        If successfulDrawing Then Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Without defaults, the windowset is redrawn even when sizing failed. The other defaults
        ' are applied only when ApplyDefaults is set.
        If successfulDrawing OrElse Not args.ApplyDefaults Then
            If args.ApplyDefaults Then
                SetOtherDimensionDefaults(Nothing, args)
            End If

            ' A zero width or height is not drawn.
            If SourceWindowset.Width > 0 AndAlso SourceWindowset.Height > 0 Then
                'Redraw the windows
                args.WindowGroup.DrawMe()

                If Not args.WindowGroup.DrawMeUpdatesStartYs Then
                    args.WindowGroup.CalculateStartYs()
                End If
            End If
        End If

        Return successfulDrawing
    End Function

    ''' <summary>
    ''' Tries the best standard call height first, then a custom call height. UsedCustomCallSize is
    ''' set only on the path that follows a visible Call Height.
    ''' </summary>
    Private Function SetHeightForProductSearch(ByVal SourceWindowset As AWindowset, ByVal DesiredHeight As Single, Optional ByRef UsedCustomCallSize As Boolean = False) As Boolean
        Dim successful As Boolean = False
        Dim callHeight As Dimension

        callHeight = SourceWindowset.Windows(0).Dimensions("Call Height")
        If callHeight IsNot Nothing AndAlso callHeight.Visible Then
            Dim bestHeightAnswer As Answer = GetBestStandardWindowAnswer(SourceWindowset, "Call Height", DesiredHeight)

            'For the full window size using properties, try setting the extremity answers.  If that fails,
            '   set the height of the windows to custom and the height of the windowset.  Use the standard
            '   mull lists and try the other mull sizes.  If these fail, then it fails.
            If bestHeightAnswer IsNot Nothing AndAlso SetStandardWindowSizes(SourceWindowset, bestHeightAnswer, "Call Height") Then
                successful = True
            Else
                successful = SetWindowToCustom(SourceWindowset, "Call Height", DesiredHeight)
                UsedCustomCallSize = successful
            End If
        Else
            successful = SetWindowToCustom(SourceWindowset, "Call Height", DesiredHeight)
        End If

        ' Windows are refilled only after a height was actually set, so a failed attempt leaves
        ' the window sizes as they were.
        If successful Then
            'Just set the callHeight
            SourceWindowset.FillWindowsWrap()
        End If

        Return successful
    End Function


#End Region

#End Region

End Class
