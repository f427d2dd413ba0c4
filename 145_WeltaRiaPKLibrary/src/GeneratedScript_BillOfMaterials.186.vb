' These functions compute string bill-of-materials instruction values for a window by running a
' fixed sequence of rules, where each matching rule overwrites the value left by earlier ones and
' logs its result to history. The quantity function seeds "1", may drop to "0" when no glass is
' chosen, and finally may take a question's float value for certain assemblies. The shape function
' sends door products and curtain-wall products to separate helpers, then applies overrides. Every
' rule resets the shared BOMRule with SetMainProperties before its condition is evaluated, so the
' rule object passed to CSRuleVariableValue carries that rule's identifiers. Because the last
' matching rule wins, reordering the blocks changes results.
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Bill Of Materials Rules"


    ''' <summary>
    ''' Returns a quantity string built by successive overrides: "1" from rule 80699, then "0" from
    ''' rule 60266 when the glass family says there is no glass, then "1" again for series 20, then
    ''' a question's float value for assemblies 371 to 375. Example: a non-curtain-wall door in
    ''' series 20 with "No Glass" and assembly 100 goes "1", "0", "1" and returns "1"; the same door
    ''' as assembly 372 returns the Door Panel / Glass Quantity value instead.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case688(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Windows
        Dim oWindow As AWindow = SourceWindow
        ' Wrapping and grille start as Nothing and are filled from the window below, so
        ' SourceWindow must not be Nothing or the property reads throw NullReferenceException.
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing

        'set return value to nothing/empty string
        Dim sRetVal As String = String.Empty

        oWrapping = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        ' The rule object is shared by all the rules in this function, and its main properties are
        ' rewritten before each rule that reads answers through it.
        Dim rule As BOMRule = New BOMRule()
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille

        Dim rc As String = String.Empty
        ' bContinue is set True just before it is tested, so the seeding block always runs and
        ' every path starts from "1".
        Dim bContinue As Boolean

        'winprops is instance of properties class. These properties are available for all rules
        Dim winProps = New WindowInfo_WNAIV688(oWindow)
        Dim oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        bContinue = True
        If bContinue = True Then
            'Set Quantity Value for Standard SKU to 1
            rc = "1"
            sRetVal = rc
            ' Rule 80699 is logged on every call, even when a later rule replaces the value.
            AddHistoryLogEntryStandardValueRule(80699, sRetVal, AssemblyID, InstructionID, , , , , "1")
        End If
        ' Identifiers for rule 60266 are set before the compound test, because every
        ' CSRuleVariableValue call in that test receives this rule object.
        rule.SetMainProperties(60266, 0, 688, 0, 0, 0)
        ' Non-curtain-wall products check the door glass family against "No Glass", "Bore No
        ' Glass" and "Unanswered"; curtain walls check the sidelite glass family against the same
        ' three answers. OrElse stops at the first branch that holds, but each branch evaluates
        ' its answer again instead of reusing an earlier one.
        If (winProps.iPType <> ProductTypes.CurtainWall AndAlso CSRuleVariableValue(rule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.LookupColumn, "Door Panel", "Door Glass Family")) = "No Glass") OrElse _
            (winProps.iPType <> ProductTypes.CurtainWall AndAlso CSRuleVariableValue(rule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.LookupColumn, "Door Panel", "Door Glass Family")) = "Bore No Glass") OrElse _
            (winProps.iPType <> ProductTypes.CurtainWall AndAlso CSRuleVariableValue(rule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.LookupColumn, "Door Panel", "Door Glass Family")) = "Unanswered") OrElse _
            (winProps.iPType = ProductTypes.CurtainWall AndAlso CSRuleVariableValue(rule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Family")) = "Unanswered") OrElse _
            (winProps.iPType = ProductTypes.CurtainWall AndAlso CSRuleVariableValue(rule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Family")) = "No Glass") OrElse _
            (winProps.iPType = ProductTypes.CurtainWall AndAlso CSRuleVariableValue(rule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Family")) = "Bore No Glass") Then
            ' "0" replaces the seeded "1", so unglazed or unanswered panels get no glass quantity
            ' unless a later rule applies.
            rc = "0"
            sRetVal = rc
            AddHistoryLogEntryStandardValueRule(60266, sRetVal, AssemblyID, InstructionID, , , , , "0")
        End If
        ' This test runs after rule 60266, so series 20 restores "1" even when the glass family
        ' said "No Glass". It does not use the rule object, so no SetMainProperties call precedes
        ' it.
        If winProps.iSeriesID = 20 Then
            'Set Standard Value =1
            rc = "1"
            sRetVal = rc
            AddHistoryLogEntryStandardValueRule(68719, sRetVal, AssemblyID, InstructionID, , , , , "1")

        End If

        '*******New Implementation *****************
        If AssemblyID = 371 OrElse AssemblyID = 372 OrElse AssemblyID = 373 OrElse AssemblyID = 374 Then
            ' Assemblies 371 to 374 take the Door Panel / Glass Quantity value, replacing every
            ' earlier result, including the series 20 value.
            rc = GetWindowQuestionCurrentFloatValue(oAttributes, "Door Panel", "Glass Quantity")
            sRetVal = rc
            AddHistoryLogEntryVirtualFunctionRule(83497, sRetVal, AssemblyID, InstructionID, _
                , , , , "Get Question Float Value (Window)", "Door Panel", "Glass Quantity")
        End If

        '*******New Implementation *****************
        If AssemblyID = 375 Then
            ' Assembly 375 reads the sidelite quantity question instead. The assembly tests do not
            ' overlap, so at most one of these last two blocks runs.
            rc = GetWindowQuestionCurrentFloatValue(oAttributes, "Sidelite Panel", "Sidelite Glass Quantity")
            sRetVal = rc
            AddHistoryLogEntryVirtualFunctionRule(83498, sRetVal, AssemblyID, InstructionID, _
                , , , , "Get Question Float Value (Window)", "Sidelite Panel", "Sidelite Glass Quantity")
        End If
        ' On a call that matches none of the later rules, the seeded "1" is returned.
        Return sRetVal
    End Function



    ' WNAIV=578
    Private Function GetWindowInstructionValue_Case578(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Windows
        Dim oWindow As AWindow = SourceWindow
        ' Wrapping and grille are attached to the rule as in the quantity function, and the same
        ' precondition holds: SourceWindow must be set.
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing

        'set return value to nothing/empty string
        Dim sRetVal As String = String.Empty

        oWrapping = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        Dim rule As BOMRule = New BOMRule()
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille

        Dim rc As String = String.Empty

        'winprops is instance of properties class. These properties are available for all rules
        Dim winProps = New WindowInfo_WNAIV578(oWindow)
        Dim oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The two product-type tests are complementary, so exactly one helper runs and supplies
        ' the base shape. Its incoming value never survives, because each helper's first block
        ' runs unconditionally.
        If winProps.iPType <> ProductTypes.CurtainWall Then
            sRetVal = GetWindowInstructionValue_Case578_R76266(AssemblyID, InstructionID, sRetVal, rule, winProps, oAttributes)
        End If
        If winProps.iPType = ProductTypes.CurtainWall Then
            sRetVal = GetWindowInstructionValue_Case578_R76267(AssemblyID, InstructionID, sRetVal, rule, winProps, oAttributes)
        End If
        ' Rule 57683 is evaluated after the helper, so it can override the sidelite shape the
        ' helper looked up.
        rule.SetMainProperties(57683, 0, 578, 0, 0, 0)
        ' The answer must be neither "Unanswered" nor "Steel Sidelite" for "RECTANGLE" to be
        ' forced. Example: a curtain wall answered "Steel Sidelite" keeps the helper's shape, and
        ' any other answered value becomes "RECTANGLE".
        If winProps.iPType = ProductTypes.CurtainWall AndAlso CSRuleVariableValue(rule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupColumn, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.LookupColumn, "Unit Type", "Direct Set Sidelite Options")) <> "Unanswered" Then
            If CSRuleVariableValue(rule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupColumn, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.LookupColumn, "Unit Type", "Direct Set Sidelite Options")) <> "Steel Sidelite" Then
                rc = "RECTANGLE"
                sRetVal = rc
                AddHistoryLogEntryStandardValueRule(57683, sRetVal, AssemblyID, InstructionID, , , , , "RECTANGLE")
            End If
        End If
        ' A door pair is not a curtain wall, so the door helper has already run. GetWindowShape
        ' then replaces that result, which makes the door helper's value reach only the history
        ' log for door pairs.
        If winProps.iPType = ProductTypes.DoorPair Then
            rc = GetWindowShape(oAttributes)
            sRetVal = rc
            AddHistoryLogEntryVirtualFunctionRule(48203, sRetVal, AssemblyID, InstructionID, , , , , "Get Window Shape")
        End If
        Return sRetVal
    End Function
    ''' <summary>
    ''' Derives the door glass shape: first a lookup of the Glass Size answer through table 341,
    ''' then case-insensitive keyword tests in the fixed order Oval, Camber, Round, Half, Scroll,
    ''' Left Arch, Right Arch. The last matching keyword wins. Example: "Half Round Top" matches
    ''' "Round", giving "ROUND TOP", and then "Half", so it returns "Half Moon".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case578_R76266(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV578, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sRetVal As String = String.Empty

        Dim sTestVal As String = ""
        oRule.SetMainProperties(47079, 0, 578, 0, 0, 0)
        ' This block always runs, so the table lookup sets the base value on every call and the rc
        ' argument is discarded.
        If True Then
            ' Lookup properties are set after the main properties for rule 47079, so the variable
            ' read on the next line is made with both in place.
            oRule.SetLookupProperties(295, 341, "Glass Shape Door")
            ' This read uses RuleSections.StandardQuestion, while the keyword tests below read the
            ' same answer with RuleSections.LookupColumn.
            sTestVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.StandardQuestion, "Door Panel", "Glass Size"))
            ' The column argument "341" matches the table id passed to SetLookupProperties above.
            sRetVal = DataAccess.LookupAttribute(sTestVal, "", "", "341")
            rc = sRetVal
            AddHistoryLogEntryLookupTableRule(47079, rc, AssemblyID, InstructionID, , , , , "Glass Shape Door")
        End If
        oRule.SetMainProperties(76268, 0, 578, 0, 0, 0)
        ' The IsNullOrEmpty guard comes first, and AndAlso short-circuits, so IndexOf is never
        ' called on a Nothing answer, which would throw. The answer is evaluated twice per test.
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size")).IndexOf("Oval", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "OVAL"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76268, rc, AssemblyID, InstructionID, , , , , "OVAL")
        End If
        oRule.SetMainProperties(76269, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size")).IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "CAMBER TOP"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76269, rc, AssemblyID, InstructionID, , , , , "CAMBER TOP")
        End If
        oRule.SetMainProperties(76274, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "ROUND TOP"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76274, rc, AssemblyID, InstructionID, , , , , "ROUND TOP")
        End If
        oRule.SetMainProperties(76270, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "Half Moon"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76270, rc, AssemblyID, InstructionID, , , , , "Half Moon")
        End If
        oRule.SetMainProperties(76271, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size")).IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "Scroll Top"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76271, rc, AssemblyID, InstructionID, , , , , "Scroll Top")
        End If
        oRule.SetMainProperties(76272, 0, 578, 0, 0, 0)
        ' "Left Arch" and "Right Arch" are tested separately and come last, so an answer
        ' containing either one overrides any earlier keyword match.
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size")).IndexOf("Left Arch", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "Left Arch"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76272, rc, AssemblyID, InstructionID, , , , , "Left Arch")
        End If
        oRule.SetMainProperties(76273, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV2_DoorPanel_GlassSizeAnswer, RuleSections.LookupColumn, "Door Panel", "Glass Size")).IndexOf("Right Arch", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "Right Arch"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76273, rc, AssemblyID, InstructionID, , , , , "Right Arch")
        End If
        ' rc is returned; every assignment sets sRetVal and rc together, so both hold the same
        ' value here.
        Return rc
    End Function
    ''' <summary>
    ''' Derives the sidelite glass shape in the same way as the door helper, from the Sidelite Glass
    ''' Size answer and lookup table 342, using keyword rules 76275 to 76281 in the same order,
    ''' where the last match wins.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case578_R76267(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV578, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sRetVal As String = String.Empty

        Dim sTestVal As String = ""
        If True Then
            ' "RECTANGLE" is logged under rule 81316 and then immediately replaced by the table
            ' lookup in the same block, so it remains only in the history log.
            sRetVal = "RECTANGLE"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(81316, rc, AssemblyID, InstructionID, , , , , "RECTANGLE")
            ' Rule 47080's identifiers are set only after the 81316 log entry, because that entry
            ' does not read through the rule object.
            oRule.SetMainProperties(47080, 0, 578, 0, 0, 0)
            oRule.SetLookupProperties(296, 342, "Glass Shape Sidelite")
            sTestVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.StandardQuestion, "Sidelite Panel", "Sidelite Glass Size"))
            ' Table 342 here pairs with lookup properties 296 and 342, just as table 341 does for
            ' doors.
            sRetVal = DataAccess.LookupAttribute(sTestVal, "", "", "342")
            rc = sRetVal
            AddHistoryLogEntryLookupTableRule(47080, rc, AssemblyID, InstructionID, , , , , "Glass Shape Sidelite")
        End If
        oRule.SetMainProperties(76275, 0, 578, 0, 0, 0)
        ' The same null guard and substring test as the door helper. Example: "Oval Scroll"
        ' matches "Oval" and then "Scroll", and ends as "Scroll Top".
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Oval", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "OVAL"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76275, rc, AssemblyID, InstructionID, , , , , "OVAL")
        End If
        oRule.SetMainProperties(76276, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "CAMBER TOP"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76276, rc, AssemblyID, InstructionID, , , , , "CAMBER TOP")
        End If
        oRule.SetMainProperties(76277, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "ROUND TOP"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76277, rc, AssemblyID, InstructionID, , , , , "ROUND TOP")
        End If
        oRule.SetMainProperties(76278, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "Half Moon"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76278, rc, AssemblyID, InstructionID, , , , , "Half Moon")
        End If
        oRule.SetMainProperties(76279, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "Scroll Top"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76279, rc, AssemblyID, InstructionID, , , , , "Scroll Top")
        End If
        oRule.SetMainProperties(76280, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Left Arch", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "Left Arch"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76280, rc, AssemblyID, InstructionID, , , , , "Left Arch")
        End If
        oRule.SetMainProperties(76281, 0, 578, 0, 0, 0)
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupColumn, winProps.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.LookupColumn, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Right Arch", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sRetVal = "Right Arch"
            rc = sRetVal
            AddHistoryLogEntryStandardValueRule(76281, rc, AssemblyID, InstructionID, , , , , "Right Arch")
        End If
        ' Returns the lookup value unless a keyword matched, and the last matching keyword
        ' otherwise.
        Return rc
    End Function

#End Region

End Class
