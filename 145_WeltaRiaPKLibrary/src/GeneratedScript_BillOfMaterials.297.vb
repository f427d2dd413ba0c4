' Builds the part text for instruction case 772 of a window's bill of materials by running a fixed
' sequence of rules that each may append a segment to one growing string. The main function sets
' up a BOMRule, a BOMLookupRoutineAttributes object and a WindowInfo_WNAIV772 holding
' questionnaire answers and cached custom-condition results. It then either tests a condition
' inline and appends literal text, or passes the current string to a helper that returns it,
' possibly extended. Every append, and the one overwrite, is followed by a history-log call with
' the rule number, the string as it now stands and the text that was added. Because segments are
' concatenated, the order of rules is the order of the text in the result.
Option Strict Off
Option Explicit On

Imports System
Imports ZALDETIA.Data
Imports WeltaRia
Imports ZALDETIA.PlugIn.ParadigmPlus

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Returns the concatenation of every segment whose rule fires, starting from an empty string.
    ''' Worked example with only the left-sidelite condition true and nothing else firing: "SLI-" is
    ''' appended, then "L", then the unconditional " ", giving "SLI-L ". The result is not trimmed,
    ''' so leading and trailing spaces from the rules remain part of the value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case772(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sPart As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        ' The same rule object is shared by every inline check and every helper; SetMainProperties
        ' is called on it before each questionnaire read, with the same number that the following
        ' history entry uses, so that read and log refer to the same rule.
        Dim oRule As BOMRule = New BOMRule
        Dim oAttributes As BOMLookupRoutineAttributes
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sOtherInstructionPart As String = String.Empty
        Dim bCondition As Boolean

        'setup the lookup attributes object
        Dim winInfo As New WindowInfo_WNAIV772(oWin)
        ' oAttributes is built once and passed to every CustomCondition call and every helper, so
        ' all rules see the same window and assembly.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Lazy caching pattern used throughout: while the CFNotSet flag is set, the condition is
        ' evaluated, stored in CF_ and the flag cleared; later checks of the same name read the
        ' stored value. Changing one of these blocks without clearing the flag would make the
        ' condition re-evaluate on each use.
        If winInfo.CFNotSet_ICAP922 Then
            winInfo.CF_ICAP922 = CustomCondition("ICAP922", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP922 = False
        End If
        ' Each helper below receives sPart and returns it, so a helper that fires adds its text
        ' after everything appended by earlier helpers; reordering these blocks reorders the
        ' segments in the result.
        If winInfo.CF_ICAP922 Then
            sPart = GetWindowInstructionValue_Case772_R72234(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP923 Then
            winInfo.CF_ICAP923 = CustomCondition("ICAP923", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP923 = False
        End If
        If winInfo.CF_ICAP923 Then
            sPart = GetWindowInstructionValue_Case772_R72238(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP790 Then
            winInfo.CF_ICAP790 = CustomCondition("ICAP790", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP790 = False
        End If
        If winInfo.CF_ICAP790 Then
            sPart = GetWindowInstructionValue_Case772_R67313(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP791 Then
            winInfo.CF_ICAP791 = CustomCondition("ICAP791", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP791 = False
        End If
        If winInfo.CF_ICAP791 Then
            sPart = GetWindowInstructionValue_Case772_R67316(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP792 Then
            winInfo.CF_ICAP792 = CustomCondition("ICAP792", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP792 = False
        End If
        If winInfo.CF_ICAP792 Then
            sPart = GetWindowInstructionValue_Case772_R67318(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP981 Then
            winInfo.CF_ICAP981 = CustomCondition("ICAP981", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP981 = False
        End If
        If winInfo.CF_ICAP981 Then
            sPart = GetWindowInstructionValue_Case772_R74193(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP793 Then
            winInfo.CF_ICAP793 = CustomCondition("ICAP793", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP793 = False
        End If
        If winInfo.CF_ICAP793 Then
            sPart = GetWindowInstructionValue_Case772_R67325(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP794 Then
            winInfo.CF_ICAP794 = CustomCondition("ICAP794", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP794 = False
        End If
        If winInfo.CF_ICAP794 Then
            sPart = GetWindowInstructionValue_Case772_R67331(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP966 Then
            winInfo.CF_ICAP966 = CustomCondition("ICAP966", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP966 = False
        End If
        If winInfo.CF_ICAP966 Then
            sPart = GetWindowInstructionValue_Case772_R73437(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP795 Then
            winInfo.CF_ICAP795 = CustomCondition("ICAP795", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP795 = False
        End If
        If winInfo.CF_ICAP795 Then
            sPart = GetWindowInstructionValue_Case772_R67343(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP796 Then
            winInfo.CF_ICAP796 = CustomCondition("ICAP796", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP796 = False
        End If
        If winInfo.CF_ICAP796 Then
            sPart = GetWindowInstructionValue_Case772_R67352(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP942 Then
            winInfo.CF_ICAP942 = CustomCondition("ICAP942", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP942 = False
        End If
        If winInfo.CF_ICAP942 Then
            sPart = GetWindowInstructionValue_Case772_R72637(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP797 Then
            winInfo.CF_ICAP797 = CustomCondition("ICAP797", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP797 = False
        End If
        If winInfo.CF_ICAP797 Then
            sPart = GetWindowInstructionValue_Case772_R67364(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP955 Then
            winInfo.CF_ICAP955 = CustomCondition("ICAP955", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP955 = False
        End If
        If winInfo.CF_ICAP955 Then
            sPart = GetWindowInstructionValue_Case772_R72748(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP924 Then
            winInfo.CF_ICAP924 = CustomCondition("ICAP924", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP924 = False
        End If
        If winInfo.CF_ICAP924 Then
            sPart = GetWindowInstructionValue_Case772_R72241(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP925 Then
            winInfo.CF_ICAP925 = CustomCondition("ICAP925", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP925 = False
        End If
        If winInfo.CF_ICAP925 Then
            sPart = GetWindowInstructionValue_Case772_R72244(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP980 Then
            winInfo.CF_ICAP980 = CustomCondition("ICAP980", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP980 = False
        End If
        If winInfo.CF_ICAP980 Then
            sPart = GetWindowInstructionValue_Case772_R74067(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        ' The condition is unit type other than "Complete Unit" AND ICAP825; ICAP825 is evaluated
        ' only when the first test passes, giving short-circuit behaviour by hand.
        oRule.SetMainProperties(73766, 0, 0, 0, 0, 0)
        bCondition = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Text_Value, winInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.Questionnaire, "Unit Type", "Unit Type")) = "Complete Unit")
        If bCondition Then
            If winInfo.CFNotSet_ICAP825 Then
                winInfo.CF_ICAP825 = CustomCondition("ICAP825", New CustomBOMValueConditionParam(oAttributes))
                winInfo.CFNotSet_ICAP825 = False
            End If
            bCondition = winInfo.CF_ICAP825
        End If
        If bCondition Then
            sPart = GetWindowInstructionValue_Case772_R73766(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        If winInfo.CFNotSet_ICAP993 Then
            winInfo.CF_ICAP993 = CustomCondition("ICAP993", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_ICAP993 = False
        End If
        If winInfo.CF_ICAP993 Then
            sPart = GetWindowInstructionValue_Case772_R75038(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        ' Together with the block below this computes (series 1 OR series 18) AND ICAP992. For
        ' series 18 the first test fails, the second branch runs and ICAP992 is evaluated there;
        ' for series 1 with ICAP992 false, the second branch is reached but fails on the series
        ' test. The cache keeps ICAP992 from being evaluated twice.
        bCondition = winInfo.iSeriesID = 1
        If bCondition Then
            If winInfo.CFNotSet_ICAP992 Then
                winInfo.CF_ICAP992 = CustomCondition("ICAP992", New CustomBOMValueConditionParam(oAttributes))
                winInfo.CFNotSet_ICAP992 = False
            End If
            bCondition = winInfo.CF_ICAP992
        End If
        If Not bCondition Then
            bCondition = winInfo.iSeriesID = 18
            If bCondition Then
                If winInfo.CFNotSet_ICAP992 Then
                    winInfo.CF_ICAP992 = CustomCondition("ICAP992", New CustomBOMValueConditionParam(oAttributes))
                    winInfo.CFNotSet_ICAP992 = False
                End If
                bCondition = winInfo.CF_ICAP992
            End If
        End If
        If bCondition Then
            sPart = GetWindowInstructionValue_Case772_R75035(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        ' Appends " VRP" when the paint-exterior answer is exactly "Yes" and the series is 19 or
        ' 24; the answer is read again in each branch, but only the branch whose series matches
        ' reads it, because of AndAlso.
        oRule.SetMainProperties(73360, 0, 772, 0, 0, 0)
        If (winInfo.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintBellevueMobileSashExteriorAnswer", RuleVariableTypes.Text_Value, winInfo.QV4_ColorFinish_PaintBellevueMobileSashExteriorAnswer, RuleSections.Questionnaire, "Color / Finish", "Paint Bellevue Mobile Sash Exterior")) = "Yes") OrElse (winInfo.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintBellevueMobileSashExteriorAnswer", RuleVariableTypes.Text_Value, winInfo.QV4_ColorFinish_PaintBellevueMobileSashExteriorAnswer, RuleSections.Questionnaire, "Color / Finish", "Paint Bellevue Mobile Sash Exterior")) = "Yes") Then
            sOtherInstructionPart = " VRP"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(73360, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " VRP")
        End If
        ' Either sidelite side adds the "SLI-" prefix once; the two blocks that follow then add
        ' "L" and/or "R". With both sides present the text is "SLI-LR", always left before right.
        ' The conditions are cached here, so the later checks reuse these results.
        If winInfo.CFNotSet_HasRightSidelite Then
            winInfo.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_HasRightSidelite = False
        End If
        bCondition = winInfo.CF_HasRightSidelite
        If Not bCondition Then
            If winInfo.CFNotSet_HasLeftSidelite Then
                winInfo.CF_HasLeftSidelite = CustomCondition("HasLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
                winInfo.CFNotSet_HasLeftSidelite = False
            End If
            bCondition = winInfo.CF_HasLeftSidelite
        End If
        If bCondition Then
            sOtherInstructionPart = "SLI-"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(72248, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "SLI-")
        End If
        If winInfo.CFNotSet_HasLeftSidelite Then
            winInfo.CF_HasLeftSidelite = CustomCondition("HasLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_HasLeftSidelite = False
        End If
        If winInfo.CF_HasLeftSidelite Then
            sOtherInstructionPart = "L"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(72249, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "L")
        End If
        If winInfo.CFNotSet_HasRightSidelite Then
            winInfo.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_HasRightSidelite = False
        End If
        If winInfo.CF_HasRightSidelite Then
            sOtherInstructionPart = "R"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(72250, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "R")
        End If
        ' Always fires, adding a single space after the sidelite segment, or after the earlier
        ' segments when there is no sidelite.
        If True Then
            sOtherInstructionPart = " "
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(75036, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " ")
        End If
        ' The toplite helper appends after the separating space, so its text starts a new segment.
        If winInfo.CFNotSet_IsToplitePresent Then
            winInfo.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomBOMValueConditionParam(oAttributes))
            winInfo.CFNotSet_IsToplitePresent = False
        End If
        If winInfo.CF_IsToplitePresent Then
            sPart = GetWindowInstructionValue_Case772_R73442(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        ' Fires only for "Frame Only" units whose lock type is neither "None" nor "Prep for
        ' Mortise Handle"; an empty lock answer differs from both, so it passes those two tests.
        oRule.SetMainProperties(72333, 0, 772, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Text_Value, winInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.Questionnaire, "Unit Type", "Unit Type")) = "Frame Only" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text_Value, winInfo.QV6_Hardware_LockTypeAnswer, RuleSections.Questionnaire, "Hardware", "Lock Type")) <> "None") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text_Value, winInfo.QV6_Hardware_LockTypeAnswer, RuleSections.Questionnaire, "Hardware", "Lock Type")) <> "Prep for Mortise Handle") Then
            sOtherInstructionPart = " HW-KIT"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(72333, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " HW-KIT")
        End If
        ' Round-top and cambered-top styles are tested separately for series 4 and 22; a given
        ' door model answer can equal at most one of the two texts, so at most one of " STYL-RT"
        ' and " STYL-CT" is added.
        oRule.SetMainProperties(72435, 0, 772, 0, 0, 0)
        If (winInfo.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Garden_DoorModelAnswer", RuleVariableTypes.Text_Value, winInfo.QV8_Garden_DoorModelAnswer, RuleSections.Questionnaire, "Garden", "Door Model")) = "Round Top") OrElse (winInfo.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Garden_DoorModelAnswer", RuleVariableTypes.Text_Value, winInfo.QV8_Garden_DoorModelAnswer, RuleSections.Questionnaire, "Garden", "Door Model")) = "Round Top") Then
            sOtherInstructionPart = " STYL-RT"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(72435, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " STYL-RT")
        End If
        oRule.SetMainProperties(72436, 0, 772, 0, 0, 0)
        If (winInfo.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Garden_DoorModelAnswer", RuleVariableTypes.Text_Value, winInfo.QV8_Garden_DoorModelAnswer, RuleSections.Questionnaire, "Garden", "Door Model")) = "Cambered Top") OrElse (winInfo.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Garden_DoorModelAnswer", RuleVariableTypes.Text_Value, winInfo.QV8_Garden_DoorModelAnswer, RuleSections.Questionnaire, "Garden", "Door Model")) = "Cambered Top") Then
            sOtherInstructionPart = " STYL-CT"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(72436, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " STYL-CT")
        End If
        ' Series 18 only, when the sash lock answer is exactly "Sash Lock".
        oRule.SetMainProperties(75970, 0, 772, 0, 0, 0)
        If winInfo.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Hardware_SashLockAnswer", RuleVariableTypes.Text_Value, winInfo.QV9_Hardware_SashLockAnswer, RuleSections.Questionnaire, "Hardware", "Sash Lock")) = "Sash Lock" Then
            sOtherInstructionPart = " BR"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(75970, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " BR")
        End If
        ' " KD" is added for "Knocked Down" assembly in series 1 or 18.
        oRule.SetMainProperties(75949, 0, 772, 0, 0, 0)
        If (winInfo.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_AssemblyAnswer", RuleVariableTypes.Text_Value, winInfo.QV10_UnitType_AssemblyAnswer, RuleSections.Questionnaire, "Unit Type", "Assembly")) = "Knocked Down") OrElse (winInfo.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_AssemblyAnswer", RuleVariableTypes.Text_Value, winInfo.QV10_UnitType_AssemblyAnswer, RuleSections.Questionnaire, "Unit Type", "Assembly")) = "Knocked Down") Then
            sOtherInstructionPart = " KD"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(75949, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " KD")
        End If
        ' Series 1 only: unit type "Glass Only" or "Panel Only" combined with glass vintage "Pre
        ' 2016" adds " T:5/8". Each branch reads the unit type and vintage again under the same
        ' rule number.
        oRule.SetMainProperties(76013, 0, 772, 0, 0, 0)
        If (winInfo.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Text_Value, winInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.Questionnaire, "Unit Type", "Unit Type")) = "Glass Only" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_DMAGlassVintageAnswer", RuleVariableTypes.Text_Value, winInfo.QV12_Glass_DMAGlassVintageAnswer, RuleSections.Questionnaire, "Glass", "DMA Glass Vintage")) = "Pre 2016") OrElse (winInfo.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Text_Value, winInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.Questionnaire, "Unit Type", "Unit Type")) = "Panel Only" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_DMAGlassVintageAnswer", RuleVariableTypes.Text_Value, winInfo.QV12_Glass_DMAGlassVintageAnswer, RuleSections.Questionnaire, "Glass", "DMA Glass Vintage")) = "Pre 2016") Then
            sOtherInstructionPart = " T:5/8"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(76013, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " T:5/8")
        End If
        ' For the Mezzanine product type the whole string built so far is replaced by a single
        ' space and logged as Overwrite instead of Add. Rules after this point still append, so
        ' "SLI-L  HW-KIT" becomes " ", and an all-PVC sill then gives "  APS".
        If winInfo.iPType = ProductTypes.Mezzanine Then
            sOtherInstructionPart = " "
            sPart = sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(75471, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Overwrite, BomHistoryTargets.Part, " ")
        End If
        oRule.SetMainProperties(82791, 0, 772, 0, 0, 0)
        ' Sill, glazing and screen rules run after the possible overwrite, so their segments
        ' survive for every product type.
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_SillTypeAnswer", RuleVariableTypes.Text_Value, winInfo.QV14_Frame_SillTypeAnswer, RuleSections.Questionnaire, "Frame", "Sill Type")) = "All PVC Sill" Then
            sOtherInstructionPart = " APS"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(82791, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " APS")
        End If
        oRule.SetMainProperties(82846, 0, 772, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV15_Glass_GlazingMethodAnswer", RuleVariableTypes.Text_Value, winInfo.QV15_Glass_GlazingMethodAnswer, RuleSections.Questionnaire, "Glass", "Glazing Method")) = "Laminated - Sealed Unit" Then
            sOtherInstructionPart = " LAM"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(82846, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " LAM")
        End If
        ' This helper is gated only by series 18, with no SetMainProperties or custom condition
        ' here, so it starts with the rule object still set to 82846 from the previous check.
        If winInfo.iSeriesID = 18 Then
            sPart = GetWindowInstructionValue_Case772_R84230(AssemblyID, InstructionID, sPart, oRule, winInfo, oAttributes)
        End If
        ' The screen center mullion segment is the last one appended, so " SCM" ends the value
        ' whenever it fires.
        oRule.SetMainProperties(85357, 0, 772, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenCenterMullionAnswer", RuleVariableTypes.Text_Value, winInfo.QV21_Screen_ScreenCenterMullionAnswer, RuleSections.Questionnaire, "Screen", "Screen Center Mullion")) = "Yes" Then
            sOtherInstructionPart = " SCM"
            sPart += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(85357, sPart, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " SCM")
        End If
        ' The returned text may be empty when no rule fires and the product is not Mezzanine,
        ' except that the unconditional space always contributes at least " ".
        Return sPart
    End Function
    ''' <summary>
    ''' Sub-rule for condition ICAP922: sets rule 75993 before reading the unit type and delegates
    ''' to the 75993 helper unless the unit type is exactly "Brickmould"; otherwise rc is returned
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case772_R72234(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV772, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(75993, 0, 0, 0, 0, 0)
        Dim bSpecialCalc As Boolean
        bSpecialCalc = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Text_Value, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.Questionnaire, "Unit Type", "Unit Type")) <> "Brickmould")
        If bSpecialCalc Then
            rc = GetWindowInstructionValue_Case772_R75993(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Appends the value of the "Slider Attachment - Anodized Sill Extension" instruction from the
    ''' current assembly, then a space. The first history entry records the lookup name and its two
    ''' arguments, the second records the literal space.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case772_R75993(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV772, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sOtherInstructionPart As String = String.Empty
        If True Then
            sOtherInstructionPart = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Anodized Sill Extension")
            ' String concatenation in Visual Basic treats a Nothing string as empty, so a lookup
            ' that yields nothing still leaves rc followed only by the space added below.
            rc += sOtherInstructionPart
            AddHistoryLogEntryVirtualFunctionRule(72233, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Attachment - Anodized Sill Extension"})
            ' The trailing space keeps this lookup's text apart from whatever segment the next
            ' rule appends.
            sOtherInstructionPart = " "
            rc += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(72235, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " ")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Same pattern as the 75993 helper but for "Slider Attachment - Hybrid Sill", with no
    ''' unit-type test of its own; the caller runs it only when ICAP923 holds.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case772_R72238(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV772, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sOtherInstructionPart As String = String.Empty
        If True Then
            sOtherInstructionPart = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Hybrid Sill")
            rc += sOtherInstructionPart
            ' Logged under 72236 with the lookup arguments, and the space below under 72237; if
            ' both ICAP922 and ICAP923 hold, the two lookups appear one after the other, each
            ' followed by its own space.
            AddHistoryLogEntryVirtualFunctionRule(72236, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Attachment - Hybrid Sill"})
            sOtherInstructionPart = " "
            rc += sOtherInstructionPart
            AddHistoryLogEntryStandardValueRule(72237, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Part, " ")
        End If
        Return rc
    End Function

End Class
