Imports ZALDETIA.CommonLibrary
Imports WeltaRia

Partial Public Class NonCS_DimensionLogic
    Inherits WeltaRia.VSAPKLibrary


#Region " InStore: Workflow Add-ons "

    ''' <summary>
    ''' Checks the openings and sidelites flagged with the passsed in dimensions for CUSTOM sizing.
    ''' </summary>
    ''' <param name="sourceWindowset">The Windowset to search within.</param>
    ''' <param name="checkDimension">An indication of which dimension(s) to check for custom sizing.</param>
    ''' <returns>True if the Call Width dimension that is being checked has been answered custom.</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function InStoreWF_CustomEntry(ByVal sourceWindowset As AWindowset, ByVal checkDimension As MeasurementTypes) As Boolean

        'Track the dimensions we want to check for custom entry.
        Dim bCheckHeight As Boolean = False
        Dim bCheckOpenings As Boolean = False
        Dim bCheckWidth As Boolean = False

        'Initialize the answer booleans to false.
        Dim bHeightIsCustom As Boolean = False
        Dim bWidthIsCustom As Boolean = False

        ' Width checks also include door and sidelite openings, while height checks do not.
        Select Case checkDimension
            Case MeasurementTypes.Width, MeasurementTypes.CallWidth
                bCheckOpenings = True
                bCheckWidth = True

            Case MeasurementTypes.Height, MeasurementTypes.CallHeight
                bCheckHeight = True

            Case Else 'Unknown or invalid measurement type.  Check all of them.
                bCheckOpenings = True
                bCheckWidth = True
                bCheckHeight = True
        End Select

        ' Overall call sizes are read from the windowset; otherwise each window's own call size is
        ' examined.
        If QnAHelpers.UsingWindowsetCallSizes(sourceWindowset) Then
            'Using overall call sizes

            If bCheckWidth Then 'Width
                bWidthIsCustom = QnAHelpers.DimensionAnswerIsCustom(sourceWindowset.Dimensions("Overall Call Width"))
            End If

            If bCheckHeight Then 'Height
                bHeightIsCustom = QnAHelpers.DimensionAnswerIsCustom(sourceWindowset.Dimensions("Overall Call Height"))
            End If
        Else
            'Using window call sizes

            If bCheckWidth Then 'Width
                bWidthIsCustom = QnAHelpers.DimensionAnswerIsCustom(sourceWindowset, "Call Width", False)
            End If

            If bCheckHeight Then 'Height
                bHeightIsCustom = QnAHelpers.DimensionAnswerIsCustom(sourceWindowset, "Call Height", False)
            End If
        End If

        'Set the final return values to false.
        Dim bResultsIsCustom As Boolean = False

        If bCheckWidth AndAlso bCheckHeight Then
            ' When both are checked, as for an unknown measurement type, both must be custom; one
            ' custom dimension is not enough.
            bResultsIsCustom = bWidthIsCustom And bHeightIsCustom
        ElseIf bCheckWidth Then
            bResultsIsCustom = bWidthIsCustom
        ElseIf bCheckHeight Then
            bResultsIsCustom = bHeightIsCustom
        End If

        'If we are NOT custom yet, check if this is a sliding or bay/bow window set that may have custom sized doors/sidelites.
        If Not bResultsIsCustom Then
            'Check if we care about the openings being custom.
            If bCheckOpenings Then
                ' Openings are consulted only for width checks, and only when the call sizes were
                ' not already custom. Only CustomSidelite and CustomMull count; Unanswered and
                ' Disabled do not.
                Select Case InStoreWF_GetCustomOpeningOption(sourceWindowset)
                    Case InStoreWF_CustomOpeningTypes.CustomSidelite, InStoreWF_CustomOpeningTypes.CustomMull
                        bResultsIsCustom = True
                End Select
            End If
        End If

        Return bResultsIsCustom
    End Function

    ''' <summary>
    ''' Determine all the possible answers that the custom opening question should see for this window set.
    ''' </summary>
    ''' <param name="sourceWindowset">The sliding door windowset to check.</param>
    ''' <returns>The type of custom openings to use.</returns>
    Private Function InStoreWF_GetCustomOpeningOption(ByVal sourceWindowset As AWindowset) As InStoreWF_CustomOpeningTypes
        Dim eCustomOpeningType As InStoreWF_CustomOpeningTypes = InStoreWF_CustomOpeningTypes.Disabled

        'Check for no custom dimensions within the opening and within the openening options.
        Select Case sourceWindowset.ProductConfiguration
            ' Only bay and bow sets can have a custom opening. Every other configuration returns
            ' Disabled.
            Case ProductConfigurations.Bay, ProductConfigurations.Bow
                Dim bHasCustomDoor As Boolean = False
                Dim bHasCustomSidelite As Boolean = False
                For Each NextAWindow As AWindow In sourceWindowset.Windows   'should never get a collection
                    Dim WidthDimension As Dimension = NextAWindow.Dimensions("Call Width")
                    If WidthDimension IsNot Nothing Then
                        If NextAWindow.ProductType.IsDoor Then
                            ' Once a custom door or sidelite is found, later windows of that kind
                            ' are not checked.
                            If Not bHasCustomDoor Then bHasCustomDoor = QnAHelpers.DimensionAnswerIsCustom(WidthDimension)
                        ElseIf NextAWindow.ProductType.IsSidelite Then
                            If Not bHasCustomSidelite Then bHasCustomSidelite = QnAHelpers.DimensionAnswerIsCustom(WidthDimension)
                        End If
                    End If
                Next NextAWindow

                Dim CustomOpeningDimension As Dimension = sourceWindowset.Dimensions("Custom Opening Option")

                '5.80 MR version of dimensions will have the custom opening flag set correctly
                'but 5.85 and beyond will have you check the door/sidelite flags due to changes in the list

                'Check if have a sidelite and custom mull is an UNANSWERED question.
                If Not bHasCustomDoor AndAlso bHasCustomSidelite Then
                    eCustomOpeningType = InStoreWF_CustomOpeningTypes.Unanswered
                End If

                'Get the answer.
                If CustomOpeningDimension IsNot Nothing Then
                    ' The stored answer overrides Unanswered only when both the question and its
                    ' answer are visible. FloatValue is cast to the enum.
                    If CustomOpeningDimension.Visible AndAlso CustomOpeningDimension.CurrentAnswer IsNot Nothing Then
                        If CustomOpeningDimension.CurrentAnswer.Visible Then
                            ' Retrieve the answer from the more permanent FloatValue member
                            eCustomOpeningType = CustomOpeningDimension.CurrentAnswer.FloatValue
                        End If
                    End If
                End If

                ' Check for the Disabled condition which combines both new conditions:
                '   No custom source dimensions was found
                '   We have custom doors or Custom Sidelite selected when we find a custom door dimension (bHasCustomDoor)
                If (Not bHasCustomDoor AndAlso bHasCustomSidelite) OrElse (bHasCustomSidelite OrElse eCustomOpeningType = InStoreWF_CustomOpeningTypes.CustomMull) Then
                Else
                    ' The result survives only when a custom sidelite width was found or the
                    ' answer is CustomMull. Any other answer, including one read from the option
                    ' dimension, becomes Disabled.
                    eCustomOpeningType = InStoreWF_CustomOpeningTypes.Disabled
                End If
        End Select

        Return eCustomOpeningType
    End Function

    ''' <summary>
    ''' Checks and syncs the CUSTOM FLAG based on the slab size and offset values of the passed in dimension.  Does nothing if not in custom mode.
    ''' </summary>
    ''' <param name="sourceWindowset">The windowset to use.</param>
    ''' <param name="sourceDimension">The window call size dimension to check.</param>
    ''' <param name="slabSize">The slab size of the corresponding windows.</param>
    ''' <param name="slabOffset">The slab offset of the corresponding windows.</param>
    Private Sub InStoreWF_SyncCustomSlabSize(ByVal sourceWindowset As AWindowset, ByVal sourceDimension As Dimension, ByVal slabSize As Single, ByVal slabOffset As Single)
        If sourceDimension IsNot Nothing Then

            Dim fDesiredDimensionValue As Single = slabSize + slabOffset

            ' Nothing happens while the slab size is 0 or negative, or when the dimension already
            ' equals slab + offset under an exact float comparison. Example: slab 35.5 and offset
            ' 0.5 give 36.
            If slabSize > 0 AndAlso fDesiredDimensionValue <> sourceDimension.Value Then
                sourceDimension.SetValueAndAnsweredBy(fDesiredDimensionValue, AnsweredBy.Logic)

                ' The value is set first so the change logic runs against it. The dimension is
                ' passed as both the new and the old dimension.
                BeforeWindowSetDimensionChangeLogic(sourceDimension, sourceDimension, sourceWindowset)
                sourceWindowset.DimensionChangeLogic(sourceDimension, sourceDimension)

                AfterWindowSetDimensionChangeLogic(sourceDimension, sourceDimension, sourceWindowset)
            End If
        End If
    End Sub

#End Region

    Private Function GetDimensionalEntryTypeAnswer(ByVal windowset As AWindowset) As String
        Dim sDimEntryType As String = String.Empty
        ' Returns empty when the dimension is missing, hidden or unanswered. The backend name is
        ' what the entry-type cases compare against.
        Dim AWindowDimensionalEntryType As Dimension = windowset.Dimensions("Dimensional Entry Type")
        If AWindowDimensionalEntryType IsNot Nothing Then
            If AWindowDimensionalEntryType.Visible Then
                If AWindowDimensionalEntryType.CurrentAnswer IsNot Nothing Then
                    'AWindowDimensionEntryType.CurrentAnswer() uses the Back End Name property
                    sDimEntryType = AWindowDimensionalEntryType.CurrentAnswer.BackendName
                End If
            End If
        End If
        Return sDimEntryType
    End Function

    ''' <summary>
    ''' Determines the order in which the Bay/Bow windowset dimension recalculations should be done
    ''' based on what Dimensional Entry Type has been selected
    ''' </summary>
    Public Overridable Sub DetermineBayBowRecalcOrder(ByVal Windowset As AWindowset, ByVal DimEntryTypeAnswer As String, ByRef setOAWidth As Int32, ByRef setProjection As Int32, ByRef setIndividual As Int32, ByRef setFlanker As Int32, ByRef SetCenter As Int32, ByRef SetAngle As Int32)

        ' Step 1 runs first and step 2 second. Targets left unassigned keep what the caller
        ' passed, which BayBowDimensionValidation leaves at 0 so they never run. When no entry
        ' type is available, only projection is recalculated.
        Select Case DimEntryTypeAnswer
            Case "Individual Width, Angle"

                setOAWidth = 1
                setProjection = 2
            Case "Overall Width, Angle"

                setIndividual = 1
                setProjection = 2

            Case "Flanker and Center Width, Angle"

                setOAWidth = 1
                setProjection = 2

            Case "Overall Width, Center Width, Angle"

                setFlanker = 1
                setProjection = 2

            Case "Overall Width, Flanker Width, Angle", "X"

                SetCenter = 1
                setProjection = 2

            Case "Flanker, Center, Overall Width"

                SetAngle = 1
                setProjection = 2
            Case "Overall, Flanker Width, Projection"

                SetAngle = 1
                SetCenter = 2

            Case "Overall Width, Projection, Angle"

                setFlanker = 1
                SetCenter = 2

            Case ""

                setProjection = 1

        End Select
    End Sub

    Public Overridable Sub BeforeBayBowDimensionValidation(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal Windowset As AWindowset, ByRef ReturnValue As Boolean, ByRef SkipBaseLogic As Boolean)

    End Sub

    ''' <summary>
    ''' Validates Bay/Bow windowset dimensions on change
    ''' </summary>
    ''' <param name="NewDimension"></param>
    ''' <param name="OldDimension"></param>
    ''' <param name="Windowset"></param>
    ''' <returns></returns>
    Public Overridable Function BayBowDimensionValidation(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal Windowset As AWindowset) As Boolean
        Dim bReturnValue As Boolean = True
        Dim bResetOldValue As Boolean = False
        Dim bSkipBaseLogic As Boolean = False

        BeforeBayBowDimensionValidation(NewDimension, OldDimension, Windowset, bReturnValue, bSkipBaseLogic)
        ' An override can set SkipBaseLogic to bypass everything below, including the restore and
        ' the sync. ReturnValue starts as True.
        If bSkipBaseLogic Then Return bReturnValue

        Dim sOutsideDimEntryTypeAnswer As String = GetDimensionalEntryTypeAnswer(Windowset)
        Dim ReturnWindowset As AWindowset
        Dim iSetProjection As Int32
        Dim iSetOAWidth As Int32
        Dim iSetIndividual As Int32
        Dim iSetFlanker As Int32
        Dim iSetCenter As Int32
        Dim iSetAngle As Int32

        ' The snapshot must be taken before the loop below changes any value, because the restore
        ' step copies its values back when validation fails.
        ReturnWindowset = Windowset.Clone()

        DetermineBayBowRecalcOrder(Windowset, sOutsideDimEntryTypeAnswer, iSetOAWidth, iSetProjection, iSetIndividual, iSetFlanker, iSetCenter, iSetAngle)

        ' Steps run in the order DetermineBayBowRecalcOrder numbered them, step 1 then step 2. A
        ' target left at 0 never matches, so an unrecognised entry type recalculates nothing.
        ' Select Case takes the first matching Case, so if two targets share a step number only
        ' the one listed earlier below runs.
        For i As Integer = 1 To 2
            Select Case i
                Case iSetIndividual
                    Dim mySingleWidth As Single = CalculateIndividualWidth(Windowset)
                    If mySingleWidth > 0 Then
                        SetIndividualWidth(mySingleWidth, Windowset)
                    Else
                        ' A failed step does not stop the other step from running. Any failure
                        ' only sets the result to False, which drives the restore below.
                        bReturnValue = False
                    End If
                Case iSetProjection
                    Dim mySingleProjection As Single = CalculateProjection(Windowset)
                    If mySingleProjection > 0 Then
                        SetProjection(mySingleProjection, Windowset)
                    Else
                        bReturnValue = False
                    End If
                Case iSetOAWidth
                    Dim mySingleWidth As Single = CalculateBayBowOverallFrameWidth(Windowset)
                    If mySingleWidth > 0 Then
                        SetOverallFrameWidth(mySingleWidth, Windowset)
                    Else
                        bReturnValue = False
                    End If

                Case iSetAngle
                    Dim mySingleAngle As Single = CalculateAngleOfDeflection(Windowset)
                    ' An out-of-range Acos or Asin gives NaN. NaN and infinity are rejected along
                    ' with non-positive angles.
                    If mySingleAngle > 0 AndAlso Not (Single.IsNaN(mySingleAngle)) And Not (Single.IsInfinity(mySingleAngle)) Then
                        SetAngle(mySingleAngle, Windowset)
                    Else
                        bReturnValue = False
                    End If
                Case iSetFlanker
                    Dim mySingleWidth As Single = CalculateFlankerWidth(Windowset)
                    If mySingleWidth > 0 Then
                        SetFlankerWidth(mySingleWidth, Windowset)
                    Else
                        bReturnValue = False
                    End If
                Case iSetCenter
                    Dim mySingleWidth As Single = CalculateCenterWidth(Windowset)
                    If mySingleWidth > 0 Then
                        SetCenterWidth(mySingleWidth, Windowset)
                    Else
                        bReturnValue = False
                    End If
            End Select
        Next

        'Clear out the bad values
        If Windowset IsNot Nothing AndAlso Not bReturnValue Then
            For Each ADim As Dimension In Windowset.Dimensions
                ' Restoring is skipped whenever some other unlocked, visible dimension is still
                ' unanswered. A failed calculation is then expected from an incomplete set, and
                ' the user's entry is kept.
                If Not ADim.Locked AndAlso ADim.Visible AndAlso Not ADim.Equals(NewDimension) AndAlso ADim.IsNotAnswered(True) Then
                    bResetOldValue = True
                End If
            Next
        End If

        'Reset the begining values.
        If Not bReturnValue AndAlso Not bResetOldValue AndAlso Windowset IsNot Nothing AndAlso ReturnWindowset IsNot Nothing Then
            Dim SavedDim As Dimension
            If OldDimension IsNot Nothing Then
                'Set the original value back
                SavedDim = ReturnWindowset.Dimensions(OldDimension.BackendName())
                If SavedDim Is Nothing Then
                Else
                    Select Case OldDimension.QuestionType
                        Case QuestionTypes.FreeNumeric, QuestionTypes.Toggle
                            SavedDim.SetValueAndAnsweredBy(OldDimension.Value(), AnsweredBy.Logic)
                        Case QuestionTypes.Bullet, QuestionTypes.DropDown
                            SavedDim.SetCurrentAnswerAndAnsweredBy(OldDimension.CurrentAnswer, AnsweredBy.Logic)
                        Case Else
                            'do nothing
                    End Select
                End If
            End If

            'Set the rest of the values
            For Each OldDim As Dimension In ReturnWindowset.Dimensions
                ' Dimensions are matched by backend name. Numeric and toggle questions restore by
                ' value, bullet and drop-down questions by answer, and any other question type
                ' keeps its current state.
                SavedDim = Windowset.Dimensions(OldDim.BackendName())
                If SavedDim IsNot Nothing Then
                    Select Case OldDim.QuestionType
                        Case QuestionTypes.FreeNumeric, QuestionTypes.Toggle
                            SavedDim.SetValueAndAnsweredBy(OldDim.Value(), AnsweredBy.Logic)
                        Case QuestionTypes.Bullet, QuestionTypes.DropDown
                            SavedDim.SetCurrentAnswerAndAnsweredBy(OldDim.CurrentAnswer, AnsweredBy.Logic)
                        Case Else
                            'do nothing
                    End Select
                End If
            Next
        End If

        ' Windows are synced from the set-level values even when validation failed, so after a
        ' restore they follow the restored values. This is skipped when call widths are in use.
        If Not UsingCallWidth(Windowset) Then
            SyncBayBowDimensions(Windowset)
        End If

        AfterBayBowDimensionValidation(NewDimension, OldDimension, Windowset, bReturnValue)

        Return bReturnValue
    End Function

    Public Overridable Sub AfterBayBowDimensionValidation(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal Windowset As AWindowset, ByRef ReturnValue As Boolean)

    End Sub

    ''' <summary>
    ''' Syncs the dimensions on a Bow/Bay window.
    ''' </summary>
    ''' <param name="windowset">The Bow/Bay windowset to sync</param>
    Private Sub SyncBayBowDimensions(ByVal windowset As AWindowset)
        ' Individual width applies only to bows, and center and flanker only to bays, so only one
        ' path does work for a given set.
        SyncIndividualWidth(windowset)
        SyncCenterWidth(windowset)
        SyncFlankerWidth(windowset)
    End Sub

    ''' <summary>
    ''' Syncs the call width dimensions in the bow/bays
    ''' </summary>
    ''' <param name="windowset">windowset being worked on.</param>
    Private Sub SyncBayBowCallSizeValues(ByVal windowset As AWindowset)
        Dim DBD As Dimension = Nothing
        Dim AWindowInWindowset As AWindow
        Dim AWindow As AWindow
        Dim fCumulativeWidth As Single

        Select Case True
            Case IsBow(windowset) 'Copy the values from the individual window call sizes.
                For Each AWindowInWindowset In windowset.Windows
                    If UsingCallWidth(AWindowInWindowset) Then
                        'Check the individual width 
                        DBD = AWindowInWindowset.Dimensions("Frame Width")
                        If DBD Is Nothing Then Continue For

                        ' Each call-sized window overwrites the set's individual width, so the
                        ' last one in the collection wins.
                        SetIndividualWidth(DBD.Value, windowset)
                    End If
                Next

            Case IsBay(windowset)
                fCumulativeWidth = 0
                'Sum up the center widths.
                For Each AWindow In windowset.Windows
                    If UsingCallWidth(AWindow) Then
                        Select Case AWindow.WindowLocation
                            Case StandardWindowLocations.LeftCenter, StandardWindowLocations.Center, StandardWindowLocations.RightCenter
                                DBD = AWindow.Dimensions("Frame Width")
                                If DBD Is Nothing Then Continue For
                                fCumulativeWidth += DBD.Value

                            Case StandardWindowLocations.Left, StandardWindowLocations.Right
                                DBD = AWindow.Dimensions("Frame Width")
                                If DBD Is Nothing Then Continue For
                                ' Both flankers write the same set value, so the later one wins if
                                ' they differ.
                                SetFlankerWidth(DBD.Value, windowset)

                            Case Else
                                'Nothing
                        End Select
                    End If
                Next

                If fCumulativeWidth > 0 Then
                    ' Center width = sum of center window widths + mull offsets, the reverse of
                    ' SyncCenterWidth. It is left alone when no center window contributed.
                    SetCenterWidth(fCumulativeWidth + CalculateBayBowMullOffsets(windowset), windowset)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Applies visibility to the custom angle of deflection dimension.
    ''' </summary>
    ''' <param name="windowset">Windowset this window belongs to.</param>
    Private Sub ApplyCustomAngleVisibility(ByVal windowset As AWindowset)
        Dim DBD As Dimension
        Dim fAngle As Single = -1

        If IsBowOrBay(windowset) Then
            'Get the angle of deflection
            DBD = windowset.Dimensions("Angle Of Deflection")
            If DBD IsNot Nothing AndAlso DBD.CurrentAnswer IsNot Nothing Then
                fAngle = DBD.CurrentAnswer.FloatValue()
            End If

            'Based on the angle of deflection, set the visibility of the custom angle of deflection.
            DBD = windowset.Dimensions("Custom Angle Of Deflection")
            If DBD IsNot Nothing Then
                ' A positive preset angle is copied into the custom angle, which is then hidden.
                ' With no answer, no angle dimension or a non-positive value, the custom angle is
                ' shown for entry.
                If fAngle > 0 Then
                    'Angle of deflection is answered, set the custom angle and hide it.
                    DBD.SetValueAndAnsweredBy(fAngle, AnsweredBy.Logic)
                    DBD.Visible = False
                Else
                    'Show the custom angle input dimension.
                    DBD.Visible = True
                End If
            End If

        End If
    End Sub

#Region "Bay/Bow Private Calculations"

    ''' <summary>
    ''' Calculates Center width for bay or bow.
    ''' </summary>
    ''' <param name="windowset">Which windowset to use</param>
    ''' <returns>Center width value. Negative if invalid.</returns>
    Private Function CalculateCenterWidth(ByVal windowset As AWindowset) As Single
        Dim sDimEntryType As String = GetDimensionalEntryTypeAnswer(windowset)
        Dim fOverallWidth As Single = windowset.Dimensions.GetDimensionValue("Overall Frame Width")
        Dim fAngle As Single = GetAngleofDeflection(windowset, True)
        Dim fMullOffsets As Single = CalculateBayBowMullOffsets(windowset)

        Dim fDeltaWidth As Single = -1
        Dim fFlanker As Single = -1

        ' With projection-based entry there is no entered flanker, so it is derived from
        ' projection first.
        If sDimEntryType = "Overall Width, Projection, Angle" Then
            fFlanker = CalculateFlankerWidth(windowset)
        Else
            fFlanker = windowset.Dimensions.GetDimensionValue("Flanker Frame Width")
        End If

        ' Any non-positive input leaves -1.
        If fOverallWidth > 0 AndAlso fFlanker > 0 AndAlso fAngle > 0 Then
            fOverallWidth -= (2 * GetBayBowOverallFrameWidthAddons(windowset))
            ' Center = overall (less twice the addons) - 2 x flanker x cos angle, the inverse of
            ' the bay overall-width formula. Example: overall 100, addons 0, flanker 30 and cos
            ' 0.5 give 100 - 30 = 70.
            fDeltaWidth = fOverallWidth - (2 * (fFlanker * CSng(Math.Cos(fAngle))))
        End If

        'Call user exit
        ModifyBayBowCenterWidth(windowset, fDeltaWidth)
        Return fDeltaWidth
    End Function

    ''' <summary>
    ''' Called after the Center Width has been calculated. 
    ''' Allows the implementing user to alter the calculation.
    ''' </summary>
    ''' <param name="windowset">Current windowset</param>
    ''' <param name="fCenterWidth">Center width that is about to be set</param>
    Public Overridable Sub ModifyBayBowCenterWidth(ByVal windowset As AWindowset, ByRef fCenterWidth As Single)

    End Sub

    ''' <summary>
    ''' Calculates Flanker width for bay or bow.
    ''' </summary>
    ''' <param name="windowset">Which windowset to use</param>
    ''' <returns>Flanker width value. Negative if invalid.</returns>
    Private Function CalculateFlankerWidth(ByVal windowset As AWindowset) As Single
        Dim fFlanker As Single = -1
        Dim fAngle As Single = GetAngleofDeflection(windowset, True)
        Dim fProjection As Single = windowset.Dimensions.GetDimensionValue("Projection")
        Dim fMullOffsets As Single = CalculateBayBowMullOffsets(windowset)

        ' Only these two entry types derive a flanker. Any other type leaves -1 before the hook.
        Select Case GetDimensionalEntryTypeAnswer(windowset)
            Case "Overall Width, Center Width, Angle"
                Dim fOverallWidth As Single = windowset.Dimensions.GetDimensionValue("Overall Frame Width")
                Dim fCenterWidth As Single = windowset.Dimensions.GetDimensionValue("Center Frame Width")
                Dim fOverallFrameWidthAddons As Single = 2 * GetBayBowOverallFrameWidthAddons(windowset)
                ' Flanker = (overall - 2 x addons - center) / (2 x cos angle). Example: overall
                ' 100, addons 0, center 70 and cos 0.5 give 30 / 1 = 30.
                fFlanker = (fOverallWidth - fOverallFrameWidthAddons - fCenterWidth) / (2 * CSng(Math.Cos(fAngle)))

            Case "Overall Width, Projection, Angle"
                Dim fProjectionAddons As Single = GetBayBowProjectionAddons(windowset)
                ' Flanker = (projection - projection addons) / sin angle. Example: projection 20,
                ' addons 0 and sin 0.5 give 40.
                fFlanker = (fProjection - fProjectionAddons) / CSng(Math.Sin(fAngle))
        End Select

        ModifyBayBowFlankerWidth(windowset, fFlanker)
        Return fFlanker
    End Function

    ''' <summary>
    ''' Called after the Flanker Width has been calculated. 
    ''' Allows the implementing user to alter the calculation.
    ''' </summary>
    ''' <param name="windowset">Current windowset</param>
    ''' <param name="fFlankerWidth">Flanker width that is about to be set</param>
    Public Overridable Sub ModifyBayBowFlankerWidth(ByVal windowset As AWindowset, ByRef fFlankerWidth As Single)

    End Sub

    ''' <summary>
    ''' Calculates Projection for bay or bow.
    ''' </summary>
    ''' <param name="windowset">Which windowset to use</param>
    ''' <returns>Projection value. Negative if invalid.</returns>
    Private Function CalculateProjection(ByVal windowset As AWindowset) As Single
        Dim fAngle As Single = GetAngleofDeflection(windowset, True)
        Dim fDeltaHeight As Single = -1

        If IsBay(windowset) Then
            Dim flankerwidth As Single = windowset.Dimensions.GetDimensionValue("Flanker Frame Width")
            If flankerwidth > 0 AndAlso fAngle > 0 Then
                ' Bay projection is the flanker's depth, flanker x sin angle, for example 40 x 0.5
                ' = 20. The projection addons are added below.
                fDeltaHeight = flankerwidth * CSng(Math.Sin(fAngle))
            End If

        ElseIf IsBow(windowset) Then
            Dim fIndividualWidth As Single = windowset.Dimensions.GetDimensionValue("Individual Frame Width")
            If fIndividualWidth > 0 And fAngle > 0 Then
                Dim fClearanceRadius As Boolean = True
                fDeltaHeight = CalculateBowBasedDistance(windowset, fIndividualWidth, fClearanceRadius)
            End If
        End If

        If fDeltaHeight > 0 Then fDeltaHeight += GetBayBowProjectionAddons(windowset)

        'Call user exit.
        ModifyBayBowProjection(windowset, fDeltaHeight)

        Return fDeltaHeight
    End Function

    ''' <summary>
    ''' Called after the Projection has been calculated. Allows the implementing user to alter the calculation.
    ''' </summary>
    ''' <param name="windowset">Current windowset</param>
    ''' <param name="fProjection">Projection that is about to be set</param>
    Public Overridable Sub ModifyBayBowProjection(ByVal windowset As AWindowset, ByRef fProjection As Single)

    End Sub

    ''' <summary>
    ''' Calculates Angle of Deflection for bay or bow.
    ''' </summary>
    ''' <param name="windowset">Which windowset to use</param>
    ''' <returns>Angle of Deflection value. Negative if invalid.</returns>
    Private Function CalculateAngleOfDeflection(ByVal windowset As AWindowset) As Single
        Dim sDimEntryType As String = GetDimensionalEntryTypeAnswer(windowset)
        Dim fOverallWidth As Single = windowset.Dimensions.GetDimensionValue("Overall Frame Width") - (2 * GetBayBowOverallFrameWidthAddons(windowset))
        Dim fFlanker As Single = windowset.Dimensions.GetDimensionValue("Flanker Frame Width")
        Dim fCenterWidth As Single = windowset.Dimensions.GetDimensionValue("Center Frame Width")
        Dim fAngle As Single = -1
        Dim fCosine As Single = -1
        Dim fProjection As Single

        ' All three widths must be positive for either formula, even though the projection-based
        ' one does not read center width. Otherwise -1 goes to the hook.
        If fCenterWidth > 0 AndAlso fOverallWidth > 0 AndAlso fFlanker > 0 Then
            Select Case sDimEntryType
                Case "Overall, Flanker Width, Projection"
                    fProjection = windowset.Dimensions.GetDimensionValue("Projection") - GetBayBowProjectionAddons(windowset)
                    ' Angle = asin(projection / flanker), with the projection addons already
                    ' removed. Example: projection 25 and flanker 50 give 30 degrees. A projection
                    ' longer than the flanker gives NaN.
                    fCosine = Math.Asin(fProjection / fFlanker)
                    fAngle = fCosine * 57.295776F
                Case Else
                    ' Angle = acos((overall - center) / (2 x flanker)), with overall already
                    ' reduced by twice the addons. Example: overall 100, center 50 and flanker 50
                    ' give acos(0.5) = 1.0472 radians, and 1.0472 x 57.295776 = 60 degrees. A
                    ' ratio above 1 yields NaN.
                    fCosine = Math.Acos((fOverallWidth - fCenterWidth) / (2 * fFlanker))
                    fAngle = fCosine * 57.295776F
            End Select
        End If

        'Call user exit.
        ModifyBayBowAngleOfDeflection(windowset, fAngle)

        Return fAngle
    End Function

    ''' <summary>
    ''' Called after the Angle of Deflection has been calculated. Allows the implementing user to alter the calculation.
    ''' </summary>
    ''' <param name="windowset">Current windowset</param>
    ''' <param name="fAngleDeflection">Angle of Deflection that is about to be set</param>
    Public Overridable Sub ModifyBayBowAngleOfDeflection(ByVal windowset As AWindowset, ByRef fAngleDeflection As Single)

    End Sub

    ''' <summary>
    ''' Calculates Overall Frame Width for bay or bow.
    ''' </summary>
    ''' <param name="windowset">Which windowset to use</param>
    ''' <returns>Overall Frame Width value. Negative if invalid.</returns>
    Private Function CalculateBayBowOverallFrameWidth(ByVal windowset As AWindowset) As Single
        Dim fOAWidth As Single = -1
        Dim fAngle As Single = GetAngleofDeflection(windowset, True)
        Dim fMUllOffsets As Single = CalculateBayBowMullOffsets(windowset)
        Dim fFlanker As Single
        Dim fCenter As Single

        If IsBay(windowset) Then
            fFlanker = windowset.Dimensions.GetDimensionValue("Flanker Frame Width")
            fCenter = windowset.Dimensions.GetDimensionValue("Center Frame Width")
            ' Bay overall = 2 x flanker x cos angle + center. Example: 2 x 30 x 0.5 + 70 = 100,
            ' and twice the overall addons are added below. Mull offsets are only part of the bow
            ' formula.
            fOAWidth = (2 * fFlanker * CSng(Math.Cos(fAngle))) + fCenter
        ElseIf IsBow(windowset) Then
            Dim fIndWidth As Single = windowset.Dimensions.GetDimensionValue("Individual Frame Width")
            Dim iMiddleBayIndex As Integer = GetBowMiddleIndex(windowset)
            Dim iLastBayIndex As Integer = windowset.Windows.Count - 1
            Dim bEvenNumberWide As Boolean = (windowset.NumberWide Mod 2 = 0)
            ' Even-wide bows start at half the angle and odd-wide bows at the full angle. Each
            ' pass then turns one more angle step. Math.Cos takes radians, so the angle is used as
            ' radians here.
            Dim dCurrentAngle As Single = fAngle
            If bEvenNumberWide Then dCurrentAngle = fAngle / 2

            Dim fDistanceFromMiddle As Single
            If Not bEvenNumberWide Then fDistanceFromMiddle = fIndWidth / 2

            ' Each pass adds one window's horizontal reach, individual width x cos of its
            ' accumulated angle, building half the bow's width. Doubling the result covers both
            ' sides, and then mull offsets are added. This must stay the inverse of
            ' CalculateIndividualWidth.
            For iIndex As Integer = iMiddleBayIndex To iLastBayIndex
                fDistanceFromMiddle += (fIndWidth * CSng(Math.Cos(dCurrentAngle)))
                dCurrentAngle += fAngle
            Next

            fOAWidth = (fDistanceFromMiddle * 2) + fMUllOffsets
        End If

        ' A non-positive result becomes exactly -1, so the addons cannot push it positive.
        ' Positive results get twice the overall addons.
        If fOAWidth > 0 Then
            fOAWidth += (2 * GetBayBowOverallFrameWidthAddons(windowset))
        Else
            fOAWidth = -1
        End If

        'Call user exit
        ModifyBayBowOverallFrameWidth(windowset, fOAWidth)

        Return fOAWidth
    End Function

    ''' <summary>
    ''' Called after the Overall Frame Width has been calculated. 
    ''' Allows the implementing user to alter the calculation.
    ''' </summary>
    ''' <param name="windowset">Current windowset</param>
    ''' <param name="fOAWidth">Overall width that is about to be set</param>
    Public Overridable Sub ModifyBayBowOverallFrameWidth(ByVal windowset As AWindowset, ByRef fOAWidth As Single)

    End Sub

    ''' <summary>
    ''' Calculates Overall Frame Height for bay or bow.
    ''' </summary>
    ''' <param name="windowset">Which windowset to use</param>
    ''' <returns>Overall Frame Height value. Negative if invalid.</returns>
    ''' 
    Private Function CalculateBayBowOverallFrameHeight(ByVal windowset As AWindowset) As Single
        ' Starting at Single.MinValue lets any window height win the Max. With no windows or a
        ' null windowset, Single.MinValue is returned. Addons are added only when a positive
        ' height was found.
        Dim fHeight As Single = Single.MinValue
        Dim AWindow As AWindow

        If windowset IsNot Nothing Then
            Dim fHeightAddons As Single = GetBayBowOverallFrameHeightAddons(windowset)

            If UsingCallWidth(windowset) Then
                For Each AWindow In windowset.Windows
                    fHeight = Math.Max(AWindow.Height, fHeight)
                Next

                'again for Window No Window Call Sizes or Window Call Sizes
                If fHeight > 0 Then fHeight += fHeightAddons
            Else
                fHeight = windowset.Height
            End If
        End If

        Return fHeight
    End Function

    ''' <summary>
    ''' Calculates Individual width for bow. This function should only be called when
    ''' dimensional entry type is not "Overall Width Based"
    ''' </summary>
    ''' <param name="windowset">Which windowset to use</param>
    ''' <returns>Individual width value. Negative if invalid.</returns>
    Private Function CalculateIndividualWidth(ByVal windowset As AWindowset) As Single
        Dim OAWidth As Single = windowset.Dimensions.GetDimensionValue("Overall Frame Width")
        Dim fAngle As Single = GetAngleofDeflection(windowset, True)
        Dim fOverallFrameWidthAddons As Single = 2 * GetBayBowOverallFrameWidthAddons(windowset)
        Dim fIndWidth As Single
        Dim fMullOffsets As Single = CalculateBayBowMullOffsets(windowset)
        Dim fDeltas As Single
        Dim iMiddleBayIndex As Integer = GetBowMiddleIndex(windowset)
        Dim iLastBayIndex As Integer = windowset.Windows.Count - 1
        Dim bEvenNumberWide As Boolean = (windowset.NumberWide Mod 2 = 0)
        Dim dCurrentAngle As Single = fAngle
        If bEvenNumberWide Then dCurrentAngle = fAngle / 2

        ' This 0.5 matches the flat half width that an odd-wide set starts with in
        ' CalculateBayBowOverallFrameWidth.
        If Not bEvenNumberWide Then fDeltas = 0.5F

        For iIndex As Integer = iMiddleBayIndex To iLastBayIndex
            fDeltas += CSng(Math.Cos(dCurrentAngle))
            dCurrentAngle += fAngle
        Next

        If (OAWidth > 0) Then
            ' This is the inverse of the bow overall width: width = (overall - mulls - 2 x addons)
            ' / (2 x (sum of cosines, plus 0.5 for odd sets)). Example: overall 100, mulls 4 and
            ' addons 3 leave 90; a sum of 1.5 gives 90 / 3 = 30. If overall is not positive the
            ' width stays 0 rather than -1, which the caller still treats as failure.
            fIndWidth = (OAWidth - fMullOffsets - fOverallFrameWidthAddons) / (fDeltas * 2)
        End If

        'Call user exit.
        ModifyBayBowIndividualWidth(windowset, fIndWidth)

        Return fIndWidth
    End Function

    ''' <summary>
    ''' Called after the Individual width has been calculated. Allows the implementing user to alter the calculation.
    ''' </summary>
    ''' <param name="windowset">Current windowset</param>
    ''' <param name="fIndividualWidth">Individual width that is about to be set</param>
    Public Overridable Sub ModifyBayBowIndividualWidth(ByVal windowset As AWindowset, ByRef fIndividualWidth As Single)

    End Sub

#End Region

#Region "Bay/Bow Private Set/Sync Dimension Values"

    Private Function GetBayBowHeightOffset(ByVal sourceWindowset As AWindowset, ByVal offsetType As BayBowHeightOffsetTypes) As Single

        Dim fOffsetValue As Single = 0

        If fOffsetValue < 0 Then fOffsetValue = 0

        Return fOffsetValue
    End Function


    ''' <summary>
    ''' Sets the value of the Individual frame width.
    ''' </summary>
    ''' <param name="Value">The value to use.</param>
    ''' <param name="windowset">windowset to apply to.</param>
    Private Function SetIndividualWidth(ByVal Value As Single, ByVal windowset As AWindowset) As Boolean
        Return SetBayBowDimensionValue(windowset, "Individual Frame Width", Value)
    End Function

    ''' <summary>
    ''' Sets the value of the Flanker frame width.
    ''' </summary>
    ''' <param name="Value">The value to use.</param>
    ''' <param name="windowset">windowset to apply to.</param>
    Private Function SetFlankerWidth(ByVal Value As Single, ByVal windowset As AWindowset) As Boolean
        Return SetBayBowDimensionValue(windowset, "Flanker Frame Width", Value)
    End Function

    ''' <summary>
    ''' Sets the value of the Center frame width.
    ''' </summary>
    ''' <param name="Value">The value to use.</param>
    ''' <param name="windowset">windowset to apply to.</param>
    Private Function SetCenterWidth(ByVal Value As Single, ByVal windowset As AWindowset) As Boolean
        Return SetBayBowDimensionValue(windowset, "Center Frame Width", Value)
    End Function

    ''' <summary>
    ''' Sets the value of the Angle.
    ''' </summary>
    ''' <param name="Value">The value to use.</param>
    ''' <param name="windowset">windowset to apply to.</param>
    Private Function SetAngle(ByVal Value As Single, ByVal windowset As AWindowset) As Boolean
        Return SetBayBowDimensionValue(windowset, "Custom Angle Of Deflection", Value)
    End Function

    ''' <summary>
    ''' Sets the value of the Overall Projection
    ''' </summary>
    ''' <param name="Value">The value to use.</param>
    ''' <param name="windowset">windowset to apply to.</param>
    Private Function SetProjection(ByVal Value As Single, ByVal windowset As AWindowset) As Boolean
        Return SetBayBowDimensionValue(windowset, "Projection", Value)
    End Function

    ''' <summary>
    ''' Sets the value of the Overall Frame Width.
    ''' </summary>
    ''' <param name="Value">The value to use.</param>
    ''' <param name="windowset">windowset to apply to.</param>
    Private Function SetOverallFrameWidth(ByVal Value As Single, ByVal windowset As AWindowset) As Boolean
        Return SetBayBowDimensionValue(windowset, "Overall Frame Width", Value)
    End Function

    ''' <summary>
    ''' Sets the value of the Overall Frame Height.
    ''' </summary>
    ''' <param name="Value">The value to use.</param>
    ''' <param name="windowset">windowset to apply to.</param>
    Private Function SetOverallFrameHeight(ByVal Value As Single, ByVal windowset As AWindowset) As Boolean
        Return SetBayBowDimensionValue(windowset, "Overall Frame Height", Value)
    End Function

    ''' <summary>
    ''' Private function defined for set commonness across the windowset for both heights AND widths.
    ''' </summary>
    ''' <param name="Windowset">The windowset containing the dimension.</param>
    ''' <param name="sDimensionName">The name of the dimension.</param>
    ''' <param name="Value">The float value to set for this dimension.</param>
    ''' <returns>True if the dimension value was changed.</returns>
    ''' <remarks></remarks>
    Private Function SetBayBowDimensionValue(ByVal windowset As AWindowset, ByVal sDimensionName As String, ByVal Value As Single) As Boolean
        Dim bReturnValue As Boolean = False
        Dim bSkipBaseLogic As Boolean = False

        BeforeSetBayBowDimensionValue(windowset, sDimensionName, Value, bReturnValue, bSkipBaseLogic)
        ' An override can replace the set entirely, and its ReturnValue then becomes the result.
        If bSkipBaseLogic Then Return bReturnValue

        If IsBowOrBay(windowset) Then
            Dim VSADimension As Dimension = windowset.Dimensions(sDimensionName)
            If VSADimension IsNot Nothing Then
                'Only set it if necessary
                If Math.Abs(VSADimension.Value - Value) > 0.001 Then
                    VSADimension.SetValueAndAnsweredBy(Math.Round(Value, 5), AnsweredBy.Logic)
                    bReturnValue = True
                End If
            End If
        End If

        ' The After hook receives the unrounded Value.
        AfterSetBayBowDimensionValue(windowset, sDimensionName, Value, bReturnValue)

        Return bReturnValue
    End Function


    Overridable Sub BeforeSetBayBowDimensionValue(ByVal windowset As AWindowset, ByVal sDimensionName As String, ByVal Value As Single, ByRef ReturnValue As Boolean, ByRef SkipBaseLogic As Boolean)

    End Sub


    Overridable Sub AfterSetBayBowDimensionValue(ByVal windowset As AWindowset, ByVal sDimensionName As String, ByVal Value As Single, ByRef ReturnValue As Boolean)

    End Sub

#End Region

#Region " Sync dimension values "

    Private Sub SyncIndividualWidth(ByVal windowset As AWindowset)
        Dim fValue As Single
        Dim AWindow As AWindow
        If IsBow(windowset) Then
            fValue = windowset.Dimensions.GetDimensionValue("Individual Frame Width")
            For Each AWindow In windowset.Windows
                ' Every window in a bow gets the same individual width.
                AWindow.Dimensions.SetDimensionValue("Frame Width", fValue)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Syncs the Flanker Frame Width to all the flanker windows without mulls.
    ''' </summary>
    ''' <param name="windowset">windowset to sync.</param>
    ''' <remarks></remarks>
    Private Sub SyncFlankerWidth(ByVal windowset As AWindowset)
        Dim fFlankerWidth As Single
        Dim AWindow_ As AWindow
        If IsBay(windowset) Then
            fFlankerWidth = windowset.Dimensions.GetDimensionValue("Flanker Frame Width")

            For Each AWindow_ In windowset.Windows
                ' A window missing either mull sits at an end and counts as a flanker.
                If IsNothing(AWindow_.LeftMull) OrElse IsNothing(AWindow_.RightMull) Then
                    AWindow_.Dimensions.SetDimensionValue("Frame Width", fFlankerWidth)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Handles the syncing of the center frame width for the Bay windowset.
    ''' </summary>
    ''' <param name="windowset">The windowset to sync.</param>
    Private Sub SyncCenterWidth(ByVal windowset As AWindowset)
        Dim fMullOffsets As Single
        Dim fCenterFrameWidth As Single
        Dim iNumWindows As Integer
        Dim NextWindow As AWindow
        If IsBay(windowset) Then
            fMullOffsets = CalculateBayBowMullOffsets(windowset)
            fCenterFrameWidth = windowset.Dimensions.GetDimensionValue("Center Frame Width")
            iNumWindows = windowset.Windows.Count - 2

            For Each NextWindow In windowset.Windows
                If NextWindow.LeftMull IsNot Nothing AndAlso NextWindow.RightMull IsNot Nothing Then
                    ' Each center window, one with mulls on both sides, gets an equal share of
                    ' center width less the mull offsets. The share divides by window count minus
                    ' 2, which assumes exactly two flankers. Example: center 70, offsets 4 and
                    ' five windows give 66 / 3 = 22.
                    NextWindow.Dimensions.SetDimensionValue("Frame Width", (fCenterFrameWidth - fMullOffsets) / iNumWindows)
                End If
            Next
        End If
    End Sub

#End Region

#Region " Bay/Bow Message Functions "

    Private Function IsBowOrBay(ByVal windowset As AWindowset) As Boolean
        Dim bReturnValue As Boolean = False
        ' A null windowset counts as neither.
        If windowset IsNot Nothing Then
            Select Case windowset.ProductConfiguration
                Case ProductConfigurations.Bay, ProductConfigurations.Bow
                    bReturnValue = True
                Case Else
                    'do nothing
            End Select
        End If
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Returns whether or not this is a Bow window.
    ''' </summary>
    ''' <param name="windowset">The Bow/Bay windowset to check</param>
    ''' <returns>True if windowset is a Bow windowset, otherwise false</returns>
    Private Function IsBow(ByVal windowset As AWindowset) As Boolean
        Return (windowset IsNot Nothing AndAlso windowset.ProductConfiguration = ProductConfigurations.Bow)
    End Function

#End Region


End Class
