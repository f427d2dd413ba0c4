' Builds the code string for case 847 from a window's colour answers. It runs five blocks in a
' fixed order against winProps. Each of the first four blocks checks the base colour, paint
' choice, exterior or paint colour and mortise-handle answers through CSRuleVariableValue; on a
' match it replaces rc with its own code and logs that rule. The fifth block always appends HBP to
' whatever rc holds, logs the combined value, and the result is returned. Because rc is passed
' ByVal, the caller sees the result only through the return value and never through the argument.
Imports WeltaRia.Interface.ParadigmObjects
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WNAIV847 - Attributes Related to Ob Ins"

    ''' <summary>
    ''' Takes the caller's current code in rc as its starting value. If none of the four colour
    ''' rules matches, that value survives and only HBP is added, so passing "X" returns "XHBP".
    ''' Passing Nothing returns "HBP", because VB's &amp; operator treats Nothing as an empty
    ''' string. AssemblyID and InstructionID are used only in the history entries.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case847_R87381(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
            ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV847, _
            ByVal oAttributes As BOMLookupRoutineAttributes) As String


        ' Holds the code of the block currently firing, kept apart from rc so each history entry
        ' can record both the block's own code and the running rc value. The two differ only in
        ' the final HBP block.
        Dim ReturnCode As String = String.Empty

        ' Loads rule ID 87382 into oRule before the test, because oRule is passed to every
        ' CSRuleVariableValue call in that test. Each later SetMainProperties call must likewise
        ' come before its own block's test.
        oRule.SetMainProperties(87382, 0, 847, 0, 0, 0) 'Dominoe 1 of 3 - Exterior or Exterior Interior Same
        ' Fires only for base colour Cream White #137, and then in any of five cases. These are a
        ' mortise-handle answer other than Yes, or a paint answer that is none of Exterior and the
        ' two Yes options. The remaining three need mortise handle Yes and a colour that is
        ' neither A-19 gentek commercial brown nor A-23 gentek black. That colour comes from
        ' Exterior Color for Exterior and the Different option, and from Paint Color for the Same
        ' option. Brown or black cases with mortise handle Yes therefore fall through to rules
        ' 87380 and 87384.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) <> "Yes")) _
        OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)")) _
        OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes") _
        OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes") _
        OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Value, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Value, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes") Then

            ' Assigns rather than appends, so a code from an earlier block would be replaced.
            ' Example: Cream White #137 with a mortise-handle answer of No gives rc S---VC here
            ' and S---VCHBP on return.
            ReturnCode = "S---VC"
            rc = ReturnCode

            ' Records rule 87382 as an Add on the code, with -1 for the two integer arguments
            ' after InstructionID. At this point rc and ReturnCode carry the same string.
            AddHistoryLogEntryStandardValueRule(87382, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Code, ReturnCode)
        End If

        ' Mirrors rule 87382 term for term, except that it tests base colour White #141 and
        ' produces S---VW. Since one base-colour answer cannot equal both values, 87382 and 87383
        ' do not both fire for the same answers.
        oRule.SetMainProperties(87383, 0, 847, 0, 0, 0) 'Dominoe 2 of 3 - Exterior or Exterior Interior Same
        ' As in the block above, each term builds a fresh RuleVariable and calls
        ' CSRuleVariableValue again, so the same answer is looked up several times within one
        ' test.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) <> "Yes")) _
        OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)")) _
        OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes") _
        OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes") _
        OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Value, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Value, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes") Then

            ' Example: White #141, paint Exterior, an exterior colour other than brown or black,
            ' and mortise handle Yes give S---VW here and S---VWHBP after the last block.
            ReturnCode = "S---VW"
            rc = ReturnCode

            ' Logs rule 87383 the same way as 87382, with the same Add action and Code target.
            AddHistoryLogEntryStandardValueRule(87383, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Code, ReturnCode)
        End If

        ' Rule 87380 ignores the base colour. It fires only when the mortise-handle answer is Yes
        ' and the applicable colour is A-19 gentek commercial brown. That colour is Exterior Color
        ' for Exterior or the Different option, and Paint Color for the Same option.
        oRule.SetMainProperties(87380, 0, 847, 0, 0, 0) 'Dominoe 3 of 3
        ' VB evaluates AndAlso before OrElse, so the first three-term group acts as one
        ' alternative even though its last term sits outside the parentheses.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes" _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Value, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes") Then

            ' Example: paint Exterior, exterior colour A-19 gentek commercial brown, mortise
            ' handle Yes. Both base-colour rules fail on their brown exclusion, so rc becomes
            ' L---BR here and L---BRHBP on return.
            ReturnCode = "L---BR"
            rc = ReturnCode

            ' Logs rule 87380 with the brown code as an Add on the code.
            AddHistoryLogEntryStandardValueRule(87380, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Code, ReturnCode)
        End If

        ' Rule 87384 matches the same three cases as 87380, with A-23 gentek black in place of
        ' brown, and yields L---BK. One colour answer cannot be both brown and black, so the two
        ' blocks do not both fire.
        oRule.SetMainProperties(87384, 0, 847, 0, 0, 0) 'Dominoe 3 of 3
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes" _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Value, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Value, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Value, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.Value, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.None, "Color / Finish", "Paint Mortise Handle")) = "Yes") Then

            ' Example: paint Yes (Exterior and Interior Same), paint colour A-23 gentek black and
            ' mortise handle Yes give L---BK here, returned as L---BKHBP.
            ReturnCode = "L---BK"
            rc = ReturnCode

            ' Logs rule 87384 with the black code as an Add on the code.
            AddHistoryLogEntryStandardValueRule(87384, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Code, ReturnCode)
        End If

        ' The condition is always true, so HBP is appended on every call whether or not a colour
        ' rule matched. This block runs last so the suffix follows the colour code; placed
        ' earlier, a later assignment would discard it.
        If (1 = 1) Then 'Common to CS and NON CS
            ReturnCode = "HBP"

            ' Appends rather than assigns, making this the only block that keeps rc's earlier
            ' content.
            rc &= ReturnCode

            ' Logs rule 87385 with the Opencode action and the full rc, so this entry shows the
            ' combined string while ReturnCode carries only HBP. No SetMainProperties call comes
            ' before it, since the block reads no rule variables.
            AddHistoryLogEntryStandardValueRule(87385, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Opencode, BomHistoryTargets.Code, ReturnCode)
        End If

        ' The result always ends in HBP. Its prefix is one of S---VC, S---VW, L---BR or L---BK, or
        ' else the caller's incoming rc.
        Return rc
    End Function

#End Region 'WNAIV847
End Class
