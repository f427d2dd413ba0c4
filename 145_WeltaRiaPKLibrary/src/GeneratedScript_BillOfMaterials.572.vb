' Evaluates window paint rules that can set a part instruction value to "No" from the Color /
' Finish questionnaire answers held in winProps. The R76014 and R76024 methods dispatch on the
' Paint answer to one sub-rule per paint mode. The leaf methods test colour and slab-painting
' answers and, on a match, replace the value and write a history entry. The value travels as rc:
' each method takes the current value and returns it unchanged when nothing matches, and its
' caller stores the return back into rc. The shared oRule is reconfigured with SetMainProperties
' before every test, so each evaluation runs with the rule ID set just for it.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.DateTime
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BusinessLayer
Imports System.Math

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Dispatcher for the "Paint 2" rule. It runs four trigger checks on the Paint answer, each
    ''' under its own trigger ID, and hands rc to the matching sub-rule. These are separate If
    ''' blocks rather than ElseIf, so every trigger is evaluated even after one has matched. The
    ''' four literals differ, so at most one can match as long as the answer evaluates the same on
    ''' each call.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R76014(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Rule: Window - Paint 2
        oRule.SetMainProperties(76015, 0, 0, 0, 0, 0) 'Trigger 1 properties
        ' Trigger 1 matches only the exact text "Exterior". Any other Paint answer, including an
        ' empty one, skips the exterior sub-rule.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.NotApplicable, "Color / Finish", "Paint")) = "Exterior" Then
            ' The sub-rule returns rc as received unless its own condition holds, so assigning its
            ' result back keeps the incoming value when it finds no match.
            rc = GetWindowPartInstructionValue_Case267_R76015(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Trigger properties must be set again here because the previous trigger may have left
        ' oRule configured with other IDs, such as 76011 set inside R76015.
        oRule.SetMainProperties(76017, 0, 0, 0, 0, 0) 'Trigger 2 properties
        ' Trigger 2 matches only "Interior" and routes to the interior-only rule.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.NotApplicable, "Color / Finish", "Paint")) = "Interior" Then
            ' rc may already hold a value from trigger 1. It is passed on and returned unchanged
            ' unless the interior rule matches.
            rc = GetWindowPartInstructionValue_Case267_R76017(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Trigger 3 gets its own ID so the same-colour test does not run under trigger 2's
        ' properties.
        oRule.SetMainProperties(76019, 0, 0, 0, 0, 0) 'Trigger 3 properties
        ' "Yes (Exterior and Interior Same)" routes to the single shared Paint Color check.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.NotApplicable, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            ' The same-colour rule only reads QV5, so this path ignores the separate exterior and
            ' interior answers.
            rc = GetWindowPartInstructionValue_Case267_R76019(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Trigger 4 is reset like the others before its comparison.
        oRule.SetMainProperties(76021, 0, 0, 0, 0, 0) 'Trigger 4 properties
        ' "Yes (Exterior and Interior Different)" routes to the rule that needs both the exterior
        ' and the interior condition to hold.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.NotApplicable, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            ' The result here is the last assignment in the method, so it is the value returned
            ' whenever this trigger matches.
            rc = GetWindowPartInstructionValue_Case267_R76021(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Returns the caller's rc when no trigger matched, otherwise the value from the matched
        ' sub-rule.
        Return rc
    End Function

    ''' <summary>
    ''' Exterior-only rule that replaces rc with "No" when the exterior colour and slab-painting
    ''' answers match one of four accepted combinations.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R76015(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Rule: Window - Standard - Paint - Exterior - no paint
        Dim sActualRuleResult As String = String.Empty
        ' Unlike the trigger calls, which pass 0 in the fifth position, leaf rules pass 267 there.
        ' The 76011 set here is also the ID given to the history entry, not the branch number
        ' 76012.
        oRule.SetMainProperties(76011, 0, 0, 0, 267, 0) 'Now ready to start with first branch rule logic

        'Branch/Rule: 76012
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Paint" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "No Paint" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Paint" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV28_ColorFinish_ExteriorSlabStandardColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV28_ColorFinish_ExteriorSlabStandardColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Slab Standard Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "No Paint" Then
            ' Reached when any one of four groups in the condition above holds, because AndAlso
            ' binds tighter than OrElse. The groups are: all-same colour with Paint and Exterior
            ' Color "White #141"; all-same colour with "No Paint"; different colours with Paint
            ' and Exterior Slab Standard Color "White #141"; different colours with "No Paint".
            ' Example: QV19 "Exterior painted different colors" with QV25 "No Paint" gives "No"
            ' whatever QV6 and QV28 hold. QV19 all-same, QV25 "Paint" and QV6 any other colour
            ' leave rc unchanged.
            sActualRuleResult = "No" 'apply all true results
            ' rc is overwritten outright, so any value passed in from the caller is discarded on a
            ' match.
            rc = sActualRuleResult
            ' The change is logged under rule 76011, with "No" passed both as rc and as the last
            ' argument. Logging happens only on a match, so an unchanged rc produces no entry from
            ' this method.
            AddHistoryLogEntryStandardValueRule(76011, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.Value, "No")
        End If

        ' rc is returned untouched when none of the four groups matched.
        Return rc
    End Function

    ''' <summary>
    ''' Interior counterpart of R76015, with the same four-group shape built on QV29, QV27, QV30 and
    ''' QV31 instead of the exterior answers.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R76017(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Rule: Window - Standard - Paint - Interior - no paint
        Dim sActualRuleResult As String = String.Empty
        ' 76016 is used both for the rule properties and for the history entry. The 76013 in the
        ' comment below is only the branch number.
        oRule.SetMainProperties(76016, 0, 0, 0, 267, 0) 'Now ready to start with first branch rule logic

        'Branch/Rule: 76013
        If CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Fiberglass Slab Painting")) = "Paint" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Fiberglass Slab Painting")) = "No Paint" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Fiberglass Slab Painting")) = "Paint" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV31_ColorFinish_InteriorSlabColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV31_ColorFinish_InteriorSlabColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Slab Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Fiberglass Slab Painting")) = "No Paint" Then
            ' AndAlso and OrElse short-circuit, so CSRuleVariableValue runs only for the terms
            ' actually reached. A false first term skips the rest of its group, and the first true
            ' group skips all later groups. Example: QV29 "Interior painted all same color" with
            ' QV27 "No Paint" makes the second group true without evaluating QV31.
            sActualRuleResult = "No" 'apply all true results
            ' Replaces whatever rc held on entry.
            rc = sActualRuleResult
            ' Logged under 76016 with the value "No".
            AddHistoryLogEntryStandardValueRule(76016, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.Value, "No")
        End If

        ' Returns rc unchanged when no interior combination matched.
        Return rc
    End Function

    ''' <summary>
    ''' Same-colour mode, where one shared Paint Color answer stands in for the separate exterior
    ''' and interior checks.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R76019(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Rule: Window - standard - paint - yes (exterior and interior same) - no paint
        Dim sActualRuleResult As String = String.Empty
        ' Properties use 76018, the same ID later passed to the history entry.
        oRule.SetMainProperties(76018, 0, 0, 0, 267, 0) 'Now ready to start with first branch rule logic

        ' Only "White #141" yields "No". Any other answer, including an empty one, leaves rc as
        ' passed in.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Paint Color")) = "White #141" Then
            ' The rule has a single result, so the result variable always holds "No" when this
            ' branch runs.
            sActualRuleResult = "No" 'apply all true results
            rc = sActualRuleResult
            ' History is recorded under 76018 only when the colour matched.
            AddHistoryLogEntryStandardValueRule(76018, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.Value, "No")
        End If

        ' Returns either "No" or the caller's original rc.
        Return rc
    End Function

    ''' <summary>
    ''' Different-colours mode. The interior check in R76022 runs only when the exterior condition
    ''' holds, so producing "No" needs both sides to match.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R76021(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Rule: Window - Standard - Paint 3
        oRule.SetMainProperties(76022, 0, 0, 0, 0, 0) 'Trigger 1 properties
        ' This is the same four-group exterior test used in R76015. Changing one copy without the
        ' other makes the different-colours mode disagree with the exterior-only mode.
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Paint" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "No Paint" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Paint" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV28_ColorFinish_ExteriorSlabStandardColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV28_ColorFinish_ExteriorSlabStandardColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Slab Standard Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "No Paint" Then
            ' R76022 returns rc untouched when the interior side fails, so an exterior match alone
            ' changes nothing.
            rc = GetWindowPartInstructionValue_Case267_R76022(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Returns rc as received when the exterior test failed or when the interior test in R76022
        ' did not match.
        Return rc
    End Function

    ''' <summary>
    ''' Interior test reached only through R76021. Its condition copies the one in R76017, but its
    ''' properties and log entry use 76020.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R76022(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Rule: Window - Standard - Paint - Interior - no paint
        Dim sActualRuleResult As String = String.Empty
        ' 76020 replaces the trigger properties (76022) that R76021 set just before calling here.
        oRule.SetMainProperties(76020, 0, 0, 0, 267, 0) 'Now ready to start with first branch rule logic

        'Branch/Rule: 76023
        If CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Fiberglass Slab Painting")) = "Paint" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Fiberglass Slab Painting")) = "No Paint" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Fiberglass Slab Painting")) = "Paint" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV31_ColorFinish_InteriorSlabColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV31_ColorFinish_InteriorSlabColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Slab Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Questionnaire, winProps.QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.NotApplicable, "Color / Finish", "Interior Fiberglass Slab Painting")) = "No Paint" Then
            ' Runs only after both the exterior test in R76021 and one of the four interior groups
            ' here have held.
            sActualRuleResult = "No" 'apply all true results
            ' Overwrites rc, which until now held the value passed down from R76014.
            rc = sActualRuleResult
            ' Logged under 76020, so entries from this path can be told apart from the
            ' interior-only rule's 76016 entries.
            AddHistoryLogEntryStandardValueRule(76020, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Changed, BomHistoryTargets.Value, "No")
        End If

        ' Returns "No" on a match, otherwise the value received from R76021.
        Return rc
    End Function

    ''' <summary>
    ''' Dispatcher for "Paint 2 - not in regular randoms", using trigger IDs 76025 to 76031. It
    ''' tests the same four Paint answers and threads rc the same way as R76014, but routes to its
    ''' own set of sub-rules.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R76024(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'Rule: Window - Paint 2 - not in regular randoms
        oRule.SetMainProperties(76025, 0, 0, 0, 0, 0) 'Trigger 1 properties
        ' Trigger 1 of this group fires only for "Exterior", after oRule has been set to 76025.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.NotApplicable, "Color / Finish", "Paint")) = "Exterior" Then
            ' The result replaces rc, and any later matching trigger in this method may replace it
            ' again.
            rc = GetWindowPartInstructionValue_Case267_R76025(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Properties are reset to 76027 so the comparison does not run under the ID left behind by
        ' the trigger 1 sub-rule.
        oRule.SetMainProperties(76027, 0, 0, 0, 0, 0) 'Trigger 2 properties
        ' Matches only "Interior".
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.NotApplicable, "Color / Finish", "Paint")) = "Interior" Then
            ' Interior sub-rule for this group. rc is passed through and reassigned from its
            ' return.
            rc = GetWindowPartInstructionValue_Case267_R76027(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Trigger 3 uses 76029.
        oRule.SetMainProperties(76029, 0, 0, 0, 0, 0) 'Trigger 3 properties
        ' Matches only the same-colour Paint answer.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.NotApplicable, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            ' Same-colour sub-rule for this group.
            rc = GetWindowPartInstructionValue_Case267_R76029(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Trigger 4 uses 76031 and is set before the final comparison.
        oRule.SetMainProperties(76031, 0, 0, 0, 0, 0) 'Trigger 4 properties
        ' Matches only the different-colours Paint answer.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.NotApplicable, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            ' Different-colours sub-rule for this group, the last one that can change rc.
            rc = GetWindowPartInstructionValue_Case267_R76031(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Returns the caller's rc when no Paint answer matched, otherwise the value from the
        ' matched sub-rule.
        Return rc
    End Function

End Class
