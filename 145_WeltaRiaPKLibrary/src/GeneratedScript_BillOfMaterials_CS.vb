' Computes a bill-of-materials instruction value by joining short code fragments chosen from a
' window's answered options in WindowInfo_WNAIV847. A single method does the work. It writes a
' fixed leading fragment, then runs four conditional blocks, and ends with a fixed trailing
' fragment. Before each conditional block it calls oRule.SetMainProperties with that block's
' number, reads answers through CSRuleVariableValue, and appends the block's fragment when its
' condition holds. Every appended fragment is logged through AddHistoryLogEntryStandardValueRule
' along with the value built so far. The blocks share only bRetVal, which each one resets, so
' their order sets only the order of fragments in the result.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Returns the assembled value. The rc argument serves only as a working variable, because the
    ''' first block replaces whatever the caller passed. AssemblyID and InstructionID reach only the
    ''' history log calls. Before each conditional block oRule gets that block's number, so every
    ''' CSRuleVariableValue call in the block receives oRule set that way.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case847_R87386(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV847, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the current block's fragment, which is copied or appended into rc and also passed
        ' on its own to the log call.
        Dim sTemp As String = String.Empty
        ' Starts True, so the leading block below always runs and every result begins with S---.
        Dim bRetVal As Boolean = True
        If bRetVal Then
            sTemp = "S---"
            ' This is an assignment rather than an append. The value passed in as rc is discarded
            ' here, so every result starts from this fragment.
            rc = sTemp
            ' Logged under 87392 with ActionA, while each later fragment is logged with ActionG.
            ' SetMainProperties has not yet been called on oRule at this point.
            AddHistoryLogEntryStandardValueRule(87392, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionA, BomHistoryTargets.TargetB,  "S---")
        End If
        ' Sets oRule to 87387 with 847 before any condition of the VC block is evaluated; the VC
        ' log entry below carries the same 87387.
        oRule.SetMainProperties(87387, 0, 847, 0, 0, 0)
        ' Every block uses one idiom. bRetVal starts with a first test, and each following "If Not
        ' bRetVal OrElse X Then False Else True" keeps it True only when it was True and X is
        ' false. A chain of these is therefore the first test ANDed with the negation of each X.
        ' Because OrElse short-circuits, once bRetVal is False the remaining lookups in that chain
        ' are skipped.
        bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "Cream White #137"
        ' Clause one of VC: the base color is Cream White #137 and the mortise handle answer is
        ' anything other than Yes.
        If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) = "Yes" Then
            bRetVal = False
        Else
            bRetVal = True
        End If
        ' Each further clause runs only when every earlier one failed, so the block as a whole is
        ' an OR of its clauses. The first clause that succeeds leaves bRetVal True, and every
        ' later If Not bRetVal is passed over.
        If Not bRetVal Then
            ' Clause two: a Cream White base with the keyed option answered exactly With Keylock,
            ' whatever the mortise handle answer is.
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "Cream White #137"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.SameSectionG, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.SectionB, "Hardware", "Keyed Option")) <> "With Keylock" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        If Not bRetVal Then
            ' Clause three: a Cream White base and a Paint answer that is none of Exterior, Yes
            ' (Exterior and Interior Same) or Yes (Exterior and Interior Different). An empty or
            ' unexpected Paint answer also satisfies it.
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "Cream White #137"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) = "Exterior" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        ' Clause four: a Cream White base, Paint exactly Exterior, an exterior color other than
        ' A-19 and A-23, and a mortise handle answer of Yes. Those two colors are exactly the ones
        ' the BR and BK blocks require, so this clause and those blocks cannot both succeed.
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "Cream White #137"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Exterior" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            ' The two color tests are independent negations and both must fail. Their order
            ' therefore has no effect, and the VW block checks them in the reverse order with the
            ' same outcome.
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            ' This last test uses <>, so the chain stays True only when the mortise handle answer
            ' is exactly Yes. That is the opposite of what clause one requires.
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        ' Clause five mirrors clause four for Paint Yes (Exterior and Interior Different) and
        ' still reads the Exterior Color answer.
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "Cream White #137"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        ' Clause six covers Paint Yes (Exterior and Interior Same) and takes its color from Paint
        ' Color (QV9) instead of Exterior Color (QV8). The BR and BK blocks choose their color
        ' source per Paint answer in the same way.
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "Cream White #137"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            ' When Paint Color is A-19 or A-23, this clause stays False and contributes nothing to
            ' VC.
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.SectionB, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.SectionB, "Color / Finish", "Paint Color")) = "A-23 gentek black" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        ' Example: a base of Cream White #137 with mortise handle No passes clause one, so rc
        ' becomes S---VC. The log entry records both that cumulative value and the VC fragment.
        If bRetVal Then
            sTemp = "VC"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(87387, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionG, BomHistoryTargets.TargetB,  "VC")
        End If
        ' The VW block repeats the six VC clauses with base color White #141 in place of Cream
        ' White #137. The base color answer can equal only one of the two, so VC and VW are never
        ' both appended.
        oRule.SetMainProperties(87388, 0, 847, 0, 0, 0)
        bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "White #141"
        If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) = "Yes" Then
            bRetVal = False
        Else
            bRetVal = True
        End If
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "White #141"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.SameSectionG, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.SectionB, "Hardware", "Keyed Option")) <> "With Keylock" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "White #141"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) = "Exterior" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "White #141"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Exterior" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            ' Here black is tested before brown, the reverse of VC clause four. Both tests must
            ' fail, so the order changes nothing.
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "White #141"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.SectionB, "Base Color", "Base Color")) = "White #141"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.SectionB, "Color / Finish", "Paint Color")) = "A-23 gentek black" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.SectionB, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        ' rc now ends in VW, and at most one of VC and VW sits right after S---.
        If bRetVal Then
            sTemp = "VW"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(87388, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionG, BomHistoryTargets.TargetB,  "VW")
        End If
        ' The BR block ignores base color entirely. It requires No Key Lock, a mortise handle
        ' answer of Yes, and A-19 read from the color answer that matches the Paint choice:
        ' Exterior Color for Exterior or Different, and Paint Color for Same.
        oRule.SetMainProperties(87389, 0, 847, 0, 0, 0)
        ' Unlike the VC and VW blocks, the first clause here is not wrapped in If Not bRetVal; the
        ' block simply starts with its keyed option test.
        bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.SameSectionG, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.SectionB, "Hardware", "Keyed Option")) = "No Key Lock"
        If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Exterior" Then
            bRetVal = False
        Else
            bRetVal = True
        End If
        ' The <> means the chain fails for any exterior color except A-19 gentek commercial brown.
        If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" Then
            bRetVal = False
        Else
            bRetVal = True
        End If
        If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
            bRetVal = False
        Else
            bRetVal = True
        End If
        ' Clause two covers Paint Yes (Exterior and Interior Different) and still reads the
        ' Exterior Color answer.
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.SameSectionG, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.SectionB, "Hardware", "Keyed Option")) = "No Key Lock"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        ' Clause three covers Paint Yes (Exterior and Interior Same) and switches to the Paint
        ' Color answer.
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.SameSectionG, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.SectionB, "Hardware", "Keyed Option")) = "No Key Lock"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.SectionB, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        ' Example: No Key Lock, Paint Exterior, Exterior Color A-19 gentek commercial brown and
        ' mortise handle Yes pass clause one, so BR is appended. With Keyed Option set to With
        ' Keylock instead, the same answers add nothing here.
        If bRetVal Then
            sTemp = "BR"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(87389, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionG, BomHistoryTargets.TargetB,  "BR")
        End If
        ' The BK block is the BR block with A-23 gentek black in place of A-19. Each Paint answer
        ' enables one clause and one color answer, and that answer cannot hold both colors, so BR
        ' and BK are never both appended.
        oRule.SetMainProperties(87390, 0, 847, 0, 0, 0)
        bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.SameSectionG, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.SectionB, "Hardware", "Keyed Option")) = "No Key Lock"
        If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Exterior" Then
            bRetVal = False
        Else
            bRetVal = True
        End If
        ' A-23 is required here, so an exterior color of A-19 that satisfied BR fails this clause.
        If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" Then
            bRetVal = False
        Else
            bRetVal = True
        End If
        If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
            bRetVal = False
        Else
            bRetVal = True
        End If
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.SameSectionG, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.SectionB, "Hardware", "Keyed Option")) = "No Key Lock"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.SectionB, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        If Not bRetVal Then
            bRetVal = CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.SameSectionG, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.SectionB, "Hardware", "Keyed Option")) = "No Key Lock"
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.SameSectionG, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.SectionB, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            ' This is the Paint Color answer again, because for Same the Exterior Color answer is
            ' not consulted.
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.SameSectionG, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.SectionB, "Color / Finish", "Paint Color")) <> "A-23 gentek black" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
            If Not bRetVal OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.SameSectionG, winProps.QV6_ColorFinish_PaintMortiseHandleAnswer, RuleSections.SectionB, "Color / Finish", "Paint Mortise Handle")) <> "Yes" Then
                bRetVal = False
            Else
                bRetVal = True
            End If
        End If
        ' Each BR or BK clause contradicts every VC and VW clause. Those clauses need one of
        ' these: a mortise handle answer other than Yes, With Keylock, no recognised Paint answer,
        ' or a color other than A-19 and A-23. So a base-color fragment and BR or BK never appear
        ' together.
        If bRetVal Then
            sTemp = "BK"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(87390, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionG, BomHistoryTargets.TargetB,  "BK")
        End If
        ' bRetVal is forced True here and SetMainProperties is not called, so DBP is appended to
        ' every result and logged under 87391.
        bRetVal = True
        If bRetVal Then
            sTemp = "DBP"
            rc = rc & sTemp
            AddHistoryLogEntryStandardValueRule(87391, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionG, BomHistoryTargets.TargetB,  "DBP")
        End If
        ' The result is S---DBP when no block matches, or otherwise carries exactly one of VC, VW,
        ' BR or BK between the two fixed parts. For example, a base of White #141 with mortise
        ' handle No returns S---VWDBP.
        Return rc
    End Function

End Class
