' Computes bill-of-materials instruction values for windows by passing a running string value
' through ordered rules, where each rule may replace the value or adjust it arithmetically. Each
' case entry point builds a BOMRule carrying the window, its parent wrapping and grille app,
' together with a per-case window info object and lookup attributes. It then runs the value
' through rule helpers or inline steps and returns it. Before most rule checks,
' oRule.SetMainProperties tags the rule ID and case number so that CSRuleVariableValue is
' evaluated in that rule's context. Every applied step writes a history log entry holding the
' value it produced, so the step order shapes both the result and the audit trail.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Applies the case 575 direct-set sidelite rules to the incoming rc and returns it. The rules
    ''' run in a fixed order, and later rules build on earlier ones. Full Lite takes Panel Height
    ''' and adds 0.3125, PVC Direct Set takes Panel Height and subtracts 2.875, and any other answer
    ''' takes a lookup-table value. For example, a Panel Height of 30 becomes 30.3125 for Full Lite
    ''' and 27.125 for PVC Direct Set.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case575_R64861(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                       ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV575, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim defaultValue As String = String.Empty  '/ Used for Supporting instruction default value.
        ' These receive the parsed running value and operand in each arithmetic step below; their
        ' values carry no meaning between steps.
        Dim nLeftValue As Single = 0, nRightValue As Single = 0
        Dim sSupportingInstructionName As String = ""

        oRule.SetMainProperties(49405, 0, 575, 0, 0, 0)
        ' Rule 49405 replaces rc outright and discards any incoming value. It must run before rule
        ' 49756, which adds to the result.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type", "Direct Set Sidelite Options")) = "Full Lite" Then
            defaultValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Panel Height")
            rc = defaultValue
            AddHistoryLogEntryVirtualFunctionRule(49405, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.currentValue, "Get Other Assembly Instruction Value", "Current Assembly", "Panel Height")
        End If

        oRule.SetMainProperties(65531, 0, 575, 0, 0, 0)
        ' Like rule 49405, this replaces rc with Panel Height, but for the PVC Direct Set answer.
        ' Rule 65600 below then adjusts it.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set" Then
            defaultValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Panel Height")
            rc = defaultValue
            AddHistoryLogEntryVirtualFunctionRule(65531, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.currentValue, "Get Other Assembly Instruction Value", "Current Assembly", "Panel Height")
        End If

        oRule.SetMainProperties(49756, 0, 575, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type", "Direct Set Sidelite Options")) = "Full Lite" Then
            defaultValue = "0.3125"
            ' There are four outcomes. If both rc and the operand parse, rc becomes the sum. If
            ' only rc parses, rc becomes the operand text. If rc does not parse and is empty, rc
            ' becomes m_sError filled with the rule ID and the verb. A non-empty unparseable rc is
            ' left unchanged. The history entry is written in all of these cases.
            If FormatAsSingle(rc, nLeftValue) Then
                If FormatAsSingle(defaultValue, nRightValue) Then
                    nLeftValue += nRightValue
                    rc = SingleToString(nLeftValue)
                Else
                    rc = defaultValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "49756", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(49756, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add_To, BomHistoryTargets.currentValue, "0.3125")
        End If

        oRule.SetMainProperties(65600, 0, 575, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set" Then
            defaultValue = "2.875"
            ' Uses the same parse-and-fallback pattern as rule 49756 but subtracts, so a Panel
            ' Height of 30 becomes 27.125. An empty unparseable rc becomes the rule 65600 error
            ' message.
            If FormatAsSingle(rc, nLeftValue) Then
                If FormatAsSingle(defaultValue, nRightValue) Then
                    nLeftValue -= nRightValue
                    rc = SingleToString(nLeftValue)
                Else
                    rc = defaultValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "65600", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(65600, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract_From, BomHistoryTargets.currentValue, "2.875")
        End If

        oRule.SetMainProperties(49684, 0, 575, 0, 0, 0)
        ' This matches every answer other than the two handled above, including Other. For Other,
        ' the lookup value set here is then overwritten by rule 57339.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set" AndAlso
         CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type", "Direct Set Sidelite Options")) <> "Full Lite" Then
            ' Switches oRule to lookup table 333, attribute 380. The answer is then read under
            ' RuleSections.Lookup, and its text is the key passed to DataAccess.LookupAttribute.
            oRule.SetLookupProperties(333, 380, "Glass Direct Set Sidelite Glass Size")
            sSupportingInstructionName = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Lookup, "Unit Type", "Direct Set Sidelite Options"))
            defaultValue = DataAccess.LookupAttribute(sSupportingInstructionName, String.Empty, String.Empty, "380")
            rc = defaultValue
            AddHistoryLogEntryLookupTableRule(49684, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.currentValue, "Glass Direct Set Sidelite Glass Size")
        End If

        oRule.SetMainProperties(57339, 0, 575, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type", "Direct Set Sidelite Options")) = "Other" Then
            ' Replaces rc, including the lookup result from rule 49684, with the value
            ' DecreaseWindowDimensionValue returns for Frame Height and .9375.
            defaultValue = DecreaseWindowDimensionValue(oAttributes, "Frame Height", ".9375")
            rc = defaultValue
            AddHistoryLogEntryVirtualFunctionRule(57339, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.currentValue, "Decrease Dimension Value (Window)", "Frame Height", ".9375")
            ' The rule context switches to 57338 inside the same Other branch. As a result, the
            ' subtraction only ever applies to the value rule 57339 has just set.
            oRule.SetMainProperties(57338, 0, 575, 0, 0, 0)
            defaultValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Unit Type", "Height of Mull Post (Floor to Center of Mull Post)")
            ' Subtracts the mull-post height answer. For example, 79.0625 minus 40 gives 39.0625.
            ' If the answer does not parse, rc becomes the answer text.
            If FormatAsSingle(rc, nLeftValue) Then
                If FormatAsSingle(defaultValue, nRightValue) Then
                    nLeftValue -= nRightValue
                    rc = SingleToString(nLeftValue)
                Else
                    rc = defaultValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "57338", "subtract from")
            End If
            AddHistoryLogEntryVirtualFunctionRule(57338, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract_From, BomHistoryTargets.currentValue, "Get Question Float Value (Window)", "Unit Type", "Height of Mull Post (Floor to Center of Mull Post)")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Ignores the incoming rc and always returns the Frame Height dimension, because bRtn is fixed
    ''' at True. The history entry is logged under rule 68716.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case575_R68717(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                       ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV575, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim defaultValue As String = String.Empty  '/ Used for Supporting instruction default value.
        Dim bRtn As Boolean = True

        If bRtn Then
            defaultValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = defaultValue
            AddHistoryLogEntryVirtualFunctionRule(68716, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.currentValue, "Get Dimension Value (Window)", "Frame Height")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Computes the case 771 value from the current assembly's glass spacer length, height and
    ''' depth, then scales it. The chain is length times height times depth, doubled for a Triple -
    ''' Sealed Unit glazing method, then divided by 144, divided by 0.1334907 and multiplied by
    ''' 1.05. For example, with a non-triple unit, 10 × 0.5 × 0.25 = 1.25, then 1.25 / 144 ≈
    ''' 0.0086806, then / 0.1334907 ≈ 0.0650274, then × 1.05 ≈ 0.0682788.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case771(ByVal SourceWindow As WeltaRia.AWindow, _
                                                             ByVal AssemblyID As Integer, _
                                                             ByVal InstructionID As Integer) As String
        '/ ========================================================================================================
        Dim defaultValue As String = String.Empty      '/ Used for Supporting instruction default value.
        Dim nLeft As Single
        Dim nRight As Single
        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim Apl As WeltaRia.AGrilleApp = Nothing

        ' oRule carries the window, its wrapping and its grille app, and it is what
        ' CSRuleVariableValue receives for the glazing-method check below.
        wrap = w.ParentWrapping()
        Apl = w.Grilleapp()
        Dim oRule As New BOMRule()                           '/ A BOMRule object used to store the main properties.
        oRule.Window = w                                        '/ The current window.
        oRule.Wrapping = wrap                                   '/ Current wrapping.
        oRule.GrilleApp = Apl

        Dim returnValue As String = String.Empty

        '/ --------------------------------------------------------------------------------------------------
        '/    Initializations and Declarations
        '/ --------------------------------------------------------------------------------------------------
        nLeft = 0
        nRight = 0
        Dim bRtn As Boolean


        ' winProps supplies the glazing-method answer tested by rule 67308.
        Dim winProps As WindowInfo_WNAIV771 = New WindowInfo_WNAIV771(w)

        '/ --------------------------------------------------------------------------------------------------
        '/    GetGlassSpacerLength()
        '/
        '/  Usage:
        '/    GetWindowInstructionValue_Case771() -> GetGlassSpacerLength()
        '/
        '/  Release:
        '/    1.0B2
        '/
        '/  Inputs:
        '/    oAttributes (object) - Contains the GrilleApp, Assembly and Instruction values.
        '/
        '/  Return:
        '/    String containing the glass spacer length.
        '/
        '/ --------------------------------------------------------------------------------------------------
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' bRtn is forced to True, so the spacer chain always runs, and returnValue always starts
        ' from Glass Spacer Length.
        bRtn = True
        If bRtn Then
            defaultValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Spacer Length")
            returnValue = defaultValue
            AddHistoryLogEntryVirtualFunctionRule(67309, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.currentValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Spacer Length")



            defaultValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Spacer Height")
            ' Multiplies by Glass Spacer Height using the same parse-and-fallback pattern as the
            ' other steps. If the height does not parse, returnValue becomes the height text. If
            ' the length was empty and unparseable, returnValue becomes the rule 67310 error
            ' message.
            If FormatAsSingle(returnValue, nLeft) Then
                If FormatAsSingle(defaultValue, nRight) Then
                    nLeft *= nRight
                    returnValue = SingleToString(nLeft)
                Else
                    returnValue = defaultValue
                End If
            ElseIf returnValue.Length = 0 Then
                returnValue = String.Format(m_sError, "67310", "multiply by")
            End If
            AddHistoryLogEntryVirtualFunctionRule(67310, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply_By, BomHistoryTargets.currentValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Spacer Height")



            ' Multiplies by Glass Spacer Depth. When all three spacer values parse, returnValue is
            ' their product. If an earlier step left an unparseable text, that text passes through
            ' unchanged.
            defaultValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Spacer Depth")
            If FormatAsSingle(returnValue, nLeft) Then
                If FormatAsSingle(defaultValue, nRight) Then
                    nLeft *= nRight
                    returnValue = SingleToString(nLeft)
                Else
                    returnValue = defaultValue
                End If
            ElseIf returnValue.Length = 0 Then
                returnValue = String.Format(m_sError, "72023", "multiply by")
            End If
            AddHistoryLogEntryVirtualFunctionRule(72023, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply_By, BomHistoryTargets.currentValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Spacer Depth")
        End If

        oRule.SetMainProperties(67308, 0, 771, 0, 0, 0)
        ' The product is doubled only when the glazing method answer is exactly Triple - Sealed
        ' Unit; any other answer leaves it unchanged. For example, 1.25 becomes 2.5.
        bRtn = CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Answer, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Window, "Glass", "Glazing Method")) = "Triple - Sealed Unit"
        If bRtn Then
            defaultValue = "2"                                      '/ Multiply by two
            If FormatAsSingle(returnValue, nLeft) Then
                If FormatAsSingle(defaultValue, nRight) Then
                    nLeft *= nRight
                    returnValue = SingleToString(nLeft)
                Else
                    returnValue = defaultValue
                End If
            ElseIf returnValue.Length = 0 Then
                returnValue = String.Format(m_sError, "67308", "multiply by")
            End If
            AddHistoryLogEntryStandardValueRule(67308, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply_By, BomHistoryTargets.currentValue, "2")
        End If


        ' bRtn is reset to True, so the three scaling steps run whatever the glazing answer was.
        ' They always follow any doubling.
        bRtn = True
        If bRtn Then
            defaultValue = "144"                                      '/ Divide by 144
            ' Divides by 144 under rule 72020. For example, 1.25 becomes about 0.0086806, and 2.5
            ' after doubling becomes about 0.0173611.
            If FormatAsSingle(returnValue, nLeft) Then
                If FormatAsSingle(defaultValue, nRight) Then
                    nLeft /= nRight
                    returnValue = SingleToString(nLeft)
                Else
                    returnValue = defaultValue
                End If
            ElseIf returnValue.Length = 0 Then
                returnValue = String.Format(m_sError, "72020", "divide by")
            End If
            AddHistoryLogEntryStandardValueRule(72020, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide_By, BomHistoryTargets.currentValue, "144")

            defaultValue = "0.1334907"
            ' Divides by 0.1334907 under rule 67329. A non-numeric running value is kept as is, or
            ' replaced by the error message if it is empty.
            If FormatAsSingle(returnValue, nLeft) Then
                If FormatAsSingle(defaultValue, nRight) Then
                    nLeft /= nRight
                    returnValue = SingleToString(nLeft)
                Else
                    returnValue = defaultValue
                End If
            ElseIf returnValue.Length = 0 Then
                returnValue = String.Format(m_sError, "67329", "divide by")
            End If
            AddHistoryLogEntryStandardValueRule(67329, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide_By, BomHistoryTargets.currentValue, "0.1334907")

            defaultValue = "1.05"                                     '/ Add 5%
            ' Multiplies by 1.05 under rule 72021, raising the value by 5 percent. For example,
            ' 0.0650274 becomes about 0.0682788. This is the last step before the value is
            ' returned.
            If FormatAsSingle(returnValue, nLeft) Then
                If FormatAsSingle(defaultValue, nRight) Then
                    nLeft *= nRight
                    returnValue = SingleToString(nLeft)
                Else
                    returnValue = defaultValue
                End If
            ElseIf returnValue.Length = 0 Then
                returnValue = String.Format(m_sError, "72021", "multiply by")
            End If
            AddHistoryLogEntryStandardValueRule(72021, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply_By, BomHistoryTargets.currentValue, "1.05")
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Selects the case 773 rule set from the window's sPType. R70262 runs when sPType contains
    ''' Sliding, compared case-insensitively. R70267 runs when sPType is empty, null or lacks
    ''' Sliding. Because the two tests are complements, exactly one of them runs. For assembly 73,
    ''' R74744 then applies further rules to that value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case773(ByVal SourceWindow As WeltaRia.AWindow, _
                                                             ByVal AssemblyID As Integer, _
                                                             ByVal InstructionID As Integer) As String
        '/ ========================================================================================================
        Dim returnValue As String = String.Empty
        Dim w As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim Apl As WeltaRia.AGrilleApp = Nothing

        wrap = w.ParentWrapping()
        Apl = w.Grilleapp()
        Dim oRule As New BOMRule()                           '/ A BOMRule object used to store the main properties.
        oRule.Window = w                                        '/ The current window.
        oRule.Wrapping = wrap                                   '/ Current wrapping.
        oRule.GrilleApp = Apl

        '/ --------------------------------------------------------------------------------------------------
        '/    Initializations and Declarations
        '/ --------------------------------------------------------------------------------------------------
        Dim bRtn As Boolean
        Dim winProps As WindowInfo_WNAIV773 = New WindowInfo_WNAIV773(w)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' String.IsNullOrEmpty guards the IndexOf call, so a null sPType falls through to the
        ' non-sliding branch instead of raising.
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            returnValue = GetWindowInstructionValue_Case773_R70262(AssemblyID, InstructionID, returnValue, oRule, winProps, oAttributes)
        End If

        ' This is the exact complement of the test above. For example, a window whose sPType is
        ' sliding sash takes only R70262, and one with no sPType takes only R70267.
        If String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            returnValue = GetWindowInstructionValue_Case773_R70267(AssemblyID, InstructionID, returnValue, oRule, winProps, oAttributes)
        End If


        ' R74744 receives whatever the sliding or non-sliding rule produced; the running value
        ' itself started out as an empty string. Any other assembly ID returns that value
        ' unchanged.
        bRtn = (AssemblyID = 73)
        If bRtn Then
            returnValue = GetWindowInstructionValue_Case773_R74744(AssemblyID, InstructionID, returnValue, oRule, winProps, oAttributes)
        End If


        Return returnValue
    End Function

End Class
