REM The NonCS_CalcLimitations class contains several methods for applying both hardcoded
REM Limitations and user-created Limitations for multiple Configuration
REM environments, Window sets, Windows, Wrappings, and WindowGroups that objects can either inherit or override; CalculateLimitations is
REM the main process that coordinates all calculation of
REM hardcoded and user-created Limitations and stores the resulting
REM Limitations in the VSACommon "LimitationErrors" ArrayList object.
Imports WeltaRia.PKLibrary.GrilleBOMLogic
Imports WeltaRia.PKLibrary.SharedLibrary
Imports WeltaRia.DoorModels
Imports ZALDETIA.CommonLibrary


''' <summary>
''' Collects limitation records for a configuration into the common object's LimitationErrors list,
''' and turns hard-stop limitations and unanswered items into question, dimension and grille stop
''' types. CalculateLimitations drives the work in a fixed order: it gathers meta limitations, adds
''' ADP limitations and the mulling and alignment checks, applies the meta limitations, calls the
''' rule-based hooks from windows up to the window group, runs the rough-opening and desired-size
''' checks, and ends with the door order guide check. Every stage appends to the same
''' LimitationErrors list, and DataAccess supplies translated messages and the backend measurement
''' type. The rating methods choose the best-performing rating rules and build requirement messages
''' from them. Many members are Overridable and empty here: the rule hooks, custom conditions and
''' actions, the ADP modifier and the custom meta calculation are extension points.
''' </summary>
Public Class NonCS_CalcLimitations

    Inherits VSAPKLibrary

#Region " Public Properties, Methods, and Functions "

    ''' <summary>
    ''' The order of stages fixes the order of entries in common.LimitationErrors. Meta limitations
    ''' are fetched first but evaluated only after the ADP entries and the mulling checks have been
    ''' added. Rule hooks then run for windows, windowsets, the wrapping and the window group. The
    ''' door workflow check runs last. The stages shown only add entries; none of them removes one.
    ''' </summary>
    Public Overridable Sub CalculateLimitations(ByVal common As VSACommon)
        StatusLogging.WriteSimpleLogMessage("<CalculateLimitations>")

        ' Determine the available Limitations
        Dim oMetaList As LimitationMetaDataList = Me.GetAvailableLimitations(common)

        'PRC enhancements have to come after the available limitations because some of the ADP limitations 
        'may get overwritten by the LimitationMetaDataList.ApplyAvailableLimitations
        ApplyADPLimitations(common)

        ' Only the first windowset's parent group is used for the mulling checks. A configuration
        ' without windowsets, or one whose first set has no parent group, skips them entirely.
        If common.WindowSets.Count <> 0 AndAlso common.WindowSets(0).ParentWindowGroup IsNot Nothing Then
            With common.WindowSets(0).ParentWindowGroup
                'Determine if opening up logic (CalculateStartYs) needs to be considered
                Dim bStartYsLogic As Boolean = (.CalculateStartYsVersion = CalculateStartYsVersions.FromPK)
                If bStartYsLogic Then
                    Select Case .MullingWorkflow
                        Case MullingWorkflows.NewMainMulls, MullingWorkflows.ChooseMullingOption
                        Case Else
                            bStartYsLogic = False
                    End Select
                End If
                'Determine if mulling option validation is occuring this calculation.
                Dim bJustMullingLogic As Boolean = False
                ' The group is checked only when the first window of its first windowset is one of
                ' common.Windows, meaning the current calculation covers that group. A group with
                ' no windowsets, or an empty first set, leaves the flag False.
                If .WindowSets.Count <> 0 AndAlso .WindowSets(0).Windows.Count <> 0 Then bJustMullingLogic = common.Windows.Contains(.WindowSets(0).Windows(0))
                'Validate tha mull options, mull sites, and window alignments
                If bJustMullingLogic And bStartYsLogic Then
                    'Validate Each Mull
                    For Each oMull As Mull In .mulls
                        ' Each mull in the group gets its own check, and every failing mull
                        ' contributes at most one entry.
                        common.LimitationErrors.AddRange(ValidateMullOptions(oMull, common.WindowSets(0).ParentWindowGroup))
                    Next
                    ' This value is the TooClose limit passed to ValidateWindowAlignment: 0.75 by
                    ' default and 20 when the backend measures in metric. Edge gaps above the
                    ' small alignment tolerance and no larger than this value are reported.
                    Dim dMaxMullErrorTolerance As Single = 0.75
                    If DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.Metric Then
                        dMaxMullErrorTolerance = 20.0F
                    End If


                    'Validate that windows are aligned properly
                    common.LimitationErrors.AddRange(ValidateWindowAlignment(common.WindowSets(0).ParentWindowGroup, dMaxMullErrorTolerance))
                    'Then build Mulling Sites and validate.
                    Dim params As New GenerateMullingSitesParameters(common.WindowSets(0).ParentWindowGroup)
                    ' The library fills params with its mulling site settings before any site is
                    ' generated. ValidateMullSites passes this same params object into site
                    ' generation for each windowset, so the call must come before the loop.
                    LibraryObject.GetMullingSiteSettings(params)
                    For Each ws As AWindowset In .WindowSets
                        ' Circle windowsets have no mulling sites to check and are skipped.
                        ' ValidateMullSites repeats this test for callers that reach it directly.
                        If ws.Shape <> WindowTypes.Circle Then
                            common.LimitationErrors.AddRange(ValidateMullSites(ws, params))
                        End If
                    Next
                End If
            End With
        End If

        ' Meta limitations gathered at the start are evaluated only now, so their entries follow
        ' the ADP and mulling entries already in the list.
        Me.ApplyAvailableLimitations(common, oMetaList)

        ' Each top-level window gets the window rule hook, and the recursive helper carries it
        ' down to every sub unit beneath it.
        For Each window As AWindow In common.Windows
            ApplyRuleBasedLimitationsToWindowRecur(common, window)
        Next

        'V470 Need to validate DesiredUserSizes
        For Each ws As AWindowset In common.WindowSets
            ' The windowset rule hook runs only for sets whose first window belongs to this
            ' calculation. The RO width, RO height and desired-size checks below run for every
            ' windowset in common, whatever this flag says.
            Dim bInclude As Boolean = False
            If ws.Windows.Count <> 0 Then bInclude = common.Windows.Contains(ws.Windows(0))

            If bInclude Then ApplyRuleBasedLimitations(common, ws)
            'V470 Need to validate DesiredUserSizes.
            ValidateUserROWidth(common, ws)
            ValidateUserROHeight(common, ws)
            DesiredSizeValidation(common, ws)
        Next

        ' Only the first window's parent wrapping is checked, so the wrapping hook runs at most
        ' once per calculation.
        If common.Windows.Count <> 0 AndAlso common.Windows(0).ParentWrapping IsNot Nothing Then
            With common.Windows(0).ParentWrapping
                ApplyRuleBasedLimitations(common, common.Windows(0).ParentWrapping)
            End With
        End If

        ' The window group hook uses the same membership test as the mulling checks. The first
        ' window of the group's first windowset must be in common.Windows.
        If common.WindowSets.Count <> 0 AndAlso common.WindowSets(0).ParentWindowGroup IsNot Nothing Then
            Dim bWGLimitations As Boolean = False
            With common.WindowSets(0).ParentWindowGroup
                If .WindowSets.Count <> 0 AndAlso .WindowSets(0).Windows.Count <> 0 Then bWGLimitations = common.Windows.Contains(.WindowSets(0).Windows(0))
                If bWGLimitations Then ApplyRuleBasedLimitations(common, common.WindowSets(0).ParentWindowGroup)
            End With
        End If

        If common.WindowSets.Count <> 0 AndAlso common.WindowSets(0).ParentWindowGroup IsNot Nothing Then

            ' Workflow settings are read from the first windowset only. When that workflow is the
            ' door order guide, every window in common gets the standard width and height checks.
            Dim DimWSSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(common.WindowSets(0))

            Select Case DimWSSettings.CurrentWorkFlow
                Case DimensionWorkflowSettingsTS.WorkflowTypes.DoorOrderGuideWF
                    Me.DoorVendorWF_StandardLimitations(common)
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Evaluates each meta limitation from GetAvailableLimitations in list order and appends the
    ''' ones that fire.
    ''' </summary>
    Public Overridable Sub ApplyAvailableLimitations(ByVal oCommon As MIREVELCommon, ByVal oAvailableLimitations As LimitationMetaDataList)
        Dim oLimit As Limitations = Nothing

        ' oLimit is declared once outside the loop and handed to each item's CalculateLimitation
        ' along with the custom handler. An item contributes only when that call returns True and
        ' IsLimitationValid accepts the result. ModifyLimitationBeforeApply runs before the add,
        ' so the kit rewording reaches the stored message. Example: with three items where only
        ' the second returns True, exactly one entry is added.
        For i As Integer = 0 To oAvailableLimitations.Count - 1
            If oAvailableLimitations(i).CalculateLimitation(oLimit, GetCalcCustomLimitationHandler(oCommon)) AndAlso IsLimitationValid(oLimit) Then
                ModifyLimitationBeforeApply(oLimit, oAvailableLimitations(i))
                oCommon.LimitationErrors.Add(oLimit)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only writes a log line in this class. Room-level limitations come from overrides.
    ''' </summary>
    Public Overridable Sub CalcRoomLimitations(ByVal room As ARoom)
        StatusLogging.WriteSimpleLogMessage("<CalcRoomLimitations>")

    End Sub

    ''' <summary>
    ''' The delegate points at this instance's CalculateCustomLimitation. An override of that
    ''' function is therefore what meta items call when they need a custom result.
    ''' </summary>
    Public Overridable Function GetCalcCustomLimitationHandler(ByVal sourceCommon As MIREVELCommon) As LimitationMetaData.CalculateCustomLimitationHandler
        Return AddressOf CalculateCustomLimitation
    End Function

    Public Overridable Function GetAvailableLimitations(ByVal common As VSACommon) As LimitationMetaDataList
        StatusLogging.WriteSimpleLogMessage("<CalculateLimitations -> GetAvailableLimitations>  Began Getting Available Meta Limitations")

        Dim oAvailableLimitations As LimitationMetaDataList = New LimitationMetaDataList()
        ' The empty list created on the line above is replaced by the shared library's result,
        ' which is returned unchanged.
        oAvailableLimitations = SharedLibrary.GetAvailableLimitations(common, DataAccess)
        Return oAvailableLimitations
    End Function

    ''' <summary>
    ''' Returns False and leaves ReturnLimitation untouched, so this class never produces a custom
    ''' meta limitation. An override can fill ReturnLimitation and return True to have
    ''' ApplyAvailableLimitations add it.
    ''' </summary>
    Public Overridable Function CalculateCustomLimitation(ByVal SourceMetaLimitation As LimitationMetaData, ByRef ReturnLimitation As Limitations) As Boolean
        StatusLogging.WriteSimpleLogMessage("<CalculateLimitations -> CalculateCustomLimitation>  Began Calculating Custom Limitations")

        Dim bLimited As Boolean = False

        Return bLimited
    End Function

    ''' <summary>
    ''' Forwards the type text to the shared mapping; an override changes the mapping used by this
    ''' instance.
    ''' </summary>
    Public Overridable Function GetStandardMetaLimitationType(ByVal SourceType As String) As StandardLimitations
        Return SharedLibrary.GetStandardMetaLimitationType(SourceType)
    End Function

    ''' <summary>
    ''' Sash kits and grille-only kits both count as kits for the Frame-to-Sash wording below.
    ''' </summary>
    Private Function IsSashKit(ByVal productType As ProductTypes) As Boolean
        'Is a Sash or Grille Bar only Kit?
        Return productType = ProductTypes.SashKit OrElse productType = ProductTypes.GrilleOnlyKit
    End Function

    ''' <summary>
    ''' Only Method_T meta limitations are reworded. The referenced windowset's product type and
    ''' base product type are tested first, and the window's are tested only when the windowset did
    ''' not qualify. If either is a kit, every occurrence of the translated word for Frame becomes
    ''' the translated word for Sash. String.Replace is case-sensitive, so the word in any other
    ''' case stays as it is.
    ''' </summary>
    Private Sub SashKitMessageRename(ByVal oLimit As Limitations, ByVal limitMD As LimitationMetaData)
        'Need to replace frame with sash for method t limitations.
        If limitMD.Type = MetaLimitationTypes.Method_T Then
            Dim bIsSashKit As Boolean = False
            'Is Sash Kit on WindowSet Referenced?
            If limitMD.RequiredData.SourceWindowset IsNot Nothing Then
                bIsSashKit = IsSashKit(limitMD.RequiredData.SourceWindowset.ProductType) OrElse IsSashKit(limitMD.RequiredData.SourceWindowset.BaseProductType)
            End If
            'Is Sash Kit on Window Referenced?
            If Not bIsSashKit Then
                If limitMD.RequiredData.SourceWindow IsNot Nothing Then
                    bIsSashKit = IsSashKit(limitMD.RequiredData.SourceWindow.ProductType) OrElse IsSashKit(limitMD.RequiredData.SourceWindow.BaseProductType)
                End If
            End If

            'Replace the word frame with sash.  This allows additional flexibility in changing the messges later.
            If bIsSashKit Then
                oLimit.Message = oLimit.Message.Replace(DataAccess.GetStandardPKMessageTranslation(2527, "Frame"), DataAccess.GetStandardPKMessageTranslation(2528, "Sash"))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Modify a limitation before it is applied, such as the kit message alterations.
    ''' </summary>
    Public Overridable Sub ModifyLimitationBeforeApply(ByVal oLimit As Limitations, ByVal limitMD As LimitationMetaData)
        ' ApplyAvailableLimitations calls this for each accepted entry before adding it. An
        ' override that still wants the kit rewording must call this base method.
        SashKitMessageRename(oLimit, limitMD)
    End Sub

    ''' <summary>
    ''' Looks through the snapshots for any change in the growth direction.
    ''' </summary>
    Public Overridable Sub GetDimensionPreviewMinMaxValues(ByVal param As GetDimensionPreviewMinMaxValuesParameters)
        Dim bHaveGrowth As Boolean = False
        ' The scan stops at the first snapshot that is a top shift-down, a bottom shift-down or a
        ' right-end shift-down. Every other difference type continues the loop, so bHaveGrowth is
        ' True only when such a snapshot exists.
        For Each oItem As QASnapshot In param.QASnapShots
            Select Case oItem.DifferenceType

                Case QADifferenceType.StartY_Top_ShiftDown, QADifferenceType.EndY_Bottom_ShiftDown, QADifferenceType.EndX_Right_ShiftDown


                Case Else
                    Continue For
            End Select
            bHaveGrowth = True
            Exit For
        Next
        If bHaveGrowth Then
        End If
    End Sub


    ''' <summary>
    ''' This is stated only but applied by customers that implemnt and override.
    ''' </summary>
    Protected Sub DoorVendorWF_StandardLimitations(ByVal sourceCommon As MIREVELCommon)

        ' lim is shared by the width and height checks for each window. It is added only after a
        ' call returns True, and each such call assigns a new Limitations object, so the two
        ' entries stay distinct.
        Dim lim As Limitations = Nothing
        For Each oWindow As AWindow In sourceCommon.Windows

            'Validate DesiredWidth Selections 
            If DoorVendorWF_StandardSizeValidation(oWindow, MeasurementTypes.Width, lim) Then
                sourceCommon.LimitationErrors.Add(lim)
            End If

            If DoorVendorWF_StandardSizeValidation(oWindow, MeasurementTypes.Height, lim) Then
                sourceCommon.LimitationErrors.Add(lim)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True and sets limit when the window's frame dimension of the given kind is visible
    ''' but has no visible, non-blank answer, meaning no standard size fits the desired entry.
    ''' Otherwise limit is left as it was.
    ''' </summary>
    Private Function DoorVendorWF_StandardSizeValidation(ByVal sourceWindow As AWindow, ByVal dimensionType As MeasurementTypes, ByRef limit As Limitations) As Boolean
        Dim bLimited As Boolean = False
        Dim oFrameDim As Dimension = Nothing
        Dim oVisibleWindowsetDesired As Dimension = Nothing

        Select Case dimensionType

            Case MeasurementTypes.Width

                ' Width uses the window's OverallFrameWidth dimension. For the message reference,
                ' the windowset's Desired Width is preferred, with Desired TipToTip Width used
                ' when Desired Width is missing or hidden. A window without a parent windowset has
                ' no desired reference.
                oFrameDim = sourceWindow.Dimensions.FindByType(MeasurementTypes.OverallFrameWidth)
                If sourceWindow.ParentWindowset IsNot Nothing Then

                    oVisibleWindowsetDesired = sourceWindow.ParentWindowset.Dimensions("Desired Width")
                    If oVisibleWindowsetDesired Is Nothing OrElse oVisibleWindowsetDesired.Visible = False Then
                        oVisibleWindowsetDesired = sourceWindow.ParentWindowset.Dimensions("Desired TipToTip Width")
                    End If

                End If

            Case MeasurementTypes.Height

                ' Height follows the same steps with OverallFrameHeight and the Desired Height or
                ' Desired TipToTip Height dimensions.
                oFrameDim = sourceWindow.Dimensions.FindByType(MeasurementTypes.OverallFrameHeight)
                If sourceWindow.ParentWindowset IsNot Nothing Then

                    oVisibleWindowsetDesired = sourceWindow.ParentWindowset.Dimensions("Desired Height")
                    If oVisibleWindowsetDesired Is Nothing OrElse oVisibleWindowsetDesired.Visible = False Then
                        oVisibleWindowsetDesired = sourceWindow.ParentWindowset.Dimensions("Desired TipToTip Height")
                    End If
                End If
        End Select

        ' A missing or hidden frame dimension never raises a limitation. Otherwise a count of zero
        ' visible, non-blank answers is the failure case.
        If oFrameDim IsNot Nothing AndAlso oFrameDim.Visible Then
            Dim iCounter As Integer = 0

            'Count the number of visible not blank answers.
            For Each oAnswer As Answer In oFrameDim.Answers.GetVisibleAnswers
                If oAnswer.IsBlankAnswer = False Then
                    iCounter = iCounter + 1
                End If
            Next
            If iCounter < 1 Then
                limit = New Limitations()
                With limit
                    .LimitationLevel = LimitationLevels.SizingRules
                    .LimitationType = LimitationTypes.MethodT
                    .DisplayInLimitationPreview = False
                    ' The entry points at the desired dimension when one was found, so the user is
                    ' sent to what they typed. Otherwise it points at the frame dimension.
                    If oVisibleWindowsetDesired IsNot Nothing Then
                        .ReferenceToSource = oVisibleWindowsetDesired
                    Else
                        .ReferenceToSource = oFrameDim
                    End If
                    ' dimensionType.ToString.ToLower turns MeasurementTypes.Width into "width", so
                    ' the default text reads "no valid standard widths".
                    .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2522, "There are no valid standard {0}s for the desired size entered."), dimensionType.ToString.ToLower)
                End With
                bLimited = True

            End If

        End If

        Return bLimited

    End Function

    ''' <summary>
    ''' Compares the windowset's desired sizes with the matching computed sizes and adds an oversize
    ''' or undersize entry for each desired dimension that is out of range.
    ''' </summary>
    Protected Sub DesiredSizeValidation(ByVal sourceCommon As MIREVELCommon, ByVal sourceWindowset As AWindowset)

        If sourceCommon Is Nothing Then Return
        If sourceWindowset Is Nothing Then Return

        Dim settings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(sourceWindowset)
        Dim desiredDims As New List(Of String)
        ' The tip-to-tip type chooses the pair: OverallFrameSize checks Desired Width and Desired
        ' Height, and every other type checks the TipToTip desired pair.
        Dim tipToTipType As TipToTipTypes = SharedLibrary.GetTipToTipType(sourceWindowset)
        With tipToTipType
            Select Case tipToTipType
                Case TipToTipTypes.OverallFrameSize
                    desiredDims.Add("Desired Width")
                    desiredDims.Add("Desired Height")
                Case Else
                    desiredDims.Add("Desired TipToTip Width")
                    desiredDims.Add("Desired TipToTip Height")
            End Select
        End With


        For Each desieredDimName As String In desiredDims

            'Declaration
            Dim oLim As Limitations = Nothing
            Dim Desired As String = String.Empty
            Dim DesiredDim As Dimension = sourceWindowset.Dimensions(desieredDimName)

            'Tests
            If DesiredDim Is Nothing Then Continue For
            ' A missing desired dimension, or one with no positive value, means nothing was
            ' entered, so it is skipped.
            If DesiredDim.Value <= 0 Then Continue For

            'Get overall frame value  Validate Small to Large
            Select Case desieredDimName
                Case "Desired Width"
                    Desired = "Overall Frame Width"
                Case "Desired Height"
                    Desired = "Overall Frame Height"
                Case "Desired TipToTip Width"
                    Desired = "TipToTip Width"
                Case "Desired TipToTip Height"
                    Desired = "TipToTip Height"
            End Select

            'Covert the Source DimensionType To velues that will fit the in the English sentence of the message.
            Dim sourceTypeDisplayMessage As String = DataAccess.GetStandardPKMessageTranslation(2523, "desired")
            ' Outside the assessment workflow, oversize entries are ConfigurationRules and iMin
            ' stays 0, so any excess is reported.
            Dim errorLevel As LimitationLevels = LimitationLevels.ConfigurationRules
            Dim iTolerance As Single = settings.DesiredSizeTolerance
            Dim iMin As Single = 0.0F

            'In the assessment workflow oversized units only give a warning beyond the tolerance set by settings.DesiredSizeTolerance.
            If settings.CurrentWorkFlow = DimensionWorkflowSettingsTS.WorkflowTypes.AssessmentWF Then
                errorLevel = LimitationLevels.AutoAdjust
                sourceTypeDisplayMessage = DataAccess.GetStandardPKMessageTranslation(2524, "Assessment".ToLower)
                iMin = settings.DesiredSizeTolerance
            End If

            'Define Confition of the over under
            Dim oCompared As Single = sourceWindowset.Dimensions.GetDimensionValue(Desired, -1.0F)
            Dim oCurrent As Single = DesiredDim.Value
            If oCompared > 0 Then
                ' A result of 1 from DesiredSizeToleranceValidation selects the oversize message,
                ' and a result of -1 from the second call selects the undersize warning. The
                ' oversize call passes -iMin, while the undersize call passes the configured
                ' tolerance. Example: outside assessment with a tolerance of 0.5, the first call
                ' receives 0 and the second receives 0.5.
                If DesiredSizeToleranceValidation(oCurrent, oCompared, iMin * -1) = 1 Then
                    Dim sMessage As String = String.Empty

                    'Warnings only in the assessment workflow
                    If errorLevel = LimitationLevels.AutoAdjust Then
                        If iMin > 0.0F Then
                            sMessage = DataAccess.GetStandardPKMessageTranslation(2529, "Warning: This configuration is more than {0} larger than the {1} size, please adjust the {2} size or call size")
                            sMessage = String.Format(sMessage, iMin, sourceTypeDisplayMessage, sourceTypeDisplayMessage)
                        Else
                            sMessage = DataAccess.GetStandardPKMessageTranslation(2530, "Warning: This configuration is larger than the {0} size, please adjust the {1} size or call size")
                            sMessage = String.Format(sMessage, sourceTypeDisplayMessage, sourceTypeDisplayMessage)
                        End If
                    Else
                        If iMin > 0.0F Then
                            sMessage = DataAccess.GetStandardPKMessageTranslation(2531, "This configuration is more than {0} larger than the {1} size, please adjust the {2} size or call size")
                            sMessage = String.Format(sMessage, iMin, sourceTypeDisplayMessage, sourceTypeDisplayMessage)

                        Else
                            sMessage = DataAccess.GetStandardPKMessageTranslation(2525, "This configuration is larger than the {0} size, please adjust the {1} size or call size")
                            sMessage = String.Format(sMessage, sourceTypeDisplayMessage, sourceTypeDisplayMessage)
                        End If
                    End If

                    ' Oversize entries keep the level chosen above and point at the desired
                    ' dimension. They are kept out of the limitation preview.
                    oLim = CreateLimitation(sMessage, errorLevel, LimitationTypes.Sizing, DesiredDim, False)

                ElseIf DesiredSizeToleranceValidation(oCurrent, oCompared, iTolerance) = -1 Then
                    ' Undersize results are always AutoAdjust warnings and always quote
                    ' settings.DesiredSizeTolerance, in any workflow.
                    oLim = CreateLimitation(String.Format(DataAccess.GetStandardPKMessageTranslation(2526, "Warning: This product is more than {0} less than the {1} size, please check actual dimensions to verify size of unit"), settings.DesiredSizeTolerance, sourceTypeDisplayMessage), LimitationLevels.AutoAdjust, LimitationTypes.Sizing, DesiredDim, False)
                End If
            End If

            If oLim IsNot Nothing Then sourceCommon.LimitationErrors.Add(oLim)
        Next

    End Sub

    ''' <summary>
    ''' Checks the rating questions on the window's Unit Type group against their required gateways.
    ''' It then adds one limitation for each best-performing rating rule that the window does not
    ''' yet meet.
    ''' </summary>
    Public Overridable Sub CalculateUnitRatingLimitations(ByVal SourceCommon As MIREVELCommon, ByVal SourceWindow As AWindow)
        'Try to validate the rating values set on the unit-
        Dim sCalculatedOverallRating As Single
        Dim sCalculatedPositiveDPRating As Single
        Dim sCalculatedNegativeDPRating As Single

        Dim sOverallRating As Single
        Dim sPositiveDPRating As Single
        Dim sNegativeDPRating As Single

        Dim bRatingErrorExists As Boolean = False
        Dim sRatingType As String = Nothing

        ' Without a Unit Type group every value stays 0 and sRatingType stays Nothing. The
        ' combined test further down then fails, and nothing is added.
        Dim oUTQuestionGroup As QuestionGroup = SourceWindow.QuestionGroups("Unit Type")
        If oUTQuestionGroup IsNot Nothing Then
            'Get current value of Rating Type for the window
            sRatingType = GetRatingType(SourceWindow)

            'Get DPGateways values
            Dim oQuestion As Question = oUTQuestionGroup.Questions("Overall Rating")
            ' A missing question leaves its value at 0, which reads as no required or calculated
            ' rating.
            If oQuestion IsNot Nothing Then sOverallRating = oQuestion.CurrentFloatValue
            oQuestion = oUTQuestionGroup.Questions("Positive DP Rating")
            If oQuestion IsNot Nothing Then sPositiveDPRating = oQuestion.CurrentFloatValue
            oQuestion = oUTQuestionGroup.Questions("Negative DP Rating")
            If oQuestion IsNot Nothing Then sNegativeDPRating = oQuestion.CurrentFloatValue

            'Get Calculated values
            oQuestion = oUTQuestionGroup.Questions("Calculated Overall Rating")
            If oQuestion IsNot Nothing Then sCalculatedOverallRating = oQuestion.CurrentFloatValue
            oQuestion = oUTQuestionGroup.Questions("Calculated Positive DP Rating")
            If oQuestion IsNot Nothing Then sCalculatedPositiveDPRating = oQuestion.CurrentFloatValue
            oQuestion = oUTQuestionGroup.Questions("Calculated Negative DP Rating")
            If oQuestion IsNot Nothing Then sCalculatedNegativeDPRating = oQuestion.CurrentFloatValue

            ' A rating type of "No" turns off both the not-rated check and the shortfall check.
            If sRatingType <> "No" Then

                'Make sure ratings are set
                If sCalculatedPositiveDPRating < 0 Or sCalculatedNegativeDPRating < 0 Or sCalculatedOverallRating < 0 Then

                    Dim oLimit As Limitations = CreateRatingNotSetLimitation(SourceWindow)
                    If oLimit IsNot Nothing Then SourceCommon.LimitationErrors.Add(oLimit)
                End If

                'See if ratings match the gateways
                If sCalculatedPositiveDPRating < sPositiveDPRating Or _
                   sCalculatedNegativeDPRating < sNegativeDPRating Or _
                   sCalculatedOverallRating < sOverallRating Then
                    'Not worthy rating
                    Dim oLimit As New Limitations
                    ' Any calculated value below its required gateway raises this SizingRules
                    ' entry. bRatingErrorExists then raises the rule limitations below to
                    ' SizingRules as well. Example: a required positive rating of 50 with a
                    ' calculated 40 gives 40 < 50 and one entry.
                    With oLimit
                        .LimitationLevel = LimitationLevels.SizingRules
                        .LimitationType = LimitationTypes.MethodT
                        .Message = DataAccess.GetStandardPKMessageTranslation(2514, "This unit is rated lower than the required rating.  Please adjust configuration to increase rating value.")
                        .ReferenceToSource = SourceWindow
                        .DisplayInLimitationPreview = False
                    End With
                    SourceCommon.LimitationErrors.Add(oLimit)
                    bRatingErrorExists = True
                End If

            End If
        End If

        ' Rule limitations start at AutoAdjust, and the loop raises them to SizingRules when a
        ' shortfall was found above.
        Dim oLimitations As New LimitationList
        Dim errorLevel As LimitationLevels = LimitationLevels.AutoAdjust

        ' The rule lookup runs when any required or calculated value is set and the type is not
        ' "No". Every best rule's limitations are collected in oLimitations and then appended
        ' together.
        If (sPositiveDPRating > 0 Or sNegativeDPRating > 0 Or sOverallRating > 0 Or _
                sCalculatedPositiveDPRating <> 0 Or sCalculatedNegativeDPRating <> 0 Or _
                sCalculatedOverallRating <> 0) And sRatingType <> "No" Then
            'Find best performing rating
            Dim colRatingRule As RatingRuleCollection = FindBestPerformingRating(SourceWindow)
            'At this point the collection contains all performing options with the best overall rating
            'Loop through all options and add the limitations
            If colRatingRule IsNot Nothing AndAlso colRatingRule.Count > 0 Then
                For Each oRating As RatingRule In colRatingRule

                    If bRatingErrorExists Then errorLevel = LimitationLevels.SizingRules

                    oLimitations.AddRange(BuildRatingRuleLimitation(oRating, SourceCommon, SourceWindow, errorLevel))

                Next

                ' Add limits to the SourceCommon.LimitiationErrors
                SourceCommon.LimitationErrors.AddRange(oLimitations)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds at most one limitation for a rating rule. Its message lists the unmet requirements,
    ''' or says that none are needed when the rule has no requirements but differs from the
    ''' calculated rating.
    ''' </summary>
    Public Overridable Function BuildRatingRuleLimitation(ByVal CurrentRatingRule As RatingRule, ByVal SourceCommon As MIREVELCommon, ByVal SourceWindow As AWindow, ByVal DefaultLimitationLevel As LimitationLevels) As LimitationList

        Dim RuleCheckMessage As String = ""
        Dim returnLimitationList As New LimitationList
        'Test winning window to make sure Rating in Question is set so that Limitation can be built
        'Test to make sure all requirements are met
        Dim limitationResult As New Limitations
        Dim TestQuestion As Question
        'For each requirement test if it's been applied
        Dim MinimumStopType As StopTypeEnum = StopTypeEnum.SameLevel
        Dim bLimitCreated As Boolean = False

        With limitationResult

            ' The caller's level is used as is; SizingRules also switches MinimumStopType to
            ' NewLevel.
            .LimitationLevel = DefaultLimitationLevel

            If .LimitationLevel = LimitationLevels.SizingRules Then
                MinimumStopType = StopTypeEnum.NewLevel
            End If
            .LimitationType = LimitationTypes.MethodT
            .DisplayInLimitationPreview = False
        End With

        Dim RuleRequirement As RatingRuleRequirement
        Dim RequirementQuestions As QuestionList
        ' For each requirement, only the first question found not applied is recorded. Its phrase
        ' is appended, the question is flagged for attribute display, and the inner loop exits, so
        ' each requirement adds at most one phrase. The first such question across all
        ' requirements becomes the source. Example: two unmet requirements give "A must have an
        ' answer of X, B must have an answer of Y".
        For Each RuleRequirement In CurrentRatingRule.RatingRuleRequirements

            'Find Question for Rule Requirement.
            RequirementQuestions = Me.FindRatingRequirementQuestion(SourceWindow, RuleRequirement)

            For Each TestQuestion In RequirementQuestions 'We loop through the requirment questions to perform runtime requirement selection overrides
                If Not IsRatingRequirementApplied(SourceWindow, CurrentRatingRule, RuleRequirement, TestQuestion) Then
                    'If a Question has not been applied then add to Limitation and set stop type.
                    If Len(RuleCheckMessage) > 0 Then
                        RuleCheckMessage = RuleCheckMessage & ", "
                    End If
                    RuleCheckMessage = RuleCheckMessage & Me.GetRuleRequirementLimitationMessage(TestQuestion, RuleRequirement)
                    'Need to check that the limitation has been created in this collection
                    bLimitCreated = True
                    TestQuestion.IncludeInAttributeDisplay = True
                    'Set the new limitation we are making the source for this specific question.
                    If limitationResult.ReferenceToSource Is Nothing Then
                        limitationResult.ReferenceToSource = TestQuestion
                        'Exit the loop
                        Exit For
                    End If
                    Exit For

                End If
            Next
        Next

        'There are no requirements, we need to check if this is the winning performance rating
        If CurrentRatingRule.RatingRuleRequirements.Count = 0 Then
            ' A rule with no requirements produces an entry only when ThrowNoRequirementLimit
            ' finds a calculated rating that differs from the rule. If no source has been set, the
            ' source defaults to this calculation object.
            bLimitCreated = ThrowNoRequirementLimit(SourceWindow, CurrentRatingRule)
            If limitationResult.ReferenceToSource Is Nothing Then limitationResult.ReferenceToSource = Me
        End If

        If bLimitCreated Then
            'Need to build the message and Add the new rating limitation to the list.
            Dim RatingValue As String = ""
            ' RatingValue lists the rule values that match its lookup type, joined by "/".
            ' Example: a positive-and-negative rule with 50 and 65 gives "50/65", and an overall
            ' rule with 40 gives "40". Zero values are left out.
            If CurrentRatingRule.OverallRatingValue > 0 And CurrentRatingRule.oRatingType.LookupType = RatingLookupType.CertifiedOverallRating Then
                RatingValue = CurrentRatingRule.OverallRatingValue.ToString
            End If
            If CurrentRatingRule.PositiveRatingValue > 0 And (CurrentRatingRule.oRatingType.LookupType = RatingLookupType.CertifiedPositiveandNegativeRating Or CurrentRatingRule.oRatingType.LookupType = RatingLookupType.CertifiedPositiveRating) Then
                If Len(RatingValue) > 0 Then RatingValue = RatingValue & "/"
                RatingValue = RatingValue & CStr(CurrentRatingRule.PositiveRatingValue)
            End If
            If CurrentRatingRule.NegativeRatingValue > 0 And (CurrentRatingRule.oRatingType.LookupType = RatingLookupType.CertifiedPositiveandNegativeRating Or CurrentRatingRule.oRatingType.LookupType = RatingLookupType.CertifiedNegativeRating) Then
                If Len(RatingValue) > 0 Then RatingValue = RatingValue & "/"
                RatingValue = RatingValue & CStr(CurrentRatingRule.NegativeRatingValue)
            End If
            ' RuleCheckMessage is empty only on the no-requirement path, which selects the "No
            ' requirements necessary" text. A space follows RatingValue only when it is non-empty.
            If Len(RuleCheckMessage) = 0 Then
                limitationResult.Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2517, "For {0} rating {1}  you must make these changes: No requirements necessary"), CurrentRatingRule.oRatingType.RatingType, IIf(Len(RatingValue) > 0, RatingValue & " ", ""))
            Else
                limitationResult.Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2516, "For {0} rating {1} you must make these changes: {2}"), CurrentRatingRule.oRatingType.RatingType, IIf(Len(RatingValue) > 0, RatingValue & " ", ""), RuleCheckMessage)
            End If
            returnLimitationList.Add(limitationResult)
        End If

        Return returnLimitationList

    End Function

    ''' <summary>
    ''' Used when a calculated rating is negative; the caller passes the window as the source.
    ''' </summary>
    Public Overridable Function CreateRatingNotSetLimitation(ByVal LimitSource As Object) As Limitations
        Dim oLimit As New Limitations
        With oLimit
            .LimitationLevel = LimitationLevels.SizingRules
            .LimitationType = LimitationTypes.MethodT
            .Message = DataAccess.GetStandardPKMessageTranslation(2518, "This unit could not be rated.  There is no test data for this configuration.")
            .ReferenceToSource = LimitSource
            .DisplayInLimitationPreview = False
        End With
        Return oLimit
    End Function

    ''' <summary>
    ''' Only visible questions are read, so hidden calculated ratings count as 0 and are ignored.
    ''' The function returns True as soon as a positive calculated value differs from the rule's
    ''' matching value. Example: a calculated overall rating of 50 against a rule overall of 40
    ''' returns True, and all-zero calculated values return False.
    ''' </summary>
    Private Function ThrowNoRequirementLimit(ByVal SourceWindow As AWindow, ByVal NoRequirementRule As RatingRule) As Boolean

        Dim DPNegativeRating As Single
        Dim sCalculatedOverallRating As Single
        Dim sCalculatedPositiveDPRating As Single
        Dim sCalculatedNegativeDPRating As Single
        Dim sOverallRating As Single
        Dim sPositiveDPRating As Single

        'Check to see if the unit has been rated yet
        'Get current value of Rating Type and Ratings from Question
        Dim oUTQuestionGroup As QuestionGroup = SourceWindow.QuestionGroups("Unit Type")

        If oUTQuestionGroup IsNot Nothing Then
            Dim oQuestion As Question
            'Get DPGateways values - OverallRating
            oQuestion = oUTQuestionGroup.Questions("Overall Rating")
            If oQuestion IsNot Nothing AndAlso QnAHelpers.IsQuestionVisible(oQuestion, True) Then sOverallRating = oQuestion.CurrentFloatValue
            oQuestion = oUTQuestionGroup.Questions("Positive DP Rating")
            If oQuestion IsNot Nothing AndAlso QnAHelpers.IsQuestionVisible(oQuestion, True) Then sPositiveDPRating = oQuestion.CurrentFloatValue
            oQuestion = oUTQuestionGroup.Questions("Negative DP Rating")
            If oQuestion IsNot Nothing AndAlso QnAHelpers.IsQuestionVisible(oQuestion, True) Then DPNegativeRating = oQuestion.CurrentFloatValue
            oQuestion = oUTQuestionGroup.Questions("Calculated Overall Rating")
            If oQuestion IsNot Nothing AndAlso QnAHelpers.IsQuestionVisible(oQuestion, True) Then sCalculatedOverallRating = oQuestion.CurrentFloatValue
            oQuestion = oUTQuestionGroup.Questions("Calculated Positive DP Rating")
            If oQuestion IsNot Nothing AndAlso QnAHelpers.IsQuestionVisible(oQuestion, True) Then sCalculatedPositiveDPRating = oQuestion.CurrentFloatValue
            oQuestion = oUTQuestionGroup.Questions("Calculated Negative DP Rating")
            If oQuestion IsNot Nothing AndAlso QnAHelpers.IsQuestionVisible(oQuestion, True) Then sCalculatedNegativeDPRating = oQuestion.CurrentFloatValue

            'Throw no requirement limit if a calculated rating does not match the rule.
            If sCalculatedOverallRating > 0 AndAlso NoRequirementRule.OverallRatingValue <> sCalculatedOverallRating Then Return True
            If sCalculatedPositiveDPRating > 0 AndAlso NoRequirementRule.PositiveRatingValue <> sCalculatedPositiveDPRating Then Return True
            If sCalculatedNegativeDPRating > 0 AndAlso NoRequirementRule.NegativeRatingValue <> sCalculatedNegativeDPRating Then Return True
        End If

        Return False

    End Function


    Public Overridable Function GetRuleRequirementLimitationMessage(ByVal RequiredQuestion As Question, ByVal RuleRequirement As RatingRuleRequirement) As String
        ' Forms one requirement phrase from the question's display name and the answer name the
        ' rule needs.
        Return String.Format(DataAccess.GetStandardPKMessageTranslation(2519, "{0} must have an answer of {1}"), RequiredQuestion.DisplayName, RuleRequirement.AnswerName)
    End Function

    Public Overridable Function FindRatingRequirementQuestion(ByVal SourceWindow As AWindow, ByVal RuleRequirement As RatingRuleRequirement) As QuestionList
        ' Returns the questions that may satisfy the requirement; BuildRatingRuleLimitation tests
        ' each in turn.
        Return RatingHelperRoutines.FindRatingRequirementQuestion(SourceWindow, RuleRequirement)
    End Function

    ''' <summary>
    ''' Looks up the rating rules for the window's size, group and type, and narrows them in two
    ''' passes to the options with the best rating.
    ''' </summary>
    Public Overridable Function FindBestPerformingRating(ByVal SourceWindow As AWindow) As RatingRuleCollection

        Dim RatingRuleReturnCollection As New RatingRuleCollection
        Dim RuleLookup As New RatingRuleLookupSettings
        Dim TestRatingRuleCollection As New RatingRuleCollection
        Dim PassedRequirementCollection As New RatingRuleCollection
        Dim BestPerformingOptions As New RatingRuleCollection
        Dim BestweightValue As Single = [Single].MaxValue
        Dim BestOverallRatingValue As Single = [Single].MinValue
        Dim RatingRuleRecords As New RatingRuleCollection
        Dim SortOrder As RatingComparisonType = RatingComparisonType.None
        Dim oRatingType As RatingType

        'Set up rating lookup criteria
        With RuleLookup
            ' The lookup uses the unit-size dimension type with the window's width and height, its
            ' rating group name and its rating type.
            .DimensionType = RatingDimensionType.UnitSize
            .RatingGroupName = GetRatingGroupName(SourceWindow)
            .RatingType = GetRatingType(SourceWindow)
            .UnitWidth = SourceWindow.Width
            .UnitHeight = SourceWindow.Height
            .SourceWindow = SourceWindow

            'Get min ratings based on rating lookup type
            oRatingType = New RatingType(.RatingType, SourceWindow.LibraryObject)
            .RatingLookupType = oRatingType.LookupType
            .RatingComparisonType = oRatingType.ComparisonType
            Select Case .RatingLookupType
                Case RatingLookupType.CertifiedPositiveRating
                    'Get positive gateway
                    .MinimumPositiveRating = QnAHelpers.GetQuestionFloatValue(SourceWindow, "Unit Type", "Positive DP Rating")

                Case RatingLookupType.CertifiedNegativeRating
                    'Get negative gateway
                    .MinimumNegativeRating = QnAHelpers.GetQuestionFloatValue(SourceWindow, "Unit Type", "Negative DP Rating")

                Case RatingLookupType.CertifiedPositiveandNegativeRating
                    'Get negative gateway
                    .MinimumNegativeRating = QnAHelpers.GetQuestionFloatValue(SourceWindow, "Unit Type", "Negative DP Rating")
                    'Get positive gateway
                    .MinimumPositiveRating = QnAHelpers.GetQuestionFloatValue(SourceWindow, "Unit Type", "Positive DP Rating")

                Case RatingLookupType.CertifiedOverallRating
                    'Get overall gateway
                    .MinimumOverallRating = QnAHelpers.GetQuestionFloatValue(SourceWindow, "Unit Type", "Overall Rating")
            End Select

        End With

        ' Records are looked up only when both the type name and the group name are non-empty;
        ' otherwise the result stays empty.
        If Len(RuleLookup.RatingType) > 0 AndAlso Len(RuleLookup.RatingGroupName) > 0 Then
            'Get relevent rating table rows
            RatingRuleReturnCollection = LookupRatingRecords(RuleLookup)
        End If

        If RatingRuleReturnCollection IsNot Nothing AndAlso _
            RatingRuleReturnCollection.Count > 0 AndAlso _
            RatingRuleReturnCollection IsNot Nothing Then

            ' After the weight sort, a rule is kept when its weight is no greater than the last
            ' kept weight. The running value starts at Single.MaxValue, so the first rule is
            ' always kept. Example: the order 4, 2, 2, 3 keeps 4, 2 and 2 and drops 3.
            RatingRuleReturnCollection.Sort(New SortRatingRuleByWeight(RatingSortOrder.Descending))

            For Each RR As RatingRule In RatingRuleReturnCollection
                If RR.RequirementWeight <= BestweightValue Then
                    PassedRequirementCollection.Add(RR)
                    BestweightValue = RR.RequirementWeight
                End If
            Next

            If PassedRequirementCollection.Count > 0 Then
                'Sort them so the best performer of the group is selected first
                'Cell values will be the same.
                'PositiveDPRating sortorder depends on the ComparisonType
                'So, for the best rating, we want Ascending or Descending based on ComparisonType
                PassedRequirementCollection.Sort(New SortRatingRuleByComparisonType(PassedRequirementCollection(0).oRatingType.ComparisonType, RatingSortOrder.Ascending))
                For Each RR As RatingRule In PassedRequirementCollection
                    If RR.PositiveRatingValue >= BestOverallRatingValue Then
                        BestPerformingOptions.Add(RR)
                        BestOverallRatingValue = RR.PositiveRatingValue
                    End If
                Next
            End If
        End If

        ' BestPerformingOptions is created empty and never replaced, so the caller gets an empty
        ' collection, not Nothing, when nothing qualifies.
        Return BestPerformingOptions

    End Function

    Public Overridable Function IsRatingRequirementApplied(ByVal SourceWindow As AWindow, ByVal RatingRule As RatingRule, ByVal RuleRequirement As RatingRuleRequirement, ByVal RequiredQuestion As Question) As Boolean
        'Returns True if the question has been answered
        Return RatingHelperRoutines.IsRatingRequirementApplied(SourceWindow, RatingRule, RuleRequirement, RequiredQuestion)
    End Function

    Private Function LookupRatingRecords(ByVal UnitRatingSettings As RatingRuleLookupSettings) As RatingRuleCollection
        Return RatingHelperRoutines.LookupRatingRecords(UnitRatingSettings)
    End Function

    ''' <summary>
    ''' Adds a SizingRules entry when the manufacturer rough-opening width has grown past the width
    ''' the user asked for.
    ''' </summary>
    Private Sub ValidateUserROWidth(ByVal common As MIREVELCommon, ByVal windowset As AWindowset)
        ' The check needs a windowset with at least one window. It applies only when the
        ' tip-to-tip measurement answer is the rough-opening option and the first window's call
        ' width answer is not Constants.c590Zero.
        If common IsNot Nothing AndAlso windowset IsNot Nothing AndAlso windowset.Windows.Count > 0 Then
            Dim dLimit As Dimension = windowset.FindDimension(Constants.cTipToTipMeasurementTypeFld)
            If dLimit IsNot Nothing AndAlso dLimit.CurrentAnswer IsNot Nothing AndAlso (dLimit.CurrentAnswer.BackendName = Constants.cMethodTOptionRough) Then

                Dim window As AWindow = windowset.Windows.Item(0)
                If window IsNot Nothing Then

                    Dim dCallRoughDimension As Dimension = Nothing
                    window.FindDimension(Constants.cCallWidthFld, dCallRoughDimension)
                    If dCallRoughDimension IsNot Nothing AndAlso dCallRoughDimension.CurrentAnswerBackendName <> Constants.c590Zero Then

                        Dim dFloatWidth As Dimension = windowset.FindDimension(Constants.cFloatWidthFld)
                        Dim dOverallWidth As Dimension = windowset.FindDimension(Constants.cOverallWidthFld)

                        ' A positive float width that is exceeded by the overall width raises the
                        ' entry on the float width. Example: a float width of 36 with an overall
                        ' width of 36.25 gives an entry, while equal values give none.
                        If dFloatWidth IsNot Nothing AndAlso _
                           dOverallWidth IsNot Nothing AndAlso _
                           dFloatWidth.Value > 0.0F AndAlso _
                           dOverallWidth.Value > dFloatWidth.Value Then

                            Dim limComparedAllowableManCallSizes As Limitations
                            Dim sLimitMessage As String = DataAccess.GetStandardPKMessageTranslation(2520, "A selection you have made has increased the manufacturer RO width above the desired RO width. Please select exact match or reduce the desired RO width by .25 to see the nearest standard size.")

                            limComparedAllowableManCallSizes = CreateLimitation(sLimitMessage, LimitationLevels.SizingRules, LimitationTypes.MethodT, dFloatWidth, False)
                            common.LimitationErrors.Add(limComparedAllowableManCallSizes)

                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as ValidateUserROWidth, using the call height, float height and
    ''' overall height dimensions.
    ''' </summary>
    Private Sub ValidateUserROHeight(ByVal common As MIREVELCommon, ByVal windowset As AWindowset)

        If common IsNot Nothing AndAlso windowset IsNot Nothing AndAlso windowset.Windows.Count > 0 Then
            Dim dLimit As Dimension = windowset.FindDimension(Constants.cTipToTipMeasurementTypeFld)
            If dLimit IsNot Nothing AndAlso dLimit.CurrentAnswer IsNot Nothing AndAlso (dLimit.CurrentAnswer.BackendName = Constants.cMethodTOptionRough) Then

                Dim window As AWindow = windowset.Windows.Item(0)
                If window IsNot Nothing Then

                    Dim dCallRoughDimension As Dimension = Nothing
                    window.FindDimension(Constants.cCallHeightFld, dCallRoughDimension)
                    If dCallRoughDimension IsNot Nothing AndAlso dCallRoughDimension.CurrentAnswerBackendName <> Constants.c590Zero Then

                        Dim dFloatHeight As Dimension = windowset.FindDimension(Constants.cFloatHeightFld)
                        Dim dOverallHeight As Dimension = windowset.FindDimension(Constants.cOverallHeightFld)

                        If dFloatHeight IsNot Nothing AndAlso _
                           dOverallHeight IsNot Nothing AndAlso _
                           dFloatHeight.Value > 0.0F AndAlso _
                           dOverallHeight.Value > dFloatHeight.Value Then

                            Dim limComparedAllowableManCallSizes As Limitations
                            Dim sLimitMessage As String = DataAccess.GetStandardPKMessageTranslation(2521, "A selection you have made has increased the manufacturer RO height above the desired RO height. Please select exact match or reduce the desired RO height by .25 to see the nearest standard size.")

                            limComparedAllowableManCallSizes = CreateLimitation(sLimitMessage, LimitationLevels.SizingRules, LimitationTypes.MethodT, dFloatHeight, False)
                            common.LimitationErrors.Add(limComparedAllowableManCallSizes)

                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Overridable Function GetRatingType(ByVal SourceWindow As AWindow) As String
        ' Returns the window's rating type text; the value "No" turns the rating checks off.
        Return RatingHelperRoutines.GetRatingType(SourceWindow)
    End Function

    Public Overridable Function GetRatingGroupName(ByVal SourceWindow As AWindow) As String
        Return RatingHelperRoutines.GetRatingGroupName(SourceWindow)
    End Function


    'Cloned from PK CalcLimitationsPK
    Protected Overridable Function ValidateMullOptions(ByVal SourceMull As Mull, ByVal SourceWindowGroup As AWindowGroup) As LimitationList

        'Declaration
        Dim oLimRtn As New LimitationList(1)
        ' MullHelper judges the mull against the group. Checks run in the order type, option,
        ' current value, and only the first failure is reported, so a mull yields at most one
        ' entry.
        Dim oMullHelper As New MullHelper(SourceMull, SourceWindowGroup)
        Dim sErrorMsg As String, sInvalid As String = Nothing

        'Current (only answer that we can change easily) does not meet the mull specifications
        If oMullHelper.SelectedTypeIsValid = False Then
            sInvalid = SourceWindowGroup.ParadigmPlusAppConfig.MullTypeQuestionName
        ElseIf oMullHelper.SelectedOptionIsValid = False Then
            sInvalid = SourceWindowGroup.ParadigmPlusAppConfig.MullOptionQuestionName
        ElseIf oMullHelper.CurrentValueIsValid = False Then
            'Get current dimension that needs to be adjusted.
            If SourceMull.MullOrientation = MullOrientations.Vertical Then
                ' A vertical mull's adjustable value is its height question, and every other
                ' orientation uses the width question.
                sInvalid = SourceWindowGroup.ParadigmPlusAppConfig.MullHeightQuestionName
            Else
                sInvalid = SourceWindowGroup.ParadigmPlusAppConfig.MullWidthQuestionName
            End If
        End If

        ' When every check passes, sInvalid stays Nothing and an empty list is returned. Otherwise
        ' the question name is put in lower case and followed by the mull's display name.
        If sInvalid IsNot Nothing Then
            sErrorMsg = String.Format(DataAccess.GetStandardPKMessageTranslation(2501, "Invalid {0} for {1}"), sInvalid.ToLower, GetMullDisplayName(SourceMull, SourceWindowGroup))

            Dim oLim As New Limitations
            With oLim
                .LimitationLevel = LimitationLevels.ConfigurationRules
                .LimitationType = LimitationTypes.Options
                .Message = sErrorMsg
                .ReferenceToSource = SourceMull
                .DisplayInLimitationPreview = False
            End With

            oLimRtn.Add(oLim)

        End If
        Return oLimRtn

    End Function

    Protected Overridable Function ValidateMullSites(ByVal SourceWindowSet As AWindowset, ByVal GenParams As GenerateMullingSitesParameters) As LimitationList

        'Declarations
        If SourceWindowSet.Shape = WindowTypes.Circle Then
            ' Circle windowsets return an empty list without generating any sites.
            Return New LimitationList(0)
        End If

        Dim oLimRtn As New LimitationList

        ' Sites come from a library class function call and are cast to MullingSiteList. A Nothing
        ' result yields an empty list; otherwise each side is checked in the order left, right,
        ' top, bottom.
        Dim sites As MullingSiteList = CType(LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "GenerateMullingSitesForWS", SourceWindowSet, GenParams), MullingSiteList)

        If sites IsNot Nothing Then

            oLimRtn.AddRange(ValidateMullSitesForSide(SourceWindowSet, sites, MullingSides.Left))
            oLimRtn.AddRange(ValidateMullSitesForSide(SourceWindowSet, sites, MullingSides.Right))
            oLimRtn.AddRange(ValidateMullSitesForSide(SourceWindowSet, sites, MullingSides.Top))
            oLimRtn.AddRange(ValidateMullSitesForSide(SourceWindowSet, sites, MullingSides.Bottom))
        End If

        Return oLimRtn
    End Function


    'Cloned from PK CalcLimitationsPK
    Protected Function ValidateMullSitesForSide(ByVal SourceWindowSet As AWindowset, ByVal AllSites As MullingSiteList, ByVal Side As MullingSides) As LimitationList

        'Declaration
        Dim dStartOfMullFoot As Single
        Dim dEndOfMullFoot As Single

        ' Returns at most one entry for a side: the first mull on that side that no mulling site
        ' covers.
        Dim oSiteList As MullingSiteList = AllSites.FindBySide(Side)
        Dim bTopOverallSize As Boolean
        Dim colMullList As MullList
        Dim oLimitList As LimitationList

        ' Left and right sides compare vertical spans (StartY and EndY), while top and bottom
        ' sides compare horizontal spans (StartX and EndX).
        Select Case Side

            Case MullingSides.Left
                bTopOverallSize = False
                colMullList = SourceWindowSet.LeftMulls
            Case MullingSides.Right
                bTopOverallSize = False
                colMullList = SourceWindowSet.RightMulls
            Case MullingSides.Top
                bTopOverallSize = True
                colMullList = SourceWindowSet.TopMulls
            Case Else
                bTopOverallSize = True
                colMullList = SourceWindowSet.BottomMulls
        End Select

        'Dimension the return limitation to known size to try and optomize the performance in this method.
        oLimitList = New LimitationList(colMullList.Count)

        ' The windowset's own span on the chosen axis also counts as covering: a site that reaches
        ' the set's start or end is accepted at that end.
        If bTopOverallSize Then
            dStartOfMullFoot = SourceWindowSet.StartX
            dEndOfMullFoot = SourceWindowSet.EndX
        Else
            dStartOfMullFoot = SourceWindowSet.StartY
            dEndOfMullFoot = SourceWindowSet.EndY
        End If

        For Each mullx As Mull In colMullList

            'Declarations - Reset
            Dim dStartOfMull As Single
            Dim dEndOfMull As Single

            'Skip out of place mulls
            If mullx.MullType = MullTypes.MullingOption Then Continue For

            'Get size of the mull.
            If bTopOverallSize Then
                dStartOfMull = mullx.StartX
                dEndOfMull = mullx.EndX
            Else
                dStartOfMull = mullx.StartY
                dEndOfMull = mullx.EndY
            End If

            'Get mull site for section
            Dim blnFound As Boolean = True
            ' A mull is accepted once any site on this side covers it. The site must start at the
            ' set's start or at or before the mull's start, and end at the set's end or at or
            ' after the mull's end, each within five decimals. When a side has no sites, blnFound
            ' stays True and the mull is reported.
            For Each mullSiteX As MullingSite In oSiteList
                'Get site on opposite dimension
                Dim dMullStart As Single
                Dim dMullEnd As Single
                ' dMullEnd receives the site's start coordinate and dMullStart its end. The first
                ' test below is therefore about the site's start, and the second about its end.
                If bTopOverallSize Then
                    dMullEnd = mullSiteX.DrawingRectangle.StartX
                    dMullStart = mullSiteX.DrawingRectangle.EndX
                Else
                    dMullEnd = mullSiteX.DrawingRectangle.StartY
                    dMullStart = mullSiteX.DrawingRectangle.EndY
                End If
                If GeneralMath.EqualWithinFiveDecimals(dStartOfMullFoot, dMullEnd) OrElse GeneralMath.LessThanOrEqualWithinFiveDecimals(dMullEnd, dStartOfMull) Then
                    'The start of the mull either starts at the end of the window set or starts before the start of the mull site
                    If GeneralMath.EqualWithinFiveDecimals(dEndOfMullFoot, dMullStart) OrElse GeneralMath.GreaterThanOrEqualWithinFiveDecimals(dMullStart, dEndOfMull) Then
                        'The end of the window set either ends at the start of the mull site or after the end of the site
                        blnFound = False
                        Exit For
                    End If

                End If

            Next

            ' Exit For leaves the mull loop after the first uncovered mull, so each side adds at
            ' most one entry. Mulls of type MullingOption were skipped above and are never
            ' reported.
            If blnFound Then

                Dim oLim As New Limitations()
                With oLim
                    .LimitationLevel = LimitationLevels.ConfigurationRules
                    .LimitationType = LimitationTypes.Options
                    .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2502, "{0}  cannot extend along the shaped side of a window. Change the window dimensions."), GetMullDisplayName(mullx, SourceWindowSet.ParentWindowGroup))
                    .ReferenceToSource = mullx
                    .DisplayInLimitationPreview = False
                End With

                oLimitList.Add(oLim)
                Exit For

            End If

        Next

        Return oLimitList

    End Function

    ''' <summary>
    ''' Compares every pair of windowsets in the group and collects "not quite aligned" entries for
    ''' edges whose gap lies between the alignment tolerance and TooClose.
    ''' </summary>
    Protected Overridable Function ValidateWindowAlignment(ByVal SourceWindowGroup As AWindowGroup, ByVal TooClose As Single) As LimitationList
        Dim LimitationResults As New LimitationList
        Dim WindowRightEdgeList As New List(Of Single)(SourceWindowGroup.WindowSets.Count * 3)
        Dim WindowLimitationsList As New List(Of Single)

        'Check WindowSet edges first
        Dim WindowSetLeftList As New List(Of AWindow)(SourceWindowGroup.WindowSets.Count * 3)
        Dim WindowSetRightList As New List(Of AWindow)

        Dim AWindowSet1 As AWindowset
        Dim AWindowSet2 As AWindowset
        Dim oLeftWS As AWindowset
        Dim oRightWS As AWindowset

        'Validate windowset alignment
        Dim LeftA As Integer = 0
        ' RightA starts just after LeftA, and sets with zero or negative width or height are skipped
        ' on either side of the pair.
        Do While LeftA <= SourceWindowGroup.WindowSets.Count - 2
            AWindowSet1 = SourceWindowGroup.WindowSets.Item(LeftA)
            If AWindowSet1.Width <= 0 OrElse AWindowSet1.Height <= 0 Then
                'Quiet reject empty windows sets
            Else

                Dim RightA As Integer = LeftA + 1
                Do Until RightA > SourceWindowGroup.WindowSets.Count - 1
                    AWindowSet2 = SourceWindowGroup.WindowSets.Item(RightA)
                    If AWindowSet2.Width <= 0 OrElse AWindowSet2.Height <= 0 Then
                        'Quiet reject empty windows sets
                    Else
                        'Align tops, bottoms, and/or left edges of the adjacent Windowsets
                        If AWindowSet1.OverlapsY(AWindowSet2.StartY, AWindowSet2.EndY) Then
                            ' Sets that overlap vertically sit side by side. They are reordered so
                            ' LeftWS has the smaller StartX, and then their tops and bottoms are
                            ' compared.
                            oLeftWS = AWindowSet1
                            oRightWS = AWindowSet2
                            If oRightWS.StartX() < oLeftWS.StartX Then
                                oLeftWS = AWindowSet2
                                oRightWS = AWindowSet1
                            End If
                            LimitationResults.AddRange(ValidateWindowsetTopsAlign(oLeftWS, oRightWS, TooClose))
                            LimitationResults.AddRange(ValidateWindowsetBottomsAlign(oLeftWS, oRightWS, TooClose))
                        ElseIf AWindowSet1.OverlapsX(AWindowSet2.StartX, AWindowSet2.EndX) Then

                            'Side of window is adjacent to another side of window
                            Dim bDone As Boolean = False

                            ' Sets that overlap only horizontally are stacked. Each window pair
                            ' that shares an X range is compared, with the window of smaller
                            ' StartY passed as the lower one. The first pair that yields any entry
                            ' ends the comparison for these two sets.
                            For Left As Integer = 0 To SourceWindowGroup.WindowSets.Item(LeftA).Windows.Count - 1
                                For Right As Integer = 0 To SourceWindowGroup.WindowSets.Item(RightA).Windows.Count - 1
                                    'Get information for comparison
                                    Dim oLeftW As AWindow = SourceWindowGroup.WindowSets.Item(LeftA).Windows.Item(Left)
                                    Dim oRightW As AWindow = SourceWindowGroup.WindowSets.Item(RightA).Windows.Item(Right)
                                    'Figure out top and bottom
                                    'Left and Right are on the same column.
                                    If oLeftW.OverlapsX(oRightW.StartX, oRightW.EndX) Then
                                        Dim oLimitColl As LimitationList
                                        If oLeftW.StartY < oRightW.StartY Then
                                            oLimitColl = ValidateWindowSidesAlign(oLeftW, SourceWindowGroup.WindowSets(LeftA), oRightW, SourceWindowGroup.WindowSets(RightA), TooClose)
                                        Else
                                            oLimitColl = ValidateWindowSidesAlign(oRightW, SourceWindowGroup.WindowSets(RightA), oLeftW, SourceWindowGroup.WindowSets(LeftA), TooClose)
                                        End If

                                        'Limitation already created and shouldn't happen twice
                                        If oLimitColl.Count <> 0 Then
                                            LimitationResults.AddRange(oLimitColl)
                                            bDone = True
                                            Exit For
                                        End If

                                    End If


                                Next
                                'Sides have been compared
                                If bDone Then
                                    Exit For
                                End If
                            Next


                        End If
                    End If
                    'Increment the Right Window set loop
                    RightA += 1
                Loop
            End If

            'Handle incrementing the left window set loop
            LeftA += 1
        Loop

        Return LimitationResults
    End Function

    ''' <summary>
    ''' Compares the tops of two side-by-side windowsets. When a set has a visible, positive Overall
    ''' Frame Short Side, its short side is also compared with the other set's top or short side.
    ''' </summary>
    Protected Overridable Function ValidateWindowsetTopsAlign(ByVal LeftWS As AWindowset, ByVal RightWS As AWindowset, ByVal TooClose As Single) As LimitationList

        'Declarations
        Dim dDistance As Single
        Dim dLeftMin As Single
        Dim dRightMin As Single
        Dim bLeftOverallShortSideExists As Boolean
        Dim bRightOverallShortSideExists As Boolean
        Dim oLimits As New LimitationList(1)

        'Initilizations
        dLeftMin = LeftWS.EndY
        dRightMin = RightWS.EndY
        ' Tops are the sets' EndY values. An entry is raised only when the gap is above
        ' GetWindowAlignmentTolerance and no greater than TooClose. Example with TooClose 0.75 and
        ' a tolerance of 0.00001: tops at 48 and 48.5 give 0.5 and an entry, 48 and 49 give 1.0
        ' and none, and equal tops give none.
        dDistance = Math.Abs(dLeftMin - dRightMin)

        'Validate tops of main windows are aligned
        If dDistance <= TooClose AndAlso dDistance > GetWindowAlignmentTolerance() Then

            ' The left set is passed False and the right set True, so ties in the left set resolve
            ' to a later window index and ties in the right set to an earlier one.
            Dim leftWin As AWindow = GetHighestWindow(LeftWS, False)
            Dim RightWin As AWindow = GetHighestWindow(RightWS, True)

            Dim oLim As New Limitations()
            With oLim
                .LimitationLevel = LimitationLevels.AutoAdjust
                .LimitationType = LimitationTypes.MethodT
                .ReferenceToSource = RightWin
                .DisplayInLimitationPreview = False
                .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2503, "The tops of {0} and {1} are not quite aligned. Verify their dimensions."), GetWindowDisplayName(leftWin, LeftWS), GetWindowDisplayName(RightWin, RightWS))
            End With

            oLimits.Add(oLim)

        End If

        Dim oLeftOverallShortSide As Dimension = LeftWS.Dimensions("Overall Frame Short Side")
        Dim oRightOverallShortSide As Dimension = RightWS.Dimensions("Overall Frame Short Side")

        ' A short side counts only when the dimension exists, is visible and has a positive value.
        ' Its value is compared directly with the other set's EndY or with its short side.
        bLeftOverallShortSideExists = Not (oLeftOverallShortSide Is Nothing) AndAlso oLeftOverallShortSide.Visible AndAlso oLeftOverallShortSide.Value > 0
        bRightOverallShortSideExists = Not (oRightOverallShortSide Is Nothing) AndAlso oRightOverallShortSide.Visible AndAlso oRightOverallShortSide.Value > 0

        ' Only perform these if we have an overall short side dimension
        If bLeftOverallShortSideExists Then

            ' Validate short side of main window and tops of adjacenet mains are aligned
            dDistance = Math.Abs(oLeftOverallShortSide.Value - dRightMin)
            If dDistance <= TooClose AndAlso dDistance > GetWindowAlignmentTolerance() Then

                ' The left set's short-side window is chosen by its facing; the right set's top
                ' window is chosen as usual.
                Dim leftWin As AWindow = GetShortSideWindow(LeftWS, False)
                Dim RightWin As AWindow = GetHighestWindow(RightWS, True)

                Dim oLim As New Limitations()
                With oLim
                    .LimitationLevel = LimitationLevels.AutoAdjust
                    .LimitationType = LimitationTypes.MethodT
                    .ReferenceToSource = RightWin
                    .DisplayInLimitationPreview = False
                    .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2504, "The short side of {0} and the top of {1} are not quite aligned. Verify their dimensions."), GetWindowDisplayName(leftWin, LeftWS), GetWindowDisplayName(RightWin, RightWS))
                End With

                oLimits.Add(oLim)

            End If

            ' Validate short side of main windows are aligned
            If bRightOverallShortSideExists Then
                dDistance = Math.Abs(oLeftOverallShortSide.Value - oRightOverallShortSide.Value)
                If dDistance <= TooClose AndAlso dDistance > GetWindowAlignmentTolerance() Then

                    Dim leftWin As AWindow = GetShortSideWindow(LeftWS, False)
                    Dim RightWin As AWindow = GetShortSideWindow(RightWS, True)

                    Dim oLim As New Limitations()
                    With oLim
                        .LimitationLevel = LimitationLevels.AutoAdjust
                        .LimitationType = LimitationTypes.MethodT
                        .ReferenceToSource = RightWin
                        .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2505, "The short sides Of {0} and {1} are not quite aligned. Verify their dimensions."), GetWindowDisplayName(leftWin, LeftWS), GetWindowDisplayName(RightWin, RightWS))
                        .DisplayInLimitationPreview = False
                    End With

                    oLimits.Add(oLim)

                End If
            End If
        End If

        ' Validate top of main window and short side of adjacenet mains are aligned
        If bRightOverallShortSideExists Then
            ' This mirrors the check above: the left set's top against the right set's short side.
            ' It runs whether or not the left set has a short side.
            dDistance = Math.Abs(dLeftMin - oRightOverallShortSide.Value)
            If dDistance <= TooClose AndAlso dDistance > GetWindowAlignmentTolerance() Then
                Dim leftWin As AWindow = GetHighestWindow(LeftWS, False)
                Dim RightWin As AWindow = GetShortSideWindow(RightWS, True)

                Dim oLim As New Limitations()
                With oLim
                    .LimitationLevel = LimitationLevels.AutoAdjust
                    .LimitationType = LimitationTypes.MethodT
                    .ReferenceToSource = RightWin
                    .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2506, "The top of {0} and the short side of {1} are not quite aligned. Verify their dimensions."), GetWindowDisplayName(leftWin, LeftWS), GetWindowDisplayName(RightWin, RightWS))
                    .DisplayInLimitationPreview = False
                End With

                oLimits.Add(oLim)

            End If
        End If

        Return oLimits

    End Function

    Protected Overridable Function ValidateWindowsetBottomsAlign(ByVal LeftWS As AWindowset, ByVal RightWS As AWindowset, ByVal TooClose As Single) As LimitationList

        'Declarations
        Dim dDistance As Single
        Dim oLimits As New LimitationList(1)
        ' Bottoms are the sets' StartY values, and they use the same gap window as the tops.
        dDistance = Math.Abs(LeftWS.StartY - RightWS.StartY)
        If dDistance <= TooClose AndAlso dDistance > GetWindowAlignmentTolerance() Then
            Dim leftWin As AWindow = GetLowestWindow(LeftWS, False)
            Dim RightWin As AWindow = GetLowestWindow(RightWS, True)

            Dim oLim As New Limitations()
            With oLim
                .LimitationLevel = LimitationLevels.AutoAdjust
                .LimitationType = LimitationTypes.MethodT
                .ReferenceToSource = RightWin
                .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2507, "The bottoms of {0} and {1} are not quite aligned. Verify their dimensions."), GetWindowDisplayName(leftWin, LeftWS), GetWindowDisplayName(RightWin, RightWS))
                .DisplayInLimitationPreview = False
            End With
            oLimits.Add(oLim)

        End If

        Return oLimits

    End Function

    Protected Overridable Function ValidateWindowSidesAlign(ByVal LowerWin As AWindow, ByVal LowerWS As AWindowset, ByVal UpperWin As AWindow, ByVal UpperWS As AWindowset, ByVal TooClose As Single) As LimitationList
        Dim dDistance As Single
        Dim oLimits As New LimitationList(1)
        ' Left edges compare StartX and right edges compare EndX. Both can fire, so up to two
        ' entries are returned, each pointing at the upper window.
        dDistance = Math.Abs(LowerWin.StartX - UpperWin.StartX)
        If dDistance <= TooClose AndAlso dDistance > GetWindowAlignmentTolerance() Then
            Dim oLim As New Limitations()
            With oLim
                .LimitationLevel = LimitationLevels.AutoAdjust
                .LimitationType = LimitationTypes.MethodT
                .ReferenceToSource = UpperWin
                .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2508, "The left sides of {0} and {1} are not quite aligned. Verify their dimensions."), GetWindowDisplayName(LowerWin, LowerWS), GetWindowDisplayName(UpperWin, UpperWS))
                .DisplayInLimitationPreview = False

            End With

            oLimits.Add(oLim)

        End If

        dDistance = Math.Abs(LowerWin.EndX - UpperWin.EndX)

        If dDistance <= TooClose AndAlso dDistance > GetWindowAlignmentTolerance() Then
            Dim oLim As New Limitations()
            With oLim
                .LimitationLevel = LimitationLevels.AutoAdjust
                .LimitationType = LimitationTypes.MethodT
                .ReferenceToSource = UpperWin
                .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2509, "The right sides of {0} and {1} are not quite aligned. Verify their dimensions."), GetWindowDisplayName(LowerWin, LowerWS), GetWindowDisplayName(UpperWin, UpperWS))
                .DisplayInLimitationPreview = False

            End With

            oLimits.Add(oLim)

        End If

        Return oLimits

    End Function

    ''' <summary>
    ''' Requires at least one window. Keeps the window with the greatest StartY and replaces only on
    ''' a strictly greater value, so ties stay with the window the scan met first. The scan runs
    ''' from index 0 upward when PreferLeft is True and from the last index downward otherwise.
    ''' </summary>
    Private Function GetLowestWindow(ByVal SourceWindowSet As AWindowset, ByVal PreferLeft As Boolean) As AWindow
        Dim w1 As AWindow
        If PreferLeft Then
            w1 = SourceWindowSet.Windows.Item(0)
            For i As Integer = 1 To SourceWindowSet.Windows.Count - 1
                If w1.StartY < SourceWindowSet.Windows.Item(i).StartY Then
                    w1 = SourceWindowSet.Windows.Item(i)
                End If
            Next
        Else
            w1 = SourceWindowSet.Windows.Item(SourceWindowSet.Windows.Count - 1)
            For i As Integer = SourceWindowSet.Windows.Count - 2 To 0 Step -1
                If w1.StartY < SourceWindowSet.Windows.Item(i).StartY Then
                    w1 = SourceWindowSet.Windows.Item(i)
                End If
            Next
        End If
        Return w1
    End Function

    ''' <summary>
    ''' Requires at least one window and resolves ties the same way as GetLowestWindow, using EndY.
    ''' Example: EndY values of 40, 50 and 50 pick index 1 with PreferLeft True and index 2
    ''' otherwise.
    ''' </summary>
    Private Function GetHighestWindow(ByVal SourceWindowSet As AWindowset, ByVal PreferLeft As Boolean) As AWindow
        Dim w1 As AWindow
        If PreferLeft Then
            w1 = SourceWindowSet.Windows.Item(0)
            For i As Integer = 1 To SourceWindowSet.Windows.Count - 1
                If w1.EndY < SourceWindowSet.Windows.Item(i).EndY Then
                    w1 = SourceWindowSet.Windows.Item(i)
                End If
            Next
        Else
            w1 = SourceWindowSet.Windows.Item(SourceWindowSet.Windows.Count - 1)
            For i As Integer = SourceWindowSet.Windows.Count - 2 To 0 Step -1
                If w1.EndY < SourceWindowSet.Windows.Item(i).EndY Then
                    w1 = SourceWindowSet.Windows.Item(i)
                End If
            Next
        End If
        Return w1
    End Function

    Private Function GetShortSideWindow(ByVal SourceWindowSet As AWindowset, ByVal PreferLeft As Boolean) As AWindow
        '(0) Facing Left	1) Facing Right	2) Facing Middle
        Dim oLimit As AWindow

        ' A set facing left uses its first window and a set facing right its last. Any other
        ' facing falls back to PreferLeft.
        Select Case SourceWindowSet.Facing
            Case FacingTypes.Left
                oLimit = SourceWindowSet.Windows.Item(0)
            Case FacingTypes.Right
                oLimit = SourceWindowSet.Windows.Item(SourceWindowSet.Windows.Count - 1)
            Case Else
                If PreferLeft Then
                    oLimit = SourceWindowSet.Windows.Item(0)
                Else
                    oLimit = SourceWindowSet.Windows.Item(SourceWindowSet.Windows.Count - 1)
                End If
        End Select

        Return oLimit

    End Function


    'Cloned from PK CalcLimitationsPK
    Public Overridable Function GetWindowDisplayName(ByVal SourceWindow As AWindow, ByVal SourceWindowSet As AWindowset) As String
        'just return window number for internal display 
        Return String.Format(DataAccess.GetStandardPKMessageTranslation(2510, "Window {0}"), (SourceWindow.SeqID + 1))
    End Function


    'Cloned from PK CalcLimitationsPK
    Public Overridable Function GetMullDisplayName(ByVal SourceMull As Mull, ByVal SourceWindowGroup As AWindowGroup) As String

        'Declarations
        Dim iIndex As Integer
        Dim colMullCollection As MullList

        'Filter out all mulls but the orientation of the mull our mull source.
        colMullCollection = SourceWindowGroup.mulls.FilterByOrientation(SourceMull.MullOrientation)
        ' Mulls are numbered from 1 within their own orientation. For example, the second vertical
        ' mull in the group's list becomes "Vertical Mull 2" with the default text. A mull not
        ' found in the filtered list gets no number.
        iIndex = colMullCollection.IndexOf(SourceMull)

        Dim sDisplayMullName As String = String.Format(DataAccess.GetStandardPKMessageTranslation(2511, "{0} Mull"), SourceMull.MullOrientation.ToString)
        If iIndex >= 0 Then
            'Increment index by one to start index at 1.
            sDisplayMullName = sDisplayMullName & " " & (iIndex + 1).ToString
        End If

        Return sDisplayMullName

    End Function


    Public Overridable Function GetWindowAlignmentTolerance() As Single
        ' Gaps at or below this value count as aligned: 0.01 for metric backends and 0.00001
        ' otherwise.
        If DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.Metric Then
            Return 0.01F
        End If
        Return 0.00001F
    End Function

    ''' <summary>
    ''' Runs the stacked-set half of ValidateWindowAlignment with overhang rules. It returns at most
    ''' one SizingRules entry and one AutoAdjust entry.
    ''' </summary>
    Protected Overridable Function ValidateWindowAlignmentForOverhang(ByVal SourceWindowGroup As AWindowGroup, ByVal TooClose As Single) As LimitationList
        Dim LimitationResults As New LimitationList
        Dim WindowRightEdgeList As New List(Of Single)(SourceWindowGroup.WindowSets.Count * 3)
        Dim WindowLimitationsList As New List(Of Single)

        'Check WindowSet edges first
        Dim WindowSetLeftList As New List(Of AWindow)(SourceWindowGroup.WindowSets.Count * 3)
        Dim WindowSetRightList As New List(Of AWindow)

        Dim AWindowSet1 As AWindowset
        Dim AWindowSet2 As AWindowset

        'Validate windowset alignment
        Dim LeftA As Integer = 0
        Do While LeftA <= SourceWindowGroup.WindowSets.Count - 2
            AWindowSet1 = SourceWindowGroup.WindowSets(LeftA)
            If AWindowSet1.Width <= 0 OrElse AWindowSet1.Height <= 0 Then
                'Quiet reject empty windows sets
            Else

                Dim RightA As Integer = LeftA + 1
                Do Until RightA > SourceWindowGroup.WindowSets.Count - 1
                    AWindowSet2 = SourceWindowGroup.WindowSets.Item(RightA)
                    If AWindowSet2.Width <= 0 OrElse AWindowSet2.Height <= 0 Then
                        'Quiet reject empty windows sets
                    Else
                        ' Only stacked sets are compared; side-by-side pairs are not checked in
                        ' this variant.
                        If AWindowSet1.OverlapsX(AWindowSet2.StartX, AWindowSet2.EndX) Then

                            'Side of window is adjacent to another side of window
                            Dim bDone As Boolean = False

                            For Left As Integer = 0 To SourceWindowGroup.WindowSets.Item(LeftA).Windows.Count - 1
                                For Right As Integer = 0 To SourceWindowGroup.WindowSets.Item(RightA).Windows.Count - 1
                                    'Get information for comparison
                                    Dim oLeftW As AWindow = SourceWindowGroup.WindowSets.Item(LeftA).Windows.Item(Left)
                                    Dim oRightW As AWindow = SourceWindowGroup.WindowSets.Item(RightA).Windows.Item(Right)
                                    'Figure out top and bottom
                                    'Left and Right are on the same column.
                                    If oLeftW.OverlapsX(oRightW.StartX, oRightW.EndX) Then
                                        Dim oLimitColl As LimitationList
                                        If oLeftW.StartY < oRightW.StartY Then
                                            oLimitColl = ValidateWindowSidesAlignForOverhang(oLeftW, SourceWindowGroup.WindowSets(LeftA), oRightW, SourceWindowGroup.WindowSets(RightA), TooClose)
                                        Else
                                            oLimitColl = ValidateWindowSidesAlignForOverhang(oRightW, SourceWindowGroup.WindowSets(RightA), oLeftW, SourceWindowGroup.WindowSets(LeftA), TooClose)
                                        End If

                                        'Limitation already created and shouldn't happen twice
                                        If oLimitColl.Count <> 0 Then
                                            LimitationResults.AddRange(oLimitColl)
                                            ' Comparison of a set pair stops only once the
                                            ' collected results contain a SizingRules entry.
                                            ' Results that are all AutoAdjust let the scan
                                            ' continue to further window pairs.
                                            If GetLimitationCount(LimitationResults, LimitationLevels.SizingRules) > 0 Then
                                                bDone = True
                                                Exit For
                                            End If
                                        End If

                                    End If
                                Next
                                'Sides have been compared
                                If bDone Then
                                    Exit For
                                End If
                            Next

                        End If
                    End If
                    'Increment the Right Window set loop
                    RightA += 1
                Loop
            End If

            'Handle incrementing the left window set loop
            LeftA += 1
        Loop

        'Select only the first instance of each limitation type
        Dim oResultsToRtn As New LimitationList
        ' The returned list keeps the first SizingRules entry and the first AutoAdjust entry from
        ' the whole scan, in scan order. Later duplicates of either level are dropped.
        Dim bHasAutoAdjust As Boolean = False, bHasMethodT As Boolean = False
        For Each oLim As Limitations In LimitationResults
            'First instance of sizing rules
            If (Not bHasMethodT) AndAlso oLim.LimitationLevel = LimitationLevels.SizingRules Then
                oResultsToRtn.Add(oLim)
                bHasMethodT = True
            End If
            'First instance of auto adjust
            If Not bHasAutoAdjust AndAlso oLim.LimitationLevel = LimitationLevels.AutoAdjust Then
                oResultsToRtn.Add(oLim)
                bHasAutoAdjust = True
            End If

            'Get out because selecting more would be waste of CPU cycles
            If bHasAutoAdjust AndAlso bHasMethodT Then
                Exit For
            End If
        Next

        Return oResultsToRtn
    End Function

    Protected Overridable Function ValidateWindowSidesAlignForOverhang(ByVal LowerWin As AWindow, ByVal LowerWS As AWindowset, ByVal UpperWin As AWindow, ByVal UpperWS As AWindowset, ByVal TooClose As Single) As LimitationList
        'Should create only one autoadjust and one sizing rules limitation
        Dim dDistance As Single
        Dim oLimits As New LimitationList(1)

        ' The signed left-edge difference decides the level. A positive value (the lower window
        ' starts right of the upper one) with no left mulls on either window becomes SizingRules,
        ' and anything else is AutoAdjust. Example: a lower StartX of 10 and an upper of 9.5 give
        ' 0.5, which with TooClose 0.75 and no left mulls is SizingRules.
        dDistance = LowerWin.StartX - UpperWin.StartX
        Dim dAbsDistance As Single = Math.Abs(dDistance)

        If dAbsDistance <= TooClose AndAlso dAbsDistance > GetWindowAlignmentTolerance() Then
            Dim oLim As New Limitations()
            oLim.LimitationLevel = LimitationLevels.AutoAdjust
            'Place hold for fracational overhang logic
            If dDistance > 0 AndAlso LowerWin.LeftMulls.Count = 0 And UpperWin.LeftMulls.Count = 0 Then
                oLim.LimitationLevel = LimitationLevels.SizingRules
            End If

            With oLim
                .LimitationType = LimitationTypes.MethodT
                .ReferenceToSource = UpperWin
                .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2512, "The left sides of {0} and {1} are not aligned. Verify their dimensions."), GetWindowDisplayName(LowerWin, LowerWS), GetWindowDisplayName(UpperWin, UpperWS))
                .DisplayInLimitationPreview = False
            End With

            ' Each level is added at most once per call. If both edges come out AutoAdjust, only
            ' the left-edge entry is kept.
            If GetLimitationCount(oLimits, oLim.LimitationLevel) = 0 Then
                oLimits.Add(oLim)
            End If
        End If

        ' On the right edge, a negative difference (the upper window ends further right) with no
        ' right mulls on either window becomes SizingRules.
        dDistance = LowerWin.EndX - UpperWin.EndX
        dAbsDistance = Math.Abs(LowerWin.EndX - UpperWin.EndX)
        If dAbsDistance <= TooClose AndAlso dAbsDistance > GetWindowAlignmentTolerance() Then
            Dim oLim As New Limitations()
            oLim.LimitationLevel = LimitationLevels.AutoAdjust
            'Place hold for fracational overhang logic
            If dDistance < 0 AndAlso LowerWin.RightMulls.Count = 0 AndAlso UpperWin.RightMulls.Count = 0 Then
                oLim.LimitationLevel = LimitationLevels.SizingRules
            End If
            With oLim
                .LimitationType = LimitationTypes.MethodT
                .ReferenceToSource = UpperWin
                .Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2513, "The right sides of {0} and {1} are not aligned. Verify their dimensions."), GetWindowDisplayName(LowerWin, LowerWS), GetWindowDisplayName(UpperWin, UpperWS))
                .DisplayInLimitationPreview = False
            End With
            If GetLimitationCount(oLimits, oLim.LimitationLevel) = 0 Then
                oLimits.Add(oLim)
            End If
        End If

        Return oLimits

    End Function

    'Used to determine if limitations of the Sizing and AutoAdjust levels have been added so only one of each is added per window comparison
    Private Function GetLimitationCount(ByVal oLimitationList As LimitationList, ByVal LimitationType As LimitationLevels) As Integer
        Dim dCount As Integer = 0
        For Each oLimit As Limitations In oLimitationList
            ' The count is by LimitationLevel; an empty list gives 0.
            If oLimit.LimitationLevel = LimitationType Then dCount += 1
        Next
        Return dCount
    End Function

    Protected Overridable Sub ValidateDoorModel(ByVal common As MIREVELCommon, ByVal window As AWindow)
        ' The door model setup comes from a library class function call and is cast; it is used
        ' without a Nothing test.
        Dim unit As DoorModelUnitSetup = CType(LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "GetDoorModelUnitSetup", window), DoorModelUnitSetup)
        If (unit.ShouldProcessPresets) Then
            Dim settings As PresetProcessingSettings = New PresetProcessingSettings(unit.PresetProcessingSettings)
            ' FindOnly means the presets are only compared against the window's answers and no
            ' answer is changed.
            settings.Actions = PresetProcessingActions.FindOnly
            Dim results As PresetProcessingResults = PresetsHelper.ProcessAllPresets(unit.Presets, settings, window)
            If Not (results.AllPresetsMatch) Then
                For Each result As PresetProcessingSingleResult In results.IndividualResults
                    ' A preset counts as broken when fewer of its answers are already set than
                    ' were found. Each broken preset adds its own ConfigurationRules entry naming
                    ' the model and the question backend name.
                    If result.NumberAnswersAlreadySet < result.NumberFound Then
                        Dim l As Limitations = New Limitations
                        l.LimitationLevel = LimitationLevels.ConfigurationRules
                        l.LimitationType = LimitationTypes.MethodT
                        l.Message = String.Format(DataAccess.GetStandardPKMessageTranslation(2532, "The unit no longer conforms to model {0} for question {1}. To continue configuring, select the option to customize the model."), unit.Model.DisplayName, result.Preset.QuestionBackendName)
                        l.ReferenceToSource = window
                        l.DisplayInLimitationPreview = False
                        common.LimitationErrors.Add(l)
                    End If
                Next
            End If
        End If
    End Sub

#End Region

#Region " Stop Types "
    ''' <summary>
    ''' Empty in this class; stop types change only through overrides or direct calls to the methods
    ''' below.
    ''' </summary>
    Public Overridable Sub SetStopTypes(ByVal oCommon As MIREVELCommon)

    End Sub

    Public Overridable Sub GetWindowStopTypeObjects(ByVal window As AWindow, ByRef alQuestions As QuestionList, _
                                              ByRef alDimensions As DimensionList, ByVal alGrilleQuestions As List(Of ExtendedGrilleQuestion))
        ' Walks the window and all its sub units depth first and appends to the caller's lists:
        ' questions from every question group, grille app questions, dimensions and each lite's
        ' questions. Non-sub-unit windows with a grille group also add one wrapper per grille
        ' question. The lists are appended to, never cleared.
        For Each oQGroup As QuestionGroup In window.QuestionGroups
            alQuestions.AddRange(oQGroup.Questions)
        Next
        If Not IsNothing(window.Grilleapp) Then
            alQuestions.AddRange(window.Grilleapp.Questions)
        End If

        alDimensions.AddRange(window.Dimensions)

        If Not (window.GrilleQuestionGroup Is Nothing) Then
            If Not (window.IsSubUnit) Then
                ' Once grille questions are a shared direct stop type object this extended class can go.
                ' The extended class updates these grille question stop types behind the scene whenever we access the stop type.
                For Each oGrilleQuestion As GrilleQuestion In window.GrilleQuestionGroup.GrilleQuestions
                    Dim oQuestion As New ExtendedGrilleQuestion(oGrilleQuestion, window)
                    alGrilleQuestions.Add(oQuestion)
                Next
            End If
        End If

        For Each oLite As Glass In window.glass
            alQuestions.AddRange(oLite.Questions)
        Next

        For Each oSubUnit As AWindow In window.SubUnits
            GetWindowStopTypeObjects(oSubUnit, alQuestions, alDimensions, alGrilleQuestions)
        Next

    End Sub

#Region " Question Stop Types "
    Public Overridable Sub SetUnansweredStopTypes(ByVal AllStopTypeQuestions As QuestionList, ByVal oCommon As MIREVELCommon)
        ' Every question is reset to Ignored first, so one that is answered or unavailable ends as
        ' Ignored even if an earlier pass set it. Only unanswered, available questions receive
        ' their UnansweredStopType.
        For Each oQuestion As Question In AllStopTypeQuestions
            oQuestion.StopType = StopTypeEnum.Ignored
            If IsUnansweredForStopType(oQuestion) AndAlso IsAvailableForStopType(oQuestion) Then
                oQuestion.StopType = oQuestion.UnansweredStopType
            End If
        Next
    End Sub

    Public Overridable Function IsAvailableForStopType(ByVal oQuestion As Question) As Boolean
        ' A question that common logic has flagged as not visible still counts as available, so
        ' its unanswered stop type applies while it is hidden.
        If Not (oQuestion Is Nothing) AndAlso (oQuestion.Visible Or oQuestion.CommonLogicValue = CommonLogicValues.FlaggedToNotVisible) Then
            Return True
        End If
        Return False
    End Function

    Public Overridable Function IsUnansweredForStopType(ByVal oQuestion As Question) As Boolean
        ' A Nothing question is never unanswered; otherwise IsNotAnswered is asked with True.
        If Not oQuestion Is Nothing AndAlso oQuestion.IsNotAnswered(True) Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region " Dimension Stop Types "
    Public Overridable Sub SetUnansweredStopTypes(ByVal AllStopTypeDimensions As DimensionList, ByVal oCommon As MIREVELCommon)
        ' Dimensions follow the same reset-then-set rule as questions: Ignored unless unanswered
        ' and available.
        For Each oDimension As Dimension In AllStopTypeDimensions
            oDimension.StopType = StopTypeEnum.Ignored
            If IsUnansweredForStopType(oDimension) AndAlso IsAvailableForStopType(oDimension) Then
                oDimension.StopType = oDimension.UnansweredStopType
            End If
        Next
    End Sub

    Public Overridable Function IsAvailableForStopType(ByVal oDimension As Dimension) As Boolean
        ' As with questions, a dimension flagged not visible by common logic still counts as
        ' available.
        If Not oDimension Is Nothing AndAlso (oDimension.Visible Or oDimension.CommonLogicValue = CommonLogicValues.FlaggedToNotVisible) Then
            Return True
        End If
        Return False
    End Function

    Public Overridable Function IsUnansweredForStopType(ByVal oDimension As Dimension) As Boolean
        If Not oDimension Is Nothing AndAlso oDimension.IsNotAnswered(True) Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region " Grille Question Stop Types "
    Public Overridable Sub SetUnansweredStopTypes(ByVal AllStopTypeQuestions As List(Of ExtendedGrilleQuestion), ByVal oCommon As MIREVELCommon)
        ' The stop type is written to the window's source grille question, not to the wrapper.
        ' Wrappers whose source question cannot be resolved are skipped and left unchanged.
        For Each oQuestion As ExtendedGrilleQuestion In AllStopTypeQuestions
            Dim oGrilleQuestion As GrilleQuestion = oQuestion.SourceGrilleQuestion
            If oGrilleQuestion IsNot Nothing Then
                oGrilleQuestion.StopType = StopTypeEnum.Ignored
                If IsUnansweredForStopType(oQuestion) AndAlso IsAvailableForStopType(oQuestion) _
                Then
                    oGrilleQuestion.StopType = oGrilleQuestion.UnansweredStopType
                End If
            End If
        Next
    End Sub

    Public Overridable Function IsAvailableForStopType(ByVal oQuestion As ExtendedGrilleQuestion) As Boolean
        ' A grille question counts only when the wrapper and the window's grille group are both
        ' visible and the window is not a sub unit.
        If Not oQuestion Is Nothing AndAlso _
            oQuestion.Visible AndAlso _
            Not oQuestion.SourceWindow Is Nothing AndAlso _
            Not oQuestion.SourceWindow.GrilleQuestionGroup Is Nothing AndAlso _
            oQuestion.SourceWindow.GrilleQuestionGroup.Visible AndAlso _
            Not oQuestion.SourceWindow.IsSubUnit Then
            Return True
        End If
        Return False
    End Function

    Public Overridable Function IsUnansweredForStopType(ByVal oQuestion As ExtendedGrilleQuestion) As Boolean
        Dim bUnanswered As Boolean = False

        If oQuestion IsNot Nothing AndAlso _
           oQuestion.SourceGrilleQuestion IsNot Nothing AndAlso _
           Not oQuestion.SourceWindow Is Nothing AndAlso _
           Not oQuestion.SourceWindow.AllGrillePatterns Is Nothing Then
            ' The current answer is the display name of the window's grille pattern or grille app.
            ' When the window has no visible options of the question's kind, the name is forced to
            ' "answered", so a blank name counts only when options exist. Example: a pattern
            ' question with no visible patterns is never unanswered.
            Dim oCurQuestionName As String
            If Not oQuestion.GrillePattern Is Nothing Then
                oCurQuestionName = oQuestion.GrillePattern.DisplayName.Trim
            ElseIf Not oQuestion.GrilleApp Is Nothing Then
                oCurQuestionName = oQuestion.GrilleApp.DisplayName.Trim
            Else
                oCurQuestionName = ""
            End If

            Select Case oQuestion.SourceGrilleQuestion.GrilleQuestionType
                Case GrilleQuestionType.GrillePattern
                    If oQuestion.SourceWindow.AllGrillePatterns.VisibleCount = 0 Then oCurQuestionName = "answered"
                Case GrilleQuestionType.GrilleType
                    If oQuestion.SourceWindow.AllGrilleApps.VisibleCount = 0 Then oCurQuestionName = "answered"
            End Select

            If Len(oCurQuestionName) = 0 Then
                bUnanswered = True
            End If
        End If

        Return bUnanswered
    End Function

#End Region

#Region " Limit Stop Types "


    ''' <summary>
    ''' Gives each hard-stop limitation's source object the NewLevel stop type.
    ''' </summary>
    Public Overridable Sub SetLimitationStopTypes(ByVal oLimits As LimitationList, ByVal oCommon As MIREVELCommon)
        Dim sQuestion As Question
        Dim sDimension As Dimension
        Dim sGrilleQuestion As GrilleQuestion
        'Set the method t for the limit object referenced for the hard stop
        Const cHardStopLevel As StopTypeEnum = StopTypeEnum.NewLevel
        'This stop type is not set for windowset(s) other than first windowset.
        'Bug #3086 Since the logic was set to method "t" for the first windowset only in the past, preserving the existing logic.

        ' Loop thorough limits
        If Not IsNothing(oLimits) Then

            For Each oLimit As Limitations In oLimits

                ' AndAlso binds tighter than OrElse, so the test reads (hard stop and (no common
                ' or not a custom process)) or no common. With no common object, every limitation
                ' is processed whether or not it is a hard stop; with a custom process, none are.
                If oLimit.IsHardStop AndAlso (oCommon Is Nothing OrElse Not (oCommon.CustomProcess)) _
                    OrElse oCommon Is Nothing Then

                    'Create comparison object
                    Dim oMethodTComparison As ReferenceObjectConversion = Nothing

                    oMethodTComparison = New ReferenceObjectConversion

                    ' If we have a source reference
                    If Not IsNothing(oLimit.ReferenceToSource) Then

                        'Get the source with reference
                        oMethodTComparison.SourceReferenceObject = oLimit.ReferenceToSource

                    End If

                    ' When the source is not a question, dimension or grille question (for example
                    ' a window or a mull), the first visible question in window order is used in
                    ' its place. The stop therefore still lands on a question the user can see.
                    If Not (oMethodTComparison.ValidReferenceObject) AndAlso Not oCommon Is Nothing Then

                        For Each oWindow As AWindow In oCommon.Windows

                            For Each oQuestionGroup As QuestionGroup In oWindow.QuestionGroups

                                For Each oItemQuestion As Question In oQuestionGroup.Questions

                                    If oItemQuestion.Visible Then

                                        oMethodTComparison.SourceReferenceObject = oItemQuestion
                                        Exit For

                                    End If

                                Next
                                If oMethodTComparison.ValidReferenceObject Then
                                    Exit For
                                End If

                            Next
                            If oMethodTComparison.ValidReferenceObject Then
                                Exit For
                            End If
                        Next
                    End If

                    ' If we have a valid reference object
                    If Not (oMethodTComparison.SourceReferenceObject Is Nothing) AndAlso _
                        oMethodTComparison.ValidReferenceObject Then

                        ' Only one of the three fields is set after a conversion, so at most one
                        ' object gets NewLevel per limitation.
                        If Not IsNothing(oMethodTComparison.oQuestion) Then
                            oMethodTComparison.oQuestion.StopType = cHardStopLevel
                        End If

                        If Not IsNothing(oMethodTComparison.oDimension) Then
                            oMethodTComparison.oDimension.StopType = cHardStopLevel
                        End If

                        If Not IsNothing(oMethodTComparison.oGrilleQuestion) Then
                            oMethodTComparison.oGrilleQuestion.StopType = cHardStopLevel
                        End If

                    End If

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Sorts an arbitrary limitation source into a question, dimension or grille question so a stop
    ''' type can be set on it.
    ''' </summary>
    Public Class ReferenceObjectConversion
        Public oQuestion As Question
        Public oDimension As Dimension
        Public oGrilleQuestion As GrilleQuestion
        Public Property SourceReferenceObject() As Object
            Get
                Return _SourceReferenceObject
            End Get
            Set(ByVal Value As Object)
                ' Conversion reruns only when a different object is assigned; assigning the same
                ' object keeps the current fields.
                If _SourceReferenceObject IsNot Value Then
                    _SourceReferenceObject = Value
                    ConvertReferenceObject()
                End If
            End Set
        End Property
        Private _SourceReferenceObject As Object

        Public ReadOnly Property ValidReferenceObject() As Boolean
            Get
                Return IsValidateReferenceObject()
            End Get

        End Property

        Public Sub New()
        End Sub
        Public Sub New(ByVal RefObj As Object)
            SourceReferenceObject = RefObj
        End Sub
        Private Sub ConvertReferenceObject()
            Dim RefType As String = ""
            oGrilleQuestion = Nothing
            oQuestion = Nothing
            oDimension = Nothing
            If Not (SourceReferenceObject Is Nothing) Then
                ' Classification goes by the runtime type name and ignores case. GrilleQuestion is
                ' tested before Question because every name containing GrilleQuestion also
                ' contains Question, and any other name containing "Dim" is cast to Dimension.
                ' Example: an ExtendedGrilleQuestion fills oGrilleQuestion, while a window leaves
                ' all three fields Nothing.
                RefType = SourceReferenceObject.GetType.ToString
                If InStr(RefType, "GrilleQuestion", CompareMethod.Text) > 0 Then
                    oGrilleQuestion = CType(SourceReferenceObject, GrilleQuestion)
                ElseIf InStr(RefType, "Question", CompareMethod.Text) > 0 Then
                    oQuestion = CType(SourceReferenceObject, Question)
                ElseIf InStr(RefType, "Dim", CompareMethod.Text) > 0 Then
                    oDimension = CType(SourceReferenceObject, Dimension)
                End If
            End If

        End Sub
        Private Function IsValidateReferenceObject() As Boolean
            ' Valid when any one of the three converted fields is set.
            If oQuestion Is Nothing Then
                If oDimension Is Nothing Then
                    If oGrilleQuestion Is Nothing Then
                        Return False
                    End If
                End If
            End If
            Return True
        End Function

    End Class

    'Grille questions get their stop types updated directly through this extended class
    Public Class ExtendedGrilleQuestion
        Inherits GrilleQuestion

        Public ReadOnly Property GrilleApp() As AGrilleApp
            Get
                ' Returns the window's grille app only for GrilleType questions; every other type
                ' gives Nothing.
                Select Case GrilleQuestionType
                    Case GrilleQuestionType.GrilleType
                        If Not SourceWindow Is Nothing AndAlso _
                            Not SourceWindow.Grilleapp Is Nothing Then
                            Return SourceWindow.Grilleapp
                        End If

                End Select
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property GrillePattern() As AGrillePattern
            Get
                ' Returns the window's grille pattern only for GrillePattern questions; every
                ' other type gives Nothing.
                Select Case GrilleQuestionType
                    Case GrilleQuestionType.GrillePattern
                        If Not SourceWindow Is Nothing AndAlso _
                            Not SourceWindow.Grillepattern Is Nothing Then
                            Return SourceWindow.Grillepattern
                        End If
                    Case Else
                End Select
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property SourceGrilleQuestion() As GrilleQuestion
            Get
                ' Resolves to the window's grille group question of the same type. This is the
                ' object whose stop type the grille SetUnansweredStopTypes overload changes.
                If Not SourceWindow Is Nothing AndAlso Not SourceWindow.GrilleQuestionGroup Is Nothing Then
                    Select Case GrilleQuestionType
                        Case GrilleQuestionType.GrillePattern
                            Return SourceWindow.GrilleQuestionGroup.GrillePatternQuestion
                        Case GrilleQuestionType.GrilleType
                            Return SourceWindow.GrilleQuestionGroup.GrilleTypeQuestion
                    End Select
                End If
                Return Nothing
            End Get
        End Property

        Public SourceWindow As AWindow

        Public Sub New(ByVal grilleQuestion As GrilleQuestion, ByVal window As AWindow)
            ' Copies the display name, backend name, visibility, none-selected name and question
            ' type into the base. SourceWindow links the wrapper back to its window for the
            ' lookups above.
            MyBase.New(grilleQuestion.DisplayName, grilleQuestion.BackendName, grilleQuestion.Visible, grilleQuestion.NoneSelectedName, grilleQuestion.GrilleQuestionType)
            SourceWindow = window
        End Sub
    End Class

#End Region

#End Region

#Region " Rule Based Logic "
    ''' <summary>
    ''' Applies the rule based limitations to the window and all of its sub units.
    ''' </summary>
    Protected Overridable Sub ApplyRuleBasedLimitationsToWindowRecur(ByVal SourceCommon As MIREVELCommon, ByVal SourceWindow As AWindow)
        ' The parent window is handled before its sub units, and the recursion goes to every
        ' depth.
        ApplyRuleBasedLimitations(SourceCommon, SourceWindow)
        For Each oSubUnit As AWindow In SourceWindow.SubUnits
            ApplyRuleBasedLimitationsToWindowRecur(SourceCommon, oSubUnit)
        Next
    End Sub

    ''' <summary>
    ''' This overload and the three that follow are empty here; overrides add rule-based limitations
    ''' for windows, windowsets, wrappings and window groups.
    ''' </summary>
    Protected Overridable Sub ApplyRuleBasedLimitations(ByVal SourceCommon As MIREVELCommon, ByVal SourceWindow As AWindow)
    End Sub

    Protected Overridable Sub ApplyRuleBasedLimitations(ByVal SourceCommon As MIREVELCommon, ByVal SourceWindowSet As AWindowset)
    End Sub
    Protected Overridable Sub ApplyRuleBasedLimitations(ByVal SourceCommon As MIREVELCommon, ByVal SourceWrap As MIREVELWrapping)
    End Sub
    Protected Overridable Sub ApplyRuleBasedLimitations(ByVal SourceCommon As MIREVELCommon, ByVal SourceWindowGroup As AWindowGroup)
    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWindowLimitationConditionParam) As Boolean
        ' Each CustomCondition overload returns False in this class, so no custom condition is met
        ' unless an override says so.
        Return False
    End Function

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWindowSetLimitationConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWrappingLimitationConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomConfigurationLimitationConditionParam) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Each CustomAction overload is empty here; the ByRef parameter lets an override replace the
    ''' action parameters.
    ''' </summary>
    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByRef Params As CustomWindowLimitationActionParam)
    End Sub

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByRef Params As CustomWindowSetLimitationActionParam)
    End Sub

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByRef Params As CustomWrappingLimitationActionParam)
    End Sub

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByRef Params As CustomConfigurationLimitationActionParam)
    End Sub

    ''' <summary>
    ''' Read-only holder for a window's place in the hierarchy, filled once by the constructor.
    ''' </summary>
    Public Class CustomWindowLimitationConditionParam

        Private m_WG As AWindowGroup
        Private m_Wrapping As MIREVELWrapping
        Private m_WS As AWindowset
        Private m_W As AWindow


        Public ReadOnly Property WindowGroup() As AWindowGroup
            Get
                Return m_WG
            End Get
        End Property

        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_Wrapping
            End Get
        End Property

        Public ReadOnly Property WindowSet() As AWindowset
            Get
                Return m_WS
            End Get
        End Property

        Public ReadOnly Property Window() As AWindow
            Get
                Return m_W
            End Get
        End Property


        Public Sub New(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWrapping As MIREVELWrapping, ByVal SourceWindowSet As AWindowset, ByVal SourceWindow As AWindow)
            m_WG = SourceWindowGroup
            m_Wrapping = SourceWrapping
            m_WS = SourceWindowSet
            m_W = SourceWindow
        End Sub
    End Class

    ''' <summary>
    ''' Read-only holder for a windowset with its wrapping and window group.
    ''' </summary>
    Public Class CustomWindowSetLimitationConditionParam

        Private m_WG As AWindowGroup
        Private m_Wrapping As MIREVELWrapping
        Private m_WS As AWindowset


        Public ReadOnly Property WindowGroup() As AWindowGroup
            Get
                Return m_WG
            End Get
        End Property

        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_Wrapping
            End Get
        End Property

        Public ReadOnly Property WindowSet() As AWindowset
            Get
                Return m_WS
            End Get
        End Property


        Public Sub New(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWrapping As MIREVELWrapping, ByVal SourceWindowSet As AWindowset)
            m_WG = SourceWindowGroup
            m_Wrapping = SourceWrapping
            m_WS = SourceWindowSet
        End Sub
    End Class

    ''' <summary>
    ''' Read-only holder for a wrapping and its window group.
    ''' </summary>
    Public Class CustomWrappingLimitationConditionParam

        Private m_WG As AWindowGroup
        Private m_Wrapping As MIREVELWrapping

        Public ReadOnly Property WindowGroup() As AWindowGroup
            Get
                Return m_WG
            End Get
        End Property

        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_Wrapping
            End Get
        End Property

        Public Sub New(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWrapping As MIREVELWrapping)
            m_WG = SourceWindowGroup
            m_Wrapping = SourceWrapping
        End Sub
    End Class

    ''' <summary>
    ''' Read-only holder for the window group alone.
    ''' </summary>
    Public Class CustomConfigurationLimitationConditionParam

        Private m_WG As AWindowGroup
        Public ReadOnly Property WindowGroup() As AWindowGroup
            Get
                Return m_WG
            End Get
        End Property
        Public Sub New(ByVal SourceWindowGroup As AWindowGroup)
            m_WG = SourceWindowGroup
        End Sub
    End Class

    ''' <summary>
    ''' Action parameters also carry the limitation and the common object, so a custom action can
    ''' read or add entries.
    ''' </summary>
    Public Class CustomWindowLimitationActionParam

        Private m_Limitation As Limitations
        Private m_Common As MIREVELCommon
        Private m_WG As AWindowGroup
        Private m_Wrapping As MIREVELWrapping
        Private m_WS As AWindowset
        Private m_W As AWindow


        Public ReadOnly Property Limitation() As Limitations
            Get
                Return m_Limitation
            End Get
        End Property

        Public ReadOnly Property Common() As MIREVELCommon
            Get
                Return m_Common
            End Get
        End Property

        Public ReadOnly Property WindowGroup() As AWindowGroup
            Get
                Return m_WG
            End Get
        End Property

        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_Wrapping
            End Get
        End Property

        Public ReadOnly Property WindowSet() As AWindowset
            Get
                Return m_WS
            End Get
        End Property

        Public ReadOnly Property Window() As AWindow
            Get
                Return m_W
            End Get
        End Property


        Public Sub New(ByVal SourceLimitation As Limitations, ByVal SourceCommon As MIREVELCommon, ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWrapping As MIREVELWrapping, ByVal SourceWindowSet As AWindowset, ByVal SourceWindow As AWindow)
            m_Limitation = SourceLimitation
            m_Common = SourceCommon
            m_WG = SourceWindowGroup
            m_Wrapping = SourceWrapping
            m_WS = SourceWindowSet
            m_W = SourceWindow
        End Sub
    End Class

    Public Class CustomWindowSetLimitationActionParam

        Private m_Limitation As Limitations
        Private m_Common As MIREVELCommon
        Private m_WG As AWindowGroup
        Private m_Wrapping As MIREVELWrapping
        Private m_WS As AWindowset

        Public ReadOnly Property Limitation() As Limitations
            Get
                Return m_Limitation
            End Get
        End Property

        Public ReadOnly Property Common() As MIREVELCommon
            Get
                Return m_Common
            End Get
        End Property

        Public ReadOnly Property WindowGroup() As AWindowGroup
            Get
                Return m_WG
            End Get
        End Property

        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_Wrapping
            End Get
        End Property

        Public ReadOnly Property WindowSet() As AWindowset
            Get
                Return m_WS
            End Get
        End Property


        Public Sub New(ByVal SourceLimitation As Limitations, ByVal SourceCommon As MIREVELCommon, ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWrapping As MIREVELWrapping, ByVal SourceWindowSet As AWindowset)
            m_Limitation = SourceLimitation
            m_Common = SourceCommon
            m_WG = SourceWindowGroup
            m_Wrapping = SourceWrapping
            m_WS = SourceWindowSet
        End Sub
    End Class

    Public Class CustomWrappingLimitationActionParam

        Private m_Limitation As Limitations
        Private m_Common As MIREVELCommon
        Private m_WG As AWindowGroup
        Private m_Wrapping As MIREVELWrapping

        Public ReadOnly Property Limitation() As Limitations
            Get
                Return m_Limitation
            End Get
        End Property

        Public ReadOnly Property Common() As MIREVELCommon
            Get
                Return m_Common
            End Get
        End Property

        Public ReadOnly Property WindowGroup() As AWindowGroup
            Get
                Return m_WG
            End Get
        End Property

        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_Wrapping
            End Get
        End Property

        Public Sub New(ByVal SourceLimitation As Limitations, ByVal SourceCommon As MIREVELCommon, ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWrapping As MIREVELWrapping)
            m_Limitation = SourceLimitation
            m_Common = SourceCommon
            m_WG = SourceWindowGroup
            m_Wrapping = SourceWrapping
        End Sub
    End Class

    Public Class CustomConfigurationLimitationActionParam

        Private m_Limitation As Limitations
        Private m_Common As MIREVELCommon
        Private m_WG As AWindowGroup

        Public ReadOnly Property Limitation() As Limitations
            Get
                Return m_Limitation
            End Get
        End Property

        Public ReadOnly Property Common() As MIREVELCommon
            Get
                Return m_Common
            End Get
        End Property

        Public ReadOnly Property WindowGroup() As AWindowGroup
            Get
                Return m_WG
            End Get
        End Property

        Public Sub New(ByVal SourceLimitation As Limitations, ByVal SourceCommon As MIREVELCommon, ByVal SourceWindowGroup As AWindowGroup)
            m_Limitation = SourceLimitation
            m_Common = SourceCommon
            m_WG = SourceWindowGroup
        End Sub
    End Class
#End Region

#Region " Support Methods "

    Public Function IsVisible(ByVal Question As Question) As Boolean
        ' Nothing counts as not visible.
        Return Question IsNot Nothing AndAlso Question.Visible
    End Function

    Public Function IsVisible(ByVal Dimension As Dimension) As Boolean
        ' Nothing counts as not visible.
        Return Dimension IsNot Nothing AndAlso Dimension.Visible
    End Function

    Public Function CreateLimitation(ByVal Message As String, ByVal LimitationLevel As LimitationLevels, _
                                          ByVal LimitationType As LimitationTypes, ByVal ReferenceToSource As Object) _
                                          As Limitations
        ' The four-argument form shows the entry in the limitation preview. The sizing and
        ' rough-opening checks in this class call the five-argument form with False instead.
        Return CreateLimitation(Message, LimitationLevel, LimitationType, ReferenceToSource, True)
    End Function

    Public Function CreateLimitation(ByVal Message As String, ByVal LimitationLevel As LimitationLevels, _
                                  ByVal LimitationType As LimitationTypes, ByVal ReferenceToSource As Object, _
                                  ByVal displayInLimitationPreview As Boolean) _
                                  As Limitations
        Dim Lim As New Limitations
        With Lim
            .Message = Message
            .LimitationLevel = LimitationLevel
            .LimitationType = LimitationType
            .ReferenceToSource = ReferenceToSource
            .DisplayInLimitationPreview = displayInLimitationPreview
        End With
        Return Lim
    End Function

#Region " Calculations "

    Public Overridable Function CalculateArea(ByVal unit As AWindow, _
                                              ByVal glass As Glass, _
                                              ByVal dimset As DimensionSets, _
                                              ByVal PreRoundDir As RoundingDirections, _
                                              ByVal PreRoundPrecision As Single, _
                                              ByVal PostRoundDir As RoundingDirections, _
                                              ByVal PostRoundPrecision As Single) As Single
        ' Forwards to the shared library with the same rounding arguments and passes False as the
        ' final argument.
        Return SharedLibrary.CalculateArea(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, False)
    End Function

    Public Overridable Function CalculateUnitedInch(ByVal unit As AWindow, _
                                                    ByVal glass As Glass, _
                                                    ByVal dimset As DimensionSets, _
                                                    ByVal PreRoundDir As RoundingDirections, _
                                                    ByVal PreRoundPrecision As Single, _
                                                    ByVal PostRoundDir As RoundingDirections, _
                                                    ByVal PostRoundPrecision As Single) As Single

        ' Forwards to the shared library with the same arguments.
        Return SharedLibrary.CalculateUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)

    End Function

    Public Overridable Function CalculateRadiusUnitedInch(ByVal unit As AWindow, _
                                                          ByVal glass As Glass, _
                                                          ByVal dimset As DimensionSets, _
                                                          ByVal PreRoundDir As RoundingDirections, _
                                                          ByVal PreRoundPrecision As Single, _
                                                          ByVal PostRoundDir As RoundingDirections, _
                                                          ByVal PostRoundPrecision As Single) As Single

        ' Forwards to the shared library with the same arguments.
        Return SharedLibrary.CalculateRadiusUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)

    End Function

    Public Overridable Function CalculateDiagonal(ByVal unit As AWindow, _
                                                  ByVal glass As Glass, _
                                                  ByVal dimset As DimensionSets, _
                                                  ByVal PreRoundDir As RoundingDirections, _
                                                  ByVal PreRoundPrecision As Single, _
                                                  ByVal PostRoundDir As RoundingDirections, _
                                                  ByVal PostRoundPrecision As Single) As Single

        ' Forwards to the shared library with the same arguments.
        Return SharedLibrary.CalculateDiagonal(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)

    End Function

    Public Overridable Function CalculateOtherCustomCalculation(ByVal unit As AWindow, _
                                                                ByVal glass As Glass, _
                                                                ByVal dimset As DimensionSets, _
                                                                ByVal PreRoundDir As RoundingDirections, _
                                                                ByVal PreRoundPrecision As Single, _
                                                                ByVal PostRoundDir As RoundingDirections, _
                                                                ByVal PostRoundPrecision As Single, _
                                                                ByVal BackendName As String) As Single

        ' Forwards to the shared library and adds the backend name that selects the calculation.
        Return SharedLibrary.CalculateOtherCustomCalculation(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, BackendName)

    End Function

#End Region

#End Region

#Region " Grille Calculations "

    ''' <summary>
    ''' Empty in this class.
    ''' </summary>
    Public Overridable Sub ReportGrilleLimitations(ByVal GrilleSettings As GrilleBOMSettings)

    End Sub

#End Region

#Region " ADP Limitations "

    Public Overridable Sub ApplyADPLimitations(ByVal SourceCommon As MIREVELCommon)

        ' Does nothing when the common object is Nothing; otherwise each top-level window starts a
        ' recursive walk.
        If Not SourceCommon Is Nothing Then

            For Each oWindow As AWindow In SourceCommon.Windows
                ApplyADPLimitations(SourceCommon, oWindow)
            Next

        End If

    End Sub

    Private Sub ApplyADPLimitations(ByVal SourceCommon As MIREVELCommon, ByVal SourceWindow As AWindow)

        If SourceWindow IsNot Nothing AndAlso SourceWindow.ADP IsNot Nothing Then
            ' A window whose ADP is not the parametric type adds nothing itself, but its sub units
            ' are still visited.
            Dim oADP As AAdvacnedDrawingParametric = TryCast(SourceWindow.ADP, AAdvacnedDrawingParametric)
            If oADP IsNot Nothing Then
                For Each lim As Limitations In oADP.GetAllLimitations
                    ' ModifyADPLimitation runs before the message test. An override that clears
                    ' the message drops the entry, and a Nothing entry is skipped.
                    ModifyADPLimitation(lim, SourceWindow, SourceCommon)
                    If lim IsNot Nothing AndAlso Len(lim.Message) <> 0 Then
                        'Adds limitations from ADP to the common object limitationerrors collection
                        SourceCommon.LimitationErrors.Add(lim)
                    End If
                Next
            End If

            For Each oSubUnit As AWindow In SourceWindow.SubUnits
                ApplyADPLimitations(SourceCommon, oSubUnit)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Empty hook, called for each ADP limitation before it is added.
    ''' </summary>
    Public Overridable Sub ModifyADPLimitation(ByVal SourceLimitation As Limitations, ByVal SourceWindow As AWindow, ByVal SourceCommon As MIREVELCommon)
    End Sub

#End Region

End Class
