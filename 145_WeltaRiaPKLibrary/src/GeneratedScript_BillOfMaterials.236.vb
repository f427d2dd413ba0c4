' Computes a numeric note value for instruction case 1025 of a WindowInfo_WNAIV1025 window by
' running a chain of rule groups. Each group adds a fixed amount to the running string rc and logs
' a history entry when its condition holds. GetWindowInstructionValue_Case1025_R76470 is the entry
' point: it applies its own frame-height additions, then tests gate conditions and passes rc to
' the R76474, R76512, R76555, R76561 and R76577 functions, taking the returned rc back each time
' so the sum builds in call order. Conditions come either from CSRuleVariableValue, after oRule is
' re-pointed with SetMainProperties, or from CustomCondition results cached on winProps behind
' CFNotSet_ flags, which the entry point and R76512 share. Every addition follows the same parse,
' add, format and log sequence. An rc that FormatAsSingle rejects is left unchanged unless it is
' empty, in which case it becomes an m_sError message.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " Script Case Functions "

    ''' <summary>
    ''' Applies two frame-height additions directly, then five gated sub-rule calls, in a fixed
    ''' order. Example: rc "100" with isCallFrameHeight(6) true and isCallFrameHeight(8) false gives
    ''' 350 after the first group. If the security bar gate then holds and the panel is a right
    ''' operating one, R76555 adds 60 for 410. Order does not change a plain sum, but it does fix
    ''' the order of the history entries. It also decides which rule ID the m_sError text names when
    ''' rc arrives empty, because the first matching group writes it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1025_R76470(ByVal AssemblyID As Integer, _
                                                      ByVal InstructionID As Integer, _
                                                      ByVal rc As String, _
                                                      ByVal oRule As BOMRule, _
                                                      ByVal winProps As WindowInfo_WNAIV1025, _
                                                      ByVal oAttributes As BOMLookupRoutineAttributes _
                                                      ) As String

        ' The amount is kept as text because the same string is both parsed for the addition and
        ' passed as the last argument of the history entry.
        Dim sNote As String = String.Empty

        ' Scratch values shared by every addition block in this method; FormatAsSingle is given
        ' them to fill before each sum.
        Dim CurrentValue As Single = 0.0F
        Dim ValueToAdd As Single = 0.0F

        ' The CustomCondition result is cached on winProps: the CFNotSet_ flag is cleared after
        ' the first evaluation, so later checks on the same winProps, including those in R76512,
        ' reuse CF_isCallFrameHeight6 instead of evaluating the condition again.
        If (winProps.CFNotSet_isCallFrameHeight6) Then
            winProps.CF_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        Dim GroupResult As Boolean = winProps.CF_isCallFrameHeight6
        ' Works as an OrElse chain: the 6.8 condition is evaluated and cached only when height 6
        ' is false. Its CFNotSet_ flag can therefore still be set when R76512 reaches the same
        ' test.
        If (Not GroupResult) Then
            If (winProps.CFNotSet_isCallFrameHeight68) Then
                winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            GroupResult = winProps.CF_isCallFrameHeight68
        End If
        If (Not GroupResult) Then
            If (winProps.CFNotSet_isCallFrameHeight610) Then
                winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            GroupResult = winProps.CF_isCallFrameHeight610
        End If
        ' Any of the three heights adds 250. For rc "100" the sum is 350, written back through
        ' SingleToString.
        If (GroupResult) Then
            sNote = "250"
            ' The addition runs only when rc itself parses. The note literal is parsed as well,
            ' and if that parse failed, rc would be replaced by the note text rather than summed.
            If (FormatAsSingle(rc, CurrentValue)) Then
                If (FormatAsSingle(sNote, ValueToAdd)) Then
                    CurrentValue += ValueToAdd
                    rc = SingleToString(CurrentValue)
                Else
                    rc = sNote
                End If
            Else
                ' An rc that does not parse but has text is kept as it is and passes through all
                ' later groups. Only an empty rc is turned into the m_sError message, formatted
                ' with this group's history ID and "add to".
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76469", "add to")
                End If
            End If
            ' The entry is logged whenever the group matches, whatever rc ended as, so it can
            ' record an error text or an unchanged non-numeric value. The added amount goes in the
            ' last argument.
            AddHistoryLogEntryStandardValueRule(76469, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.NoteSet, "250")
        End If

        ' This is a separate group rather than an else branch, so if height 6 and height 8 both
        ' test true, both 250 and 313 are added.
        If (winProps.CFNotSet_isCallFrameHeight8) Then
            winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        GroupResult = winProps.CF_isCallFrameHeight8
        If (GroupResult) Then
            sNote = "313"
            If (FormatAsSingle(rc, CurrentValue)) Then
                If (FormatAsSingle(sNote, ValueToAdd)) Then
                    CurrentValue += ValueToAdd
                    rc = SingleToString(CurrentValue)
                Else
                    rc = sNote
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76472", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76472, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.NoteSet, "313")
        End If

        ' Each gate re-points oRule with SetMainProperties before its lookups, so the
        ' CSRuleVariableValue calls that follow are made with this gate's rule ID set.
        oRule.SetMainProperties(76474, 0, 0, 0, 0, 0)
        ' The gate holds for either interior frame material, "PVC Capped Inside" or "Aluminum
        ' Interior". Each alternative repeats the lookup instead of reusing the first result.
        GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.List, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.None, "Frame", "Interior Frame Material")) = "PVC Capped Inside")
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.List, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.None, "Frame", "Interior Frame Material")) = "Aluminum Interior")
        End If
        If (GroupResult) Then
            ' R76474 adds 30 or 60 to rc depending on the jamb width and returns the new rc.
            rc = GetWindowInstructionValue_Case1025_R76474(AssemblyID, InstructionID, rc, oRule, _
                     winProps, oAttributes)
        End If

        oRule.SetMainProperties(76512, 0, 0, 0, 0, 0)
        ' The first two alternatives cover a jamb of "Other (Jamb Extension Included)" combined
        ' with the listed 8 1/4" or 9 1/4" extension.
        GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.List, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)")
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.List, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)")
        End If
        If (Not GroupResult) Then
            ' This alternative takes a "Custom" extension whose overall width equals 8.25. Because
            ' of AndAlso, the CDbl conversion runs only once the list answers match. CDbl raises
            ' InvalidCastException on text that is not numeric. 8.25 and 9.25 are exact binary
            ' doubles, so an input that parses to either compares equal.
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.List, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.List, CStr(winProps.QV5_Frame_CustomJambOverallWidthFloatValue), RuleSections.None, "Frame", "Custom Jamb Overall Width"))) = 8.25
        End If
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.List, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.List, CStr(winProps.QV5_Frame_CustomJambOverallWidthFloatValue), RuleSections.None, "Frame", "Custom Jamb Overall Width"))) = 9.25
        End If
        If (GroupResult) Then
            rc = GetWindowInstructionValue_Case1025_R76512(AssemblyID, InstructionID, rc, oRule, _
                     winProps, oAttributes)
        End If

        oRule.SetMainProperties(76555, 0, 0, 0, 0, 0)
        ' Only the "Security Bar" answer opens R76555, which then adds 60 for right-side operating
        ' panels.
        GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_SecurityBarAnswer", RuleVariableTypes.List, winProps.QV7_Hardware_SecurityBarAnswer, RuleSections.None, "Hardware", "Security Bar")) = "Security Bar")
        If (GroupResult) Then
            rc = GetWindowInstructionValue_Case1025_R76555(AssemblyID, InstructionID, rc, oRule, _
                     winProps, oAttributes)
        End If

        oRule.SetMainProperties(76561, 0, 0, 0, 0, 0)
        ' The four left or left-and-right operating panel answers open R76561, which adds an
        ' amount chosen by the lock type.
        GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)")
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)")
        End If
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)")
        End If
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels")
        End If
        If (GroupResult) Then
            rc = GetWindowInstructionValue_Case1025_R76561(AssemblyID, InstructionID, rc, oRule, _
                     winProps, oAttributes)
        End If

        oRule.SetMainProperties(76577, 0, 0, 0, 0, 0)
        ' A "Nail Fin Only" answer sends rc through R76577, and its return value replaces rc.
        GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.List, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only")
        If (GroupResult) Then
            rc = GetWindowInstructionValue_Case1025_R76577(AssemblyID, InstructionID, rc, oRule, _
                     winProps, oAttributes)
        End If

        ' rc is the running sum of every group that matched. An rc that could not be parsed, or an
        ' m_sError message, passes through unchanged.
        Return rc
    End Function

    ''' <summary>
    ''' Adds 30 or 60 depending on the jamb width. Given the same lookup results, the two conditions
    ''' are exact complements, so exactly one of them adds. Example: rc "250" with jamb "6 5/8""
    ''' gives 280. With jamb "Other (Jamb Extension Included)" and extension "8 1/4"" (Extended to
    ''' Interior)" the second group applies and gives 310.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1025_R76474(ByVal AssemblyID As Integer, _
                                                      ByVal InstructionID As Integer, _
                                                      ByVal rc As String, _
                                                      ByVal oRule As BOMRule, _
                                                      ByVal winProps As WindowInfo_WNAIV1025, _
                                                      ByVal oAttributes As BOMLookupRoutineAttributes _
                                                      ) As String

        Dim sNote As String = String.Empty

        Dim CurrentValue As Single = 0.0F
        Dim ValueToAdd As Single = 0.0F

        ' Unlike the gates in the entry point, the sub-rules pass 1025 as the third
        ' SetMainProperties argument.
        oRule.SetMainProperties(76473, 0, 1025, 0, 0, 0)
        Dim GroupResult As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "5 3/8""")
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "6 5/8""")
        End If
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)")
        End If
        If (Not GroupResult) Then
            ' The 9 1/4" extension counts toward the 30 amount only when the jamb answer is "Other
            ' (Jamb Extension Included)". The extension is tested first, and AndAlso skips the
            ' jamb lookup when it does not match.
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.List, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        End If
        If (GroupResult) Then
            sNote = "30"
            If (FormatAsSingle(rc, CurrentValue)) Then
                If (FormatAsSingle(sNote, ValueToAdd)) Then
                    CurrentValue += ValueToAdd
                    rc = SingleToString(CurrentValue)
                Else
                    rc = sNote
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76473", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76473, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.NoteSet, "30")
        End If

        oRule.SetMainProperties(76475, 0, 1025, 0, 0, 0)
        ' This tests for a jamb that is none of the four values named above, which is the first
        ' half of the complement of rule 76473. Not binds to the parenthesised comparison only,
        ' which is why the remaining tests use <>.
        GroupResult = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "5 3/8""") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) <> "7 1/4"" (Standard Jamb Width - No Extension)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) <> "6 5/8"""
        If (Not GroupResult) Then
            ' The second half of the complement: an "Other" jamb whose extension is anything but
            ' the 9 1/4" one.
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV3_Frame_JambWidthAnswer, RuleSections.None, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.List, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.None, "Frame", "Other Jamb Extension Width")) <> "9 1/4"" (Extended to Interior)")
        End If
        If (GroupResult) Then
            sNote = "60"
            If (FormatAsSingle(rc, CurrentValue)) Then
                If (FormatAsSingle(sNote, ValueToAdd)) Then
                    CurrentValue += ValueToAdd
                    rc = SingleToString(CurrentValue)
                Else
                    rc = sNote
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76475", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76475, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.NoteSet, "60")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Repeats the entry point's frame-height tests with smaller amounts: 45 for heights 6, 6.8 or
    ''' 6.10, and 60 for height 8. Example: rc "350", after the entry point added 250 for height 6,
    ''' becomes 395 here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1025_R76512(ByVal AssemblyID As Integer, _
                                                      ByVal InstructionID As Integer, _
                                                      ByVal rc As String, _
                                                      ByVal oRule As BOMRule, _
                                                      ByVal winProps As WindowInfo_WNAIV1025, _
                                                      ByVal oAttributes As BOMLookupRoutineAttributes _
                                                      ) As String

        Dim sNote As String = String.Empty

        Dim CurrentValue As Single = 0.0F
        Dim ValueToAdd As Single = 0.0F

        ' These are the same CFNotSet_ flags the entry point uses. The CustomCondition calls run
        ' only for heights the entry point's short-circuit did not reach, and the cached values
        ' are read otherwise.
        If (winProps.CFNotSet_isCallFrameHeight6) Then
            winProps.CF_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        Dim GroupResult As Boolean = winProps.CF_isCallFrameHeight6
        If (Not GroupResult) Then
            If (winProps.CFNotSet_isCallFrameHeight68) Then
                winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            GroupResult = winProps.CF_isCallFrameHeight68
        End If
        If (Not GroupResult) Then
            If (winProps.CFNotSet_isCallFrameHeight610) Then
                winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            GroupResult = winProps.CF_isCallFrameHeight610
        End If
        If (GroupResult) Then
            sNote = "45"
            If (FormatAsSingle(rc, CurrentValue)) Then
                If (FormatAsSingle(sNote, ValueToAdd)) Then
                    CurrentValue += ValueToAdd
                    rc = SingleToString(CurrentValue)
                Else
                    rc = sNote
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76511", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76511, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.NoteSet, "45")
        End If

        ' Height 8 is again tested independently of the 6, 6.8 and 6.10 group, so both amounts can
        ' be added.
        If (winProps.CFNotSet_isCallFrameHeight8) Then
            winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        GroupResult = winProps.CF_isCallFrameHeight8
        If (GroupResult) Then
            sNote = "60"
            If (FormatAsSingle(rc, CurrentValue)) Then
                If (FormatAsSingle(sNote, ValueToAdd)) Then
                    CurrentValue += ValueToAdd
                    rc = SingleToString(CurrentValue)
                Else
                    rc = sNote
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76513", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76513, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.NoteSet, "60")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Adds 60 when the operating panel is one of the three right-side answers. Example: rc "100"
    ''' becomes 160, and any other panel answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1025_R76555(ByVal AssemblyID As Integer, _
                                                      ByVal InstructionID As Integer, _
                                                      ByVal rc As String, _
                                                      ByVal oRule As BOMRule, _
                                                      ByVal winProps As WindowInfo_WNAIV1025, _
                                                      ByVal oAttributes As BOMLookupRoutineAttributes _
                                                      ) As String

        Dim sNote As String = String.Empty

        Dim CurrentValue As Single = 0.0F
        Dim ValueToAdd As Single = 0.0F

        oRule.SetMainProperties(76554, 0, 1025, 0, 0, 0)
        ' The three alternatives short-circuit: each later lookup runs only when the earlier ones
        ' did not match.
        Dim GroupResult As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)")
        End If
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
        End If
        If (GroupResult) Then
            sNote = "60"
            If (FormatAsSingle(rc, CurrentValue)) Then
                If (FormatAsSingle(sNote, ValueToAdd)) Then
                    CurrentValue += ValueToAdd
                    rc = SingleToString(CurrentValue)
                Else
                    rc = sNote
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76554", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76554, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.NoteSet, "60")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Adds one amount chosen by lock type: 30 for the two Standard answers, 60 for the Level 40
    ''' handles and "Mortise One Point", and 80 for "Mortise Two Point". Each group tests the same
    ''' answer for different values, so at most one of them adds. Example: rc "100" with "Mortise
    ''' Two Point" gives 180.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1025_R76561(ByVal AssemblyID As Integer, _
                                                      ByVal InstructionID As Integer, _
                                                      ByVal rc As String, _
                                                      ByVal oRule As BOMRule, _
                                                      ByVal winProps As WindowInfo_WNAIV1025, _
                                                      ByVal oAttributes As BOMLookupRoutineAttributes _
                                                      ) As String

        Dim sNote As String = String.Empty

        Dim CurrentValue As Single = 0.0F
        Dim ValueToAdd As Single = 0.0F

        oRule.SetMainProperties(76560, 0, 1025, 0, 0, 0)
        Dim GroupResult As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.List, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate")
        If (Not GroupResult) Then
            ' The doubled quotes are VB's escape for a literal quote, so the value compared is
            ' Standard w/ "D" Backplate.
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.List, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate")
        End If
        If (GroupResult) Then
            sNote = "30"
            If (FormatAsSingle(rc, CurrentValue)) Then
                If (FormatAsSingle(sNote, ValueToAdd)) Then
                    CurrentValue += ValueToAdd
                    rc = SingleToString(CurrentValue)
                Else
                    rc = sNote
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76560", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76560, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.NoteSet, "30")
        End If

        ' This group is evaluated even when the previous group matched, and it finds no match in
        ' that case because the lock answer differs.
        oRule.SetMainProperties(76562, 0, 1025, 0, 0, 0)
        GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.List, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate")
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.List, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate")
        End If
        If (Not GroupResult) Then
            GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.List, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise One Point")
        End If
        If (GroupResult) Then
            sNote = "60"
            If (FormatAsSingle(rc, CurrentValue)) Then
                If (FormatAsSingle(sNote, ValueToAdd)) Then
                    CurrentValue += ValueToAdd
                    rc = SingleToString(CurrentValue)
                Else
                    rc = sNote
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76562", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76562, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.NoteSet, "60")
        End If

        oRule.SetMainProperties(76563, 0, 1025, 0, 0, 0)
        ' This single value carries the largest lock amount. A lock answer outside the three
        ' groups leaves rc unchanged and logs nothing.
        GroupResult = (CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.List, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Mortise Two Point")
        If (GroupResult) Then
            sNote = "80"
            If (FormatAsSingle(rc, CurrentValue)) Then
                If (FormatAsSingle(sNote, ValueToAdd)) Then
                    CurrentValue += ValueToAdd
                    rc = SingleToString(CurrentValue)
                Else
                    rc = sNote
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76563", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76563, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.NoteSet, "80")
        End If

        Return rc
    End Function

#End Region


End Class
