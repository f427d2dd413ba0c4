' Builds the string value of a window's bill-of-materials instruction by running ordered rules
' against the window's answers and series ID. Each Case method binds a BOMRule to the window, its
' parent wrapping and grille app, builds a WindowInfo snapshot and lookup attributes, then passes
' rc through series-gated steps and helper methods. Each helper takes the current rc and returns
' it unchanged, replaced or adjusted, so a later step overrides an earlier one and call order
' decides the result. Each rule that fires writes a history entry under its rule number. Custom
' conditions are computed on first need and then reused from the snapshot's CF fields once their
' CFNotSet flag is False.
Imports System.Data.SqlClient
Imports System.Math
Imports ZALDETIA.Utility.WinAPI
Imports ZALDETIA.Utility.FileCopy
Imports System.Xml.Serialization
Imports ParadigmPlusInterfaces = WeltaRiaInterface
Imports ParadigmPlusAPI = WeltaRiaInterface.ParadigmPlus
Imports PKErrCodes = WeltaRiaInterface.ParadigmPlus.ErrorCodes.ScriptCodes

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    ''' <summary>
    ''' Runs when the incoming rc already holds a value; if the glass vintage answer is "Pre 2005"
    ''' it subtracts 0.625 from rc, for example "2.5" becomes "1.875". The history entry and error
    ''' text use rule number 69213, which is also the number set on oRule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case635_R69214(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV635, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim action_value As String = String.Empty

        ' Both Singles start at zero and are read only after FormatAsSingle returns True, so they
        ' hold parsed values when the subtraction uses them.
        Dim dblCompLowGlass As Single, strCompLowGlass As Single

        dblCompLowGlass = 0 'From Worksheet
        strCompLowGlass = 0 'StaticLink

        ' Sets oRule's main properties before the answer is read through oRule, so the variable
        ' lookup is evaluated under this rule's number and case 635.
        oRule.SetMainProperties(69213, 0, 635, 0, 0, 0)
        If (Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_DMAGlassVintageAnswer", RuleVariableTypes.Local, winProps.QV2_Glass_DMAGlassVintageAnswer, RuleSections.None, "Glass", "DMA Glass Vintage")) = "Pre 2005") Then
            action_value = "0.625"
            ' The outer parse decides whether rc can be adjusted at all; the inner parse reads the
            ' constant amount, and if that parse fails rc is replaced by the amount text instead
            ' of subtracted.
            If FormatAsSingle(rc, dblCompLowGlass) Then
                If FormatAsSingle(action_value, strCompLowGlass) Then
                    dblCompLowGlass = dblCompLowGlass - strCompLowGlass
                    rc = SingleToString(dblCompLowGlass)
                Else
                    rc = action_value
                End If
            Else
                ' A non-numeric rc that is not empty is passed through unchanged; only an empty rc
                ' is replaced, with the m_sError template filled with the rule number and
                ' "subtract from".
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "69213", "subtract from")
                End If
            End If
            ' Logged whenever the vintage matches, even when rc could not be parsed, so the
            ' history shows the rule fired regardless of the arithmetic.
            AddHistoryLogEntryStandardValueRule(69213, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Compares, "0.625")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' When the sill type answer is exactly "Aluminum Sill", subtracts 0.3125 from rc, for example
    ''' "3" becomes "2.6875". Other answers return rc unchanged, and the rule is logged as 89097.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case635_R89098(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV635, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim action_value As String = String.Empty

        Dim dblLiftUpComponent As Single, strLiftUpComponent As Single

        dblLiftUpComponent = 0 'From Worksheet
        strLiftUpComponent = 0 'StaticLink

        oRule.SetMainProperties(89097, 0, 635, 0, 0, 0)
        If (Me.CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Local, winProps.QV5_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Aluminum Sill") Then
            action_value = "0.3125"
            ' Same parse, subtract and fallback sequence as the other subtraction rules: an empty
            ' rc gets the error text, and other unparsable text is kept.
            If FormatAsSingle(rc, dblLiftUpComponent) Then
                If FormatAsSingle(action_value, strLiftUpComponent) Then
                    dblLiftUpComponent = dblLiftUpComponent - strLiftUpComponent
                    rc = SingleToString(dblLiftUpComponent)
                Else
                    rc = action_value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89097", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(89097, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Compares, "0.3125")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Subtracts 0.3125 from rc when the custom condition for the frame sill type question is
    ''' False, so the adjustment applies when that question is not shown. This method does not call
    ''' SetMainProperties, so oRule keeps whatever context the caller last set.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case635_R90124(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV635, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim action_value As String = String.Empty

        Dim dblSillLetOffCompnent As Single, strSillLetOffCompnent As Single

        dblSillLetOffCompnent = 0 'From Worksheet
        strSillLetOffCompnent = 0 'StaticLink

        ' CustomCondition is called only while the NotSet flag is True; the flag is then cleared
        ' so later rules sharing this winProps reuse the cached result.
        If winProps.CFNotSet_isQuestVisibleFrameSillType Then
            winProps.CF_isQuestVisibleFrameSillType = CustomCondition("isQuestVisibleFrame|SillType", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isQuestVisibleFrameSillType = False
        End If
        ' Example: with the condition False and rc "2", rc becomes "1.6875"; with the condition
        ' True rc is returned as passed in.
        If Not winProps.CF_isQuestVisibleFrameSillType Then 'AttributeDictionaryID: 89099
            action_value = "0.3125"
            If FormatAsSingle(rc, dblSillLetOffCompnent) Then
                If FormatAsSingle(action_value, strSillLetOffCompnent) Then
                    dblSillLetOffCompnent = dblSillLetOffCompnent - strSillLetOffCompnent
                    rc = SingleToString(dblSillLetOffCompnent)
                Else
                    rc = action_value
                End If
            Else
                If rc.Length = 0 Then
                    ' The error text and history entry use 90125, which differs from the method's
                    ' own suffix.
                    rc = String.Format(m_sError, "90125", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(90125, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Compares, "0.3125")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Computes case 636 from an empty rc. Series 5, 4, 18, 1, 21 and 22 give "0.75", and series 2,
    ''' 19, 6, 24 and 23 give "1". Any other series leaves rc empty unless a later rule sets it. Two
    ''' optional helper rules can then override the value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case636(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim winAIVProps As WindowInfo_WNAIV636
        Dim oRule As BOMRule
        Dim tempRuleAttributes As BOMLookupRoutineAttributes
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim rc As String = String.Empty

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        'Create rule instance
        oRule = New BOMRule
        ' The rule carries the window, wrapping and grille app so that CSRuleVariableValue calls
        ' made through oRule can resolve answers for this window.
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strBOMValue As String = String.Empty
        Dim blnBOMTest As Boolean

        'WNAIVCODEINSERT
        winAIVProps = New WindowInfo_WNAIV636(oWindow)
        ' tempRuleAttributes is passed to helpers so their custom conditions are evaluated for
        ' this window and assembly.
        tempRuleAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' This If-chain acts as an OR over series IDs, and it stops testing once one matches.
        blnBOMTest = winAIVProps.iSeriesID = 5
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 4
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 18
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 1
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 21
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 22
        End If
        If blnBOMTest Then
            strBOMValue = "0.75"
            rc = strBOMValue
            AddHistoryLogEntryStandardValueRule(68144, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_Value, BomHistoryTargets.Compares, "0.75")
        End If
        ' The second series group has no ID in common with the first, so at most one of the two
        ' default values is set.
        blnBOMTest = winAIVProps.iSeriesID = 2
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 19
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 6
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 24
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 23
        End If
        If blnBOMTest Then
            strBOMValue = "1"
            rc = strBOMValue
            AddHistoryLogEntryStandardValueRule(68145, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_Value, BomHistoryTargets.Compares, "1")
        End If
        ' Sets oRule's context before the answer is read; the helpers reset it with their own rule
        ' numbers before each of their checks.
        oRule.SetMainProperties(69285, 0, 0, 0, 0, 0)
        ' The helper runs only when the show additional options answer is exactly "Yes", so other
        ' answers keep the series default.
        blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Local, winAIVProps.QV2_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes")
        If blnBOMTest Then
            rc = GetWindowInstructionValue_Case636_R69285(AssemblyID, InstructionID, rc, oRule, winAIVProps, tempRuleAttributes)
        End If
        ' Runs after the previous helper and can override its result. Example: series 1 with
        ' answer "Yes" and vintage "Pre 2016" gets "0.625" from the first helper, then "0" here if
        ' a glazing rule also matches.
        If winAIVProps.iSeriesID = 18 OrElse winAIVProps.iSeriesID = 1 Then
            rc = GetWindowInstructionValue_Case636_R68058(AssemblyID, InstructionID, rc, oRule, winAIVProps, tempRuleAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Holds two mutually exclusive rules split on series ID. Series other than 1 with vintage "Pre
    ''' 2005" get "0.8125", and series 1 with vintage "Pre 2016" gets "0.625". Otherwise rc comes
    ''' back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case636_R69285(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV636, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim action_value As String = String.Empty

        oRule.SetMainProperties(69284, 0, 636, 0, 0, 0)
        ' AndAlso skips the answer lookup entirely for series 1, so only the second rule can fire
        ' for that series.
        If (winProps.iSeriesID <> 1 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_DMAGlassVintageAnswer", RuleVariableTypes.Local, winProps.QV4_Glass_DMAGlassVintageAnswer, RuleSections.None, "Glass", "DMA Glass Vintage")) = "Pre 2005") Then
            action_value = "0.8125"
            rc = action_value
            AddHistoryLogEntryStandardValueRule(69284, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_Value, BomHistoryTargets.Compares, "0.8125")
        End If

        ' Resets the context to the second rule number before its own answer lookup.
        oRule.SetMainProperties(73893, 0, 636, 0, 0, 0)
        If (winProps.iSeriesID = 1 AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_DMAGlassVintageAnswer", RuleVariableTypes.Local, winProps.QV4_Glass_DMAGlassVintageAnswer, RuleSections.None, "Glass", "DMA Glass Vintage")) = "Pre 2016") Then
            action_value = "0.625"
            rc = action_value
            AddHistoryLogEntryStandardValueRule(73893, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_Value, BomHistoryTargets.Compares, "0.625")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Sets rc to "0" when the glazing method and the assembly's row match one of four cases. The
    ''' matches are "Thermo Exterior Single Interior" with an interior row, "Single Exterior &amp;
    ''' Interior" with any row, "Exterior Set Only, Single" with an exterior row, and "Interior Set
    ''' Only, Single" with an interior row. Otherwise rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case636_R68058(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV636, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim action_value As String = String.Empty
        Dim blnBOMTest As Boolean

        oRule.SetMainProperties(68057, 0, 636, 0, 0, 0)
        blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV5_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")
        If blnBOMTest Then
            ' The row condition is computed only when the glazing answer matches, so
            ' CustomCondition is not called for unrelated glazing methods. The interior-row cache
            ' is shared with the last check below.
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            blnBOMTest = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        ' Each later check runs only while no earlier case has matched. A matching answer whose
        ' row condition is False also leaves blnBOMTest False, so the remaining comparisons still
        ' run.
        If Not blnBOMTest Then
            blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV5_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")
        End If
        If Not blnBOMTest Then
            blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV5_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Exterior Set Only, Single")
            If blnBOMTest Then
                ' The exterior-row condition is cached separately from the interior-row one, so
                ' each custom condition is called at most once per winProps.
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                blnBOMTest = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not blnBOMTest Then
            blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV5_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Interior Set Only, Single")
            If blnBOMTest Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                blnBOMTest = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If blnBOMTest Then 'AttributeDictionaryID: Thermo Cap Interior
            action_value = "0"
            rc = action_value
            AddHistoryLogEntryStandardValueRule(68057, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_Value, BomHistoryTargets.Compares, "0")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Computes case 750. rc always starts as "T", and for series 1 or 18 the glazing-method rules
    ''' can change it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case750(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim winAIVProps As WindowInfo_WNAIV750
        Dim oRule As BOMRule
        Dim tempRuleAttributes As BOMLookupRoutineAttributes
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim rc As String = String.Empty

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        'Create rule instance
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strBOMValue As String = String.Empty
        Dim blnBOMTest As Boolean

        'WNAIVCODEINSERT
        winAIVProps = New WindowInfo_WNAIV750(oWindow)
        tempRuleAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The test is fixed to True, so the default "T" and its history entry 68251 are applied on
        ' every call.
        blnBOMTest = True
        If blnBOMTest Then
            strBOMValue = "T"
            rc = strBOMValue
            AddHistoryLogEntryStandardValueRule(68251, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_Value, BomHistoryTargets.Compares, "T")
        End If

        ' Other series return the default "T" unchanged.
        If winAIVProps.iSeriesID = 1 OrElse winAIVProps.iSeriesID = 18 Then
            rc = GetWindowInstructionValue_Case750_R66846(AssemblyID, InstructionID, rc, oRule, winAIVProps, tempRuleAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Runs two rules in sequence. Rule 66845 sets "T" for thermo glazing cases, and rule 66847
    ''' then sets "A" for single glazing cases. Because the second rule runs later, "A" wins when
    ''' both match. For example, "Thermo Exterior Single Interior" on an assembly whose name has
    ''' both an exterior and an interior row gives "A".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case750_R66846(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV750, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim action_value As String = String.Empty
        Dim blnBOMTest As Boolean

        oRule.SetMainProperties(66845, 0, 750, 0, 0, 0)
        blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")
        ' The thermo-exterior case counts as thermo only together with an exterior row; its
        ' interior-row pairing is handled by the second rule below.
        If blnBOMTest Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            blnBOMTest = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' "Thermo Exterior & Interior" matches with no row condition.
        If Not blnBOMTest Then
            blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")
        End If
        If Not blnBOMTest Then
            blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Exterior Set Only, Thermo")
            If blnBOMTest Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                blnBOMTest = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not blnBOMTest Then
            blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Interior Set Only, Thermo")
            If blnBOMTest Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                blnBOMTest = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' rc changes only when one of the four thermo cases matched.
        If blnBOMTest Then 'AttributeDictionaryID: Thermo Cap Exterior
            action_value = "T"
            rc = action_value
            AddHistoryLogEntryStandardValueRule(66845, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_Value, BomHistoryTargets.Compares, "T")
        End If

        ' Resets oRule to the second rule's number before its lookups. The cached row conditions
        ' from the first rule are reused here rather than recomputed.
        oRule.SetMainProperties(66847, 0, 750, 0, 0, 0)
        blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")
        If blnBOMTest Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            blnBOMTest = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If Not blnBOMTest Then
            blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")
        End If
        If Not blnBOMTest Then
            blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Exterior Set Only, Single")
            If blnBOMTest Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                blnBOMTest = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not blnBOMTest Then
            blnBOMTest = (Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Local, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Interior Set Only, Single")
            If blnBOMTest Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                blnBOMTest = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' When none of the single-glazing cases match, rc keeps either the "T" passed in or the
        ' value set by the first rule.
        If blnBOMTest Then 'AttributeDictionaryID: Thermo Cap CombinedChange
            action_value = "A"
            rc = action_value
            AddHistoryLogEntryStandardValueRule(66847, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_Value, BomHistoryTargets.Compares, "A")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Computes case 634. A series-group helper sets the base value, then rc is divided by 2, 3 or
    ''' 4 according to the base partition type. Conditional helpers follow, and a final custom
    ''' calculation can replace everything computed before it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case634(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim winAIVProps As WindowInfo_WNAIV634
        Dim winsetAIVProps As WindowSetInfo_WNAIV634
        Dim oRule As BOMRule
        Dim tempRuleAttributes As BOMLookupRoutineAttributes
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oWindowSet As AWindowset = Nothing

        Dim rc As String = String.Empty

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' The parent window set feeds a second snapshot, which is passed to every helper along
        ' with the window snapshot.
        oWindowSet = oWindow.ParentWindowset

        'Create rule instance
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strBOMValue As String = String.Empty
        Dim blnBOMTest As Boolean
        ' Both Singles are shared by the three division blocks; each block re-parses rc before
        ' dividing, so values left over from another block are not reused.
        Dim dblStringValue As Single = 0
        Dim dblStringDivisionFactor As Single = 0

        'WNAIVCODEINSERT
        winAIVProps = New WindowInfo_WNAIV634(oWindow)
        winsetAIVProps = New WindowSetInfo_WNAIV634(oWindowSet)
        tempRuleAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Series 1 is not in this group and is handled by its own helper below. If no group
        ' matches, rc stays empty.
        blnBOMTest = winAIVProps.iSeriesID = 5
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 4
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 18
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 21
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 22
        End If
        ' The helper receives the empty rc and returns the value for this group.
        If blnBOMTest Then
            rc = GetWindowInstructionValue_Case634_R67849(AssemblyID, InstructionID, rc, oRule, winAIVProps, winsetAIVProps, tempRuleAttributes)
        End If
        ' This group shares no ID with the first group or with series 1, so one base helper at
        ' most runs.
        blnBOMTest = winAIVProps.iSeriesID = 2
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 19
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 6
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 24
        End If
        If Not blnBOMTest Then
            blnBOMTest = winAIVProps.iSeriesID = 23
        End If
        If blnBOMTest Then
            rc = GetWindowInstructionValue_Case634_R67869(AssemblyID, InstructionID, rc, oRule, winAIVProps, winsetAIVProps, tempRuleAttributes)
        End If
        If winAIVProps.iSeriesID = 1 Then
            rc = GetWindowInstructionValue_Case634_R66862(AssemblyID, InstructionID, rc, oRule, winAIVProps, winsetAIVProps, tempRuleAttributes)
        End If

        ' iBasePType holds a single value, so at most one of the three division blocks runs.
        ' Example: rc "30" with iBasePType 25 becomes "10". An empty rc gets the error text with
        ' "divide by", and other non-numeric text is kept.
        If winAIVProps.iBasePType = 24 Then 'PolytypeReference('ATB_BomBasePartitionType')
            strBOMValue = "2"
            If FormatAsSingle(rc, dblStringValue) Then
                If FormatAsSingle(strBOMValue, dblStringDivisionFactor) Then
                    dblStringValue = dblStringValue / dblStringDivisionFactor
                    rc = SingleToString(dblStringValue)
                Else
                    rc = strBOMValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "67851", "divide by")
                End If
            End If
            ' Logged with the divided result, or with the unchanged or error text when parsing
            ' failed.
            AddHistoryLogEntryStandardValueRule(67851, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divided, BomHistoryTargets.Compares, "2")
        End If

        If winAIVProps.iBasePType = 25 Then 'PolytypeReference('ATB_BomBasePartitionType')
            strBOMValue = "3"
            If FormatAsSingle(rc, dblStringValue) Then
                If FormatAsSingle(strBOMValue, dblStringDivisionFactor) Then
                    dblStringValue = dblStringValue / dblStringDivisionFactor
                    rc = SingleToString(dblStringValue)
                Else
                    rc = strBOMValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "66860", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(66860, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divided, BomHistoryTargets.Compares, "3")
        End If

        If winAIVProps.iBasePType = 26 Then 'PolytypeReference('ATB_BomBasePartitionType')
            strBOMValue = "4"
            If FormatAsSingle(rc, dblStringValue) Then
                If FormatAsSingle(strBOMValue, dblStringDivisionFactor) Then
                    dblStringValue = dblStringValue / dblStringDivisionFactor
                    rc = SingleToString(dblStringValue)
                Else
                    rc = strBOMValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "66861", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(66861, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divided, BomHistoryTargets.Compares, "4")
        End If
        ' Both conditions must hold before the custom condition is evaluated, so IsCallWidth8 is
        ' never computed for other partition types or series.
        If winAIVProps.iPType = 25 AndAlso winAIVProps.iSeriesID = 1 Then
            If winAIVProps.CFNotSet_IsCallWidth8 Then
                winAIVProps.CF_IsCallWidth8 = CustomCondition("IsCallWidth8", New CustomBOMValueConditionParam(tempRuleAttributes))
                winAIVProps.CFNotSet_IsCallWidth8 = False
            End If
            ' Only a True cached condition lets this helper modify rc.
            If winAIVProps.CF_IsCallWidth8 Then 'AttributeDictionaryID: 8 wide CS Mullion
                rc = GetWindowInstructionValue_Case634_R67275(AssemblyID, InstructionID, rc, oRule, winAIVProps, winsetAIVProps, tempRuleAttributes)
            End If
        End If
        ' Runs after the division, so this helper sees the already divided value.
        If winAIVProps.iSeriesID = 5 OrElse winAIVProps.iSeriesID = 4 Then
            rc = GetWindowInstructionValue_Case634_R69212(AssemblyID, InstructionID, rc, oRule, winAIVProps, winsetAIVProps, tempRuleAttributes)
        End If
        ' Runs last, so when it fires it discards every earlier result. It applies to any series
        ' except 18 and needs a negative call width value. The result comes from CustomBOMValue
        ' and is logged as custom function rule 70633.
        If winAIVProps.iSeriesID <> 18 AndAlso winAIVProps.DV5_CallWidthValue < 0 Then 'AttributeDictionaryID: Historical for Lift & Crank
            strBOMValue = Me.CustomBOMValue("CustomSliderGlassCalculation", New CustomBOMValueParam(tempRuleAttributes))
            rc = strBOMValue
            AddHistoryLogEntryCustomFunctionRule(70633, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_Value, BomHistoryTargets.Compares, "CustomSliderGlassCalculation")
        End If

        Return rc
    End Function

End Class
