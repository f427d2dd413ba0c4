#Region "Imports statements"

Imports System
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Data
Imports System.Data.SqlClient
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.DataAccessLayer
Imports ZALDETIA.Interface
Imports System.Linq

#End Region

#Region "PKLibrary_BillOfMaterials"
Partial Public Class GeneratedScript_BillOfMaterials

    Inherits NonCS_BillOfMaterials

#Region " Private Methods "


#Region " Product: WNPC - Window Premium Plus Clad "
#Region " Case 495 "
#Region " Group 2834 "

#Region " Method GetWindowPartIDValue_Case495_R87514 "
	''' <summary>
	''' Method: GetWindowPartIDValue_Case495_R87514
	''' </summary>
	''' <param name="AssemblyID">The ID of the assembly the product is associated to.</param>
	''' <param name="PartID">The ID of the product we are retrieving BOM information for.</param>
	''' <param name="rc">The current part number being constructed for the product passed in.</param>
	''' <param name="oRule">A reference to a NonCS_BillOfMaterials.BOMRule object that provides general information about the currently processed business rule.</param>
	''' <param name="winProps">An instance of the WindowInfo_WNPC495 object that has exposed all of the associated window properties.</param>
	''' <param name="oAttributes">An instance of the BOMLookupRoutineAttributes object that defines the datasource and attributes associated to the lookup routine.</param>
	''' <returns>String</returns>
	''' <history>
	''' 	12/27/2011	2.52.22.00	Tracker#587 - Created Routine
	''' </history>
    Private Function GetWindowPartIDValue_Case495_R87514(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' Holds the code appended by the rule that matched, so the history entry can name it.
        Dim sValue As String = String.Empty

        ' The rule id set here is the one logged if this rule matches. It is set before the
        ' condition because every CSRuleVariableValue call in the condition receives oRule.
        oRule.SetMainProperties(87474, 0, 0, 495, 0, 0)

        ' Appends WC when the exterior handle answer is White, or when it is Color Match and the
        ' color checked is neither A-19 gentek commercial brown nor A-23 gentek black. Which
        ' answer is checked depends on Paint. For "Exterior" and "Yes (Exterior and Interior
        ' Different)" it is Exterior Color. For "Yes (Exterior and Interior Same)" it is Paint
        ' Color. With Color Match and any other Paint answer, such as "No" or "Interior", none of
        ' the three rules in this method matches and rc comes back unchanged.
        If CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "White" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.NA, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.NA, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.NA, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.NA, "Color / Finish", "Paint Color")) <> "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.NA, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.NA, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") Then
            sValue = "WC"
            rc &= sValue
            ' The entry is logged after the append, so it records the part number including the
            ' new code. The rule id matches the one set on oRule above, and sValue is logged as
            ' the part added.
            AddHistoryLogEntryStandardValueRule(87474, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumberPart, sValue)
        End If


        oRule.SetMainProperties(87475, 0, 0, 495, 0, 0)

        ' This is the brown counterpart of the WC rule: a Brown handle, or Color Match where the
        ' same Paint-dependent color equals A-19 gentek commercial brown. WC excludes exactly A-19
        ' and A-23, and each rule compares the handle answer to a different literal. So for one
        ' set of answers at most one of WC, BC and KC is appended. A color added here or in KC
        ' must also be excluded from WC, or two codes would be appended.
        If CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Brown" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.NA, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.NA, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.NA, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
            sValue = "BC"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(87475, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumberPart, sValue)
        End If


        oRule.SetMainProperties(87476, 0, 0, 495, 0, 0)

        ' Same pattern as the BC rule, keyed on a Black handle or on A-23 gentek black.
        If CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Black" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.NA, "Color / Finish", "Exterior Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.NA, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.NA, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.NA, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
            sValue = "KC"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(87476, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumberPart, sValue)
        End If


        ' rc is passed ByVal, so the appends above change only this copy, and callers must use the
        ' returned string. For example, rc "P" with a White handle comes back as "PWC".
        Return rc

    End Function

#End Region

#Region " Method GetWindowPartIDValue_Case495_R84447 "
	''' <summary>
	''' Method: GetWindowPartIDValue_Case495_R84447
	''' </summary>
	''' <param name="AssemblyID">The ID of the assembly the product is associated to.</param>
	''' <param name="PartID">The ID of the product we are retrieving BOM information for.</param>
	''' <param name="rc">The current part number being constructed for the product passed in.</param>
	''' <param name="oRule">A reference to a NonCS_BillOfMaterials.BOMRule object that provides general information about the currently processed business rule.</param>
	''' <param name="winProps">An instance of the WindowInfo_WNPC495 object that has exposed all of the associated window properties.</param>
	''' <param name="oAttributes">An instance of the BOMLookupRoutineAttributes object that defines the datasource and attributes associated to the lookup routine.</param>
	''' <returns>String</returns>
	''' <history>
	''' 	4/3/2012	2.52.22.00	Tracker#619 - Created Routine
	''' </history>
    Private Function GetWindowPartIDValue_Case495_R84447(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String


        ' Grouping rules here pass 0 where the rules that append a code pass 495. The id set is
        ' the one CSRuleVariableValue receives through oRule for the condition below.
        oRule.SetMainProperties(87483, 0, 0, 0, 0, 0)

        ' These three Paint answers take the color code from the interior aluminum base color.
        ' This set and the one below share no answer, so at most one branch runs. A Paint answer
        ' outside both sets leaves rc unchanged.
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Unanswered" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Exterior" Then
            ' The result is assigned back because rc is ByVal; the nested rule returns the
            ' extended part number.
            rc = GetWindowPartIDValue_Case495_R87483(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        ' Resetting the rule id matters even when the first branch ran, because the nested method
        ' left oRule set to its own last rule.
        oRule.SetMainProperties(87488, 0, 0, 0, 0, 0)

        ' The other three Paint answers branch on the door type instead.
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            ' As above, the returned part number replaces rc.
            rc = GetWindowPartIDValue_Case495_R87488(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        ' Holds whatever the selected branch appended, or the input unchanged when no Paint answer
        ' matched.
        Return rc

    End Function

#End Region

#Region " Method GetWindowPartIDValue_Case495_R87483 "
	''' <summary>
	''' Method: GetWindowPartIDValue_Case495_R87483
	''' </summary>
	''' <param name="AssemblyID">The ID of the assembly the product is associated to.</param>
	''' <param name="PartID">The ID of the product we are retrieving BOM information for.</param>
	''' <param name="rc">The current part number being constructed for the product passed in.</param>
	''' <param name="oRule">A reference to a NonCS_BillOfMaterials.BOMRule object that provides general information about the currently processed business rule.</param>
	''' <param name="winProps">An instance of the WindowInfo_WNPC495 object that has exposed all of the associated window properties.</param>
	''' <param name="oAttributes">An instance of the BOMLookupRoutineAttributes object that defines the datasource and attributes associated to the lookup routine.</param>
	''' <returns>String</returns>
	''' <history>
	''' 	4/3/2012	2.52.22.00	Tracker#619 - Created Routine
	''' </history>
    Private Function GetWindowPartIDValue_Case495_R87483(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty

        ' The base-color answers are distinct literals, so at most one of the four rules in this
        ' method appends a code.
        oRule.SetMainProperties(87484, 0, 0, 495, 0, 0)

        ' The comparison needs the full answer text, including the code in parentheses. An answer
        ' of just "White" matches none of these rules. WC, BC and KC are the same suffixes R87514
        ' appends for the handle color.
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV22_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.NA, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)" Then
            sValue = "WC"
            rc &= sValue
            ' Logged after the append, so the recorded part number ends with the new code. For
            ' example, rc "P" with "White (K-1285)" is logged and returned as "PWC".
            AddHistoryLogEntryStandardValueRule(87484, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumberPart, sValue)
        End If


        oRule.SetMainProperties(87485, 0, 0, 495, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV22_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV22_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.NA, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            sValue = "BC"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(87485, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumberPart, sValue)
        End If


        oRule.SetMainProperties(87486, 0, 0, 495, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV22_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV22_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.NA, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)" Then
            sValue = "KC"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(87486, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumberPart, sValue)
        End If


        oRule.SetMainProperties(87487, 0, 0, 495, 0, 0)

        ' AC is appended only here and not by the handle-color rules. A base color other than
        ' these four appends nothing, and rc is returned as it came in.
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV22_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.NA, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized" Then
            sValue = "AC"
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(87487, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartNumberPart, sValue)
        End If


        ' Unchanged from the input when the base color matched none of the four rules.
        Return rc

    End Function

#End Region

#Region " Method GetWindowPartIDValue_Case495_R87488 "
	''' <summary>
	''' Method: GetWindowPartIDValue_Case495_R87488
	''' </summary>
	''' <param name="AssemblyID">The ID of the assembly the product is associated to.</param>
	''' <param name="PartID">The ID of the product we are retrieving BOM information for.</param>
	''' <param name="rc">The current part number being constructed for the product passed in.</param>
	''' <param name="oRule">A reference to a NonCS_BillOfMaterials.BOMRule object that provides general information about the currently processed business rule.</param>
	''' <param name="winProps">An instance of the WindowInfo_WNPC495 object that has exposed all of the associated window properties.</param>
	''' <param name="oAttributes">An instance of the BOMLookupRoutineAttributes object that defines the datasource and attributes associated to the lookup routine.</param>
	''' <returns>String</returns>
	''' <history>
	''' 	4/3/2012	2.52.22.00	Tracker#619 - Created Routine
	''' </history>
    Private Function GetWindowPartIDValue_Case495_R87488(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String


        oRule.SetMainProperties(87519, 0, 0, 0, 0, 0)

        ' Only these exact door-type texts branch. Any other answer, including "Unanswered",
        ' leaves rc unchanged.
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.NA, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then
            ' The returned part number replaces rc because rc is ByVal.
            rc = GetWindowPartIDValue_Case495_R87519(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        ' Reset because R87519 may have left oRule on one of its own rule ids.
        oRule.SetMainProperties(87520, 0, 0, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.NA, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
            ' As above, the result must be assigned back to rc.
            rc = GetWindowPartIDValue_Case495_R87520(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        ' At most one door-type branch runs, since the two texts differ.
        Return rc

    End Function

#End Region

#End Region
#End Region
#End Region

#End Region

End Class
#End Region
