' Builds a window part ID by checking answers on a WindowInfo_WNPC47 record and appending short
' codes to a running string. GetWindowPartIDValue_Case47_R84974 starts the chain. It resets the
' string, then branches into an exterior path (R84986, then R85029 or R85031) and an interior path
' (R84981, then R85032 or R85033), chosen by the screen colour and paint answers, and ends with a
' fixed suffix. Every helper takes the string by value and returns the extended copy, so each
' caller must assign the result back. One BOMRule instance is shared down the chain, and each
' answer comparison is preceded by its own SetMainProperties call, because a nested call leaves
' the rule holding the numbers of its own last check. GetWindowPartIDValue_Case32 stands apart and
' yields a constant code.
Imports System
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Methods Used To Write Part IDs "

    ''' <summary>
    ''' Appends colour codes from the exterior colour and paint colour answers. "BR" is added when
    ''' either answer equals the brown value, "BK" when either equals the black value, and "W" only
    ''' when neither answer equals either value. Brown and black are tested independently, so a
    ''' brown exterior with a black paint colour yields "BRBK", and at least one code is always
    ''' appended. The logic is the same as R85031, but it logs under rule numbers 84977, 84978 and
    ''' 88320.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R85115(ByVal AssemblyID As Integer, _
                      ByVal PartID As Integer, ByVal rc As String, _
                      ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim strRetCode As String = String.Empty

        ' The rule number set here is the same one passed to the history entry below, and each
        ' later check sets its own before reading answers.
        oRule.SetMainProperties(84977, 0, 0, 47, 0, 0)

        ' The paint colour is read only when the exterior colour test fails, which makes this a
        ' short-circuit OR. With exterior "A-19 gentek commercial brown", the paint colour answer
        ' is never evaluated for this rule.
        Dim flag As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"
        End If

        If flag Then
            strRetCode = "BR"
            rc = rc & strRetCode
            ' The log receives rc after the append, so it records the running part ID; the final
            ' argument carries only the code that was added.
            AddHistoryLogEntryStandardValueRule(84977, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "BR")
        End If

        oRule.SetMainProperties(84978, 0, 0, 47, 0, 0)

        flag = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black"
        End If

        If flag Then
            strRetCode = "BK"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(84978, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "BK")
        End If

        oRule.SetMainProperties(88320, 0, 0, 47, 0, 0)

        ' "W" is the complement of the two rules above. The four inequality tests each run only
        ' while the previous ones held, so flag stays True only when neither answer equals brown
        ' or black. Example: with exterior "A-23 gentek black", the third test fails; rc already
        ' gained "BK" above and gets no "W".
        flag = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown"
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black"
        End If
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black"
        End If
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown"
        End If
        If flag Then
            strRetCode = "W"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(88320, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "W")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Produces the case 47 part ID. It always replaces the incoming rc with "LH__", optionally
    ''' adds exterior and interior colour codes, and always ends with "#TSC". Trace: screen colour
    ''' "Follow Exterior Panel Color", paint "Exterior" and exterior colour "A-23 gentek black" give
    ''' "LH__", then "LH__BK" via R84986 and R85031, then "LH__BK#TSC". If the screen colour is
    ''' neither follow value and the door is not a half door, the result is "LH__#TSC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R84974(ByVal AssemblyID As Integer, _
                      ByVal PartID As Integer, ByVal rc As String, _
                      ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim strRetCode As String = String.Empty

        ' This step is unconditional because flag is fixed True. rc is assigned, not appended, so
        ' whatever the caller passed in is discarded, which is why the entry is logged as Replaced
        ' under rule 84976.
        Dim flag As Boolean = True
        If flag Then
            strRetCode = "LH__"
            rc = strRetCode
            AddHistoryLogEntryStandardValueRule(84976, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartID, "LH__")
        End If

        ' Exterior branch. The rule is set here before the screen colour answer is read, since
        ' this is the first comparison in the method.
        oRule.SetMainProperties(84986, 0, 0, 0, 0, 0)

        flag = CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_SliderScreenColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV12_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color"

        If flag Then
            rc = GetWindowPartIDValue_Case47_R84986(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Reset after the exterior branch returns, because R84986 and its children left oRule set
        ' to their own rule numbers.
        oRule.SetMainProperties(84981, 0, 0, 0, 0, 0)

        ' The interior branch runs on either condition, and it does not exclude the exterior
        ' branch. A half door whose screen follows the exterior colour runs both. With paint
        ' "Exterior", exterior colour "A-23 gentek black" and interior aluminum base colour "Black
        ' (K-90421)", that gives "LH__BKBK#TSC".
        flag = CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_SliderScreenColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV12_Screen_SliderScreenColorAnswer, RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_CompleteDoorAnswer", RuleVariableTypes.PropertyValue, winProps.QV14_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)"
        End If
        If flag Then
            rc = GetWindowPartIDValue_Case47_R84981(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' The fixed suffix is appended after both colour branches, so it always ends the returned
        ' part ID.
        flag = True
        If flag Then
            strRetCode = "#TSC"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(84972, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "#TSC")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Routes the exterior colour by the paint answer. "No" or "Interior" sends it to the exterior
    ''' aluminum base colour (R85029). "Exterior" or either "Yes" answer sends it to the exterior
    ''' paint colours (R85031). Any other paint answer, including an empty one, runs neither child
    ''' and returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R84986(ByVal AssemblyID As Integer, _
                      ByVal PartID As Integer, ByVal rc As String, _
                      ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String

        ' Set first, because the caller last set 84986 on the shared rule.
        oRule.SetMainProperties(85029, 0, 0, 0, 0, 0)

        Dim flag As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.PropertyValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "No"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.PropertyValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior"
        End If
        ' The two sets of paint answers share no value, so at most one child runs per call.
        If flag Then
            rc = GetWindowPartIDValue_Case47_R85029(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Reset because R85029 may have changed the shared rule before this second test.
        oRule.SetMainProperties(85031, 0, 0, 0, 0, 0)

        flag = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.PropertyValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.PropertyValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        End If
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.PropertyValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        End If
        If flag Then
            rc = GetWindowPartIDValue_Case47_R85031(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends exactly one code from the exterior aluminum base colour. It adds "BR" for
    ''' "Commercial Brown (K-7390)", "BK" for "Black (K-90421)", and otherwise a code looked up from
    ''' a table. All three tests read the same single answer, so only one of them can fire.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R85029(ByVal AssemblyID As Integer, _
                      ByVal PartID As Integer, ByVal rc As String, _
                      ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim strRetCode As String = String.Empty

        oRule.SetMainProperties(85164, 0, 0, 47, 0, 0)

        Dim flag As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)"
        If flag Then
            strRetCode = "BR"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(85164, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "BR")
        End If

        oRule.SetMainProperties(85165, 0, 0, 47, 0, 0)

        flag = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)"
        If flag Then
            strRetCode = "BK"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(85165, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "BK")
        End If

        oRule.SetMainProperties(84982, 0, 0, 47, 0, 0)

        ' The lookup fallback runs when both equality tests above were false, which includes an
        ' empty answer.
        flag = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) <> "Commercial Brown (K-7390)"
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) <> "Black (K-90421)"
        End If
        If flag Then
            ' The lookup settings are placed on oRule before the answer is read with
            ' RuleSections.LookupFields. The attribute reference "487" passed to
            ' DataAccess.LookupAttribute matches the second argument here, and whatever the lookup
            ' returns is appended without a check.
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            Dim strLTV As String = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.LookupFields, "Base Color", "Exterior Aluminum Base Color"))
            strRetCode = DataAccess.LookupAttribute(strLTV, String.Empty, String.Empty, "487")
            rc = rc & strRetCode
            ' Logged through the lookup table variant, with the table name rather than a literal
            ' code as the final argument.
            AddHistoryLogEntryLookupTableRule(84982, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "Slider Aluminum Exterior Color Code Simplified")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends exterior colour codes on the painted path, with the same logic as R85115 under rule
    ''' numbers 84983, 84985 and 88285. It adds "BR" or "BK" when either the exterior colour or the
    ''' paint colour matches, both when they match different values, and otherwise "W".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R85031(ByVal AssemblyID As Integer, _
                      ByVal PartID As Integer, ByVal rc As String, _
                      ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim strRetCode As String = String.Empty

        oRule.SetMainProperties(84983, 0, 0, 47, 0, 0)

        Dim flag As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"
        End If

        If flag Then
            strRetCode = "BR"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(84983, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "BR")
        End If

        oRule.SetMainProperties(84985, 0, 0, 47, 0, 0)

        flag = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black"
        End If

        If flag Then
            strRetCode = "BK"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(84985, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "BK")
        End If

        ' Example: with exterior "A-19 gentek commercial brown" and any other paint colour, rc
        ' gained "BR" above. The first two inequalities hold but the last fails, so no "W" is
        ' added.
        oRule.SetMainProperties(88285, 0, 0, 47, 0, 0)

        flag = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown"
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black"
        End If
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black"
        End If
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown"
        End If
        If flag Then
            strRetCode = "W"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(88285, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "W")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Routes the interior colour by the same paint answer, mirrored. "No" or "Exterior" sends it
    ''' to the interior aluminum base colour (R85032). "Interior" or either "Yes" answer sends it to
    ''' the interior paint colours (R85033). Other answers leave rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R84981(ByVal AssemblyID As Integer, _
                      ByVal PartID As Integer, ByVal rc As String, _
                      ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String

        oRule.SetMainProperties(85032, 0, 0, 0, 0, 0)

        Dim flag As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.PropertyValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "No"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.PropertyValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior"
        End If
        If flag Then
            rc = GetWindowPartIDValue_Case47_R85032(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Reset because R85032 may have reconfigured the shared rule.
        oRule.SetMainProperties(85033, 0, 0, 0, 0, 0)

        flag = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.PropertyValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.PropertyValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        End If
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.PropertyValue, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        End If
        If flag Then
            rc = GetWindowPartIDValue_Case47_R85033(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Interior counterpart of R85029. It appends exactly one code from the interior aluminum base
    ''' colour: "BR", "BK", or a looked-up code for any other value.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R85032(ByVal AssemblyID As Integer, _
                      ByVal PartID As Integer, ByVal rc As String, _
                      ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim strRetCode As String = String.Empty

        oRule.SetMainProperties(85166, 0, 0, 47, 0, 0)

        Dim flag As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)"
        If flag Then
            strRetCode = "BR"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(85166, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "BR")
        End If

        oRule.SetMainProperties(85167, 0, 0, 47, 0, 0)

        flag = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)"
        If flag Then
            strRetCode = "BK"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(85167, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "BK")
        End If

        oRule.SetMainProperties(84980, 0, 0, 47, 0, 0)

        ' Both equality tests above must have failed for the lookup to run, so exactly one
        ' interior base colour code is appended.
        flag = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) <> "Commercial Brown (K-7390)"
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) <> "Black (K-90421)"
        End If
        If flag Then
            ' This lookup uses 389 and 453, unlike the exterior path. As in R85029, the attribute
            ' reference given to LookupAttribute matches the second argument here.
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            Dim strLTV As String = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV15_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.LookupFields, "Base Color", "Interior Aluminum Base Color"))
            strRetCode = DataAccess.LookupAttribute(strLTV, String.Empty, String.Empty, "453")
            rc = rc & strRetCode
            AddHistoryLogEntryLookupTableRule(84980, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "Slider Aluminum Interior Color Code Simplified")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Interior paint counterpart of R85031. The interior colour answer and the shared paint colour
    ''' answer are tested for brown and black, and "W" is appended only when neither matches either
    ''' value.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R85033(ByVal AssemblyID As Integer, _
                      ByVal PartID As Integer, ByVal rc As String, _
                      ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim strRetCode As String = String.Empty

        oRule.SetMainProperties(84987, 0, 0, 47, 0, 0)

        ' The paint colour answer is the same field the exterior checks read. When both branches
        ' run, a paint colour of "A-23 gentek black" adds "BK" on each side.
        Dim flag As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV16_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"
        End If

        If flag Then
            strRetCode = "BR"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(84987, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "BR")
        End If

        oRule.SetMainProperties(84988, 0, 0, 47, 0, 0)

        flag = CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV16_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black"
        If Not flag Then
            flag = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black"
        End If

        If flag Then
            strRetCode = "BK"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(84988, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "BK")
        End If

        ' All four inequalities must hold. For example, interior colour "A-23 gentek black" stops
        ' the chain at the fourth test, leaving only the "BK" appended above.
        oRule.SetMainProperties(88287, 0, 0, 47, 0, 0)

        flag = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown"
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black"
        End If
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV16_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown"
        End If
        If flag Then
            flag = flag AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PropertyValue, winProps.QV16_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) <> "A-23 gentek black"
        End If
        If flag Then
            strRetCode = "W"
            rc = rc & strRetCode
            AddHistoryLogEntryStandardValueRule(88287, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartID, "W")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Returns the fixed code "ASCREWINST", replacing rather than appending, and logs it under rule
    ''' 13931. The result does not depend on any answer of SourceWindow; AssemblyID and PartID are
    ''' used only in the history entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case32(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
                      ByVal PartID As Integer) As String
        Dim objRule As BOMRule
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        ' These members are read from the window, so a Nothing SourceWindow raises an exception
        ' here before any code is produced.
        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        objRule = New BOMRule
        objRule.Window = oWindow
        objRule.Wrapping = oWrapping
        objRule.GrilleApp = oGrilleapp
        Dim strRetCode As String = String.Empty
        ' flag is fixed True, so the code is assigned and logged on every call.
        Dim flag As Boolean = True
        If flag Then
            strRetCode = "ASCREWINST"
            rc = strRetCode
            AddHistoryLogEntryStandardValueRule(13931, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PartID, "ASCREWINST")
        End If
        Return rc
    End Function

#End Region 'PartID - extent of Methods Used To Write Part IDs 


End Class
