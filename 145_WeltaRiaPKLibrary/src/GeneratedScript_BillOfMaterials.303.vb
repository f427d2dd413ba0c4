' Computes bill-of-materials instruction values for a window, with one private function for each
' instruction case (842, 843, 835 and 1064), each returning the value as a string. Each case
' function builds a BOMRule and a BOMLookupRoutineAttributes from the source window and assembly.
' It then seeds the value from a custom function, a question answer or another assembly's
' instruction, and adjusts it through helper functions named after rule numbers, which take and
' return the running value as rc. Numeric steps parse the running text and a constant to Single,
' add or subtract, and format the result back to text, and each step writes a history log entry
' with its rule number and action. A per-case WindowInfo object caches the AcI1062Cregular custom
' condition behind its CFNotSet flag, so within these methods the condition is evaluated at most
' once per call chain.
Option Strict Off
Option Explicit On
Imports ZALDETIA.Data
Imports System

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowInstructionValue Functions"

    ''' <summary>
    ''' Chooses a slider-extension code by assembly. Assembly 217 takes the
    ''' GetSliderExtensionCodeSill custom value and any other assembly takes GetSliderExtensionCode.
    ''' For non-217 assemblies that value is then overwritten with "P" when the AcI1062Cregular
    ''' condition is false. For example, assembly 100 with the condition false returns "P" and logs
    ''' rules 69705 and 82456, while assembly 217 never reaches the condition.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case842(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim NewInstructionValue As String = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oAGrilleApp As AGrilleApp = Nothing

        oVSAWrapping = oWindow.ParentWrapping
        oAGrilleApp = oWindow.Grilleapp

        Dim oRule As New BOMRule()

        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oAGrilleApp

        Dim CustomValue As String = String.Empty
        Dim SubRuleIfValue As Boolean = False
        Dim winProps As New WindowInfo_WNAIV842(oWindow)

        ' The attributes object bundles the source window and assembly ID, and it is what every
        ' custom value and custom condition call here receives.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' This test and the one below are exact complements, so exactly one of the two custom
        ' values is fetched per call.
        If AssemblyID <> 217 Then
            CustomValue = CustomBOMValue("GetSliderExtensionCode", New CustomBOMValueParam(oAttributes))
            NewInstructionValue = CustomValue
            Me.AddHistoryLogEntryCustomFunctionRule(69705, NewInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddOrSet, BomHistoryTargets.InstructionValue, "GetSliderExtensionCode")
        End If

        If AssemblyID = 217 Then
            CustomValue = CustomBOMValue("GetSliderExtensionCodeSill", New CustomBOMValueParam(oAttributes))
            NewInstructionValue = CustomValue
            Me.AddHistoryLogEntryCustomFunctionRule(70817, NewInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddOrSet, BomHistoryTargets.InstructionValue, "GetSliderExtensionCodeSill")
        End If

        ' The condition is fetched lazily: while the CFNotSet flag is set, the custom condition is
        ' evaluated and the flag is cleared, so later tests on the same winProps reuse the cached
        ' result.
        If AssemblyID <> 217 Then
            If winProps.CFNotSet_AcI1062Cregular = True Then
                winProps.cf_AcI1062Cregular = CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1062Cregular = False
            End If
            ' Runs after the custom value was assigned, so "P" replaces the slider code rather
            ' than the reverse; swapping the blocks would change the returned value.
            If winProps.cf_AcI1062Cregular = False Then
                CustomValue = "P"
                NewInstructionValue = CustomValue
                Me.AddHistoryLogEntryStandardValueRule(82456, NewInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddOrSet, BomHistoryTargets.InstructionValue, "P")
            End If
        End If

        Return NewInstructionValue
    End Function


    ''' <summary>
    ''' Returns the current assembly's "Interior Extension Depth" instruction adjusted by material,
    ''' series and jamb-depth rules. For a start of 4.0, a material other than "Wood Inside", the
    ''' condition false and series 22, the trace is 4.0 - 0.250 + 0.125 = 3.875. With series 18
    ''' instead, 4.0 - 0.250 gives 3.75, and rule 82485 then adds 0.125 for 3.875.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1064(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim NewInstructionValue As String = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oAGrilleApp As AGrilleApp = Nothing

        oVSAWrapping = oWindow.ParentWrapping
        oAGrilleApp = oWindow.Grilleapp

        Dim oRule As New BOMRule()

        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oAGrilleApp

        Dim CustomValue As String = String.Empty
        Dim SubRuleIfValue As Boolean = False
        ' The same winProps instance is handed to every R helper, so the condition cached on it is
        ' shared across the whole chain.
        Dim winProps As New WindowInfo_WNAIV1064(oWindow)
        Dim AsValue As Single = 0
        Dim AsMathValue As Single = 0


        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' SubRuleIfValue is set to True just before the test, so the seed step runs on every call
        ' and replaces the empty starting value.
        SubRuleIfValue = True
        If SubRuleIfValue = True Then
            CustomValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Extension Depth")
            NewInstructionValue = CustomValue
            Me.AddHistoryLogEntryVirtualFunctionRule(82460, NewInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddOrSet, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Extension Depth")
        End If

        ' oRule is passed into CSRuleVariableValue, so its main properties are set to the current
        ' rule number before each group of lookups; later SetMainProperties calls overwrite them.
        oRule.SetMainProperties(82465, 0, 0, 0, 0, 0)

        ' Any answer other than "Wood Inside" takes the deduction path, including "PVC Capped
        ' Inside". That answer also satisfies the test at rule 85201 below, so it can receive both
        ' the deduction and the later 0.125 addition.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Interior Frame Material")) <> "Wood Inside" Then
            NewInstructionValue = GetWindowInstructionValue_Case1064_R82465(AssemblyID, InstructionID, NewInstructionValue, oRule, winProps, oAttributes)
        End If

        ' Series 18 adds 0.125 whatever the material, and it does so after the deductions above.
        If winProps.iSeriesID = 18 Then
            CustomValue = "0.125"
            ' This is the shared arithmetic pattern. If the running value parses, the constant is
            ' parsed and added; if the constant fails to parse, the running value is replaced by
            ' the constant text. A non-empty running value that does not parse is left as it is,
            ' and an empty one becomes m_sError formatted with the rule number and the verb.
            If FormatAsSingle(NewInstructionValue, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue + AsMathValue

                    NewInstructionValue = SingleToString(AsValue)
                Else
                    NewInstructionValue = CustomValue

                End If
            ElseIf NewInstructionValue.Length = 0 Then
                ' An empty value cannot be added to, so it becomes error text naming rule 82485
                ' and "add to" instead of a number.
                NewInstructionValue = String.Format(m_sError, "82485", "add to")

            End If
            ' The entry is written whether the addition happened, was skipped or produced error
            ' text, and it records the constant "0.125" with the AppendToInstructionValue action.
            Me.AddHistoryLogEntryStandardValueRule(82485, NewInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "0.125")
        End If

        oRule.SetMainProperties(85201, 0, 0, 0, 0, 0)
        ' CSRuleVariableValue may be called twice for the same variable; OrElse skips the second
        ' call when the first already equals "Wood Inside".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Interior Frame Material")) = "Wood Inside" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Window, "Frame", "Interior Frame Material")) = "PVC Capped Inside" Then
            NewInstructionValue = GetWindowInstructionValue_Case1064_R85201(AssemblyID, InstructionID, NewInstructionValue, oRule, winProps, oAttributes)
        End If

        Return NewInstructionValue
    End Function

    ''' <summary>
    ''' Splits the deduction on the cached AcI1062Cregular condition. True subtracts 0.125 twice
    ''' through rule 82466, and false subtracts 0.250 and may add back 0.125 through rule 82464.
    ''' Both tests read the same cached value, so exactly one branch runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1064_R82465(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1064, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        If winProps.CFNotSet_AcI1062Cregular = True Then
            winProps.cf_AcI1062Cregular = CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI1062Cregular = False
        End If

        If winProps.cf_AcI1062Cregular = True Then
            rc = GetWindowInstructionValue_Case1064_R82466(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' The flag was already cleared above and R82466 does not touch it, so this block makes no
        ' second CustomCondition call and the cached value decides the branch.
        If winProps.CFNotSet_AcI1062Cregular = True Then
            winProps.cf_AcI1062Cregular = CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI1062Cregular = False
        End If

        If winProps.cf_AcI1062Cregular = False Then
            rc = GetWindowInstructionValue_Case1064_R82464(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Subtracts 0.125 twice, logged as rules 82461 and 82467; for example, 4.0 becomes 3.875 and
    ''' then 3.75. An empty input becomes error text in the first step, and the second step leaves
    ''' that text unchanged if it fails to parse.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1064_R82466(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1064, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim AsValue As Single = 0
        Dim AsMathValue As Single = 0
        Dim CustomValue As String = String.Empty
        Dim SubRuleIfValue As Boolean = False

        SubRuleIfValue = True
        If SubRuleIfValue = True Then
            CustomValue = "0.125"
            If FormatAsSingle(rc, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue - AsMathValue

                    rc = SingleToString(AsValue)
                Else
                    rc = CustomValue

                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "82461", "subtract from")

            End If
            ' Logged with RemoveFromInstructionValue, the action used by every subtraction step in
            ' this file.
            AddHistoryLogEntryStandardValueRule(82461, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveFromInstructionValue, BomHistoryTargets.InstructionValue, "0.125")
        End If

        ' A second identical deduction that works on the result of the first, so the net change
        ' for a numeric input is 0.250.
        SubRuleIfValue = True
        If SubRuleIfValue = True Then
            CustomValue = "0.125"
            If FormatAsSingle(rc, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue - AsMathValue

                    rc = SingleToString(AsValue)
                Else
                    rc = CustomValue

                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "82467", "subtract from")

            End If
            AddHistoryLogEntryStandardValueRule(82467, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveFromInstructionValue, BomHistoryTargets.InstructionValue, "0.125")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Subtracts 0.250 (rule 82462) and then adds 0.125 (rule 89408) for series 21 to 24 only.
    ''' Those series end 0.125 below the input and all others end 0.250 below, so 4.0 gives 3.875 or
    ''' 3.75.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1064_R82464(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1064, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim AsValue As Single = 0
        Dim AsMathValue As Single = 0
        Dim CustomValue As String = String.Empty
        Dim SubRuleIfValue As Boolean = False

        SubRuleIfValue = True
        If SubRuleIfValue = True Then
            CustomValue = "0.250"
            If FormatAsSingle(rc, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue - AsMathValue

                    rc = SingleToString(AsValue)
                Else
                    rc = CustomValue

                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "82462", "subtract from")

            End If
            AddHistoryLogEntryStandardValueRule(82462, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveFromInstructionValue, BomHistoryTargets.InstructionValue, "0.250")
        End If

        ' Reads the series ID cached on winProps and tests the four IDs 21, 22, 23 and 24 one by
        ' one.
        If (winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24) Then
            CustomValue = "0.125"
            If FormatAsSingle(rc, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue + AsMathValue

                    rc = SingleToString(AsValue)
                Else
                    rc = CustomValue

                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "89408", "add to")

            End If
            AddHistoryLogEntryStandardValueRule(89408, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "0.125")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Adds 0.125 only when the series is neither 1 nor 18 and the "Base Jamb Depth" answer equals
    ''' the expected text exactly; otherwise rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1064_R85201(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1064, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim AsValue As Single = 0
        Dim AsMathValue As Single = 0
        Dim CustomValue As String = String.Empty
        Dim SubRuleIfValue As Boolean = False

        oRule.SetMainProperties(85200, 0, 1064, 0, 0, 0)
        ' The doubled quote in "5 3/8""" is the VB escape for one quote character, so the compared
        ' text ends in an inch mark. The series tests come first, and AndAlso skips the answer
        ' lookup for series 1 and 18.
        If (winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BaseJambDepthAnswer", RuleVariableTypes.Text, winProps.QV3_Frame_BaseJambDepthAnswer, RuleSections.Window, "Frame", "Base Jamb Depth")) = "5 3/8""") Then
            CustomValue = "0.125"
            If FormatAsSingle(rc, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue + AsMathValue

                    rc = SingleToString(AsValue)
                Else
                    rc = CustomValue

                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "85200", "add to")

            End If
            AddHistoryLogEntryStandardValueRule(85200, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "0.125")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Returns the result of the custom function named by the literal "CountStringOccurence842|L"
    ''' for every window and assembly. The If True block always runs and logs rule 69777.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case843(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim NewInstructionValue As String = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oAGrilleApp As AGrilleApp = Nothing

        oVSAWrapping = oWindow.ParentWrapping
        oAGrilleApp = oWindow.Grilleapp

        Dim oRule As New BOMRule()

        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oAGrilleApp

        Dim CustomValue As String = String.Empty


        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' The whole literal, including the text after the bar, is passed unchanged as the
            ' custom function name.
            CustomValue = CustomBOMValue("CountStringOccurence842|L", New CustomBOMValueParam(oAttributes))
            NewInstructionValue = CustomValue
            Me.AddHistoryLogEntryCustomFunctionRule(69777, NewInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddOrSet, BomHistoryTargets.InstructionValue, "CountStringOccurence842|L")
        End If

        Return NewInstructionValue
    End Function


    ''' <summary>
    ''' Builds a jamb extension width. It starts from one of two "Frame" float answers chosen by the
    ''' "Jamb Width" and "Other Jamb Extension Width" answers. It then deducts either 4.875 or the
    ''' base jamb depth plus 0.3125, and applies the series 18 and 5 3/8 jamb-depth additions. A
    ''' custom overall width of 10.0 with assembly 100, the condition true and series 18 gives 10.0
    ''' - 4.875 + 0.125 = 5.25.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case835(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim NewInstructionValue As String = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oAGrilleApp As AGrilleApp = Nothing

        oVSAWrapping = oWindow.ParentWrapping
        oAGrilleApp = oWindow.Grilleapp

        Dim oRule As New BOMRule()

        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oAGrilleApp

        Dim CustomValue As String = String.Empty
        Dim winProps As New WindowInfo_WNAIV835(oWindow)
        Dim AsValue As Single = 0
        Dim AsMathValue As Single = 0


        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        oRule.SetMainProperties(82469, 0, 835, 0, 0, 0)

        ' The custom width applies only when the jamb width answer is "Other (Jamb Extension
        ' Included)" and the extension width answer is "Custom". The float is then read from the
        ' "Custom Jamb Overall Width" question.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Text, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) = "Custom" Then
            CustomValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Jamb Overall Width")
            NewInstructionValue = CustomValue
            Me.AddHistoryLogEntryVirtualFunctionRule(82469, NewInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddOrSet, BomHistoryTargets.InstructionValue, "Get Question Float Value (Window)", "Frame", "Custom Jamb Overall Width")
        End If

        oRule.SetMainProperties(82471, 0, 835, 0, 0, 0)
        ' This uses the same jamb width answer as the previous rule, but requires an extension
        ' width that is neither "Custom" nor "Unanswered", and reads that extension width as a
        ' float. The two rules cannot both match, so at most one seeds the value; if neither
        ' matches it stays empty, and R82474 or R89409 would turn it into error text.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Window, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Text, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) <> "Custom" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Text, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width")) <> "Unanswered" Then
            CustomValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Other Jamb Extension Width")
            NewInstructionValue = CustomValue
            Me.AddHistoryLogEntryVirtualFunctionRule(82471, NewInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddOrSet, BomHistoryTargets.InstructionValue, "Get Question Float Value (Window)", "Frame", "Other Jamb Extension Width")
        End If

        ' For assemblies other than 217 with the condition true, 4.875 is deducted; this path and
        ' the one below never both run.
        If AssemblyID <> 217 Then
            If winProps.CFNotSet_AcI1062Cregular = True Then
                winProps.cf_AcI1062Cregular = CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1062Cregular = False
            End If
            If winProps.cf_AcI1062Cregular = True Then
                NewInstructionValue = GetWindowInstructionValue_Case835_R82474(AssemblyID, InstructionID, NewInstructionValue, oRule, winProps, oAttributes)
            End If
        End If

        ' Needed because, for assembly 217, the block above is skipped and the condition has not
        ' yet been evaluated; for other assemblies the flag is already cleared and the cached
        ' value is reused.
        If winProps.CFNotSet_AcI1062Cregular = True Then
            winProps.cf_AcI1062Cregular = CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI1062Cregular = False
        End If

        ' Assembly 217 takes this path whatever the condition returns, so it never receives the
        ' 4.875 deduction.
        If winProps.cf_AcI1062Cregular = False OrElse AssemblyID = 217 Then
            NewInstructionValue = GetWindowInstructionValue_Case835_R82472(AssemblyID, InstructionID, NewInstructionValue, oRule, winProps, oAttributes)
        End If

        ' Applied after whichever deduction path ran; empty or non-numeric values are handled by
        ' the same arithmetic pattern, with rule 82486 in the error text.
        If winProps.iSeriesID = 18 Then
            CustomValue = "0.125"
            If FormatAsSingle(NewInstructionValue, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue + AsMathValue

                    NewInstructionValue = SingleToString(AsValue)
                Else
                    NewInstructionValue = CustomValue

                End If
            ElseIf NewInstructionValue.Length = 0 Then
                NewInstructionValue = String.Format(m_sError, "82486", "add to")

            End If
            Me.AddHistoryLogEntryStandardValueRule(82486, NewInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "0.125")
        End If

        oRule.SetMainProperties(85202, 0, 835, 0, 0, 0)
        ' This is the same 0.125 addition as rule 85200 in case 1064, logged as 85202; unlike
        ' there, it is tested for every frame material.
        If winProps.iSeriesID <> 18 AndAlso winProps.iSeriesID <> 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_BaseJambDepthAnswer", RuleVariableTypes.Text, winProps.QV5_Frame_BaseJambDepthAnswer, RuleSections.Window, "Frame", "Base Jamb Depth")) = "5 3/8""" Then
            CustomValue = "0.125"
            If FormatAsSingle(NewInstructionValue, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue + AsMathValue

                    NewInstructionValue = SingleToString(AsValue)
                Else
                    NewInstructionValue = CustomValue

                End If
            ElseIf NewInstructionValue.Length = 0 Then
                NewInstructionValue = String.Format(m_sError, "85202", "add to")

            End If
            Me.AddHistoryLogEntryStandardValueRule(85202, NewInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "0.125")
        End If

        Return NewInstructionValue
    End Function

    ''' <summary>
    ''' Deducts the fixed 4.875 under rule 82473; 10.0 becomes 5.125, and an empty input becomes
    ''' error text naming rule 82473.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case835_R82474(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV835, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim AsValue As Single = 0
        Dim AsMathValue As Single = 0
        Dim CustomValue As String = String.Empty
        Dim SubRuleIfValue As Boolean = False

        SubRuleIfValue = True
        If SubRuleIfValue = True Then
            CustomValue = "4.875"
            If FormatAsSingle(rc, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue - AsMathValue

                    rc = SingleToString(AsValue)
                Else
                    rc = CustomValue

                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "82473", "subtract from")

            End If
            AddHistoryLogEntryStandardValueRule(82473, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveFromInstructionValue, BomHistoryTargets.InstructionValue, "4.875")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Routes on series: 21 to 24 go to R89411 and every other series goes to R89409. The two tests
    ''' are exact complements, so exactly one helper runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case835_R82472(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV835, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then
            rc = GetWindowInstructionValue_Case835_R89409(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            rc = GetWindowInstructionValue_Case835_R89411(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Deducts the current assembly's "Base Jamb Depth" instruction and then 0.3125, logged as
    ''' rules 82470 and 82468. With rc at 10.0 and a base depth of 4.5, 10.0 - 4.5 = 5.5 and then
    ''' 5.5 - 0.3125 = 5.1875.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case835_R89409(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV835, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim AsValue As Single = 0
        Dim AsMathValue As Single = 0
        Dim CustomValue As String = String.Empty
        Dim SubRuleIfValue As Boolean = False

        SubRuleIfValue = True
        If SubRuleIfValue = True Then
            ' The subtrahend here is text from another instruction rather than a constant. If it
            ' fails to parse while rc parses, rc is replaced by that text and the 0.3125 step then
            ' works on it.
            CustomValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Base Jamb Depth")
            If FormatAsSingle(rc, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue - AsMathValue

                    rc = SingleToString(AsValue)
                Else
                    rc = CustomValue

                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "82470", "subtract from")

            End If
            AddHistoryLogEntryVirtualFunctionRule(82470, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveFromInstructionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Base Jamb Depth")

            ' Works on whatever the first step left, so error text from an empty input passes
            ' through unchanged if it does not parse, and is still logged under 82468.
            CustomValue = "0.3125"
            If FormatAsSingle(rc, AsValue) Then
                If FormatAsSingle(CustomValue, AsMathValue) Then
                    AsValue = AsValue - AsMathValue

                    rc = SingleToString(AsValue)
                Else
                    rc = CustomValue

                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "82468", "subtract from")

            End If
            AddHistoryLogEntryStandardValueRule(82468, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveFromInstructionValue, BomHistoryTargets.InstructionValue, "0.3125")
        End If

        Return rc
    End Function

#End Region

End Class
