' Hides, shows, locks and relabels the dimensions of window groups and windowsets so that only the
' measurements that fit the current shape, product, measuring method and workflow stay offered.
' The two Standard...DimensionFiltering entry points each read the dimension workflow settings for
' their source object. Each then applies the shared availability rule through
' SetWindowsetDimensionAvailabilityStandard and hands off to workflow-specific filtering. Window
' groups then get ADP filtering and, inside the sunroom configurator, a sunroom pass that caps
' column and row counts and shows only the matching width and height dimensions. Windowsets go
' through a longer fixed sequence: validation, standard and shape dimensions, roof pitch,
' product-type relabelling, skywall, call sizes, workflow, ADP, and then the general, split and
' corner-unit passes. Order matters throughout, because later steps overwrite the visibility, lock
' state and current answers that earlier steps set.
#Region " Imports "

Imports WeltaRia

Imports ZALDETIA.VirtualStudio


Imports ZALDETIA.WindowClassLibrary.SkywallUnit

#End Region '   Imports

Partial Public Class NonCS_DimensionLogic

    Inherits VSAPKLibrary

    ''' <summary>
    ''' Runs the group pass in a fixed order: the availability rule on the overall and opening
    ''' dimensions, hiding of the tip-to-tip dimensions, vendor-only workflow filtering, ADP
    ''' filtering, and then the sunroom pass. Each step can change visibility that an earlier step
    ''' set, so reordering the steps changes the final state the user sees.
    ''' </summary>
    Public Overridable Sub StandardWindowGroupDimensionFiltering(ByVal SourceWindowGroup As AWindowGroup)

        '******************************************************************************************

        ' Name: StandardWindowGroupDimensionFiltering 

        ' Description: Provides an interface to the workflow specific dimension filtering methods
        '               for windowgroups.
        '               Uses a workflow specific dimension filtering method based upon the current
        '               workflow settings to filter the available answers.

        ' Parameters:   SourceWindowGroup - The source window group.

        ' Returns: None

        ' Date Created: 10/12/2007

        ' Date Last Modified: 10/29/2007 - Added code to call the workflow specific dimension filtering
        '                                  for windowgroups.
        '                      12/20/2007 - Added code to destinguish between best/better/good dimension sets.
        '                                   Changed the dimension's answer.visible property to False 
        '                                   instead of deleting the answer.
        '                      06/16/2008 - Added added Window Group dimension filtering logic to these
        '                                   common/global/generalized filtering functions:
        '                                       - SetWindowsetDimensionAvailabilityStandard
        '                                       - IsWindowsetMeasuringByTipToTip
        '                                       - IsWindowGroupMeasuringByTipToTip
        '                                       - IsWindowsetMeasuringByWeldToWeld
        '                                       - IsWindowGroupMeasuringByWeldToWeld
        ' Called by: ApplyDimensionFilteringWindowset(WindowGroup)

        '******************************************************************************************

        Dim TempDimensionWorkflowSettingsTS As DimensionWorkflowSettingsTS = _
            DimensionWorkflowSettingsTS.GetSettings(SourceWindowGroup)

        ' The overall and opening dimensions are found by measurement type rather than by name, so
        ' this rule applies whatever they are called in the group. The tip-to-tip flag is
        ' recomputed from the group for each of the two calls, and both calls pass True as the
        ' last argument.
        SetWindowsetDimensionAvailabilityStandard(SourceWindowGroup.GrowSize, _
                                                    IsWindowGroupMeasuringByTipToTip(SourceWindowGroup), _
                                                    SourceWindowGroup.Dimensions.FindByType(MeasurementTypes.Overall), _
                                                    True)

        SetWindowsetDimensionAvailabilityStandard(SourceWindowGroup.GrowSize, _
                                                    IsWindowGroupMeasuringByTipToTip(SourceWindowGroup), _
                                                    SourceWindowGroup.Dimensions.FindByType(MeasurementTypes.Opening), _
                                                    True)


        ' Hide all tip to tips
        For Each TempDimension As Dimension In SourceWindowGroup.Dimensions
            ' Matching is on BackendName against the exact strings below, so a dimension whose
            ' backend name differs from this list keeps whatever visibility it already had.
            With TempDimension
                Select Case .BackendName

                    Case "TipToTip Measurement Type", _
                    "TipToTip Width", _
                    "TipToTip Height", _
                    "TipToTip Short Side", _
                    "TipToTip Head Length", _
                    "TipToTip Radius", _
                    "TipToTip Minor Radius", _
                    "TipToTip Major Radius"
                        ' This is set after the two availability calls above, so every dimension
                        ' named in this list ends the step hidden, whatever visibility those calls
                        ' left on it.
                        .Visible = False
                End Select
            End With
        Next


        ' Filter windowset dimensions uniquely based on workflow
        Select Case TempDimensionWorkflowSettingsTS.CurrentWorkFlow

            ' Only the vendor workflow has a group-specific step here. Home, store and any other
            ' workflow add nothing for groups, unlike the windowset path, which also dispatches
            ' home and store.
            Case DimensionWorkflowSettingsTS.WorkflowTypes.VendorDimensioning
                VendorWF_StandardWindowGroupDimensionFiltering(SourceWindowGroup)

        End Select


        ' ADP
        If IsWindowGroupADPSynced(SourceWindowGroup, ADPSyncLevels.Dimension) Then
            ' When the group's drawing parametric is synced at dimension level, its
            ' assigned-dimension filter runs after the workflow step and KeepGrowVisible is
            ' cleared. CType requires ADP to be an AAdvacnedDrawingParametric and throws
            ' InvalidCastException otherwise.
            CType(SourceWindowGroup.ADP, AAdvacnedDrawingParametric).FilterAssignedDimensions()
            SourceWindowGroup.KeepGrowVisible = False
        End If



        ' The sunroom pass runs last for groups, so its column and row visibility decisions are
        ' the ones left in place when this method returns.
        If LibraryObject.InSunRoomConfigurator Then
            WindowGroupSunroomDimensionFiltering(SourceWindowGroup)
        End If

    End Sub

    ''' <summary>
    ''' Applies sunroom rules to a group. The wall type decides whether odd column counts are
    ''' allowed and whether roof pitch and corner post height are shown, and roof pitch decides
    ''' whether corner post height is locked. Column and row counts are capped at 8, with the
    ''' matching per-column width and per-row height dimensions shown or hidden. The wall type, roof
    ''' pitch, corner post height and count dimensions are each checked for Nothing, so a group
    ''' lacking one of them skips only the part that uses it.
    ''' </summary>
    Public Overridable Sub WindowGroupSunroomDimensionFiltering(ByRef SourceWindowGroup As AWindowGroup)

        ' Wall Type drives the first block. If it is missing or unanswered, neither the wall type
        ' rules nor the corner post lock run, but the column and row rules further down still do.
        Dim tempDimension As Dimension = SourceWindowGroup.Dimensions("Wall Type")
        Dim TempllDimensionRoofPitch As Dimension
        Dim TempllDimensionCornerPostHeight As Dimension
        Dim TempDimensionColumns As Dimension
        If tempDimension IsNot Nothing Then
            If tempDimension.CurrentAnswer IsNot Nothing Then
                TempllDimensionRoofPitch = SourceWindowGroup.Dimensions("Roof Pitch")
                TempllDimensionCornerPostHeight = SourceWindowGroup.Dimensions("Corner Post Height")
                TempDimensionColumns = SourceWindowGroup.Dimensions("Number of Columns")
                ' Only three branches act here. Gable Wall B restricts columns to even counts, and
                ' Gable Wall A, Gable Wall C and Studio Wall B hide roof pitch and corner post
                ' height. Any other wall type changes nothing in this Select but still reaches the
                ' lock rule below it.
                Select Case tempDimension.CurrentAnswer.BackendName
                    Case "Gable Wall B"
                        If TempDimensionColumns IsNot Nothing Then
                            For Each tempanswer As Answer In TempDimensionColumns.Answers
                                ' Mod on the float value hides every odd count; for example,
                                ' answers 1 to 8 leave only 2, 4, 6 and 8 visible. A fractional
                                ' value such as 2.5 leaves a nonzero remainder, so it is hidden
                                ' too.
                                If tempanswer.FloatValue Mod 2 <> 0 Then
                                    tempanswer.Visible = False
                                End If

                            Next
                            ' If the current answer was just hidden, it moves to the first visible
                            ' answer above it, in collection order: a current 3 with visible 2, 4,
                            ' 6 and 8 becomes 4. When no visible answer is larger, for example a
                            ' current 7 with only 2, 4 and 6 visible, the current answer stays as
                            ' it is even though it is now hidden.
                            If TempDimensionColumns.CurrentAnswer IsNot Nothing AndAlso Not TempDimensionColumns.CurrentAnswer.Visible Then
                                For Each tempanswer As Answer In TempDimensionColumns.Answers.GetVisibleAnswers
                                    If tempanswer.FloatValue > TempDimensionColumns.CurrentAnswer.FloatValue Then
                                        TempDimensionColumns.SetCurrentAnswerAndAnsweredBy(tempanswer, AnsweredBy.Default)
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    Case "Gable Wall A", "Gable Wall C", "Studio Wall B"
                        If TempllDimensionRoofPitch IsNot Nothing Then TempllDimensionRoofPitch.Visible = False
                        If TempllDimensionCornerPostHeight IsNot Nothing Then TempllDimensionCornerPostHeight.Visible = False
                End Select
                ' Corner post height is locked whenever roof pitch has a current answer above zero
                ' and unlocked otherwise, which includes a missing or unanswered roof pitch. For
                ' example, a pitch of 4 locks it and a pitch of 0 unlocks it. This runs for every
                ' wall type, so for the gable and studio walls above, the now hidden corner post
                ' height still gets its lock state set.
                If TempllDimensionRoofPitch IsNot Nothing AndAlso TempllDimensionRoofPitch.CurrentAnswer IsNot Nothing AndAlso TempllDimensionRoofPitch.CurrentAnswer.FloatValue > 0 Then
                    If TempllDimensionCornerPostHeight IsNot Nothing Then TempllDimensionCornerPostHeight.Locked = True
                Else
                    If TempllDimensionCornerPostHeight IsNot Nothing Then TempllDimensionCornerPostHeight.Locked = False
                End If

            End If
        End If


        'Number of Columns
        tempDimension = SourceWindowGroup.Dimensions("Number of Columns")
        ' This runs after the wall type step, so under Gable Wall B the cap below works on counts
        ' that are already limited to even numbers.
        If tempDimension IsNot Nothing Then
            For Each tempanswer As Answer In tempDimension.Answers
                ' Counts above 8 are hidden, which matches the eight column width dimensions that
                ' the loops below address by index 1 to 8.
                If tempanswer.FloatValue > 8 Then tempanswer.Visible = False
            Next
            If tempDimension.CurrentAnswer IsNot Nothing Then
                ' A current count above 8 is replaced by the first visible answer in collection
                ' order, not the nearest one. For example, answers 1 to 12 with a current 10
                ' become 1, or 2 under Gable Wall B because the odd counts are hidden.
                If tempDimension.CurrentAnswer.FloatValue > 8 Then
                    For Each tempanswer As Answer In tempDimension.Answers
                        If tempanswer.Visible Then
                            tempDimension.SetCurrentAnswerAndAnsweredBy(tempanswer, AnsweredBy.Default)
                            Exit For
                        End If
                    Next

                End If
                ' Widths 1 through the current count are shown and the rest up to 8 are hidden, so
                ' for counts 0 to 8 the two loops touch each index from 1 to 8 exactly once; the
                ' names table is read from index 1. For example, a count of 3 shows widths 1 to 3
                ' and hides 4 to 8, and a count of 8 leaves the second loop empty. CInt rounds a
                ' fractional count to the nearest integer, and a value ending in .5 goes to the
                ' even neighbour.
                For i As Integer = 1 To CInt(tempDimension.CurrentAnswer.FloatValue)
                    SourceWindowGroup.Dimensions(NonCS_CommonConstants.SunroomColumnWidthDimensionNames(i)).Visible = True
                Next
                For i As Integer = CInt(tempDimension.CurrentAnswer.FloatValue + 1) To 8
                    SourceWindowGroup.Dimensions(NonCS_CommonConstants.SunroomColumnWidthDimensionNames(i)).Visible = False
                Next
            End If
        End If

        'Number of Rows
        tempDimension = SourceWindowGroup.Dimensions("Number of Rows")
        ' Rows follow the same cap-and-fallback rules as columns, with no wall type restriction,
        ' and they show or hide the row height dimensions instead of the column widths.
        If tempDimension IsNot Nothing Then
            For Each tempanswer As Answer In tempDimension.Answers
                If tempanswer.FloatValue > 8 Then tempanswer.Visible = False
            Next
            If tempDimension.CurrentAnswer IsNot Nothing Then
                If tempDimension.CurrentAnswer.FloatValue > 8 Then
                    For Each tempanswer As Answer In tempDimension.Answers
                        If tempanswer.Visible Then
                            tempDimension.SetCurrentAnswerAndAnsweredBy(tempanswer, AnsweredBy.Default)
                            Exit For
                        End If
                    Next
                    
                End If
                ' For example, 5 rows shows row heights 1 to 5, and the next loop hides 6 to 8.
                For i As Integer = 1 To CInt(tempDimension.CurrentAnswer.FloatValue)
                    SourceWindowGroup.Dimensions(NonCS_CommonConstants.SunroomRowHeightDimensionNames(i)).Visible = True

                Next
                For i As Integer = CInt(tempDimension.CurrentAnswer.FloatValue + 1) To 8
                    SourceWindowGroup.Dimensions(NonCS_CommonConstants.SunroomRowHeightDimensionNames(i)).Visible = False

                Next
            End If
        End If
       
    End Sub

    ''' <summary>
    ''' Runs the windowset pass in a fixed order and throws before changing anything if the assigned
    ''' dimensions are invalid. The call size, workflow, ADP and final general, split and
    ''' corner-unit steps all run after the shape and roof pitch filtering, so they can override
    ''' what those steps set.
    ''' </summary>
    Public Overridable Sub StandardWindowsetDimensionFiltering(ByVal SourceWindowset As AWindowset)

        '******************************************************************************************

        ' Name: StandardWindowsetDimensionFiltering 

        ' Description: Provides an interface to the workflow specific dimension filtering methods
        '               for all windowsets.
        '               Uses a workflow specific dimension filtering method based upon the current
        '               workflow settings to filter the available answers.

        ' Parameters:   SourceWindowset - The source windowset.

        ' Returns: None

        ' Date Created: 08/01/2007

        ' Date Last Modified: 08/16/2007 - Added code to call the workflow specific dimension filtering
        '                                  for standard windowsets.
        '                   08/17/2007 - Added code to SetWindowTypeDimensionAvailability method.
        '                   09/10/2007 - Added code to filter extended dimension angles.
        '                   10/12/2007 - Added calls to new DimensionWF_StandardWindowGroupDimensionFiltering
        '                                method.
        '                   12/11/2007 - Added logic to set answer visibility to 
        '                                DimensionWF_StandardWindowsetDimensionFiltering.
        '                   12/20/2007 - Added code to destinguish between best/better/good dimension sets.
        '                                   Changed the dimension's answer.visible property to False 
        '                                   instead of deleting the answer.
        '                   02/05/2008 - Added calls to new InHomeWF_CheckCallMaximumsWindowset
        '                                method.
        '                   02/26/2008 - Added calls to new InStoreWF_StandardWindowgroupDimensionFiltering
        '                                method.
        '                   04/30/2008 - Added SetWeldTypeEnabled method to set visibility of tip to tip 
        '                                welds based on current windowset's frame material.
        '                   05/27/2008 - Added IsAssignedDimensionsValid() to check if the divider 
        '                                dimensions are valid before executing the dimension filtering.
        '                   06/08/2008 - Added Corner Unit dimension filtering to the 
        '                                StandardWindowsetDimensionFiltering as well.
        '                   06/16/2008 - Added added Window Group dimension filtering logic to these
        '                                common/global/generalized filtering functions:
        '                                       - SetWindowsetDimensionAvailabilityStandard
        '                                       - IsWindowsetMeasuringByTipToTip
        '                                       - IsWindowGroupMeasuringByTipToTip
        '                                       - IsWindowsetMeasuringByWeldToWeld
        '                                       - IsWindowGroupMeasuringByWeldToWeld
        ' Called by: ApplyDimensionFilteringWindowset(Windowset)

        '******************************************************************************************

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows -> StandardWindowsetDimensionFiltering>  Began Standard Windowset Dimension Filtering for WSID " & SourceWindowset.WSID)

        ' The settings are read once here and used twice: for the call size decision and for the
        ' workflow dispatch near the end.
        Dim TempDimensionWorkflowSettingsTS As DimensionWorkflowSettingsTS = _
            DimensionWorkflowSettingsTS.GetSettings(SourceWindowset)

        ' Validation comes first, so no dimension is hidden or locked on a windowset that then
        ' fails. The error carries a fixed message.
        If Not IsAssignedDimensionsValid(SourceWindowset) Then Throw GenerateStandardPKError("The assigned dimension for this windowset's shape is not valid.")


        ' Facing is hidden on every windowset that has it.
        If SourceWindowset.Dimensions("Facing") IsNot Nothing Then
            SourceWindowset.Dimensions("Facing").Visible = False
        End If

        '#########################################################################################
        '#################### START ACTUAL STANDARD WINDOWSET DIMENSION TYPES ####################
        '#########################################################################################

        ' Get measurement tyype
        Dim TempDimension As Dimension
        ' This flag is computed once from the windowset and passed to every availability call
        ' below except the call size ones, which pass their own second argument.
        Dim IsMeasuringbyTipToTip As Boolean = IsWindowsetMeasuringByTipToTip(SourceWindowset)

        ' Only names the windowset actually has are passed on, and each one gets False as the last
        ' argument, unlike the overall frame width and height that follow.
        For Each DimensionName As String In SharedLibrary.StandardWindowsetDimensionNames

            If SourceWindowset.Dimensions.DimensionExists(DimensionName) Then
                'Measurement types in General Newly Added dim sets: just change default value in edit only.  Change the value changed set in template to false.
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions(DimensionName), False)
            End If
        Next

        ' Filter Cross Sections (Opening and Overall Frame Measurement Types) based on existance, application and existence
        SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Width"), True)
        SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Height"), True)

        ' The desired, desired tip-to-tip and side width dimensions all get False as the last
        ' argument, whereas the overall frame width and height just above get True.
        SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Desired Width"), False)
        SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Desired Height"), False)

        SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Desired TipToTip Width"), False)
        SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Desired TipToTip Height"), False)

        'Side 1 and Side 2 widths Measurement types set as disabled based on measurement type, but if diplayed, then available answer = Shape Height less Divider Height
        SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("TipToTip Side 1 Width"), False)
        SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("TipToTip Side 2 Width"), False)


        ' Filter Opening measurement type (not visible for horizontal and vertical configs)
        Select Case SourceWindowset.ProductConfiguration

            ' Horizontal and vertical configurations send opening width, opening height and
            ' projection through the window-level helper, which takes no tip-to-tip flag. All
            ' three are then locked so they cannot be edited.
            Case ProductConfigurations.Horizontal, ProductConfigurations.Vertical

                SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindowset.Dimensions("Overall Opening Width"), True)
                SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindowset.Dimensions("Overall Opening Height"), True)
                SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindowset.Dimensions("Projection"), True)
                SourceWindowset.Dimensions("Overall Opening Width").Locked = True
                SourceWindowset.Dimensions("Overall Opening Height").Locked = True
                SourceWindowset.Dimensions("Projection").Locked = True

        End Select

        '#######################################################################################
        '#################### START WINDOWSET SHAPE DIMENSION FILTERING ########################
        '#######################################################################################   

        Select Case SourceWindowset.Shape

            ' Each listed shape adds the extra frame measurements it needs, using the same
            ' tip-to-tip flag. Shapes not listed here, such as Rectangle, get nothing beyond the
            ' standard set above.
            Case WindowTypes.Angle
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Roof Pitch Entry"), True)
            Case WindowTypes.Triangle
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Roof Pitch Entry"), True)
            Case WindowTypes.HalfRound
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Roof Pitch Entry"), True)
            Case WindowTypes.GableArch
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Roof Pitch Entry"), True)
            Case WindowTypes.GableTrapezoidOpAndSh
                ' This shape calls the helper on Overall Frame Height again, now with False as the
                ' last argument, after the True call made for every windowset above. Head and sill
                ' length also get False, while left and right head length get True.
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Height"), False)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Head Length"), False)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Sill Length"), False)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Left Head Length"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Right Head Length"), True)


            Case WindowTypes.LeftFan
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Roof Pitch Entry"), True)

                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Pitch Offset"), True)

            Case WindowTypes.RightFan
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Roof Pitch Entry"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Pitch Offset"), True)
            Case WindowTypes.Elliptics
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Head Length"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Roof Pitch Entry"), True)
            Case WindowTypes.Segundos
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Head Length"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Roof Pitch Entry"), True)
            Case WindowTypes.Parallelogram
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Head Length"), True)
            Case WindowTypes.HalfCircle
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.Pentagon
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.Ellipse
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.Octagon
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.EyeBrow
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.SemiCircle
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.BowArch
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.BowArch4Sides
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.GothicArch
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Minor Radius"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Major Radius"), True)
            Case WindowTypes.GothicArchOpAndShA
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Minor Radius"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Major Radius"), True)
            Case WindowTypes.GothicArchOpAndShB
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Minor Radius"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Major Radius"), True)
            Case WindowTypes.TrapeZoid
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Minor Radius"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Major Radius"), True)
            Case WindowTypes.OgeeArch
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.Octagon3
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.Ellipse1Over3Hts
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Minor Radius"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Major Radius"), True)
            Case WindowTypes.Equilateral
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.Equilateral4Sides
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Short Side"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Radius"), True)
            Case WindowTypes.EyeBrowMullin
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Overall Frame Head Length"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsMeasuringbyTipToTip, SourceWindowset.Dimensions("Roof Pitch Entry"), True)

        End Select
        '#################### STOP WINDOWSET SHAPE DIMENSION FILTERING ########################


        '################## ROOF PITCH DIMENSION FILTERING ########################

        TempDimension = SourceWindowset.Dimensions("Roof Pitch Entry")
        ' Roof pitch counts as entered when its current answer's backend name is anything other
        ' than No; having no current answer counts as not entered. Rise and run are shown only
        ' when a pitch is entered. For gable arch, the two fan shapes and eyebrow mullion, one
        ' shape-specific dimension is locked when a pitch is entered and unlocked otherwise. For
        ' example, an answer of No hides rise and run and unlocks a gable arch's frame height.
        If TempDimension IsNot Nothing Then
            Dim IsRoofPitchEntered As Boolean = False
            If TempDimension.CurrentAnswer IsNot Nothing Then
                IsRoofPitchEntered = TempDimension.CurrentAnswer.BackendName <> "No"
            End If
            SourceWindowset.Dimensions("Roof Pitch Rise").Visible = IsRoofPitchEntered
            SourceWindowset.Dimensions("Roof Pitch Run").Visible = IsRoofPitchEntered
            Select Case SourceWindowset.Shape
                Case WindowTypes.GableArch
                    SourceWindowset.Dimensions("Overall Frame Height").Locked = IsRoofPitchEntered
                Case WindowTypes.LeftFan, WindowTypes.RightFan
                    SourceWindowset.Dimensions("Overall Frame Pitch Offset").Locked = IsRoofPitchEntered
                Case WindowTypes.EyeBrowMullin
                    SourceWindowset.Dimensions("Overall Frame Head Length").Locked = IsRoofPitchEntered
            End Select
        End If


        '####################################################################################### 
        '##################### START WINDOWSET PRODUCT TYPE DIMENSION FILTERING ################
        '#######################################################################################

        Select Case SourceWindowset.ProductType

            ' For sash product types, every occurrence of Frame in each dimension's display name
            ' becomes Sash, so Overall Frame Width is shown as Overall Sash Width. The Frame Size
            ' answer of the tip-to-tip measurement type is relabelled the same way. Only display
            ' names change, and Contains and Replace are case-sensitive, so a lowercase frame is
            ' left alone.
            Case ProductTypes.AluminumSash, ProductTypes.VinylSash
                For Each tempDim As Dimension In SourceWindowset.Dimensions
                    If tempDim.DisplayName.Contains("Frame") Then tempDim.DisplayName = tempDim.DisplayName.Replace("Frame", "Sash")
                    If tempDim.BackendName = "TipToTip Measurement Type" Then
                        Dim tempAnswer As Answer = tempDim.Answers("Frame Size")
                        If tempAnswer IsNot Nothing Then tempAnswer.DisplayName = tempAnswer.DisplayName.Replace("Frame", "Sash")
                    End If
                Next

        End Select

        '##################  VINYL ALUM SKYWALL DIMENSION FILTERING ######################

        If SourceWindowset.ProductConfiguration = ProductConfigurations.VinylAlumSkywall Then SkywallUnit.FilterWindowsetDimensions(SourceWindowset)

        '################## CALL SIZE DIMENSION FILTERING ########################
        'Call size default and min/max - only when template ds does not have opening
        '#######################################################################################

        Dim TempDimensionCallWidth As Dimension = SourceWindowset.Dimensions("Overall Call Width")
        Dim TempDimensionCallHeight As Dimension = SourceWindowset.Dimensions("Overall Call Height")

        'check to see that wndst contains these 2 dims - A single Call Size dim set has either call dims or opening dims, but CAN NOT have both.  Moving the code outside the check on TipToTipType
        If TempDimensionCallWidth IsNot Nothing AndAlso TempDimensionCallHeight IsNot Nothing Then

            ' Call size defaults and limits are applied only when both call dimensions exist. This
            ' runs before the decision below, which then reads the call dimensions' visible answer
            ' counts and values.
            CallSizeFilteringWindowset(SourceWindowset)

            'Disable Call Dimensions (and loose availability) when:
            '	TipToTip or 
            '	?NewFrame? and 
            '	1) NOT growsize
            '	2) Not growsize and not measured by call size
            'Else make Call Dimensions editable and available

            Dim DesiredTipToTipType As TipToTipTypes = SharedLibrary.GetTipToTipType(SourceWindowset.Dimensions)
            Dim value As Boolean
            ' When value is True the call dimensions are disabled. Outside the three workflows
            ' below, it is True for grow size, for any non-rectangle shape, or for any tip-to-tip
            ' type. For example, a rectangle that is not grow size and has no tip-to-tip type
            ' gives False, so its call sizes stay editable.
            value = (SourceWindowset.GrowSize OrElse SourceWindowset.Shape <> WindowTypes.Rectangle OrElse DesiredTipToTipType <> TipToTipTypes.None)

            'Improving  the code So that when DimensionWorkFlowSettings are set to Store, Dealer, Carrier Then Call sizes should be available even in GroupDS in a Vendor Catalog
            Select Case TempDimensionWorkflowSettingsTS.CurrentWorkFlow
                Case DimensionWorkflowSettingsTS.WorkflowTypes.VendorDimensioning, DimensionWorkflowSettingsTS.WorkflowTypes.StoreDimensioning, DimensionWorkflowSettingsTS.WorkflowTypes.HomeDimensioning

                    ' For the vendor, store and home workflows the result above is replaced
                    ' entirely: the call dimensions are disabled exactly when the windowset is not
                    ' using call sizes, whatever its shape or grow size. For example, a grow-size
                    ' windowset that uses call sizes under the store workflow keeps them enabled.
                    value = Not QnAHelpers.UsingWindowsetCallSizes(SourceWindowset)
            End Select

            ' The disabling branch passes True in the argument position that elsewhere takes the
            ' tip-to-tip flag and False last, which is the pattern the notes here call disabling.
            ' The enabling branch passes False and True instead.
            If value Then
                'Manually Disable Call Dimensions when growsize
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, True, TempDimensionCallWidth, False)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, True, TempDimensionCallHeight, False)
            Else

                ' Width and height are decided separately. If call width still has visible
                ' answers, it is enabled, and Overall Frame Width is passed a flag that is True
                ' whenever the call width's value is not -99. With no visible answers, only
                ' Overall Frame Width is processed, with False, and call width itself is not
                ' touched here.
                If TempDimensionCallWidth.Answers.VisibleAnswerCount > 0 Then
                    'Manually Enable visiable Call Dimensions not growsize
                    SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, False, TempDimensionCallWidth, True)
                    SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, TempDimensionCallWidth.Value <> -99, SourceWindowset.Dimensions("Overall Frame Width"), True)
                Else
                    'Manually Disable visiable Call Dimensions not growsize
                    SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, False, SourceWindowset.Dimensions("Overall Frame Width"), True)
                End If


                ' Height follows the same rule: Overall Frame Height depends on whether call
                ' height has visible answers and on its value compared with -99.
                If TempDimensionCallHeight.Answers.VisibleAnswerCount > 0 Then
                    'Manually Enable visiable Call Dimensions not growsize
                    SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, False, TempDimensionCallHeight, True)
                    SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, TempDimensionCallHeight.Value <> -99, SourceWindowset.Dimensions("Overall Frame Height"), True)
                Else
                    'Manually Disable visiable Call Dimensions not growsize
                    SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, False, SourceWindowset.Dimensions("Overall Frame Height"), True)
                End If

            End If

        End If


        ' Workflow dispatch: the vendor workflow gets its own pass along with the settings. Home
        ' and store each run the generic DimensionWF pass first and then their own pass, and
        ' store's pass also receives the settings. Any other workflow gets no workflow-specific
        ' filtering.
        Select Case TempDimensionWorkflowSettingsTS.CurrentWorkFlow

            Case DimensionWorkflowSettingsTS.WorkflowTypes.VendorDimensioning
                VendorWF_StandardWindowsetDimensionFiltering(SourceWindowset, TempDimensionWorkflowSettingsTS)


            Case DimensionWorkflowSettingsTS.WorkflowTypes.HomeDimensioning

                DimensionWF_StandardWindowsetDimensionFiltering(SourceWindowset)
                InHomeWF_StandardWindowsetDimensionFiltering(SourceWindowset)


            Case DimensionWorkflowSettingsTS.WorkflowTypes.StoreDimensioning

                DimensionWF_StandardWindowsetDimensionFiltering(SourceWindowset)
                InStoreWF_StandardWindowsetDimensionFiltering(SourceWindowset, TempDimensionWorkflowSettingsTS)
        End Select

        ' ADP
        If IsWindowsetADPSynced(SourceWindowset, ADPSyncLevels.Dimension) Then
            ' This is the same ADP step as for groups, running after the workflow pass. CType
            ' requires ADP to be an AAdvacnedDrawingParametric and throws InvalidCastException
            ' otherwise.
            CType(SourceWindowset.ADP, AAdvacnedDrawingParametric).FilterAssignedDimensions()
            SourceWindowset.KeepGrowVisible = False
        End If
        ' The general windowset pass, the split dimensions and the corner-unit filtering come
        ' last, in that order, after every rule above.
        WindowsetDimensionFiltering(SourceWindowset)


        'SplitDimensions
        SplitDimensionLogic(SourceWindowset)

        ' Corner-unit filtering is the final step, so nothing else in this method changes its
        ' result afterwards.
        FilterCornerUnitWindowsetDimensions(SourceWindowset)

    End Sub

End Class
