' Builds bill-of-materials part-ID strings from a window's frame answers, with one private
' function per product case. Each function places the window, its parent wrapping and its grille
' app on a single BOMRule and reads question answers through a per-case WindowInfo object. It then
' walks a fixed sequence of rules. For each rule it first calls SetMainProperties on the shared
' rule, then compares answers obtained through CSRuleVariableValue. A matching rule sets or
' appends a fragment to the running result and logs a history entry carrying the rule number, the
' new value and the fragment. Rules run in source order, so a later Set_Value replaces what
' earlier rules built, and case 95 hands whole branches to helper functions that take the running
' value and return its replacement.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Case Statement Subs"

    ''' <summary>
    ''' Gets the window part ID value_ case_141.
    ''' </summary>
    ''' <param name="SourceWindow">The source window.</param>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case141(ByVal SourceWindow As WeltaRia.AWindow, _
                              ByVal AssemblyID As Integer, _
                              ByVal PartID As Integer) As String
      ' The result is built up in place and stays empty unless a rule sets or appends to it. A
      ' call with an AssemblyID other than 14 can therefore return an empty string or only a
      ' finish or extension suffix. Worked example for assembly 14, Mill Finish, Standard sill,
      ' depth 7 13/16" with a 1 1/4" extended sill: HH___, then HH___MF, then HH___MFESL-, then
      ' HH___MFESL-1.
      Dim ReturnValue As String = String.Empty

      Dim aWin As WeltaRia.AWindow = SourceWindow
      Dim aWrap As WeltaRia.MIREVELWrapping = Nothing
      Dim aGrille As WeltaRia.AGrilleApp = Nothing
      ' SourceWindow must not be Nothing, because its members are read here before any rule runs.
      aWrap = aWin.ParentWrapping
      aGrille = aWin.Grilleapp

      'Create BOM Rule.
      Dim aRule As New NonCS_BillOfMaterials.BOMRule
      ' This one rule object carries the window, wrapping and grille app for every check in the
      ' function. Only its main properties change from one rule to the next.
      aRule.Window = aWin
      aRule.Wrapping = aWrap
      aRule.GrilleApp = aGrille

      ' Supplies the sill finish, sill type, sill depth and sill extension answers that each rule
      ' hands to CSRuleVariableValue.
      Dim aWinInfo As New WindowInfo_WNPC141(aWin)

      ' Rule 49981 seeds the assembly-14 result with the HH___ prefix and logs it as a Set_Value,
      ' with the same text as both the new value and the fragment.
      If AssemblyID = 14 Then

        ReturnValue = "HH___"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(49981, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Set_Value, _
                                                  BomHistoryTargets.Part_Value, "HH___")

      End If

      ' Before each check, the shared rule is restamped with that rule's number and the same 14
      ' and 141 values, so CSRuleVariableValue receives the rule currently being tested rather
      ' than the one before it.
      aRule.SetMainProperties(49982, 14, 0, 141, 0, _
                                    0)
      ' The sill-finish rules compare the whole answer text, and the five finish strings differ,
      ' so one answer appends at most one of MF, AN, BA, CA and BR. Each string must match the
      ' answer text exactly as written here.
      If AssemblyID = 14 AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_SillFinishAnswer, RuleSections.Frame, "Frame", "Sill Finish")) = "Mill Finish" Then

        ' Appended straight after the prefix, giving HH___MF for assembly 14.
        ReturnValue &= "MF"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(49982, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "MF")

      End If

      aRule.SetMainProperties(49983, 14, 0, 141, 0, _
                                    0)
      If AssemblyID = 14 AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_SillFinishAnswer, RuleSections.Frame, "Frame", "Sill Finish")) = "Clear Annodized" Then

        ReturnValue &= "AN"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(49983, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "AN")

      End If

      ' Rule 79918 is stamped with 0 where its neighbouring finish rules use 14.
      aRule.SetMainProperties(79918, 0, 0, 141, 0, _
                                    0)
      ' This check has no AssemblyID guard, so it appends BA for any assembly. With an assembly
      ' other than 14 the result can begin with BA, because HH___ was never set.
      If CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_SillFinishAnswer, RuleSections.Frame, "Frame", "Sill Finish")) = "Black Anodized" Then

        ReturnValue &= "BA"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(79918, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "BA")

      End If

      aRule.SetMainProperties(49984, 14, 0, 141, 0, _
                                    0)
      ' Champagne Anodized appends CA, e.g. HH___ becomes HH___CA.
      If AssemblyID = 14 AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_SillFinishAnswer, RuleSections.Frame, "Frame", "Sill Finish")) = "Champagne Anodized" Then

        ReturnValue &= "CA"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(49984, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "CA")

      End If

      aRule.SetMainProperties(57486, 14, 0, 141, 0, _
                                    0)
      ' Bronze Annodized appends BR under the same assembly-14 guard as MF, AN and CA.
      If AssemblyID = 14 AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_SillFinishAnswer, RuleSections.Frame, "Frame", "Sill Finish")) = "Bronze Annodized" Then

        ReturnValue &= "BR"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(57486, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "BR")

      End If

      aRule.SetMainProperties(49986, 14, 0, 141, 0, _
                                    0)
      ' Rules 49986 and 56283 test the same sill-type answer with opposite outcomes. For assembly
      ' 14, exactly one of ESL- and LPE- is therefore appended, always after the finish code.
      If AssemblyID = 14 AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV3_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Low Profile Sill" Then

        ReturnValue &= "ESL-"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(49986, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "ESL-")

      End If

      aRule.SetMainProperties(56283, 14, 0, 141, 0, _
                                    0)
      ' Low Profile Sill gives LPE-. The trailing dash separates the sill code from the extension
      ' size appended next.
      If AssemblyID = 14 AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV3_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Low Profile Sill" Then

        ReturnValue &= "LPE-"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(56283, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "LPE-")

      End If

      ' From here on, the extension rules are stamped with assembly 0 and skip the AssemblyID
      ' check, so they apply whichever assembly is passed.
      aRule.SetMainProperties(88202, 0, 0, 141, 0, _
                                    0)
      ' VB gives AndAlso higher precedence than OrElse, so the Standard sill-type test restricts
      ' only the 7 13/16 depth. Any other listed depth, or a 1 1/4" extension answer on its own,
      ' appends 1 regardless of sill type.
      If CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "5 13/16"" (w/ 1 1/4"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "6 3/4"" (w/ 1 1/4"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV3_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Standard" AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "7 13/16"" (w/ 1 1/4"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "8 1/2"" (w/ 1 1/4"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV5_Frame_SillExtensionAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV5_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "1 1/4""" Then

        ' Example: a 7 13/16" depth on a Standard sill turns HH___MFESL- into HH___MFESL-1.
        ReturnValue &= "1"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(88202, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "1")

      End If

      aRule.SetMainProperties(88204, 0, 0, 141, 0, _
                                    0)
      ' Each extension rule matches either one of its listed depth answers or the bare extension
      ' answer. These checks are independent, so a depth listed under one rule and an extension
      ' answer belonging to another would append both suffixes.
      If CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "6 1/16"" (w/ 1 1/2 Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "7"" (w/ 1 1/2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "8 1/16"" (w/ 1 1/2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "8 3/4"" (w/ 1 1/2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV5_Frame_SillExtensionAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV5_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "1 1/2""" Then

        ' The 1 1/2" size is written as 1.5, e.g. HH___CAESL- becomes HH___CAESL-1.5.
        ReturnValue &= "1.5"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(88204, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "1.5")

      End If

      aRule.SetMainProperties(88205, 0, 0, 141, 0, _
                                    0)
      ' A 2" extension is selected by any of four depth answers or by an extension answer of 2".
      If CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "6 9/16"" (w/ 2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "7 1/2"" (w/ 2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "8 9/16"" (w/ 2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "9 1/4"" (w/ 2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV5_Frame_SillExtensionAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV5_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "2""" Then

        ReturnValue &= "2"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(88205, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "2")

      End If

      aRule.SetMainProperties(88206, 0, 0, 141, 0, _
                                    0)
      ' The 2 1/2" rule follows the same pattern and appends 2.5.
      If CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "7 1/16"" (w/ 2 1/2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "8"" (w/ 2 1/2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "9 1/16"" (w/ 2 1/2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "9 3/4"" (w/ 2 1/2"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV5_Frame_SillExtensionAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV5_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "2 1/2""" Then

        ReturnValue &= "2.5"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(88206, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "2.5")

      End If

      aRule.SetMainProperties(51211, 0, 0, 141, 0, _
                                    0)
      ' Unlike the rules above, the 3 and 3.5 rules require Low Profile Sill and accept only one
      ' depth each, with no extension-answer alternative.
      If CSRuleVariableValue(aRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV3_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Low Profile Sill" AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "7 13/16"" LP (w/ 3 1/4"" Extended Sill)" Then

        ' For assembly 14 this follows LPE-, e.g. HH___BRLPE-3.
        ReturnValue &= "3"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(51211, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "3")

      End If

      aRule.SetMainProperties(79802, 0, 0, 141, 0, _
                                    0)
      If CSRuleVariableValue(aRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV3_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Low Profile Sill" AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "8 1/16"" (w/ 3 1/2"" Extended Sill)" Then

        ReturnValue &= "3.5"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(79802, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "3.5")

      End If

      aRule.SetMainProperties(88207, 0, 0, 141, 0, _
                                    0)
      ' The 4" extension follows the same pattern as the 1 to 2 1/2 rules: any of four depths or
      ' the bare extension answer.
      If CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "8 9/16"" (w/ 4"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "9 1/2"" (w/ 4"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "10 9/16"" (w/ 4"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV4_Frame_SillDepthAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV4_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "11 1/4"" (w/ 4"" Extended Sill)" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV5_Frame_SillExtensionAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV5_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "4""" Then

        ReturnValue &= "4"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(88207, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Append_Delim_Value, _
                                                  BomHistoryTargets.Part_Value, "4")

      End If

      ' This rule must stay last. It is a Set_Value that replaces everything accumulated above
      ' with a fixed part ID, and moving it earlier would let later rules append to that ID.
      aRule.SetMainProperties(79961, 0, 0, 141, 0, _
                                    0)
      ' Both conditions must hold: a 1 5/16" extension and an Outswing Butt Sill. The override
      ' does not depend on AssemblyID, so it also replaces an empty or BA-only value for other
      ' assemblies.
      If CSRuleVariableValue(aRule, New RuleVariable("QV5_Frame_SillExtensionAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV5_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "1 5/16""" AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV3_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Outswing Butt Sill" Then

        ' Logged as Set_Value, not Append_Delim_Value, because the earlier fragments are
        ' discarded.
        ReturnValue = "HH162MFESL1-OS"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(79961, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Set_Value, _
                                                  BomHistoryTargets.Part_Value, "HH162MFESL1-OS")

      End If

      ' Returns whatever the last matching rule left, or an empty string when no rule matched.
      Return ReturnValue
    End Function

    ''' <summary>
    ''' Gets the window part ID value_ case_95.
    ''' </summary>
    ''' <param name="SourceWindow">The source window.</param>
    ''' <param name="AssemblyID">The assembly ID.</param>
    ''' <param name="PartID">The part ID.</param>
    ''' <returns>System.String.</returns>
    Private Function GetWindowPartIDValue_Case95(ByVal SourceWindow As WeltaRia.AWindow, _
                              ByVal AssemblyID As Integer, _
                              ByVal PartID As Integer) As String
      ' Unlike case 141, this function never returns an empty string. Rule 85442 seeds UNDEFINED,
      ' and that text remains unless one of the three brickmould branches replaces it through its
      ' helper.
      Dim ReturnValue As String = String.Empty

      Dim aWin As WeltaRia.AWindow = SourceWindow
      Dim aWrap As WeltaRia.MIREVELWrapping = Nothing
      Dim aGrille As WeltaRia.AGrilleApp = Nothing
      aWrap = aWin.ParentWrapping
      aGrille = aWin.Grilleapp

      'Create BOM Rule.
      Dim aRule As New NonCS_BillOfMaterials.BOMRule
      aRule.Window = aWin
      aRule.Wrapping = aWrap
      aRule.GrilleApp = aGrille

      ' Answers for case 95 come from WindowInfo_WNPC95. This same object is passed on to each
      ' helper together with aRule.
      Dim aWinInfo As New WindowInfo_WNPC95(aWin)

    #Region "Rule 85442 - Set Value Rule - Part ID Value - PNC 95"

      ' The condition is always true, so UNDEFINED is set and logged on every call, giving a
      ' visible default when no later branch matches.
      If True Then

        ReturnValue = "UNDEFINED"

        'Added BOM History Event.
        AddHistoryLogEntryStandardValueRule(85442, ReturnValue, AssemblyID, -1, _
                                                  PartID, -1, BomHistoryActions.Set_Value, _
                                                  BomHistoryTargets.Part_Value, "UNDEFINED")

      End If

    #End Region

      ' Case 95 rules are stamped with zeros apart from their rule number, unlike the 14 and 141
      ' values used in case 141.
      aRule.SetMainProperties(85444, 0, 0, 0, 0, _
                                    0)
      ' Three PVC brickmould answers, all with a 1 1/4" extended sill, route to the 85444 helper.
      If CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then

        ' The helper receives the current value (UNDEFINED at this point) plus the stamped rule
        ' and the answers. Its return replaces ReturnValue outright, so whether UNDEFINED is kept
        ' or dropped is decided by the helper.
        ReturnValue = GetWindowPartIDValue_Case95_R85444(AssemblyID, PartID, ReturnValue, aRule, aWinInfo)

      End If

      ' The shared rule is restamped with 85451 before the wood and capped-wood brickmould check.
      aRule.SetMainProperties(85451, 0, 0, 0, 0, _
                                    0)
      ' The eight wood, contour and PVC-capped wood answers share no text with the PVC list above
      ' or the nail-fin answer below. A single answer therefore selects at most one of the three
      ' helpers.
      If CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, 1 1/2""" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "2"" Wood Brickmould" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Contour Wood Brickmould 2""" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2""" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""" OrElse CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""" Then

        ' The same pattern as the 85444 call: the current value goes in, and the replacement value
        ' comes out.
        ReturnValue = GetWindowPartIDValue_Case95_R85451(AssemblyID, PartID, ReturnValue, aRule, aWinInfo)

      End If

      aRule.SetMainProperties(85454, 0, 0, 0, 0, _
                                    0)
      ' Nail Fin Only is matched exactly. Other answers, including the combined
      ' brickmould-with-nail-fin text, either fall to the earlier lists or leave UNDEFINED.
      If CSRuleVariableValue(aRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question_Value, aWinInfo.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only" Then

        ' The current value passed here is still UNDEFINED, since the answer cannot also have
        ' matched either list above.
        ReturnValue = GetWindowPartIDValue_Case95_R85454(AssemblyID, PartID, ReturnValue, aRule, aWinInfo)

      End If

      ' The result is UNDEFINED when the brickmould answer matches none of the listed texts,
      ' otherwise whatever the selected helper returned.
      Return ReturnValue
    End Function
#End Region

  End Class
