' Computes one window-part instruction attribute as a string by running a chain of numbered BOM
' rules against the window answers held in winProps. Each entry function tests the part or
' assembly ID and, on a match, hands off to a rule-body function whose blocks run in a fixed
' order. Every block that fires overwrites rc and writes a history entry, so the last matching
' block decides the result. Values come from another instruction of the current assembly, from
' fixed strings such as "No" or "S-14", or from attribute lookup tables keyed by a color answer.
' rc is passed ByVal through every call and returned, so the caller's incoming value survives when
' nothing matches.
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Interface.DB.QueryInterface
Imports ZALDETIA.Interface.DB

Imports ZALDETIA.GeneratedPK1Interface
Imports ZALDETIA.PK1Interface
Imports ZALDETIA.ProductStructureInterface
Imports ZALDETIA.ProductStructureManagementInterface
Imports ZALDETIA.ChangeImplementationServiceInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "BOM Rule - 68721"

    ''' <summary>
    ''' Sets the attribute from the current assembly's Brickmould Color for 13 listed parts, then
    ''' lets two follow-up rules replace it with "No" for some parts, depending on the brickmould or
    ''' nail fin answer. Example: part 109 with "Nail Fin Only" first receives the brickmould color,
    ''' then rule 90325 overwrites it with "No". Part 372 with the same answer keeps the color,
    ''' because 90325 covers only parts 109, 110 and 95.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R72941(ByVal AssemblyID As Integer,
                                                           ByVal PartID As Integer,
                                                           ByVal InstructionID As Integer,
                                                           ByVal rc As String,
                                                           ByVal oRule As BOMRule,
                                                           ByVal gaProps As GrilleAppInfo_WNPIV267,
                                                           ByVal winProps As WindowInfo_WNPIV267,
                                                           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Answer only holds the value until it is copied to rc; rc is what the function returns.
        Dim Answer As String = String.Empty

        ' Part IDs are matched one at a time with OrElse, and the list is not in numeric order, so
        ' check every entry when adding or removing a part.
        If PartID = 372 OrElse
PartID = 373 OrElse
PartID = 109 OrElse
PartID = 110 OrElse
PartID = 95 OrElse
PartID = 374 OrElse
PartID = 375 OrElse
PartID = 267 OrElse
PartID = 268 OrElse
PartID = 269 OrElse
PartID = 616 OrElse
PartID = 615 OrElse
PartID = 614 Then

            ' The named instruction is read from "Current Assembly" through oAttributes, and the
            ' result replaces whatever rc held on entry.
            Answer = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Color")
            rc = Answer

            ' The history entry is written after rc is assigned, so it records the value just
            ' taken together with the source assembly and instruction names.
            AddHistoryLogEntryVirtualFunctionRule(90274, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "Get Other Assembly Instruction Value", "Current Assembly", "Brickmould Color")
        End If

        ' Brickmould Color
        oRule.SetMainProperties(90325, 0, 0, 0, 0, 0)
        ' SetMainProperties is called with this rule's number before its condition is evaluated.
        ' Each later block repeats the call with its own number, so each call must stay paired
        ' with the condition that follows it.
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.Section1, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only" Then
            ' The helper's result must be assigned back to rc because rc is passed ByVal; without
            ' the assignment the "No" would be lost.
            rc = GetWindowPartInstructionValue_Case267_R90325(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If


        oRule.SetMainProperties(75555, 0, 0, 0, 0, 0)
        ' The same answer is read four times, once per accepted brickmould value, and any one
        ' match sends control to rule 75555. Only an exact string match counts: in VB the doubled
        ' quote inside a literal stands for a single inch mark in the compared text.
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.Section1, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2""" OrElse
           CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.Section1, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" OrElse
           CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.Section1, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""" OrElse
           CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.Section1, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""" Then
            rc = GetWindowPartInstructionValue_Case267_R75555(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Returns the incoming rc, the brickmould color or "No", whichever was set last.
        Return rc

    End Function
    ''' <summary>
    ''' Reached only when the frame answer is "Nail Fin Only". It applies rule 90324's fixed value
    ''' "No" to parts 109, 110 and 95; any other part gets rc back untouched.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R90325(ByVal AssemblyID As Integer,
                                                           ByVal PartID As Integer,
                                                           ByVal InstructionID As Integer,
                                                           ByVal rc As String,
                                                           ByVal oRule As BOMRule,
                                                           ByVal gaProps As GrilleAppInfo_WNPIV267,
                                                           ByVal winProps As WindowInfo_WNPIV267,
                                                           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim Answer As String = String.Empty

        If PartID = 109 OrElse
PartID = 110 OrElse
PartID = 95 Then

            Answer = "No"
            rc = Answer

            AddHistoryLogEntryStandardValueRule(90324, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "No")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Reached when one of the four PVC capped brickmould answers is chosen. It sets "No" for parts
    ''' 372, 373, 109, 110 and 95 and logs the change under rule 75554. Parts 109, 110 and 95 get
    ''' "No" on either the nail fin path or the brickmould path, but 372 and 373 get it only here.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R75555(ByVal AssemblyID As Integer,
                                                           ByVal PartID As Integer,
                                                           ByVal InstructionID As Integer,
                                                           ByVal rc As String,
                                                           ByVal oRule As BOMRule,
                                                           ByVal gaProps As GrilleAppInfo_WNPIV267,
                                                           ByVal winProps As WindowInfo_WNPIV267,
                                                           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim Answer As String = String.Empty

        If PartID = 372 OrElse
PartID = 373 OrElse
PartID = 109 OrElse
PartID = 110 OrElse
PartID = 95 Then

            Answer = "No"
            rc = Answer

            AddHistoryLogEntryStandardValueRule(75554, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "No")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Entry point for rule 68721. Only assembly IDs 193 through 198 pass through to the rule body;
    ''' for any other assembly rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R68721(ByVal AssemblyID As Integer,
                                                           ByVal PartID As Integer,
                                                           ByVal InstructionID As Integer,
                                                           ByVal rc As String,
                                                           ByVal oRule As BOMRule,
                                                           ByVal gaProps As GrilleAppInfo_WNPIV267,
                                                           ByVal winProps As WindowInfo_WNPIV267,
                                                           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rv As Boolean = (AssemblyID = 196 OrElse
        AssemblyID = 197 OrElse
        AssemblyID = 195 OrElse
        AssemblyID = 198 OrElse
        AssemblyID = 193 OrElse
        AssemblyID = 194)

        If rv Then
            rc = GetWindowPartInstructionValue_Case267_R68722(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Body of rule 68721. It first copies the current assembly's Exterior Frame Color unless the
    ''' part is 451 or the paint answer is "No". Rule 87363 then replaces that value with "No" for
    ''' eight parts when only the exterior is painted in one of three listed colors.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R68722(ByVal AssemblyID As Integer,
                                                           ByVal PartID As Integer,
                                                           ByVal InstructionID As Integer,
                                                           ByVal rc As String,
                                                           ByVal oRule As BOMRule,
                                                           ByVal gaProps As GrilleAppInfo_WNPIV267,
                                                           ByVal winProps As WindowInfo_WNPIV267,
                                                           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim Answer As String = String.Empty
        Dim rv As Boolean


        oRule.SetMainProperties(68720, 0, 0, 0, 267, 0)

        ' rv is the inverse of the exclusion test: part 451 or a paint answer of "No" blocks the
        ' frame color copy, and any other answer lets it run. Because OrElse short-circuits, the
        ' paint answer is not read at all for part 451.
        If PartID = 451 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Section1, "Color / Finish", "Paint")) = "No" Then
            rv = False
        Else
            rv = True
        End If

        If rv Then

            Answer = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            rc = Answer

            AddHistoryLogEntryVirtualFunctionRule(68720, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
        End If

        oRule.SetMainProperties(87363, 0, 0, 0, 0, 0)
        ' Each parenthesised pair repeats the "Exterior" paint test, so the whole condition means
        ' paint "Exterior" with an exterior color equal to one of the three listed values.
        ' Example: paint "Exterior" with the second listed color goes to rule 87363, while paint
        ' "Yes (Exterior and Interior Same)" never does, whatever the color.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Section1, "Color / Finish", "Paint")) = "Exterior" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Section1, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") _
         OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Section1, "Color / Finish", "Paint")) = "Exterior" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Section1, "Color / Finish", "Exterior Color")) = "A-23 gentek black") _
         OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Section1, "Color / Finish", "Paint")) = "Exterior" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Section1, "Color / Finish", "Exterior Color")) = "A-33 gentek slate") Then

            rc = GetWindowPartInstructionValue_Case267_R87363(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If


        Return rc

    End Function
    ''' <summary>
    ''' Rule 87361 sets "No" for eight parts, and 451 is not among them. Because the frame color
    ''' copy was also skipped for 451, that part keeps the rc it had on entry to rule 68722.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R87363(ByVal AssemblyID As Integer,
                                                           ByVal PartID As Integer,
                                                           ByVal InstructionID As Integer,
                                                           ByVal rc As String,
                                                           ByVal oRule As BOMRule,
                                                           ByVal gaProps As GrilleAppInfo_WNPIV267,
                                                           ByVal winProps As WindowInfo_WNPIV267,
                                                           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim Answer As String = String.Empty

        If PartID = 447 OrElse
PartID = 449 OrElse
PartID = 450 OrElse
PartID = 448 OrElse
PartID = 452 OrElse
PartID = 453 OrElse
PartID = 454 OrElse
PartID = 455 Then

            Answer = "No"
            rc = Answer

            AddHistoryLogEntryStandardValueRule(87361, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "No")
        End If

        Return rc

    End Function

#End Region

#Region "BOM Rule - 86262"

    ''' <summary>
    ''' Entry point for rule 86262; only parts 560 and 561 reach the rule body.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R86260(ByVal AssemblyID As Integer,
                                                           ByVal PartID As Integer,
                                                           ByVal InstructionID As Integer,
                                                           ByVal rc As String,
                                                           ByVal oRule As BOMRule,
                                                           ByVal gaProps As GrilleAppInfo_WNPIV267,
                                                           ByVal winProps As WindowInfo_WNPIV267,
                                                           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rv As Boolean = PartID = 560 OrElse PartID = 561

        If rv Then
            rc = GetWindowPartInstructionValue_Case267_R86261(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Runs four rule blocks in sequence for parts 560 and 561, and the last matching block wins.
    ''' Example: base color "Clear Anodized" with paint "Exterior" first copies the frame color,
    ''' since it is not "White #141". Rule 86835 then sets "S-14", and rule 86263 replaces that with
    ''' the exterior color lookup, which is the value returned.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R86261(ByVal AssemblyID As Integer,
                                                           ByVal PartID As Integer,
                                                           ByVal InstructionID As Integer,
                                                           ByVal rc As String,
                                                           ByVal oRule As BOMRule,
                                                           ByVal gaProps As GrilleAppInfo_WNPIV267,
                                                           ByVal winProps As WindowInfo_WNPIV267,
                                                           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim Answer As String = String.Empty
        Dim tempVal As String = ""

        oRule.SetMainProperties(86262, 0, 0, 0, 267, 0)

        ' Any base color other than "White #141" takes the current assembly's Exterior Frame
        ' Color; for "White #141" this block leaves rc as it came in.
        If CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Section1, "Base Color", "Exterior Aluminum Base Color")) <> "White #141" Then
            Answer = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            rc = Answer
            AddHistoryLogEntryVirtualFunctionRule(86262, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
        End If

        oRule.SetMainProperties(86835, 0, 0, 0, 267, 0)

        ' "Clear Anodized" has already passed the previous test, so here "S-14" always replaces
        ' the frame color just copied.
        If CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Section1, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
            Answer = "S-14"
            rc = Answer
            AddHistoryLogEntryStandardValueRule(86835, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "S-14")
        End If


        oRule.SetMainProperties(86263, 0, 0, 0, 267, 0)

        ' The two paint answers that carry a separate exterior color take the exterior color
        ' lookup. The "Same" answer is handled by the next block, so at most one of the two lookup
        ' blocks fires.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Section1, "Color / Finish", "Paint")) = "Exterior" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Section1, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            ' Lookup properties are set before the lookup variable is read. The color answer is
            ' read under Section2, while the conditions use Section1. The table key "166" passed
            ' to LookupAttribute repeats the second argument given here.
            oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
            tempVal = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Section2, "Color / Finish", "Exterior Color"))

            ' The selected exterior color is the lookup key; the other two key arguments are
            ' passed as empty strings.
            Answer = DataAccess.LookupAttribute(tempVal, String.Empty, String.Empty, "166")
            rc = Answer

            AddHistoryLogEntryLookupTableRule(86263, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "Paint Exterior Color")
        End If

        oRule.SetMainProperties(86264, 0, 0, 0, 267, 0)
        ' Only "Yes (Exterior and Interior Same)" uses the single paint color answer, which is
        ' looked up in table "88" following the same pattern as the exterior lookup.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Section1, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            oRule.SetLookupProperties(68, 88, "Paint Color")
            tempVal = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Section2, "Color / Finish", "Paint Color"))

            Answer = DataAccess.LookupAttribute(tempVal, String.Empty, String.Empty, "88")
            rc = Answer

            AddHistoryLogEntryLookupTableRule(86264, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "Paint Color")
        End If

        ' Returns the value from the last block that matched, or the incoming rc if no block
        ' matched.
        Return rc

    End Function

#End Region

#Region "BOM Rule - 88011"

    ''' <summary>
    ''' Entry point for rule 88011; only part 609 reaches the rule body.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R88011(ByVal AssemblyID As Integer,
                                                           ByVal PartID As Integer,
                                                           ByVal InstructionID As Integer,
                                                           ByVal rc As String,
                                                           ByVal oRule As BOMRule,
                                                           ByVal gaProps As GrilleAppInfo_WNPIV267,
                                                           ByVal winProps As WindowInfo_WNPIV267,
                                                           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rv As Boolean = PartID = 609

        If rv Then
            rc = GetWindowPartInstructionValue_Case267_R88012(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Rule body for part 609, with three blocks in order: frame color, exterior color lookup, then
    ''' "No". There is no "S-14" step, so "Clear Anodized" ends as "No" here, not "S-14" as it does
    ''' for parts 560 and 561.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R88012(ByVal AssemblyID As Integer,
                                                           ByVal PartID As Integer,
                                                           ByVal InstructionID As Integer,
                                                           ByVal rc As String,
                                                           ByVal oRule As BOMRule,
                                                           ByVal gaProps As GrilleAppInfo_WNPIV267,
                                                           ByVal winProps As WindowInfo_WNPIV267,
                                                           ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim Answer As String = String.Empty
        Dim tempVal As String = ""

        oRule.SetMainProperties(88013, 0, 0, 0, 267, 0)

        ' Uses the same base color test as rule 86262, so "White #141" skips the frame color copy.
        If CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Section1, "Base Color", "Exterior Aluminum Base Color")) <> "White #141" Then
            Answer = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            rc = Answer
            AddHistoryLogEntryVirtualFunctionRule(88013, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
        End If

        oRule.SetMainProperties(88015, 0, 0, 0, 267, 0)
        ' Only paint "Exterior" triggers the lookup here; unlike rule 86263, "Yes (Exterior and
        ' Interior Different)" does not.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Section1, "Color / Finish", "Paint")) = "Exterior" Then
            oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
            tempVal = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Section2, "Color / Finish", "Exterior Color"))

            Answer = DataAccess.LookupAttribute(tempVal, String.Empty, String.Empty, "166")
            rc = Answer

            AddHistoryLogEntryLookupTableRule(88015, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "Paint Exterior Color")
        End If

        oRule.SetMainProperties(88014, 0, 0, 0, 267, 0)

        ' In VB, AndAlso binds tighter than OrElse, so the test means: a "Clear Anodized" base
        ' color, or paint "Exterior" with one of the three listed exterior colors. Example: "Clear
        ' Anodized" gives "No" whatever the paint answer. Paint "Exterior" with an unlisted color
        ' keeps the lookup result from rule 88015.
        If CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Section1, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Section1, "Color / Finish", "Paint")) = "Exterior" _
            AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Section1, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" _
         OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Section1, "Color / Finish", "Exterior Color")) = "A-23 gentek black" _
         OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Section1, "Color / Finish", "Exterior Color")) = "A-33 gentek slate") Then
            ' This block runs last, so its "No" overrides both the frame color and the lookup
            ' result set above.
            Answer = "No"
            rc = Answer
            AddHistoryLogEntryStandardValueRule(88014, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.UPDATE, BomHistoryTargets.INSTRUCTION_ATTRIBUTE, "No")
        End If

        ' Returns the incoming rc when part 609 matches none of the three blocks.
        Return rc

    End Function

#End Region

End Class
