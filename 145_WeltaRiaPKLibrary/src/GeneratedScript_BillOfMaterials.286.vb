' Builds labor instruction strings for window info type 799 from question answers such as series,
' door model, glass type and glass purchasing. Each method takes an incoming string, may replace
' it with a table lookup, and appends or prepends fixed codes. Every change is followed by a
' history log entry that records the rule ID, the new full string, the action (SubTotal for
' replace, Append or Prepend) and the piece added, all against Labor. Before a condition is
' tested, the shared oRule is given that rule's ID through SetMainProperties, so
' CSRuleVariableValue reads answers under the rule being checked. R68010 hands its opening
' replacement to R68012 or R68011, and each method returns the result instead of changing the
' caller's rc, which is passed ByVal.
Imports ZALDETIA.Language.ArchitecturalWoodwork.Structure
Imports ZALDETIA.Language.CustomMethods
Imports ZALDETIA.Language.VericadStructure
Imports ZALDETIA.Language.Generator
Imports WeltaRia.PKLibrary.CustomLanguage.ArchitecturalWoodwork
Imports ZALDETIA.Language

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowInFoInstruction 799 Specific logic"
    ''' <summary>
    ''' Ignores the incoming rc and returns lookup 605, then the current value for 774, then
    ''' "MGLSEN-366". For example, a lookup of "A" and a current value of "B" give "ABMGLSEN-366".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R90366(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim returnValue As String = String.Empty

        ' The condition is a constant, so this block runs on every call and the incoming rc is
        ' always replaced.
        If (True) Then
            returnValue = Me.CustomBOMValue("InstTableLookup605(634,635,774)", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = returnValue
            ' SubTotal is logged here because rc was replaced rather than appended to, and the
            ' entry holds the whole new string.
            Me.AddHistoryLogEntryCustomFunctionRule(90367, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SubTotal, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "InstTableLookup605(634,635,774)")
            returnValue = Me.CustomBOMValue("GETCURRENTAINST774", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc &= returnValue
            Me.AddHistoryLogEntryCustomFunctionRule(90368, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "GETCURRENTAINST774")
            returnValue = "MGLSEN-366"
            rc &= returnValue
            Me.AddHistoryLogEntryStandardValueRule(90369, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "MGLSEN-366")
        End If
        Return rc

    End Function
    ''' <summary>
    ''' Picks an opening value from series and door model, then adds the 774 current value and
    ''' "MGLS", and finally adds the optional glass codes "VG" and "G". The order of the steps sets
    ''' the order of the pieces in the returned string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R68010(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim returnValue As String = String.Empty

        ' The rule ID is set before the test so the answer lookups in the condition run under rule
        ' 68012.
        oRule.SetMainProperties(68012, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Series 1 or 18, or a "Full Glass" door model, sends rc to R68012, which replaces it with
        ' lookup 498.
        If (winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV5_Garden_DoorModelAnswer, RuleSections.Window, "Garden", "Door Model")) = "Full Glass") Then
            rc = GetWindowInstructionValue_Case799_R68012(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If
        ' This test does not depend on the one above. Series 1 with an "Embossed" door model
        ' passes both, and R68011 then overwrites the lookup 498 result with lookup 499. If
        ' neither test passes, the caller's rc is carried into the appends below.
        oRule.SetMainProperties(68011, Nothing, Nothing, Nothing, Nothing, Nothing)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV5_Garden_DoorModelAnswer, RuleSections.Window, "Garden", "Door Model")) = "Embossed" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV5_Garden_DoorModelAnswer, RuleSections.Window, "Garden", "Door Model")) = "Flat" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV5_Garden_DoorModelAnswer, RuleSections.Window, "Garden", "Door Model")) = "Cambered Top" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV5_Garden_DoorModelAnswer, RuleSections.Window, "Garden", "Door Model")) = "Round Top") Then
            rc = GetWindowInstructionValue_Case799_R68011(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If
        ' The 774 current value and "MGLS" are appended on every call, after whichever opening
        ' value was chosen.
        If (True) Then
            returnValue = Me.CustomBOMValue("GETCURRENTAINST774", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc &= returnValue
            Me.AddHistoryLogEntryCustomFunctionRule(90169, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "GETCURRENTAINST774")
            returnValue = "MGLS"
            rc &= returnValue
            Me.AddHistoryLogEntryStandardValueRule(90168, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "MGLS")
        End If
        ' The third argument 799 is passed here but not in the two door model rules above.
        oRule.SetMainProperties(68002, Nothing, 799, Nothing, Nothing, Nothing)
        ' Only the exact answer "V-Groove, Low-E/Argon" adds "VG".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon") Then
            returnValue = "VG"
            rc &= returnValue
            Me.AddHistoryLogEntryStandardValueRule(68002, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "VG")
        End If
        oRule.SetMainProperties(68004, Nothing, 799, Nothing, Nothing, Nothing)
        ' "G" is added only when the glass is V-Groove and the door model is "Embossed", "Cambered
        ' Top" or "Round Top". A "Flat" V-Groove door gets "VG" but no "G". For example, series 5
        ' with an Embossed V-Groove door returns lookup 499, then the current value, then
        ' "MGLSVGG".
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV5_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV5_Garden_DoorModelAnswer, RuleSections.Window, "Garden", "Door Model")) = "Embossed" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV5_Garden_DoorModelAnswer, RuleSections.Window, "Garden", "Door Model")) = "Embossed" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV5_Garden_DoorModelAnswer, RuleSections.Window, "Garden", "Door Model")) = "Cambered Top" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV5_Garden_DoorModelAnswer, RuleSections.Window, "Garden", "Door Model")) = "Round Top" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon")) Then
            returnValue = "G"
            rc &= returnValue
            Me.AddHistoryLogEntryStandardValueRule(68004, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "G")
        End If
        Return rc

    End Function
    ''' <summary>
    ''' Replaces rc with lookup 498 and logs it as a SubTotal. The values of winProps and oRule are
    ''' not read here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R68012(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim returnValue As String = String.Empty

        If (True) Then
            returnValue = Me.CustomBOMValue("InstTableLookup498(634,635,774)", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = returnValue
            Me.AddHistoryLogEntryCustomFunctionRule(68006, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SubTotal, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "InstTableLookup498(634,635,774)")
        End If
        Return rc

    End Function
    ''' <summary>
    ''' Same shape as R68012 but uses lookup 499. It is reached from R68010 for the Embossed, Flat,
    ''' Cambered Top and Round Top door models.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R68011(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim returnValue As String = String.Empty

        If (True) Then
            returnValue = Me.CustomBOMValue("InstTableLookup499(634,635,774)", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = returnValue
            Me.AddHistoryLogEntryCustomFunctionRule(68007, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SubTotal, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "InstTableLookup499(634,635,774)")
        End If
        Return rc

    End Function
    ''' <summary>
    ''' Uses glass colour to build the string. Plain "Bronze" replaces rc with lookup 500. The 774
    ''' current value and "MGLS" are always appended. Then "BZ" or "GR" is added for the bronze or
    ''' grey glass answers.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R90167(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim returnValue As String = String.Empty

        oRule.SetMainProperties(90177, Nothing, 799, Nothing, Nothing, Nothing)
        ' Only the exact answer "Bronze" triggers the replacement. "Bronze, Low-E/Argon" keeps the
        ' caller's rc but still gets "BZ" below.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "Bronze") Then
            returnValue = Me.CustomBOMValue("InstTableLookup500(634,635,774)", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = returnValue
            Me.AddHistoryLogEntryCustomFunctionRule(90177, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SubTotal, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "InstTableLookup500(634,635,774)")
        End If
        ' Runs on every call, so the result always holds the current value and "MGLS", even when
        ' no glass rule matched.
        If (True) Then
            returnValue = Me.CustomBOMValue("GETCURRENTAINST774", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc &= returnValue
            Me.AddHistoryLogEntryCustomFunctionRule(90176, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "GETCURRENTAINST774")
            returnValue = "MGLS"
            rc &= returnValue
            Me.AddHistoryLogEntryStandardValueRule(90175, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "MGLS")
        End If
        oRule.SetMainProperties(68000, Nothing, 799, Nothing, Nothing, Nothing)
        ' Both bronze answers add "BZ". For example, "Bronze" with a lookup of "L" and a current
        ' value of "C" returns "LCMGLSBZ".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "Bronze" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "Bronze, Low-E/Argon") Then
            returnValue = "BZ"
            rc &= returnValue
            Me.AddHistoryLogEntryStandardValueRule(68000, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "BZ")
        End If
        oRule.SetMainProperties(68001, Nothing, 799, Nothing, Nothing, Nothing)
        ' Grey answers add "GR". No replacement step exists for grey, so the incoming rc stays in
        ' front of the current value and "MGLS".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "Grey" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "Grey, Low-E/Argon") Then
            returnValue = "GR"
            rc &= returnValue
            Me.AddHistoryLogEntryStandardValueRule(68001, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "GR")
        End If
        Return rc

    End Function
    ''' <summary>
    ''' Adds a "PTO" prefix when glass purchasing is "PTOGlass" and otherwise returns rc unchanged.
    ''' It works on a string that is already built, so it does not clear any earlier content.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R84889(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim returnValue As String = String.Empty

        oRule.SetMainProperties(84888, Nothing, 799, Nothing, Nothing, Nothing)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_GlassPurchasingAnswer", RuleVariableTypes.Question, winProps.QV8_Glass_GlassPurchasingAnswer, RuleSections.Window, "Glass", "Glass Purchasing")) = "PTOGlass") Then
            returnValue = "PTO"
            ' The prefix goes before the existing value, so "ABC" becomes "PTOABC". This step is
            ' logged as Prepend, not Append.
            rc = returnValue & rc
            Me.AddHistoryLogEntryStandardValueRule(84888, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Prepend, NonCS_BillOfMaterials.BomHistoryTargets.Labor, "PTO")
        End If
        Return rc

    End Function
#End Region

End Class
