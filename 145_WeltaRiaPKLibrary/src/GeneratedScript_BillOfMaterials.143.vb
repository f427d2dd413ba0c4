Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRiaInterface
Imports ZALDETIA.VSAPKLibraryInterface
Imports WeltaRia.PKLibrary.Data_Access_Classes_BOM
Imports WeltaRia.PKLibrary.GeneratedScript_BOM_WindowInfo_Classes

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Private Function GetWindowInstructionValue_Case220(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Each rule below overwrites RetVal in turn, so the order of the blocks decides the
        ' result.
        Dim RetVal As String = String.Empty ' A string to hold the Instruction temp value, or we return an "Error" value
        ' (function assumption is we want to return a value)

        ' Declare the Parameter variables
        Dim CurrentWindow As AWindow   ' The window that we are currently working in
        Dim CurrentWrapping As MIREVELWrapping
        Dim CurrentGrlleApp As AGrilleApp

        CurrentWindow = SourceWindow    ' Get the window that we are currently using (invoked from)

        ' Local Variables
        CurrentWrapping = Nothing
        CurrentGrlleApp = Nothing

        ' Scope this pointer to the parent wrap and grille app, but, window is always set
        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrlleApp = CurrentWindow.Grilleapp

        Dim NewRule As New BOMRule          ' Instantiate a new rule object

        NewRule.Window = CurrentWindow          ' pass in the current window
        NewRule.Wrapping = CurrentWrapping      ' pass in the found wrapping
        NewRule.GrilleApp = CurrentGrlleApp     ' pass in the found grille app

        Dim TempVar As String = String.Empty                ' Temp String variable to hold values
        Dim TempString As String = String.Empty             ' Temp String variable to hold string to analyze
        Dim TempFormula As String = String.Empty            ' Temp String variable to formula value

        ' Rule Variable/Value declarations, this allows use to set what is done with each variable
        ' like, set to blank/delete that variable, or replace existing value with a prefix or suffix
        Dim RuleVariableAction As String = String.Empty

        Dim Rule_Name As String = ""

        Dim bUseRuleWizard As Boolean
        ' This wrapper supplies the question answers and the cached custom-condition flag for this
        ' window.
        Dim WindowInfo As New WindowInfo_WNAIV220(CurrentWindow)

        Dim tCurrentAssemblyInfo As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' NewRule is passed to CSRuleVariableValue, so its main properties must be set before each
        ' rule's variables are evaluated.
        NewRule.SetMainProperties(7210, 0, 220, 0, 0, 0)

        bUseRuleWizard = TRUE

        If bUseRuleWizard Then
            ' Set which attribute we are supplying "Value To" (this time just the default 1 (Attribute 1))
            NewRule.SetLookupProperties(56, 76, "Hardware Bore Deadbolt Size")

            ' Enter the Rule Variable substitution (based on CAD Q/A)
            RuleVariableAction = ""
            ' The condition tests here use RuleSections.None, while the value passed to the lookup
            ' uses RuleSections.All.
            TempVar = CSRuleVariableValue(NewRule, New RuleVariable("QV2_Hardware_BoreRequirementsAnswer", RuleVariableTypes.String, WindowInfo.QV2_Hardware_BoreRequirementsAnswer, RuleSections.All, "Hardware", "Bore Requirements"))
            TempFormula = TempVar
            ' Finate the lookup table according to the formula
            TempString = DataAccess.LookupAttribute(TempFormula, String.Empty, String.Empty, "76")
            RetVal = TempString
            AddHistoryLogEntryLookupTableRule(7210, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.HistoryActionSet, BomHistoryTargets.HistoryTargetAttributeValue, "Hardware Bore Deadbolt Size")
        End If

        NewRule.SetMainProperties(57318, 0, 220, 0, 0, 0)

        ' The custom condition is evaluated at most once per WindowInfo and the cached result is
        ' reused. WindowInfo is created anew on each call, so the cache lasts only for this call.
        If WindowInfo.CFNotSet_AcI621Cac Then
            WindowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomBOMValueConditionParam(tCurrentAssemblyInfo))
            WindowInfo.CFNotSet_AcI621Cac = FALSE
        End If

        ' The semi-active size rule runs only when the custom condition is false. When it runs, it
        ' overwrites the deadbolt size set by rule 7210.
        bUseRuleWizard = Not WindowInfo.CF_AcI621Cac

        If bUseRuleWizard Then
            ' Set which attribute we are supplying "Value To" (this time just the default 1 (Attribute 1))
            NewRule.SetLookupProperties(373, 434, "Hardware Bore Deadbolt Size Semi Active")

            ' Enter the Rule Variable substitution (based on CAD Q/A)
            RuleVariableAction = ""
            TempVar = CSRuleVariableValue(NewRule, New RuleVariable("QV3_Hardware_SemiActivePanelBoreRequirementsAnswer", RuleVariableTypes.String, WindowInfo.QV3_Hardware_SemiActivePanelBoreRequirementsAnswer, RuleSections.All, "Hardware", "Semi Active Panel Bore Requirements"))
            TempFormula = TempVar
            ' Finate the lookup table according to the formula
            TempString = DataAccess.LookupAttribute(TempFormula, String.Empty, String.Empty, "434")
            RetVal = TempString
            AddHistoryLogEntryLookupTableRule(57318, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.HistoryActionSet, BomHistoryTargets.HistoryTargetAttributeValue, "Hardware Bore Deadbolt Size Semi Active")
        End If

        NewRule.SetMainProperties(55509, 0, 220, 0, 0, 0)

        ' The last rule that fires sets the return value, so a matching diameter answer replaces
        ' both deadbolt sizes above. OrElse skips the second evaluation when the answer is "1
        ' 1/2""".
        If CSRuleVariableValue(NewRule, New RuleVariable("QV4_Hardware_DeadboltdiameterAnswer", RuleVariableTypes.String, WindowInfo.QV4_Hardware_DeadboltdiameterAnswer, RuleSections.None, "Hardware", "Deadbolt diameter")) = "1 1/2""" OrElse CSRuleVariableValue(NewRule, New RuleVariable("QV4_Hardware_DeadboltdiameterAnswer", RuleVariableTypes.String, WindowInfo.QV4_Hardware_DeadboltdiameterAnswer, RuleSections.None, "Hardware", "Deadbolt diameter")) = "2 1/8""" Then
            ' Enter the Rule Variable substitution (based on CAD Q/A)
            TempVar = GetWindowQuestionCurrentFloatValue(tCurrentAssemblyInfo, "Hardware", "Deadbolt diameter")
            RetVal = TempVar
            AddHistoryLogEntryVirtualFunctionRule(55509, RetVal, AssemblyID, InstructionID, -1, -1,BomHistoryActions.HistoryActionSet,BomHistoryTargets.HistoryTargetAttributeValue,"Get Question Float Value (Window)",New String(){"Hardware", "Deadbolt diameter"})
        End If

        NewRule.SetMainProperties(55506, 0, 220, 0, 0, 0)

        ' This fires only for "Other (inches)". The diameter then comes from the separate "Other
        ' Deadbolt Diameter" question.
        If CSRuleVariableValue(NewRule, New RuleVariable("QV4_Hardware_DeadboltdiameterAnswer", RuleVariableTypes.String, WindowInfo.QV4_Hardware_DeadboltdiameterAnswer, RuleSections.None, "Hardware", "Deadbolt diameter")) = "Other (inches)" Then
            ' Enter the Rule Variable substitution (based on CAD Q/A)
            TempVar = GetWindowQuestionCurrentFloatValue(tCurrentAssemblyInfo, "Hardware", "Other Deadbolt Diameter")
            RetVal = TempVar
            AddHistoryLogEntryVirtualFunctionRule(55506, RetVal, AssemblyID, InstructionID, -1, -1,BomHistoryActions.HistoryActionSet,BomHistoryTargets.HistoryTargetAttributeValue,"Get Question Float Value (Window)",New String(){"Hardware", "Other Deadbolt Diameter"})
        End If

        ' This returns the value of the last rule that fired, or String.Empty if none did.
        Return RetVal

    End Function

    Private Function GetWindowInstructionValue_Case221(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Each rule after the Bore Height either replaces or subtracts from RetVal, so the order
        ' of the blocks matters.
        Dim RetVal As String = String.Empty ' A string to hold the Instruction temp value, or we return an "Error" value
        ' (function assumption is we want to return a value)

        ' Declare the Parameter variables
        Dim CurrentWindow As AWindow   ' The window that we are currently working in
        Dim CurrentWrapping As MIREVELWrapping
        Dim CurrentGrlleApp As AGrilleApp

        CurrentWindow = SourceWindow    ' Get the window that we are currently using (invoked from)

        ' Local Variables
        CurrentWrapping = Nothing
        CurrentGrlleApp = Nothing

        ' Scope this pointer to the parent wrap and grille app, but, window is always set
        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrlleApp = CurrentWindow.Grilleapp

        Dim NewRule As New BOMRule          ' Instantiate a new rule object

        NewRule.Window = CurrentWindow          ' pass in the current window
        NewRule.Wrapping = CurrentWrapping      ' pass in the found wrapping
        NewRule.GrilleApp = CurrentGrlleApp     ' pass in the found grille app

        Dim TempVar As String = String.Empty                ' Temp String variable to hold values
        Dim TempString As String = String.Empty             ' Temp String variable to hold string to analyze
        Dim TempFormula As String = String.Empty            ' Temp String variable to formula value

        ' Rule Variable/Value declarations, this allows use to set what is done with each variable
        ' like, set to blank/delete that variable, or replace existing value with a prefix or suffix
        Dim RuleVariableAction As String = String.Empty

        Dim Value1 As Single = 0.0
        Dim Value2 As Single = 0.0
        Dim TempResult As Single

        Dim Rule_Name As String = ""

        Dim bUseRuleWizard As Boolean

        Dim WindowInfo As New WindowInfo_WNAIV221(CurrentWindow)
        Dim tCurrentAssemblyInfo As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        bUseRuleWizard = TRUE

        If bUseRuleWizard Then

            ' The Bore Height of the current assembly is the starting value that the later rules
            ' subtract from. It always runs because bUseRuleWizard is set to True just before.
            TempVar = GetOtherAssemblyInstructionValue(tCurrentAssemblyInfo, "Current Assembly", "Bore Height")
            RetVal = TempVar
            AddHistoryLogEntryVirtualFunctionRule(57689, RetVal, AssemblyID, InstructionID, -1, -1,BomHistoryActions.HistoryActionSet,BomHistoryTargets.HistoryTargetAttributeValue,"Get Other Assembly Instruction Value",New String(){"Current Assembly", "Bore Height"})
        End If

        ' This is set before the condition because the condition's CSRuleVariableValue call
        ' receives NewRule.
        NewRule.SetMainProperties(7199, 0, 221, 0, 0, 0)

        ' The standard offset lookup applies only when the bore requirements answer is not
        ' "Custom". Custom bores use the center-to-center distance further down instead.
        If Not (CSRuleVariableValue(NewRule, New RuleVariable("QV2_Hardware_BoreRequirementsAnswer", RuleVariableTypes.String, WindowInfo.QV2_Hardware_BoreRequirementsAnswer, RuleSections.None, "Hardware", "Bore Requirements")) = "Custom") Then
            NewRule.SetLookupProperties(57, 77, "Hardware Bore Dead Bolt Offset")

            ' Enter the Rule Variable substitution (based on CAD Q/A)
            TempVar = CSRuleVariableValue(NewRule, New RuleVariable("QV2_Hardware_BoreRequirementsAnswer", RuleVariableTypes.String, WindowInfo.QV2_Hardware_BoreRequirementsAnswer, RuleSections.All, "Hardware", "Bore Requirements"))
            TempFormula = TempVar
            ' Finate the lookup table according to the formula
            TempString = DataAccess.LookupAttribute(TempFormula, String.Empty, String.Empty, "77")

            ' Subtract-from pattern. If both strings parse, the result is Bore Height minus the
            ' offset, e.g. 36 - 2.375 = 33.625. If only RetVal parses, the lookup text replaces
            ' it. If RetVal is empty, an m_sError message naming the rule replaces it. If RetVal
            ' is non-empty but not numeric, it is kept unchanged.
            If FormatAsSingle(RetVal, Value1) Then
                If FormatAsSingle(TempString, Value2) Then
                    TempResult = Value1 - Value2
                    RetVal = SingleToString((TempResult))
                Else
                    RetVal = TempString
                End If
            ElseIf RetVal.Length = 0 Then
                RetVal = String.Format(m_sError, "7199", "subtract from")
            End If

            ' HistorySubFromSet records that this value came from a subtraction rather than a
            ' plain assignment.
            AddHistoryLogEntryLookupTableRule(7199, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.HistorySubFromSet, BomHistoryTargets.HistoryTargetAttributeValue, "Hardware Bore Dead Bolt Offset")

        End If

        NewRule.SetMainProperties(55507, 0, 221, 0, 0, 0)

        ' AndAlso binds tighter than OrElse, so this reads (primary Custom AndAlso distance > 0)
        ' OrElse (semi-active Custom AndAlso distance > 0). AndAlso also means CDbl runs only once
        ' an answer is "Custom"; CDbl throws if the distance answer is not numeric.
        If CSRuleVariableValue(NewRule, New RuleVariable("QV2_Hardware_BoreRequirementsAnswer", RuleVariableTypes.String, WindowInfo.QV2_Hardware_BoreRequirementsAnswer, RuleSections.None, "Hardware", "Bore Requirements")) = "Custom" AndAlso CDbl(CSRuleVariableValue(NewRule, New RuleVariable("QV3_Hardware_CentertoCenterdistanceinchesFloatValue", RuleVariableTypes.String, WindowInfo.QV3_Hardware_CentertoCenterdistanceinchesFloatValue, RuleSections.None, "Hardware", "Center to Center distance (inches)"))) > 0 OrElse CSRuleVariableValue(NewRule, New RuleVariable("QV4_Hardware_SemiActivePanelBoreRequirementsAnswer", RuleVariableTypes.String, WindowInfo.QV4_Hardware_SemiActivePanelBoreRequirementsAnswer, RuleSections.None, "Hardware", "Semi Active Panel Bore Requirements")) = "Custom" AndAlso CDbl(CSRuleVariableValue(NewRule, New RuleVariable("QV3_Hardware_CentertoCenterdistanceinchesFloatValue", RuleVariableTypes.String, WindowInfo.QV3_Hardware_CentertoCenterdistanceinchesFloatValue, RuleSections.None, "Hardware", "Center to Center distance (inches)"))) > 0 Then
            ' Enter the Rule Variable substitution (based on CAD Q/A)
            TempVar = GetWindowQuestionCurrentFloatValue(tCurrentAssemblyInfo, "Hardware", "Center to Center distance (inches)")
            TempFormula = TempVar
            ' Finate the lookup table according to the formula
            If FormatAsSingle(RetVal, Value1) Then
                If FormatAsSingle(TempFormula, Value2) Then
                    TempResult = Value1 - Value2
                    RetVal = SingleToString((TempResult))
                Else
                    RetVal = TempFormula
                End If
            ElseIf RetVal.Length = 0 Then
                RetVal = String.Format(m_sError, "55507", "subtract from")
            End If
            AddHistoryLogEntryVirtualFunctionRule(55507, RetVal, AssemblyID, InstructionID, -1, -1,BomHistoryActions.HistorySubFromSet,BomHistoryTargets.HistoryTargetAttributeValue,"Get Question Float Value (Window)",New String(){"Hardware", "Center to Center distance (inches)"})
        End If

        ' This block first resets RetVal to the Bore Height with rule 58430, so the results of
        ' rules 7199 and 55507 above are discarded whenever it runs. The semi-active offset (rule
        ' 58431) is then subtracted from that fresh height.
        If (AssemblyID <> 29) AndAlso (AssemblyID <> 48) AndAlso (AssemblyID <> 49) AndAlso (AssemblyID <> 15) AndAlso (AssemblyID <> 16) AndAlso (AssemblyID <> 164) AndAlso (AssemblyID <> 165) AndAlso (AssemblyID <> 166) Then
            If WindowInfo.CFNotSet_AcI621Cac Then
                WindowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomBOMValueConditionParam(tCurrentAssemblyInfo))
                WindowInfo.CFNotSet_AcI621Cac = FALSE
            End If

            bUseRuleWizard = (Not WindowInfo.CF_AcI621Cac)

            If bUseRuleWizard Then
                ' Enter the Rule Variable substitution (based on CAD Q/A)
                TempVar = GetOtherAssemblyInstructionValue(tCurrentAssemblyInfo, "Current Assembly", "Bore Height")
                RetVal = TempVar
                AddHistoryLogEntryVirtualFunctionRule(58430, RetVal, AssemblyID, InstructionID, -1, -1,BomHistoryActions.HistoryActionSet,BomHistoryTargets.HistoryTargetAttributeValue,"Get Other Assembly Instruction Value",New String(){"Current Assembly", "Bore Height"})
                ' The main and lookup properties for rule 58431 are set only after rule 58430 has
                ' logged the Bore Height. This way the lookup variable is evaluated under rule
                ' 58431.
                NewRule.SetMainProperties(58431, 0, 221, 0, 0, 0)
                NewRule.SetLookupProperties(372, 433, "Hardware Bore Dead Bolt Offset Semi Active")

                ' Enter the Rule Variable substitution (based on CAD Q/A)
                TempVar = CSRuleVariableValue(NewRule, New RuleVariable("QV4_Hardware_SemiActivePanelBoreRequirementsAnswer", RuleVariableTypes.String, WindowInfo.QV4_Hardware_SemiActivePanelBoreRequirementsAnswer, RuleSections.All, "Hardware", "Semi Active Panel Bore Requirements"))
                TempFormula = TempVar
                ' Finate the lookup table according to the formula
                TempString = DataAccess.LookupAttribute(TempFormula, String.Empty, String.Empty, "433")

                If FormatAsSingle(RetVal, Value1) Then
                    If FormatAsSingle(TempString, Value2) Then
                        TempResult = Value1 - Value2
                        RetVal = SingleToString((TempResult))
                    Else
                        RetVal = TempString
                    End If
                ElseIf RetVal.Length = 0 Then
                    RetVal = String.Format(m_sError, "58431", "subtract from")
                End If

                AddHistoryLogEntryLookupTableRule(58431, RetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.HistorySubFromSet, BomHistoryTargets.HistoryTargetAttributeValue, "Hardware Bore Dead Bolt Offset Semi Active")
            End If

        End If

        ' This must precede the condition, which evaluates rule variables through NewRule.
        NewRule.SetMainProperties(58432, 0, 221, 0, 0, 0)

        ' The excluded assembly IDs must match the list at the semi-active block and the fallback
        ' below. The custom condition is evaluated only after the ID and answer tests pass.
        bUseRuleWizard = ((AssemblyID <> 29) AndAlso (AssemblyID <> 48) AndAlso (AssemblyID <> 49) AndAlso (AssemblyID <> 15) AndAlso (AssemblyID <> 16) AndAlso (AssemblyID <> 164) AndAlso (AssemblyID <> 165) AndAlso (AssemblyID <> 166) AndAlso (CSRuleVariableValue(NewRule, New RuleVariable("QV2_Hardware_BoreRequirementsAnswer", RuleVariableTypes.String, WindowInfo.QV2_Hardware_BoreRequirementsAnswer, RuleSections.None, "Hardware", "Bore Requirements")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(NewRule, New RuleVariable("QV3_Hardware_CentertoCenterdistanceinchesFloatValue", RuleVariableTypes.String, WindowInfo.QV3_Hardware_CentertoCenterdistanceinchesFloatValue, RuleSections.None, "Hardware", "Center to Center distance (inches)"))) > 0))

        If bUseRuleWizard Then
            If WindowInfo.CFNotSet_AcI621Cac Then
                WindowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomBOMValueConditionParam(tCurrentAssemblyInfo))
                WindowInfo.CFNotSet_AcI621Cac = FALSE
            End If

            bUseRuleWizard = (Not WindowInfo.CF_AcI621Cac)
        End If

        ' The semi-active answer is tried only when the primary test fails. If the cached
        ' condition is already true, this path also ends false.
        If Not bUseRuleWizard Then
            bUseRuleWizard = ((AssemblyID <> 48) AndAlso (AssemblyID <> 29) AndAlso (AssemblyID <> 49) AndAlso (AssemblyID <> 15) AndAlso (AssemblyID <> 16) AndAlso (AssemblyID <> 164) AndAlso (AssemblyID <> 165) AndAlso (AssemblyID <> 166) AndAlso (CSRuleVariableValue(NewRule, New RuleVariable("QV4_Hardware_SemiActivePanelBoreRequirementsAnswer", RuleVariableTypes.String, WindowInfo.QV4_Hardware_SemiActivePanelBoreRequirementsAnswer, RuleSections.None, "Hardware", "Semi Active Panel Bore Requirements")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(NewRule, New RuleVariable("QV3_Hardware_CentertoCenterdistanceinchesFloatValue", RuleVariableTypes.String, WindowInfo.QV3_Hardware_CentertoCenterdistanceinchesFloatValue, RuleSections.None, "Hardware", "Center to Center distance (inches)"))) > 0))

            If bUseRuleWizard Then
                If WindowInfo.CFNotSet_AcI621Cac Then
                    WindowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomBOMValueConditionParam(tCurrentAssemblyInfo))
                    WindowInfo.CFNotSet_AcI621Cac = FALSE
                End If

                bUseRuleWizard = (Not WindowInfo.CF_AcI621Cac)
            End If
        End If

        ' Rule 58432 subtracts the center-to-center distance from whatever RetVal holds at this
        ' point. That can be the value left by 55507 or the reset value from the semi-active
        ' block.
        If bUseRuleWizard Then
            ' Enter the Rule Variable substitution (based on CAD Q/A)
            TempVar = GetWindowQuestionCurrentFloatValue(tCurrentAssemblyInfo, "Hardware", "Center to Center distance (inches)")
            TempString = TempVar
            If FormatAsSingle(RetVal, Value1) Then
                If FormatAsSingle(TempString, Value2) Then
                    TempResult = Value1 - Value2
                    RetVal = SingleToString((TempResult))
                Else
                    RetVal = TempString
                End If
            ElseIf RetVal.Length = 0 Then
                RetVal = String.Format(m_sError, "58432", "subtract from")
            End If
            AddHistoryLogEntryVirtualFunctionRule(58432, RetVal, AssemblyID, InstructionID, -1, -1,BomHistoryActions.HistorySubFromSet,BomHistoryTargets.HistoryTargetAttributeValue,"Get Question Float Value (Window)",New String(){"Hardware", "Center to Center distance (inches)"})
        End If

        ' This returns Bore Height less any offsets and distances applied, or an error or lookup
        ' text when parsing failed.
        Return RetVal

    End Function

End Class
