' Works out the text value of instruction case 907 for a window or door bill of materials by
' running a fixed chain of rules against the answers and cached conditions held in a
' WindowInfo_WNAIV907 object. The main case function sets a default, then runs each rule in order.
' A rule either assigns a literal itself or hands the running value rc to a helper, which returns
' it changed or unchanged. Because every matching rule overwrites rc, the last rule that matches
' decides the result. Each assignment is logged with its rule number. Custom conditions are cached
' on winProps so each one is evaluated at most once per object.
Imports ZALDETIA.DataObjects
Imports ZALDETIA.Services

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the final value for case 907. The incoming rc is replaced by the default before
    ''' anything reads it, so the caller's value never affects the result. Steps run strictly in
    ''' source order: default, assembly-list rule, cached custom-condition rule, 72180, 81344,
    ''' 81260, 81346 and 71747. Moving a step changes which value wins whenever two of them match.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case907_R71691(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV907, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Scratch holder for each literal before it is copied into rc. It is reused by every
        ' literal-setting block below.
        Dim stringValue As String = String.Empty
        ' The condition is constant, so the default "MTO" is applied and logged on every call.
        ' Later rules only override it.
        If True Then
            stringValue = "MTO"
            rc = stringValue
            ' Every assignment to rc in this chain is paired with a history entry carrying the
            ' rule number and the literal. That way the log lists, in order, every rule that
            ' touched the value, and the last entry matches what is returned.
            AddHistoryLogEntryStandardValueRule(71648, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.BOMInstance, "MTO")
        End If
        '(71648) SO on the Exterior Single Panel Door on PTO doors
        If AssemblyID = 223 OrElse AssemblyID = 280 OrElse AssemblyID = 281 OrElse AssemblyID = 283 OrElse AssemblyID = 282 OrElse AssemblyID = 284 OrElse AssemblyID = 285 OrElse AssemblyID = 286 OrElse AssemblyID = 287 OrElse AssemblyID = 288 OrElse AssemblyID = 225 OrElse AssemblyID = 299 OrElse AssemblyID = 298 OrElse AssemblyID = 300 OrElse AssemblyID = 301 OrElse AssemblyID = 302 OrElse AssemblyID = 303 OrElse AssemblyID = 304 OrElse AssemblyID = 305 OrElse AssemblyID = 306 OrElse AssemblyID = 226 OrElse AssemblyID = 307 OrElse AssemblyID = 308 OrElse AssemblyID = 309 OrElse AssemblyID = 310 OrElse AssemblyID = 311 OrElse AssemblyID = 312 OrElse AssemblyID = 313 OrElse AssemblyID = 314 OrElse AssemblyID = 315 OrElse AssemblyID = 227 OrElse AssemblyID = 316 OrElse AssemblyID = 317 OrElse AssemblyID = 319 OrElse AssemblyID = 318 OrElse AssemblyID = 320 OrElse AssemblyID = 321 OrElse AssemblyID = 322 OrElse AssemblyID = 323 OrElse AssemblyID = 324 OrElse AssemblyID = 228 OrElse AssemblyID = 325 OrElse AssemblyID = 326 OrElse AssemblyID = 327 OrElse AssemblyID = 328 OrElse AssemblyID = 329 OrElse AssemblyID = 330 OrElse AssemblyID = 331 OrElse AssemblyID = 332 OrElse AssemblyID = 333 OrElse AssemblyID = 233 Then
            ' Only assemblies in this explicit ID list reach rule 81263. For example, AssemblyID
            ' 223 calls the helper, while an ID absent from the list skips it and keeps "MTO". The
            ' helper receives rc and returns it possibly changed, so its result must be assigned
            ' back.
            rc = GetWindowInstructionValue_Case907_R81263(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        '(81263) Only on MTO
        If winProps.CFNotSet_InstTableLookup528574575909 Then
            ' Lazy cache of a custom condition on winProps. The flag is cleared only after
            ' CustomCondition returns, so if the call throws, the next caller retries instead of
            ' reading an unset cached value. Any other code sharing this winProps instance reuses
            ' the stored boolean.
            winProps.CF_InstTableLookup528574575909 = CustomCondition("InstTableLookup528(574,575,909)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_InstTableLookup528574575909 = False
        End If
        ' Reads the cached result. The block above guarantees it has been filled before this test.
        If winProps.CF_InstTableLookup528574575909 Then
            ' The helper overwrites rc with a table lookup and may then reset it to "MTO".
            ' Everything after this line can still replace that value.
            rc = GetWindowInstructionValue_Case907_R81333(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        '(81333) Only set to PTO if window is located in the exterior wall of the
        oRule.SetMainProperties(72180, 0, 0, 0, 0, 0)
        If winProps.iPType <> ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Moulding")) = "PVC Interior / PVC Exterior" OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / PVC Exterior" Then
            '(72180) SO if window has PVC int/PVC ext glass mouldings
            rc = GetWindowInstructionValue_Case907_R72180(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Re-targets oRule to rule 81344 before its answers are read, so the lookups below are
        ' evaluated under this rule's context.
        oRule.SetMainProperties(81344, 0, 0, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as a list of alternatives. For
        ' non-sliding doors, the door-panel glass size must be non-empty and contain Round, Half,
        ' Arch, Oval, Scroll or Camber. For sliding doors, the sidelite glass size is tested the
        ' same way. The IsNullOrEmpty test runs first in each term, so IndexOf is never called on
        ' an empty answer. Matching ignores case, so "half lite" qualifies. Short-circuiting stops
        ' at the first matching term.
        If winProps.iPType <> ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType <> ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType <> ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size")).IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType <> ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size")).IndexOf("Oval", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType <> ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size")).IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType <> ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV7_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size")).IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Oval", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) > -1 Then
            '(81344) Only if any Glass Size is selected in the XC8-SR.
            rc = GetWindowInstructionValue_Case907_R81344(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Unlike the rules above, this one passes 907 as the third argument.
        oRule.SetMainProperties(81260, 0, 907, 0, 0, 0)
        ' The same product-type split as rule 72180 applies: sliding doors compare the sidelite
        ' moulding answer, others the door-panel moulding. The listed strings must match exactly,
        ' including the doubled quote that stands for the inch mark. For example, a non-sliding
        ' door with "Craftsman Flat" sets "PTO", while a sliding door with "Craftsman Flat" does
        ' not, since no sliding-door term tests that literal.
        If winProps.iPType <> ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Moulding")) = "Craftsman Flat" OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Moulding")) = "Craftsman Flushmount (for 3/4"" Glass)" OrElse winProps.iPType <> ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Moulding")) = "Craftsman Flushmount (for 3/4"" Glass)" OrElse winProps.iPType <> ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Moulding")) = "Contemporary Aluminum Ext/PVC Int" OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Moulding")) = "Contemporary Aluminum Ext/PVC Int" Then
            '(81260) Only if following glass moulding : Craftsman Flat, Craftsman Flushmount (for 3/4" Glass) or Contemporary Aluminum Ext/PVC Int
            stringValue = "PTO"
            ' Assigned directly, so this replaces whatever the default or earlier helpers
            ' produced.
            rc = stringValue
            ' Logged with rule 81260 so the history shows this override after any earlier entries.
            AddHistoryLogEntryStandardValueRule(81260, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.BOMInstance, "PTO")
        End If
        ' Re-targets oRule to rule 81346, again with 907 as the third argument.
        oRule.SetMainProperties(81346, 0, 907, 0, 0, 0)
        ' This reads the same moulding answer as rule 81260 but compares it to different literals,
        ' so for one product a single answer cannot satisfy both rules. "INCLUDED" therefore never
        ' overwrites a "PTO" set by 81260; it replaces only values from earlier rules. Example: a
        ' sliding door whose sidelite moulding is "Mastergrain Textured Oak" ends this step as
        ' "INCLUDED".
        If winProps.iPType <> ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Moulding")) = "Mastergrain Textured C/M" OrElse winProps.iPType <> ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Moulding")) = "Mastergrain Textured Oak" OrElse winProps.iPType <> ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Moulding")) = "Mastergrain Textured Adler" OrElse winProps.iPType <> ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Moulding")) = "Mastergrain Textured Fir" OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Moulding")) = "Mastergrain Textured C/M" OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Moulding")) = "Mastergrain Textured Oak" OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Moulding")) = "Mastergrain Textured Adler" OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Moulding")) = "Mastergrain Textured Fir" Then
            '(81346) Mastergrain is always included on exterior single Panel doors
            stringValue = "INCLUDED"
            ' Overrides the running value with "INCLUDED" for any of the listed Mastergrain
            ' mouldings.
            rc = stringValue
            ' Logged under rule 81346 with the literal it set.
            AddHistoryLogEntryStandardValueRule(81346, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.BOMInstance, "INCLUDED")
        End If
        ' Re-targets oRule to rule 71747 before the glass-family answers are read.
        oRule.SetMainProperties(71747, 0, 0, 0, 0, 0)
        ' There is no product-type split here. A match on either the door-panel or the sidelite
        ' glass-family answer triggers the rule.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Cut Out - No Glass, With Glass Moulding" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Family")) = "Cut Out - No Glass, With Glass Moulding" Then
            '(71747) Glass not needed when selection is: Cut Out - No Glass, With Glass Moulding
            rc = GetWindowInstructionValue_Case907_R71747(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Because rule 71747 is checked last, its helper's return value is final whenever the
        ' glass-family condition holds.
        Return rc
    End Function

    ''' <summary>
    ''' Applies rule 81262 for the assembly list. It returns "PTO" when the moulding answer for the
    ''' relevant panel is exactly "PVC Interior / Aluminum Ext", and otherwise returns rc untouched.
    ''' Called from the case function, it receives "MTO", because only the default has run by then.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case907_R81263(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV907, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim stringValue As String = String.Empty
        ' Re-targets oRule to rule 81262, with 907 as the third argument, before the moulding
        ' answers are read.
        oRule.SetMainProperties(81262, 0, 907, 0, 0, 0)
        ' A non-sliding door is tested on its door-panel moulding and a sliding door on its
        ' sidelite moulding. The other product type's answer is never consulted.
        If winProps.iPType <> ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Moulding")) = "PVC Interior / Aluminum Ext" OrElse winProps.iPType = ProductTypes.SlidingDoor AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionValue, winProps.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / Aluminum Ext" Then
            '(81262) Only if following glass moulding : PVC Interior / Aluminum Ext
            stringValue = "PTO"
            ' This assignment only ever sets "PTO", and only when the moulding matches; there is
            ' no branch that lowers the value.
            rc = stringValue
            ' The log entry uses rule 81262, the same number set on oRule above, together with the
            ' literal it applied.
            AddHistoryLogEntryStandardValueRule(81262, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.BOMInstance, "PTO")
        End If
        ' An unmatched moulding leaves the caller's value as it was, so the assembly-list step
        ' becomes a no-op.
        Return rc
    End Function

    ''' <summary>
    ''' Produces either a table-lookup value or "MTO". It first unconditionally replaces rc with the
    ''' result of the custom lookup, then resets it to "MTO" unless the IsPartInTrackPoint(616)
    ''' condition holds. For example, if the lookup yields "PTO" and the condition is false, the
    ''' result is "MTO"; if the condition is true, "PTO" is kept.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case907_R81333(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV907, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Scratch holder shared by the lookup result and the later "MTO" literal.
        Dim stringValue As String = String.Empty
        ' The constant condition means the lookup runs on every call, so the incoming rc is always
        ' discarded here.
        If True Then
            ' Uses the same expression text that the caller tested as a condition. Here it is
            ' evaluated for its value rather than as a boolean, and this call is not cached.
            stringValue = CustomBOMValue("InstTableLookup528(574,575,909)", New CustomBOMValueParam(oAttributes))
            rc = stringValue
            ' Custom-function rules use a separate logger that records the expression text instead
            ' of a literal, under rule 71647.
            AddHistoryLogEntryCustomFunctionRule(71647, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.BOMInstance, "InstTableLookup528(574,575,909)")
        End If
        '(71647) Custom Function
        If winProps.CFNotSet_IsPartInTrackPoint616 Then
            ' Same lazy-cache pattern as the case function. The cached boolean lives on winProps,
            ' so later evaluations for the same object skip CustomCondition entirely.
            winProps.CF_IsPartInTrackPoint616 = CustomCondition("IsPartInTrackPoint(616)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsPartInTrackPoint616 = False
        End If
        ' The test is negated: "MTO" is written only when the cached condition is false, which
        ' undoes the lookup result set above.
        If Not winProps.CF_IsPartInTrackPoint616 Then
            ' Resets the scratch holder to the fallback literal.
            stringValue = "MTO"
            ' Overwrites the lookup value, so the history ends with this entry rather than the
            ' custom-function one.
            rc = stringValue
            ' The entry is logged under rule 81334, distinct from the 71647 used for the lookup,
            ' so the two steps remain separate in the history.
            AddHistoryLogEntryStandardValueRule(81334, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.BOMInstance, "MTO")
        End If
        '(81334) Only set to PTO if window is located in a Closet or Pantry room
        Return rc
    End Function

End Class
