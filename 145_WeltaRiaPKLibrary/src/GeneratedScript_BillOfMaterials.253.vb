' Computes bill-of-materials instruction values for custom window cases and returns them as
' strings: a sill code from "1" to "4", a sill extension or sill-to-brickmould length, a jamb
' width with a brickmould allowance, and overall width and height. Each case method puts the
' source window, its parent wrapping and its grille app into a BOMRule, builds a per-case
' WindowInfo object from the window, and applies its rules top to bottom. A later matching rule
' replaces, or for the jamb allowances adds to, the value an earlier rule left. Cases 517 and 802
' pass the running value to helper methods that return it, possibly changed. Every rule that fires
' writes a BOM history log entry with its rule number and the value it produced.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Custom Windows"
#Region "Case 517 - SillExtHTV"
    ''' <summary>
    ''' Returns the SillExtHTV code by picking one of two rule sets from the unit's Mulling
    ''' Construction Method answer. Non-modular units go through R57725, which tests base product
    ''' type together with configuration. "Box to Box - Modular" units go through R57730, which
    ''' tests product type alone. The two tests compare the same answer with opposite operators, so
    ''' for a consistent answer exactly one helper runs and its result is returned. rValue stays
    ''' empty only if neither branch runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case517(ByVal SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As String

        Dim rValue As String = String.Empty

        '============================================================================================================
        ' Cabinet
        '============================================================================================================
        Dim oWindow As AWindow = SourceWindow
        ' The wrapping and grille app start as Nothing and are then read from the window, so both
        ' follow whatever the window holds.
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        '============================================================================================================
        ' Create Z59 Record & Fill Class - This area is automatic
        '============================================================================================================
        Dim oRule As New BOMRule

        ' oRule carries the window, wrapping and grille app, and is passed to every
        ' CSRuleVariableValue call below.
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' winProps is built once from the window. It supplies the mulling answer tested here and
        ' the product type and configuration fields the helpers test.
        Dim winProps As New WindowInfo_WNAIV517(oWindow)

        '============================================================================================================
        ' Z59-R57725 09/29/16
        '============================================================================================================
        oRule.SetMainProperties(57725, 0, 0, 0, 0, 0)
        ' The rule number is set on oRule before the answer is evaluated. Any answer other than
        ' the modular text, including an empty one, takes the R57725 path.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.None, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular") Then
            rValue = GetWindowInstructionValue_Case517_R57725(AssemblyID, InstructionID, rValue, oRule, winProps)
        End If

        '============================================================================================================
        ' Z59-R57730 09/29/16
        '============================================================================================================
        oRule.SetMainProperties(57730, 0, 0, 0, 0, 0)
        ' rValue is handed to the helper, but each helper's first rule overwrites it
        ' unconditionally, so the incoming value never reaches the result.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.None, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular") Then
            rValue = GetWindowInstructionValue_Case517_R57730(AssemblyID, InstructionID, rValue, oRule, winProps)
        End If


        ' Returns the helper's code, or an empty string if neither test passed.
        Return rValue
    End Function

    ''' <summary>
    ''' Applies four rules in order, and the default rule comes first, so the result is "1" unless a
    ''' later rule matches. Checked pair by pair, the base type and configuration pairs listed under
    ''' "2", "3" and "4" never overlap, so at most one of them fires and each call logs at most two
    ''' entries. Example: a Slider in a BayWindow configuration fails the "2" and "3" tests, matches
    ''' "4", and returns "4". A SliderPlus with no configuration matches nothing after the default
    ''' and returns "1".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case517_R57725(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, rc As String, ByVal oRule As BOMRule, winProps As WindowInfo_WNAIV517) As String

        Dim rValue As String = String.Empty
        Dim bSatisfied As Boolean

        '============================================================================================================
        'Z59-R33325 09/29/16
        'CustomFunctionEvaluator<function name="@SillExtHTV == 1">
        '  <condition argument="1" method="is" value="" />
        '</function>
        '============================================================================================================
        bSatisfied = True
        ' The default rule always fires, so rc becomes "1" and is logged whatever value the caller
        ' passed in.
        If bSatisfied Then

            rValue = "1"

            rc = rValue 'set return value to value of deepest level called

            'Add to BOM History Log
            AddHistoryLogEntryStandardValueRule(33325, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "1")
        End If
        '============================================================================================================
        'Z59-R33327 09/29/16
        'CustomFunctionEvaluator<function name="@SillExtHTV == 2">
        '  <condition argument="2" method="is" value="" />
        '</function>
        '============================================================================================================
        bSatisfied = (((((winProps.iBasePType = ProductTypes.Slider AndAlso winProps.iPConf = ProductConfigurations.None)))))
        ' The tests form an OR chain: each later pair is checked only while no earlier pair has
        ' matched. Rule "2" covers Slider, PictureWindow and FixedWindow with no configuration,
        ' plus SliderPlus in BoxToBox.
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iBasePType = ProductTypes.SliderPlus AndAlso winProps.iPConf = ProductConfigurations.BoxToBox)))))
        End If
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iBasePType = ProductTypes.PictureWindow AndAlso winProps.iPConf = ProductConfigurations.None)))))
        End If
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iBasePType = ProductTypes.FixedWindow AndAlso winProps.iPConf = ProductConfigurations.None)))))
        End If
        ' A match replaces the default "1". The log entry records this rule number with the Set
        ' action on the return value.
        If bSatisfied Then

            rValue = "2"

            rc = rValue 'set return value to value of deepest level called

            'Add to BOM History Log
            AddHistoryLogEntryStandardValueRule(33327, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "2")
        End If
        '============================================================================================================
        'Z59-R33329 09/29/16
        'CustomFunctionEvaluator<function name="@SillExtHTV == 3">
        '  <condition argument="3" method="is" value="" />
        '</function>
        '============================================================================================================
        bSatisfied = (((((winProps.iBasePType = ProductTypes.Slider AndAlso winProps.iPConf = ProductConfigurations.BoxToBox)))))
        ' Rule "3" covers the BoxToBox forms of Slider, PictureWindow and FixedWindow, a
        ' SliderPlus in BayWindow, and a SliderPatioColumn with no configuration.
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iBasePType = ProductTypes.PictureWindow AndAlso winProps.iPConf = ProductConfigurations.BoxToBox)))))
        End If
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iBasePType = ProductTypes.FixedWindow AndAlso winProps.iPConf = ProductConfigurations.BoxToBox)))))
        End If
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iBasePType = ProductTypes.SliderPlus AndAlso winProps.iPConf = ProductConfigurations.BayWindow)))))
        End If
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iBasePType = ProductTypes.SliderPatioColumn AndAlso winProps.iPConf = ProductConfigurations.None)))))
        End If
        ' Because no pair here also appears under "2", reaching this point never overwrites a "2"
        ' with a "3".
        If bSatisfied Then

            rValue = "3"

            rc = rValue 'set return value to value of deepest level called

            'Add to BOM History Log
            AddHistoryLogEntryStandardValueRule(33329, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "3")
        End If
        '============================================================================================================
        'Z59-R33331 09/29/16
        'CustomFunctionEvaluator<function name="@SillExtHTV == 4">
        '  <condition argument="4" method="is" value="" />
        '</function>
        '============================================================================================================
        bSatisfied = (((((winProps.iBasePType = ProductTypes.FixedWindow AndAlso winProps.iPConf = ProductConfigurations.BayWindow)))))
        ' Rule "4" covers the BayWindow forms of FixedWindow, Slider and PictureWindow, and a Door
        ' with no configuration.
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iBasePType = ProductTypes.Slider AndAlso winProps.iPConf = ProductConfigurations.BayWindow)))))
        End If
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iBasePType = ProductTypes.PictureWindow AndAlso winProps.iPConf = ProductConfigurations.BayWindow)))))
        End If
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iBasePType = ProductTypes.Door AndAlso winProps.iPConf = ProductConfigurations.None)))))
        End If
        ' Being the last rule, a match here is final, but its pairs are disjoint from the earlier
        ' ones anyway.
        If bSatisfied Then

            rValue = "4"

            rc = rValue 'set return value to value of deepest level called

            'Add to BOM History Log
            AddHistoryLogEntryStandardValueRule(33331, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "4")
        End If

        ' rc holds the value of the last rule that fired, which is at least the default "1".
        Return rc

    End Function

    ''' <summary>
    ''' Uses the same default-first order as R57725, but tests iPType alone and ignores
    ''' configuration. Slider, PictureWindow and FixedWindow give "2", SliderPatioColumn gives "3",
    ''' Door gives "4", and any other type stays "1". Each test names a single type, so at most one
    ''' of the later rules fires. Example: a Door returns "4" after logging both the default rule
    ''' and the Door rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case517_R57730(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, rc As String, ByVal oRule As BOMRule, winProps As WindowInfo_WNAIV517) As String

        Dim rValue As String = String.Empty
        Dim bSatisfied As Boolean

        '============================================================================================================
        'Z59-R57726 09/29/16
        'CustomFunctionEvaluator<function name="@SillExtHTV == 1">
        '  <condition argument="1" method="is" value="" />
        '</function>
        '============================================================================================================
        bSatisfied = True
        ' The default fires unconditionally, discarding the incoming rc.
        If bSatisfied Then

            rValue = "1"

            rc = rValue 'set return value to value of deepest level called

            'Add to BOM History Log
            AddHistoryLogEntryStandardValueRule(57726, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "1")
        End If
        '============================================================================================================
        'Z59-R57727 09/29/16
        'CustomFunctionEvaluator<function name="@SillExtHTV == 2">
        '  <condition argument="2" method="is" value="" />
        '</function>
        '============================================================================================================
        bSatisfied = (((((winProps.iPType = ProductTypes.Slider)))))
        ' Any one of the three plain window types is enough; later types are tested only while
        ' earlier ones fail.
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iPType = ProductTypes.PictureWindow)))))
        End If
        If Not bSatisfied Then
            bSatisfied = (((((winProps.iPType = ProductTypes.FixedWindow)))))
        End If
        If bSatisfied Then

            rValue = "2"

            rc = rValue 'set return value to value of deepest level called

            'Add to BOM History Log
            AddHistoryLogEntryStandardValueRule(57727, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "2")
        End If
        '============================================================================================================
        'Z59-R57728 09/29/16
        'CustomFunctionEvaluator<function name="@SillExtHTV == 3">
        '  <condition argument="3" method="is" value="" />
        '</function>
        '============================================================================================================
        bSatisfied = (((((winProps.iPType = ProductTypes.SliderPatioColumn)))))
        ' A SliderPatioColumn cannot also satisfy the "2" test, so this never overrides a "2".
        If bSatisfied Then

            rValue = "3"

            rc = rValue 'set return value to value of deepest level called

            'Add to BOM History Log
            AddHistoryLogEntryStandardValueRule(57728, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "3")
        End If
        '============================================================================================================
        'Z59-R57729 09/29/16
        'CustomFunctionEvaluator<function name="@SillExtHTV == 4">
        '  <condition argument="4" method="is" value="" />
        '</function>
        '============================================================================================================
        bSatisfied = (((((winProps.iPType = ProductTypes.Door)))))
        ' Door is the only type that yields "4" on this path.
        If bSatisfied Then

            rValue = "4"

            rc = rValue 'set return value to value of deepest level called

            'Add to BOM History Log
            AddHistoryLogEntryStandardValueRule(57729, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "4")
        End If

        ' Returns the last value set, which is never empty because the default always fires.
        Return rc

    End Function
#End Region '#Case 517
#Region "Case 665 - SillExtendedToBrickmould"
    ''' <summary>
    ''' Returns the Frame / Sill Extension question as a float value rendered to a string, from one
    ''' unconditional rule. It logs the result as a virtual-function rule naming the question's
    ''' section and text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case665(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim rValue As String = String.Empty

        '============================================================================================================
        ' Cabinet
        '============================================================================================================
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        '============================================================================================================
        ' Create Z59 Record & Fill Class - This area is automatic
        '============================================================================================================
        Dim oRule As New BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '============================================================================================================
        ' Create History Log variable 
        '============================================================================================================
        Dim _LogValue As String = String.Empty

        '============================================================================================================
        ' Z59-R57199 03/10/17
        '============================================================================================================
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The If True block always runs, because this rule has no condition; the lookup result
        ' becomes the return value directly.
        With oAttributes
            If True Then
                _LogValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Sill Extension")
                rValue = _LogValue

                'Z59-PreVirtualFunction:GetWindowQuestionCurrentFloatValue
                AddHistoryLogEntryVirtualFunctionRule(57199, rValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "Get Question Float Value (Window)", "Frame", "Sill Extension")
            End If
        End With

        Return rValue


    End Function
    ''' <summary>
    ''' Builds a sill length in up to three steps, each replacing rValue. It starts from the overall
    ''' width custom value, switches to the brickmould tip-to-tip width when the sill is extended to
    ''' sit brickmould, and finally switches to the custom sill extension length when that length is
    ''' set to Custom. The custom-length rule is last, so it wins when both conditions hold.
    ''' Example: a window with both answers set returns the custom length and logs three history
    ''' entries.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case666(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim rValue As String = String.Empty

        '============================================================================================================
        ' Cabinet
        '============================================================================================================
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        '============================================================================================================
        ' Create Z59 Record & Fill Class - This area is automatic
        '============================================================================================================
        Dim oRule As New BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '============================================================================================================
        ' Create History Log variable 
        '============================================================================================================
        Dim _LogValue As String = String.Empty

        ' winProps supplies the two question answers that the conditional rules test.
        Dim winProps As New WindowInfo_WNAIV666(oWindow)

        '============================================================================================================
        ' Z59-R57200 03/10/17
        '============================================================================================================
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        With oAttributes
            If True Then
                ' The overall width is the fallback when neither later rule matches. It comes from
                ' the GetOverallWidth custom BOM value, is passed through unchanged, and is logged
                ' as a custom-function rule.
                _LogValue = CustomBOMValue("GetOverallWidth", New CustomBOMValueParam(oAttributes))
                rValue = _LogValue

                'Z59-PreVirtualFunction:CustomBOMValue
                AddHistoryLogEntryCustomFunctionRule(57200, rValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "GetOverallWidth")
            End If
        End With

        '============================================================================================================
        ' Z59-R59279 03/10/17
        '============================================================================================================
        oRule.SetMainProperties(59279, 0, 666, 0, 0, 0)
        ' Only this exact answer text replaces the overall width with the brickmould width; any
        ' other answer leaves the width in place.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillExtendedtositbrickmouldAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillExtendedtositbrickmouldAnswer, RuleSections.None, "Frame", "Sill Extended to sit brickmould")) = "Sill extended to sit brickmould") Then
            With oAttributes
                If True Then
                    _LogValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Brickmould Width (tip to tip)")
                    rValue = _LogValue

                    'Z59-PreVirtualFunction:GetWindowQuestionCurrentFloatValue
                    AddHistoryLogEntryVirtualFunctionRule(59279, rValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "Get Question Float Value (Window)", "Frame", "Brickmould Width (tip to tip)")
                End If
            End With
        End If
        '============================================================================================================
        ' Z59-R57201 03/10/17
        '============================================================================================================
        oRule.SetMainProperties(57201, 0, 666, 0, 0, 0)
        ' Checked after the brickmould rule, so a Custom length overrides either earlier value.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillExtensionLengthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_SillExtensionLengthAnswer, RuleSections.None, "Frame", "Sill Extension Length")) = "Custom") Then
            With oAttributes
                If True Then
                    _LogValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Sill Extension Length")
                    rValue = _LogValue

                    'Z59-PreVirtualFunction:GetWindowQuestionCurrentFloatValue
                    AddHistoryLogEntryVirtualFunctionRule(57201, rValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "Get Question Float Value (Window)", "Frame", "Custom Sill Extension Length")
                End If
            End With
        End If

        ' Returns the last value set; the overall width is always computed first, so an earlier
        ' step always supplies the starting point.
        Return rValue
    End Function
#End Region '#Case 665
#Region "Case 802 - JambWidthQuestion"
    ''' <summary>
    ''' Produces a jamb width in stages. It takes a base value from the Jamb Width question. That
    ''' value may be replaced by the custom overall width, or for sliding base types by the helper's
    ''' choice. It is then raised by a fixed brickmould allowance of 1.125 or 1.25 chosen by the
    ''' Brickmould or Nail Fin answer. The two allowance rules list disjoint answers, so at most one
    ''' allowance is added. Example: a base of 4.5625 with "PVC Brickmould, Ext Sill 1 1/4"" gives
    ''' 4.5625 + 1.125 = 5.6875, rendered by SingleToString.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case802(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim rValue As String = String.Empty

        '============================================================================================================
        ' Cabinet
        '============================================================================================================
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        '============================================================================================================
        ' Create Z59 Record & Fill Class - This area is automatic
        '============================================================================================================
        Dim oRule As New BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '============================================================================================================
        ' Create History Log variable 
        '============================================================================================================
        Dim _LogValue As String = String.Empty
        Dim sngTemp As Single = Nothing ' used by FormatAsSingle
        ' sngResult receives the current value before an allowance is added to it. It starts at
        ' zero for each call.
        Dim sngResult As Single = 0.0!

        ' winProps supplies the jamb, extension and brickmould answers and the base product type
        ' name.
        Dim winProps As New WindowInfo_WNAIV802(oWindow)

        '============================================================================================================
        ' Z59-R68064 03/10/17
        '============================================================================================================
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        With oAttributes
            If True Then
                ' The Jamb Width answer is the starting value for every product type.
                _LogValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Jamb Width")
                rValue = _LogValue

                'Z59-PreVirtualFunction:GetWindowQuestionCurrentFloatValue
                AddHistoryLogEntryVirtualFunctionRule(68064, rValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "Get Question Float Value (Window)", "Frame", "Jamb Width")
            End If
        End With
        '============================================================================================================
        ' Z59-R68065 03/10/17
        '============================================================================================================
        oRule.SetMainProperties(68065, 0, 802, 0, 0, 0)
        ' For the "Other (Jamb Extension Included)" answer, the custom overall width replaces the
        ' base value.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") Then
            With oAttributes
                If True Then
                    _LogValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Jamb Overall Width")
                    rValue = _LogValue

                    'Z59-PreVirtualFunction:GetWindowQuestionCurrentFloatValue
                    AddHistoryLogEntryVirtualFunctionRule(68065, rValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "Get Question Float Value (Window)", "Frame", "Custom Jamb Overall Width")
                End If
            End With
        End If
        '============================================================================================================
        ' Z59-R69184 03/10/17
        '============================================================================================================
        If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ' Only base product type names containing "Sliding", in any letter case, reach the
            ' helper, which replaces the value computed so far. A null or empty name skips it,
            ' because IsNullOrEmpty is tested before IndexOf.
            rValue = GetWindowInstructionValue_Case802_R69184(AssemblyID, InstructionID, rValue, oRule, winProps, oAttributes)
        End If

        '============================================================================================================
        ' Z59-R68066 03/10/17
        '============================================================================================================
        oRule.SetMainProperties(68066, 0, 802, 0, 0, 0)
        ' The brickmould answer is evaluated up to three times and stops at the first match. These
        ' PVC options add 1.125 to the current value.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4""") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""") Then
            _LogValue = "1.125"
            ' The addition happens only when FormatAsSingle accepts the current value into
            ' sngResult. If it accepts the value but not the constant, the constant replaces the
            ' value.
            If FormatAsSingle(rValue, sngResult) Then
                If FormatAsSingle(_LogValue, sngTemp) Then
                    sngResult += sngTemp
                    rValue = SingleToString(sngResult)
                Else
                    rValue = _LogValue
                End If
                'keep existing value
            ElseIf rValue.Length = 0 Then
                ' A value that FormatAsSingle rejects is kept as it is, except an empty one. An
                ' empty value becomes the error text from m_sError, filled with this rule number
                ' and "add to".
                rValue = String.Format(m_sError, "68066", "add to")
            End If

            ' The Add entry is logged whenever the answer matches, even when no addition took
            ' place.
            AddHistoryLogEntryStandardValueRule(68066, rValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Return, "1.125")
        End If
        '============================================================================================================
        ' Z59-R68067 03/10/17
        '============================================================================================================
        oRule.SetMainProperties(68067, 0, 802, 0, 0, 0)
        ' The wood and capped-wood options add 1.25 instead. None of these answers appears in the
        ' previous rule, so the two allowances never stack.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, 1 1/2""") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2""") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, Ext Sill 1 1/4""") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "2"" Wood Brickmould") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""") Then
            _LogValue = "1.25"
            ' The addition uses the same steps as the 1.125 rule, so a rejected non-empty value
            ' again passes through unchanged.
            If FormatAsSingle(rValue, sngResult) Then
                If FormatAsSingle(_LogValue, sngTemp) Then
                    sngResult += sngTemp
                    rValue = SingleToString(sngResult)
                Else
                    rValue = _LogValue
                End If
                'keep existing value
            ElseIf rValue.Length = 0 Then
                rValue = String.Format(m_sError, "68067", "add to")
            End If

            AddHistoryLogEntryStandardValueRule(68067, rValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Return, "1.25")
        End If


        ' Returns the adjusted width, the unadjusted width when no brickmould answer matched, or
        ' the error text.
        Return rValue
    End Function

    ''' <summary>
    ''' Re-derives the jamb width for sliding types from the two jamb answers, replacing rc. It
    ''' returns the Jamb Width answer when that answer is not "Other (Jamb Extension Included)". It
    ''' returns Other Jamb Extension Width when the answer is Other and the extension width is not
    ''' Custom. It returns Custom Jamb Overall Width when the answers are Other and Custom. These
    ''' conditions are complementary, so for consistent answers exactly one rule fires. Example: a
    ''' sliding window answered Other with a non-custom extension width returns the extension width,
    ''' replacing the custom overall width the caller had chosen.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case802_R69184(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, rc As String, ByVal oRule As BOMRule, winProps As WindowInfo_WNAIV802, oAttributes As BOMLookupRoutineAttributes) As String
        ' sValue holds the latest lookup result before it is copied into rc and logged.
        Dim sValue As String = String.Empty

        '============================================================================================================
        ' Z59-R69185 03/10/17
        '============================================================================================================
        oRule.SetMainProperties(69185, 0, 802, 0, 0, 0)
        ' This rule gives the same Jamb Width value the caller started from, so for such answers
        ' the sliding path leaves the base value unchanged.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)") Then
            With oAttributes
                If True Then
                    sValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Jamb Width")
                    rc = sValue

                    'Z59-PreVirtualFunction:GetWindowQuestionCurrentFloatValue
                    AddHistoryLogEntryVirtualFunctionRule(69185, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "Get Question Float Value (Window)", "Frame", "Jamb Width")
                End If
            End With
        End If
        '============================================================================================================
        ' Z59-R69183 03/10/17
        '============================================================================================================
        oRule.SetMainProperties(69183, 0, 802, 0, 0, 0)
        ' Both answers must match, so this rule fires only for Other with a non-custom extension
        ' width.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) <> "Custom") Then
            With oAttributes
                If True Then
                    sValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Other Jamb Extension Width")
                    rc = sValue

                    'Z59-PreVirtualFunction:GetWindowQuestionCurrentFloatValue
                    AddHistoryLogEntryVirtualFunctionRule(69183, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "Get Question Float Value (Window)", "Frame", "Other Jamb Extension Width")
                End If
            End With
        End If
        '============================================================================================================
        ' Z59-R69186 03/10/17
        '============================================================================================================
        oRule.SetMainProperties(69186, 0, 802, 0, 0, 0)
        ' This is the Custom counterpart of the previous rule; the two never fire together.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) = "Custom") Then
            With oAttributes
                If True Then
                    sValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Jamb Overall Width")
                    rc = sValue

                    'Z59-PreVirtualFunction:GetWindowQuestionCurrentFloatValue
                    AddHistoryLogEntryVirtualFunctionRule(69186, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "Get Question Float Value (Window)", "Frame", "Custom Jamb Overall Width")
                End If
            End With
        End If


        ' Returns rc, which is the caller's value only if none of the three conditions held.
        Return rc
    End Function
#End Region '#Case 802
#Region "Case 690 - Overallheight"
    ''' <summary>
    ''' Returns the overall height from the GetOverallHeight custom BOM value, with no condition. It
    ''' logs the result as a custom-function rule with its rule number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case690(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim rValue As String = String.Empty

        '============================================================================================================
        ' Cabinet
        '============================================================================================================
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        '============================================================================================================
        ' Create Z59 Record & Fill Class - This area is automatic
        '============================================================================================================
        Dim oRule As New BOMRule

        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        '============================================================================================================
        ' Create History Log variable 
        '============================================================================================================
        Dim _LogValue As String = String.Empty

        '============================================================================================================
        ' Z59-R60275 03/10/17
        '============================================================================================================
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        With oAttributes
            If True Then
                ' The custom value is taken as the result without conversion or adjustment.
                _LogValue = CustomBOMValue("GetOverallHeight", New CustomBOMValueParam(oAttributes))
                rValue = _LogValue

                'Z59-PreVirtualFunction:CustomBOMValue
                AddHistoryLogEntryCustomFunctionRule(60275, rValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Return, "GetOverallHeight")
            End If
        End With

        ' Returns whatever GetOverallHeight produced.
        Return rValue


    End Function
#End Region '#Case 690
#End Region 'Custom Windows
End Class
