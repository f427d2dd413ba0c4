' Builds a part ID value for window case 495 by passing the string rc through a chain of rule
' routines. Each routine tests configurator answers held in winProps through CSRuleVariableValue
' and returns rc, possibly with short codes appended. Routing routines such as R84369, R84451 and
' R87498 only decide which deeper routine runs. R87520 and R87493 append two-letter color codes
' and log each append through AddHistoryLogEntryStandardValueRule. Before each test, oRule is set
' to the rule number that test belongs to. Because rc is passed ByVal, every caller must reassign
' rc from the return value, so codes land in rc in the order the calls are made.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends a lock color code, WC, BC or KC, chosen from the Lock Color answer. For "Color
    ''' Match" the code instead comes from a color answer picked by the Paint answer: the Interior
    ''' Color answer with Paint "Interior" or "Yes (Exterior and Interior Different)", and the Paint
    ''' Color answer with "Yes (Exterior and Interior Same)". With any other Paint answer, a "Color
    ''' Match" lock appends nothing and rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87520(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' rValue only holds the code of the last matched rule; the result itself is carried in rc.
        Dim rValue As String = String.Empty

        ' Tags oRule with rule 87518 before its conditions are evaluated; the same number goes to
        ' the history log below, so the two must change together.
        oRule.SetMainProperties(87518, 0, 0, 495, 0, 0)
        ' WC is the fallback for a "Color Match" lock: it fires when the selected color answer is
        ' neither "A-19 gentek commercial brown" nor "A-23 gentek black". Those are exactly the
        ' two colors the BC and KC rules claim, so for one set of answers at most one of the three
        ' codes is appended.
        If CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Luma White" _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Color Match" _
            AndAlso (((CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Interior" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.DropDown, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Interior, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.DropDown, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Interior, "Color / Finish", "Interior Color")) <> "A-23 gentek black")) _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Color Match" _
            AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.DropDown, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Interior, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.DropDown, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Interior, "Color / Finish", "Paint Color")) <> "A-23 gentek black")) _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Color Match" _
            AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.DropDown, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Interior, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.DropDown, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Interior, "Color / Finish", "Interior Color")) <> "A-23 gentek black"))) Then
            rValue = "WC"
            ' The code is appended before logging so the log entry receives the accumulated rc
            ' including WC.
            rc = rc & rValue
            ' Logs rule 87518 as an AddValue on the part value, passing both the updated rc and
            ' the code just added.
            Call AddHistoryLogEntryStandardValueRule(87518, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddValue, BomHistoryTargets.PartValue, "WC")
        End If

        oRule.SetMainProperties(87521, 0, 0, 495, 0, 0)
        ' Example: Lock Color "Color Match", Paint "Interior" and Interior Color "A-19 gentek
        ' commercial brown" fail the WC rule above and match here, so "BC" is appended. The same
        ' colors under Paint "Exterior" match neither rule.
        If CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Luma Brown" _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Color Match" _
            AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Interior" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.DropDown, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Interior, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")) _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Color Match" _
            AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.DropDown, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Interior, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")) _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Color Match" _
            AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.DropDown, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Interior, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")) Then
            rValue = "BC"
            rc = rc & rValue
            Call AddHistoryLogEntryStandardValueRule(87521, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddValue, BomHistoryTargets.PartValue, "BC")
        End If

        oRule.SetMainProperties(87522, 0, 0, 495, 0, 0)
        ' Mirrors the BC rule with "A-23 gentek black". The first Color Match clause has no inner
        ' grouping, but since AndAlso binds tighter than OrElse it evaluates the same way as the
        ' others.
        If CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Luma Black" _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Color Match" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Interior" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.DropDown, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Interior, "Color / Finish", "Interior Color")) = "A-23 gentek black") _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Color Match" _
            AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.DropDown, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Interior, "Color / Finish", "Paint Color")) = "A-23 gentek black")) _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.DropDown, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Interior, "Hardware", "Lock Color")) = "Color Match" _
            AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.DropDown, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Interior, "Color / Finish", "Interior Color")) = "A-23 gentek black")) Then
            rValue = "KC"
            rc = rc & rValue
            ' Example: Lock Color "Luma Black" with rc passed in as "AB" returns "ABKC", and the
            ' log entry for rule 87522 receives "ABKC".
            Call AddHistoryLogEntryStandardValueRule(87522, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddValue, BomHistoryTargets.PartValue, "KC")
        End If

        ' Returns rc rather than rValue, so a call that matches no rule yields the input unchanged
        ' instead of an empty string.
        Return rc

    End Function

    ''' <summary>
    ''' Runs the exterior-row and interior-row routines depending on two custom conditions about the
    ''' assembly. The two checks are independent, so both routines can run, in which case the
    ''' exterior codes land in rc ahead of the interior codes.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R84369(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' The CFNotSet flag makes the condition lazy. CustomCondition is evaluated only when the
        ' flag is still set, and later calls with the same winProps reuse the stored result.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If

        ' rc is reassigned from the return value because the called routine receives its own ByVal
        ' copy of the string.
        If winProps.CF_DoesAssemblyNameContainExteriorRow Then
            rc = GetWindowPartIDValue_Case495_R84451(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Same lazy caching as above with its own flag, so a repeat call with the same winProps
        ' skips this CustomCondition as well.
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If

        If winProps.CF_DoesAssemblyNameContainInteriorRow Then
            ' Runs after the exterior branch, so interior codes are appended to whatever that
            ' branch already added.
            rc = GetWindowPartIDValue_Case495_R84452(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Routes on the Paint answer. "No", "Unanswered" and "Interior" go to the base color routine
    ''' R87493, while "Exterior" and both "Yes" answers go to the door routine R87498. The two
    ''' answer lists share no value, and any answer outside them runs neither branch and returns rc
    ''' as given.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R84451(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Routing rules like this one pass 0 in the fourth position of SetMainProperties, where
        ' the rules that append a value pass 495.
        oRule.SetMainProperties(87493, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "No" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Unanswered" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Interior" Then
            rc = GetWindowPartIDValue_Case495_R87493(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' This test runs whether or not the first branch ran, and any codes R87493 already added
        ' stay in front of those from R87498.
        oRule.SetMainProperties(87498, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Exterior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.DropDown, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Interior, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            rc = GetWindowPartIDValue_Case495_R87498(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Appends one base color code from the Exterior Aluminum Base Color answer. "White (K-1285)"
    ''' gives WH, "Commercial Brown (K-7390)" gives BR, "Black (K-90421)" gives BK and "Clear
    ''' Anodized" gives AN. All four tests compare the same answer with distinct strings, so at most
    ''' one code is added, and any other answer leaves rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87493(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rValue As String = String.Empty

        oRule.SetMainProperties(87494, 0, 0, 495, 0, 0)
        ' Example: the answer "Commercial Brown (K-7390)" fails this test and matches the next, so
        ' an rc of "AB" becomes "ABBR", logged under rule 87495.
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.DropDown, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Interior, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" Then
            rValue = "WH"
            rc = rc & rValue
            ' Each value rule logs under its own rule number, the same one given to
            ' SetMainProperties just before its test.
            Call AddHistoryLogEntryStandardValueRule(87494, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddValue, BomHistoryTargets.PartValue, "WH")
        End If

        oRule.SetMainProperties(87495, 0, 0, 495, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.DropDown, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Interior, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            rValue = "BR"
            rc = rc & rValue
            Call AddHistoryLogEntryStandardValueRule(87495, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddValue, BomHistoryTargets.PartValue, "BR")
        End If

        oRule.SetMainProperties(87496, 0, 0, 495, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.DropDown, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Interior, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" Then
            rValue = "BK"
            rc = rc & rValue
            Call AddHistoryLogEntryStandardValueRule(87496, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddValue, BomHistoryTargets.PartValue, "BK")
        End If

        oRule.SetMainProperties(87497, 0, 0, 495, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.DropDown, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Interior, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
            rValue = "AN"
            rc = rc & rValue
            Call AddHistoryLogEntryStandardValueRule(87497, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddValue, BomHistoryTargets.PartValue, "AN")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Routes on the Complete Door answer. "Complete Door (2 Sets of Panel)" runs R87524 and "Half
    ''' Door (1 Set of Panel)" runs R87525. Any other answer runs neither, and rc is returned
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87498(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' As in the other routing routines, oRule is retagged before each test so that each test
        ' is evaluated under its own rule number.
        oRule.SetMainProperties(87524, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Interior, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then
            rc = GetWindowPartIDValue_Case495_R87524(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(87525, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Interior, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
            rc = GetWindowPartIDValue_Case495_R87525(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Returns rc as updated by whichever door routine ran, for the caller to reassign.
        Return rc

    End Function

End Class
