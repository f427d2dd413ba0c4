Imports WeltaRia.VsaPKLibrary
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.PKLibrary.dSourceTableAdapters

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

#Region "Window Part ID Rules"

    ''' <summary>
    ''' Gets the Window Part ID Value for Case 486.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case486_R85836(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC486) As String

    ' Builds the RV code in a fixed order: prefix with base colour and "PIC", then a jamb depth
    ' code, then a sill marker, then a side letter. Each step appends to rc and logs the partial
    ' code under its own rule id, so the history shows the code growing step by step.
    Dim sLookupResult as String = String.Empty
    Dim stringValue as String = String.Empty

        'Looking at the code the if statement returned none of it's conditions
        Dim bRuleReturnValue as Boolean = True

        ' This is always True, so the prefix, base colour code and "PIC" are always written first,
        ' and every later suffix appends to them.
        If bRuleReturnValue Then

            'This is returning the current result a value for our Window Part ID
            stringValue = "RV__"
            ' rc is replaced, not appended, so the caller's incoming value is discarded. That is
            ' why this history entry uses Equals while every later step uses Concatenate.
            rc = stringValue
            AddHistoryLogEntryStandardValueRule(85823, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.WindowPartID, "RV__")
            'This lookup uses a value for it's table, attribute, and/or its attribute value we will need to use the lookup methods with these values
            oRule.SetMainProperties(85824, 0, 0, 486, 0, 0)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The same oRule object carries each rule's settings. SetMainProperties and
            ' SetLookupProperties must therefore stay ahead of the evaluation they configure.
            sLookupResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
            ' The attribute id "450" matches the second argument given to SetLookupProperties
            ' above, so change both together.
            stringValue = DataAccess.LookupAttribute(sLookupResult, String.Empty, String.Empty, "450")
            rc = rc + stringValue
            AddHistoryLogEntryLookupTableRule(85824, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "Slider PVC Base Color Code")
            stringValue = "PIC"
            rc = rc + stringValue
            AddHistoryLogEntryStandardValueRule(85825, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "PIC")
        End If

        'This is returning the current result adding it on to the end of the Window Part ID
        oRule.SetMainProperties(85834, 0, 0, 0, 0, 0)
        ' R85834 runs when the jamb width is answered and is not "Other (Jamb Extension
        ' Included)". It also runs for Other with one of the three fixed 10 to 10 1/2 inch
        ' extensions, or for Other with Custom and an overall width above 9.75. AndAlso binds
        ' tighter than OrElse, so each group pairs as written. CDbl on the custom width is only
        ' reached after "Custom" has matched.
        bRuleReturnValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) <> "Unanswered" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) = "10 1/4"" (Extended to Interior)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) = "10 1/2"" Extended to Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV6_Frame_CustomJambOverallWidthFloatValue, RuleSections.Product, "Frame", "Custom Jamb Overall Width"))) > 9.75)
        If bRuleReturnValue Then
            rc = GetWindowPartIDValue_Case486_R85834(AssemblyID, PartID, rc, oRule, winProps)
        End If

        'This is returning the current result adding it on to the end of the Window Part ID
        oRule.SetMainProperties(85835, 0, 0, 0, 0, 0)
        ' This covers the rest of the Other case: any extension except the three fixed ones and
        ' Custom, or Custom at 9.75 or less. A width of exactly 9.75 lands here and not in R85834,
        ' so at most one of the two sub-rules runs. An "Unanswered" jamb width matches neither
        ' rule, and no depth code is added.
        bRuleReturnValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) <> "10"" (Extended to Interior)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) <> "10 1/4"" (Extended to Interior)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) <> "10 1/2"" Extended to Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) <> "Custom" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV6_Frame_CustomJambOverallWidthFloatValue, RuleSections.Product, "Frame", "Custom Jamb Overall Width"))) <= 9.75)
        If bRuleReturnValue Then
            rc = GetWindowPartIDValue_Case486_R85835(AssemblyID, PartID, rc, oRule, winProps)
        End If

        'This is returning the current result adding it on to the end of the Window Part ID
        oRule.SetMainProperties(85830, 0, 0, 486, 0, 0)
        ' This rule and the next test the same sill answer with <> and =, so exactly one of "-" or
        ' "U" is appended.
        bRuleReturnValue = CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_SillTypeAnswer", RuleVariableTypes.Answer, winProps.QV8_Frame_SillTypeAnswer, RuleSections.Product, "Frame", "Sill Type")) <> "All PVC Sill"
        If bRuleReturnValue Then
            stringValue = "-"
            rc = rc + stringValue
            AddHistoryLogEntryStandardValueRule(85830, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "-")
        End If

        'This is returning the current result adding it on to the end of the Window Part ID
        oRule.SetMainProperties(85831, 0, 0, 486, 0, 0)
        bRuleReturnValue = CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_SillTypeAnswer", RuleVariableTypes.Answer, winProps.QV8_Frame_SillTypeAnswer, RuleSections.Product, "Frame", "Sill Type")) = "All PVC Sill"
        If bRuleReturnValue Then
            stringValue = "U"
            rc = rc + stringValue
            AddHistoryLogEntryStandardValueRule(85831, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "U")
        End If

        'This is returning the current result a value for our Window Part ID
        bRuleReturnValue = AssemblyID = 127
        ' The line above compares AssemblyID with 127, because VB reads the second "=" as
        ' equality. Only 127 adds "L" and only 128 adds "R"; any other assembly gets no side
        ' letter. For example, a non-PVC sill on assembly 127 ends as RV__, base code, PIC, depth
        ' code, "-L".
        If bRuleReturnValue Then
            stringValue = "L"
            rc = rc + stringValue
            AddHistoryLogEntryStandardValueRule(85832, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "L")
        End If

        'This is returning the current result a value for our Window Part ID
        bRuleReturnValue = AssemblyID = 128
        If bRuleReturnValue Then
            stringValue = "R"
            rc = rc + stringValue
            AddHistoryLogEntryStandardValueRule(85833, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "R")
        End If

        return rc

    End Function

    ''' <summary>
    ''' Gets the Window Part ID Value for Case 486.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case486_R85834(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC486) As String

    ' Appends the slider jamb depth code, looked up from the base jamb depth alone.
    Dim sLookupResult as String = String.Empty
    Dim stringValue as String = String.Empty


        'This is returning the current result adding it on to the end of the Window Part ID
        oRule.SetMainProperties(85826, 0, 0, 486, 0, 0)
        ' True unless the jamb width is Other with a Custom extension; otherwise rc is returned
        ' unchanged.
        Dim bRuleReturnValue As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) <> "Custom")
        If bRuleReturnValue Then
            'This lookup uses a value for it's table, attribute, and/or its attribute value we will need to use the lookup methods with these values
            oRule.SetLookupProperties(390, 454, "Frame Jamb Depth Code (Slider)")
            sLookupResult = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BaseJambDepthAnswer", RuleVariableTypes.Answer, winProps.QV7_Frame_BaseJambDepthAnswer, RuleSections.Lookup, "Frame", "Base Jamb Depth"))
            ' "454" matches the attribute id given to SetLookupProperties above.
            stringValue = DataAccess.LookupAttribute(sLookupResult, String.Empty, String.Empty, "454")
            rc = rc + stringValue
            AddHistoryLogEntryLookupTableRule(85826, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "Frame Jamb Depth Code (Slider)")
        End If

        return rc

    End Function

    ''' <summary>
    ''' Gets the Window Part ID Value for Case 486.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case486_R85835(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC486) As String

    ' Appends the depth code for extended jambs, then a size suffix taken from the custom overall
    ' width.
    Dim sLookupResult as String = String.Empty
    Dim sTable as String = String.Empty
    Dim stringValue as String = String.Empty


        'This is returning the current result adding it on to the end of the Window Part ID
        oRule.SetMainProperties(85827, 0, 0, 486, 0, 0)
        Dim bRuleReturnValue As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Product, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Product, "Frame", "Other Jamb Extension Width")) <> "Custom")
        If bRuleReturnValue Then
            'This lookup uses a value for it's table, attribute, and/or its attribute value we will need to use the lookup methods with these values
            oRule.SetLookupProperties(431, 523, "Frame Jamb Depth Code (Slider and Extensions)")
            sLookupResult = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BaseJambDepthAnswer", RuleVariableTypes.Answer, winProps.QV7_Frame_BaseJambDepthAnswer, RuleSections.Lookup, "Frame", "Base Jamb Depth"))
            ' The extension width answer is passed as the second lookup key, so this code depends
            ' on both the base jamb depth and the extension width. "523" matches
            ' SetLookupProperties above.
            sTable = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Lookup, "Frame", "Other Jamb Extension Width"))
            stringValue = DataAccess.LookupAttribute(sLookupResult, sTable, String.Empty, "523")
            rc = rc + stringValue
            AddHistoryLogEntryLookupTableRule(85827, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "Frame Jamb Depth Code (Slider and Extensions)")
        End If

        'This is returning the current result adding it on to the end of the Window Part ID
        oRule.SetMainProperties(85828, 0, 0, 486, 0, 0)
        ' A width above 10.25 up to and including 11.25 appends "11", and a width above 11.25
        ' appends "13". The ranges do not overlap, so at most one suffix is added. For example,
        ' 10.5 and 11.25 give "11", 12 gives "13", and 10.25 or less gives neither. Both tests run
        ' every time this function runs, whatever the extension answer.
        bRuleReturnValue = CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV6_Frame_CustomJambOverallWidthFloatValue, RuleSections.Product, "Frame", "Custom Jamb Overall Width"))) > 10.25 AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV6_Frame_CustomJambOverallWidthFloatValue, RuleSections.Product, "Frame", "Custom Jamb Overall Width"))) <= 11.25
        If bRuleReturnValue Then
            stringValue = "11"
            rc = rc + stringValue
            AddHistoryLogEntryStandardValueRule(85828, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "11")
        End If

        'This is returning the current result adding it on to the end of the Window Part ID
        oRule.SetMainProperties(85829, 0, 0, 486, 0, 0)
        bRuleReturnValue = CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV6_Frame_CustomJambOverallWidthFloatValue, RuleSections.Product, "Frame", "Custom Jamb Overall Width"))) > 11.25
        If bRuleReturnValue Then
            stringValue = "13"
            rc = rc + stringValue
            AddHistoryLogEntryStandardValueRule(85829, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "13")
        End If


        return rc

    End Function

    ''' <summary>
    ''' Gets the Window Part ID Value for Case 486.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case486_R85838(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC486) As String

    ' Builds the TV code: prefix, interior aluminium colour code, "PITV", then a side suffix.
    ' Unlike the RV code it has no jamb or sill steps.
    Dim sLookupResult as String = String.Empty
    Dim stringValue as String = String.Empty

        'Looking at the code the if statement returned none of it's conditions
        Dim bRuleReturnValue as Boolean = True

        If bRuleReturnValue Then

            'This is returning the current result a value for our Window Part ID
            stringValue = "TV__"
            ' As in the RV code, rc is replaced, so the incoming value is discarded and the
            ' history records Equals.
            rc = stringValue
            AddHistoryLogEntryStandardValueRule(85837, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.WindowPartID, "TV__")
            'This lookup uses a value for it's table, attribute, and/or its attribute value we will need to use the lookup methods with these values
            oRule.SetMainProperties(85839, 0, 0, 486, 0, 0)
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            sLookupResult = CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV9_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Lookup, "Base Color", "Interior Aluminum Base Color"))
            ' "453" matches the attribute id given to SetLookupProperties above.
            stringValue = DataAccess.LookupAttribute(sLookupResult, String.Empty, String.Empty, "453")
            rc = rc + stringValue
            AddHistoryLogEntryLookupTableRule(85839, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "Slider Aluminum Interior Color Code Simplified")
            stringValue = "PITV"
            rc = rc + stringValue
            AddHistoryLogEntryStandardValueRule(85840, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "PITV")
        End If

        'This is returning the current result a value for our Window Part ID
        bRuleReturnValue = AssemblyID = 127
        ' The line above is a comparison, not an assignment. The side suffix carries its own
        ' hyphen here because no sill marker comes before it. Assembly 127 gives "-L", 128 gives
        ' "-R", and any other assembly ends at "PITV".
        If bRuleReturnValue Then
            stringValue = "-L"
            rc = rc + stringValue
            AddHistoryLogEntryStandardValueRule(85841, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "-L")
        End If

        'This is returning the current result a value for our Window Part ID
        bRuleReturnValue = AssemblyID = 128
        If bRuleReturnValue Then
            stringValue = "-R"
            rc = rc + stringValue
            AddHistoryLogEntryStandardValueRule(85842, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.WindowPartID, "-R")
        End If

        return rc

    End Function

#End Region

End Class
