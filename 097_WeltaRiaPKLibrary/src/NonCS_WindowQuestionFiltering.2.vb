' Hooks that the host calls around configuration events: grille pattern standard settings, mull
' changes, window transforms, windowset filling, stacking and how attribute values are displayed.
' Each Overridable member is a point where a derived library can change that behaviour. The mull
' hooks share one order of steps: first a start-Y check, then MullFiltering, then a sync and
' recalculation of the mull's ADP. StackingBeforeCopyQuestions prepares the new windowset, copies
' grow size and dimensions from an adjacent windowset, recalculates the synced ADPs and always
' finishes with StackingCopyGrilles. The dimension attribute hooks read the alternate unit
' settings from ParadigmPlusAppConfig.
Imports WeltaRia.ParadigmPlusAppConfig
Imports ZALDETIA.Paradigm.DataStorageLibrary
Imports System
Imports WeltaRia.PkDropIn
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports ZALDETIA.DataAccessInterface.DatabaseInterface
Imports WeltaRia.Windows.ClassLibrary
Imports System.Security.Permissions
Imports ZALDETIA.DataAccessInterface

Imports WeltaRia.Windows.PkDropIn
Imports ZALDETIA.Paradigm3.DataStorage

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits VSAPKLibrary

#Region "Grillepattern 'Standard Settings' Helpers"

    ''' <summary>
    ''' Logs the standard settings that GetGrillePatternStandard returns, then copies four of them
    ''' onto the pattern as custom properties. Keys outside those four are logged but not stored.
    ''' For example, a NumberWide entry of 3 is logged as "NumberWide - 3" and stored under
    ''' "Standard Settings - Number Wide" with the value 3.
    ''' </summary>
    Public Overridable Sub BeforeGetGrillePatternStandardNum(ByVal SourceGP As AGrillePattern, ByVal GlassIndex As Integer)
        StatusLogging.WriteSimpleLogMessage("<BeforeGetGrillePatternStandardNum>")

        ' The dictionary is read twice below, once for the log and once for the property writes,
        ' so both passes see the same entries.
        Dim grillePatternStandardNums As Dictionary(Of GrillePatternStandardProperties, Object) = GetGrillePatternStandard(SourceGP, GlassIndex)
        Dim standardsMessage As New List(Of String)

        For Each gridStandard As KeyValuePair(Of GrillePatternStandardProperties, Object) In grillePatternStandardNums
            ' Each entry becomes one "Key - Value" line, using the enum name of the key and the
            ' ToString of the value.
            standardsMessage.Add(gridStandard.Key.ToString & " - " & gridStandard.Value.ToString)
        Next

        StatusLogging.WriteSimpleLogMessage("<BeforeGetGrillePatternStandardNum>  Standard Settings Retrieved",
                                              SharedLibrary.StatusReportingHelpers.GenerateFromGeneralStringList(standardsMessage))

        For Each gpsetting As KeyValuePair(Of GrillePatternStandardProperties, Object) In grillePatternStandardNums

            ' Each of the four handled keys maps to a fixed custom property name; changing one of
            ' these strings changes where the value is stored on the pattern.
            Select Case gpsetting.Key
                Case GrillePatternStandardProperties.NumberWide
                    SharedLibrary.SetCustomGrillePatternProperty(SourceGP, "Standard Settings - Number Wide", gpsetting.Value)
                Case GrillePatternStandardProperties.NumberHigh
                    SharedLibrary.SetCustomGrillePatternProperty(SourceGP, "Standard Settings - Number High", gpsetting.Value)
                Case GrillePatternStandardProperties.RadBarCount
                    SharedLibrary.SetCustomGrillePatternProperty(SourceGP, "Standard Settings - Radius Bar Count", gpsetting.Value)
                Case GrillePatternStandardProperties.SpokeBarCount
                    SharedLibrary.SetCustomGrillePatternProperty(SourceGP, "Standard Settings - Spoke Bar Count", gpsetting.Value)
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Returns DoNotCombine for every window and glass; derived classes override it to pick another
    ''' combine mode.
    ''' </summary>
    Public Overridable Function GetCombineGrilleQAType(sourceWindow As AWindow, sourceGlass As Glass) As NonCS_CommonConstants.CombineGrillePatternQAType
        Return NonCS_CommonConstants.CombineGrillePatternQAType.DoNotCombine
    End Function

    ''' <summary>
    ''' Only logs that it was entered; left as an override point.
    ''' </summary>
    Public Overridable Sub AfterGetGrillePatternStandardNum(ByVal SourceGP As AGrillePattern, ByVal GlassIndex As Integer)
        StatusLogging.WriteSimpleLogMessage("<AfterGetGrillePatternStandardNum>")
    End Sub

#End Region

#Region "Mull Filtering"

    ''' <summary>
    ''' Runs in the same order as BeforeChangeMullOption: a start-Y check, then mull filtering, then
    ''' an ADP resync that runs only when the mull value actually changed.
    ''' </summary>
    Public Overridable Sub BeforeChangeMullType(ByVal OldMull As Mull, ByVal NewMull As Mull, ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWindowSet As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeChangeMullType>  Mull Type Changed",
                                              SharedLibrary.StatusReportingHelpers.GenerateMullTypeChangeReport(OldMull, NewMull, SourceWindowSet))


        ' Only the StartYMop start-Y version is affected. The new mull's orientation is inverted,
        ' and start-Ys are forced to recalculate when the group already has any mull of that other
        ' orientation. For example, a new Vertical mull gives Horizontal, so one existing
        ' horizontal mull sets ForceCalculateStartYs.
        If SourceWindowGroup.CalculateStartYsVersion = CalculateStartYsVersions.StartYMop Then
            ' Horizontal is the default result, which covers vertical mulls; only a horizontal new
            ' mull switches it to Vertical.
            Dim oppositeOrientation As MullOrientations = MullOrientations.Horizontal
            If NewMull.MullOrientation = MullOrientations.Horizontal Then oppositeOrientation = MullOrientations.Vertical
            If SourceWindowGroup.mulls.FilterByOrientation(oppositeOrientation).Count <> 0 Then
                SourceWindowGroup.ForceCalculateStartYs = True
            End If
        End If

        MullFiltering(SourceWindowGroup, SourceWindowSet, NewMull)

        ' AndAlso skips the sync check when the value is the same. The ADP is synced only when the
        ' mull is synced at the Mull level, and it is recalculated only when it reports that it is
        ' valid to do so.
        If NewMull.Value <> OldMull.Value AndAlso SharedLibrary.IsMullADPSynced(NewMull, SharedLibrary.ADPSyncLevels.Mull) Then

            Dim newADP As AAdvacnedDrawingParametric = NewMull.ADP

            ' SyncFromAssigned must run before IsValidToRecalculate so that validity is judged on
            ' the newly assigned values.
            newADP.SyncFromAssigned()
            If newADP.IsValidToRecalculate Then
                newADP.Recalculate()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same steps as BeforeChangeMullType; only the log report differs.
    ''' </summary>
    Public Overridable Sub BeforeChangeMullOption(ByVal OldMull As Mull, ByVal NewMull As Mull, ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWindowSet As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeChangeMullOption>  Mull Option Changed",
                                              SharedLibrary.StatusReportingHelpers.GenerateMullOptionChangeReport(OldMull, NewMull, SourceWindowSet))


        If SourceWindowGroup.CalculateStartYsVersion = CalculateStartYsVersions.StartYMop Then
            Dim oppositeOrientation As MullOrientations = MullOrientations.Horizontal
            If NewMull.MullOrientation = MullOrientations.Horizontal Then oppositeOrientation = MullOrientations.Vertical
            If SourceWindowGroup.mulls.FilterByOrientation(oppositeOrientation).Count <> 0 Then
                SourceWindowGroup.ForceCalculateStartYs = True
            End If
        End If

        MullFiltering(SourceWindowGroup, SourceWindowSet, NewMull)

        If NewMull.Value <> OldMull.Value AndAlso SharedLibrary.IsMullADPSynced(NewMull, SharedLibrary.ADPSyncLevels.Mull) Then

            Dim newADP As AAdvacnedDrawingParametric = NewMull.ADP

            newADP.SyncFromAssigned()
            If newADP.IsValidToRecalculate Then
                newADP.Recalculate()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Differs from the type and option hooks in three ways: it checks the Dimensions sync level,
    ''' it resyncs whether or not the value changed, and it handles a mull whose size became zero.
    ''' </summary>
    Public Overridable Sub BeforeChangeMullWidth(ByVal OldMull As Mull, ByVal NewMull As Mull, ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWindowSet As AWindowset)
        ' This log uses the type-change report builder.
        StatusLogging.WriteSimpleLogMessage("<BeforeChangeMullWidth>  Mull Width Changed",
                                             SharedLibrary.StatusReportingHelpers.GenerateMullTypeChangeReport(OldMull, NewMull, SourceWindowSet))


        If SourceWindowGroup.CalculateStartYsVersion = CalculateStartYsVersions.StartYMop Then
            Dim oppositeOrientation As MullOrientations = MullOrientations.Horizontal
            If NewMull.MullOrientation = MullOrientations.Horizontal Then oppositeOrientation = MullOrientations.Vertical
            If SourceWindowGroup.mulls.FilterByOrientation(oppositeOrientation).Count <> 0 Then
                SourceWindowGroup.ForceCalculateStartYs = True
            End If
        End If

        MullFiltering(SourceWindowGroup, SourceWindowSet, NewMull)

        If SharedLibrary.IsMullADPSynced(NewMull, SharedLibrary.ADPSyncLevels.Dimensions) Then

            Dim newADP As AAdvacnedDrawingParametric = NewMull.ADP

            ' Unlike the type and option hooks, this one checks the ADP for Nothing before using
            ' it.
            If newADP IsNot Nothing Then
                newADP.SyncFromAssigned()
                If newADP.IsValidToRecalculate Then
                    newADP.Recalculate()

                ElseIf (NewMull.Width = 0 AndAlso NewMull.MullOrientation = MullOrientations.Vertical) OrElse _
                    (NewMull.Height = 0 AndAlso NewMull.MullOrientation = MullOrientations.Horizontal) Then
                    newADP.Components.Clear()
                    newADP.Recalculate()

                End If

            End If

        End If

        ' With the look workflow on, a change of mull value marks the windowset's look as needing
        ' revalidation. A width change that keeps the same value leaves the look alone.
        If PkLook.LookWorkflowEnabled(SourceWindowSet) Then
            Dim Look = SourceWindowSet.Look

            If Look IsNot Nothing AndAlso Not NewMull.Value = OldMull.Value Then
                Look.LookAction = LookStatusFlag.LookReValidationNeeded
            End If
        End If

    End Sub

#End Region

#Region " Transform "


    ''' <summary>
    ''' Only logs. NewTemplates is ByRef, so an override can replace the templates the transform
    ''' will use.
    ''' </summary>
    Public Overridable Sub BeforeWindowTransform(ByVal window As AWindow, ByRef NewTemplates As WindowTemplateCombo, ByVal OldTemplates As WindowTemplateCombo)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowTransform>  Validating questions before transform",
                                             SharedLibrary.StatusReportingHelpers.GenerateWindowTransformReport(window, NewTemplates, OldTemplates))
    End Sub

    ''' <summary>
    ''' Copies the sash split from a sibling window when the product type changes, carries base
    ''' product and series changes down to sub-units, and then revalidates the window's dimensions
    ''' and questions, in that order.
    ''' </summary>
    Public Overridable Sub AfterWindowTransform(ByVal window As AWindow, ByVal NewTemplates As WindowTemplateCombo, ByVal OldTemplates As WindowTemplateCombo)
        StatusLogging.WriteSimpleLogMessage("<AfterWindowTransform>  Validating questions after transform",
                                             SharedLibrary.StatusReportingHelpers.GenerateWindowTransformReport(window, NewTemplates, OldTemplates))

        ' Applies only to windows with no sub-unit type, and only when the product type really
        ' changed. And evaluates both sides.
        If window.SubUnitType = SubUnitTypes.NotSpecified And NewTemplates.ProductType <> OldTemplates.ProductType Then
            Dim slitDimension = window.Dimensions("Sash Split")
            ' The copy runs only when this window has a "Sash Split" dimension that is still
            ' unanswered, so an answer already given is never overwritten.
            If slitDimension IsNot Nothing AndAlso slitDimension.CurrentAnswer Is Nothing Then
                ' The first other window in the windowset that has an answered "Sash Split" is the
                ' source; the loop stops after that window.
                For Each otherWindow As AWindow In window.ParentWindowset.Windows
                    If otherWindow IsNot window Then
                        Dim otherSplitDim = otherWindow.Dimensions("Sash Split")
                        If otherSplitDim IsNot Nothing AndAlso otherSplitDim.CurrentAnswer IsNot Nothing Then
                            ' The answer is matched by backend name in this window's own answer
                            ' list and is recorded as answered by System.
                            slitDimension.SetCurrentAnswerAndAnsweredBy(slitDimension.Answers(otherSplitDim.CurrentAnswer.BackendName), AnsweredBy.System)
                            ' A non-negative sibling value ends the search after the answer is
                            ' copied. A negative value also copies the "Custom Sash Split" value,
                            ' together with the sibling's AnsweredBy.
                            If otherSplitDim.Value >= 0 Then
                                Exit For
                            End If
                            slitDimension = window.Dimensions("Custom Sash Split")
                            otherSplitDim = otherWindow.Dimensions("Custom Sash Split")
                            ' Both lookups are checked because either window may lack the custom
                            ' dimension; And evaluates both checks.
                            If slitDimension IsNot Nothing And otherSplitDim IsNot Nothing Then
                                slitDimension.SetValueAndAnsweredBy(otherSplitDim.Value, otherSplitDim.AnsweredBy)
                            End If
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        ' A non-zero sub-unit count converts to True, so windows without sub-units skip this
        ' block.
        If window.SubUnits.Count Then
            ' A change to either the base product type or the product type counts as a base
            ' product change, and both are pushed to each child together.
            Dim baseProductChange As Boolean = OldTemplates.BaseProductType <> NewTemplates.BaseProductType Or _
                OldTemplates.ProductType <> NewTemplates.ProductType
            Dim seriesChange As Boolean = OldTemplates.SeriesID <> NewTemplates.SeriesID

            If baseProductChange Or seriesChange Then
                For Each child As AWindow In window.SubUnits
                    Dim childTemplates As WindowTemplateCombo = child.CurrentTemplates
                    If baseProductChange Then
                        ' The child's current templates are the starting point. The series is
                        ' applied on top of the product change, so a change to both builds two
                        ' combos in turn.
                        childTemplates = New WindowTemplateCombo(childTemplates, NewTemplates.BaseProductType, NewTemplates.ProductType)
                    End If
                    If seriesChange Then
                        childTemplates = New WindowTemplateCombo(childTemplates, NewTemplates.SeriesID)
                    End If
                    ' Each child is transformed with its adjusted templates before the parent's
                    ' dimensions and questions are validated below.
                    child.Transform(childTemplates)
                Next
            End If
        End If

        ' Dimensions are validated before questions.
        SharedLibrary.QnAHelpers.ValidateAllDimensions(window)
        SharedLibrary.QnAHelpers.ValidateAllQuestions(window)


    End Sub

#End Region
    ''' <summary>
    ''' Validates the dimensions and questions for each window in the window set  
    ''' </summary>
    ''' <param name="SourceWindowset">The Window Set to be validated</param>
    Public Overridable Sub AfterWindowsetFillWindows(ByVal SourceWindowset As AWindowset)

        'Filter and validate the whole windowset, dimensions and questions
        'first.  Then do the same for all windows in the windowset
        WindowsetFilterValidateLoop(SourceWindowset)

        Dim sourceWindow As AWindow
        For Each sourceWindow In SourceWindowset.Windows
            WindowFilterValidateLoop(sourceWindow)
        Next
    End Sub

#Region " Stacking "

    ''' <summary>
    ''' Exits at once; derived libraries override it to add a stacking script.
    ''' </summary>
    Public Overridable Sub StackingScript(ByVal SourceCommon As MIREVELCommon)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets up the new windowset before question copying: it turns off stacking sync for venting,
    ''' suspends managed sizing, copies dimensions or grow size based on stacking type, recalculates
    ''' the synced ADPs and refilters, and then always copies grilles.
    ''' </summary>
    Public Overridable Sub StackingBeforeCopyQuestions(ByVal Params As StackingBeforeCopyQuestionsParameters)
        ' Prepare variables for copy operations.
        Dim PreviousSelectedWindow As AWindow = Nothing
        Dim ThisSelectedWindow As AWindow = Nothing

        'NOTE: this is the don't-stack situation only for custom, change operation/Venting to no
        For Each ThisSelectedWindow In Params.NewWindowSet.Windows
            ' Every window in the new set that has "Operation / Venting" gets SyncWhenStacking set
            ' to False, so that answer is not synced during stacking.
            Dim quest As Question = ThisSelectedWindow.QuestionGroups.FindQuestion("Operation / Venting")
            If quest IsNot Nothing Then
                quest.SyncWhenStacking = False
            End If
        Next

        'Refer to ManagedSizingGroupUnstacked for reverting
        If SharedLibrary.IsWindowGroupADPSynced(Params.WindowGroup, SharedLibrary.ADPSyncLevels.Dimensions) Then
            ' The ADP is first cast to the general parametric type to read its manager type, and
            ' only then cast to the group manager type.
            If CType(Params.WindowGroup.ADP, AAdvacnedDrawingParametric).ADPManagerType = ADPManagerTypes.ADPGROUP_MANAGED_SIZING Then
                Dim adpMs As AADPGroupManager = CType(Params.WindowGroup.ADP, AADPGroupManager)
                ' Managed sizing is turned off and recalculated, and the group is flagged with a
                ' custom property only when sizing was on. This keeps the flag limited to groups
                ' that actually had sizing switched off here.
                If adpMs.ManageSizing Then
                    adpMs.ManageSizing = False
                    adpMs.Recalculate

                    SharedLibrary.SetCustomProperty(Params.WindowGroup, "ManagedSizingGroupStacked", True)
                End If

            End If
        End If

        If SharedLibrary.IsWindowsetADPSynced(Params.NewWindowSet, SharedLibrary.ADPSyncLevels.Dimensions) Then
            ' Windowsets more than one wide with any stacking type other than TrimMulls take
            ' this branch. The StackingTypes.NotSet branch below therefore only sees windowsets
            ' that are one wide.
            If Params.NewWindowSet.NumberWide > 1 And Params.NewWindowSet.StackingType <> StackingTypes.TrimMulls Then 'If it is an L shape {V} or T Shape {H}

                'get appropriate upper or lower windowset to copy from
                Dim setToCopyFrom As AWindowset = Nothing
                ' The lower windowset is preferred. The upper one is used only when the lower is
                ' missing or has a different NumberWide. When neither matches, nothing is copied.
                If Params.LowerWindowset IsNot Nothing AndAlso Params.LowerWindowset.NumberWide = Params.NewWindowSet.NumberWide Then
                    setToCopyFrom = Params.LowerWindowset
                ElseIf Params.UpperWindowset IsNot Nothing AndAlso Params.UpperWindowset.NumberWide = Params.NewWindowSet.NumberWide Then
                    setToCopyFrom = Params.UpperWindowset
                End If

                If setToCopyFrom IsNot Nothing Then

                    'copy grow size to new windowset
                    If Params.NewWindowSet.GrowSize <> setToCopyFrom.GrowSize Then
                        Params.NewWindowSet.GrowSize = setToCopyFrom.GrowSize
                    End If

                    Dim dimensionHasChanged As Boolean
                    ' Windows are paired by position: window n of the new set takes its values
                    ' from window n of the source set.
                    For winIdx As Integer = 0 To Params.NewWindowSet.Windows.Count - 1

                        dimensionHasChanged = False

                        'get source and target windows
                        PreviousSelectedWindow = setToCopyFrom.Windows.Item(winIdx)
                        ThisSelectedWindow = Params.NewWindowSet.Windows.Item(winIdx)

                        'copy dimension for hold width to that of previously selected window
                        dimensionHasChanged = CopyDimensionNoTrack(PreviousSelectedWindow, ThisSelectedWindow, "Hold Width") Or dimensionHasChanged

                        'copy dimension for frame width to that of previously selected window
                        dimensionHasChanged = CopyDimensionNoTrack(PreviousSelectedWindow, ThisSelectedWindow, "Frame Width") Or dimensionHasChanged

                    Next
                End If

            ElseIf Params.NewWindowSet.StackingType = StackingTypes.TrimMulls Then ' If it is tall A or H frame and a trim mulls option is 'Standard' or 'True' (based off of the trim mulls option during windows creation)

                ' For trim-mull stacking, each window in a windowset more than one wide has its
                ' "Hold Width" set to "Yes - Fixed" by System. The write is skipped when that
                ' answer does not exist or is already current.
                If Params.NewWindowSet.NumberWide > 1 Then
                    For Each ThisSelectedWindow In Params.NewWindowSet.Windows


                        ' Find the 'Hold Width' dimension for the window
                        Dim myDim As Dimension = ThisSelectedWindow.Dimensions("Hold Width")

                        ' If the Hold Width dimension is available - 
                        If Not myDim Is Nothing Then

                            ' Find the 'Yes - Fixed' answer for the Hold Width dimension
                            Dim myAnswer As Answer = myDim.Answers("Yes - Fixed")

                            ' If the answer is available and it is not the dimension's current answer - 
                            If (Not myAnswer Is Nothing) AndAlso (Not myAnswer Is myDim.CurrentAnswer) Then

                                ' Set the answer for the dimension to 'Yes - Fixed'
                                myDim.SetCurrentAnswerAndAnsweredBy(myAnswer, AnsweredBy.System)

                            End If


                        End If ' End If Not myDim Is Nothing Then

                    Next
                End If ' End If Params.NewWindowSet.NumberWide > 1 Then

            ElseIf Params.NewWindowSet.StackingType = StackingTypes.NotSet Then 'single window stacking

                ' One-wide windowsets copy only the grow size, and only from the lower windowset;
                ' an upper windowset is ignored here.
                If Params.LowerWindowset IsNot Nothing AndAlso _
                 Params.LowerWindowset.GrowSize <> Params.NewWindowSet.GrowSize Then

                    'copy grow size to new windowset
                    Params.NewWindowSet.GrowSize = Params.LowerWindowset.GrowSize
                End If
            End If

            'validate ADP-Synced dimensions
            'ADP-Synced Question Filtering does not call SyncFromAssigned()
            Dim ConsolidatedAdps As List(Of AAdvacnedDrawingParametric) = TryCast(LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "SyncAllADPsForWindowset", New Object() {Params.NewWindowSet, False}), List(Of AAdvacnedDrawingParametric))

            ' The loop walks backwards so that RemoveAt does not shift the indexes it has not yet
            ' visited.
            For iAdp As Integer = ConsolidatedAdps.Count - 1 To 0 Step -1
                If ConsolidatedAdps(iAdp).IsValidToRecalculate = False Then
                    ConsolidatedAdps.RemoveAt(iAdp)
                End If
            Next

            ' Only ADPs that are valid to recalculate are left, and these are recalculated
            ' bottom-up as a single batch.
            AAdvacnedDrawingParametric.RecalculateBottomUp(ConsolidatedAdps)

            'Must add extra filtering for Min/Max dependencies after stacking/unstacking.  The OnChange filtering is only triggered by the user, not programmatically.  Therefore
            'Must Call StandardConfigurationDimensionFiltering 
            StandardConfigurationDimensionFiltering(Params.WindowGroup)


        End If

        ' Runs whether or not the windowset is ADP-synced.
        StackingCopyGrilles(Params)

    End Sub

    ''' <summary>
    ''' Applies the grille of a window in an adjacent windowset to all windows in the new windowset.
    ''' </summary>
    ''' <param name="Params">Windowset and Windowset Group Instance</param>
    Protected Overridable Sub StackingCopyGrilles(ByVal Params As StackingBeforeCopyQuestionsParameters)
        ' Set to True once any target window has a grille app with the source's GAI; this decides
        ' whether grilles are applied at the end.
        Dim rtn As Boolean = False

        Dim SourceWindow As AWindow = Nothing
        ' The source window is the first window of the lower windowset, then of the upper one,
        ' then of the first selected mulling site's windowset. A non-zero count converts to True.
        If Params.LowerWindowset IsNot Nothing AndAlso Params.LowerWindowset.Windows.Count Then
            SourceWindow = Params.LowerWindowset.Windows.Item(0)
        ElseIf Params.UpperWindowset IsNot Nothing AndAlso Params.UpperWindowset.Windows.Count Then
            SourceWindow = Params.UpperWindowset.Windows.Item(0)
        ElseIf Params.SelectedMullingSites.Count AndAlso Params.SelectedMullingSites.Item(0).WindowSet.Windows.Count Then
            SourceWindow = Params.SelectedMullingSites.Item(0).WindowSet.Windows.Item(0)
        End If

        Dim targetWindow As AWindow = Nothing

        If SourceWindow IsNot Nothing Then
            ' A source with no grille app, or one whose display name is "None", copies nothing.
            If SourceWindow.Grilleapp IsNot Nothing AndAlso Not SourceWindow.Grilleapp.DisplayName = "None" Then
                Dim GAI As Integer = SourceWindow.Grilleapp.GAI
                Dim GPI As Integer

                For Each targetWindow In Params.NewWindowSet.Windows
                    ' The grille app is matched by GAI. Target windows without that GAI are
                    ' skipped.
                    Dim GAT As AGrilleApp = targetWindow.AllGrilleApps.FindByGAI(GAI)

                    If GAT IsNot Nothing Then

                        rtn = True

                        'transfer grille app assignment to target window
                        targetWindow.GrilleEngine.ApplyGrilleAppToWindow(targetWindow, GAT)
                        ' The grille app is applied and initialized before its answers are copied,
                        ' so the copied answers land on the initialized questions.
                        targetWindow.Grilleapp.Initialize()

                        'transfer grille app question answers to target window
                        Dim targetQuestion As Question
                        ' Questions are matched by backend name. Discrete answers are copied only
                        ' when the target has an answer with the same backend name. Float and
                        ' string values are copied directly, and other question types are left as
                        ' they are. All writes are recorded as answered by System.
                        For Each sourceQuestion As Question In SourceWindow.Grilleapp.Questions
                            targetQuestion = targetWindow.Grilleapp.Questions.Item(sourceQuestion.BackendName)

                            If targetQuestion IsNot Nothing Then
                                If sourceQuestion.QuestionType = QuestionTypes.DiscreteAnswer Or sourceQuestion.QuestionType = QuestionTypes.DiscreteAnswerList Then
                                    If sourceQuestion.CurrentAnswer IsNot Nothing Then
                                        If targetQuestion.Answers.Item(sourceQuestion.CurrentAnswer.BackendName) IsNot Nothing Then
                                            targetQuestion.SetCurrentAnswerAndAnsweredBy(targetQuestion.Answers.Item(sourceQuestion.CurrentAnswer.BackendName), AnsweredBy.System)
                                        End If
                                    End If
                                ElseIf sourceQuestion.QuestionType = QuestionTypes.FloatAnswer Then
                                    targetQuestion.SetCurrentFloatValueAndAnsweredBy(sourceQuestion.CurrentFloatValue, AnsweredBy.System)
                                ElseIf sourceQuestion.QuestionType = QuestionTypes.StringAnswer Then
                                    targetQuestion.SetCurrentStringValueAndAnsweredBy(sourceQuestion.CurrentStringValue, AnsweredBy.System)
                                End If
                            End If
                        Next

                        'transfer grille pattern assignment to target window, if the target window grill app has more than one
                        'grille pattern, they will all be visible, so check to see they aren't before autoassigning anything

                        If SourceWindow.Grillepattern IsNot Nothing Then
                            GPI = SourceWindow.Grillepattern.GPI

                            ' The pattern is copied only when the source window has more than one
                            ' grille pattern.
                            If SourceWindow.AllGrillePatterns.Count > 1 Then
                                Dim onlyChoice As Boolean = True
                                ' The scan stops at the source's current pattern. onlyChoice
                                ' becomes False when a visible pattern with a non-zero GPI appears
                                ' before it in the list.
                                For Each gp As AGrillePattern In SourceWindow.AllGrillePatterns
                                    If gp.GPI <> GPI Then
                                        If gp.Visible And Not gp.GPI = 0 Then onlyChoice = False
                                    Else
                                        Exit For
                                    End If
                                Next

                                ' The pattern is applied only when the target has a pattern with
                                ' the same GPI, and it is initialized right after it is applied.
                                If Not onlyChoice Then
                                    If targetWindow.AllGrillePatterns.FindByGPI(GPI) IsNot Nothing Then
                                        targetWindow.GrilleEngine.ApplyGrillePatternToWindow(targetWindow, targetWindow.AllGrillePatterns.FindByGPI(SourceWindow.Grillepattern.GPI))
                                        targetWindow.Grillepattern.Initialize()
                                    End If
                                End If 

                            End If

                        End If
                    End If
                Next

                ' targetWindow still holds the last window of the new set after the loop, so its
                ' GrilleEngine applies the grilles once for the whole batch.
                If rtn Then
                    targetWindow.GrilleEngine.ApplyGrilles()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies one named dimension between windows and returns True only when the target changed. It
    ''' returns False when either dimension is missing, when the question types differ, or when the
    ''' type is neither float nor discrete.
    ''' </summary>
    Private Function CopyDimensionNoTrack(ByVal CopyFrom As AWindow, ByVal CopyTo As AWindow, ByVal DimensionName As String) As Boolean
        Dim rtn As Boolean = False

        'load source and target dimensions
        Dim sourceDimension As Dimension = CopyFrom.Dimensions(DimensionName)
        Dim targetDimension As Dimension = CopyTo.Dimensions(DimensionName)

        If sourceDimension IsNot Nothing AndAlso targetDimension IsNot Nothing AndAlso sourceDimension.QuestionType = targetDimension.QuestionType Then
            Select Case targetDimension.QuestionType
                Case QuestionTypes.FloatAnswer
                    ' Float values are copied along with the source's AnsweredBy.
                    If Not targetDimension.Value = sourceDimension.Value Then
                        targetDimension.SetValueAndAnsweredBy(sourceDimension.Value, sourceDimension.AnsweredBy)
                        rtn = True
                    End If
                Case QuestionTypes.DiscreteAnswer
                    ' An unanswered source clears a target that has an answer, and the clear is
                    ' recorded as System.
                    If sourceDimension.CurrentAnswer Is Nothing Then
                        If targetDimension.CurrentAnswer IsNot Nothing Then
                            targetDimension.SetCurrentAnswerAndAnsweredBy(Nothing, AnsweredBy.System)
                            rtn = True
                        End If
                    Else
                        ' The answer is matched by backend name in the target's own list and keeps
                        ' the target's existing AnsweredBy.
                        Dim newAnswer As Answer = targetDimension.Answers(sourceDimension.CurrentAnswer.BackendName)
                        If newAnswer IsNot targetDimension.CurrentAnswer Then
                            targetDimension.SetCurrentAnswerAndAnsweredBy(newAnswer, targetDimension.AnsweredBy)
                            rtn = True
                        End If
                    End If
            End Select

        End If

        Return rtn
    End Function

#End Region

#Region "15.4 Changes"
    ''' <summary>
    ''' Empty override point.
    ''' </summary>
    Public Overridable Sub AllowEditToApplyGlobally(ByVal param As AllowEditToApplyGloballyParam)
    End Sub
#End Region

#Region "Attributes"

    ''' <summary>
    ''' When the dimension shows an alternate unit and its value is greater than zero, the
    ''' alternate-unit text is appended after "   -   ". It is built from the app config's unit,
    ''' fractional flag and tolerance. Zero or negative values return the current text unchanged.
    ''' And evaluates both conditions.
    ''' </summary>
    Public Overridable Function GetWindowDimensionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindow As AWindow, ByVal SourceDimension As Dimension) As String
        If SourceDimension.ShowAlternateUOM And SourceDimension.Value > 0 Then
            Return CurrentValue & "   -   " & GetDimensionAlternateUOMValue(SourceDimension, DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).AlternateUOM,
                                              DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ShowAlternateUOMAsFractional,
                                              DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).AlternateUOMFractionalTolerance)
        Else
            Return CurrentValue
        End If
    End Function

    ''' <summary>
    ''' Passes the current value through unchanged.
    ''' </summary>
    Public Overridable Function GetWindowQuestionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindow As AWindow, ByVal SourceQuestion As Question) As String
        Return CurrentValue
    End Function

    ''' <summary>
    ''' Uses the same alternate-unit rule as the window dimension hook, applied to windowset
    ''' dimensions.
    ''' </summary>
    Public Overridable Function GetWindowsetDimensionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindowset As AWindowset, ByVal SourceDimension As Dimension) As String
        If SourceDimension.ShowAlternateUOM And SourceDimension.Value > 0 Then
            Return CurrentValue & "   -   " & GetDimensionAlternateUOMValue(SourceDimension, DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).AlternateUOM,
                                          DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ShowAlternateUOMAsFractional,
                                          DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).AlternateUOMFractionalTolerance)
        Else
            Return CurrentValue
        End If
    End Function

    ''' <summary>
    ''' Uses the same alternate-unit rule for a dimension shared by several windows.
    ''' </summary>
    Public Overridable Function GetWindowCommonDimensionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindows As WindowList, ByVal SourceDimension As Dimension) As String
        If SourceDimension.ShowAlternateUOM And SourceDimension.Value > 0 Then
            Return CurrentValue & "   -   " & GetDimensionAlternateUOMValue(SourceDimension, DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).AlternateUOM,
                                          DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ShowAlternateUOMAsFractional,
                                          DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).AlternateUOMFractionalTolerance)
        Else
            Return CurrentValue
        End If
    End Function

    Public Overridable Function GetWindowCommonQuestionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindows As WindowList, ByVal SourceQuestion As Question) As String
        Return CurrentValue
    End Function

    Public Overridable Function GetWrappingQuestionAttributeValue(ByVal CurrentValue As String, ByVal MulledGroupIndex As Integer, ByVal SourceQuestion As Question) As String
        Return CurrentValue
    End Function

    Public Overridable Function GetMullQuestionAttributeValue(ByVal CurrentValue As String, ByVal SourceMull As Mull, ByVal SourceQuestion As ExtensibleMullQuestion) As String
        Return CurrentValue
    End Function

    ''' <summary>
    ''' Uses the same alternate-unit rule for window group dimensions.
    ''' </summary>
    Public Overridable Function GetWindowGroupDimensionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindowGroup As AWindowGroup, ByVal SourceDimension As Dimension) As String
        If SourceDimension.ShowAlternateUOM And SourceDimension.Value > 0 Then
            Return CurrentValue & "   -   " & GetDimensionAlternateUOMValue(SourceDimension, DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).AlternateUOM,
                                                DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ShowAlternateUOMAsFractional,
                                                DirectCast(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).AlternateUOMFractionalTolerance)
        Else
            Return CurrentValue
        End If
    End Function

    Public Overridable Function GetMullValueAttributeValue(ByVal CurrentValue As String, ByVal SourceMull As Mull) As String
        Return CurrentValue
    End Function

    ''' <summary>
    ''' Returns an empty array rather than Nothing, so callers can iterate it without a null check;
    ''' the other additional-attribute hooks below do the same.
    ''' </summary>
    Public Overridable Function GetWindowDimensionAdditionalAttributes(ByVal SourceWindow As AWindow, ByVal SourceDimension As Dimension) As AdditionalAttribute()
        Return New AdditionalAttribute() {}
    End Function

    Public Overridable Function GetWindowQuestionAdditionalAttributes(ByVal SourceWindow As AWindow, ByVal SourceQuestion As Question) As AdditionalAttribute()
        Return New AdditionalAttribute() {}
    End Function

    Public Overridable Function GetWindowsetDimensionAdditionalAttributes(ByVal SourceWindowset As AWindowset, ByVal SourceDimension As Dimension) As AdditionalAttribute()
        Return New AdditionalAttribute() {}
    End Function

    Public Overridable Function GetWindowCommonDimensionAdditionalAttributes(ByVal SourceWindows As WindowList, ByVal SourceDimension As Dimension) As AdditionalAttribute()
        Return New AdditionalAttribute() {}
    End Function

    Public Overridable Function GetWindowCommonQuestionAdditionalAttributes(ByVal SourceWindows As WindowList, ByVal SourceQuestion As Question) As AdditionalAttribute()
        Return New AdditionalAttribute() {}
    End Function

    Public Overridable Function GetWrappingQuestionAdditionalAttributes(ByVal MulledGroupIndex As Integer, ByVal SourceQuestion As Question) As AdditionalAttribute()
        Return New AdditionalAttribute() {}
    End Function
#End Region


End Class
