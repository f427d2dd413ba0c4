' Drives the question filtering, setting and validation cycle for windows, windowsets and
' wrappings, and applies door-model presets to window questions. WindowFilterValidateLoop repeats
' a fixed sequence on each pass: combination-operation syncing, transforms, sub-unit layout,
' recursive filtering, setting and validation. It stops once no pass reports a change or eight
' passes have run, then logs an abort entry if needed, updates stile-rail parametrics and calls an
' after-hook. Most public overridable members are empty hooks that return neutral values, so a
' derived library supplies the real rules while these loops fix the calling order. Door-model
' support builds a DoorModelUnitSetup from the window's model question and caches the loaded model
' in the window's property bag. It then expands the model's presets per segment so the processing
' methods can apply them.
Partial Public Class NonCS_WindowQuestionFiltering
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Default hook for extra mull question attributes. It returns a zero-length array (upper bound
    ''' -1), so callers can loop over the result without a null check.
    ''' </summary>
    Public Overridable Function GetMullQuestionAdditionalAttributes(ByVal SourceMull As WeltaRia.Mull, _
                                                                    ByVal SourceQuestion As WeltaRia.ExtensibleMullQuestion) As WeltaRia.AdditionalAttribute()
        Return New WeltaRia.AdditionalAttribute(-1) {}
    End Function
    ''' <summary>
    ''' Same empty-array default as the mull question hook, for a dimension within a window group.
    ''' </summary>
    Public Overridable Function GetWindowGroupDimensionAdditionalAttributes(ByVal SourceWindowGroup As WeltaRia.AWindowGroup, _
                                                                            ByVal SourceDimension As WeltaRia.Dimension) _
                                                                            As WeltaRia.AdditionalAttribute()
        Return New WeltaRia.AdditionalAttribute(-1) {}
    End Function
    ''' <summary>
    ''' Same empty-array default, for attributes of a mull's value.
    ''' </summary>
    Public Overridable Function GetMullValueAdditionalAttributes(ByVal SourceMull As WeltaRia.Mull) As WeltaRia.AdditionalAttribute()
        Return New WeltaRia.AdditionalAttribute(-1) {}
    End Function
    ''' <summary>
    ''' Returns False unless overridden. An override decides from the parameters whether to report
    ''' True to its caller.
    ''' </summary>
    Public Overridable Function BeforeRunCustomLogicForAnswerSelection(ByVal parameters As WeltaRia.BeforeRunCustomLogicForAnswerSelectionParameters) As Boolean

        Return False

    End Function

    ''' <summary>
    ''' Mirror of the before-selection hook: False unless an override returns otherwise.
    ''' </summary>
    Public Overridable Function AfterRunCustomLogicForAnswerSelection(ByVal parameters As WeltaRia.AfterRunCustomLogicForAnswerSelectionParameters) As Boolean

        Return False

    End Function

    Protected Overridable Function GetDimensionAlternateUOMValue(ByVal SourceDimension As WeltaRia.Dimension, _
                                                                 ByVal AlternateUOMType As String, _
                                                                 ByVal UseFractional As Boolean, _
                                                                 ByVal FractionalTolerance As Single) _
                                                                 As String
        'This method takes a Dimension, gets the alternate UOM value, and converts it to the desired
        'UOM type (AlternateUOMType).  If UseFractional is True then it uses a FractionalTolerance 
        'value to convert the dimension value to a fraction, and it returns the fractional value 
        'and the UOM string.
        'AlternateUOMType constant strings can be MILLIMETERS, CENTIMETERS, METERS, INCHES, YARDS,
        '                                         FEET, FEETANDINCHES
        Dim DimensionValue As Single
        ' The stored value is in the unit named by DataAccess.UserMeasurementType. Each branch
        ' below picks the factor from that unit to the requested one.
        DimensionValue = SourceDimension.Value

        ' Starts as the raw value, so a measurement type matching no branch leaves the value
        ' unconverted.
        Dim TheAlternateUOMValue As Single = DimensionValue
        ' Stays empty when AlternateUOMType matches no case, so the result is then the value
        ' followed by a single space.
        Dim TheAlternateUOMString As String = String.Empty

        'this finds the (abbreviated) alternate UOM string and converts to the requested units
        Select Case UCase(AlternateUOMType)
            ' Matching is case-insensitive because of UCase. Example: Decimal_Feet with a value of
            ' 2 gives 2 * 304.8 = 609.6, returned as "609.6 mm" when UseFractional is False.
            Case "MILLIMETERS"
                TheAlternateUOMString = "mm"
                Select Case DataAccess.UserMeasurementType
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet_Inches, _
                         CommonLibrary.ManufacturerMeasurementTypes.Fractional_Feet_Inches
                        TheAlternateUOMValue = DimensionValue * 25.4!
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet
                        TheAlternateUOMValue = DimensionValue * 304.8!
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_CentiMeters
                        TheAlternateUOMValue = DimensionValue * 10!
                End Select
            Case "CENTIMETERS"
                TheAlternateUOMString = "cm"
                Select Case DataAccess.UserMeasurementType
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet_Inches, _
                         CommonLibrary.ManufacturerMeasurementTypes.Fractional_Feet_Inches
                        TheAlternateUOMValue = DimensionValue * 2.54!
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet
                        TheAlternateUOMValue = DimensionValue * 30.48!
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_CentiMeters
                        TheAlternateUOMValue = DimensionValue
                End Select
            Case "METERS"
                TheAlternateUOMString = "m"
                Select Case DataAccess.UserMeasurementType
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet_Inches, _
                         CommonLibrary.ManufacturerMeasurementTypes.Fractional_Feet_Inches
                        TheAlternateUOMValue = DimensionValue * 0.0254!
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet
                        TheAlternateUOMValue = DimensionValue * 0.3048!
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_CentiMeters
                        TheAlternateUOMValue = DimensionValue * 0.01!
                End Select
            ' Example: Decimal_CentiMeters with 100 gives 100 * 0.3937008 = 39.37008, returned as
            ' "39.37008 in" without fractions.
            Case "INCHES"
                TheAlternateUOMString = "in"
                Select Case DataAccess.UserMeasurementType
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet_Inches, _
                         CommonLibrary.ManufacturerMeasurementTypes.Fractional_Feet_Inches
                        TheAlternateUOMValue = DimensionValue
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet
                        TheAlternateUOMValue = DimensionValue * 12!
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_CentiMeters
                        TheAlternateUOMValue = DimensionValue * 0.3937008!
                End Select
            Case "FEET"
                TheAlternateUOMString = "ft"
                Select Case DataAccess.UserMeasurementType
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet_Inches, _
                         CommonLibrary.ManufacturerMeasurementTypes.Fractional_Feet_Inches
                        TheAlternateUOMValue = DimensionValue * 0.08333333!
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet
                        TheAlternateUOMValue = DimensionValue
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_CentiMeters
                        TheAlternateUOMValue = DimensionValue * 0.0328084!
                End Select
            ' Returns at once with GeneralMath's feet-inches-fraction text, so UseFractional and
            ' the abbreviation are not applied here. The value is first brought to inches: feet
            ' times 12, centimetres times 0.3937008. A measurement type matching none of these
            ' falls through to the common return with an empty abbreviation.
            Case "FEETANDINCHES"
                Select Case DataAccess.UserMeasurementType
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet_Inches, _
                         CommonLibrary.ManufacturerMeasurementTypes.Fractional_Feet_Inches
                        Return CommonLibrary.GeneralMath.GetFeetInchesAndFraction(DimensionValue, FractionalTolerance)
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet
                        Return CommonLibrary.GeneralMath.GetFeetInchesAndFraction(DimensionValue * 12!, FractionalTolerance)
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_CentiMeters
                        Return CommonLibrary.GeneralMath.GetFeetInchesAndFraction(DimensionValue * 0.3937008!, FractionalTolerance)
                End Select
            Case "YARDS"
                TheAlternateUOMString = "yd"
                Select Case DataAccess.UserMeasurementType
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet_Inches, _
                         CommonLibrary.ManufacturerMeasurementTypes.Fractional_Feet_Inches
                        TheAlternateUOMValue = DimensionValue * 0.02777778!
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_Feet
                        TheAlternateUOMValue = DimensionValue * 0.3333333!
                    Case CommonLibrary.ManufacturerMeasurementTypes.Decimal_CentiMeters
                        TheAlternateUOMValue = DimensionValue * 0.01093613!
                End Select
        End Select

        ' With UseFractional set, the value goes to ConvertDecimalToFraction with
        ' FractionalTolerance. NaN is excluded first and returned as its plain text, with no unit.
        If UseFractional Then
            If Single.IsNaN(TheAlternateUOMValue) = False Then
                Return ((ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(TheAlternateUOMValue, FractionalTolerance)) & " " & TheAlternateUOMString)
            Else
                Return TheAlternateUOMValue.ToString
            End If

        Else
            ' Single.ToString() follows the current culture, so the decimal separator depends on
            ' the user's locale.
            Return (TheAlternateUOMValue.ToString() & " " & TheAlternateUOMString)
        End If
    End Function
    ''' <summary>
    ''' Returns nothing, so an override can only act by changing the list it receives; the base
    ''' leaves it unchanged.
    ''' </summary>
    Public Overridable Sub FilterQADifferencesList(ByVal allQADifferences As WeltaRia.QADifferencesList)

    End Sub

    ''' <summary>
    ''' Runs the full filter-set-validate cycle for one window and its sub-units. A pass can change
    ''' answers that alter visibility, so passes repeat until setting, validation and the custom
    ''' hook all report no change. The cap of eight passes stops rules that keep flipping each
    ''' other.
    ''' </summary>
    Protected Sub WindowFilterValidateLoop(ByVal SourceWindow As WeltaRia.AWindow)
        Dim intCount As Integer = 0
        ' Starts True so the loop body runs at least once.
        Dim boolFlag As Boolean = True


        ' Exits after a pass that reports no change, or once eight passes have run. For example,
        ' rules that flip an answer back and forth every pass stop at intCount = 8 with boolFlag
        ' still True.
        Do While boolFlag And intCount < 8

            ' Unit answers are synced only when the window has the combination question, belongs
            ' to a windowset, and ComboOperation_QuestionFiltering returns True. AndAlso checks
            ' the parent first, so the windowset passed on is never Nothing.
            If Not SourceWindow.QuestionGroups.FindQuestion("Combination Operation / Venting") Is Nothing AndAlso
               Not SourceWindow.ParentWindowset Is Nothing AndAlso _
               ComboOperation_QuestionFiltering(SourceWindow, SourceWindow.ParentWindowset) Then
                ComboOperation_SyncUnitAnswers(SourceWindow, SourceWindow.ParentWindowset)
            End If

            ' Window reports before and after the transform rules go to the status log, so a
            ' transform's effect can be compared.
            StatusLogging.WriteSimpleLogMessage("<WindowFilterValidateLoop>  Before Transform Logic", SharedLibrary.StatusReportingHelpers.GenerateSimpleWindowTypeReport(SourceWindow))
            WindowTransformRules(SourceWindow)
            StatusLogging.WriteSimpleLogMessage("<WindowFilterValidateLoop>  After Transform Logic", SharedLibrary.StatusReportingHelpers.GenerateSimpleWindowTypeReport(SourceWindow))
            ' Sub-unit layout is updated through the library object by class and method name. It
            ' runs after the transforms and before filtering in every pass.
            LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "UpdateSubUnitLayout", New Object() {SourceWindow})
            ' Filters this window and, recursively, every sub-unit.
            RunWindowQuestionFiltering(SourceWindow)

            ' Setting is applied to sub-units first, then to this window; True means some answer
            ' was changed.
            boolFlag = WindowQuestionSetting(SourceWindow, True)
            ' Or evaluates validation even when setting already returned True; either one
            ' reporting a change asks for another pass.
            boolFlag = WindowQuestionValidation(SourceWindow, True) Or boolFlag
            ' The custom hook receives the combined flag and its return replaces it, so an
            ' override can force another pass or end the loop.
            boolFlag = WindowCustomFilterValidationLoop(SourceWindow, boolFlag)

            intCount += 1

        Loop

        ' Added to warn user if they accidently made an inifinite loop with Custom Filtering/Validation and haaves
        If boolFlag AndAlso intCount >= 8 AndAlso _
           ParadigmPlusAppConfigTyped.CanViewQAScriptHistory Then
            ' Reached only when the eighth pass still reported a change and the configuration lets
            ' the user view QA script history. The entry names the window's unit so the
            ' conflicting rules can be traced.
            Dim entry As New ZALDETIA.CommonLibrary.QAHistoryEntry
            entry.Action = String.Format("Aborted QA filter-setting-validation loop after {0} passes. Check your setting rules for conflicts.", 8)
            entry.Context = "Window"
            entry.Unit = SharedLibrary.GetQAScriptHistoryUnitName(SourceWindow)
            SharedLibrary.AddQAScriptHistory(entry, SourceWindow)
        End If


        ' Written whenever DesignPressure.TraceWarning is True, regardless of how the loop ended.
        FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceWarning, "Design Pressure logic is not enabled. Set the PK2 CommonConstants.UseStandardUnitRatingFunctionality = True to enable it.", "WindowFilterValidateLoop")

        Select Case SourceWindow.ProductType

            ' The stile-rail parametric update runs once after the loop. It is skipped while the
            ' parent window group is computing pricing for display.
            Case ProductTypes.StileRailFinished, ProductTypes.Impact, _
                 ProductTypes.FoldingDoor, ProductTypes.StormDoor, _
                 ProductTypes.SingleStyleControl
                'moved this call from StileRailFilterValidate Loop
                If Not SourceWindow.ParentWindowset.ParentWindowGroup.ComputingPricingForDisplay Then

                    UpdateStileRailParametric(SourceWindow)
                End If
        End Select

        ' Note: any code here should be added after adding any other new code to WindowFilterValidateLoop in the extensible library

        AfterWindowFilterValidateLoop(SourceWindow)

    End Sub

    ''' <summary>
    ''' Base passes originalReturn through unchanged, so without an override the loop's exit depends
    ''' only on setting and validation.
    ''' </summary>
    Public Overridable Function WindowCustomFilterValidationLoop(ByVal sourcewindow As WeltaRia.Window,
                                                                   originalReturn As Boolean) As Boolean
        Return originalReturn
    End Function

    ''' <summary>
    ''' Called last by WindowFilterValidateLoop, after the stile-rail update; the base does nothing.
    ''' </summary>
    Public Overridable Sub AfterWindowFilterValidateLoop(ByVal sourceWindow As WeltaRia.AWindow)
        ' Added for extensibility.
    End Sub

    Public Overridable Sub AfterWindowsetFilterValidateLoop(ByVal sourceWindowset As WeltaRia.AWindowset)

    End Sub

    ''' <summary>
    ''' Runs the window loop on each sub-unit of the windowset in turn. It then updates the
    ''' stile-rail parametric at windowset level for the same product types, with no pricing-display
    ''' check here.
    ''' </summary>
    Protected Sub WindowsetFilterValidateLoop(ByVal SourceWindowset As WeltaRia.AWindowset)

        Dim TheWindow As WeltaRia.AWindow
        For Each TheWindow In SourceWindowset.SubUnits
            WindowFilterValidateLoop(TheWindow)
        Next

        select case SourceWindowset.ProductType
            case ProductTypes.StileRailFinished, ProductTypes.Impact, _
                 ProductTypes.FoldingDoor, ProductTypes.StormDoor, _
                 ProductTypes.SingleStyleControl

                UpdateStileRailParametric(SourceWindowset)

        End Select

    End Sub

    ''' <summary>
    ''' Same capped eight-pass cycle as the window loop, applied to a wrapping: filtering, then
    ''' setting, then validation. It has no transform step or custom hook, and adds a
    ''' Wrapping-context abort entry under the same conditions.
    ''' </summary>
    Protected Sub WrapFilterValidateLoop(ByVal SourceWrapping As WeltaRia.MIREVELWrapping)
        Dim intCount As Integer = 0
        Dim boolFlag As Boolean = True

        Do While boolFlag And intCount < 8

            WrappingQuestionFiltering(SourceWrapping)

            boolFlag = WrappingQuestionSetting(SourceWrapping)
            ' Or evaluates validation even when setting already reported a change.
            boolFlag = WrapQuestionValidation(SourceWrapping) Or boolFlag

            intCount += 1

        Loop

        ' Added to warn user if they accidently made an inifinite loop with Custom Filtering/Validation and haaves
        If boolFlag AndAlso intCount >= 8 AndAlso _
           ParadigmPlusAppConfigTyped.CanViewQAScriptHistory Then
            Dim entry As New ZALDETIA.CommonLibrary.QAHistoryEntry
            entry.Action = String.Format("Aborted QA filter-setting-validation loop after {0} passes. Check your setting rules for conflicts.", 8)
            entry.Context = "Wrapping"
            entry.Unit = SharedLibrary.GetQAScriptHistoryUnitName(SourceWrapping)
            SharedLibrary.AddQAScriptHistory(entry, SourceWrapping)
        End If

    End Sub

    ''' <summary>
    ''' Base reports no change, so by default only WrapQuestionValidation can request another
    ''' wrapping pass.
    ''' </summary>
    Public Overridable Function WrappingQuestionSetting(ByVal SourceWrap As WeltaRia.MIREVELWrapping) As Boolean
        Dim boolFlag As Boolean = False


        Return boolFlag
    End Function

    'NOTE  This should be done in every library beign Extensible
    Public Overridable Sub WindowQuestionFiltering(ByVal SourceWindow As WeltaRia.AWindow)

        'Code is added in the dervie clas library'

        SourceWindow.QuestionGroups.ResetVisibleAndLocked()

        'This will take care all the filetring system for stile rail
        'andling new stile rail doors

        Select Case SourceWindow.ProductType
            ' Product-specific filtering runs after the question groups' visible and locked states
            ' are reset, so each pass rebuilds them from the current answers.
            Case ProductTypes.StileRailFinished, ProductTypes.Impact, _
                 ProductTypes.FoldingDoor, ProductTypes.StormDoor, _
                 ProductTypes.SingleStyleControl
                StileRailDoorQuestionFiltering(SourceWindow)

            ' Garage doors get their own filtering; other product types get none in this Select.
            Case ProductTypes.Garage ' check for the garage door
                GarageDoorQuestionFiltering(SourceWindow)

        End Select


        'Code added for the combination operation.
        'This section of the code is a wrapper. The real code is defined in DerivedLibrary.vb
        Dim objAdvancedDrawing As AAdvacnedDrawingParametric

        ' Combination-operation filtering needs both this question and a parent windowset. Answer
        ' filtering runs only when ComboOperation_QuestionFiltering returns True.
        Dim quesComboOperation As WeltaRia.Question = SourceWindow.QuestionGroups.FindQuestion("Combination Operation / Venting")
        If Not quesComboOperation Is Nothing AndAlso Not SourceWindow.ParentWindowset Is Nothing AndAlso _
           ComboOperation_QuestionFiltering(SourceWindow, SourceWindow.ParentWindowset) Then
            ComboOperation_AnswerFiltering(SourceWindow, SourceWindow.ParentWindowset)

            ' Custom has been selected for the window.

            ' It is no longer the validation logic's job to force custom to be selected for combination operation.

            If quesComboOperation.CurrentAnswerBackendName = "Custom" Then
                ' Now we see if all the units in the window has been filled.
                ' But first we see if there is any answer that is filled other than custom.
                Dim AllUnitHasAnswer As Boolean = False
                ' Searches for a visible, non-blank answer other than Custom; the first one found
                ' ends the search.
                For Each Ans As Answer In quesComboOperation.Answers
                    If Ans.Visible AndAlso Ans.BackendName <> "Custom" AndAlso Not Ans.IsBlankAnswer Then
                        AllUnitHasAnswer = True
                        Exit For
                    End If
                Next
                If AllUnitHasAnswer Then
                    Dim ComboOperationUnitQues As WeltaRia.Question = ComboOperation_GetUnitOperationQuestion(SourceWindow)
                End If
            End If
        End If

        ' In the variable-unit workflow, a Unit Type answer of "slab only" (any letter case, via
        ' ToLower) sets the current unit type to UnitSlabOnly. Any other answer leaves the unit
        ' type as it was.
        Dim objDWS As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindow)
        Select Case objDWS.CurrentWorkFlow
            Case DimensionWorkflowSettingsTS.WorkflowTypes.VariableUnit
                Dim quesUnitType As WeltaRia.Question = Nothing
                ' The group or the question may be absent, so each is checked before use.
                Dim grpunitType As WeltaRia.QuestionGroup = SourceWindow.QuestionGroups("Unit Type")
                If Not grpunitType Is Nothing Then
                    quesUnitType = grpunitType.Questions("Unit Type")
                End If
                If Not quesUnitType Is Nothing AndAlso Not quesUnitType.CurrentAnswer Is Nothing AndAlso _
                            quesUnitType.CurrentAnswer.BackendName.ToLower.Equals("slab only") Then
                    objDWS.CurrentUnitType = DimensionWorkflowSettingsTS.UnitTypes.UnitSlabOnly
                End If
        End Select

        Dim queDCD As Question
        Dim queDCDV As Question
        Dim queDCWV As Question
        Dim grpDimOpt As QuestionGroup
        ' All door cut-down filtering is skipped when the window has no Dimensional Options group.
        grpDimOpt = SourceWindow.QuestionGroups("Dimensional Options")
        ' Error traps here for the dimensional option questio group.
        If Not grpDimOpt Is Nothing Then
            'Filtering for Cut Down door'
            queDCD = Nothing
            queDCDV = grpDimOpt.Questions("Door Cut Down Value")
            queDCD = grpDimOpt.Questions("Door Cut Down")


            ' Door Cut Down CRM 11798
            'Enable Door Cut Down by default, give End user option to
            'choose or disable it by setting up it to N/A

            If Not queDCD Is Nothing Then
                'Disable Door Cut Down if Call Height is CUtom 
                queDCD.Visible = Not SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(SourceWindow.Dimensions("Call Height"))

                ' The value question shows only while Door Cut Down itself is visible and answered
                ' Yes, so a custom Call Height hides both.
                If Not queDCDV Is Nothing AndAlso Not queDCD.CurrentAnswer Is Nothing Then
                    queDCDV.Visible = (queDCD.Visible AndAlso (queDCD.CurrentAnswerBackendName.Equals("Yes")))
                End If

            End If
            ' A hidden or negative cut-down value is set to -1. For example, a value of 5 left on
            ' a hidden question becomes -1, and so does an earlier -3.
            If Not queDCDV Is Nothing AndAlso (queDCDV.CurrentFloatValue < 0 OrElse Not queDCDV.Visible) Then
                queDCDV.CurrentFloatValue = -1
            End If

            'Filtering for Cut Down door width value
            queDCWV = grpDimOpt.Questions("Door Cut Down Width Value")
            ' The width value gets the same -1 reset, but its visibility is not set here. Only its
            ' existing visibility or a negative value triggers the reset.
            If Not queDCWV Is Nothing AndAlso (queDCWV.CurrentFloatValue < 0 OrElse Not queDCWV.Visible) Then
                queDCWV.CurrentFloatValue = -1
            End If

        End If

        ' Assigned-question filtering runs only when the window's ADP is an
        ' AAdvacnedDrawingParametric assigned to this very window, compared by reference.
        objAdvancedDrawing = TryCast(SourceWindow.ADP, AAdvacnedDrawingParametric)
        If Not objAdvancedDrawing Is Nothing AndAlso objAdvancedDrawing.AssignedWindow Is SourceWindow Then
            objAdvancedDrawing.FilterAssignedQuestions()
        End If

    End Sub

    ''' <summary>
    ''' Entry point used by the loop: filters the window and its whole sub-unit tree.
    ''' </summary>
    Public Sub RunWindowQuestionFiltering(ByVal SourceWindow As WeltaRia.AWindow)
        WindowQuestionFiltering(SourceWindow, True)
    End Sub

    ''' <summary>
    ''' Parent before children: each window is filtered before its sub-units. FilterSubUnits is
    ''' passed down so the whole tree is covered.
    ''' </summary>
    Public Sub WindowQuestionFiltering(ByVal SourceWindow As WeltaRia.AWindow, ByVal FilterSubUnits As Boolean)

        WindowQuestionFiltering(SourceWindow)

        If FilterSubUnits Then

            Dim TheWindow As WeltaRia.AWindow
            For Each TheWindow In SourceWindow.SubUnits
                WindowQuestionFiltering(TheWindow, FilterSubUnits)
            Next

        End If
    End Sub

    Public Function WindowQuestionSetting(ByVal SourceWindow As WeltaRia.AWindow, ByVal SetSubUnits As Boolean) As Boolean
        Dim boolFlag As Boolean = False

        If SetSubUnits Then

            Dim TheWindow As WeltaRia.AWindow
            For Each TheWindow In SourceWindow.SubUnits

                ' The recursive call sits left of OrElse so it always runs. With boolFlag first,
                ' the remaining sub-units would be skipped once any had reported a change.
                boolFlag = WindowQuestionSetting(TheWindow, SetSubUnits) OrElse boolFlag

            Next
        End If


        ' The window itself is set last, after all of its sub-units.
        boolFlag = WindowQuestionSetting(SourceWindow) OrElse boolFlag
        Return boolFlag
    End Function

    ''' <summary>
    ''' Base setting rule changes nothing and reports False. Overrides return True when they change
    ''' an answer, which makes the loop run another pass.
    ''' </summary>
    Public Overridable Function WindowQuestionSetting(ByVal SourceWindow As WeltaRia.AWindow) As Boolean

        Return False

    End Function

#Region "Door Model Filtering Methods"

    ''' <summary>
    ''' The three private preset methods differ only in which PresetsHelper routine they call. Each
    ''' takes the setup's processing settings and limits actions to setting window question values,
    ''' visibility and all lock states. Nothing happens when the setup says presets should not be
    ''' processed.
    ''' </summary>
    Private Sub WindowQuestionFilteringByDoorModel(ByVal window As AWindow)
        Dim setup As DoorModelUnitSetup = GetDoorModelUnitSetup(window)
        If setup.ShouldProcessPresets Then
            Dim settings As New WeltaRia.DoorModels.PresetProcessingSettings(setup.PresetProcessingSettings)
            settings.Actions = DoorModels.PresetProcessingActions.SetWindowQuestionValues Or _
                                    DoorModels.PresetProcessingActions.ChangeVisibility Or _
                                    DoorModels.PresetProcessingActions.ChangeAllLockStates
            DoorModels.PresetsHelper.ProcessPresetsForWindowQuestions(setup.Presets, settings, window)
        End If
    End Sub

    Private Sub GrilleAppAndPatternFilteringByDoorModel(ByVal window As AWindow)
        Dim setup As DoorModelUnitSetup = GetDoorModelUnitSetup(window)
        If setup.ShouldProcessPresets Then
            Dim settings As New WeltaRia.DoorModels.PresetProcessingSettings(setup.PresetProcessingSettings)
            settings.Actions = DoorModels.PresetProcessingActions.SetWindowQuestionValues Or _
                                    DoorModels.PresetProcessingActions.ChangeVisibility Or _
                                    DoorModels.PresetProcessingActions.ChangeAllLockStates
            DoorModels.PresetsHelper.ProcessPresetsForGrilleTypeAndPattern(setup.Presets, settings, window)
        End If
    End Sub

    Private Sub GrilleAppQuestionFilteringByDoorModel(ByVal window As AWindow)
        Dim setup As DoorModelUnitSetup = GetDoorModelUnitSetup(window)
        If setup.ShouldProcessPresets Then
            Dim settings As New WeltaRia.DoorModels.PresetProcessingSettings(setup.PresetProcessingSettings)
            settings.Actions = DoorModels.PresetProcessingActions.SetWindowQuestionValues Or _
                                    DoorModels.PresetProcessingActions.ChangeVisibility Or _
                                    DoorModels.PresetProcessingActions.ChangeAllLockStates
            DoorModels.PresetsHelper.ProcessPresetsForGrilleAppQuestions(setup.Presets, settings, window)
        End If
    End Sub

    ''' <summary>
    ''' Applies the door model presets that set other question values. A property-bag key built from
    ''' the window ID guards against re-entry: a nested call for the same window during processing
    ''' returns at once.
    ''' </summary>
    Public Sub ApplyDoorModel(ByVal window As AWindow)
        Dim name As String = "ApplyingDoorModel_" & window.ID.ToString
        If window.PropertyBag.ContainsKey(name) Then Return
        Dim setup As DoorModelUnitSetup = GetDoorModelUnitSetup(window)
        If setup.UsesDoorModels Then
            ' The display name is updated whenever the window uses door models, even when presets
            ' are not processed.
            UpdateDoorModelDisplayName(window, setup)
            If setup.ShouldProcessPresets Then
                Try
                    ' The guard key is added inside Try, so Finally removes it even if processing
                    ' throws, and later calls can run again.
                    window.PropertyBag.Add(name, Nothing)
                    Dim settings As New WeltaRia.DoorModels.PresetProcessingSettings(setup.PresetProcessingSettings)
                    settings.Actions = DoorModels.PresetProcessingActions.SetOtherQuestionValues
                    Dim results As DoorModels.PresetProcessingResults = DoorModels.PresetsHelper.ProcessAllPresets(setup.Presets, settings, window)

                    ' Allows up to three passes. Another pass runs only when the last one changed
                    ' answers and still left some preset unmatched. For example, if a first pass
                    ' changes answers and one preset still fails, a second pass runs; a third runs
                    ' only if the second again changes answers without matching all.
                    If results.AnyAnswersChanged AndAlso Not results.AllPresetsMatch Then
                        results = DoorModels.PresetsHelper.ProcessAllPresets(setup.Presets, settings, window)
                        If results.AnyAnswersChanged AndAlso Not results.AllPresetsMatch Then
                            results = DoorModels.PresetsHelper.ProcessAllPresets(setup.Presets, settings, window)
                        End If
                    End If
                Finally
                    window.PropertyBag.Remove(name)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when QnAHelpers reports that the answer differs from the old question and
    ''' the new question's backend name equals Nothing. VB string comparison also treats an empty
    ''' name as Nothing.
    ''' </summary>
    Private Function ChangedDoorModel(ByVal newQuestion As Question, ByVal oldQuestion As Question, ByVal window As AWindow) As Boolean
        Dim changed As Boolean = False

        Select Case newQuestion.BackendName
            Case Nothing
                changed = True
            Case Else
                ' do nothing
        End Select

        Return changed AndAlso SharedLibrary.QnAHelpers.AnswerChanged(newQuestion, oldQuestion)
    End Function

    ''' <summary>
    ''' Builds the door-model state for a window. Each early return hands back the setup as filled
    ''' in so far, never Nothing.
    ''' </summary>
    Public Overridable Function GetDoorModelUnitSetup(ByVal window As AWindow) As DoorModelUnitSetup
        Dim setup As New DoorModelUnitSetup
        If window Is Nothing Then Return setup
        If Not SupportedDoorModelProductType(window.ProductType) Then Return setup

        ' Slab sub-units have the model question names cleared, which makes the next check return
        ' early.
        Select Case window.SubUnitType
            Case SubUnitTypes.Slab
                ' NOTE: Hard-coded for Garage DoorModel
                setup.ModelBackendNameQuestionName = Nothing
                setup.ModelDisplayNameQuestionName = Nothing
        End Select

        If String.IsNullOrEmpty(setup.ModelBackendNameQuestionName) Then Return setup

        Dim question As Question = window.QuestionGroups.FindQuestion(setup.ModelBackendNameQuestionName)
        If question Is Nothing Then Return setup

        setup.UsesDoorModels = True

        ' The backend name is read only from an answered question, by question type. A number uses
        ' the invariant culture, so 12.5 always becomes "12.5" and the cache key does not depend
        ' on locale. Other question types leave it empty and return early.
        If Not question.IsNotAnswered(True) Then
            Select Case question.QuestionType
                Case QuestionTypes.Number
                    setup.ModelBackendName = question.CurrentFloatValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Case QuestionTypes.Text
                    setup.ModelBackendName = question.CurrentStringValue
                Case QuestionTypes.Standard, QuestionTypes.Picture
                    setup.ModelBackendName = question.CurrentAnswerBackendName
            End Select
        End If
        If String.IsNullOrEmpty(setup.ModelBackendName) Then Return setup

        If Not String.IsNullOrEmpty(Nothing) Then

            Dim customQuestion As Question = Nothing
            Dim w As AWindow = window
            Do
                customQuestion = w.QuestionGroups.FindQuestion(CStr(Nothing))
                w = w.ParentWindow
            Loop While customQuestion Is Nothing And w IsNot Nothing

            If customQuestion IsNot Nothing _
                    AndAlso customQuestion.CurrentAnswerBackendName = "Yes" Then
                setup.CustomizeModel = True
            End If
        End If
        ' The loaded model is cached in the window's property bag under DoorModel_ plus the
        ' backend name. DataAccess is therefore asked once per model name per window, and a cached
        ' entry of another type yields Nothing through TryCast.
        Dim name As String = "DoorModel_" & setup.ModelBackendName
        If window.PropertyBag.ContainsKey(name) Then
            setup.Model = TryCast(SharedLibrary.GetPropertyBagItem(window, name), DoorModels.DoorModel)
        Else
            setup.Model = window.DataAccess.GetDoorModel(setup.ModelBackendName, True)
            window.PropertyBag.Item(name) = setup.Model
        End If

        DetermineDoorModelPresets(window, setup)

        ' Settings shared by all preset processing. Question-change logic, window filling and
        ' grille application run, but drawing does not. Answers are marked as valid programmatic
        ' settings, and question and answer lock and visibility are ignored so presets can reach
        ' hidden or locked questions.
        setup.PresetProcessingSettings = New DoorModels.PresetProcessingSettings
        setup.PresetProcessingSettings.RunQuestionChange = True
        setup.PresetProcessingSettings.RunFillWindows = True
        setup.PresetProcessingSettings.RunApplyGrilleToWindow = True
        setup.PresetProcessingSettings.RunDrawMeAndApplyGrilles = False
        setup.PresetProcessingSettings.AnsweredBy = AnsweredBy.ValidProgrammaticSetting
        setup.PresetProcessingSettings.IgnoreQuestionLock = True
        setup.PresetProcessingSettings.IgnoreQuestionVisibility = True
        setup.PresetProcessingSettings.IgnoreAnswerVisibility = True

        Return setup
    End Function
    ''' <summary>
    ''' Same product-type list as the stile-rail branches in this class; other types never use door
    ''' models.
    ''' </summary>
    Protected Overridable Function SupportedDoorModelProductType(ByVal productType As ProductTypes) As Boolean
        Select Case productType
            Case ProductTypes.StileRailFinished, ProductTypes.Impact, _
                 ProductTypes.FoldingDoor, ProductTypes.StormDoor, _
                 ProductTypes.SingleStyleControl
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Expands the model's presets into setup.Presets. With no model or no presets, setup.Presets
    ''' is left as it was.
    ''' </summary>
    Protected Overridable Sub DetermineDoorModelPresets(ByVal window As AWindow, ByVal setup As DoorModelUnitSetup)
        If setup.Model Is Nothing Then Return
        If setup.Model.Presets Is Nothing Then Return
        If setup.Model.Presets.Count = 0 Then Return

        Dim segments As WindowList = window.SubUnits.GetByType(SubUnitTypes.Segment)
        Dim hasSubUnitPath As Boolean

        setup.Presets = New DoorModels.PresetList(setup.Model.Presets.Count)
        For Each dmPreset As DoorModels.DoorModelPreset In setup.Model.Presets
            ' Slab-path presets are duplicated per segment only when the window has more than one
            ' segment. With one segment or none, the preset is used once as is.
            hasSubUnitPath = (dmPreset.SubUnitPath IsNot Nothing AndAlso dmPreset.SubUnitPath.Length > 0 AndAlso dmPreset.SubUnitPath(0) = "Slab")

            If hasSubUnitPath AndAlso segments.Count > 1 Then
                For Each slab As AWindow In segments
                    Dim preset As New DoorModels.Preset(dmPreset)
                    ' The path array is cloned so that the segment name written into it stays with
                    ' this preset. Example: path {"Slab","Glass"} on segments A and B gives
                    ' {"A","Glass"} and {"B","Glass"}.
                    preset.SubUnitPath = DirectCast(preset.SubUnitPath.Clone(), String())
                    preset.SubUnitPath(0) = slab.SubUnitName
                    SetDoorModelAnswerFromSizeRanges(window, setup, dmPreset, preset)
                    ' Presets whose size ranges give no answer value are dropped.
                    If preset.AnswerValue IsNot Nothing Then setup.Presets.Add(preset)
                Next
            Else
                Dim preset As New DoorModels.Preset(dmPreset)
                SetDoorModelAnswerFromSizeRanges(window, setup, dmPreset, preset)
                If preset.AnswerValue IsNot Nothing Then setup.Presets.Add(preset)
            End If
        Next
    End Sub

#End Region

End Class
