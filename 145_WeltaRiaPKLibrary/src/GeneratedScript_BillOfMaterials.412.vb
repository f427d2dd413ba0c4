' Chooses the part ID string for a window bill-of-materials line in case 499, using the
' configurator answers held in a WindowInfo_WNPC499 object. Each method runs a fixed sequence of
' rules. For each rule it calls oRule.SetMainProperties with the rule number, reads each answer
' through CSRuleVariableValue, and when the conditions hold it either replaces or appends to the
' running part ID and adds a history log entry. R87137 routes on the Paint answer to R87196 or
' R87197, and R87197 routes further on the Complete Door answer. The part ID travels in as the rc
' argument and comes back as the return value, so a method whose rules all fail hands back exactly
' what it was given, and callers must assign the result.
Imports ZALDETIA.DataAccessObjects
Imports ZALDETIA.DataAccessTypes
Imports ZALDETIA.DataAccessInterfaces
Imports WeltaRia.BDX_DataInterface
Imports System.Text.RegularExpressions


Partial Public Class GeneratedScript_BillOfMaterials
   Inherits NonCS_BillOfMaterials

   'This class was produced based on a Simulation, which was exported by the
   'Paradigm Plus User Interface.

   'A class of this type is expected to be loaded by the Paradigm Plus server
   'or by the Paradigm Plus User Intefrace. It contains the logic
   'required to create a valid BillOfMaterials object based on the characteristic
   'values present in a specified characteristic instance.

   Private Function GetWindowPartIDValue_Case499_R87464(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
      ' Picks the part ID from the Lock Color answer. Luma White, Luma Brown and Luma Black map
      ' straight to a part, while Color Match takes its color from the painted surface. The three
      ' rules run in order and each overwrites rc, so the last rule to match would win. When none
      ' matches, the incoming rc is returned unchanged.
      Dim rv As String = String.Empty
      ' oRule is set to this rule's number before CSRuleVariableValue reads any answer through it,
      ' so this call must stay ahead of its If when rules are added or reordered.
      oRule.SetMainProperties(87462, 0, 0, 499, 0, 0)
      ' VB binds AndAlso tighter than OrElse, so this reads as four alternatives. Lock Color is
      ' Luma White; or it is Color Match with Paint Exterior and an exterior color other than A-19
      ' and A-23; or Color Match with Paint Same and a paint color other than those two; or Color
      ' Match with Paint Different, judged on the exterior color rather than the paint color.
      If CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Luma White" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.tString, winProps.QV16_ColorFinish_ExteriorColorAnswer, RuleSections.Conditions, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.tString, winProps.QV16_ColorFinish_ExteriorColorAnswer, RuleSections.Conditions, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.tString, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.Conditions, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.tString, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.Conditions, "Color / Finish", "Paint Color")) <> "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.tString, winProps.QV16_ColorFinish_ExteriorColorAnswer, RuleSections.Conditions, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.tString, winProps.QV16_ColorFinish_ExteriorColorAnswer, RuleSections.Conditions, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" Then
         rv = "S---VW"
         ' rc is a ByVal parameter, so this assignment only changes the local copy, and the new
         ' part ID reaches the caller solely through the Return at the end.
         rc = rv
         ' Records that the rule replaced the part ID, passing both the resulting rc and the
         ' literal that was applied.
         Me.AddHistoryLogEntryStandardValueRule(87462, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PART_ID, "S---VW")
      End If
      oRule.SetMainProperties(87465, 0, 0, 499, 0, 0)
      ' Same four-way shape as the rule above, but selecting brown: either Luma Brown, or Color
      ' Match where the surface color checked for that Paint answer is A-19 gentek commercial
      ' brown. For the same answers this cannot hold together with the previous rule, whose Color
      ' Match branches all require a color other than A-19.
      If CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Luma Brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.tString, winProps.QV16_ColorFinish_ExteriorColorAnswer, RuleSections.Conditions, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.tString, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.Conditions, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.tString, winProps.QV16_ColorFinish_ExteriorColorAnswer, RuleSections.Conditions, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
         rv = "L---BR"
         rc = rv
         Me.AddHistoryLogEntryStandardValueRule(87465, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PART_ID, "L---BR")
      End If
      oRule.SetMainProperties(87466, 0, 0, 499, 0, 0)
      ' Black counterpart of the brown rule. Example: with Color Match and Paint Exterior, the
      ' exterior color falls into exactly one bucket. A-19 gives L---BR through 87465, A-23 gives
      ' L---BK here, and any other color gives S---VW through 87462.
      If CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Luma Black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.tString, winProps.QV16_ColorFinish_ExteriorColorAnswer, RuleSections.Conditions, "Color / Finish", "Exterior Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.tString, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.Conditions, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.tString, winProps.QV18_Hardware_LockColorAnswer, RuleSections.Conditions, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.tString, winProps.QV16_ColorFinish_ExteriorColorAnswer, RuleSections.Conditions, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
         rv = "L---BK"
         rc = rv
         Me.AddHistoryLogEntryStandardValueRule(87466, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PART_ID, "L---BK")
      End If
      ' Color Match combined with any Paint answer other than Exterior or the two Yes answers
      ' fires none of the rules above, so rc comes back as passed in.
      Return rc
   End Function
   ''' <summary>
   ''' Routes on the Paint answer. Unanswered, No and Exterior go to R87196, and Interior or either
   ''' Yes answer goes to R87197. The two sets of values share nothing, so at most one routine runs,
   ''' and a Paint answer outside both sets leaves rc untouched. These routing rules pass 0 in the
   ''' fourth SetMainProperties slot, where the rules that set values pass 499.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case499_R87137(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
      'Determine aluminum base color
      oRule.SetMainProperties(87196, 0, 0, 0, 0, 0)
      ' Unanswered is grouped with No and Exterior, so a Paint question left unset still takes the
      ' aluminum base color path.
      If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Unanswered" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Exterior" Then
         ' The result must be assigned back to rc because the callee receives rc by value and
         ' cannot change this method's copy.
         rc = GetWindowPartIDValue_Case499_R87196(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
      End If
      oRule.SetMainProperties(87197, 0, 0, 0, 0, 0)
      ' Interior and both Yes answers lead to a part ID that depends on the Complete Door answer
      ' rather than on the base color.
      If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.tString, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Conditions, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
         rc = GetWindowPartIDValue_Case499_R87197(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
      End If
      Return rc
   End Function
   ''' <summary>
   ''' Builds the part ID from the Interior Aluminum Base Color answer in two steps: one replace
   ''' rule sets the whole value, then append rules add a color suffix. Example: Black (K-90421)
   ''' fails 87138 and passes 87139, giving L---; then 87141 appends BK, giving L---BK. Clear
   ''' Anodized gives L---AN in the same way.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case499_R87196(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
      ' rv only holds the literal of the rule that last fired, for the assignment and the log
      ' entry.
      Dim rv As String = String.Empty
      oRule.SetMainProperties(87138, 0, 0, 499, 0, 0)
      ' White replaces the whole ID with S---VW, and none of the append rules below can also
      ' match, so no suffix follows it.
      If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.tString, winProps.QV19_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Conditions, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)" Then
         rv = "S---VW"
         rc = rv
         Me.AddHistoryLogEntryStandardValueRule(87138, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PART_ID, "S---VW")
      End If
      oRule.SetMainProperties(87139, 0, 0, 499, 0, 0)
      ' Any answer that is neither white nor Unanswered starts a fresh L--- value. An answer that
      ' matches none of the three suffix rules leaves just L---, and Unanswered skips every rule
      ' here, so rc is returned as passed in.
      If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.tString, winProps.QV19_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Conditions, "Base Color", "Interior Aluminum Base Color")) <> "White (K-1285)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.tString, winProps.QV19_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Conditions, "Base Color", "Interior Aluminum Base Color")) <> "Unanswered" Then
         rv = "L---"
         rc = rv
         Me.AddHistoryLogEntryStandardValueRule(87139, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.PART_ID, "L---")
      End If
      oRule.SetMainProperties(87140, 0, 0, 499, 0, 0)
      ' The append rules must stay after 87139, because that rule overwrites rc. Moving them ahead
      ' of it would have their suffix discarded.
      If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.tString, winProps.QV19_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Conditions, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
         rv = "BR"
         ' Concatenates onto the value set by 87139, so for this answer rc becomes L---BR.
         rc = rc + rv
         ' Logged as Append rather than Replaced, with rc already holding the combined value while
         ' the last argument holds only the suffix.
         Me.AddHistoryLogEntryStandardValueRule(87140, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PART_ID, "BR")
      End If
      oRule.SetMainProperties(87141, 0, 0, 499, 0, 0)
      If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.tString, winProps.QV19_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Conditions, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)" Then
         rv = "BK"
         rc = rc + rv
         Me.AddHistoryLogEntryStandardValueRule(87141, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PART_ID, "BK")
      End If
      oRule.SetMainProperties(87142, 0, 0, 499, 0, 0)
      ' Clear Anodized is the last suffix rule, and the three suffix answers are distinct strings,
      ' so only one suffix is ever appended.
      If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.tString, winProps.QV19_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Conditions, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized" Then
         rv = "AN"
         rc = rc + rv
         Me.AddHistoryLogEntryStandardValueRule(87142, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PART_ID, "AN")
      End If
      Return rc
   End Function
   ''' <summary>
   ''' Routes the interior and two-sided paint cases on the Complete Door answer. The full-door
   ''' value goes to R87468 and the half-door value to R87469. The two values differ, so at most one
   ''' routine runs, and any other answer, including Unanswered, returns rc unchanged.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case499_R87197(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
      ' As in R87137, the routing rule is registered with 0 in the fourth slot before its
      ' condition is read.
      oRule.SetMainProperties(87468, 0, 0, 0, 0, 0)
      If CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_CompleteDoorAnswer", RuleVariableTypes.tString, winProps.QV14_Frame_CompleteDoorAnswer, RuleSections.Conditions, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then
         ' The returned value replaces rc, and since the second condition cannot also hold, it
         ' becomes this method's result.
         rc = GetWindowPartIDValue_Case499_R87468(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
      End If
      oRule.SetMainProperties(87469, 0, 0, 0, 0, 0)
      If CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_CompleteDoorAnswer", RuleVariableTypes.tString, winProps.QV14_Frame_CompleteDoorAnswer, RuleSections.Conditions, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
         rc = GetWindowPartIDValue_Case499_R87469(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
      End If
      ' Whatever the chosen routine returned, or the original rc if neither ran, goes back to
      ' R87137, which passes it on to its own caller.
      Return rc
   End Function
End Class
