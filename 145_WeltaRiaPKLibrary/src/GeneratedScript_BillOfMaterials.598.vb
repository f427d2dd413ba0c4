' Computes the text of window part instructions for a bill of materials, with one private function
' per instruction case, each returning the string that instruction should hold. Every step follows
' the same pattern. A condition decides whether a rule fires, and the rule then assigns, appends
' or subtracts from a running value. A history entry then records the rule number, the value after
' the step and the action taken. Cases 1046, 1047 and 1106 hand the whole value to a named custom
' routine, and case 417 builds a pull bar description from window answers. Case 1055 starts from
' "0", derives a depth from jamb answers and subtracts fixed allowances, then chains by assembly
' number into further subtraction methods that share a per-call cache of custom condition results.
Imports WeltaRia
Imports WeltaRia.ProductSpecific
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Value Methods Methods"

#Region "GetWindowPartInstructionValue_Case417_R85286"

    ''' <summary>
    ''' Builds a pull bar instruction in three steps: a fixed prefix, a style word chosen from the
    ''' window's Pull Bar Style answer, and the current Pull Bar Length question value. The first
    ''' step overwrites the incoming rc, so the caller's value never reaches the result. For
    ''' example, "Round Pull Bar" with a length answer of "24" yields "PULL BAR  ROUND 24", with two
    ''' spaces because the prefix and the style word each carry their own padding.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R85286(ByVal AssemblyID As Integer _
                                    , ByVal PartID As Integer _
                                    , ByVal InstructionID As Integer _
                                    , ByVal rc As String _
                                    , ByVal oRule As BOMRule _
                                    , ByVal gaProps As GrilleAppInfo_WNPIV417 _
                                    , ByVal winProps As WindowInfo_WNPIV417 _
                                    , ByVal wsProps As WindowSetInfo_WNPIV417 _
                                    , ByVal oAttributes As BOMLookupRoutineAttributes _
                                     ) As String

        ' val holds only the text of the current step, while rc accumulates the result across
        ' steps.
        Dim val As String = String.Empty
        Dim bExec As Boolean = False

        ' The condition is fixed to true, so the prefix is assigned on every call and resets rc.
        bExec = True
        If bExec = True Then
            val = "PULL BAR "
            rc = val

            ' The history row carries the value after the step, here the prefix alone. It is
            ' logged under rule 85285, while the function itself is numbered 85286.
            AddHistoryLogEntryStandardValueRule(85285 _
                                , rc _
                                , AssemblyID _
                                , InstructionID _
                                , PartID _
                                , -1 _
                                , BomHistoryActions.AssignedValue _
                                , BomHistoryTargets.Instruction _
                                , "PULL BAR " _
                                    )
        End If


        ' Loads rule 85287 and case 417 into oRule before the answer is read through it, so the
        ' variable read and the following history row refer to the same rule.
        oRule.SetMainProperties(85287 _
                                    , 0, 0, 0, 417, 0)
        ' Only the exact answer "Round Pull Bar" matches; any other text, including an empty
        ' answer, leaves rc as the bare prefix.
        bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV56_Hardware_PullBarStyleAnswer", RuleVariableTypes.String, winProps.QV56_Hardware_PullBarStyleAnswer, 0, "Hardware", "Pull Bar Style")) = "Round Pull Bar")
        If bExec = True Then
            val = " ROUND "
            rc = rc & val

            AddHistoryLogEntryStandardValueRule(85287 _
                                , rc _
                                , AssemblyID _
                                , InstructionID _
                                , PartID _
                                , -1 _
                                , BomHistoryActions.AppendToInstruction _
                                , BomHistoryTargets.Instruction _
                                , " ROUND " _
                                    )
        End If


        oRule.SetMainProperties(85288 _
                                    , 0, 0, 0, 417, 0)
        ' The round and flat tests compare the same answer against different strings, so at most
        ' one style word is appended.
        bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV56_Hardware_PullBarStyleAnswer", RuleVariableTypes.String, winProps.QV56_Hardware_PullBarStyleAnswer, 0, "Hardware", "Pull Bar Style")) = "Flat Pull Bar")
        If bExec = True Then
            val = " CONTEMPORARY "
            rc = rc & val

            AddHistoryLogEntryStandardValueRule(85288 _
                                , rc _
                                , AssemblyID _
                                , InstructionID _
                                , PartID _
                                , -1 _
                                , BomHistoryActions.AppendToInstruction _
                                , BomHistoryTargets.Instruction _
                                , " CONTEMPORARY " _
                                    )
        End If


        ' The length is appended unconditionally, even when neither style matched. A length of
        ' "36" then gives "PULL BAR 36".
        bExec = True
        If bExec = True Then
            ' Whatever text the question returns is concatenated as it is; an empty result leaves
            ' the string ending in a space.
            val = GetWindowQuestionCurrentFloatValue(oAttributes, "Hardware", "Pull Bar Length")
            rc = rc & val

            ' Logged as a virtual function rule, so the history names the function and the
            ' question's group and caption instead of a literal value.
            AddHistoryLogEntryVirtualFunctionRule(85289 _
                                , rc _
                                , AssemblyID _
                                , InstructionID _
                                , PartID _
                                , -1 _
                                , BomHistoryActions.AppendToInstruction _
                                , BomHistoryTargets.Instruction _
                                , "Get Question Float Value (Window)" _
                                , "Hardware" _
                                , "Pull Bar Length" _
                                    )
        End If


        GetWindowPartInstructionValue_Case417_R85286 = rc
    End Function
#End Region 'Local Methods

#Region "GetWindowPartInstructionValue_Case1046"

    ''' <summary>
    ''' Returns the output of the custom routine Get_Robover_Glass_Pricing for this window, assembly
    ''' and part, and logs it under rule 79975.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case1046(ByVal SourceWindow As WeltaRia.AWindow _
                                  , ByVal AssemblyID As Integer _
                                  , ByVal PartID As Integer _
                                  , ByVal InstructionID As Integer _
                                   ) As String
        Dim win As WeltaRia.AWindow
        Dim wrap As WeltaRia.MIREVELWrapping
        Dim ga As WeltaRia.AGrilleApp
        Dim rule As BOMRule
        Dim val As String = String.Empty
        win = SourceWindow
        wrap = Nothing
        ga = Nothing
        ' The wrapping and grille app are read from the window, so SourceWindow must not be
        ' Nothing or these reads throw.
        wrap = win.ParentWrapping
        ga = win.Grilleapp
        rule = New BOMRule
        rule.Window = win
        rule.Wrapping = wrap
        rule.GrilleApp = ga


        Dim cval As String = String.Empty
        Dim val_the_Robover_Glass_price As BOMLookupRoutineAttributes
        ' The attributes bundle the window with the assembly and part numbers and are the only
        ' input the custom routine receives.
        val_the_Robover_Glass_price = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        Dim bExec As Boolean = False

        ' Always fires, so the value is taken from the routine on every call.
        bExec = True
        If bExec = True Then
            ' Whatever the routine returns, including an empty string, becomes the instruction
            ' value; it is not parsed or checked here.
            cval = CustomBOMValue("Get_Robover_Glass_Pricing", New CustomBOMValueParam(val_the_Robover_Glass_price))
            val = cval

            ' The history row records the routine's name in place of a literal value, alongside
            ' the returned text.
            AddHistoryLogEntryCustomFunctionRule(79975 _
                                , val _
                                , AssemblyID _
                                , InstructionID _
                                , PartID _
                                , -1 _
                                , BomHistoryActions.AssignedValue _
                                , BomHistoryTargets.Instruction _
                                , "Get_Robover_Glass_Pricing" _
                                    )
        End If


        GetWindowPartInstructionValue_Case1046 = val
    End Function
#End Region 'Other Methods


#Region "GetWindowPartInstructionValue_Case1047"

    ''' <summary>
    ''' Same shape as case 1046, but the value comes from the GetRoboverGlassDescription routine and
    ''' is logged under rule 79976.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case1047(ByVal SourceWindow As WeltaRia.AWindow _
                                  , ByVal AssemblyID As Integer _
                                  , ByVal PartID As Integer _
                                  , ByVal InstructionID As Integer _
                                   ) As String
        Dim win As WeltaRia.AWindow
        Dim wrap As WeltaRia.MIREVELWrapping
        Dim ga As WeltaRia.AGrilleApp
        Dim rule As BOMRule
        Dim val As String = String.Empty
        win = SourceWindow
        wrap = Nothing
        ga = Nothing
        wrap = win.ParentWrapping
        ga = win.Grilleapp
        rule = New BOMRule
        rule.Window = win
        rule.Wrapping = wrap
        rule.GrilleApp = ga


        Dim cval As String = String.Empty
        Dim val_the_Roma_PTO_cutouts_Roboverglass_description As BOMLookupRoutineAttributes
        val_the_Roma_PTO_cutouts_Roboverglass_description = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        Dim bExec As Boolean = False

        bExec = True
        If bExec = True Then
            ' The routine's result replaces val outright; nothing is appended or converted.
            cval = CustomBOMValue("GetRoboverGlassDescription", New CustomBOMValueParam(val_the_Roma_PTO_cutouts_Roboverglass_description))
            val = cval

            AddHistoryLogEntryCustomFunctionRule(79976 _
                                , val _
                                , AssemblyID _
                                , InstructionID _
                                , PartID _
                                , -1 _
                                , BomHistoryActions.AssignedValue _
                                , BomHistoryTargets.Instruction _
                                , "GetRoboverGlassDescription" _
                                    )
        End If


        GetWindowPartInstructionValue_Case1047 = val
    End Function
#End Region 'Other Methods


#Region "GetWindowPartInstructionValue_Case1106"

    ''' <summary>
    ''' Same shape as case 1046, delegating to the GetPTOSlabPricing routine and logging under rule
    ''' 84561.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case1106(ByVal SourceWindow As WeltaRia.AWindow _
                                  , ByVal AssemblyID As Integer _
                                  , ByVal PartID As Integer _
                                  , ByVal InstructionID As Integer _
                                   ) As String
        Dim win As WeltaRia.AWindow
        Dim wrap As WeltaRia.MIREVELWrapping
        Dim ga As WeltaRia.AGrilleApp
        Dim rule As BOMRule
        Dim val As String = String.Empty
        win = SourceWindow
        wrap = Nothing
        ga = Nothing
        wrap = win.ParentWrapping
        ga = win.Grilleapp
        rule = New BOMRule
        rule.Window = win
        rule.Wrapping = wrap
        rule.GrilleApp = ga


        Dim cval As String = String.Empty
        Dim val_the_PTO_Slab_pricing_output As BOMLookupRoutineAttributes
        val_the_PTO_Slab_pricing_output = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        Dim bExec As Boolean = False

        bExec = True
        If bExec = True Then
            ' As in the other delegating cases, the routine's output is returned untouched.
            cval = CustomBOMValue("GetPTOSlabPricing", New CustomBOMValueParam(val_the_PTO_Slab_pricing_output))
            val = cval

            AddHistoryLogEntryCustomFunctionRule(84561 _
                                , val _
                                , AssemblyID _
                                , InstructionID _
                                , PartID _
                                , -1 _
                                , BomHistoryActions.AssignedValue _
                                , BomHistoryTargets.Instruction _
                                , "GetPTOSlabPricing" _
                                    )
        End If


        GetWindowPartInstructionValue_Case1106 = val
    End Function
#End Region 'Other Methods


#Region "GetWindowPartInstructionValue_Case1055"

    ''' <summary>
    ''' Computes a depth instruction by first assigning "0". Two custom conditions then decide
    ''' whether to run the rule chain in R80811, which replaces the zero with a jamb-based depth and
    ''' subtracts allowances. If the chain is skipped, the instruction is "0".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case1055(ByVal SourceWindow As WeltaRia.AWindow _
                                  , ByVal AssemblyID As Integer _
                                  , ByVal PartID As Integer _
                                  , ByVal InstructionID As Integer _
                                   ) As String
        Dim win As WeltaRia.AWindow
        Dim wrap As WeltaRia.MIREVELWrapping
        Dim ga As WeltaRia.AGrilleApp
        Dim rule As BOMRule
        Dim val As String = String.Empty
        win = SourceWindow
        wrap = Nothing
        ga = Nothing
        wrap = win.ParentWrapping
        ga = win.Grilleapp
        rule = New BOMRule
        rule.Window = win
        rule.Wrapping = wrap
        rule.GrilleApp = ga

        Dim cval As String = String.Empty
        Dim bExec As Boolean = False
        ' A new WindowInfo_WNPIV1055 is created on each call and passed down the whole chain. Its
        ' CF_ and CFNotSet_ fields therefore act as a per-call cache, so each named custom
        ' condition is evaluated at most once for this object however many rules test it.
        Dim wprops As New WindowInfo_WNPIV1055(win)


        Dim val_not_criteria As BOMLookupRoutineAttributes
        val_not_criteria = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)


        bExec = True
        If bExec = True Then
            ' The zero is both the fallback result and the starting value handed to R80811, where
            ' it survives only if no jamb rule assigns.
            cval = "0"
            val = cval

            AddHistoryLogEntryStandardValueRule(80812 _
                                , val _
                                , AssemblyID _
                                , InstructionID _
                                , PartID _
                                , -1 _
                                , BomHistoryActions.AssignedValue _
                                , BomHistoryTargets.Instruction _
                                , "0" _
                                    )
        End If


        ' Check-then-set guard: the condition is computed and its not-set flag cleared together,
        ' so later reads reuse the stored result.
        If wprops.CFNotSet_AcI45C2p = True Then
            wprops.CF_AcI45C2p = CustomCondition("AcI45C2p", New CustomBOMValueConditionParam(val_not_criteria))
            wprops.CFNotSet_AcI45C2p = False
        End If
        ' Net effect of this block: bExec ends true when AcI45C2p holds, or when it does not hold
        ' and AcI45C1p does not hold either. It ends false only when AcI45C2p is false and
        ' AcI45C1p is true.
        bExec = wprops.CF_AcI45C2p
        If bExec = False Then
            ' The flag was already cleared above, so this guard does not call CustomCondition
            ' again.
            If wprops.CFNotSet_AcI45C2p = True Then
                wprops.CF_AcI45C2p = CustomCondition("AcI45C2p", New CustomBOMValueConditionParam(val_not_criteria))
                wprops.CFNotSet_AcI45C2p = False
            End If
            bExec = Not wprops.CF_AcI45C2p

            If bExec = True Then
                If wprops.CFNotSet_AcI45C1p = True Then
                    wprops.CF_AcI45C1p = CustomCondition("AcI45C1p", New CustomBOMValueConditionParam(val_not_criteria))
                    wprops.CFNotSet_AcI45C1p = False
                End If
                bExec = Not wprops.CF_AcI45C1p
            End If
        End If
        If bExec = True Then
            ' val is passed as rc, so the chain starts from "0" and its return replaces val.
            val = GetWindowPartInstructionValue_Case1055_R80811(AssemblyID, PartID, InstructionID, val, rule, wprops, val_not_criteria)
        End If


        GetWindowPartInstructionValue_Case1055 = val
    End Function
#End Region 'Other Methods

#Region "GetWindowPartInstructionValue_Case1055_R80811"

    ''' <summary>
    ''' Derives the depth in three stages. One of three mutually exclusive jamb rules sets rc, 2.125
    ''' and then 0.125 are subtracted, and assemblies 15 and 16 or assembly 13 route to further
    ''' subtraction. For example, a Frame Jamb Depth lookup of "6.5" becomes 6.5 - 2.125 = 4.375,
    ''' then 4.375 - 0.125 = 4.25. For assembly 15 with a matching moulding answer, R80807 takes
    ''' 0.75 more, giving 3.5.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case1055_R80811(ByVal AssemblyID As Integer _
                                    , ByVal PartID As Integer _
                                    , ByVal InstructionID As Integer _
                                    , ByVal rc As String _
                                    , ByVal oRule As BOMRule _
                                    , ByVal winProps As WindowInfo_WNPIV1055 _
                                    , ByVal oAttributes As BOMLookupRoutineAttributes _
                                     ) As String

        Dim val As String = String.Empty
        Dim bExec As Boolean = False
        ' dRC and dVal hold the parsed running value and the amount of each subtraction; every
        ' parse overwrites them.
        Dim dRC As Single = 0
        Dim dVal As Single = 0
        Dim sVal1 As String = ""


        ' Each rule first loads its number and case 1055 into the shared oRule, so this call must
        ' come before the reads it governs.
        oRule.SetMainProperties(80800 _
                                    , 0, 0, 0, 1055, 0)
        ' This rule fires for any jamb answer other than the extension option, and the next three
        ' fire only for that option with distinct extension widths. So at most one of them assigns
        ' rc.
        bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)")
        If bExec = True Then
            ' Lookup properties are set before the answer is read again with index 1 instead of 0.
            ' That second read supplies the key passed to LookupAttribute, whose last argument
            ' matches the 177 given here.
            oRule.SetLookupProperties(149, 177, "Frame Jamb Depth")
            sVal1 = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, 1, "Frame", "Jamb Width"))
            ' The looked-up text replaces rc outright; an empty or non-numeric result flows into
            ' the subtractions below and is handled by their rules.
            val = DataAccess.LookupAttribute(sVal1, String.Empty, String.Empty, "177")
            rc = val

            AddHistoryLogEntryLookupTableRule(80800 _
                                , rc _
                                , AssemblyID _
                                , InstructionID _
                                , PartID _
                                , -1 _
                                , BomHistoryActions.AssignedValue _
                                , BomHistoryTargets.Instruction _
                                , "Frame Jamb Depth" _
                                    )
        End If


        oRule.SetMainProperties(80804 _
                                    , 0, 0, 0, 1055, 0)
        bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        If bExec = True Then
            ' Doubled quotes in a VB literal stand for one quote character, so the answer must
            ' contain a literal inch mark to match.
            bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.String, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, 0, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Exterior)")
            If bExec = True Then
                ' The extension width is written as a decimal string so the later subtractions can
                ' parse it: 9.25 - 2.125 - 0.125 gives 7.
                val = "9.25"
                rc = val

                AddHistoryLogEntryStandardValueRule(80804 _
                                    , rc _
                                    , AssemblyID _
                                    , InstructionID _
                                    , PartID _
                                    , -1 _
                                    , BomHistoryActions.AssignedValue _
                                    , BomHistoryTargets.Instruction _
                                    , "9.25" _
                                        )
            End If
        End If


        oRule.SetMainProperties(80805 _
                                    , 0, 0, 0, 1055, 0)
        bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        If bExec = True Then
            ' Same test for the 9 3/4 option; 9.75 less both allowances gives 7.5.
            bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.String, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, 0, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Exterior)")
            If bExec = True Then
                val = "9.75"
                rc = val

                AddHistoryLogEntryStandardValueRule(80805 _
                                    , rc _
                                    , AssemblyID _
                                    , InstructionID _
                                    , PartID _
                                    , -1 _
                                    , BomHistoryActions.AssignedValue _
                                    , BomHistoryTargets.Instruction _
                                    , "9.75" _
                                        )
            End If
        End If


        oRule.SetMainProperties(80806 _
                                    , 0, 0, 0, 1055, 0)
        bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        If bExec = True Then
            ' For a custom extension, the depth is copied from the current assembly's Frame Depth
            ' instruction instead of a fixed number.
            bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.String, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, 0, "Frame", "Other Jamb Extension Width")) = "Custom")
            If bExec = True Then
                val = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Depth")
                rc = val

                AddHistoryLogEntryVirtualFunctionRule(80806 _
                                    , rc _
                                    , AssemblyID _
                                    , InstructionID _
                                    , PartID _
                                    , -1 _
                                    , BomHistoryActions.AssignedValue _
                                    , BomHistoryTargets.Instruction _
                                    , "Get Other Assembly Instruction Value" _
                                    , "Current Assembly" _
                                    , "Frame Depth" _
                                        )
            End If
        End If


        ' If the jamb answer is the extension option but the extension width matches none of the
        ' three cases, rc is still "0" here. The result after both subtractions is then -2.25.
        bExec = True
        If bExec = True Then
            val = "2.125"
            ' Subtraction pattern: when rc parses, the amount is taken from it. When rc is
            ' non-empty but does not parse, it passes through unchanged. When rc is empty, it
            ' becomes the m_sError message formatted with the rule number and the verb.
            If FormatAsSingle(rc, dRC) = True Then
                If FormatAsSingle(val, dVal) = True Then
                    dRC = dRC - dVal
                    rc = SingleToString(dRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "80801", "subtract from")
            End If

            ' Logged whether or not the subtraction happened, so the row may show an unchanged
            ' value or the error text under SubtractValue.
            AddHistoryLogEntryStandardValueRule(80801 _
                    , rc _
                    , AssemblyID _
                    , InstructionID _
                    , PartID _
                    , -1 _
                    , BomHistoryActions.SubtractValue _
                    , BomHistoryTargets.Instruction _
                    , "2.125" _
                        )

            val = "0.125"
            ' Runs on the result of the previous subtraction. If that produced error text, this
            ' parse fails and the text is kept because it is not empty.
            If FormatAsSingle(rc, dRC) = True Then
                If FormatAsSingle(val, dVal) = True Then
                    dRC = dRC - dVal
                    rc = SingleToString(dRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "80802", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(80802 _
                    , rc _
                    , AssemblyID _
                    , InstructionID _
                    , PartID _
                    , -1 _
                    , BomHistoryActions.SubtractValue _
                    , BomHistoryTargets.Instruction _
                    , "0.125" _
                        )
        End If


        ' Assemblies 15 and 16 share R80807 and assembly 13 goes to R80809. Any other assembly
        ' keeps the value after the two fixed allowances, and one AssemblyID cannot match both
        ' branches.
        bExec = AssemblyID = 15
        If bExec = False Then bExec = AssemblyID = 16
        If bExec = True Then
            rc = GetWindowPartInstructionValue_Case1055_R80807(AssemblyID, PartID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        bExec = AssemblyID = 13
        If bExec = True Then
            rc = GetWindowPartInstructionValue_Case1055_R80809(AssemblyID, PartID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        GetWindowPartInstructionValue_Case1055_R80811 = rc
    End Function
#End Region 'Other Methods

#Region "GetWindowPartInstructionValue_Case1055_R80807"

    ''' <summary>
    ''' Subtracts 0.75 when the PVC Multipurpose moulding answer is either of two moulding options,
    ''' using the same parse and error rules as the earlier subtractions, and logs it under rule
    ''' 80803. Any other answer returns rc unchanged, so 7 stays 7, while a matching answer turns 7
    ''' into 6.25.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case1055_R80807(ByVal AssemblyID As Integer _
                                    , ByVal PartID As Integer _
                                    , ByVal InstructionID As Integer _
                                    , ByVal rc As String _
                                    , ByVal oRule As BOMRule _
                                    , ByVal winProps As WindowInfo_WNPIV1055 _
                                    , ByVal oAttributes As BOMLookupRoutineAttributes _
                                     ) As String

        Dim val As String = String.Empty
        Dim bExec As Boolean = False
        Dim dRC As Single = 0
        Dim dVal As Single = 0



        oRule.SetMainProperties(80803 _
                                    , 0, 0, 0, 1055, 0)
        ' Both checks read the same answer, and the second runs only if the first misses, giving
        ' an OR of the two exact strings.
        bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.String, winProps.QV4_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding")
        If bExec = False Then
            bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.String, winProps.QV4_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard")
        End If
        If bExec = True Then
            val = "0.75"
            If FormatAsSingle(rc, dRC) = True Then
                If FormatAsSingle(val, dVal) = True Then
                    dRC = dRC - dVal
                    rc = SingleToString(dRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "80803", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(80803 _
                    , rc _
                    , AssemblyID _
                    , InstructionID _
                    , PartID _
                    , -1 _
                    , BomHistoryActions.SubtractValue _
                    , BomHistoryTargets.Instruction _
                    , "0.75" _
                        )
        End If

        GetWindowPartInstructionValue_Case1055_R80807 = rc
    End Function
#End Region 'Other Methods

#Region "GetWindowPartInstructionValue_Case1055_R80809"

    ''' <summary>
    ''' Gates R80810 on two custom conditions taken from the cache in winProps. It proceeds only
    ''' when A11I482Cas and A11I483Cas are both false.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case1055_R80809(ByVal AssemblyID As Integer _
                                    , ByVal PartID As Integer _
                                    , ByVal InstructionID As Integer _
                                    , ByVal rc As String _
                                    , ByVal oRule As BOMRule _
                                    , ByVal winProps As WindowInfo_WNPIV1055 _
                                    , ByVal oAttributes As BOMLookupRoutineAttributes _
                                     ) As String

        Dim bExec As Boolean = False


        If winProps.CFNotSet_A11I482Cas = True Then
            winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I482Cas = False
        End If
        ' The guard and re-check below read the same cached value again, so they leave bExec as it
        ' is here.
        bExec = Not winProps.CF_A11I482Cas
        If bExec = True Then
            If winProps.CFNotSet_A11I482Cas = True Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bExec = Not winProps.CF_A11I482Cas
        End If
        If bExec = True Then
            ' Evaluated only when the first condition is false, so A11I483Cas may stay uncomputed
            ' for this call.
            If winProps.CFNotSet_A11I483Cas = True Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            bExec = Not winProps.CF_A11I483Cas
        End If
        If bExec = True Then
            ' The returned value replaces rc; when the gate is closed, rc comes back as received.
            rc = GetWindowPartInstructionValue_Case1055_R80810(AssemblyID, PartID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        GetWindowPartInstructionValue_Case1055_R80809 = rc
    End Function
#End Region 'Other Methods


#Region "GetWindowPartInstructionValue_Case1055_R80810"

    ''' <summary>
    ''' Same subtraction as R80807, the 0.75 allowance for the two moulding options, but logged
    ''' under rule 80808 and reached only through assembly 13's gate.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case1055_R80810(ByVal AssemblyID As Integer _
                                    , ByVal PartID As Integer _
                                    , ByVal InstructionID As Integer _
                                    , ByVal rc As String _
                                    , ByVal oRule As BOMRule _
                                    , ByVal winProps As WindowInfo_WNPIV1055 _
                                    , ByVal oAttributes As BOMLookupRoutineAttributes _
                                     ) As String

        Dim val As String = String.Empty
        Dim bExec As Boolean = False
        Dim dRC As Single = 0
        Dim dVal As Single = 0



        oRule.SetMainProperties(80808 _
                                    , 0, 0, 0, 1055, 0)
        bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.String, winProps.QV4_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding")
        If bExec = False Then
            bExec = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.String, winProps.QV4_Frame_PVCMultipurposemouldingAnswer, 0, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard")
        End If
        If bExec = True Then
            val = "0.75"
            If FormatAsSingle(rc, dRC) = True Then
                If FormatAsSingle(val, dVal) = True Then
                    dRC = dRC - dVal
                    rc = SingleToString(dRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                ' Rule number 80808 in the error text ties the message to this step.
                rc = String.Format(m_sError, "80808", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(80808 _
                    , rc _
                    , AssemblyID _
                    , InstructionID _
                    , PartID _
                    , -1 _
                    , BomHistoryActions.SubtractValue _
                    , BomHistoryTargets.Instruction _
                    , "0.75" _
                        )
        End If

        ' Returns rc whether or not the subtraction ran.
        GetWindowPartInstructionValue_Case1055_R80810 = rc
    End Function
#End Region 'Other Methods

#End Region
End Class
